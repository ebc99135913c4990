''' <summary>
''' A fila CUPS dos testes, e a espera pelo PDF que o cups-pdf escreve em ~/PDF.
''' </summary>
Public Module Impressora

    Public Const Fila As String = "Etiquetas"
    ''' <summary>
    ''' A pasta dados ao lado da dll dos testes, com a barra no fim.
    ''' </summary>
    Public ReadOnly Dados As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Impressora).Assembly.Location), "dados") & IO.Path.DirectorySeparatorChar

    ''' <summary>
    ''' Corre a impressão e espera até 30 s por um PDF novo com o texto dado.
    ''' </summary>
    Public Function Imprime(Of T)(ByVal fImprime As Func(Of T), ByVal sTextoEsperado As String) As T
        Dim sPasta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        IO.Directory.CreateDirectory(sPasta)
        Dim lAntes As New HashSet(Of String)(IO.Directory.GetFiles(sPasta))
        Dim oResultado As T = fImprime()
        Dim dFim As Date = Now.AddSeconds(30)
        Do While Now < dFim
            For Each sPdf In IO.Directory.GetFiles(sPasta, "*.pdf").Where(Function(f) Not lAntes.Contains(f))
                ' a letra do PDF junta "ff" numa ligadura, que o pdftotext não devolve
                If Texto(sPdf).Replace("ff", "").Contains(sTextoEsperado.Replace("ff", "")) Then Return oResultado
            Next
            Threading.Thread.Sleep(500)
        Loop
        Throw New Xunit.Sdk.XunitException("Nenhum PDF com """ & sTextoEsperado & """ em " & sPasta)
    End Function

    Private Function Texto(ByVal sPdf As String) As String
        Dim oInfo As New ProcessStartInfo("pdftotext", """" & sPdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using oProcesso = Process.Start(oInfo)
            Return oProcesso.StandardOutput.ReadToEnd
        End Using
    End Function

End Module

''' <summary>
''' Responde a uma janela modal: um Timer no fio do teste encontra-a aberta e chama a resposta.
''' </summary>
Public Module Janela

    Public Sub Responde(ByVal aResposta As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal)
                                    If f Is Nothing Then Return
                                    oTimer.Stop()
                                    aResposta(f)
                                End Sub
        oTimer.Start()
    End Sub

End Module

''' <summary>
''' O substituto do SQL Server, arrancado uma vez numa porta livre com o esquema de isi_Etiquetas e
''' os dados do Sage 100C; o seu registo de instruções fica em Registo.
''' </summary>
Public Module Servidor

    Public ReadOnly Registo As New Text.StringBuilder
    Private ReadOnly iPorta As Integer = Arranca()

    Public ReadOnly Property Ligacao As String
        Get
            Return "Data Source=127.0.0.1," & iPorta & ";Initial Catalog=SAGE;User ID=sa;Password=sa"
        End Get
    End Property

    ''' <summary>
    ''' Um ficheiro INI cuja secção [SQL] aponta para o substituto.
    ''' </summary>
    Public Function Ini() As String
        Dim sIni As String = IO.Path.GetTempFileName
        IO.File.WriteAllText(sIni, "[SQL]" & vbLf & "Servidor=127.0.0.1," & iPorta & vbLf & "Empresa=SAGE" & vbLf & "Username=sa" & vbLf & "Password=sa" & vbLf)
        Return sIni
    End Function

    Public Function Tabela(ByVal sSql As String) As DataTable
        Return New LorveNo_21_bd.AcessoDados With {.ConectionString = Ligacao}.DataTable_Get(sSql)
    End Function

    Private Function Arranca() As Integer
        Dim oLivre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oLivre.Start()
        Dim iLivre As Integer = CType(oLivre.LocalEndpoint, Net.IPEndPoint).Port
        oLivre.Stop()
        Dim sPasta As String = IO.Path.GetDirectoryName(GetType(Servidor).Assembly.Location)
        Dim oInfo As New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}isi_Etiquetas.sql"" ""{2}sage100c.sql""", IO.Path.Combine(sPasta, "SqlServer.exe"), iLivre, Impressora.Dados)) With {
            .UseShellExecute = False, .RedirectStandardError = True}
        Dim oProcesso As Process = Process.Start(oInfo)
        AddHandler oProcesso.ErrorDataReceived, Sub(s, e)
                                                    SyncLock Registo
                                                        Registo.AppendLine(e.Data)
                                                    End SyncLock
                                                End Sub
        oProcesso.BeginErrorReadLine()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() oProcesso.Kill()
        For i = 1 To 100
            Try
                Using oCliente As New Net.Sockets.TcpClient("127.0.0.1", iLivre)
                End Using
                Return iLivre
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("O substituto do SQL Server não arrancou: " & Registo.ToString)
    End Function

End Module
