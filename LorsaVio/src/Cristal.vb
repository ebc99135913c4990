Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports LorveNo_21_bd

''' <summary>
''' Loads a Crystal Reports file, connects it and all its subreports to SQL Server, fills its
''' parameters and sends it to the screen, a printer, or a PDF, Excel or Word file. ExecutaMapa and
''' ExportaParaPDF run without a dialog: ExisteMapa, LigarMapa, AtribuirParametros, then one To_*
''' output step. Each step returns a cristal_Result, and the chain stops at the first failure.
''' ExtraiMapa is the interactive route: OrdenarParametros, then ConstroiJanela builds a prompt
''' window from the report's parameters and a companion .txt INI file, and the window also picks the
''' destination. All steps share the single ReportDocument in myMapa, so the file must be loaded
''' before any other step touches it.
''' </summary>
Public Class Cristal
    Implements IDisposable


    ''' <summary>
    ''' The one report document every step works on: ExisteMapa loads into it, LigarMapa and the
    ''' parameter steps modify it, and the To_* methods render it. It lives as long as the instance
    ''' and is released only by Dispose. Because each run calls Load again, the same instance can
    ''' run several reports one after another.
    ''' </summary>
    Private myMapa As ReportDocument = New ReportDocument
    Private disposed As Boolean = False
    ''' <summary>
    ''' Output chosen by the caller. ConstroiJanela overwrites it with the window's choice, so after
    ''' ExtraiMapa it no longer holds the value set through Destino.
    ''' </summary>
    Private myDestino As TipoDestino
    ''' <summary>
    ''' Path of the INI file that GetSqlConnection reads. It is only read when no server name has
    ''' been set before LigarMapa runs.
    ''' </summary>
    Private myFicheiroIni As String = String.Empty
    ''' <summary>
    ''' Full output path used by To_PDF. No dialog is shown for PDF, so this must be set before a
    ''' PDF run.
    ''' </summary>
    Private myFicheiroPDF As String
    Private myImpressora As String = String.Empty
    ''' <summary>
    ''' Caller-supplied parameter values. The Parametros getter creates it on first access.
    ''' AtribuirParametros also accepts it being Nothing.
    ''' </summary>
    Private myMapaParametros As DataTable
    Private myNomeMapa As String
    Private myNomeParametros As String
    ''' <summary>
    ''' Parameter names in prompt order, filled only by OrdenarParametros. ConstroiJanela iterates
    ''' it, so OrdenarParametros must run first or the loop meets Nothing.
    ''' </summary>
    Private myParametros As String()
    Private myPercursoMapa As String
    Private myPodeMudarImpressora As Boolean
    ''' <summary>
    ''' The four SQL credentials are either all set through the properties or all loaded by
    ''' GetSqlConnection. The INI is only read when mySqlServidor is still Nothing.
    ''' </summary>
    Private mySqlNomeBaseDados As String
    Private mySqlPassword As String
    Private mySqlServidor As String
    Private mySqlUser As String
    ''' <summary>
    ''' Connection string for AcessoDados queries that compute default values and lists. It is also
    ''' handed to the prompt window.
    ''' </summary>
    Private myconection As String
    ''' <summary>
    ''' Free parameter values indexed by position. AtribuirParametros uses a parameter's position in
    ''' ParameterFields. ConstroiJanela uses the two-digit prefix of the parameter name. The list
    ''' must therefore be long enough for the highest index used.
    ''' </summary>
    Public ParametrosLIvres As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Shared result object that ExecutaMapa and ExportaParaPDF overwrite and return. Each call
    ''' returns this same instance, so a caller holding an earlier result sees it change on the next
    ''' run.
    ''' </summary>
    Private myResult As cristal_Result = New cristal_Result()

    ''' <summary>
    ''' Progress, start and end events are raised only by ExtraiMapa. The non-interactive entry
    ''' points report only through their return value.
    ''' </summary>
    Public Event Mapa_Progresso(ByVal sMensagem As String)
    Public Event Mapa_Termina(ByVal bResult As Boolean)
    Public Event Mapa_Inicia()

#Region "Properties"

    Public WriteOnly Property Connection As String
        Set(value As String)
            myconection = value
        End Set
    End Property

    Public WriteOnly Property Destino As TipoDestino
        Set(ByVal value As TipoDestino)
            myDestino = value
        End Set
    End Property

    Public WriteOnly Property FicheiroIni As String
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    Public WriteOnly Property FicheiroPDF As String
        Set(ByVal value As String)
            myFicheiroPDF = value
        End Set
    End Property

    Public WriteOnly Property NomeDoMapa As String
        Set(ByVal value As String)
            ' Setting the report name also derives the parameter file name. For example,
            ' "Vendas.rpt" gives "Vendas.txt", which ConstroiJanela opens from the same folder.
            myNomeMapa = value
            myNomeParametros = Replace(myNomeMapa, ".rpt", ".txt")
        End Set
    End Property

    Public WriteOnly Property NomeImpressora As String
        Set(ByVal value As String)
            myImpressora = value
        End Set
    End Property

    ''' <summary>
    ''' Getter creates an empty, correctly shaped table on first read, so a caller can add rows
    ''' before running the report.
    ''' </summary>
    Public Property Parametros As System.Data.DataTable
        Get
            If IsNothing(myMapaParametros) Then

                ' The "v" columns hold a single value and the "v1" columns a second one, per type.
                ' AtribuirParametros filters rows by Parametro and reads vNumero.
                myMapaParametros = New DataTable("Parametros")
                myMapaParametros.Columns.Add("Parametro", GetType(String))
                myMapaParametros.Columns.Add("vNumero", GetType(Integer))
                myMapaParametros.Columns.Add("vData", GetType(DateTime))
                myMapaParametros.Columns.Add("vTexto", GetType(String))
                myMapaParametros.Columns.Add("vBoolean", GetType(Boolean))
                myMapaParametros.Columns.Add("v1Numero", GetType(Integer))
                myMapaParametros.Columns.Add("v1Data", GetType(DateTime))
                myMapaParametros.Columns.Add("v1Texto", GetType(String))
                myMapaParametros.Columns.Add("v1Boolean", GetType(Boolean))
            End If
            Return myMapaParametros
        End Get
        Set(ByVal value As System.Data.DataTable)
            myMapaParametros = value
        End Set
    End Property

    Public WriteOnly Property PercursoMapa As String
        Set(ByVal value As String)
            myPercursoMapa = value
        End Set
    End Property

    Public WriteOnly Property PodeMudarImpressora As Boolean
        Set(ByVal value As Boolean)
            myPodeMudarImpressora = value
        End Set
    End Property

    Public WriteOnly Property SqlNomeBaseDados As String
        Set(ByVal value As String)
            mySqlNomeBaseDados = value
        End Set
    End Property

    Public WriteOnly Property SqlPassword As String
        Set(ByVal value As String)
            mySqlPassword = value
        End Set
    End Property

    Public WriteOnly Property SqlServidor As String
        Set(ByVal value As String)
            mySqlServidor = value
        End Set
    End Property

    Public WriteOnly Property SqlUser As String
        Set(ByVal value As String)
            mySqlUser = value
        End Set
    End Property

