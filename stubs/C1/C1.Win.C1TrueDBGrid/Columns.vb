' Stand-in for the third-party C1.Win.C1TrueDBGrid assembly (not served by any registry): the
' column, split, style and event types FrmTBGrid uses, written from that caller. The grid
' control is in C1TrueDBGrid.vb.
Imports System.Drawing
Imports System.Windows.Forms

Public Enum CellTipEnum
    Floating = 2
End Enum

Public Enum PresentationEnum
    CheckBox = 4
End Enum

Public Enum DataViewEnum
    Normal = 0
    Inverted = 1
End Enum

Public Enum CellStyleFlag
    NormalCell = 1
End Enum

Public Enum MarqueeEnum
    DottedCellBorder = 0
End Enum

Public Enum LineStyleEnum
    [Single] = 1
End Enum

''' <summary>Font and colours for headings, columns, rows and matched cells.</summary>
Public Class Style
    Private m_font As Font = Control.DefaultFont
    Private m_back, m_fore As Color
    Public Property Font() As Font
        Get
            Return m_font
        End Get
        Set(ByVal value As Font)
            m_font = value
        End Set
    End Property
    Public Property BackColor() As Color
        Get
            Return m_back
        End Get
        Set(ByVal value As Color)
            m_back = value
        End Set
    End Property
    Public Property ForeColor() As Color
        Get
            Return m_fore
        End Get
        Set(ByVal value As Color)
            m_fore = value
        End Set
    End Property
End Class

Public Class ValueItems
    Private m_presentation As PresentationEnum
    Public Property Presentation() As PresentationEnum
        Get
            Return m_presentation
        End Get
        Set(ByVal value As PresentationEnum)
            m_presentation = value
        End Set
    End Property
End Class

''' <summary>A column of the bound table.</summary>
Public Class C1DataColumn
    Private ReadOnly m_grid As C1TrueDBGrid
    Private ReadOnly m_name As String
    Private m_editor As Control
    Private m_dataWidth As Integer
    Private ReadOnly m_valueItems As New ValueItems

    Friend Sub New(ByVal grid As C1TrueDBGrid, ByVal name As String)
        m_grid = grid
        m_name = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    ''' <summary>The text of this column in the row at that position of the (filtered) view.</summary>
    Public Function CellText(ByVal row As Integer) As String
        Dim v As Object = m_grid.Item(row, m_name)
        If v Is Nothing OrElse v Is DBNull.Value Then Return ""
        Return Convert.ToString(v)
    End Function

    ''' <summary>A control (e.g. a ComboBox) placed over the cell to edit it.</summary>
    Public Property Editor() As Control
        Get
            Return m_editor
        End Get
        Set(ByVal value As Control)
            m_editor = value
            m_grid.AttachEditor(value)
        End Set
    End Property

    ''' <summary>Most characters a cell of this column takes when typed.</summary>
    Public Property DataWidth() As Integer
        Get
            Return m_dataWidth
        End Get
        Set(ByVal value As Integer)
            m_dataWidth = value
            m_grid.ShowColumns()
        End Set
    End Property

    Public ReadOnly Property ValueItems() As ValueItems
        Get
            Return m_valueItems
        End Get
    End Property
End Class

''' <summary>How a column is shown in a split.</summary>
Public Class C1DisplayColumn
    Private ReadOnly m_grid As C1TrueDBGrid
    Private m_width As Integer = -1
    Private m_visible As Boolean = True
    Private m_fetchStyle, m_button, m_buttonAlways, m_buttonText, m_buttonFooter, m_buttonHeader As Boolean
    Private ReadOnly m_style As New Style

    Friend Sub New(ByVal grid As C1TrueDBGrid)
        m_grid = grid
    End Sub

    ''' <summary>Width in pixels; 0 hides the column.</summary>
    Public Property Width() As Integer
        Get
            Return m_width
        End Get
        Set(ByVal value As Integer)
            m_width = value
            m_grid.ShowColumns()
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal value As Boolean)
            m_visible = value
            m_grid.ShowColumns()
        End Set
    End Property
    Public Property FetchStyle() As Boolean
        Get
            Return m_fetchStyle
        End Get
        Set(ByVal value As Boolean)
            m_fetchStyle = value
        End Set
    End Property
    Public ReadOnly Property Style() As Style
        Get
            Return m_style
        End Get
    End Property
    ''' <summary>The cells show a button that raises ButtonClick.</summary>
    Public Property Button() As Boolean
        Get
            Return m_button
        End Get
        Set(ByVal value As Boolean)
            m_button = value
            m_grid.Invalidate(True)
        End Set
    End Property
    ''' <summary>The button shows on every row, not only the current one.</summary>
    Public Property ButtonAlways() As Boolean
        Get
            Return m_buttonAlways
        End Get
        Set(ByVal value As Boolean)
            m_buttonAlways = value
            m_grid.Invalidate(True)
        End Set
    End Property
    Public Property ButtonText() As Boolean
        Get
            Return m_buttonText
        End Get
        Set(ByVal value As Boolean)
            m_buttonText = value
        End Set
    End Property
    Public Property ButtonFooter() As Boolean
        Get
            Return m_buttonFooter
        End Get
        Set(ByVal value As Boolean)
            m_buttonFooter = value
        End Set
    End Property
    Public Property ButtonHeader() As Boolean
        Get
            Return m_buttonHeader
        End Get
        Set(ByVal value As Boolean)
            m_buttonHeader = value
        End Set
    End Property
End Class

''' <summary>Columns by name (without regard to case) or by position.</summary>
Public Class ColumnList(Of T)
    Friend ReadOnly m_list As New List(Of T)
    Friend ReadOnly m_names As New List(Of String)

    Default Public ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return m_list(index)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As T
        Get
            For i As Integer = 0 To m_names.Count - 1
                If String.Equals(m_names(i), name, StringComparison.OrdinalIgnoreCase) Then Return m_list(i)
            Next
            Throw New ArgumentException("Column '" & name & "' not found.")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_list.Count
        End Get
    End Property
