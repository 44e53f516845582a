' Stand-in for the third-party C1.Win.C1FlexGrid assembly (not served by any registry): rows,
' columns, styles and the small types the xLimitStation forms use, written from those callers.
' Cells keep the raw object they are given; the grid control in C1FlexGrid.vb shows them.
Imports System.Drawing
Imports System.Windows.Forms

Public Enum ShowButtonsEnum
    Always = 2
End Enum

Public Enum TextAlignEnum
    LeftCenter = 1
    RightCenter = 7
End Enum

<Flags()> Public Enum FileFlags
    IncludeFixedCells = 1
    SelectedRowsOnly = 4
End Enum

Public Enum CellStyleEnum
    Fixed = 1
End Enum

Public Enum AutoSearchEnum
    FromTop = 1
    FromCursor = 2
End Enum

Public Enum KeyActionEnum
    None = 0
End Enum

''' <summary>A block of cells: GetCellRange makes one, Select takes it.</summary>
Public Structure CellRange
    Friend r1, c1, r2, c2 As Integer
End Structure

Public Class RowColEventArgs
    Inherits EventArgs
    Private ReadOnly m_row, m_col As Integer
    Friend Sub New(ByVal row As Integer, ByVal col As Integer)
        m_row = row
        m_col = col
    End Sub
    Public ReadOnly Property Row() As Integer
        Get
            Return m_row
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get
            Return m_col
        End Get
    End Property
End Class

''' <summary>A named look (colours, font); a style may be given to rows of any grid.</summary>
Public Class CellStyle
    Private ReadOnly m_name As String
    Private m_fore, m_back As Color
    Private m_font As Font
    Friend Sub New(ByVal name As String, ByVal baseStyle As CellStyle)
        m_name = name
        If baseStyle IsNot Nothing Then
            m_fore = baseStyle.m_fore
            m_back = baseStyle.m_back
            m_font = baseStyle.m_font
        End If
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property
    Public Property ForeColor() As Color
        Get
            Return m_fore
        End Get
        Set(ByVal value As Color)
            m_fore = value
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
    Public Property Font() As Font
        Get
            Return m_font
        End Get
        Set(ByVal value As Font)
            m_font = value
        End Set
    End Property
End Class

