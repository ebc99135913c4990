Imports System.Data.SqlClient

Namespace LorveNo_21_bd

    ''' <summary>
    ''' Acesso ao SQL Server pela connection string dada.
    ''' </summary>
    Public Class AcessoDados

        ''' <summary>
        ''' Each method below opens its own SqlConnection from this value, so a change takes effect
        ''' on the next call.
        ''' </summary>
        Public Property ConectionString As String = String.Empty

        ''' <summary>
        ''' O resultado da última operação que falhou.
        ''' </summary>
        Public ReadOnly Property UltimoResultado As New Resultado

        ''' <summary>
        ''' Only ExecutaSql and DataTable_BulkSave write this message; DataTable_Get lets its
        ''' exception propagate instead.
        ''' </summary>
        Public Class Resultado
            Public Property Mensagem As String = String.Empty
        End Class

        ''' <summary>
        ''' Devolve o resultado do SELECT; uma consulta que falha lança a exceção.
        ''' </summary>
        Public Function DataTable_Get(ByVal sSql As String) As DataTable
            Dim dt As New DataTable
            ' SqlDataAdapter.Fill opens and closes the connection itself, so no Open call is
            ' needed here; Using disposes the adapter and the connection.
            Using cn As New SqlConnection(ConectionString), da As New SqlDataAdapter(sSql, cn)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Returns False and keeps the exception message instead of throwing; the count of affected
        ''' rows is discarded.
        ''' </summary>
        Public Function ExecutaSql(ByVal sSql As String) As Boolean
            Try
                Using cn As New SqlConnection(ConectionString), cmd As New SqlCommand(sSql, cn)
                    cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                ' The message stays until the next failure, because a successful call does not
                ' clear it.
                UltimoResultado.Mensagem = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Insere as linhas de dt na tabela que dt.TableName nomeia, um INSERT com parâmetros por linha.
        ''' </summary>
        Public Function DataTable_BulkSave(ByVal dt As DataTable, ByVal sSql As String) As Boolean
            Dim lColunas As New List(Of String)
            Dim lParametros As New List(Of String)
            For Each coluna As DataColumn In dt.Columns
                lColunas.Add("[" & coluna.ColumnName & "]")
                ' Parameters are named by column ordinal, so columns Codigo and Nome become @p0
                ' and @p1 whatever characters the column names contain.
                lParametros.Add("@p" & coluna.Ordinal)
            Next
            ' Table and column names are joined into the text in brackets, while row values travel
            ' only as parameters.
            Dim sInsert As String = "INSERT INTO [" & dt.TableName & "] (" & String.Join(", ", lColunas) & ") VALUES (" & String.Join(", ", lParametros) & ")"
            Try
                Using cn As New SqlConnection(ConectionString)
                    ' One open connection serves every row, and there is no transaction: when a
                    ' row fails, the rows before it stay inserted and the method returns False.
                    cn.Open()
                    For Each linha As DataRow In dt.Rows
                        Using cmd As New SqlCommand(sInsert, cn)
                            For Each coluna As DataColumn In dt.Columns
                                cmd.Parameters.AddWithValue("@p" & coluna.Ordinal, linha(coluna))
                            Next
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
                Return True
            Catch ex As Exception
                UltimoResultado.Mensagem = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
