Namespace LorveNo_21_ini

    ''' <summary>
    ''' Lê um ficheiro INI de texto. Secções e chaves não distinguem maiúsculas de minúsculas,
    ''' como nos ficheiros INI do Windows.
    ''' </summary>
    Public Class ini

        Public Property FicheiroIni As String = String.Empty

        Public Class sqlC
            Public Property Servidor As String
            Public Property BaseDeDados As String
            Public Property Utilizador As String
            Public Property Password As String
        End Class

        ''' <summary>
        ''' Devolve o valor da chave na secção, ou "" quando o ficheiro, a secção ou a chave não existem.
        ''' </summary>
        Public Function Ler(ByVal sSeccao As String, ByVal sChave As String) As String
            If Not IO.File.Exists(FicheiroIni) Then Return ""
            Dim sSeccaoActual As String = ""
            For Each sLinha As String In IO.File.ReadAllLines(FicheiroIni)
                sLinha = sLinha.Trim
                If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                    sSeccaoActual = sLinha.Substring(1, sLinha.Length - 2).Trim
                ElseIf sLinha.Contains("=") AndAlso String.Equals(sSeccaoActual, sSeccao, StringComparison.OrdinalIgnoreCase) Then
                    Dim iPos As Integer = sLinha.IndexOf("=")
                    If String.Equals(sLinha.Substring(0, iPos).Trim, sChave, StringComparison.OrdinalIgnoreCase) Then
                        Return sLinha.Substring(iPos + 1).Trim
                    End If
                End If
            Next
            Return ""
        End Function

        Public Function SQLConnectionInfo(ByVal sSeccao As String, ByVal sServidor As String, ByVal sBaseDados As String, ByVal sUtilizador As String, ByVal sPassword As String) As sqlC
            Return New sqlC With {
                .Servidor = Ler(sSeccao, sServidor),
                .BaseDeDados = Ler(sSeccao, sBaseDados),
                .Utilizador = Ler(sSeccao, sUtilizador),
                .Password = Ler(sSeccao, sPassword)
            }
        End Function

        ''' <summary>
        ''' Connection string do SqlClient com as mesmas chaves que o Cristal lê (Servidor, Empresa,
        ''' Username, Password).
        ''' </summary>
        Public Function Get_ConnectionString(ByVal sSeccao As String) As String
            Dim oSql As sqlC = SQLConnectionInfo(sSeccao, "Servidor", "Empresa", "Username", "Password")
            Return String.Format("Data Source={0};Initial Catalog={1};User ID={2};Password={3}", oSql.Servidor, oSql.BaseDeDados, oSql.Utilizador, oSql.Password)
        End Function

    End Class

End Namespace
