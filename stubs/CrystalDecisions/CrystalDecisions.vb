' SUBSTITUTO (stand-in) do Crystal Reports: não é o motor verdadeiro, que não se pode ter aqui.
' Tem só os membros que o LorsaVio usa. Um .rpt é um ficheiro de texto:
'   1ª linha: o título do mapa
'   uma linha por parâmetro, com os campos separados por "|":
'     nome|tipo|DiscreteValue ou RangeValue|True ou False (vários valores)|texto do pedido|valores por defeito...
'   o tipo é um nome de ParameterValueKind (StringParameter, NumberParameter, DateParameter, ...).
' O mapa "desenha-se" como texto: o título, a ligação dada em SetConnection (servidor, base de
' dados, utilizador) e os valores atuais de cada parâmetro. ExportToDisk escreve esse texto no
' ficheiro, PrintToPrinter imprime-o na impressora indicada e o CrystalReportViewer mostra-o.

Namespace CrystalDecisions.Shared

    Public Enum ParameterValueKind
        NumberParameter
        CurrencyParameter
        BooleanParameter
        DateParameter
        StringParameter
        DateTimeParameter
        TimeParameter
    End Enum

    Public Enum DiscreteOrRangeKind
        DiscreteValue
        RangeValue
        DiscreteAndRangeValue
    End Enum

    Public Enum RangeBoundType
        NoBound
        BoundExclusive
        BoundInclusive
    End Enum

    Public Enum ExportFormatType
        NoFormat
        PortableDocFormat
        WordForWindows
        ExcelWorkbook
    End Enum

    Public Interface IConnectionInfo
        Sub SetConnection(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String)
    End Interface

    Public MustInherit Class ParameterValue
    End Class

    Public Class ParameterDiscreteValue
        Inherits ParameterValue
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return CStr(Value)
        End Function
    End Class

    Public Class ParameterRangeValue
        Inherits ParameterValue
        Public Property StartValue As Object
        Public Property EndValue As Object
        Public Overrides Function ToString() As String
            Return StartValue & " .. " & EndValue
        End Function
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterValue)

        Public Sub AddValue(ByVal value As Object)
            Add(New ParameterDiscreteValue With {.Value = value})
        End Sub

        ''' <summary>
        ''' The bound types are ignored in this stub, whereas Crystal Reports keeps them on the
        ''' range value.
        ''' </summary>
        Public Overloads Sub AddRange(ByVal startValue As Object, ByVal endValue As Object, ByVal lowerBound As RangeBoundType, ByVal upperBound As RangeBoundType)
            Add(New ParameterRangeValue With {.StartValue = startValue, .EndValue = endValue})
        End Sub
    End Class

    Public Class ParameterField
        Public Property Name As String
        Public Property ParameterValueType As ParameterValueKind
        Public Property PromptingType As DiscreteOrRangeKind
        Public Property EnableAllowMultipleValue As Boolean
        Public Property PromptText As String
        Public ReadOnly Property DefaultValues As New ParameterValues
        Public ReadOnly Property CurrentValues As New ParameterValues
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)

        ''' <summary>
        ''' reportName is ignored here, whereas Crystal Reports searches the named subreport.
        ''' </summary>
        Public Overloads Function Find(ByVal name As String, ByVal reportName As String) As ParameterField
            Return Me.FirstOrDefault(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class SummaryInfo
        Public Property ReportTitle As String
    End Class

    Public Class ReportDocument
        Implements CrystalDecisions.Shared.IConnectionInfo

        Public ReadOnly Property ParameterFields As New CrystalDecisions.Shared.ParameterFields
        Public ReadOnly Property SummaryInfo As New SummaryInfo
        Public ReadOnly Property Subreports As New List(Of ReportDocument)
        Private myLigacao As String = ""

        ''' <summary>
        ''' O mapa tem uma só ligação: ele próprio.
        ''' </summary>
        Public ReadOnly Property DataSourceConnections As CrystalDecisions.Shared.IConnectionInfo()
            Get
                Return {Me}
            End Get
        End Property

        Public Sub SetConnection(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String) Implements CrystalDecisions.Shared.IConnectionInfo.SetConnection
            myLigacao = String.Format("Servidor: {0}  Base de dados: {1}  Utilizador: {2}", server, database, user)
        End Sub

        ''' <summary>
        ''' Lê o mapa; um ficheiro que não existe lança FileNotFoundException.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            ' This stub reads a plain text file, unlike Crystal Reports, which loads a binary .rpt
            ' report.
            Dim sLinhas As String() = IO.File.ReadAllLines(filename)
            SummaryInfo.ReportTitle = sLinhas(0)
            ParameterFields.Clear()
            For Each sLinha As String In sLinhas.Skip(1).Where(Function(l) l.Trim <> "")
                Dim sCampos As String() = sLinha.Split("|"c)
                Dim oCampo As New CrystalDecisions.Shared.ParameterField With {
                    .Name = sCampos(0),
                    .ParameterValueType = [Enum].Parse(GetType(CrystalDecisions.Shared.ParameterValueKind), sCampos(1)),
                    .PromptingType = [Enum].Parse(GetType(CrystalDecisions.Shared.DiscreteOrRangeKind), sCampos(2)),
                    .EnableAllowMultipleValue = CBool(sCampos(3)),
                    .PromptText = sCampos(4)
                }
                For Each sDefeito As String In sCampos.Skip(5)
                    oCampo.DefaultValues.AddValue(sDefeito)
                Next
                ParameterFields.Add(oCampo)
            Next
        End Sub

        ''' <summary>
        ''' O mapa desenhado como texto.
        ''' </summary>
        Public Function Texto() As String
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(SummaryInfo.ReportTitle)
            sb.AppendLine(myLigacao)
            For Each oCampo In ParameterFields
                sb.AppendLine(oCampo.Name & ": " & String.Join("; ", oCampo.CurrentValues))
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' formatType is ignored, so this stub always writes plain text, unlike Crystal Reports,
        ''' which writes a PDF, Word or Excel file.
        ''' </summary>
        Public Sub ExportToDisk(ByVal formatType As CrystalDecisions.Shared.ExportFormatType, ByVal fileName As String)
            IO.File.WriteAllText(fileName, Texto)
        End Sub

        ''' <summary>
        ''' Page settings and the reformat flag are ignored here, and only the report text is drawn.
        ''' </summary>
        Public Sub PrintToPrinter(ByVal printerSettings As Printing.PrinterSettings, ByVal pageSettings As Printing.PageSettings, ByVal reformatReportPageSettings As Boolean)
            Using oDoc As New Printing.PrintDocument
                oDoc.PrinterSettings = printerSettings
                oDoc.DocumentName = SummaryInfo.ReportTitle
                AddHandler oDoc.PrintPage, Sub(sender, e)
                                               Using oLetra As New Font(FontFamily.GenericSansSerif, 10)
                                                   e.Graphics.DrawString(Texto, oLetra, Brushes.Black, e.MarginBounds.Location)
                                               End Using
                                           End Sub
                oDoc.Print()
            End Using
        End Sub

        ''' <summary>
        ''' This does nothing in this stub, while Crystal Reports releases the loaded report on
        ''' Close.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Dispose()
        End Sub

    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>
    ''' Mostra o texto do mapa dado em ReportSource.
    ''' </summary>
    Public Class CrystalReportViewer
        Inherits TextBox

        Private myReportSource As Object

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        Public Property ReportSource As Object
            Get
                Return myReportSource
            End Get
            Set(ByVal value As Object)
                myReportSource = value
                Text = CType(value, CrystalDecisions.CrystalReports.Engine.ReportDocument).Texto.Replace(vbLf, vbCrLf)
            End Set
        End Property

    End Class

End Namespace