End Class

''' <summary>The rows a split shows: those the bound view lets through its filter.</summary>
Public Class SplitRows
    Private ReadOnly m_grid As C1TrueDBGrid
    Friend Sub New(ByVal grid As C1TrueDBGrid)
        m_grid = grid
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return m_grid.ViewCount
        End Get
    End Property
End Class

Public Class Split
    Private ReadOnly m_grid As C1TrueDBGrid
    Private ReadOnly m_rows As SplitRows
    Friend Sub New(ByVal grid As C1TrueDBGrid)
        m_grid = grid
        m_rows = New SplitRows(grid)
    End Sub
    Public ReadOnly Property DisplayColumns() As ColumnList(Of C1DisplayColumn)
        Get
            Return m_grid.m_displayColumns
        End Get
    End Property
    Public ReadOnly Property Rows() As SplitRows
        Get
            Return m_rows
        End Get
    End Property
End Class

Public Class SplitList
    Private ReadOnly m_split As Split
    Friend Sub New(ByVal grid As C1TrueDBGrid)
        m_split = New Split(grid)
    End Sub
    ''' <summary>The grid has one split.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Split
        Get
            ' Only split 0 exists in this stub, and any other index throws
            ' ArgumentOutOfRangeException. The real C1TrueDBGrid can hold several splits, so code
            ' that adds or reads a second split cannot be tried against this stub.
            If index <> 0 Then Throw New ArgumentOutOfRangeException("index")
            Return m_split
        End Get
    End Property
End Class

Public Class ColEventArgs
    Inherits EventArgs
    Private ReadOnly m_column As C1DataColumn
    Friend Sub New(ByVal column As C1DataColumn)
        m_column = column
    End Sub
    Public ReadOnly Property Column() As C1DataColumn
        Get
            Return m_column
        End Get
    End Property
End Class

Public Class BeforeColEditEventArgs
    Inherits ColEventArgs
    Private m_cancel As Boolean
    Friend Sub New(ByVal column As C1DataColumn)
        MyBase.New(column)
    End Sub
    ''' <summary>True keeps the cell from being edited.</summary>
    Public Property Cancel() As Boolean
        Get
            Return m_cancel
        End Get
        Set(ByVal value As Boolean)
            m_cancel = value
        End Set
    End Property
End Class

Public Class FetchRowStyleEventArgs
    Inherits EventArgs
    Private ReadOnly m_row As Integer
    Private ReadOnly m_style As Style
    Friend Sub New(ByVal row As Integer, ByVal style As Style)
        m_row = row
        m_style = style
    End Sub
    ''' <summary>Position of the row in the bound view.</summary>
    Public ReadOnly Property Row() As Integer
        Get
            Return m_row
        End Get
    End Property
    ''' <summary>Set its colours to colour the whole row.</summary>
    Public ReadOnly Property CellStyle() As Style
        Get
            Return m_style
        End Get
    End Property
End Class

''' <summary>Designer-set line settings (RowDivider).</summary>
Public Class GridLines
    Private m_color As Color
    Private m_style As LineStyleEnum
    Public Property Color() As Color
        Get
            Return m_color
        End Get
        Set(ByVal value As Color)
            m_color = value
        End Set
    End Property
    Public Property Style() As LineStyleEnum
        Get
            Return m_style
        End Get
        Set(ByVal value As LineStyleEnum)
            m_style = value
        End Set
    End Property
End Class

''' <summary>Designer-set print preview settings (kept, not used).</summary>
Public Class PreviewInfo
    Private m_location As Point
    Private m_size As Size
    Private m_zoom As Double
    Public Property Location() As Point
        Get
            Return m_location
        End Get
        Set(ByVal value As Point)
            m_location = value
        End Set
    End Property
    Public Property Size() As Size
        Get
            Return m_size
        End Get
        Set(ByVal value As Size)
            m_size = value
        End Set
    End Property
    Public Property ZoomFactor() As Double
        Get
            Return m_zoom
        End Get
        Set(ByVal value As Double)
            m_zoom = value
        End Set
    End Property
End Class

''' <summary>Designer-set print settings (kept, not used).</summary>
Public Class PrintInfo
    Private m_pageSettings As Drawing.Printing.PageSettings
    Public Property PageSettings() As Drawing.Printing.PageSettings
        Get
            Return m_pageSettings
        End Get
        Set(ByVal value As Drawing.Printing.PageSettings)
            m_pageSettings = value
        End Set
    End Property
End Class
