Imports LorveNo_21_bd

''' <summary>
''' Janela de pedido dos parâmetros do mapa. O Cristal.ConstroiJanela cria um campo por parâmetro e
''' lê de volta os controlos pelos nomes tb_, cb_ e dt_ seguidos do nome do parâmetro.
''' </summary>
Public Class FrmMapaPedidos
    Inherits Form

    Public Conection As String
    ''' <summary>
    ''' O destino escolhido (valor de Cristal.TipoDestino), ou -1 se a janela fechou sem escolha.
    ''' </summary>
    Public saida As Integer = -1
    Private iTopo As Integer = 12

    Public Enum TipoCampo
        Combo
        tx_TextBox
        Data
        tx_TextBoxRange
    End Enum

    Public Sub New()
        ClientSize = New Size(470, 200)
        ' um botão por destino: guarda o destino em saida e fecha a janela
        Dim iEsquerda As Integer = 10
        For Each oDestino In {New With {.Texto = "Ecrã", .Destino = Cristal.TipoDestino.Ecran},
                              New With {.Texto = "Impressora", .Destino = Cristal.TipoDestino.Impressora},
                              New With {.Texto = "PDF", .Destino = Cristal.TipoDestino.Pdf},
                              New With {.Texto = "Excel", .Destino = Cristal.TipoDestino.Excell},
                              New With {.Texto = "Word", .Destino = Cristal.TipoDestino.Word}}
            Dim iDestino As Integer = oDestino.Destino
            Dim bt As New Button With {.Name = "bt_" & oDestino.Texto, .Text = oDestino.Texto, .Width = 85,
                                       .Location = New Point(iEsquerda, ClientSize.Height - 35), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
            AddHandler bt.Click, Sub()
                                     saida = iDestino
                                     Close()
                                 End Sub
            Controls.Add(bt)
            iEsquerda += 90
        Next
    End Sub

    Public Sub CriarCampos(ByVal sNome As String, ByVal sPrompt As String, ByVal tipo As TipoCampo, ByVal sValor As String, Optional ByVal sValor1 As String = "", Optional ByVal sLista As String = "", Optional ByVal sLista1 As String = "")
        CriarLabel(sNome, sPrompt, 0)
        Select Case tipo
            Case TipoCampo.Combo
                CriarCombo(sNome, sPrompt, Valores(sLista), 250)
                Return
            Case TipoCampo.Data
                Dim dt As New DateTimePicker With {.Name = "dt_" & sNome, .Format = DateTimePickerFormat.Short, .Location = New Point(200, iTopo), .Width = 120}
                If sValor <> "" Then dt.Value = CDate(sValor)
                Controls.Add(dt)
            Case TipoCampo.tx_TextBox
                Controls.Add(CaixaTexto("tb_" & sNome, sValor, sLista, 200))
            Case TipoCampo.tx_TextBoxRange
                Controls.Add(CaixaTexto("tb_" & sNome, sValor, sLista, 200))
                Controls.Add(CaixaTexto("tb_" & sNome & "_1", sValor1, sLista1, 330))
        End Select
        iTopo += 30
    End Sub

    Public Sub CriarLabel(ByVal sNome As String, ByVal sPrompt As String, ByVal n As Integer)
        Controls.Add(New Label With {.Name = "lb_" & sNome, .Text = sPrompt, .Location = New Point(10, iTopo + 3), .Width = 185})
    End Sub

    Public Sub CriarCombo(ByVal sNome As String, ByVal sPrompt As String, ByVal lItens As List(Of String), ByVal iLargura As Integer)
        Dim cb As New ComboBox With {.Name = "cb_" & sNome, .Location = New Point(200, iTopo), .Width = iLargura}
        cb.Items.AddRange(lItens.ToArray)
        If cb.Items.Count > 0 Then cb.SelectedIndex = 0
        Controls.Add(cb)
        iTopo += 30
    End Sub

    Private Function CaixaTexto(ByVal sNome As String, ByVal sValor As String, ByVal sLista As String, ByVal iEsquerda As Integer) As TextBox
        Dim tb As New TextBox With {.Name = sNome, .Text = sValor, .Location = New Point(iEsquerda, iTopo), .Width = 120}
        If sLista <> "" Then
            ' os valores da lista servem para completar o que se escreve
            tb.AutoCompleteCustomSource.AddRange(Valores(sLista).ToArray)
            tb.AutoCompleteSource = AutoCompleteSource.CustomSource
            tb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        End If
        Return tb
    End Function

    ''' <summary>
    ''' Em Mono, o Text do DateTimePicker fica vazio quando a janela fecha; este devolve a data escolhida.
    ''' </summary>
    Friend Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        Public Overrides Property Text As String
            Get
                Return Value.ToShortDateString
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A primeira coluna do SELECT da lista.
    ''' </summary>
    Private Function Valores(ByVal sLista As String) As List(Of String)
        Dim lValores As New List(Of String)
        If sLista = "" Then Return lValores
        Dim oAcesso As New AcessoDados With {.ConectionString = Conection}
        For Each linha As DataRow In oAcesso.DataTable_Get(sLista).Rows
            lValores.Add(linha(0).ToString)
        Next
        Return lValores
    End Function

End Class
