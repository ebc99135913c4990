''' <summary>
''' A fila CUPS dos testes, e a espera pelo PDF que o cups-pdf escreve em ~/PDF.
''' </summary>
Public Module Impressora

    Public Const Fila As String = "Etiquetas"
    ''' <summary>
    ''' A pasta dados ao lado da dll dos testes, com a barra no fim.
    ''' </summary>
    Public ReadOnly Dados As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Impressora).Assembly.Location), "dados") & IO.Path.DirectorySeparatorChar

    ''' <summary>
    ''' Corre a impressão e espera até 30 s por um PDF novo com o texto dado.
    ''' </summary>
    Public Function Imprime(Of T)(ByVal fImprime As Func(Of T), ByVal sTextoEsperado As String) As T
        Dim sPasta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        IO.Directory.CreateDirectory(sPasta)
        Dim lAntes As New HashSet(Of String)(IO.Directory.GetFiles(sPasta))
        Dim oResultado As T = fImprime()
        Dim dFim As Date = Now.AddSeconds(30)
        Do While Now < dFim
            For Each sPdf In IO.Directory.GetFiles(sPasta, "*.pdf").Where(Function(f) Not lAntes.Contains(f))
                If Texto(sPdf).Contains(sTextoEsperado) Then Return oResultado
            Next
            Threading.Thread.Sleep(500)
        Loop
        Throw New Xunit.Sdk.XunitException("Nenhum PDF com """ & sTextoEsperado & """ em " & sPasta)
    End Function

    Private Function Texto(ByVal sPdf As String) As String
        Dim oInfo As New ProcessStartInfo("pdftotext", """" & sPdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using oProcesso = Process.Start(oInfo)
            Return oProcesso.StandardOutput.ReadToEnd
        End Using
    End Function

End Module

''' <summary>
''' Responde a uma janela modal: um Timer no fio do teste encontra-a aberta e chama a resposta.
''' </summary>
Public Module Janela

    Public Sub Responde(ByVal aResposta As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal)
                                    If f Is Nothing Then Return
                                    oTimer.Stop()
                                    aResposta(f)
                                End Sub
        oTimer.Start()
    End Sub

End Module
