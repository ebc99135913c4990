' Queues price labels for an article in the isi_Etiquetas table, prints them through a report,
' then deletes them. Etiqueta_Add writes the rows under one Guid held in myGuidId. Imprime passes
' that Guid to the report as a braced free parameter and, on success, calls Etiqueta_del to delete
' every row with that Guid. ConnectionString must be set before adding or deleting, and
' FicheiroIni before printing.
Imports LorveNo_21_bd
Imports LorsaVio
Imports System.Data.SqlClient

Public Class crPrint

    Private myCs As String = String.Empty
    Private myFicheiroIni As String = String.Empty
    Private myGuidId As String
    Const sqlEtiquetaAdd As String = "SELECT Guid, Artigo, Etiq_Numero, Preco FROM isi_Etiquetas WHERE (Artigo = N'')"
    Const sqlEtiquetaDel As String = "delete FROM isi_Etiquetas WHERE (Guid = '{0}') "

    Public WriteOnly Property ConnectionString() As String
        Set(ByVal value As String)
            myCs = value
        End Set
    End Property

    Public WriteOnly Property FicheiroIni() As String
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    Public ReadOnly Property Etiq_Id As String
        Get
            Return myGuidId
        End Get
    End Property

    Public Function Etiqueta_Add(sId As String, sCodigo As String, iQuantasEtiquetas As Integer, Preco As Decimal) As String

        ' The Guid is created once per instance and reused by later calls, because Nothing also
        ' equals "" in VB. Several articles added before printing therefore share one batch, and
        ' the Guid is not cleared after deletion.
        If myGuidId = "" Then myGuidId = System.Guid.NewGuid.ToString

        Dim db As New AcessoDados
        db.ConectionString = myCs
        Dim bTab As DataTable = db.DataTable_Get(sqlEtiquetaAdd)
        Dim bRow As DataRow

        ' Each requested label gets its own row, numbered from 1; a count of zero or less adds no
        ' rows.
        For i As Integer = 1 To iQuantasEtiquetas
            bRow = bTab.NewRow
            bRow.Item("Guid") = myGuidId
            bRow.Item("Artigo") = sCodigo
            bRow.Item("Etiq_Numero") = i
            bRow.Item("Preco") = Preco
            bTab.Rows.Add(bRow)
        Next
        bTab.TableName = "isi_Etiquetas"
        If db.DataTable_BulkSave(bTab, "") = False Then
            MsgBox(db.UltimoResultado.Mensagem, MsgBoxStyle.Critical, "Impressão")
        End If
        db = Nothing
        ' Returns the caller's sId unchanged; the batch key is read through Etiq_Id.
        Return sId
    End Function

    Public Function Etiqueta_del() As Boolean
        Dim db As New AcessoDados
        db.ConectionString = myCs
        Dim sSql As String = String.Format(sqlEtiquetaDel, myGuidId)
        Return db.ExecutaSql(sSql)
    End Function


    Public Function Imprime(sMapa As String, sNomeImpressora As String, sParametro As String) As Boolean
        Dim myCr As New LorsaVio.Cristal
        myCr.FicheiroIni = myFicheiroIni
        myCr.NomeDoMapa = sMapa
        myCr.Destino = Cristal.TipoDestino.Impressora_Directa
        myCr.NomeImpressora = sNomeImpressora
        myCr.ParametrosLIvres.Add("{" & myGuidId & "}")
        Dim wResult As Cristal.cristal_Result = myCr.ExecutaMapa
        If wResult.bResult = False Then
            MsgBox(wResult.sMensagemErro)
        Else
            ' Rows are deleted only after a successful print, so a failed print leaves them in the
            ' table.
            Etiqueta_del()
        End If
        Return wResult.bResult
    End Function

End Class