Public Class CellStyleCollection
    Private ReadOnly m_styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' The designers pass a style string such as "Normal{}Fixed{}": each "Name{...}" gives a style
    ''' of that name (the text between the braces is not read). Normal and Fixed always exist.
    ''' </summary>
    Public Sub New(ByVal styleInfo As String)
        Dim normal As New CellStyle("Normal", Nothing)
        normal.BackColor = SystemColors.Window
        normal.ForeColor = SystemColors.WindowText
        m_styles("Normal") = normal
        Dim fixedStyle As New CellStyle("Fixed", normal)
        fixedStyle.BackColor = SystemColors.Control
        m_styles("Fixed") = fixedStyle
        For Each part As String In If(styleInfo, "").Split("}"c)
            Dim i As Integer = part.IndexOf("{"c)
            If i > 0 Then
                Dim name As String = part.Substring(0, i).Trim()
                If name <> "" AndAlso Not m_styles.ContainsKey(name) Then m_styles(name) = New CellStyle(name, normal)
            End If
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
        Get
            Dim s As CellStyle = Nothing
            m_styles.TryGetValue(name, s)
            Return s
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal style As CellStyleEnum) As CellStyle
        Get
            Return m_styles(style.ToString())
        End Get
    End Property

    Public ReadOnly Property Fixed() As CellStyle
        Get
            Return m_styles("Fixed")
        End Get
    End Property

    ''' <summary>Adds (or replaces) a style named name, copied from baseStyle.</summary>
    Public Function Add(ByVal name As String, ByVal baseStyle As CellStyle) As CellStyle
        Dim s As New CellStyle(name, baseStyle)
        m_styles(name) = s
        Return s
    End Function
End Class

Public Class Column
    Friend m_grid As C1FlexGrid
    Friend m_index As Integer
    Private m_name As String = ""
    Private m_caption As String = ""
    Private m_width As Integer = -1
    Private m_visible As Boolean = True
    Private m_allowEditing As Boolean = True
    Private m_editor As Control
    Private m_comboList As String = ""
    Private m_dataType As Type
    Private m_format As String = ""
    Private m_textAlign As TextAlignEnum = TextAlignEnum.LeftCenter
    Private m_style As CellStyle

    Friend Sub New(ByVal grid As C1FlexGrid)
        m_grid = grid
    End Sub

    Public ReadOnly Property Index() As Integer
        Get
            Return m_index
        End Get
    End Property

    ''' <summary>The key used by Cols(name), Row(name) and IndexOf.</summary>
    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = If(value, "")
        End Set
    End Property

    ''' <summary>The heading: the text of the first fixed row when the grid has one.</summary>
    Public Property Caption() As String
        Get
            If m_grid.Rows.Fixed > 0 Then Return Convert.ToString(m_grid.Rows(0)(m_index))
            Return m_caption
        End Get
        Set(ByVal value As String)
            m_caption = value
            If m_grid.Rows.Fixed > 0 Then m_grid.Rows(0)(m_index) = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return m_width
        End Get
        Set(ByVal value As Integer)
            m_width = value
            m_grid.ShowColumn(Me)
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal value As Boolean)
            m_visible = value
            m_grid.ShowColumn(Me)
        End Set
    End Property

    Public Property AllowEditing() As Boolean
        Get
            Return m_allowEditing
        End Get
        Set(ByVal value As Boolean)
            m_allowEditing = value
        End Set
    End Property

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

    ''' <summary>"..." gives the column's editable cells a button that raises CellButtonClick.</summary>
    Public Property ComboList() As String
        Get
            Return m_comboList
        End Get
        Set(ByVal value As String)
            m_comboList = If(value, "")
            m_grid.Refresh()
        End Set
    End Property

    ''' <summary>Edited text is converted to this type when set.</summary>
    Public Property DataType() As Type
        Get
            Return m_dataType
        End Get
        Set(ByVal value As Type)
            m_dataType = value
        End Set
    End Property

    Public Property Format() As String
        Get
            Return m_format
        End Get
        Set(ByVal value As String)
            m_format = If(value, "")
        End Set
    End Property

    Public Property TextAlign() As TextAlignEnum
        Get
            Return m_textAlign
        End Get
        Set(ByVal value As TextAlignEnum)
            m_textAlign = value
        End Set
    End Property

    ''' <summary>The column's own style, made from Normal on first use.</summary>
    Public Property Style() As CellStyle
        Get
            If m_style Is Nothing Then m_style = New CellStyle(Name, m_grid.Styles("Normal"))
            Return m_style
        End Get
        Set(ByVal value As CellStyle)
            m_style = value
        End Set
    End Property
End Class

