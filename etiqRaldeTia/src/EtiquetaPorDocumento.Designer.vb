<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EtiquetaPorDocumento
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim MetroColorTable1 As Syncfusion.Windows.Forms.MetroColorTable = New Syncfusion.Windows.Forms.MetroColorTable()
        Dim MetroColorTable2 As Syncfusion.Windows.Forms.MetroColorTable = New Syncfusion.Windows.Forms.MetroColorTable()
        Me.pTitulo = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.gradientPanel5 = New Syncfusion.Windows.Forms.Tools.GradientPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbTipoDoc = New Syncfusion.Windows.Forms.Tools.MultiColumnComboBox()
        Me.cbSerie = New Syncfusion.Windows.Forms.Tools.MultiColumnComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GradientPanel1 = New Syncfusion.Windows.Forms.Tools.GradientPanel()
        Me.Grelha = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.tb_numero = New System.Windows.Forms.TextBox()
        Me.tb_ano = New System.Windows.Forms.TextBox()
        Me.tb_Acrescimo = New System.Windows.Forms.TextBox()
        Me.Cb_Modelos = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cb_Impressoras = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv()
        Me.bt_Imprimir = New FontAwesome.Sharp.IconButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tb_Fator = New System.Windows.Forms.TextBox()
        Me.pTitulo.SuspendLayout()
        CType(Me.gradientPanel5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTipoDoc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSerie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.GradientPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grelha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Cb_Modelos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cb_Impressoras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pTitulo
        '
        Me.pTitulo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pTitulo.Controls.Add(Me.Label20)
        Me.pTitulo.Controls.Add(Me.gradientPanel5)
        Me.pTitulo.Location = New System.Drawing.Point(12, 12)
        Me.pTitulo.Name = "pTitulo"
        Me.pTitulo.Size = New System.Drawing.Size(998, 27)
        Me.pTitulo.TabIndex = 12
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label20.Location = New System.Drawing.Point(0, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(76, 16)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Documento"
        '
        'gradientPanel5
        '
        Me.gradientPanel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.gradientPanel5.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.gradientPanel5.BorderColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.gradientPanel5.BorderSides = System.Windows.Forms.Border3DSide.Top
        Me.gradientPanel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.gradientPanel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gradientPanel5.Location = New System.Drawing.Point(0, 24)
        Me.gradientPanel5.Name = "gradientPanel5"
        Me.gradientPanel5.Size = New System.Drawing.Size(998, 3)
        Me.gradientPanel5.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 15)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Documento"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 15)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Série"
        '
        'cbTipoDoc
        '
        Me.cbTipoDoc.AllowFiltering = False
        Me.cbTipoDoc.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.cbTipoDoc.BackColor = System.Drawing.Color.White
        Me.cbTipoDoc.BeforeTouchSize = New System.Drawing.Size(218, 21)
        Me.cbTipoDoc.Filter = Nothing
        Me.cbTipoDoc.FlatStyle = Syncfusion.Windows.Forms.Tools.ComboFlatStyle.Flat
        Me.cbTipoDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoDoc.Location = New System.Drawing.Point(150, 45)
        Me.cbTipoDoc.MetroColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.cbTipoDoc.Name = "cbTipoDoc"
        Me.cbTipoDoc.ScrollMetroColorTable = MetroColorTable1
        Me.cbTipoDoc.Size = New System.Drawing.Size(218, 21)
        Me.cbTipoDoc.Style = Syncfusion.Windows.Forms.VisualStyle.Metro
        Me.cbTipoDoc.TabIndex = 1
        Me.cbTipoDoc.ThemeName = "Metro"
        '
        'cbSerie
        '
        Me.cbSerie.AllowFiltering = False
        Me.cbSerie.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.cbSerie.BackColor = System.Drawing.Color.White
        Me.cbSerie.BeforeTouchSize = New System.Drawing.Size(218, 21)
        Me.cbSerie.Filter = Nothing
        Me.cbSerie.FlatStyle = Syncfusion.Windows.Forms.Tools.ComboFlatStyle.Flat
        Me.cbSerie.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSerie.Location = New System.Drawing.Point(150, 72)
        Me.cbSerie.MetroColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.cbSerie.Name = "cbSerie"
        Me.cbSerie.ScrollMetroColorTable = MetroColorTable2
        Me.cbSerie.Size = New System.Drawing.Size(218, 21)
        Me.cbSerie.Style = Syncfusion.Windows.Forms.VisualStyle.Metro
        Me.cbSerie.TabIndex = 2
        Me.cbSerie.ThemeName = "Metro"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 15)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Número"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 131)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 15)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Ano"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 157)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 15)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Acréscimo"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.GradientPanel1)
        Me.Panel1.Location = New System.Drawing.Point(12, 178)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(998, 27)
        Me.Panel1.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label6.Location = New System.Drawing.Point(0, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Artigos"
        '
        'GradientPanel1
        '
        Me.GradientPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.GradientPanel1.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.GradientPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.GradientPanel1.BorderSides = System.Windows.Forms.Border3DSide.Top
        Me.GradientPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GradientPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GradientPanel1.Location = New System.Drawing.Point(0, 24)
        Me.GradientPanel1.Name = "GradientPanel1"
        Me.GradientPanel1.Size = New System.Drawing.Size(998, 3)
        Me.GradientPanel1.TabIndex = 12
        '
        'Grelha
        '
        Me.Grelha.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grelha.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grelha.BackColor = System.Drawing.SystemColors.Window
        Me.Grelha.Location = New System.Drawing.Point(12, 211)
        Me.Grelha.Name = "Grelha"
        Me.Grelha.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grelha.Size = New System.Drawing.Size(998, 327)
        Me.Grelha.TabIndex = 6
        Me.Grelha.Text = "GridGroupingControl1"
        Me.Grelha.UseRightToLeftCompatibleTextBox = True
        Me.Grelha.VersionInfo = "16.4460.0.42"
        '
        'tb_numero
        '
        Me.tb_numero.Location = New System.Drawing.Point(150, 100)
        Me.tb_numero.Name = "tb_numero"
        Me.tb_numero.Size = New System.Drawing.Size(50, 20)
        Me.tb_numero.TabIndex = 3
        '
        'tb_ano
        '
        Me.tb_ano.Location = New System.Drawing.Point(150, 126)
        Me.tb_ano.Name = "tb_ano"
        Me.tb_ano.Size = New System.Drawing.Size(50, 20)
        Me.tb_ano.TabIndex = 4
        '
        'tb_Acrescimo
        '
        Me.tb_Acrescimo.Location = New System.Drawing.Point(150, 152)
        Me.tb_Acrescimo.Name = "tb_Acrescimo"
        Me.tb_Acrescimo.Size = New System.Drawing.Size(50, 20)
        Me.tb_Acrescimo.TabIndex = 5
        '
        'Cb_Modelos
        '
        Me.Cb_Modelos.BackColor = System.Drawing.Color.White
        Me.Cb_Modelos.BeforeTouchSize = New System.Drawing.Size(218, 19)
        Me.Cb_Modelos.Location = New System.Drawing.Point(584, 72)
        Me.Cb_Modelos.Name = "Cb_Modelos"
        Me.Cb_Modelos.Size = New System.Drawing.Size(218, 19)
        Me.Cb_Modelos.Style = Syncfusion.Windows.Forms.VisualStyle.Metro
        Me.Cb_Modelos.TabIndex = 27
        Me.Cb_Modelos.Text = "ComboBoxAdv1"
        Me.Cb_Modelos.ThemeName = "Metro"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(464, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 15)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Impressora"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(464, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 15)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Modelo"
        '
        'cb_Impressoras
        '
        Me.cb_Impressoras.BackColor = System.Drawing.Color.White
        Me.cb_Impressoras.BeforeTouchSize = New System.Drawing.Size(218, 19)
        Me.cb_Impressoras.Location = New System.Drawing.Point(584, 47)
        Me.cb_Impressoras.Name = "cb_Impressoras"
        Me.cb_Impressoras.Size = New System.Drawing.Size(218, 19)
        Me.cb_Impressoras.Style = Syncfusion.Windows.Forms.VisualStyle.Metro
        Me.cb_Impressoras.TabIndex = 27
        Me.cb_Impressoras.Text = "ComboBoxAdv1"
        Me.cb_Impressoras.ThemeName = "Metro"
        '
        'bt_Imprimir
        '
        Me.bt_Imprimir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Imprimir.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.bt_Imprimir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_Imprimir.ForeColor = System.Drawing.Color.White
        Me.bt_Imprimir.IconChar = FontAwesome.Sharp.IconChar.Print
        Me.bt_Imprimir.IconColor = System.Drawing.Color.White
        Me.bt_Imprimir.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.bt_Imprimir.IconSize = 24
        Me.bt_Imprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_Imprimir.Location = New System.Drawing.Point(879, 544)
        Me.bt_Imprimir.Name = "bt_Imprimir"
        Me.bt_Imprimir.Size = New System.Drawing.Size(131, 42)
        Me.bt_Imprimir.TabIndex = 28
        Me.bt_Imprimir.Text = "Imprimir"
        Me.bt_Imprimir.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(464, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 15)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Fator"
        '
        'tb_Fator
        '
        Me.tb_Fator.Location = New System.Drawing.Point(584, 97)
        Me.tb_Fator.Name = "tb_Fator"
        Me.tb_Fator.Size = New System.Drawing.Size(91, 20)
        Me.tb_Fator.TabIndex = 4
        Me.tb_Fator.Text = "1"
        '
        'EtiquetaPorDocumento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1022, 598)
        Me.Controls.Add(Me.bt_Imprimir)
        Me.Controls.Add(Me.Cb_Modelos)
        Me.Controls.Add(Me.cb_Impressoras)
        Me.Controls.Add(Me.tb_Fator)
        Me.Controls.Add(Me.tb_Acrescimo)
        Me.Controls.Add(Me.tb_ano)
        Me.Controls.Add(Me.tb_numero)
        Me.Controls.Add(Me.Grelha)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cbSerie)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cbTipoDoc)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pTitulo)
        Me.Name = "EtiquetaPorDocumento"
        Me.Text = "EtiquetaPorDocumento"
        Me.pTitulo.ResumeLayout(False)
        Me.pTitulo.PerformLayout()
        CType(Me.gradientPanel5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTipoDoc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSerie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.GradientPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grelha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Cb_Modelos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cb_Impressoras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pTitulo As Panel
    Private WithEvents Label20 As Label
    Private WithEvents gradientPanel5 As Syncfusion.Windows.Forms.Tools.GradientPanel
    Friend WithEvents Label7 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cbTipoDoc As Syncfusion.Windows.Forms.Tools.MultiColumnComboBox
    Friend WithEvents cbSerie As Syncfusion.Windows.Forms.Tools.MultiColumnComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Panel1 As Panel
    Private WithEvents Label6 As Label
    Private WithEvents GradientPanel1 As Syncfusion.Windows.Forms.Tools.GradientPanel
    Friend WithEvents Grelha As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents tb_numero As TextBox
    Friend WithEvents tb_ano As TextBox
    Friend WithEvents tb_Acrescimo As TextBox
    Friend WithEvents Cb_Modelos As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Friend WithEvents Label4 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents cb_Impressoras As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Friend WithEvents bt_Imprimir As FontAwesome.Sharp.IconButton
    Friend WithEvents Label9 As Label
    Friend WithEvents tb_Fator As TextBox
End Class
