Module Arranque

    ''' <summary>
    ''' etiqRaldeTia.exe ficheiro.ini [documento]: abre o EtiquetaSimples, ou o EtiquetaPorDocumento
    ''' com "documento", com o caminho do INI no Tag.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim f As Form
        If args.Length > 1 AndAlso args(1) = "documento" Then
            f = New EtiquetaPorDocumento
        Else
            f = New EtiquetaSimples
        End If
        f.Tag = args(0)
        Application.Run(f)
    End Sub

End Module
