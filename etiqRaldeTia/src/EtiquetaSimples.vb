' Prints simple labels for one article at a time. Load reads the SQL connection string from the
' ini file whose path is in the form's Tag. Validating the code box stores the article result in
' oRes. The count box's Validating handler then reads oRes to build the label grid, so the code
' must be validated before the count. Printing walks the bound DataTable, adds each row to one
' label string through crPrint, and sends that string with the chosen .rpt template to the chosen
' printer.
Imports LorveNo_21_ini
Imports System.ComponentModel
Imports LorveNo_22_Listas
Imports System.IO
Imports System.Drawing.Printing
Imports Syncfusion.Grouping
Imports EtiqPrint.crPrint
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Tools

Public Class EtiquetaSimples
    ''' <summary>
    ''' Shared by loading, the article list, validation and grid building. Its CS is set in Load
    ''' before any query runs.
    ''' </summary>
    Dim oArt As New cl_Artigos
    Dim myCs As String = String.Empty
    ''' <summary>
    ''' Holds the result of the last code validation. It is Nothing when the code is blank, which
    ''' stops a grid from being built.
    ''' </summary>
    Dim oRes As cl_Artigos.cArtigo
    Private Sub EtiquetaSimples_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        KeyPreview = True
        oArt.CS = Tag
        Dim oIniFile As New ini
        oIniFile.FicheiroIni = Tag
        ' The connection string is kept in myCs because printing passes it to crPrint as well. Tag
        ' is also handed on there as FicheiroIni.
        myCs = oIniFile.Get_ConnectionString("SQL")
        oIniFile = Nothing
        oArt.CS = myCs
        LimpaForm()
    End Sub
    ''' <summary>
    ''' The chosen record's CODIGO goes into the code box, and a TAB moves focus out so
    ''' Tb_Codigo_Validating checks it. Any exception while reading the record clears the box
    ''' instead.
    ''' </summary>
    Private Sub Lista_Artigos(sender As Object, e As EventArgs) Handles bt_Lista.Click
        Dim dtArts As DataTable = oArt.Dt_Lista
        Dim oL As New Lista
        oL.Lista_Prepara(dtArts)
        oL.Titulo = "Lista de Artigos"
        Dim oRegisto As Record = oL.Lista_Mostra
        Try
            Tb_Codigo.Text = oRegisto.GetValue("CODIGO").ToString
            Tb_Codigo.Select()
            SendKeys.Send("{TAB}")
        Catch ex As Exception
            Tb_Codigo.Text = ""
        End Try
    End Sub
    Private Sub LimpaForm()
        Tb_Codigo.Text = ""
        tb_NumeroEtiquetas.Text = ""
        lb_descricao.Text = ""
        ' The printer and template lists are rebuilt on every clear, so any change on disk or in
        ' installed printers shows up.
        PreencheImpressoras()
        PreencheModelos()
        Tb_Codigo.Select()
    End Sub
    ''' <summary>
    ''' With KeyPreview set in Load, the form sees Enter first and turns it into TAB. Each Enter
    ''' therefore moves on and raises the next control's Validating event.
    ''' </summary>
    Private Sub EtiquetaSimples_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub Tb_Codigo_Validated(sender As Object, e As EventArgs) Handles Tb_Codigo.Validated
    End Sub
    Private Sub Tb_Codigo_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Codigo.Validating
        ' A blank code does not cancel validation, so focus may leave the box while the description
        ' keeps its previous value. oRes is cleared, so no grid is built for a blank code.
        If Tb_Codigo.Text.ToString.Trim = "" Then
            oRes = Nothing
            Tb_Codigo.Select()
            Exit Sub
        End If
        ' ValidarArtigo returns a cArtigo carrying bResult, sMensagem, sNome and bTamanhosCores.
        ' On failure, Cancel keeps focus in the code box.
        oRes = oArt.ValidarArtigo(Tb_Codigo.Text.ToString.Trim)
        If Not oRes.bResult Then
            MsgBox(oRes.sMensagem, MsgBoxStyle.Critical, "Emissor de Etiquetas")
            Tb_Codigo.Select()
            e.Cancel = True
            Exit Sub
        Else
            lb_descricao.Text = oRes.sNome
            e.Cancel = False
        End If
    End Sub
    Private Sub tb_NumeroEtiquetas_Validating(sender As Object, e As CancelEventArgs) Handles tb_NumeroEtiquetas.Validating
        ' A blank count is written back as 0, so it passes the numeric check and the grid is built
        ' with a count of 0.
        If tb_NumeroEtiquetas.Text.ToString.Trim = "" Then tb_NumeroEtiquetas.Text = 0
        ' A count that is not a number keeps focus in the box.
        If Not IsNumeric(tb_NumeroEtiquetas.Text) Then
            e.Cancel = True
            Exit Sub
        End If
        ' No article validated yet, or its code was cleared.
        If oRes Is Nothing Then Exit Sub
        Dim tb As DataTable
        ' bTamanhosCores chooses dtTamCor, otherwise dtArtigo; both receive the code and the
        ' count.
        If oRes.bTamanhosCores Then
            tb = oArt.dtTamCor(Tb_Codigo.Text.ToString, CInt(tb_NumeroEtiquetas.Text.ToString))
        Else
            tb = oArt.dtArtigo(Tb_Codigo.Text.ToString, CInt(tb_NumeroEtiquetas.Text.ToString))
        End If
        DrawGrelha(tb)
    End Sub
    ''' <summary>
    ''' The bound table must have Código, Descrição, Cor, Tamanho, Etiquetas and Preco columns,
    ''' because each is looked up by name. Etiquetas stays editable, so a row's count can be changed
    ''' before printing. Preco is formatted with two decimals and then removed from the visible
    ''' columns, yet it stays in the table and is still printed.
    ''' </summary>
    Private Sub DrawGrelha(ByVal Dt As DataTable)
        With Grelha
            .BorderStyle = BorderStyle.None
            .GridVisualStyles = GridVisualStyles.Office2007
            .EnableAutoSize = True
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .ShowGroupDropArea = False
            .TableOptions.AllowSortColumns = False
            .Table.DefaultRecordRowHeight = 20
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.SelectionBackColor = Color.Gray
            .TableDescriptor.AllowEdit = True
            .TableDescriptor.AllowNew = False
            .TableDescriptor.AllowRemove = False
            .TopLevelGroupOptions.ShowCaption = False
            .GridGroupDropArea.DragColumnHeaderText = "Arraste para aqui para ordenar..."
            .BackColor = Me.BackColor
            .DataSource = Dt
            .TableDescriptor.Columns("Código").ReadOnly = True
            .TableDescriptor.Columns("Código").Width = 100
            .TableDescriptor.Columns("Descrição").ReadOnly = True
            .TableDescriptor.Columns("Descrição").Width = 250
            .TableDescriptor.Columns("Cor").ReadOnly = True
            .TableDescriptor.Columns("Cor").Width = 100
            .TableDescriptor.Columns("Tamanho").ReadOnly = True
            .TableDescriptor.Columns("Tamanho").Width = 100
            .TableDescriptor.Columns("Etiquetas").Width = 75
            .TableDescriptor.Columns("Preco").ReadOnly = False
            .TableDescriptor.Columns("Preco").Width = 75
            .TableDescriptor.Columns("Preco").MaxLength = 6
            .TableDescriptor.Columns("Preco").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Preco").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Preco").Appearance.AnyRecordFieldCell.Format = "#0.00"
            .TableDescriptor.VisibleColumns.Remove("Preco")
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Unbinding the grid first makes the print button do nothing until a new grid is built.
    ''' </summary>
    Private Sub Limpar()
        Grelha.DataSource = Nothing
        LimpaForm()
    End Sub
    Private Sub bt_Limpar_Click(sender As Object, e As EventArgs)
        Limpar()
    End Sub
    Private Sub PreencheImpressoras()
        cb_Impressoras.Items.Clear()
        ' A new PrintDocument's settings name the default printer, so that printer is preselected.
        Dim printDoc As New PrintDocument()
        Dim pName As String
        For Each pName In PrinterSettings.InstalledPrinters
            cb_Impressoras.Items.Add(pName)
            If printDoc.PrinterSettings.PrinterName = pName Then
                cb_Impressoras.SelectedItem = printDoc.PrinterSettings.PrinterName
            End If
        Next
    End Sub
    Private Sub PreencheModelos()
        ' Templates are the .rpt files in "mapas" under the current directory. With no such file,
        ' none is selected.
        Dim strPath As String = Directory.GetCurrentDirectory & "\mapas"
        Dim di As New DirectoryInfo(strPath)
        ' A missing folder yields an empty array rather than an exception from GetFiles.
        Dim diar1 As FileInfo() = If(di.Exists, di.GetFiles("*.rpt"), New FileInfo() {})
        Cb_Modelos.Items.Clear()
        For Each dra As FileInfo In diar1
            Cb_Modelos.Items.Add(dra.Name)
        Next
        If Cb_Modelos.Items.Count > 0 Then Cb_Modelos.SelectedIndex = 0
    End Sub
    Private Sub bt_Imprimir_Click(sender As Object, e As EventArgs) Handles bt_Imprimir.Click
        If Grelha.DataSource Is Nothing Then Exit Sub
        ' The form is disabled while labels are sent, and Finally re-enables it even if printing
        ' throws.
        Me.Enabled = False
        Try
            Dim Dt As DataTable = Grelha.DataSource
            Dim oEti As New EtiqPrint.crPrint
            oEti.ConnectionString = myCs
            oEti.FicheiroIni = Tag
            Dim sEtis As String = String.Empty
            For Each row As DataRow In Dt.Rows
                ' Etiqueta_Add returns the string built so far extended with this row's code,
                ' count and price. A non-numeric Etiquetas or Preco throws here, so nothing is
                ' printed.
                sEtis = oEti.Etiqueta_Add(sEtis, row.Item("Código").ToString, CInt(row.Item("Etiquetas")), CDec(row.Item("Preco")))
            Next
            ' The template path uses the same mapas folder that PreencheModelos listed.
            Dim s As String = Directory.GetCurrentDirectory() & "\mapas\" & Cb_Modelos.Text
            oEti.Imprime(s, cb_Impressoras.Text.ToString, sEtis)
            oEti = Nothing
            ' Unbinding after printing makes a second click exit at the first check until a new
            ' grid exists.
            Grelha.DataSource = Nothing
        Finally
            Me.Enabled = True
        End Try
        Tb_Codigo.Select()
    End Sub
    Private Sub CalcularPreco(ByVal r As DataRow)

    End Sub
End Class
