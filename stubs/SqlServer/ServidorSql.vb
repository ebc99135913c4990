' SUBSTITUTO (stand-in) do SQL Server, que não se pode ter aqui.
' Escuta em 127.0.0.1, na porta que a linha de comandos dá, e fala do protocolo TDS o que o
' System.Data.SqlClient do Mono usa: PRELOGIN (sem cifra), LOGIN7, lotes SQL e chamadas RPC de
' sp_executesql com os seus parâmetros. Cada instrução corre numa base de dados SQLite em memória,
' depois de traduzido o que o SQLite lê de outra maneira (literais N'...', cast(... as money)).
' Escreve cada instrução que corre, com os valores dos parâmetros, no erro padrão.
'   mono SqlServer.exe porta [ficheiro.sql ...]   (corre os .sql ao arrancar)
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Answers SQL Server clients over TDS on the loopback address, with one background thread per
''' connection, and runs every statement on a single in-memory SQLite connection that a lock
''' serialises. Atende reads a whole message with LeMensagem and dispatches on its packet type to
''' PreLogin, Login, Executa or Rpc, each of which fills a Resposta with tokens; Envia then splits
''' that reply into type-4 packets. Unlike SQL Server, all connections share one database session,
''' so a transaction or temporary table opened by one client is seen by every other.
''' </summary>
Module ServidorSql

    Private oBase As SqliteConnection
    Private ReadOnly oTrinco As New Object
    Private Const TamanhoPacote As Integer = 4096
    ' Latin1_General_CI_AS
    Private ReadOnly bColacao As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(ByVal args As String())
        oBase = New SqliteConnection("Data Source=:memory:")
        oBase.Open()
        For Each sFicheiro In args.Skip(1)
            Using cmd As New SqliteCommand(Traduz(File.ReadAllText(sFicheiro)), oBase)
                cmd.ExecuteNonQuery()
            End Using
        Next
        Dim oEscuta As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        oEscuta.Start()
        Console.Error.WriteLine("SQL Server substituto à escuta em 127.0.0.1:" & args(0))
        Do
            Dim oCliente As TcpClient = oEscuta.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Atende(oCliente)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>
    ''' O que o SQLite lê de outra maneira que o SQL Server.
    ''' </summary>
    Public Function Traduz(ByVal sSql As String) As String
        sSql = Regex.Replace(sSql, "(?<![\w'])N'", "'")
        Return Regex.Replace(sSql, "\bas\s+money\s*\)", "as real)", RegexOptions.IgnoreCase)
    End Function

    Private Sub Atende(ByVal oCliente As TcpClient)
        Using oCliente
            Dim oCanal As NetworkStream = oCliente.GetStream()
            Try
                Do
                    Dim iTipo As Integer
                    Dim bMensagem As Byte() = LeMensagem(oCanal, iTipo)
                    If bMensagem Is Nothing Then Exit Do
                    Dim o As New Resposta
                    Select Case iTipo
                        Case &H12
                            PreLogin(o)
                        Case &H10
                            ' Login reads nothing from the LOGIN7 message, so any user name and
                            ' password is accepted and the database is always reported as master,
                            ' whereas SQL Server checks the credentials.
                            Login(o)
                        Case &H1
                            Dim r As New BinaryReader(New MemoryStream(bMensagem))
                            SaltaCabecalhos(r)
                            Executa(Encoding.Unicode.GetString(r.ReadBytes(bMensagem.Length)), New List(Of KeyValuePair(Of String, Object)), o, False)
                        Case &H3
                            Rpc(bMensagem, o)
                        Case &H6
                            ' An attention is acknowledged with DONE and the attention status bit,
                            ' but nothing is cancelled, because each statement has already
                            ' finished before the next message is read.
                            o.Fim(&HFD, &H20, 0)
                        Case Else
                            Console.Error.WriteLine("Pacote TDS não suportado: " & iTipo)
                            o.Erro("Pacote TDS não suportado: " & iTipo, &HFD)
                    End Select
                    Envia(oCanal, o.ToArray)
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Lê os pacotes de uma mensagem até ao último (estado EOM); devolve Nothing quando a ligação fecha.
    ''' </summary>
    Private Function LeMensagem(ByVal oCanal As Stream, ByRef iTipo As Integer) As Byte()
        Dim oMensagem As New MemoryStream
        Do
            Dim bCabecalho As Byte() = LeBytes(oCanal, 8)
            If bCabecalho Is Nothing Then Return Nothing
            iTipo = bCabecalho(0)
            Dim iTamanho As Integer = bCabecalho(2) * 256 + bCabecalho(3)
            Dim bDados As Byte() = LeBytes(oCanal, iTamanho - 8)
            If bDados Is Nothing Then Return Nothing
            oMensagem.Write(bDados, 0, bDados.Length)
            If (bCabecalho(1) And 1) = 1 Then Return oMensagem.ToArray
        Loop
    End Function

    Private Function LeBytes(ByVal oCanal As Stream, ByVal iQuantos As Integer) As Byte()
        Dim b(iQuantos - 1) As Byte
        Dim iLidos As Integer = 0
        Do While iLidos < iQuantos
            Dim n As Integer = oCanal.Read(b, iLidos, iQuantos - iLidos)
            If n = 0 Then Return Nothing
            iLidos += n
        Loop
        Return b
    End Function

    ''' <summary>
    ''' Envia a resposta em pacotes do tipo 4 (resultado tabular).
    ''' </summary>
    Private Sub Envia(ByVal oCanal As Stream, ByVal bResposta As Byte())
        Dim iPos As Integer = 0
        Dim iPacote As Integer = 1
        Do
            Dim n As Integer = Math.Min(TamanhoPacote - 8, bResposta.Length - iPos)
            Dim bUltimo As Boolean = iPos + n = bResposta.Length
            Dim bCabecalho As Byte() = {4, If(bUltimo, 1, 0), CByte((n + 8) \ 256), CByte((n + 8) Mod 256), 0, 0, CByte(iPacote Mod 256), 0}
            oCanal.Write(bCabecalho, 0, 8)
            oCanal.Write(bResposta, iPos, n)
            iPos += n
            iPacote += 1
            If bUltimo Then Exit Do
        Loop
    End Sub

    Private Sub PreLogin(ByVal o As Resposta)
        ' opções: VERSION, ENCRYPTION (2 = não suportada), INSTOPT, MARS; 4 x 5 bytes + terminador
        Dim bDados As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim iPos As Integer = 4 * 5 + 1
        Dim iOpcoes As Integer() = {0, 1, 2, 4}
        For i = 0 To 3
            o.Escreve(CByte(iOpcoes(i)), CByte(iPos \ 256), CByte(iPos Mod 256), 0, CByte(bDados(i).Length))
            iPos += bDados(i).Length
        Next
        o.Escreve(&HFF)
        For Each b In bDados
            o.Escreve(b)
        Next
    End Sub

    Private Sub Login(ByVal o As Resposta)
        o.MudaAmbiente(1, "master", "master")
        o.Escreve(&HE3)
        o.W.Write(CUShort(8))
        o.Escreve(7, 5)
        o.Escreve(bColacao)
        o.Escreve(0)
        o.MudaAmbiente(4, TamanhoPacote.ToString, TamanhoPacote.ToString)
        Dim sNome As String = "SQL Server substituto"
        o.Escreve(&HAD)
        o.W.Write(CUShort(1 + 4 + 1 + sNome.Length * 2 + 4))
        o.Escreve(1, &H74, 0, 0, 4)
        o.TextoB(sNome)
        o.Escreve(15, 0, 7, &HD0)
        o.Fim(&HFD, 0, 0)
    End Sub

    ''' <summary>
    ''' Os ALL_HEADERS do TDS 7.2: o primeiro inteiro é o tamanho total.
    ''' </summary>
    Private Sub SaltaCabecalhos(ByVal r As BinaryReader)
        Dim iTotal As Integer = r.ReadInt32()
        r.ReadBytes(iTotal - 4)
    End Sub

    ''' <summary>
    ''' Chamada RPC: só sp_executesql (id 10): a instrução, as declarações e os valores dos parâmetros.
    ''' </summary>
    Private Sub Rpc(ByVal bMensagem As Byte(), ByVal o As Resposta)
        Dim r As New BinaryReader(New MemoryStream(bMensagem))
        SaltaCabecalhos(r)
        Dim iNome As Integer = r.ReadUInt16()
        Dim sProc As String = If(iNome = &HFFFF, "#" & r.ReadUInt16(), Encoding.Unicode.GetString(r.ReadBytes(iNome * 2)))
        r.ReadUInt16()
        Dim lParametros As New List(Of KeyValuePair(Of String, Object))
        Do While r.BaseStream.Position < r.BaseStream.Length
            Dim sNome As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            lParametros.Add(New KeyValuePair(Of String, Object)(sNome, LeValor(r)))
        Loop
        If sProc <> "#10" AndAlso Not sProc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            o.Erro("Procedimento não suportado: " & sProc, &HFE)
            Return
        End If
        Executa(CStr(lParametros(0).Value), lParametros.Skip(2).ToList, o, True)
    End Sub

    ''' <summary>
    ''' Lê o TYPE_INFO e o valor de um parâmetro.
    ''' </summary>
    Private Function LeValor(ByVal r As BinaryReader) As Object
        Dim iTipo As Integer = r.ReadByte()
        Select Case iTipo
            Case &H26, &H68, &H6D, &H6E ' INTN, BITN, FLTN, MONEYN
                r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Select Case iTipo
                    Case &H26
                        Return If(n = 1, r.ReadByte(), If(n = 2, r.ReadInt16(), If(n = 4, CLng(r.ReadInt32()), r.ReadInt64())))
                    Case &H68
                        Return r.ReadByte() <> 0
                    Case &H6D
                        Return If(n = 4, CDbl(r.ReadSingle()), r.ReadDouble())
                    Case Else
                        If n = 4 Then Return r.ReadInt32() / 10000.0
                        Dim iAlto As Long = r.ReadInt32()
                        Return ((iAlto << 32) Or r.ReadUInt32()) / 10000.0
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadByte()
                r.ReadByte()
                Dim iEscala As Byte = r.ReadByte()
                Dim n As Integer = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim bPositivo As Boolean = r.ReadByte() = 1
                Dim b(15) As Byte
                r.ReadBytes(n - 1).CopyTo(b, 0)
                ' Decimal parameters, like money ones, become Double here, so values beyond about
                ' 15 significant digits lose precision, whereas SQL Server keeps them exact.
                Return CDbl(New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), Not bPositivo, iEscala))
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim iMaximo As Integer = r.ReadUInt16()
                r.ReadBytes(5)
                Dim oCodificacao As Encoding = If(iTipo = &HE7 OrElse iTipo = &HEF, Encoding.Unicode, Encoding.GetEncoding(1252))
                If iMaximo <> &HFFFF Then
                    Dim n As Integer = r.ReadUInt16()
                    Return If(n = &HFFFF, DBNull.Value, CObj(oCodificacao.GetString(r.ReadBytes(n))))
                End If
                ' PLP: tamanho total, depois pedaços com o seu tamanho até um pedaço vazio
                If r.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
                Dim oTexto As New MemoryStream
                Do
                    Dim n As Integer = r.ReadInt32()
                    If n = 0 Then Exit Do
                    oTexto.Write(r.ReadBytes(n), 0, n)
                Loop
                Return oCodificacao.GetString(oTexto.ToArray)
            Case Else
                Throw New NotSupportedException("Tipo de parâmetro TDS não suportado: " & iTipo)
        End Select
    End Function

    ''' <summary>
    ''' Corre a instrução no SQLite e escreve os resultados; numa chamada RPC, acaba com DONEPROC.
    ''' </summary>
    Private Sub Executa(ByVal sSql As String, ByVal lParametros As List(Of KeyValuePair(Of String, Object)), ByVal o As Resposta, ByVal bProc As Boolean)
        Console.Error.WriteLine(sSql.Trim & String.Concat(lParametros.Select(Function(p) " " & p.Key & "=" & CStr(p.Value))))
        Dim iLinhas As Integer
        Try
            SyncLock oTrinco
                Using cmd As New SqliteCommand(Traduz(sSql), oBase)
                    For Each p In lParametros
                        cmd.Parameters.AddWithValue(p.Key, p.Value)
                    Next
                    Using rd As SqliteDataReader = cmd.ExecuteReader()
                        Do
                            If rd.FieldCount > 0 Then EscreveResultado(rd, o, If(bProc, &HFF, &HFD))
                        Loop While rd.NextResult()
                        iLinhas = rd.RecordsAffected
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            Console.Error.WriteLine("  erro: " & ex.Message)
            ' The client receives SQLite's own error text, not the message and number SQL Server
            ' would give for the same fault.
            o.Erro(ex.Message, If(bProc, &HFE, &HFD))
            Return
        End Try
        If bProc Then
            If iLinhas >= 0 Then o.Fim(&HFF, &H11, iLinhas)
            o.Escreve(&H79)
            o.W.Write(0)
            o.Fim(&HFE, 0, 0)
        Else
            o.Fim(&HFD, If(iLinhas >= 0, &H10, 0), Math.Max(iLinhas, 0))
        End If
    End Sub

    ''' <summary>
    ''' COLMETADATA, uma linha ROW por registo e DONE. O tipo de cada coluna (int, bigint, float ou
    ''' nvarchar) vem do tipo declarado, ou dos valores quando não o há.
    ''' </summary>
    Private Sub EscreveResultado(ByVal rd As SqliteDataReader, ByVal o As Resposta, ByVal iFim As Byte)
        Dim lLinhas As New List(Of Object())
        Do While rd.Read()
            Dim oValores(rd.FieldCount - 1) As Object
            rd.GetValues(oValores)
            lLinhas.Add(oValores)
        Loop
        Dim tTipos(rd.FieldCount - 1) As Type
        For i = 0 To rd.FieldCount - 1
            Dim sDeclarado As String = rd.GetDataTypeName(i).ToLower
            Dim iColuna As Integer = i
            Dim lValores = lLinhas.Select(Function(l) l(iColuna)).Where(Function(v) Not IsDBNull(v)).ToList
            ' Only int, bigint, float and nvarchar are ever sent. Bit arrives as int, and money
            ' and decimal arrive as float. A date column matches no declared-type test and falls
            ' through to the last branch, so it arrives as nvarchar text, where SQL Server would
            ' send bit, money, decimal and datetime types.
            If sDeclarado.Contains("char") OrElse sDeclarado.Contains("text") Then
                tTipos(i) = GetType(String)
            ElseIf sDeclarado.Contains("money") OrElse sDeclarado.Contains("dec") OrElse sDeclarado.Contains("num") OrElse sDeclarado.Contains("float") OrElse sDeclarado.Contains("real") OrElse sDeclarado.Contains("double") Then
                tTipos(i) = GetType(Double)
            ElseIf sDeclarado.Contains("bigint") Then
                tTipos(i) = GetType(Long)
            ElseIf sDeclarado.Contains("int") OrElse sDeclarado.Contains("bit") Then
                tTipos(i) = GetType(Integer)
            ElseIf lValores.Count > 0 AndAlso lValores.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                tTipos(i) = If(lValores.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), GetType(Integer), GetType(Long))
            ElseIf lValores.Count > 0 AndAlso lValores.All(Function(v) TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                tTipos(i) = GetType(Double)
            Else
                tTipos(i) = GetType(String)
            End If
        Next

        o.Escreve(&H81)
        o.W.Write(CUShort(rd.FieldCount))
        For i = 0 To rd.FieldCount - 1
            o.W.Write(0)
            o.W.Write(CUShort(1))
            If tTipos(i) Is GetType(String) Then
                o.Escreve(&HE7)
                o.W.Write(CUShort(8000))
                o.Escreve(bColacao)
            Else
                o.Escreve(If(tTipos(i) Is GetType(Double), &H6D, &H26), If(tTipos(i) Is GetType(Integer), 4, 8))
            End If
            o.TextoB(rd.GetName(i))
        Next
        For Each oValores In lLinhas
            o.Escreve(&HD1)
            For i = 0 To oValores.Length - 1
                Dim v As Object = oValores(i)
                If tTipos(i) Is GetType(String) Then
                    If IsDBNull(v) Then
                        o.W.Write(UShort.MaxValue)
                    Else
                        Dim b As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        o.W.Write(CUShort(b.Length))
                        o.Escreve(b)
                    End If
                ElseIf IsDBNull(v) Then
                    o.Escreve(0)
                ElseIf tTipos(i) Is GetType(Integer) Then
                    o.Escreve(4)
                    o.W.Write(Convert.ToInt32(v))
                ElseIf tTipos(i) Is GetType(Long) Then
                    o.Escreve(8)
                    o.W.Write(Convert.ToInt64(v))
                Else
                    o.Escreve(8)
                    o.W.Write(Convert.ToDouble(v))
                End If
            Next
        Next
        o.Fim(iFim, &H11, lLinhas.Count)
    End Sub

    ''' <summary>
    ''' A resposta a uma mensagem, em little-endian.
    ''' </summary>
    Private Class Resposta
        Private ReadOnly oDados As New MemoryStream
        Public ReadOnly W As New BinaryWriter(oDados, Encoding.Unicode)

        Public Sub Escreve(ParamArray ByVal b As Byte())
            W.Write(b)
        End Sub

        ''' <summary>
        ''' B_VARCHAR: o número de carateres num byte, depois o texto em UCS-2.
        ''' </summary>
        Public Sub TextoB(ByVal s As String)
            Escreve(CByte(s.Length))
            Escreve(Encoding.Unicode.GetBytes(s))
        End Sub

        ''' <summary>
        ''' ENVCHANGE com valores de texto.
        ''' </summary>
        Public Sub MudaAmbiente(ByVal iTipo As Byte, ByVal sNovo As String, ByVal sAntigo As String)
            Escreve(&HE3)
            W.Write(CUShort(1 + 1 + sNovo.Length * 2 + 1 + sAntigo.Length * 2))
            Escreve(iTipo)
            TextoB(sNovo)
            TextoB(sAntigo)
        End Sub

        ''' <summary>
        ''' DONE (&amp;HFD), DONEPROC (&amp;HFE) ou DONEINPROC (&amp;HFF).
        ''' </summary>
        Public Sub Fim(ByVal iToken As Byte, ByVal iEstado As Integer, ByVal iLinhas As Long)
            Escreve(iToken)
            W.Write(CUShort(iEstado))
            W.Write(CUShort(0))
            W.Write(iLinhas)
        End Sub

        ''' <summary>
        ''' ERROR (mensagem 50000, gravidade 16) e o fim com o estado de erro.
        ''' </summary>
        Public Sub Erro(ByVal sMensagem As String, ByVal iFim As Byte)
            Dim sServidor As String = "SQLITE"
            Escreve(&HAA)
            W.Write(CUShort(4 + 1 + 1 + 2 + sMensagem.Length * 2 + 1 + sServidor.Length * 2 + 1 + 4))
            W.Write(50000)
            Escreve(1, 16)
            W.Write(CUShort(sMensagem.Length))
            Escreve(Encoding.Unicode.GetBytes(sMensagem))
            TextoB(sServidor)
            TextoB("")
            W.Write(1)
            Fim(iFim, 2, 0)
        End Sub

        Public Function ToArray() As Byte()
            W.Flush()
            Return oDados.ToArray
        End Function
    End Class

End Module
