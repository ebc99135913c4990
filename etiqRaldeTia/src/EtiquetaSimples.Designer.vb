<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EtiquetaSimples
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lb_Codigo = New System.Windows.Forms.Label()
        Me.Tb_Codigo = New System.Windows.Forms.TextBox()
        Me.bt_Lista = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tb_NumeroEtiquetas = New System.Windows.Forms.TextBox()
        Me.lb_descricao = New System.Windows.Forms.Label()
        Me.Grelha = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.cb_Impressoras = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Cb_Modelos = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.bt_Imprimir = New FontAwesome.Sharp.IconButton()
        CType(Me.Grelha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cb_Impressoras, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Cb_Modelos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lb_Codigo
        '
        Me.lb_Codigo.AutoSize = True
        Me.lb_Codigo.Location = New System.Drawing.Point(13, 13)
        Me.lb_Codigo.Name = "lb_Codigo"
        Me.lb_Codigo.Size = New System.Drawing.Size(85, 13)
        Me.lb_Codigo.TabIndex = 0
        Me.lb_Codigo.Text = "Código de Artigo"
        '
        'Tb_Codigo
        '
        Me.Tb_Codigo.Location = New System.Drawing.Point(105, 10)
        Me.Tb_Codigo.Name = "Tb_Codigo"
        Me.Tb_Codigo.Size = New System.Drawing.Size(129, 20)
        Me.Tb_Codigo.TabIndex = 0
        Me.Tb_Codigo.Text = "wwwwwwwwwwwwwww"
        '
        'bt_Lista
        '
        Me.bt_Lista.Location = New System.Drawing.Point(240, 8)
        Me.bt_Lista.Name = "bt_Lista"
        Me.bt_Lista.Size = New System.Drawing.Size(23, 23)
        Me.bt_Lista.TabIndex = 2
        Me.bt_Lista.TabStop = False
        Me.bt_Lista.Text = "..."
        Me.bt_Lista.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Número Etiquetas"
        '
        'tb_NumeroEtiquetas
        '
        Me.tb_NumeroEtiquetas.Location = New System.Drawing.Point(105, 36)
        Me.tb_NumeroEtiquetas.MaxLength = 6
        Me.tb_NumeroEtiquetas.Name = "tb_NumeroEtiquetas"
        Me.tb_NumeroEtiquetas.Size = New System.Drawing.Size(44, 20)
        Me.tb_NumeroEtiquetas.TabIndex = 1
        '
        'lb_descricao
        '
        Me.lb_descricao.AutoSize = True
        Me.lb_descricao.Location = New System.Drawing.Point(270, 13)
        Me.lb_descricao.Name = "lb_descricao"
        Me.lb_descricao.Size = New System.Drawing.Size(55, 13)
        Me.lb_descricao.TabIndex = 4
        Me.lb_descricao.Text = "Descricão"
        '
        'Grelha
        '
        Me.Grelha.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grelha.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grelha.BackColor = System.Drawing.SystemColors.Window
        Me.Grelha.Location = New System.Drawing.Point(16, 63)
        Me.Grelha.Name = "Grelha"
        Me.Grelha.ShowCurrentCellBorderBehavior = CType(4, Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder)
        Me.Grelha.Size = New System.Drawing.Size(772, 310)
        Me.Grelha.TabIndex = 5
        Me.Grelha.Text = "GridGroupingControl1"
        Me.Grelha.UseRightToLeftCompatibleTextBox = True
        Me.Grelha.VersionInfo = "16.4460.0.42"
        '
        'cb_Impressoras
        '
        Me.cb_Impressoras.BackColor = System.Drawing.Color.White
        Me.cb_Impressoras.BeforeTouchSize = New System.Drawing.Size(218, 19)
        Me.cb_Impressoras.Location = New System.Drawing.Point(273, 36)
        Me.cb_Impressoras.Name = "cb_Impressoras"
        Me.cb_Impressoras.Size = New System.Drawing.Size(218, 19)
        Me.cb_Impressoras.Style = Syncfusion.Windows.Forms.VisualStyle.Metro
        Me.cb_Impressoras.TabIndex = 29
        Me.cb_Impressoras.Text = "ComboBoxAdv1"
        Me.cb_Impressoras.ThemeName = "Metro"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(194, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 15)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Impressora"
        '
        'Cb_Modelos
        '
        Me.Cb_Modelos.BackColor = System.Drawing.Color.White
        Me.Cb_Modelos.BeforeTouchSize = New System.Drawing.Size(218, 19)
        Me.Cb_Modelos.Location = New System.Drawing.Point(555, 37)
        Me.Cb_Modelos.Name = "Cb_Modelos"
        Me.Cb_Modelos.Size = New System.Drawing.Size(218, 19)
        Me.Cb_Modelos.Style = Syncfusion.Windows.Forms.VisualStyle.Metro
        Me.Cb_Modelos.TabIndex = 31
        Me.Cb_Modelos.Text = "ComboBoxAdv1"
        Me.Cb_Modelos.ThemeName = "Metro"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(500, 39)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 15)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Modelo"
        '
        'bt_Imprimir
        '
        Me.bt_Imprimir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Imprimir.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.bt_Imprimir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_Imprimir.ForeColor = System.Drawing.Color.White
        Me.bt_Imprimir.IconChar = FontAwesome.Sharp.IconChar.Tag
        Me.bt_Imprimir.IconColor = System.Drawing.Color.White
        Me.bt_Imprimir.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.bt_Imprimir.IconSize = 24
        Me.bt_Imprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_Imprimir.Location = New System.Drawing.Point(657, 396)
        Me.bt_Imprimir.Name = "bt_Imprimir"
        Me.bt_Imprimir.Size = New System.Drawing.Size(131, 42)
        Me.bt_Imprimir.TabIndex = 32
        Me.bt_Imprimir.Text = "Imprimir"
        Me.bt_Imprimir.UseVisualStyleBackColor = False
        '
        'EtiquetaSimples
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.bt_Imprimir)
        Me.Controls.Add(Me.Cb_Modelos)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cb_Impressoras)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Grelha)
        Me.Controls.Add(Me.lb_descricao)
        Me.Controls.Add(Me.bt_Lista)
        Me.Controls.Add(Me.tb_NumeroEtiquetas)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Tb_Codigo)
        Me.Controls.Add(Me.lb_Codigo)
        Me.Name = "EtiquetaSimples"
        Me.Text = "Etiquetas por código de artigo"
        CType(Me.Grelha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cb_Impressoras, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Cb_Modelos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_Codigo As System.Windows.Forms.Label
    Friend WithEvents Tb_Codigo As System.Windows.Forms.TextBox
    Friend WithEvents bt_Lista As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tb_NumeroEtiquetas As System.Windows.Forms.TextBox
    Friend WithEvents lb_descricao As System.Windows.Forms.Label
    Friend WithEvents Grelha As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents cb_Impressoras As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Friend WithEvents Label4 As Label
    Friend WithEvents Cb_Modelos As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Friend WithEvents Label8 As Label
    Friend WithEvents bt_Imprimir As FontAwesome.Sharp.IconButton
End Class