Public Class ColumnCollection
    Private ReadOnly m_grid As C1FlexGrid
    Friend ReadOnly m_list As New List(Of Column)
    Friend m_fixed As Integer

    Friend Sub New(ByVal grid As C1FlexGrid)
        m_grid = grid
    End Sub

    Public Property Count() As Integer
        Get
            Return m_list.Count
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value < m_list.Count Then
                m_list.RemoveRange(value, m_list.Count - value)
                m_grid.Rows.TrimCells(value)
            End If
            While m_list.Count < value
                Dim c As New Column(m_grid)
                c.m_index = m_list.Count
                m_list.Add(c)
            End While
            m_grid.SyncView()
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Column
        Get
            Return m_list(index)
        End Get
    End Property

    ''' <summary>The column of that name; an error when there is none.</summary>
    Default Public ReadOnly Property Item(ByVal name As String) As Column
        Get
            Dim i As Integer = IndexOf(name)
            If i < 0 Then Throw New ArgumentException("Column '" & name & "' not found.")
            Return m_list(i)
        End Get
    End Property

    ''' <summary>Index of the column of that name (exact name first, then ignoring case); -1 if none.</summary>
    Public Function IndexOf(ByVal name As String) As Integer
        If String.IsNullOrEmpty(name) Then Return -1
        For i As Integer = 0 To m_list.Count - 1
            If m_list(i).Name = name Then Return i
        Next
        For i As Integer = 0 To m_list.Count - 1
            If String.Equals(m_list(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function
End Class

Public Class Row
    Friend m_grid As C1FlexGrid
    Friend m_index As Integer
    Friend ReadOnly m_cells As New List(Of Object)
    Private m_style As CellStyle
    Private m_allowEditing As Boolean = True
    Private m_comboList As String = ""
    Private m_visible As Boolean = True
    Private m_userData As Object

    Friend Sub New(ByVal grid As C1FlexGrid, ByVal index As Integer)
        m_grid = grid
        m_index = index
    End Sub

    ''' <summary>The raw object in the cell of the column at that index.</summary>
    Default Public Property Item(ByVal col As Integer) As Object
        Get
            If col < 0 OrElse col >= m_grid.Cols.Count Then Throw New ArgumentOutOfRangeException("col")
            If col < m_cells.Count Then Return m_cells(col)
            Return Nothing
        End Get
        Set(ByVal value As Object)
            If col < 0 OrElse col >= m_grid.Cols.Count Then Throw New ArgumentOutOfRangeException("col")
            While m_cells.Count <= col
                m_cells.Add(Nothing)
            End While
            m_cells(col) = value
            m_grid.ShowCell(m_index, col)
        End Set
    End Property

    ''' <summary>The raw object in the cell of the named column; an error when there is no such column.</summary>
    Default Public Property Item(ByVal colName As String) As Object
        Get
            Return Item(m_grid.Cols(colName).Index)
        End Get
        Set(ByVal value As Object)
            Item(m_grid.Cols(colName).Index) = value
        End Set
    End Property

    ''' <summary>Nothing until a style is given.</summary>
    Public Property Style() As CellStyle
        Get
            Return m_style
        End Get
        Set(ByVal value As CellStyle)
            m_style = value
            m_grid.ShowRow(Me)
        End Set
    End Property

    Public Property AllowEditing() As Boolean
        Get
            Return m_allowEditing
        End Get
        Set(ByVal value As Boolean)
            m_allowEditing = value
            m_grid.ShowRow(Me)
        End Set
    End Property

    ''' <summary>"..." gives the row's editable cells a button that raises CellButtonClick.</summary>
    Public Property ComboList() As String
        Get
            Return m_comboList
        End Get
        Set(ByVal value As String)
            m_comboList = If(value, "")
            m_grid.ShowRow(Me)
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal value As Boolean)
            m_visible = value
            m_grid.ShowRow(Me)
        End Set
    End Property

    Public Property UserData() As Object
        Get
            Return m_userData
        End Get
        Set(ByVal value As Object)
            m_userData = value
        End Set
    End Property
End Class

Public Class RowCollection
    Private ReadOnly m_grid As C1FlexGrid
    Friend ReadOnly m_list As New List(Of Row)
    Private m_fixed As Integer = 1
    Private m_defaultSize As Integer = 18
    Private m_minSize As Integer

    Friend Sub New(ByVal grid As C1FlexGrid)
        m_grid = grid
    End Sub

    ''' <summary>Rows, fixed ones included; setting it adds empty rows or drops rows at the end.</summary>
    Public Property Count() As Integer
        Get
            Return m_list.Count
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value < m_list.Count Then
                m_list.RemoveRange(value, m_list.Count - value)
                m_grid.RowsDropped()
            End If
            While m_list.Count < value
                m_list.Add(New Row(m_grid, m_list.Count))
            End While
            m_grid.SyncView()
        End Set
    End Property

    ''' <summary>Heading rows at the top (default 1); never edited, always exported with IncludeFixedCells.</summary>
    Public Property Fixed() As Integer
        Get
            Return m_fixed
        End Get
        Set(ByVal value As Integer)
            m_fixed = Math.Max(0, value)
            If m_list.Count < m_fixed Then Count = m_fixed Else m_grid.SyncView()
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Row
        Get
            Return m_list(index)
        End Get
    End Property

    ''' <summary>Appends an empty row and returns it.</summary>
    Public Function Add() As Row
        Count = m_list.Count + 1
        Return m_list(m_list.Count - 1)
    End Function

    Public Property DefaultSize() As Integer
        Get
            Return m_defaultSize
        End Get
        Set(ByVal value As Integer)
            m_defaultSize = value
            m_grid.SyncView()
        End Set
    End Property

    Public Property MinSize() As Integer
        Get
            Return m_minSize
        End Get
        Set(ByVal value As Integer)
            m_minSize = value
            m_grid.SyncView()
        End Set
    End Property

    Friend Sub TrimCells(ByVal colCount As Integer)
        For Each r As Row In m_list
            If r.m_cells.Count > colCount Then r.m_cells.RemoveRange(colCount, r.m_cells.Count - colCount)
        Next
    End Sub
End Class
