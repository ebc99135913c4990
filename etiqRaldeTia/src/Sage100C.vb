' Reads one commercial document from the accounting database and turns its article lines into
' label rows with a price. TipoDocLer and SerieLer list the document types and their series for
' selection, and DocLer reads the lines of one document. All three query through AcessoDados using
' the connection string set through CS, so CS must be assigned first. DocLer reads the document's
' VAT regime once and hands it to CalculaPreço, which queries the article for each line and
' returns a rounded price.
Imports LorveNo_21_bd

Public Class Sage100C

    Private myConnectionstring As String = String.Empty
    Const TpDocLer As String = "SELECT CODIGO AS Código, DESCR AS Nome FROM TPDOC WHERE (ENTIDADE = 2) AND (AREAG = 1 OR AREAG = 2 OR AREAG = 4) AND (NATCONTA = 0 OR NATCONTA = 1)"
    Const SeriesLer As String = "Select cast(SERIE as nvarchar(10)) As [Código], DESCR AS [Nome] FROM NOMSERIE WHERE (TIPODOC = N'{0}') "
    ''' <summary>
    ''' Placeholders are {0} type, {1} series, {2} number, {3} year and {4} extra labels added to
    ''' each line's quantity; Preco starts at zero and DocLer overwrites it.
    ''' </summary>
    Const LinhasLer As String = "SELECT ARTIGO AS Código, DESCR AS Descrição, QUANT AS Quantidade, QUANT + {4} AS Etiquetas, cast(0 as money) as Preco FROM DOCGCLIN WHERE (TPDOCUM = N'{0}') AND (NNUMDOC = {2}) AND (CAST(SERIE AS nvarchar(10)) = '{1}') AND (ANO = {3}) AND (TPLINHA = 1) AND (ARTIGO > N'')"
    ''' <summary>
    ''' Argument order differs from LinhasLer: the number is {1} and the series is {2}, and DocLer
    ''' passes them in that order.
    ''' </summary>
    Const RegimeIvaLer As String = "SELECT I.TX1, I.TX2, I.TX3, I.TX4, I.MERCADO FROM DOCGCCAB AS D INNER JOIN RGIVA AS I ON D.RGIVA = I.CODIGO WHERE (D.TPDOC = N'{0}') AND (D.NNUMDOC = {1}) AND (D.SERIE = N'{2}') AND (D.ANO = {3})"
    Const ArtigoLer As String = "SELECT CODIGO, PVPSIVA,IVA FROM ARTIGOS where codigo ='{0}'"

    Public WriteOnly Property CS() As String
        Set(ByVal value As String)
            myConnectionstring = value
        End Set
    End Property

    Public Function TipoDocLer() As DataTable
        Dim obj As New AcessoDados
        obj.ConectionString = myConnectionstring
        Return obj.DataTable_Get(TpDocLer)
    End Function
    Public Function SerieLer(ByVal sDoc As String) As DataTable
        Dim obj As New AcessoDados
        obj.ConectionString = myConnectionstring
        Dim sSql = String.Format(SeriesLer, Replace(sDoc, "'", "''"))
        Return obj.DataTable_Get(sSql)
    End Function
    Public Function DocLer(ByVal sTpDoc As String, ByVal sSerie As String, ByVal iNumero As Integer, ByVal iAno As Integer, ByVal iNumeroEtiquetas As Integer, ByVal sFator As Double) As DataTable
        Dim obj As New AcessoDados With {.ConectionString = myConnectionstring}
        ' Text values have their quotes doubled before being formatted into the SQL, while the
        ' integers go in as they are. With QUANT 3 and iNumeroEtiquetas 1, Etiquetas is 4.
        Dim sSql = String.Format(LinhasLer, Replace(sTpDoc, "'", "''"), Replace(sSerie, "'", "''"), iNumero, iAno, iNumeroEtiquetas)
        Dim dt As DataTable = obj.DataTable_Get(sSql)

        ' Ir buscar o regime de Iva a usar... 
        sSql = String.Format(RegimeIvaLer, Replace(sTpDoc, "'", "''"), iNumero, Replace(sSerie, "'", "''"), iAno)
        ' Read once per document and reused for every line; CalculaPreço reads only its first row,
        ' so the document header must exist.
        Dim dtIva As DataTable = obj.DataTable_Get(sSql)

        'Para cada Linha calcular o preço...
        For Each linha As DataRow In dt.Rows
            ' sFator is converted from Double to Decimal on the call, and each line costs one more
            ' article query.
            linha("Preco") = CalculaPreço(linha("Código"), sFator, dtIva)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' The price is PVPSIVA times the factor, with VAT added unless Mercado is 2, and the result is
    ''' then set to its whole part plus .5 or .95. The article must exist, because Rows(0) on an
    ''' empty result throws.
    ''' </summary>
    Private Function CalculaPreço(ByVal sCodigoArtigo As String, ByVal sFator As Decimal, ByVal dtIva As DataTable) As Decimal
        Dim obj As New AcessoDados
        obj.ConectionString = myConnectionstring
        Dim sSql = String.Format(ArtigoLer, Replace(sCodigoArtigo, "'", "''"))
        Dim dt As DataTable = obj.DataTable_Get(sSql)

        Dim decPrecoCalculo As Decimal
        Dim decPreco As Decimal
        Dim decCoeficienteIva As Decimal

        decPrecoCalculo = CDec(dt.Rows(0).Item("PVPSIVA")) * sFator

        If dtIva.Rows(0).Item("Mercado") = 2 Then
            ' se o cliente for da Madeira não aplica IVA
            ' arrendonda para 0.5
            If decPrecoCalculo Mod 1 <= 0.5 Then
                decPreco = CDec(Int(decPrecoCalculo) + 0.5)
            Else
                decPreco = CDec(Int(decPrecoCalculo) + 0.95)
            End If
        Else
            ' Definir o coeficiente de Iva
            Select Case dt.Rows(0).Item("IVA")
                Case 4
                    decCoeficienteIva = 1 + (dtIva.Rows(0).Item("TX4") / 100)
                Case 3
                    decCoeficienteIva = 1 + (dtIva.Rows(0).Item("TX3") / 100)
                Case 2
                    decCoeficienteIva = 1 + (dtIva.Rows(0).Item("TX2") / 100)
                Case Else
                    decCoeficienteIva = 1 + (dtIva.Rows(0).Item("TX1") / 100)
            End Select

            ' Calcular o Preço e arrendonda para 0.5
            decPreco = decPrecoCalculo * decCoeficienteIva

            If decPreco Mod 1 <= 0.5 Then
                decPreco = CDec(Int(decPreco) + 0.5)
            Else
                decPreco = CDec(Int(decPreco) + 0.95)
            End If
        End If

        Return decPreco

    End Function

End Class
