Imports etiqRaldeTia
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Tools

Public Class EtiqRaldeTiaTestes

    Public Sub New()
        ' como o programa corre: em pt-PT (o fator escreve-se com vírgula), numa pasta com mapas\
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-PT")
        ' Under the current directory the forms find mapas\, and the culture change affects only
        ' the test thread.
        Environment.CurrentDirectory = IO.Path.GetDirectoryName(GetType(EtiqRaldeTiaTestes).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Find searches nested containers too. Index 0 takes the first match and throws if the name
    ''' does not exist.
    ''' </summary>
    Private Shared Function Controlo(Of T As Control)(ByVal f As Form, ByVal sNome As String) As T
        Return CType(f.Controls.Find(sNome, True)(0), T)
    End Function

    ''' <summary>
    ''' Escreve no controlo e passa ao seguinte, como o utilizador com o Tab.
    ''' </summary>
    Private Shared Sub Escreve(ByVal f As Form, ByVal sNome As String, ByVal sTexto As String, ByVal sSeguinte As String)
        ' Focus first, then the text, then focus elsewhere, so the control's Leave and Validating
        ' handlers run as they would on Tab. DoEvents then lets queued messages finish before the
        ' assertions.
        Controlo(Of Control)(f, sNome).Select()
        Controlo(Of Control)(f, sNome).Text = sTexto
        Controlo(Of Control)(f, sSeguinte).Select()
        Application.DoEvents()
    End Sub

    Private Shared Function Linhas(ByVal dt As DataTable, ParamArray ByVal sColunas As String()) As String()
        ' Invariant culture keeps decimals as 12.5 despite pt-PT. DBNull becomes "", which
        ' produces the triple space in "CANETA Caneta azul   2 1.5", where Cor and Tamanho are
        ' empty.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", sColunas.Select(Function(c) Convert.ToString(r(c), Globalization.CultureInfo.InvariantCulture)))).ToArray
    End Function

    ''' <summary>
    ''' Carrega no Imprimir e espera pelo PDF; devolve as instruções que o lote escreveu e apagou.
    ''' </summary>
    Private Shared Function Imprime(ByVal f As Form) As String()
        ' Only log text written after this point belongs to this print.
        Dim iAntes As Integer = Servidor.Registo.Length
        Impressora.Imprime(Function()
                               Controlo(Of Button)(f, "bt_Imprimir").PerformClick()
                               ' The lambda returns True only to fit Func(Of T). The awaited text
                               ' matches any batch's PDF.
                               Return True
                           End Function, "00Etiq_Id: {")
        ' A finished print leaves the grid without a DataSource.
        Assert.Null(Controlo(Of GridGroupingControl)(f, "Grelha").DataSource)
        ' Only the INSERT lines and the final delete are kept from the new log text.
        Dim sLote As String() = Servidor.Registo.ToString.Substring(iAntes).Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("INSERT") OrElse l.StartsWith("delete")).ToArray
        ' The last kept line must be the delete. The greedy group takes everything between "Guid =
        ' '" and the last quote, so WHERE (Guid = 'abc') gives abc.
        Dim sGuid As String = Text.RegularExpressions.Regex.Match(sLote.Last, "Guid = '(.*)'").Groups(1).Value
        Assert.Equal(0, Servidor.Tabela("SELECT Guid FROM isi_Etiquetas WHERE Guid = N'" & sGuid & "'").Rows.Count)
        ' After the Guid becomes G and the INSERT text up to the VALUES list is cut, a line reads
        ' like "@p0=G @p1=CANETA @p2=1 @p3=1.5".
        Return sLote.Select(Function(l) Text.RegularExpressions.Regex.Replace(l.Replace(sGuid, "G"), "^INSERT.*VALUES \(@p0, @p1, @p2, @p3\) ", "")).ToArray
    End Function

    ''' <summary>
    ''' Apaga a contagem da primeira linha da grelha e carrega no Imprimir, que falha; o formulário volta a ficar activo.
    ''' </summary>
    Private Shared Sub ImprimeSemContagem(ByVal f As Form)
        ' Once the count cell is DBNull, the click throws InvalidCastException, which comes
        ' straight out of PerformClick.
        Controlo(Of GridGroupingControl)(f, "Grelha").Rows(0).Cells("Etiquetas").Value = DBNull.Value
        Assert.Throws(Of InvalidCastException)(Sub() Controlo(Of Button)(f, "bt_Imprimir").PerformClick())
        Assert.True(f.Enabled)
    End Sub

    <Fact>
    Public Sub EtiquetaSimples_ArtigoComTamanhosECoresEArtigoSimples_ImprimeOsLotes()
        Using f As New EtiquetaSimples With {.Tag = Servidor.Ini}
            f.Show()
            Escreve(f, "Tb_Codigo", "CAMISOLA", "tb_NumeroEtiquetas")
            Assert.Equal("Camisola de lã", Controlo(Of Label)(f, "lb_descricao").Text)
            Escreve(f, "tb_NumeroEtiquetas", "2", "Tb_Codigo")
            Dim oGrelha = Controlo(Of GridGroupingControl)(f, "Grelha")
            ' CAMISOLA with a count of 2 gives one row per variant. Size L costs 32 and the others
            ' cost 30.
            Assert.Equal({"CAMISOLA-AZ-S Azul Pequeno 2 30", "CAMISOLA-AZ-M Azul Médio 2 30", "CAMISOLA-AZ-L Azul Grande 2 32",
                          "CAMISOLA-VM-S Vermelho Pequeno 2 30", "CAMISOLA-VM-M Vermelho Médio 2 30", "CAMISOLA-VM-L Vermelho Grande 2 32"},
                         Linhas(oGrelha.DataSource, "Código", "Cor", "Tamanho", "Etiquetas", "Preco"))
            ' a contagem de cada linha edita-se na grelha
            oGrelha.Rows(1).Cells("Etiquetas").Value = 0
            ' Row 1 (AZ-M) set to 0 contributes no inserts, and row 2 (AZ-L) set to 1 contributes
            ' one. The batch therefore starts AZ-S 1, AZ-S 2, AZ-L 1. Take(3) ignores the red rows
            ' and the delete.
            oGrelha.Rows(2).Cells("Etiquetas").Value = 1
            Assert.Equal({"@p0=G @p1=CAMISOLA-AZ-S @p2=1 @p3=30", "@p0=G @p1=CAMISOLA-AZ-S @p2=2 @p3=30", "@p0=G @p1=CAMISOLA-AZ-L @p2=1 @p3=32"},
                         Imprime(f).Take(3))

            Escreve(f, "Tb_Codigo", "CANETA", "tb_NumeroEtiquetas")
            Assert.Equal("Caneta azul", Controlo(Of Label)(f, "lb_descricao").Text)
            Escreve(f, "tb_NumeroEtiquetas", "2", "Tb_Codigo")
            Assert.Equal({"CANETA Caneta azul   2 1.5"}, Linhas(oGrelha.DataSource, "Código", "Descrição", "Cor", "Tamanho", "Etiquetas", "Preco"))
            ' For a simple article, Etiq_Numero runs from 1 to the count, followed by the single
            ' delete.
            Assert.Equal({"@p0=G @p1=CANETA @p2=1 @p3=1.5", "@p0=G @p1=CANETA @p2=2 @p3=1.5", "delete FROM isi_Etiquetas WHERE (Guid = 'G')"}, Imprime(f))
        End Using
    End Sub

    <Fact>
    Public Sub EtiquetaPorDocumento_DocumentoDaMadeira_LinhasComPrecosSemIva_ImprimeOLote()
        Using f As New EtiquetaPorDocumento With {.Tag = Servidor.Ini}
            f.Show()
            Dim cbTipoDoc = Controlo(Of MultiColumnComboBox)(f, "cbTipoDoc")
            Assert.Equal({"FA", "GR"}, CType(cbTipoDoc.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
            ' a série da fatura, o tipo que vem escolhido ao abrir
            Dim cbSerie = Controlo(Of MultiColumnComboBox)(f, "cbSerie")
            Assert.Equal("1", cbSerie.SelectedValue)
            ' Changing the series changes which document number 1 is read.
            cbSerie.SelectedValue = "2"
            Escreve(f, "tb_numero", "1", "tb_ano")
            Escreve(f, "tb_ano", "2026", "tb_Acrescimo")
            Escreve(f, "tb_Acrescimo", "1", "tb_Fator")
            Dim oGrelha = Controlo(Of GridGroupingControl)(f, "Grelha")
            ' With an Acrescimo of 1, each line gets one label more than its quantity: 4 becomes 5
            ' and 1 becomes 2.
            Assert.Equal({"CANETA 4 5 10.5", "SELO 1 2 7.95"}, Linhas(oGrelha.DataSource, "Código", "Quantidade", "Etiquetas", "Preco"))
            ' The factor is typed with a comma, as pt-PT expects.
            Escreve(f, "tb_Fator", "1,5", "tb_numero")
            Assert.Equal({"CANETA 4 5 15.5", "SELO 1 2 11.95"}, Linhas(oGrelha.DataSource, "Código", "Quantidade", "Etiquetas", "Preco"))
            Dim sLote = Imprime(f)
            ' The 8 lines are CANETA's 5 inserts, SELO's 2 and the delete. Index 4 is CANETA's
            ' fifth label and index 5 is SELO's first.
            Assert.Equal(8, sLote.Length)
            Assert.Equal({"@p0=G @p1=CANETA @p2=5 @p3=15.5", "@p0=G @p1=SELO @p2=1 @p3=11.95"}, {sLote(4), sLote(5)})
        End Using
    End Sub

    <Fact>
    Public Sub EtiquetaSimples_ContagemSemArtigoOuQueNaoENumero_NaoConstroiAGrelha()
        Using f As New EtiquetaSimples With {.Tag = Servidor.Ini}
            f.Show()
            Dim oGrelha = Controlo(Of GridGroupingControl)(f, "Grelha")
            ' A count typed before any article does not build the grid.
            Escreve(f, "tb_NumeroEtiquetas", "2", "Tb_Codigo")
            Assert.Null(oGrelha.DataSource)
            Escreve(f, "Tb_Codigo", "CANETA", "tb_NumeroEtiquetas")
            ' A count that is not a number leaves the grid empty, and the focus returns to the
            ' count box.
            Escreve(f, "tb_NumeroEtiquetas", "dois", "Tb_Codigo")
            Assert.Null(oGrelha.DataSource)
            Assert.Same(Controlo(Of Control)(f, "tb_NumeroEtiquetas"), f.ActiveControl)
        End Using
    End Sub

    <Fact>
    Public Sub Imprimir_ContagemApagadaNaGrelha_FormularioVoltaAFicarActivo()
        Using f As New EtiquetaSimples With {.Tag = Servidor.Ini}
            f.Show()
            Escreve(f, "Tb_Codigo", "CANETA", "tb_NumeroEtiquetas")
            Escreve(f, "tb_NumeroEtiquetas", "2", "Tb_Codigo")
            ImprimeSemContagem(f)
        End Using
        Using f As New EtiquetaPorDocumento With {.Tag = Servidor.Ini}
            f.Show()
            Escreve(f, "tb_numero", "1", "tb_ano")
            Escreve(f, "tb_ano", "2026", "tb_Acrescimo")
            Escreve(f, "tb_Acrescimo", "0", "tb_Fator")
            ImprimeSemContagem(f)
        End Using
    End Sub

    <Fact>
    Public Sub Sage100C_DocLer_PrecoComOIvaDeCadaCodigo_ArredondadoA50Ou95()
        Dim oSage As New Sage100C With {.CS = Servidor.Ligacao}
        ' The Etiquetas column of the result holds 2, 1, 3 and 5.
        Dim dt As DataTable = oSage.DocLer("FA", "1", 1, 2026, 0, 1)
        ' IVA 1 (23%) 12,30 -> 12,50; IVA 2 (13%) 11,30 -> 11,50; IVA 3 (6%) 21,20 -> 21,50; IVA 4 (0%) 7,80 -> 7,95
        Assert.Equal({"CANETA 2 12.5", "LIVRO 1 11.5", "PAO 3 21.5", "SELO 5 7.95"}, Linhas(dt, "Código", "Etiquetas", "Preco"))
    End Sub

    <Fact>
    Public Sub ValidarArtigo_Ramos()
        Dim oArt As New cl_Artigos With {.CS = Servidor.Ligacao}
        Dim oTamCor = oArt.ValidarArtigo("CAMISOLA")
        ' CAMISOLA is read as sized and coloured, with TAM as the horizontal axis and COR as the
        ' vertical one.
        Assert.Equal({"True True TAM COR Camisola de lã"}, {String.Join(" ", oTamCor.bResult, oTamCor.bTamanhosCores, oTamCor.sHorizontal, oTamCor.sVertical, oTamCor.sNome)})
        ' uma variante (com CODREF) e um artigo sem tamanhos são simples
        For Each sCodigo In {"CAMISOLA-AZ-S", "CANETA"}
            Dim oSimples = oArt.ValidarArtigo(sCodigo)
            Assert.True(oSimples.bResult)
            Assert.False(oSimples.bTamanhosCores)
        Next
        ' An unknown code, VELHO and a code containing an apostrophe all give the same message.
        For Each sCodigo In {"NAOEXISTE", "VELHO", "O'NEIL"}
            Assert.Equal("Artigo não existe", oArt.ValidarArtigo(sCodigo).sMensagem)
        Next
        ' Port 1 with a 2-second timeout makes the connection fail. The failure comes back as a
        ' message, not an exception.
        oArt.CS = "Data Source=127.0.0.1,1;User ID=sa;Password=sa;Connect Timeout=2"
        Dim oErro = oArt.ValidarArtigo("CANETA")
        Assert.False(oErro.bResult)
        Assert.Equal("Erro ao ler a tabela de artigos", oErro.sMensagem)
    End Sub

    <Fact>
    Public Sub GridTamCor_UmaLinhaPorCorEUmaColunaPorTamanho()
        ' With a count of 3, the columns are Cor followed by each size in order. Each colour row
        ' holds 3 in every size.
        Dim dt As DataTable = New cl_Artigos With {.CS = Servidor.Ligacao}.GridTamCor("CAMISOLA", "TAM", "COR", 3)
        Assert.Equal({"Cor", "S", "M", "L"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"Azul 3 3 3", "Vermelho 3 3 3"}, Linhas(dt, "Cor", "S", "M", "L"))
    End Sub

End Class
