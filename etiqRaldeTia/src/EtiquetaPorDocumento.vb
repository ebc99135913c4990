' Prints product labels for the lines of a document that Sage100C reads from the database. On load
' it reads a connection string from the ini file named by the form's Tag. It then fills the
' document types, the printers and the .rpt templates, and last the series for the chosen type.
' Leaving the increment or factor box reloads the grid through DocLer, and the user can then
' change the label count for each line. Printing sends each grid row to crPrint, then prints with
' the chosen template and printer and clears the grid.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO

Public Class EtiquetaPorDocumento

    ''' <summary>
    ''' While True, PreencheSerie does nothing, so the SelectedIndex = 0 set during LimpaForm does
    ''' not load the series list; LimpaForm loads it once at its end.
    ''' </summary>
    Private Loading As Boolean = False
    ''' <summary>
    ''' Set once in Load and passed to crPrint again in Imprimir, so the lookups and the printing
    ''' use the same database.
    ''' </summary>
    Private myCs As String = String.Empty
    Private oSage As New Sage100C

    ''' <summary>
    ''' Each type change reloads the series list, except while Loading is True.
    ''' </summary>
    Private Sub cbTipoDoc_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbTipoDoc.SelectedValueChanged
        PreencheSerie()
    End Sub
    ''' <summary>
    ''' Enter works like Tab only because Load sets KeyPreview. SuppressKeyPress stops the Enter
    ''' from also reaching the focused control.
    ''' </summary>
    Private Sub EtiquetaPorDocumento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Both boxes share this handler. A blank increment becomes 0 before DocLer receives it, but a
    ''' blank factor is passed on as it is.
    ''' </summary>
    Private Sub tb_Acrescimo_Validated(sender As Object, e As EventArgs) Handles tb_Acrescimo.Validated, tb_Fator.Validated
        If tb_Acrescimo.Text.ToString.Trim = "" Then
            tb_Acrescimo.Text = 0
        End If
        CarregaGrelha()
    End Sub
    ''' <summary>
    ''' Needs a selected type and series, because both SelectedValue values are turned into strings.
    ''' The returned table must have the Código, Descrição and Etiquetas columns.
    ''' </summary>
    Private Sub CarregaGrelha()
        With Grelha
            .BorderStyle = BorderStyle.None
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful
            .EnableAutoSize = True
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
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

            .BackColor = BackColor
            .DataSource = oSage.DocLer(cbTipoDoc.SelectedValue.ToString, cbSerie.SelectedValue.ToString, tb_numero.Text, tb_ano.Text, tb_Acrescimo.Text, tb_Fator.Text)
            ' Code and description are read-only, so in practice only the label count (and any
            ' column not named here) can be edited before printing.
            .TableDescriptor.Columns.Item("Código").ReadOnly = True
            .TableDescriptor.Columns.Item("Código").Width = 100
            .TableDescriptor.Columns.Item("Descrição").ReadOnly = True
            .TableDescriptor.Columns.Item("Descrição").Width = 300
            .TableDescriptor.Columns.Item("Etiquetas").Width = 75
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' A new PrintDocument starts on the system default printer, so comparing names preselects that
    ''' printer in the list.
    ''' </summary>
    Private Sub PreencheImpressoras()
        Me.cb_Impressoras.Items.Clear()
        Dim printDoc As New PrintDocument
        Dim myPrinter As String
        For Each myPrinter In PrinterSettings.InstalledPrinters
            cb_Impressoras.Items.Add(myPrinter)
            If printDoc.PrinterSettings.PrinterName = myPrinter Then
                cb_Impressoras.SelectedItem = printDoc.PrinterSettings.PrinterName
            End If
        Next
    End Sub
    Private Sub PreencheModelos()
        ' The path is built from the working directory, not the program folder. Imprimir builds
        ' the same mapas path, so the two must stay in step.
        Dim CurrentDir As String = IO.Directory.GetCurrentDirectory() + "\mapas"
        Dim Folder As New System.IO.DirectoryInfo(CurrentDir)
        ' A missing folder gives an empty list, and then no template is selected.
        Dim rptFiles() As FileInfo = If(Folder.Exists, Folder.GetFiles("*.rpt"), New FileInfo() {})
        Cb_Modelos.Items.Clear()
        Dim rptFile As FileInfo
        For Each rptFile In rptFiles
            Me.Cb_Modelos.Items.Add(rptFile.Name)
        Next
        If Cb_Modelos.Items.Count > 0 Then Me.Cb_Modelos.SelectedIndex = 0
    End Sub
    Private Sub PreencheSerie()
        If Loading = False Then
            With cbSerie
                .MultiColumn = True
                .ShowColumnHeader = True
                .DataSource = oSage.SerieLer(cbTipoDoc.SelectedValue.ToString)
                .DisplayMember = "Nome"
                .ValueMember = "Código"
                ' Setting the index makes the first series the current value, which CarregaGrelha
                ' needs.
                .SelectedIndex = 0
            End With
        End If
    End Sub
    Private Sub PreencheTipoDoc()
        With cbTipoDoc
            .MultiColumn = True
            .ShowColumnHeader = True
            .DataSource = oSage.TipoDocLer
            .DisplayMember = "Nome"
            .ValueMember = "Código"
            ' Setting the index raises SelectedValueChanged, which would call PreencheSerie.
            ' During LimpaForm the Loading flag makes that call return at once.
            .SelectedIndex = 0
        End With
    End Sub
    Private Sub EtiquetaPorDocumento_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oIni As New LorveNo_21_ini.ini
        oIni.FicheiroIni = Me.Tag
        myCs = oIni.Get_ConnectionString("SQL")
        oIni = Nothing
        oSage.CS = myCs
        Me.KeyPreview = True 'Necessario para capturar Key_Press no formulario
        LimpaForm()
    End Sub
    ''' <summary>
    ''' Loading is cleared only after all lists are filled, so the series are loaded once, by the
    ''' final call.
    ''' </summary>
    Private Sub LimpaForm()
        Loading = True
        Call PreencheTipoDoc()
        PreencheImpressoras()
        Call PreencheModelos()
        tb_numero.Text = ""
        tb_ano.Text = Now.Year
        tb_Acrescimo.Text = ""
        Grelha.DataSource = Nothing
        Loading = False
        PreencheSerie()
    End Sub

    Private Sub Imprimir(sender As Object, e As EventArgs) Handles bt_Imprimir.Click
        ' Does nothing until a document has been loaded into the grid.
        If Grelha.DataSource IsNot Nothing Then
            Dim oDT As DataTable
            ' The form is disabled while printing, and the Finally block enables it again even if
            ' printing throws.
            Me.Enabled = False
            Try
                oDT = Grelha.DataSource
                Dim oEtiq As New EtiqPrint.crPrint With {
                    .ConnectionString = myCs,
                    .FicheiroIni = Me.Tag
                }
                Dim codigo As String = String.Empty
                ' codigo starts empty, and each Etiqueta_Add call receives the value returned by
                ' the one before. The last value is what Imprime receives. Each row must have a
                ' Preco that converts to Double.
                For Each LinhaDoc As DataRow In oDT.Rows
                    codigo = oEtiq.Etiqueta_Add(codigo, LinhaDoc("Código").ToString, LinhaDoc("Etiquetas"), CDbl(LinhaDoc("Preco")))
                Next
                Dim enderecoModeloEtiqueta As String = IO.Directory.GetCurrentDirectory() + "\mapas\" + Cb_Modelos.Text
                oEtiq.Imprime(enderecoModeloEtiqueta, cb_Impressoras.Text.ToString, codigo)
                oEtiq = Nothing
                ' Clearing the grid means the same document can only be printed again after it is
                ' reloaded.
                Grelha.DataSource = Nothing
            Finally
                Me.Enabled = True
            End Try
            tb_numero.Select()
        End If
    End Sub

    Private Sub tb_numero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_numero.KeyPress
        ' Only digits and Backspace are let through as keys.
        If e.KeyChar <> ChrW(Keys.Back) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub tb_ano_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_ano.KeyPress
        If e.KeyChar <> ChrW(Keys.Back) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub tb_Acrescimo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_Acrescimo.KeyPress
        If e.KeyChar <> ChrW(Keys.Back) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' A blank document number becomes 1 when the box is left.
    ''' </summary>
    Private Sub tb_numero_Validating(sender As Object, e As CancelEventArgs) Handles tb_numero.Validating
        If tb_numero.Text.ToString.Trim = "" Then
            tb_numero.Text = 1
        End If
    End Sub

    Private Sub tb_Fator_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_Fator.KeyPress
        ' A comma is allowed as the decimal mark, so the factor can be typed as 1,5.
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "," AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
End Class
