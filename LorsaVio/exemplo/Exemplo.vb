''' <summary>
''' Exemplo do LorsaVio.Cristal:
'''   Exemplo.exe ficheiro.ini mapa.rpt destino ficheiro.pdf [parâmetros livres...]
''' com o destino Pedir, Ecran, Impressora, Pdf, Excell ou Word.
''' </summary>
Module Exemplo

    Sub Main(ByVal args As String())
        Dim oIni As New LorveNo_21_ini.ini With {.FicheiroIni = args(0)}
        Dim oMapa As New LorsaVio.Cristal
        Dim eDestino As LorsaVio.Cristal.TipoDestino = [Enum].Parse(GetType(LorsaVio.Cristal.TipoDestino), args(2))
        oMapa.FicheiroIni = args(0)
        oMapa.Connection = oIni.Get_ConnectionString("SQL")
        oMapa.NomeDoMapa = args(1)
        oMapa.Destino = eDestino
        oMapa.FicheiroPDF = args(3)
        oMapa.NomeImpressora = New Printing.PrinterSettings().PrinterName
        oMapa.ParametrosLIvres.AddRange(args.Skip(4))

        Dim sMensagem As String
        Select Case eDestino
            Case LorsaVio.Cristal.TipoDestino.Pedir
                sMensagem = "ExtraiMapa: " & oMapa.ExtraiMapa()
            Case LorsaVio.Cristal.TipoDestino.Pdf
                Dim oResultado = oMapa.ExportaParaPDF()
                sMensagem = "ExportaParaPDF: " & oResultado.bResult & " " & oResultado.sMensagemErro
            Case Else
                Dim oResultado = oMapa.ExecutaMapa()
                sMensagem = "ExecutaMapa: " & oResultado.bResult & " " & oResultado.sMensagemErro
        End Select
        Console.WriteLine(sMensagem)

        ' a janela do mapa no ecrã fica aberta até o utilizador a fechar
        Dim fVisu As Form = Application.OpenForms.OfType(Of LorsaVio.FrmVisu).FirstOrDefault
        If fVisu IsNot Nothing Then Application.Run(fVisu)
    End Sub

End Module
