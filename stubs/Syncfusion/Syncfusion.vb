' SUBSTITUTO (stand-in) dos controlos WinForms da Syncfusion, que o NuGet não serve aqui. Só os membros
' que os ecrãs e a Lista usam, sobre os controlos do WinForms:
'   GridGroupingControl sobre um DataGridView (DataSource guarda e devolve a DataTable, e as edições
'   chegam a ela), ComboBoxAdv e MultiColumnComboBox sobre um ComboBox, GradientPanel sobre um Panel.
' As definições que só dão estilo ao controlo são propriedades simples.

Namespace Syncfusion.Windows.Forms

    Public Enum VisualStyle
        Metro
    End Enum

    Public Enum GridVisualStyles
        Office2007
        Office2016Colorful
    End Enum

    Public Class MetroColorTable
    End Class

End Namespace

Namespace Syncfusion.Grouping

    Public Enum EngineOptimizations
        DisableCounters
    End Enum

    ''' <summary>
    ''' Um registo da grelha: a linha da DataTable.
    ''' </summary>
    Public Class Record
        Private ReadOnly myLinha As DataRowView

        Public Sub New(ByVal oLinha As DataRowView)
            myLinha = oLinha
        End Sub

        Public Function GetValue(ByVal sColuna As String) As Object
            Return myLinha(sColuna)
        End Function
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid

    Public Enum GridShowCurrentCellBorder
        AlwaysVisible
        HideAlways
        WhenGridActive
        ThinFrame
        GrayWhenLostFocus
    End Enum

    Public Enum GridHorizontalAlignment
        Left
        Center
        Right
    End Enum

End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    ''' <summary>
    ''' Grouping, the group drop area and the visual style have no effect here, and rows are shown
    ''' flat by the DataGridView, whereas Syncfusion's control groups records by the columns dragged
    ''' to the drop area.
    ''' </summary>
    Public Class GridGroupingControl
        Inherits DataGridView

        Public Property AlphaBlendSelectionColor As Color
        Public Property ShowCurrentCellBorderBehavior As GridShowCurrentCellBorder
        Public Property UseRightToLeftCompatibleTextBox As Boolean
        Public Property VersionInfo As String
        Public Property GridVisualStyles As Syncfusion.Windows.Forms.GridVisualStyles
        Public Property EnableAutoSize As Boolean
        Public Property AllowedOptimizations As Syncfusion.Grouping.EngineOptimizations
        Public Property ShowGroupDropArea As Boolean
        Public ReadOnly Property TableOptions As New GridTableOptions
        Public ReadOnly Property TopLevelGroupOptions As New GridGroupOptions
        Public ReadOnly Property GridGroupDropArea As New GridGroupDropArea
        Public ReadOnly Property TableDescriptor As GridTableDescriptor
        Public ReadOnly Property Table As GridTable

        Public Sub New()
            AllowUserToAddRows = False
            TableDescriptor = New GridTableDescriptor(Me)
            Table = New GridTable(Me)
        End Sub
    End Class

    Public Class GridTableOptions
        ''' <summary>
        ''' AllowSortColumns, ListBoxSelectionMode and SelectionBackColor are only stored, and
        ''' sorting and selection follow the DataGridView's own settings, whereas in Syncfusion
        ''' setting AllowSortColumns to False stops column sorting.
        ''' </summary>
        Public Property AllowSortColumns As Boolean
        Public Property ListBoxSelectionMode As SelectionMode
        Public Property SelectionBackColor As Color
    End Class

    Public Class GridGroupOptions
        Public Property ShowCaption As Boolean
    End Class

    Public Class GridGroupDropArea
        Public Property DragColumnHeaderText As String
    End Class

    Public Class GridTable
        Private ReadOnly myGrelha As DataGridView

        Public Sub New(ByVal oGrelha As DataGridView)
            myGrelha = oGrelha
        End Sub

        Public WriteOnly Property DefaultRecordRowHeight As Integer
            Set(ByVal value As Integer)
                myGrelha.RowTemplate.Height = value
            End Set
        End Property

        ''' <summary>
        ''' O registo da linha atual, ou Nothing sem linha atual.
        ''' </summary>
        Public ReadOnly Property CurrentRecord As Syncfusion.Grouping.Record
            Get
                If myGrelha.CurrentRow Is Nothing Then Return Nothing
                Return New Syncfusion.Grouping.Record(CType(myGrelha.CurrentRow.DataBoundItem, DataRowView))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' AllowEdit, AllowNew e AllowRemove passam para a grelha; as colunas são as da grelha.
    ''' </summary>
    Public Class GridTableDescriptor
        Private ReadOnly myGrelha As DataGridView

        Public Sub New(ByVal oGrelha As DataGridView)
            myGrelha = oGrelha
        End Sub

        Public WriteOnly Property AllowEdit As Boolean
            Set(ByVal value As Boolean)
                myGrelha.ReadOnly = Not value
            End Set
        End Property

        Public WriteOnly Property AllowNew As Boolean
            Set(ByVal value As Boolean)
                myGrelha.AllowUserToAddRows = value
            End Set
        End Property

        Public WriteOnly Property AllowRemove As Boolean
            Set(ByVal value As Boolean)
                myGrelha.AllowUserToDeleteRows = value
            End Set
        End Property

        Public ReadOnly Property Columns As New GridColumnDescriptorCollection(Me)
        ''' <summary>
        ''' VisibleColumns indexes the same grid columns as Columns, so it also finds columns hidden
        ''' with Remove, unlike Syncfusion, where VisibleColumns holds only the shown columns.
        ''' </summary>
        Public ReadOnly Property VisibleColumns As New GridColumnDescriptorCollection(Me)

        Public Class GridColumnDescriptorCollection
            Private ReadOnly myTabela As GridTableDescriptor

            Public Sub New(ByVal oTabela As GridTableDescriptor)
                myTabela = oTabela
            End Sub

            Default Public ReadOnly Property Item(ByVal sNome As String) As GridColumnDescriptor
                Get
                    Return New GridColumnDescriptor(myTabela.myGrelha.Columns(sNome))
                End Get
            End Property

            ''' <summary>
            ''' Esconde a coluna; os seus valores ficam na DataTable.
            ''' </summary>
            Public Sub Remove(ByVal sNome As String)
                myTabela.myGrelha.Columns(sNome).Visible = False
            End Sub
        End Class
    End Class

    Public Class GridColumnDescriptor
        Private ReadOnly myColuna As DataGridViewColumn

        Public Sub New(ByVal oColuna As DataGridViewColumn)
            myColuna = oColuna
        End Sub

        Public WriteOnly Property [ReadOnly] As Boolean
            Set(ByVal value As Boolean)
                myColuna.ReadOnly = value
            End Set
        End Property

        Public WriteOnly Property Width As Integer
            Set(ByVal value As Integer)
                myColuna.Width = value
            End Set
        End Property

        Public WriteOnly Property MaxLength As Integer
            Set(ByVal value As Integer)
                CType(myColuna, DataGridViewTextBoxColumn).MaxInputLength = value
            End Set
        End Property

        Public ReadOnly Property Appearance As GridColumnAppearance
            Get
                Return New GridColumnAppearance With {.AnyRecordFieldCell = New GridCellStyle(myColuna.DefaultCellStyle)}
            End Get
        End Property
    End Class

    Public Class GridColumnAppearance
        Public Property AnyRecordFieldCell As GridCellStyle
    End Class

    Public Class GridCellStyle
        Private ReadOnly myEstilo As DataGridViewCellStyle

        Public Sub New(ByVal oEstilo As DataGridViewCellStyle)
            myEstilo = oEstilo
        End Sub

        Public WriteOnly Property HorizontalAlignment As GridHorizontalAlignment
            Set(ByVal value As GridHorizontalAlignment)
                myEstilo.Alignment = {DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight}(value)
            End Set
        End Property

        Public WriteOnly Property Format As String
            Set(ByVal value As String)
                myEstilo.Format = value
            End Set
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Tools

    Public Enum ComboFlatStyle
        Flat
    End Enum

    Public Class ComboBoxAdv
        Inherits ComboBox
        Implements ISupportInitialize

        Public Property BeforeTouchSize As Size
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
        Public Property ThemeName As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class MultiColumnComboBox
        Inherits ComboBoxAdv

        Public Property AllowFiltering As Boolean
        Public Property AlphaBlendSelectionColor As Color
        Public Property Filter As Object
        ''' <summary>
        ''' This property shadows ComboBox.FlatStyle, so setting it leaves the underlying ComboBox's
        ''' flat style unchanged.
        ''' </summary>
        Public Shadows Property FlatStyle As ComboFlatStyle
        Public Property MetroColor As Color
        Public Property ScrollMetroColorTable As Syncfusion.Windows.Forms.MetroColorTable
        ''' <summary>
        ''' MultiColumn, ShowColumnHeader, AllowFiltering and Filter are kept but never applied, so
        ''' the list drops down as a single-column ComboBox, whereas Syncfusion shows several
        ''' columns with headers.
        ''' </summary>
        Public Property MultiColumn As Boolean
        Public Property ShowColumnHeader As Boolean
    End Class

    Public Class GradientPanel
        Inherits Panel
        Implements ISupportInitialize

        Public Property Border3DStyle As Border3DStyle
        Public Property BorderColor As Color
        Public Property BorderSides As Border3DSide

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
