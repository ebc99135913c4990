Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace LorveNo_22_Listas

    ''' <summary>
    ''' Janela modal que lista as linhas de uma tabela numa grelha e devolve a escolhida.
    ''' </summary>
    Public Class Lista

        Public Property Titulo As String = String.Empty
        Private myTabela As DataTable

        Public Sub Lista_Prepara(ByVal dt As DataTable)
            myTabela = dt
        End Sub

        ''' <summary>
        ''' O registo escolhido (OK ou duplo clique), ou Nothing quando a janela fecha sem escolha.
        ''' </summary>
        Public Function Lista_Mostra() As Record
            Using fLista As New Form With {.Text = Titulo, .Size = New Size(600, 400), .StartPosition = FormStartPosition.CenterParent}
                Dim oGrelha As New GridGroupingControl With {.Name = "Grelha", .Dock = DockStyle.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
                Dim btOk As New Button With {.Name = "bt_OK", .Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                fLista.Controls.Add(oGrelha)
                fLista.Controls.Add(btOk)
                fLista.AcceptButton = btOk
                oGrelha.TableDescriptor.AllowEdit = False
                oGrelha.DataSource = myTabela
                AddHandler oGrelha.CellDoubleClick, Sub() fLista.DialogResult = DialogResult.OK
                If fLista.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return oGrelha.Table.CurrentRecord
            End Using
        End Function

    End Class

End Namespace
