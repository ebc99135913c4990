Imports EtiqPrint

Public Class EtiqPrintTestes

    <Fact>
    Public Sub EtiquetaAdd_Imprime_GravaOLoteImprimeEApaga()
        ' Both the connection string and the INI point at the same local server.
        Dim oEtiq As New crPrint With {.ConnectionString = Servidor.Ligacao, .FicheiroIni = Servidor.Ini}
        ' Etiqueta_Add returns the text it was given. A count of 2 stores rows numbered 1 and 2,
        ' all under Etiq_Id.
        Assert.Equal("x", oEtiq.Etiqueta_Add("x", "CANETA", 2, 12.5D))
        oEtiq.Etiqueta_Add("x", "SELO", 1, 7.95D)
        Dim dt As DataTable = Servidor.Tabela("SELECT Guid, Artigo, Etiq_Numero, Preco FROM isi_Etiquetas WHERE Guid = N'" & oEtiq.Etiq_Id & "' ORDER BY Artigo, Etiq_Numero")
        Assert.Equal({"CANETA 1 12.5", "CANETA 2 12.5", "SELO 1 7.95"},
                     dt.Rows.Cast(Of DataRow).Select(Function(r) String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1} {2}", r("Artigo"), r("Etiq_Numero"), r("Preco"))))

        ' A successful print must leave a PDF carrying the batch id in braces.
        Assert.True(Impressora.Imprime(Function() oEtiq.Imprime(Impressora.Dados & "Etiqueta.rpt", Impressora.Fila, "x"), "{" & oEtiq.Etiq_Id & "}"))
        ' After printing, the batch rows are gone, and the log shows the delete that removed them.
        Assert.Equal(0, Servidor.Tabela("SELECT Guid FROM isi_Etiquetas WHERE Guid = N'" & oEtiq.Etiq_Id & "'").Rows.Count)
        Assert.Contains("delete FROM isi_Etiquetas WHERE (Guid = '" & oEtiq.Etiq_Id & "')", Servidor.Registo.ToString)

        ' sem o modelo a impressão falha: o aviso aparece e o resultado é falso
        Janela.Responde(Sub(f) f.Close())
        Assert.False(oEtiq.Imprime(Impressora.Dados & "NaoExiste.rpt", Impressora.Fila, "x"))
    End Sub

End Class
