Imports LorsaVio

Public Class CristalTestes

    ''' <summary>
    ''' Every report reads its INI, its .rpt and its printer from the shared helper modules. Each
    ''' call also gets a new temporary FicheiroPDF, so tests that read the PDF back replace it with
    ''' a path they keep.
    ''' </summary>
    Private Function NovoMapa(ByVal sMapa As String, ByVal sIni As String, ByVal eDestino As Cristal.TipoDestino) As Cristal
        Dim oMapa As New Cristal With {.FicheiroIni = Impressora.Dados & sIni, .PercursoMapa = Impressora.Dados, .NomeDoMapa = sMapa, .Destino = eDestino,
                                       .FicheiroPDF = IO.Path.GetTempFileName, .NomeImpressora = Impressora.Fila}
        Return oMapa
    End Function

    <Fact>
    Public Sub ExportaParaPDF_EscreveOMapaComOsParametrosLivres()
        Dim sPdf As String = IO.Path.GetTempFileName
        ' Teste.ini is not Servidor.Ini, so this report never reaches the local database.
        Dim oMapa = NovoMapa("Etiqueta.rpt", "Teste.ini", Cristal.TipoDestino.Pdf)
        oMapa.FicheiroPDF = sPdf
        oMapa.ParametrosLIvres.Add("{lote-1}")
        ' The assertions read the exported file with ReadAllText, so the field labels and values
        ' must appear as plain text in the PDF bytes.
        Dim oResultado = oMapa.ExportaParaPDF()
        Assert.True(oResultado.bResult, oResultado.sMensagemErro)
        Dim sTexto As String = IO.File.ReadAllText(sPdf)
        ' The first free parameter is expected verbatim after the 00Etiq_Id label, braces
        ' included.
        Assert.Contains("00Etiq_Id: {lote-1}", sTexto)
        ' The connection shown in the export is the one from Teste.ini (port 1433, database
        ' TESTE), which is the same one Ini_LeSeccoesEChavesSemDistinguirMaiusculas reads through
        ' Get_ConnectionString.
        Assert.Contains("Servidor: 127.0.0.1,1433  Base de dados: TESTE  Utilizador: sa", sTexto)
    End Sub

    <Fact>
    Public Sub ExecutaMapa_Impressora_ImprimeNaFilaCups()
        ' Impressora_Directa passa pelo crPrint.Imprime (EtiqPrintTestes)
        Dim oMapa = NovoMapa("Etiqueta.rpt", "Teste.ini", Cristal.TipoDestino.Impressora)
        oMapa.ParametrosLIvres.Add("{lote-impresso}")
        ' Imprime records the files already in ~/PDF, runs ExecutaMapa, then polls for up to 30 s
        ' for a new PDF containing the parameter. It only then returns the ExecutaMapa result, so
        ' bResult is checked after the page has really arrived.
        Dim oResultado = Impressora.Imprime(Function() oMapa.ExecutaMapa(), "{lote-impresso}")
        Assert.True(oResultado.bResult, oResultado.sMensagemErro)
    End Sub

    <Fact>
    Public Sub ExecutaMapa_ImpressoraADefinirComODialogoCancelado_NaoImprime()
        Dim oMapa = NovoMapa("Etiqueta.rpt", "Teste.ini", Cristal.TipoDestino.Impressora)
        ' With PodeMudarImpressora on, ExecutaMapa opens a modal window before printing.
        oMapa.PodeMudarImpressora = True
        oMapa.ParametrosLIvres.Add("{lote-cancelado}")
        ' The responder must be armed before the call, because the modal window blocks this
        ' thread. Its timer ticks inside the window's message loop and closes it, and the test
        ' expects that to be reported as a user cancellation.
        Janela.Responde(Sub(f) f.Close())
        Dim oResultado = oMapa.ExecutaMapa()
        Assert.False(oResultado.bResult)
        Assert.Equal("Cancelado pelo utilizador", oResultado.sMensagemErro)
    End Sub

    <Fact>
    Public Sub ExecutaMapa_Ecran_MostraOMapaNoVisualizador()
        Dim oMapa = NovoMapa("Etiqueta.rpt", "Teste.ini", Cristal.TipoDestino.Ecran)
        oMapa.ParametrosLIvres.Add("{lote-ecran}")
        ' With the screen destination, ExecutaMapa returns while the viewer form is still open.
        Assert.True(oMapa.ExecutaMapa().bResult)
        ' Single fails if another FrmVisu is open, so the Close at the end of this test matters to
        ' any later test that looks for the viewer.
        Dim fVisu = Application.OpenForms.OfType(Of FrmVisu).Single
        Assert.Equal("Etiqueta de preço", fVisu.Text)
        Assert.Contains("00Etiq_Id: {lote-ecran}", fVisu.Cristal.Text)
        fVisu.Close()
    End Sub

    <Fact>
    Public Sub ExecutaMapa_SemMapaOuSemLigacao_DevolveFalsoComAMensagem()
        ' A missing .rpt fails with its file name in the message, before the INI is consulted.
        Dim oSemMapa = NovoMapa("NaoExiste.rpt", "Teste.ini", Cristal.TipoDestino.Pdf).ExecutaMapa()
        Assert.False(oSemMapa.bResult)
        Assert.Contains("NaoExiste.rpt", oSemMapa.sMensagemErro)

        ' SemSql.ini has a report that exists but no SQL connection, and the test expects this
        ' exact text.
        Dim oSemSql = NovoMapa("Etiqueta.rpt", "SemSql.ini", Cristal.TipoDestino.Pdf).ExecutaMapa()
        Assert.False(oSemSql.bResult)
        Assert.Equal("Não foi passada a ligação ao SQL Server", oSemSql.sMensagemErro)
    End Sub

    <Fact>
    Public Sub ExtraiMapa_JanelaComOsValoresPorDefeito_UsaODestinoEscolhido()
        Dim sPdf As String = IO.Path.GetTempFileName
        Dim oMapa = NovoMapa("Teste.rpt", "Teste.ini", Cristal.TipoDestino.Pedir)
        oMapa.FicheiroPDF = sPdf
        Dim sLidos As New List(Of String)
        ' The handler first records the defaults the window opened with, then changes the article
        ' and the type, and finally presses the PDF button. The click closes the modal window and
        ' picks the destination.
        Janela.Responde(Sub(f)
                            sLidos.Add(f.Controls("tb_00Artigo").Text)
                            sLidos.Add(f.Controls("dt_01Data").Text)
                            sLidos.Add(f.Controls("cb_02Tipo").Text)
                            sLidos.Add(f.Controls("tb_03Intervalo").Text & "-" & f.Controls("tb_03Intervalo_1").Text)
                            f.Controls("tb_00Artigo").Text = "B200"
                            CType(f.Controls("cb_02Tipo"), ComboBox).SelectedIndex = 2
                            CType(f.Controls("bt_PDF"), Button).PerformClick()
                        End Sub)
        Assert.True(oMapa.ExtraiMapa())
        ' The date default is 1 January of the current year. The expected value is built from Now
        ' and the current culture, so it holds in any year.
        Assert.Equal({"A001", New Date(Now.Year, 1, 1).ToShortDateString, "A", "A-Z"}, sLidos)
        Dim sTexto As String = IO.File.ReadAllText(sPdf)
        Assert.Contains("00Artigo: B200", sTexto)
        Assert.Contains("01Data: " & CStr(New Date(Now.Year, 1, 1)), sTexto)
        ' SelectedIndex 2 is the third item, which prints as C.
        Assert.Contains("02Tipo: C", sTexto)
        ' The range's two boxes, A and Z, are printed joined by " .. ".
        Assert.Contains("03Intervalo: A .. Z", sTexto)
    End Sub

    <Fact>
    Public Sub ExtraiMapa_JanelaFechadaSemDestino_DevolveFalso()
        Dim oMapa = NovoMapa("Teste.rpt", "Teste.ini", Cristal.TipoDestino.Pedir)
        ' Closing the window without pressing any destination button makes ExtraiMapa return
        ' False.
        Janela.Responde(Sub(f) f.Close())
        Assert.False(oMapa.ExtraiMapa())
    End Sub

    <Fact>
    Public Sub ExtraiMapa_ValorPorDefeitoEListasDeSelects()
        Dim sPdf As String = IO.Path.GetTempFileName
        Dim oMapa = NovoMapa("Lista.rpt", "Teste.ini", Cristal.TipoDestino.Pedir)
        ' Lista.rpt fills its choices from the database, so Connection is pointed at the local
        ' server instead of the INI's.
        oMapa.Connection = Servidor.Ligacao
        oMapa.FicheiroPDF = sPdf
        ' The empty first parameter leaves the name box at its default. The second parameter,
        ' CAMISOLA, selects which variants the code combo lists.
        oMapa.ParametrosLIvres.AddRange({"", "CAMISOLA"})
        Dim sLidos As New List(Of String)
        Janela.Responde(Sub(f)
                            Dim tb = CType(f.Controls("tb_00Nome"), TextBox)
                            sLidos.Add(tb.Text)
                            sLidos.Add(String.Join(",", tb.AutoCompleteCustomSource.Cast(Of String)))
                            sLidos.Add(String.Join(",", CType(f.Controls("cb_01Codigo"), ComboBox).Items.Cast(Of String)))
                            ' No code is chosen, so the combo's first item, CAMISOLA-AZ-S, is what
                            ' reaches the PDF.
                            CType(f.Controls("bt_PDF"), Button).PerformClick()
                        End Sub)
        Assert.True(oMapa.ExtraiMapa())
        Assert.Equal({"Caneta azul", "CANETA,LIVRO,PAO,SELO,VELHO,CAMISOLA",
                      "CAMISOLA-AZ-S,CAMISOLA-AZ-M,CAMISOLA-AZ-L,CAMISOLA-VM-S,CAMISOLA-VM-M,CAMISOLA-VM-L"}, sLidos)
        Assert.Contains("01Codigo: CAMISOLA-AZ-S", IO.File.ReadAllText(sPdf))
    End Sub

    <Fact>
    Public Sub Ini_LeSeccoesEChavesSemDistinguirMaiusculas()
        Dim oIni As New LorveNo_21_ini.ini With {.FicheiroIni = Impressora.Dados & "Teste.ini"}
        ' The key is looked up as "empresa" and the section later as "Sql", so matching ignores
        ' case.
        Assert.Equal("TESTE", oIni.Ler("SQL", "empresa"))
        ' A missing key or section yields an empty string rather than an error.
        Assert.Equal("", oIni.Ler("SQL", "NaoExiste"))
        Assert.Equal("", oIni.Ler("NaoExiste", "Empresa"))
        Assert.Equal("Data Source=127.0.0.1,1433;Initial Catalog=TESTE;User ID=sa;Password=segredo", oIni.Get_ConnectionString("SQL"))
        Dim oSql = oIni.SQLConnectionInfo("Sql", "Servidor", "Empresa", "Username", "Password")
        Assert.Equal({"127.0.0.1,1433", "TESTE", "sa", "segredo"}, {oSql.Servidor, oSql.BaseDeDados, oSql.Utilizador, oSql.Password})
        ' Pointing at a nonexistent file also yields an empty string.
        oIni.FicheiroIni = Impressora.Dados & "NaoExiste.ini"
        Assert.Equal("", oIni.Ler("SQL", "Empresa"))
    End Sub

End Class
