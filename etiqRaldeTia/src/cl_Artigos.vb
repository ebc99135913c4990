' Reads articles for label printing from ARTIGOS and the size and colour tables. ValidarArtigo
' checks a code and reports whether it uses size or colour measure types. Callers then build a
' colour-by-size quantity grid with GridTamCor, or get label rows with description, colour, size,
' count and price from dtTamCor or dtArtigo. Every query goes through AcessoDados with the
' connection string set through CS, which must be assigned first. Text parameters have their
' quotes doubled before formatting.
Imports LorveNo_21_bd
Public Class cl_Artigos
    Private myConnectionstring As String = String.Empty
    'Lista de artigos simples
    Const sql_Lista As String = "SELECT CODIGO, NOME FROM ARTIGOS " +
                        "WHERE (INACTIVO = 0) AND (CODREF = N'')"
    'Ler um artigo
    Const sql_Validar As String = "SELECT NOME, CODREF, TMHOR, TMVER FROM ARTIGOS " +
                        "WHERE (CODIGO = N'{0}') AND (ARTOUDES = 0) AND (INACTIVO = 0)"
    'Ler tamanhos 
    Const sql_Horizontal As String = "SELECT MEDTAMCO.POSIMP, REFVIS.MEDIDA FROM MEDTAMCO INNER JOIN " +
                      "REFVIS ON MEDTAMCO.CODMED = REFVIS.MEDIDA AND MEDTAMCO.CODTIPOM = REFVIS.CODTIPOM " +
                      "WHERE (MEDTAMCO.CODTIPOM = '{0}') AND (REFVIS.REF = '{1}') ORDER BY MEDTAMCO.POSIMP, MEDTAMCO.CODMED"
    ''' <summary>
    ''' Same join as sql_Horizontal, but it returns the colour description; {0} is the vertical
    ''' measure type.
    ''' </summary>
    Const sql_Vertical As String = "SELECT MEDTAMCO.DESCRICA, MEDTAMCO.POSIMP FROM MEDTAMCO INNER JOIN " +
                      "REFVIS ON MEDTAMCO.CODMED = REFVIS.MEDIDA AND MEDTAMCO.CODTIPOM = REFVIS.CODTIPOM " +
                      "WHERE (MEDTAMCO.CODTIPOM = '{0}') AND (REFVIS.REF = '{1}') ORDER BY MEDTAMCO.POSIMP, MEDTAMCO.CODMED"

    'Lista dos tamanhos e Cores
    Const sql_TamCor As String = "SELECT ARTIGOS.CODIGO as Código, ARTIGOS.NOME as Descrição , Vertical.DESCRICA AS Cor, Horizontal.DESCRICA AS Tamanho, {1} AS Etiquetas, ARTIGOS.PVP3_COM_IVA AS Preco 
                                  FROM ARTIGOS INNER JOIN MEDTAMCO AS Vertical ON ARTIGOS.MEDVERT = Vertical.CODMED AND ARTIGOS.TMVER = Vertical.CODTIPOM INNER JOIN MEDTAMCO AS Horizontal ON ARTIGOS.TMHOR = Horizontal.CODTIPOM AND ARTIGOS.MEDHOR = Horizontal.CODMED
                                  WHERE (ARTIGOS.ARTOUDES = 0) AND (ARTIGOS.INACTIVO = 0) AND (ARTIGOS.CODREF = N'{0}')
                                  ORDER BY Vertical.POSIMP, Horizontal.POSIMP"

    ''' <summary>
    ''' Returns the same columns as sql_TamCor, with empty colour and size, for an article without
    ''' sizes and colours. Preco is PVP3_COM_IVA times the price factor in {2}.
    ''' </summary>
    Const sql_Artigo As String = "SELECT CODIGO as Código, NOME as Descrição, '' AS Cor, '' AS Tamanho, {1} AS Etiquetas, cast(PVP3_COM_IVA * {2} as money) as Preco FROM ARTIGOS WHERE (CODIGO = N'{0}')"

    Public WriteOnly Property CS() As String
        Set(ByVal value As String)
            myConnectionstring = value
        End Set
    End Property
    ''' <summary>
    ''' Lists active articles whose CODREF is empty.
    ''' </summary>
    Public Function Dt_Lista() As DataTable
        Dim obj As New AcessoDados
        obj.ConectionString = myConnectionstring
        Return obj.DataTable_Get(sql_Lista)
    End Function
    ''' <summary>
    ''' Result of ValidarArtigo: bResult tells whether an active article was read, and sHorizontal
    ''' and sVertical hold the measure types only when bTamanhosCores is True.
    ''' </summary>
    Public Class cArtigo
        Public Property bResult As Boolean
        Public Property sMensagem As String
        Public Property sNome As String
        Public Property bTamanhosCores As Boolean
        Public Property sHorizontal As String
        Public Property sVertical As String
    End Class
    ''' <summary>
    ''' Matches only active articles with ARTOUDES = 0. Any exception is caught and returned as
    ''' bResult False with an error message, so callers test bResult instead of catching.
    ''' </summary>
    Public Function ValidarArtigo(ByVal sCodigo As String) As cArtigo
        Dim mySql As String
        Dim mArtigo As New cArtigo

        Try
            Dim obj As New AcessoDados
            obj.ConectionString = myConnectionstring
            mySql = String.Format(sql_Validar, Replace(sCodigo, "'", "''"))
            Dim dt As DataTable = obj.DataTable_Get(mySql)

            If dt.Rows.Count = 0 Then
                ' não Existe artigo com este código
                mArtigo.bResult = False
                mArtigo.sMensagem = "Artigo não existe"
                ' sHorizontal and sVertical are not assigned on this path and stay Nothing.
                mArtigo.sNome = ""
                mArtigo.bTamanhosCores = False
            Else
                ' Existe Artigo
                With mArtigo
                    .bResult = True
                    .sMensagem = "com sucesso"
                    .sNome = dt.Rows(0).Item("Nome")
                    ' Sizes and colours apply only when CODREF is blank and at least one of TMHOR
                    ' or TMVER is not blank. An article with only TMVER set still gets True, with
                    ' an empty sHorizontal.
                    If dt.Rows(0).Item("CODREF").ToString.Trim = "" And (dt.Rows(0).Item("TMHOR").ToString.Trim > "" Or dt.Rows(0).Item("TMVER").ToString.Trim > "") Then
                        .bTamanhosCores = True
                        .sHorizontal = dt.Rows(0).Item("TMHOR").ToString
                        .sVertical = dt.Rows(0).Item("TMVER").ToString
                    Else
                        .bTamanhosCores = False
                        .sHorizontal = ""
                        .sVertical = ""
                    End If
                End With
            End If
        Catch ex As Exception
            mArtigo.bResult = False
            mArtigo.sMensagem = "Erro ao ler a tabela de artigos"
            mArtigo.sNome = ""
            mArtigo.bTamanhosCores = False
            mArtigo.sHorizontal = ""
            mArtigo.sVertical = ""
        End Try


        Return mArtigo
    End Function

    ''' <summary>
    ''' Column 0 is Cor, followed by one Integer column per horizontal measure, named by MEDIDA and
    ''' ordered by POSIMP. Each colour row gets its description and iQtd in every size cell. A
    ''' repeated measure name makes Columns.Add throw.
    ''' </summary>
    Public Function GridTamCor(ByVal sArtigo As String, ByVal sHor As String, ByVal sVer As String, ByVal iQtd As Integer) As DataTable
        Dim iColunas As Integer = 0
        Dim dtGrid As New DataTable
        dtGrid.Columns.Add("Cor", GetType(String))

        Dim obj As New AcessoDados With {.ConectionString = myConnectionstring}
        Dim mySql As String = String.Format(sql_Horizontal, Replace(sHor, "'", "''"), Replace(sArtigo, "'", "''"))
        Dim dtHor As DataTable = obj.DataTable_Get(mySql)
        iColunas = dtHor.Rows.Count
        ' Definir as colunas deste GRID
        For Each linha As DataRow In dtHor.Rows
            dtGrid.Columns.Add(linha.Item("Medida"), GetType(Integer))
        Next

        'Ler as cores
        mySql = String.Format(sql_Vertical, Replace(sVer, "'", "''"), Replace(sArtigo, "'", "''"))
        Dim dtVer As DataTable = obj.DataTable_Get(mySql)
        For Each linha In dtVer.Rows
            Dim linhaGrid As DataRow = dtGrid.NewRow
            ' Runs from 0 to iColunas inclusive, matching the Cor column plus iColunas measure
            ' columns. With 3 sizes, index 0 is the colour and indexes 1 to 3 get iQtd; with no
            ' sizes only the colour is set.
            For i = 0 To iColunas
                If i = 0 Then
                    linhaGrid.Item(0) = linha("DESCRICA")
                Else
                    linhaGrid.Item(i) = iQtd
                End If
            Next
            dtGrid.Rows.Add(linhaGrid)
        Next

        Return dtGrid

    End Function


    ''' <summary>
    ''' Returns one row per active variant whose CODREF equals sCodigo, and the inner joins drop
    ''' variants missing either measure. Etiquetas is iQuantas on every row; the third format
    ''' argument has no placeholder in sql_TamCor.
    ''' </summary>
    Public Function dtTamCor(ByVal sCodigo As String, ByVal iQuantas As Integer) As DataTable
        Dim obj As New AcessoDados
        obj.ConectionString = myConnectionstring
        Dim mySql = String.Format(sql_TamCor, Replace(sCodigo, "'", "''"), iQuantas, 1)
        Return obj.DataTable_Get(mySql)
    End Function


    Public Function dtArtigo(ByVal sCodigo As String, ByVal iQuantas As Integer) As DataTable
        Dim obj As New AcessoDados
        obj.ConectionString = myConnectionstring
        ' Factor {2} is 1, so Preco equals PVP3_COM_IVA cast to money. The result has the same
        ' columns as dtTamCor, with empty Cor and Tamanho.
        Dim mySql = String.Format(sql_Artigo, Replace(sCodigo, "'", "''"), iQuantas, 1)
        Return obj.DataTable_Get(mySql)
    End Function


End Class