#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Standard dispose pattern. The managed report is released only on the explicit path, and
    ''' disposed ends True either way, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                myMapa.Dispose()
                myMapa = Nothing
                disposed = True
            End If
        End If
        disposed = True

    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Releases the report engine document. After this, myMapa is Nothing and any further run fails
    ''' inside ExisteMapa's Try.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Non-interactive run: load, connect, apply parameters from ParametrosLIvres and Parametros,
    ''' then output to myDestino. The first failing step's flag and message are copied into
    ''' myResult, and later steps are skipped.
    ''' </summary>
    Public Function ExecutaMapa() As cristal_Result
        Dim cResult As cristal_Result = New cristal_Result()
        Try

            cResult = ExisteMapa()
            If (cResult.bResult) Then
                cResult = LigarMapa()
                If (cResult.bResult) Then
                    cResult = AtribuirParametros()
                    If (cResult.bResult) Then
                        ' Impressora and Impressora_Directa both go to To_Printer. Pedir matches
                        ' no case, so the True result from AtribuirParametros is reported without
                        ' any output.
                        Select Case myDestino
                            Case TipoDestino.Ecran
                                cResult = To_Ecran()
                            Case TipoDestino.Impressora, TipoDestino.Impressora_Directa
                                cResult = To_Printer()
                            Case TipoDestino.Pdf
                                cResult = To_PDF()
                            Case TipoDestino.Excell
                                cResult = To_Excell()
                            Case TipoDestino.Word
                                cResult = to_word()
                        End Select

                        ' Copy into the shared myResult rather than returning cResult, so every
                        ' path hands back the same object.
                        myResult.bResult = cResult.bResult
                        myResult.sMensagemErro = cResult.sMensagemErro
                    Else
                        myResult.bResult = cResult.bResult
                        myResult.sMensagemErro = cResult.sMensagemErro
                    End If
                Else
                    myResult.bResult = cResult.bResult
                    myResult.sMensagemErro = cResult.sMensagemErro
                End If
            Else
                myResult.bResult = cResult.bResult
                myResult.sMensagemErro = cResult.sMensagemErro
            End If
        Catch ex As Exception
            ' Any exception not already caught inside a step, such as a null credential in
            ' LigarMapa, ends up here as a failed result.
            myResult.bResult = False
            myResult.sMensagemErro = ex.Message.ToString
        End Try

        Return myResult
    End Function

    ''' <summary>
    ''' Interactive run that prompts the user for parameter values and destination. It raises
    ''' Mapa_Inicia, then Mapa_Progresso before each stage, and Mapa_Termina with the outcome on
    ''' every handled path.
    ''' </summary>
    Public Function ExtraiMapa() As Boolean

        ' The result of this first load is discarded. The test below loads the file again and uses
        ' that result.
        Call ExisteMapa()
        RaiseEvent Mapa_Inicia()
        Try
            ' abre o motor do mapa
            RaiseEvent Mapa_Progresso("Abrir Mapa")

            If ExisteMapa().bResult Then
                ' Liga o mapa a base de dados
                RaiseEvent Mapa_Progresso("Ligar o mapa a base de dados")
                ' Connects the main report and its subreports before the window is built.
                ' ConstroiJanela only needs the report's parameter metadata, but the output step
                ' needs the connections.
                If LigarMapa.bResult Then
                    ' faz uma rotina a organizar os parametros do mapa
                    RaiseEvent Mapa_Progresso("Ordenar parametros")
                    ' Must run before ConstroiJanela, which walks myParametros in the sorted order
                    ' built here.
                    Call OrdenarParametros()
                    ' organizar uma janela com todos os parametros
                    RaiseEvent Mapa_Progresso("Desenha janela")
                    ' False means the user closed the window without choosing an output. The
                    ' report is then not rendered.
                    If ConstroiJanela() = True Then
                        ' exporta o mapa para a janela qye pediu
                        RaiseEvent Mapa_Progresso("Extrair mapa")
                        ' myDestino now holds the value chosen in the window, not the value set by
                        ' the caller.
                        Select Case myDestino
                            Case TipoDestino.Ecran
                                If To_Ecran().bResult Then
                                    RaiseEvent Mapa_Progresso("")
                                    RaiseEvent Mapa_Termina(True)
                                    Return True
                                End If
                                RaiseEvent Mapa_Termina(False)
                                Return False
                            Case TipoDestino.Impressora
                                If To_Printer().bResult Then
                                    RaiseEvent Mapa_Progresso("")
                                    RaiseEvent Mapa_Termina(True)
                                    Return True
                                End If
                                RaiseEvent Mapa_Termina(False)
                                Return False
                            Case TipoDestino.Pdf
                                If To_PDF().bResult Then
                                    RaiseEvent Mapa_Progresso("")
                                    RaiseEvent Mapa_Termina(True)
                                    Return True
                                End If
                                RaiseEvent Mapa_Termina(False)
                                Return False
                            Case TipoDestino.Excell
                                If To_Excell().bResult Then
                                    RaiseEvent Mapa_Progresso("")
                                    RaiseEvent Mapa_Termina(True)
                                    Return True
                                End If
                                RaiseEvent Mapa_Termina(False)
                                Return False
                            Case TipoDestino.Word
                                If to_word().bResult Then
                                    RaiseEvent Mapa_Progresso("")
                                    RaiseEvent Mapa_Termina(True)
                                    Return True
                                End If
                                RaiseEvent Mapa_Termina(False)
                                Return False
                        End Select
                    Else
                        RaiseEvent Mapa_Termina(False)
                        Return False
                    End If
                Else
                    RaiseEvent Mapa_Termina(False)
                    Return False
                End If
            Else
                RaiseEvent Mapa_Termina(False)
                Return False
            End If
            ' Reached only when myDestino matches none of the cases above, such as Pedir or
            ' Impressora_Directa. It returns without raising Mapa_Termina.
            Return False
        Catch ex As Exception
            ' Errors are shown to the user and also sent through the events, so listeners can
            ' react even though a message box already appeared.
            MsgBox(ex.Message.ToString)
            RaiseEvent Mapa_Progresso(ex.Message.ToString)
            RaiseEvent Mapa_Termina(False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same chain as ExecutaMapa, but the output is always the PDF at FicheiroPDF, whatever
    ''' myDestino holds. A connection failure gets a fixed Portuguese prefix added before the
    ''' engine's message.
    ''' </summary>
    Public Function ExportaParaPDF() As cristal_Result
        Dim cResult As cristal_Result = New cristal_Result()
        Try

            cResult = ExisteMapa()
            If (cResult.bResult) Then
                cResult = LigarMapa()
                If (cResult.bResult) Then
                    cResult = AtribuirParametros()
                    If (cResult.bResult) Then
                        cResult = To_PDF()
                        If (cResult.bResult) Then
                            myResult.bResult = True
                            myResult.sMensagemErro = ""
                        Else
                            myResult.bResult = cResult.bResult
                            myResult.sMensagemErro = cResult.sMensagemErro
                        End If
                    Else
                        myResult.bResult = cResult.bResult
                        myResult.sMensagemErro = cResult.sMensagemErro
                    End If
                Else
                    myResult.bResult = cResult.bResult
                    myResult.sMensagemErro = "Não foi possivel ligar o mapa a base de dados !" & cResult.sMensagemErro
                End If
            Else
                myResult.bResult = cResult.bResult
                myResult.sMensagemErro = cResult.sMensagemErro
            End If
        Catch ex As Exception
            myResult.bResult = False
            myResult.sMensagemErro = ex.Message.ToString
        End Try

        Return myResult
    End Function

#End Region

#Region "Private METHODs"

    ''' <summary>
    ''' Turns a default-value token from the parameter file into display text. Known keywords become
    ''' dates or the year. Text starting with SELECT is run as a query. Anything else is returned
    ''' unchanged.
    ''' </summary>
    Private Function CalculaValorPorDefeito(ByVal sValor As String) As String
        ' função que retorna um valor por defeito para um determinado parametro
        Dim valorDefeito As String

        Try

            Select Case sValor
                Case ""
                    valorDefeito = ""
                Case "PRIMEIRODIAANO"
                    ' Keywords are formatted with the current culture's short date. For example,
                    ' "PRIMEIRODIAMES" on the 17th of a month gives the 1st of that month.
                    valorDefeito = FormatDateTime(DateSerial(Now().Year, 1, 1), DateFormat.ShortDate)
                Case "PRIMEIRODIAMES"
                    valorDefeito = FormatDateTime(DateSerial(Now().Year, Now().Month, 1), DateFormat.ShortDate)
                Case "DATAHOJE"
                    valorDefeito = FormatDateTime(Date.Now(), DateFormat.ShortDate)
                Case "ANO"
                    valorDefeito = Now().Year.ToString
                ' The SELECT test looks only at the first six characters. A literal default that
                ' happens to start that way would be executed as a query.
                Case Else
                    ' se começar com SELECT será um comando SQL
                    If Left(sValor, 6) = "SELECT" Then

                        ' abre a tabela com o SELECT passado no ficheiro de paramentros
                        Dim vTabela As DataTable
                        ' A new data access object is created per call, using the same connection
                        ' string that LigarMapa does not use.
                        Dim oaccess As New AcessoDados
                        oaccess.ConectionString = myconection
                        vTabela = oaccess.DataTable_Get(sValor)

                        ' devolve o valor da 1ª coluna 1º registo
                        If vTabela.Rows.Count = 0 Then
                            valorDefeito = ""
                        Else
                            ' Only the first column of the first row is used. A query returning
                            ' several rows still yields a single value, and no rows yields "".
                            valorDefeito = vTabela.Rows(0)(0)

                        End If
                    Else
                        valorDefeito = sValor
                    End If

            End Select

            Return valorDefeito
        Catch ex As Exception
            ' On any failure, including a value that cannot convert to String, the user sees the
            ' message with the function name and the field gets "".
            MsgBox(ex.Message.ToString + vbNewLine + "Função: CalculaValorPorDefeito")
            Return ""
        End Try


    End Function

    Private Function ListaDeValoresPorDefeito(ByVal sValor As String, ByVal sParametroLivre As String) As List(Of String)
        ' funcao que retorna o ValorPorDefeito e Lista separada por enter

        ' se for Parametro do tipo repete lista, o Valor por defeito vai para a lista e o ValorPorDefeito nao interessa
        ' por isso o nome do parametro é ValorPorDefeito(n) (ex: ValorPorDefeito3)
        ' quando é do tipo Range, o ValorPorDefeito é para repetir do valor do formulario e o ValorPorDefeito1 é o ValorPorDefeito a pra repetir para o 
        ' formulario
        ' a diferença como estão agrupadas é que para o Valor por defeito 1 nao existe lista

        ' ex: "Turma]10','8','4'[" vai ter o mesmo valor que "ValorPorDefeito3"

        ' cria acesso a dados
        Dim oaccess As AcessoDados = New AcessoDados
        oaccess.ConectionString = myconection
        Dim ltempvalores As List(Of String) = New List(Of String)

        ' verifiacr se tem valor do parametro livre na tabela
        If InStr(sValor, "@PL@") > 0 Then
            ' For example, "SELECT Nome FROM T WHERE Turma='@PL@'" with free value "10" becomes
            ' "...Turma='10'". The value is inserted as text, unquoted and unescaped.
            sValor = Replace(sValor, "@PL@", sParametroLivre)
        End If


        Try

            ' abre a tabela com o SELECT passado no ficheiro de paramentros
            Dim vTabela As DataTable
            ' Row values are taken in the order the query returns them. No sorting or duplicate
            ' removal happens here.
            vTabela = oaccess.DataTable_Get(sValor)

            ' devolve o valor da 1ª coluna
            For Each vRow As DataRow In vTabela.Rows
                ' valores para a lista pararelo do codigo
                ltempvalores.Add(vRow.Item(0).ToString)

            Next

            oaccess = Nothing
            Return ltempvalores
        Catch ex As Exception
            ' On a failed query the user sees the error, and the list built so far, usually empty,
            ' is still returned, so the combo is created with fewer items.
            MsgBox(ex.Message.ToString)
            Return ltempvalores

        End Try


    End Function

    ''' <summary>
    ''' Builds the prompt window from the sorted parameter names. Fields come from report metadata
    ''' plus INI keys ValorPorDefeito, ValorPorDefeito1, Lista and Lista1 under a section named
    ''' after each parameter. After a modal dialog, it reads the controls back into the report's
    ''' current values. It returns False when the user cancels.
    ''' </summary>
    Private Function ConstroiJanela() As Boolean

        ' função que constroi a janela a partir dos parametros do mapa
        Dim oJanela As FrmMapaPedidos = New FrmMapaPedidos
        oJanela.Conection = myconection
        ' A report without a title gets an empty window caption. The export methods do not make
        ' this check.
        If IsNothing(myMapa.SummaryInfo.ReportTitle) Then
            oJanela.Text = ""
        Else
            oJanela.Text = myMapa.SummaryInfo.ReportTitle.ToString
        End If


        Dim sTempValor As String = String.Empty
        Dim sTempValor1 As String = String.Empty
        Dim sTempLista As String = String.Empty
        Dim sTempLista1 As String = String.Empty
        Dim inum As Integer = 0

        ' criar parametro constantes com a data de hoje
        Dim dominParam As Date = Now().Date

        ' Ler o ficheiro de parametros txt
        Dim iniJanela As LorveNo_21_ini.ini = New LorveNo_21_ini.ini
        'Inicializar o FICHEIRO INI da classe
        iniJanela.FicheiroIni = myPercursoMapa & myNomeParametros

        Dim n As Integer = 0
        ' cursor que percorre os parametros do mapa
        Dim cParams As CrystalDecisions.Shared.ParameterField
        ' myParametros is in sorted order, so fields are created in the order the name prefixes
        ' give.
        For n = 0 To myParametros.Count - 1

            cParams = myMapa.ParameterFields.Find(myParametros(n), "")

            ' Each parameter name must start with two digits. For example, "03Turma" gives inum 3,
            ' which later selects ParametrosLIvres(3). A name without a numeric prefix throws
            ' here, and ExtraiMapa's Catch handles it.
            inum = Convert.ToInt32(Left(myParametros(n), 2))


            ' Only number, date and string parameters get fields. Other types still receive values
            ' in the read-back loop below.
            Select Case cParams.ParameterValueType

                Case ParameterValueKind.NumberParameter

                    ' Verificar se o parametro tem uma lista de valores
                    If cParams.DefaultValues.Count > 0 Then
                        ' Numbers with report defaults become a combo fed by the Lista key.
                        ' sTempValor is not recomputed in this branch, so it carries whatever the
                        ' previous parameter left, or "" for the first.
                        sTempLista = iniJanela.Ler(cParams.Name, "Lista")
                        oJanela.CriarCampos(myParametros(n), cParams.PromptText.ToString, FrmMapaPedidos.TipoCampo.Combo, sTempValor, , sTempLista)

                    Else

                        sTempValor = CalculaValorPorDefeito(iniJanela.Ler(cParams.Name, "ValorPorDefeito"))
                        ' verificar de é um range
                        sTempLista = iniJanela.Ler(cParams.Name, "Lista")
                        ' se o campo tiver lista??
                        oJanela.CriarCampos(myParametros(n), cParams.PromptText.ToString, FrmMapaPedidos.TipoCampo.tx_TextBox, sTempValor, , sTempLista)
                    End If

                Case ParameterValueKind.DateParameter
                    ' Date defaults usually come from the date keywords, such as "DATAHOJE" for
                    ' today.
                    sTempValor = CalculaValorPorDefeito(iniJanela.Ler(cParams.Name, "ValorPorDefeito"))
                    oJanela.CriarCampos(myParametros(n), cParams.PromptText.ToString, FrmMapaPedidos.TipoCampo.Data, sTempValor)

                Case ParameterValueKind.StringParameter
                    ' A string range with multiple values allowed creates no field. The read-back
                    ' loop also skips it, so it gets no current value.
                    If cParams.PromptingType = DiscreteOrRangeKind.RangeValue Then

                        ' verifica se é para aceitar multiplos valores
                        If cParams.EnableAllowMultipleValue = False Then

                            sTempValor = CalculaValorPorDefeito(iniJanela.Ler(cParams.Name, "ValorPorDefeito"))
                            sTempValor1 = CalculaValorPorDefeito(iniJanela.Ler(cParams.Name, "ValorPorDefeito1"))
                            ' verificar de é um range
                            sTempLista = iniJanela.Ler(cParams.Name, "Lista")
                            sTempLista1 = iniJanela.Ler(cParams.Name, "Lista1")
                            ' se o campo tiver lista??
                            oJanela.CriarCampos(myParametros(n), cParams.PromptText.ToString, FrmMapaPedidos.TipoCampo.tx_TextBoxRange, sTempValor, sTempValor1, sTempLista, sTempLista1)
                        End If
                    Else

                        ' verifica se é para aceitar multiplos valores
                        If cParams.EnableAllowMultipleValue = False Then
                            ' caso o parametro tenha mais que um valor por defeito cria um campo combo
                            If cParams.DefaultValues.Count > 1 Then
                                ' With more than one report default, a combo is built. Its items
                                ' are the report's own defaults when Lista is empty, otherwise the
                                ' rows of the Lista query.
                                sTempValor = CalculaValorPorDefeito(iniJanela.Ler(cParams.Name, "ValorPorDefeito"))
                                sTempLista = iniJanela.Ler(cParams.Name, "Lista")

                                Dim lListaItens As List(Of String) = New List(Of String)
                                If sTempLista.ToString = "" Then
                                    For Each vDefault As ParameterDiscreteValue In cParams.DefaultValues
                                        lListaItens.Add(CStr(vDefault.Value))
                                    Next
                                Else
                                    ' executa a lista para setar os valores por defeito
                                    lListaItens = Me.ListaDeValoresPorDefeito(sTempLista, ParametrosLIvres(inum).ToString)
                                End If

                                ' adicionar descricaoi do parametro
                                oJanela.CriarLabel(myParametros(n), cParams.PromptText.ToString, 0)
                                ' adiciona o parametr
                                oJanela.CriarCombo(myParametros(n), cParams.PromptText.ToString, lListaItens, 250)
                                ' limpa a memoria
                                lListaItens = Nothing
                            Else
                                sTempValor = CalculaValorPorDefeito(iniJanela.Ler(cParams.Name, "ValorPorDefeito"))
                                ' verificar de é um range
                                sTempLista = iniJanela.Ler(cParams.Name, "Lista")
                                ' se o campo tiver lista??
                                oJanela.CriarCampos(myParametros(n), cParams.PromptText.ToString, FrmMapaPedidos.TipoCampo.tx_TextBox, sTempValor, , sTempLista)

                            End If

                        End If
                    End If

                ' Parameters of other types get no field, and the read-back loop assigns them
                ' fixed or current-time values.
                Case Else
                    ' para os parametros não definidos não cria campos
                End Select
        Next
        ' ajusta a altura da janela
        Dim iHeight As Integer = 0
        ' The window height follows the lowest label, since labels are created one per field.
        For Each ctrX As Control In oJanela.Controls
            If TypeOf ctrX Is Label Then
                If ctrX.Top > iHeight Then iHeight = ctrX.Top
            End If

        Next

        ' For example, if the last label's Top is 220, the window becomes 370 pixels high.
        oJanela.Height = iHeight + 150

        ' janela de prompt  to report
        oJanela.saida = -1
        ' saida is set to -1 before the modal dialog. If it is still -1 afterwards, the user left
        ' without choosing an output.
        oJanela.ShowDialog()
        ' set parameters to cristal
        If oJanela.saida = -1 Then
            oJanela.Dispose()
            Return False
        Else

            ' ler o formulário
            Dim sValorCampo As String = ""
            Dim sValorCampo1 As String = ""
            ' The read-back walks ParameterFields in report order, not myParametros order.
            ' Controls are matched by name: "tb_", "cb_" or "dt_" plus the parameter name.
            For Each parameterField As ParameterField In myMapa.ParameterFields

                sValorCampo = ""
                sValorCampo1 = ""
                ' ler os campos da janela complementares ao mapa
                Select Case parameterField.ParameterValueType

                    Case ParameterValueKind.NumberParameter
                        ' analisar se é para preencher com um máximo e minimo
                        If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                            If parameterField.EnableAllowMultipleValue = True Then
                                parameterField.CurrentValues.AddValue(100.0)

                            Else

                                parameterField.CurrentValues.AddRange(0.0, 100.0, RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)

                            End If
                        Else
                            ' For a number combo, the selected position is stored, not the item
                            ' text. For example, the third item gives "2", and no selection gives
                            ' "-1".
                            For Each ctrX In oJanela.Controls
                                ' ler os campos do mapa
                                If TypeName(ctrX) = "TextBox" Then
                                    If ctrX.Name = "tb_" & parameterField.Name Then
                                        sValorCampo = ctrX.text
                                        Exit For

                                    End If
                                ElseIf TypeName(ctrX) = "ComboBox" Then
                                    If ctrX.Name = "cb_" & parameterField.Name Then
                                        sValorCampo = ctrX.SelectedIndex.ToString

                                    End If
                                End If

                            Next
                            parameterField.CurrentValues.AddValue(sValorCampo)

                        End If
                    Case ParameterValueKind.CurrencyParameter

                        ' Currency and boolean parameters get fixed values and are never prompted.
                        parameterField.CurrentValues.AddValue(2)
                    Case ParameterValueKind.BooleanParameter

                        parameterField.CurrentValues.AddValue(True)
                    Case ParameterValueKind.DateParameter

                        ' dominParam is not reset per parameter. It starts as today's date and
                        ' otherwise keeps the last date read, so a date parameter without a picker
                        ' reuses that value.
                        For Each ctrX In oJanela.Controls
                            ' ler os campos do mapa
                            If TypeName(ctrX) = "DateTimePicker" Then
                                If ctrX.Name = "dt_" & parameterField.Name Then
                                    ' The picker's text is converted implicitly to a Date using
                                    ' the current culture.
                                    dominParam = ctrX.text
                                    Exit For
                                End If
                            End If
                        Next
                        parameterField.CurrentValues.AddValue(dominParam)
                    Case ParameterValueKind.StringParameter

                        ' A single-value string range is read from two text boxes: "tb_name" for
                        ' the lower bound and "tb_name_1" for the upper. Both bounds are
                        ' inclusive.
                        If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then

                            If parameterField.EnableAllowMultipleValue = False Then

                                ' R1
                                For Each ctrX In oJanela.Controls
                                    ' ler os campos do mapa
                                    If TypeName(ctrX) = "TextBox" Then
                                        If ctrX.Name = "tb_" & parameterField.Name Then
                                            sValorCampo = ctrX.text
                                            Exit For

                                        End If
                                    End If
                                Next
                                ' R2
                                For Each ctrX In oJanela.Controls
                                    ' ler os campos do mapa
                                    If TypeName(ctrX) = "TextBox" Then
                                        If ctrX.Name = "tb_" & parameterField.Name & "_1" Then
                                            sValorCampo1 = ctrX.text
                                            Exit For

                                        End If
                                    End If
                                Next
                                parameterField.CurrentValues.AddRange(sValorCampo, sValorCampo1, RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)

                            End If


                        Else
                            ' verifica se é para aceitar multiplos valores
                            If parameterField.EnableAllowMultipleValue = True Then
                                ' Multi-value discrete strings get three fixed values and are not
                                ' read from the window.
                                parameterField.CurrentValues.AddValue(1)
                                parameterField.CurrentValues.AddValue(2)
                                parameterField.CurrentValues.AddValue(3)
                            Else

                                ' ler os campos da janela complementares ao mapa
                                For Each ctrX In oJanela.Controls
                                    ' ler os campos do mapa
                                    If TypeName(ctrX) = "TextBox" Then
                                        If ctrX.Name = "tb_" & parameterField.Name Then
                                            sValorCampo = ctrX.text
                                            Exit For

                                        End If
                                    ElseIf TypeName(ctrX) = "ComboBox" Then
                                        If ctrX.Name = "cb_" & parameterField.Name Then
                                            sValorCampo = ctrX.text
                                            Exit For

                                        End If
                                    End If
                                Next

                                parameterField.CurrentValues.AddValue(sValorCampo)

                            End If
                        End If

                    Case ParameterValueKind.DateTimeParameter

                        parameterField.CurrentValues.AddValue(Now())
                    Case ParameterValueKind.TimeParameter

                        parameterField.CurrentValues.AddValue(Now)
                    Case Else
                        ' Any other parameter type gets no value and shows its numeric type code
                        ' to the user.
                        MsgBox("parameterField.ParameterValueType=" & parameterField.ParameterValueType)
                End Select

            Next

            ' The window's integer choice is cast onto TipoDestino. For example, saida 3 selects
            ' Pdf.
            myDestino = oJanela.saida
            oJanela.Dispose()
            oJanela = Nothing

        End If
        Return True
    End Function

    ''' <summary>
    ''' Non-interactive parameter fill. Discrete values come from ParametrosLIvres by position.
    ''' Mixed range-and-discrete number parameters take vNumero from matching rows of the Parametros
    ''' table. Other cases get fixed or current-time values. Any failure, such as a short
    ''' ParametrosLIvres, turns into a failed result.
    ''' </summary>
    Private Function AtribuirParametros() As cristal_Result
        ' esta função as variaveis no mapa
        Dim cResult As cristal_Result = New cristal_Result()
        Dim inum As Integer = 0

        Try

            ' ler as variaveis da tabela TMapasParametros
            Dim Tmapas_parametros() As System.Data.DataRow
            For Each parameterField As ParameterField In myMapa.ParameterFields
                ' inum counts from 1 in ParameterFields order, so ParametrosLIvres(inum - 1) is
                ' the entry at the parameter's zero-based position.
                inum += 1
                Try
                    If IsNothing(myMapaParametros) Then
                        Tmapas_parametros = Nothing
                    Else
                        ' Rows are matched on the upper-cased parameter name. A name containing a
                        ' quote makes the filter expression invalid, and the inner Catch then
                        ' treats it as having no rows.
                        Tmapas_parametros = myMapaParametros.Select("Parametro='" & parameterField.Name.ToUpper & "' ")
                    End If

                Catch ex As Exception
                    Tmapas_parametros = Nothing
                End Try

                Select Case parameterField.ParameterValueType
                    Case ParameterValueKind.NumberParameter
                        ' analisar se é para preencher com um máximo e minimo
                        If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                            If parameterField.EnableAllowMultipleValue = True Then

                            End If
                        ElseIf parameterField.PromptingType = DiscreteOrRangeKind.DiscreteValue Then

                            ' Val reads the leading number from the text. For example, "12abc"
                            ' gives 12 and "" gives 0, so bad text does not throw.
                            parameterField.CurrentValues.AddValue(Val(ParametrosLIvres(inum - 1)))
                        Else
                            ' se o sql pedir minimos mas com 1 unico registo o mapa pede números mas como parametros únicos
                            For Each cRowParam In If(Tmapas_parametros, New DataRow() {})

                                ' The If() fallback to an empty array means a missing table or
                                ' failed filter simply adds nothing.
                                parameterField.CurrentValues.AddValue(cRowParam("vNumero"))
                            Next

                        End If
                    Case ParameterValueKind.CurrencyParameter

                        parameterField.CurrentValues.AddValue(2)
                    Case ParameterValueKind.BooleanParameter

                        parameterField.CurrentValues.AddValue(True)
                    Case ParameterValueKind.DateParameter

                        ' Date parameters always get the current date and time, whatever
                        ' ParametrosLIvres holds.
                        parameterField.CurrentValues.AddValue(Now)
                    Case ParameterValueKind.StringParameter
                        ' analisar se é para preencher com um máximo e minimo
                        If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                            ' verifica se é para aceitar multiplos valores
                            If parameterField.EnableAllowMultipleValue = True Then

                                ' Both string-range branches add the same single inclusive range
                                ' with equal bounds, whether or not multiple values are allowed.
                                parameterField.CurrentValues.AddRange("100337120", "100337120", RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)

                            Else
                                parameterField.CurrentValues.AddRange("100337120", "100337120", RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)

                            End If
                        Else
                            ' verifica se é para aceitar multiplos valores
                            If parameterField.EnableAllowMultipleValue = True Then
                                parameterField.CurrentValues.AddValue(1)
                                parameterField.CurrentValues.AddValue(2)
                                parameterField.CurrentValues.AddValue(3)

                            Else
                                ' Single string parameters take the free parameter text as it
                                ' stands. Nothing is converted or trimmed.
                                parameterField.CurrentValues.AddValue(ParametrosLIvres(inum - 1))

                            End If
                        End If

                    Case ParameterValueKind.DateTimeParameter

                        parameterField.CurrentValues.AddValue(Now())
                    Case ParameterValueKind.TimeParameter

                        parameterField.CurrentValues.AddValue(Now)

                End Select
            Next

            cResult.bResult = True
            cResult.sMensagemErro = ""
            Return cResult

        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = ex.Message.ToString
            Return cResult
        End Try

    End Function

    ''' <summary>
    ''' Loads the .rpt into myMapa. Path and name are simply concatenated, so PercursoMapa must end
    ''' with a separator. For example, "C:\Mapas\" plus "Vendas.rpt".
    ''' </summary>
    Private Function ExisteMapa() As cristal_Result

        Dim cResult As cristal_Result = New cristal_Result()
        Try
            myMapa.Load(myPercursoMapa & myNomeMapa)
            cResult.bResult = True
            cResult.sMensagemErro = ""
            Return cResult
        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = ex.Message.ToString
            Return cResult
        End Try

    End Function

    ''' <summary>
    ''' Fills all four credential fields from the INI, overwriting any values already set.
    ''' </summary>
    Private Sub GetSqlConnection()

        ' ler INIConect
        Dim iniConect As New LorveNo_21_ini.ini
        Dim SqlInfo As New LorveNo_21_ini.ini.sqlC
        iniConect.FicheiroIni = myFicheiroIni
        ' Section "Sql" with keys Servidor, Empresa, Username and Password. The Empresa key
        ' becomes the database name.
        SqlInfo = iniConect.SQLConnectionInfo("Sql", "Servidor", "Empresa", "Username", "Password")
        mySqlServidor = SqlInfo.Servidor
        mySqlNomeBaseDados = SqlInfo.BaseDeDados
        mySqlPassword = SqlInfo.Password
        mySqlUser = SqlInfo.Utilizador
        SqlInfo = Nothing

    End Sub

    ''' <summary>
    ''' Points every data source connection of the report and of each subreport at the same server,
    ''' database and login.
    ''' </summary>
    Private Function LigarMapa() As cristal_Result
        ' liga o mapa ao SLQ

        Dim cResult As cristal_Result = New cristal_Result()

        ' Only a Nothing server triggers the INI read. An empty server string skips it and then
        ' fails the check below.
        If mySqlServidor Is Nothing Then
            GetSqlConnection()
        End If
        ' All four values must be non-Nothing. Or evaluates every operand, so a Nothing in any one
        ' throws outside this method's Try and reaches the caller's Catch.
        If mySqlServidor.Trim = "" Or mySqlNomeBaseDados.Trim = "" Or mySqlUser.Trim = "" Or mySqlPassword.Trim = "" Then
            cResult.bResult = False
            cResult.sMensagemErro = "Não foi passada a ligação ao SQL Server"
            Return cResult
        End If
        Try
            ' cria objeto subreport
            Dim objsubreport As ReportDocument
            ' liga as conecçoes do mapa principal ao SQL
            For Each conect As IConnectionInfo In myMapa.DataSourceConnections
                ' Connections of the main report are set first. Subreports keep their own
                ' connections and need the loop below.
                conect.SetConnection(mySqlServidor, mySqlNomeBaseDados, mySqlUser, mySqlPassword)
            Next
            'liga as conteções de todos os subreports
            For Each objsubreport In myMapa.Subreports
                For Each conection As IConnectionInfo In objsubreport.DataSourceConnections
                    conection.SetConnection(mySqlServidor, mySqlNomeBaseDados, mySqlUser, mySqlPassword)
                Next

            Next
            cResult.bResult = True
            cResult.sMensagemErro = ""
            Return cResult
        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = ex.Message.ToString
            Return cResult
        End Try

    End Function

    ''' <summary>
    ''' Builds myParametros as the sorted list of all parameter names. The two-digit prefixes thus
    ''' set the prompt order, so "02Data" comes before "10Turma".
    ''' </summary>
    Private Sub OrdenarParametros()
        ' Ordenar os parametros para ter prompt corretos pela ordem dos parametros
        Dim cParamX As ParameterField
        Dim n As Integer = 0
        ' reDim para o numero de parametros
        ReDim myParametros(myMapa.ParameterFields.Count - 1)
        For Each cParamX In myMapa.ParameterFields
            myParametros(n) = cParamX.Name.ToString
            n += 1
        Next
        ' Strings are sorted with the default comparer, so prefixes must have the same width for
        ' numeric order to hold.
        Array.Sort(myParametros)
    End Sub

    ''' <summary>
    ''' Shows the report in a new viewer form with the report title as caption. The form is not
    ''' modal, and the report stays open for it.
    ''' </summary>
    Private Function To_Ecran() As cristal_Result
        Dim f As FrmVisu = New FrmVisu()
        Dim oResult As cristal_Result = New cristal_Result()

        f.WindowState = FormWindowState.Normal
        Try
            f.Cristal.ReportSource = myMapa
            If IsNothing(myMapa.SummaryInfo.ReportTitle) Then
                f.Text = ""
            Else
                f.Text = myMapa.SummaryInfo.ReportTitle.ToString
            End If

            oResult.bResult = True
            ' Show returns at once, so success means the viewer opened, not that the user finished
            ' viewing.
            f.Show()
        Catch ex As Exception
            oResult.bResult = False
            oResult.sMensagemErro = "Erro ao visualizar o mapa !" & vbNewLine & ex.Message.ToString

        End Try

        Return oResult
    End Function

    ''' <summary>
    ''' Asks the user for a path, exports an Excel workbook there and closes the report. Cancelling
    ''' returns a failed result with a fixed message.
    ''' </summary>
    Private Function To_Excell() As cristal_Result
        Dim cResult As cristal_Result = New cristal_Result()

        Try

            Dim SaveFd As New SaveFileDialog
            SaveFd.AddExtension = True
            SaveFd.DefaultExt = ".xlsx"
            SaveFd.Filter = "Ficheiro Excel|*.xlsx"
            SaveFd.FilterIndex = 0
            SaveFd.RestoreDirectory = True
            ' The suggested name comes from the report title. If the title is Nothing, this
            ' throws, and the Catch returns it as a failure.
            SaveFd.FileName = myMapa.SummaryInfo.ReportTitle.ToString & ".xlsx"
            If SaveFd.ShowDialog() = DialogResult.OK Then


                ' After Close, the document must be loaded again by ExisteMapa before it can be
                ' rendered once more.
                myMapa.ExportToDisk(ExportFormatType.ExcelWorkbook, SaveFd.FileName)
                ' para testar no ambiente de desenvolvimento fecha o mapa
                myMapa.Close()
                cResult.bResult = True
                cResult.sMensagemErro = ""
            Else
                cResult.bResult = False
                cResult.sMensagemErro = "Cancelado pelo utilizador"
                ' para testar no ambiente de desenvolvimento fecha o mapa
                myMapa.Close()

            End If

        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = ex.Message.ToString
        End Try

        Return cResult

    End Function

    ''' <summary>
    ''' Exports to FicheiroPDF without any dialog. Unlike the other exports, it does not close the
    ''' report afterwards.
    ''' </summary>
    Private Function To_PDF() As cristal_Result

        Dim cResult As cristal_Result = New cristal_Result()
        Try
            'criar o PDF
            myMapa.ExportToDisk(ExportFormatType.PortableDocFormat, myFicheiroPDF)
            cResult.bResult = True
            cResult.sMensagemErro = ""
        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = ex.Message.ToString
        End Try

        Return cResult
    End Function

    ''' <summary>
    ''' Prints without the report engine's own dialog. When PodeMudarImpressora is set, a standard
    ''' PrintDialog chooses the printer, and cancelling it returns a failed result. Otherwise the
    ''' name set through NomeImpressora is used.
    ''' </summary>
    Private Function To_Printer() As cristal_Result

        Dim cResult As cristal_Result = New cristal_Result()

        Try
            Dim PrinterSettings As Printing.PrinterSettings = New Printing.PrinterSettings
            Dim pageSettings As Printing.PageSettings = New Printing.PageSettings

            If myPodeMudarImpressora Then
                Dim printDlg As New PrintDialog
                If printDlg.ShowDialog() <> DialogResult.OK Then
                    cResult.bResult = False
                    cResult.sMensagemErro = "Cancelado pelo utilizador"
                    Return cResult
                End If
                PrinterSettings.PrinterName = printDlg.PrinterSettings.PrinterName
                ' The chosen printer's full settings are copied into the page settings, so paper
                ' choices from the dialog apply as well.
                pageSettings.PrinterSettings = printDlg.PrinterSettings
            Else
                ' Without the dialog, only the printer name is set. Page settings stay at their
                ' defaults.
                PrinterSettings.PrinterName = myImpressora
            End If
            'Imprime com essas configurações sem abrir o diálogo padrão
            myMapa.PrintToPrinter(PrinterSettings, pageSettings, False)
            ' fecha o mapa
            myMapa.Close()

            cResult.bResult = True
            cResult.sMensagemErro = ""
        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = "Erro ao imprimir o mapa !" & vbNewLine & ex.Message.ToString

        End Try
        Return cResult
    End Function
    ''' <summary>
    ''' Same flow as To_Excell, but exports a Word document. The title-based file name also throws
    ''' when the title is Nothing.
    ''' </summary>
    Private Function to_word() As cristal_Result
        Dim cResult As cristal_Result = New cristal_Result()

        Try
            ' cria uma fileDaalog para definir o local do ficheiro a criar !
            Dim SaveFd As New SaveFileDialog
            SaveFd.AddExtension = True
            SaveFd.DefaultExt = ".docx"
            SaveFd.Filter = "Ficheiro Word|*.docx"
            SaveFd.FilterIndex = 0
            SaveFd.RestoreDirectory = True
            ' Sugere um nome para o ficheiro se baseado no titulo do Report
            SaveFd.FileName = myMapa.SummaryInfo.ReportTitle.ToString & ".docx"
            If SaveFd.ShowDialog() = DialogResult.OK Then
                ' Exporta o Report para um ficheiro pre-determinado (SaveFd.FileName) 
                myMapa.ExportToDisk(ExportFormatType.WordForWindows, SaveFd.FileName)
                ' fecha o mapa
                myMapa.Close()
                'esta não serve para nada as mensagem
                cResult.bResult = True
                cResult.sMensagemErro = ""
            Else
                cResult.bResult = False
                cResult.sMensagemErro = "Utilizador Cancelou"
                ' fecha o mapa
                myMapa.Close()
            End If

        Catch ex As Exception
            cResult.bResult = False
            cResult.sMensagemErro = "Erro ao exportar o mapa !" & vbNewLine & ex.Message.ToString
        End Try
        Return cResult
    End Function

#End Region

#Region "internal classes and structures"

    Private Class crParametros
        Public Property NomeParametro As String

        Public Property ValorParametro As String

    End Class
    ''' <summary>
    ''' Outcome of each step: a success flag and, on failure, a message for the caller to show.
    ''' </summary>
    Public Class cristal_Result
        Public Property bResult As Boolean

        Public Property sMensagemErro As String

    End Class
#End Region

#Region "Enum"

    ''' <summary>
    ''' Output destinations. The explicit values matter because ConstroiJanela assigns the window's
    ''' integer choice directly to myDestino.
    ''' </summary>
    Public Enum TipoDestino
        ''' <summary>
        ''' Pedir has no output branch in any of the run methods.
        ''' </summary>
        Pedir = 0
        Ecran = 1
        Impressora = 2
        Pdf = 3
        Excell = 4
        Word = 5
        ''' <summary>
        ''' Handled like Impressora in ExecutaMapa. ExtraiMapa has no case for it.
        ''' </summary>
        Impressora_Directa = 6
    End Enum

#End Region

End Class
