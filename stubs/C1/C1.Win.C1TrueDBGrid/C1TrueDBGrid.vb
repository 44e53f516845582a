' Stand-in for the third-party C1.Win.C1TrueDBGrid.C1TrueDBGrid control (not served by any
' registry), written from FrmTBGrid. It binds a DataTable or DataView, builds its columns from
' the table, shows the view's rows (after its filter) in a DataGridView and raises the grid's
' editing, button and row-style events.
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml.Linq

''' <summary>
''' Hosts a DataGridView that fills the control and turns its edit, paint and click events into
''' C1-style events. Unlike the C1 grid, several designer properties here (such as LinesPerRow,
''' MarqueeStyle and the DataView mode) are only stored and change nothing on screen.
''' </summary>
Public Class C1TrueDBGrid
    Inherits Control
    Implements ISupportInitialize

    Private Const cButtonWidth As Integer = 16
    Private ReadOnly m_grid As New DataGridView
    Private m_source As Object
    Private m_view As DataView
    Private ReadOnly m_columns As New ColumnList(Of C1DataColumn)
    Friend ReadOnly m_displayColumns As New ColumnList(Of C1DisplayColumn)
    Private ReadOnly m_splits As SplitList
    Private ReadOnly m_headingStyle As New Style
    Private ReadOnly m_regexStyles As New List(Of KeyValuePair(Of Regex, Style))
    Private m_fetchRowStyles As Boolean
    Private m_cellTips As CellTipEnum
    Private m_dataView As DataViewEnum
    Private m_editRow As Integer = -1
    Private m_editCol As C1DataColumn
    ' Designer-set appearance, kept as given.
    Private m_captionHeight, m_linesPerRow, m_recordSelectorWidth, m_rowHeight As Integer
    Private m_groupByCaption, m_propBag As String
    Private m_marqueeStyle As MarqueeEnum
    Private m_rowSubDividerColor As Color
    Private ReadOnly m_images As New List(Of Image)
    Private ReadOnly m_previewInfo As New PreviewInfo
    Private ReadOnly m_printInfo As New PrintInfo
    Private ReadOnly m_rowDivider As New GridLines

    Public Event AfterColEdit As EventHandler(Of ColEventArgs)
    Public Event AfterColUpdate As EventHandler(Of ColEventArgs)
    Public Event BeforeColEdit As EventHandler(Of BeforeColEditEventArgs)
    Public Event ButtonClick As EventHandler(Of ColEventArgs)
    Public Event FetchRowStyle As EventHandler(Of FetchRowStyleEventArgs)

    Public Sub New()
        m_splits = New SplitList(Me)
        With m_grid
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersWidth = 20
            .EnableHeadersVisualStyles = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
        End With
        AddHandler m_grid.CellBeginEdit, AddressOf Grid_CellBeginEdit
        AddHandler m_grid.CellEndEdit, AddressOf Grid_CellEndEdit
        AddHandler m_grid.CellFormatting, AddressOf Grid_CellFormatting
        AddHandler m_grid.CellPainting, AddressOf Grid_CellPainting
        AddHandler m_grid.CellMouseClick, AddressOf Grid_CellMouseClick
        AddHandler m_grid.CurrentCellDirtyStateChanged, Sub(s, e)
                                                            ' Check boxes commit at once, as typed text does on leaving the cell.
                                                            If TypeOf m_grid.CurrentCell Is DataGridViewCheckBoxCell Then m_grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                                                        End Sub
        AddHandler m_grid.DataError, Sub(s, e) e.ThrowException = False
        AddHandler m_grid.KeyDown, Sub(s, e) OnKeyDown(e)
        AddHandler m_grid.DoubleClick, Sub(s, e) OnDoubleClick(e)
        AddHandler m_grid.Click, Sub(s, e) OnClick(e)
        ' Mono's CancelEdit (Escape) drops the focused cell editor without focusing the grid, as EndEdit does.
        AddHandler m_grid.ControlRemoved, Sub(s, e) If e.Control.Focused Then m_grid.Focus()
        Controls.Add(m_grid)
        Size = New Size(240, 150)
    End Sub

#Region "Data"
    ''' <summary>A DataTable (its DefaultView is shown) or a DataView; the columns come from its table.</summary>
    Public Property DataSource() As Object
        Get
            Return m_source
        End Get
        Set(ByVal value As Object)
            m_source = value
            Dim dv As DataView = TryCast(value, DataView)
            If dv Is Nothing AndAlso TypeOf value Is DataTable Then dv = DirectCast(value, DataTable).DefaultView
            Dim sameTable As Boolean = dv IsNot Nothing AndAlso m_view IsNot Nothing AndAlso dv.Table Is m_view.Table
            m_view = dv
            If Not sameTable Then
                m_columns.m_list.Clear() : m_columns.m_names.Clear()
                m_displayColumns.m_list.Clear() : m_displayColumns.m_names.Clear()
                If dv IsNot Nothing Then
                    For Each dc As DataColumn In dv.Table.Columns
                        m_columns.m_list.Add(New C1DataColumn(Me, dc.ColumnName))
                        m_columns.m_names.Add(dc.ColumnName)
                        m_displayColumns.m_list.Add(New C1DisplayColumn(Me))
                        m_displayColumns.m_names.Add(dc.ColumnName)
                    Next
                End If
            End If
            m_grid.AutoGenerateColumns = True
            m_grid.DataSource = dv
            ShowColumns()
        End Set
    End Property

    Public ReadOnly Property Columns() As ColumnList(Of C1DataColumn)
        Get
            Return m_columns
        End Get
    End Property

    Public ReadOnly Property Splits() As SplitList
        Get
            Return m_splits
        End Get
    End Property

    ''' <summary>The value in the named column of the row at that position of the view.</summary>
    Default Public Property Item(ByVal row As Integer, ByVal colName As String) As Object
        Get
            Return m_view(row)(m_columns(colName).Name)
        End Get
        Set(ByVal value As Object)
            Dim drv As DataRowView = m_view(row)
            drv(m_columns(colName).Name) = If(value, DBNull.Value)
            drv.EndEdit()
            m_grid.InvalidateRow(row)
        End Set
    End Property

    ''' <summary>Position of the current row in the view.</summary>
    Public Property Row() As Integer
        Get
            If m_grid.CurrentCell IsNot Nothing Then Return m_grid.CurrentCell.RowIndex
            Return 0
        End Get
        Set(ByVal value As Integer)
            Dim c As Integer = If(m_grid.CurrentCell IsNot Nothing, m_grid.CurrentCell.ColumnIndex, FirstVisibleColumn())
            If c >= 0 AndAlso value >= 0 AndAlso value < m_grid.RowCount Then m_grid.CurrentCell = m_grid(c, value)
        End Set
    End Property

    Friend ReadOnly Property ViewCount() As Integer
        Get
            Return If(m_view Is Nothing, 0, m_view.Count)
        End Get
    End Property
#End Region

#Region "Appearance"
    Public ReadOnly Property HeadingStyle() As Style
        Get
            Return m_headingStyle
        End Get
    End Property

    Public Property FetchRowStyles() As Boolean
        Get
            Return m_fetchRowStyles
        End Get
        Set(ByVal value As Boolean)
            m_fetchRowStyles = value
            m_grid.Invalidate()
        End Set
    End Property

    Public Property CellTips() As CellTipEnum
        Get
            Return m_cellTips
        End Get
        Set(ByVal value As CellTipEnum)
            m_cellTips = value
            ' Any value, NoCellTips included, turns cell tooltips on in this stub, whereas
            ' C1TrueDBGrid shows no cell tips when CellTips is NoCellTips.
            m_grid.ShowCellToolTips = True
        End Set
    End Property

    Public Property DataView() As DataViewEnum
        Get
            Return m_dataView
        End Get
        Set(ByVal value As DataViewEnum)
            ' The mode is only stored, so the rows always show as a plain flat grid; in
            ' C1TrueDBGrid this property switches the whole display, for instance to grouped or
            ' hierarchical views.
            m_dataView = value
        End Set
    End Property

    ''' <summary>Cells whose text matches the pattern are drawn in the style.</summary>
    Public Sub AddRegexCellStyle(ByVal flags As CellStyleFlag, ByVal style As Style, ByVal pattern As String)
        ' The flags argument is ignored, so the style reaches every cell whose text matches.
        ' C1TrueDBGrid uses the CellStyleFlag condition to limit which cells get it, for example
        ' only the selected or current cell.
        m_regexStyles.Add(New KeyValuePair(Of Regex, Style)(New Regex(pattern), style))
        m_grid.Invalidate()
    End Sub

    Public Property CaptionHeight() As Integer
        Get
            Return m_captionHeight
        End Get
        Set(ByVal value As Integer)
            m_captionHeight = value
        End Set
    End Property
    Public Property GroupByCaption() As String
        Get
            Return m_groupByCaption
        End Get
        Set(ByVal value As String)
            m_groupByCaption = value
        End Set
    End Property
    Public ReadOnly Property Images() As List(Of Image)
        Get
            Return m_images
        End Get
    End Property
    Public Property LinesPerRow() As Integer
        Get
            Return m_linesPerRow
        End Get
        Set(ByVal value As Integer)
            m_linesPerRow = value
        End Set
    End Property
    Public Property MarqueeStyle() As MarqueeEnum
        Get
            Return m_marqueeStyle
        End Get
        Set(ByVal value As MarqueeEnum)
            m_marqueeStyle = value
        End Set
    End Property
    Public ReadOnly Property PreviewInfo() As PreviewInfo
        Get
            Return m_previewInfo
        End Get
    End Property
    Public ReadOnly Property PrintInfo() As PrintInfo
        Get
            Return m_printInfo
        End Get
    End Property
    Public Property RecordSelectorWidth() As Integer
        Get
            Return m_recordSelectorWidth
        End Get
        Set(ByVal value As Integer)
            m_recordSelectorWidth = value
            If value >= 4 Then m_grid.RowHeadersWidth = value
        End Set
    End Property
    Public ReadOnly Property RowDivider() As GridLines
        Get
            Return m_rowDivider
        End Get
    End Property
    Public Property RowHeight() As Integer
        Get
            Return m_rowHeight
        End Get
        Set(ByVal value As Integer)
            m_rowHeight = value
            If value > 0 Then m_grid.RowTemplate.Height = value + 4
        End Set
    End Property
    Public Property RowSubDividerColor() As Color
        Get
            Return m_rowSubDividerColor
        End Get
        Set(ByVal value As Color)
            m_rowSubDividerColor = value
        End Set
    End Property
    ''' <summary>The designer's saved layout string; the columns come from the bound table instead.</summary>
    Public Property PropBag() As String
        Get
            Return m_propBag
        End Get
        Set(ByVal value As String)
            m_propBag = value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Overrides Sub Refresh()
        ShowColumns()
        MyBase.Refresh()
    End Sub

    ''' <summary>Writes the shown rows, with a heading row, as an Excel XML workbook (SpreadsheetML).</summary>
    Public Sub ExportToExcel(ByVal fileName As String)
        Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
        Dim table As New XElement(ss + "Table")
        Dim cols As New List(Of String)
        For i As Integer = 0 To m_columns.Count - 1
            If m_displayColumns(i).Visible AndAlso m_displayColumns(i).Width <> 0 Then cols.Add(m_columns(i).Name)
        Next
        table.Add(New XElement(ss + "Row", cols.Select(Function(n) New XElement(ss + "Cell", New XElement(ss + "Data", New XAttribute(ss + "Type", "String"), n)))))
        For r As Integer = 0 To ViewCount - 1
            Dim rr As Integer = r
            table.Add(New XElement(ss + "Row", cols.Select(Function(n) New XElement(ss + "Cell", New XElement(ss + "Data", New XAttribute(ss + "Type", "String"), m_columns(n).CellText(rr))))))
        Next
        Dim doc As New XDocument(New XProcessingInstruction("mso-application", "progid=""Excel.Sheet"""),
            New XElement(ss + "Workbook", New XAttribute(XNamespace.Xmlns + "ss", ss.NamespaceName),
                New XElement(ss + "Worksheet", New XAttribute(ss + "Name", "Sheet1"), table)))
        doc.Save(fileName)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
#End Region

#Region "Showing and editing"
    ''' <summary>Applies the display columns' widths, visibility, heading style and data widths.</summary>
    Friend Sub ShowColumns()
        m_grid.ColumnHeadersDefaultCellStyle.BackColor = If(m_headingStyle.BackColor.IsEmpty, SystemColors.Control, m_headingStyle.BackColor)
        m_grid.ColumnHeadersDefaultCellStyle.ForeColor = If(m_headingStyle.ForeColor.IsEmpty, SystemColors.ControlText, m_headingStyle.ForeColor)
        If m_headingStyle.Font IsNot Nothing Then m_grid.ColumnHeadersDefaultCellStyle.Font = m_headingStyle.Font
        For Each gc As DataGridViewColumn In m_grid.Columns
            Dim i As Integer = m_columns.m_names.FindIndex(Function(n) String.Equals(n, gc.DataPropertyName, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Continue For
            Dim dc As C1DisplayColumn = m_displayColumns(i)
            Try
                gc.Visible = dc.Visible AndAlso dc.Width <> 0
                If dc.Width > 0 Then gc.Width = Math.Max(dc.Width, gc.MinimumWidth)
                If TypeOf gc Is DataGridViewTextBoxColumn AndAlso m_columns(i).DataWidth > 0 Then DirectCast(gc, DataGridViewTextBoxColumn).MaxInputLength = m_columns(i).DataWidth
            Catch ex As InvalidOperationException
            End Try
        Next
    End Sub

    Friend Sub AttachEditor(ByVal editor As Control)
        If editor Is Nothing Then Return
        editor.Visible = False
        RemoveHandler editor.Leave, AddressOf Editor_Commit
        AddHandler editor.Leave, AddressOf Editor_Commit
        If TypeOf editor Is ComboBox Then
            RemoveHandler DirectCast(editor, ComboBox).SelectionChangeCommitted, AddressOf Editor_Commit
            AddHandler DirectCast(editor, ComboBox).SelectionChangeCommitted, AddressOf Editor_Commit
        End If
    End Sub

    Private Function ColumnAt(ByVal gridCol As Integer) As C1DataColumn
        If gridCol < 0 OrElse gridCol >= m_grid.ColumnCount Then Return Nothing
        Dim name As String = m_grid.Columns(gridCol).DataPropertyName
        Dim i As Integer = m_columns.m_names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        Return If(i < 0, Nothing, m_columns(i))
    End Function

    Private Function DisplayAt(ByVal gridCol As Integer) As C1DisplayColumn
        Dim c As C1DataColumn = ColumnAt(gridCol)
        Return If(c Is Nothing, Nothing, m_displayColumns(c.Name))
    End Function

    Private Function FirstVisibleColumn() As Integer
        For Each gc As DataGridViewColumn In m_grid.Columns
            If gc.Visible Then Return gc.Index
        Next
        Return -1
    End Function

    ''' <summary>BeforeColEdit may cancel; a column with an Editor edits through that control.</summary>
    Private Sub Grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        Dim col As C1DataColumn = ColumnAt(e.ColumnIndex)
        If col Is Nothing Then Return
        Dim be As New BeforeColEditEventArgs(col)
        RaiseEvent BeforeColEdit(Me, be)
        If be.Cancel Then
            e.Cancel = True
        ElseIf col.Editor IsNot Nothing Then
            e.Cancel = True
            Dim ed As Control = col.Editor
            m_editRow = e.RowIndex
            m_editCol = col
            ed.Parent = m_grid
            ed.Bounds = m_grid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            ed.Text = col.CellText(e.RowIndex)
            ed.Visible = True
            ed.BringToFront()
            ed.Focus()
        End If
    End Sub

    Private Sub Editor_Commit(ByVal sender As Object, ByVal e As EventArgs)
        Dim ed As Control = DirectCast(sender, Control)
        If m_editRow >= 0 AndAlso m_editCol IsNot Nothing Then
            Dim col As C1DataColumn = m_editCol
            Dim r As Integer = m_editRow
            m_editRow = -1
            Item(r, col.Name) = ed.Text
            RaiseEvent AfterColUpdate(Me, New ColEventArgs(col))
            RaiseEvent AfterColEdit(Me, New ColEventArgs(col))
        End If
        ed.Visible = False
    End Sub

    Private Sub Grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim col As C1DataColumn = ColumnAt(e.ColumnIndex)
        If col Is Nothing Then Return
        RaiseEvent AfterColUpdate(Me, New ColEventArgs(col))
        RaiseEvent AfterColEdit(Me, New ColEventArgs(col))
    End Sub

    ''' <summary>Column style, then the row style from FetchRowStyle, then matching regex styles.</summary>
    Private Sub Grid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        If e.RowIndex < 0 OrElse e.RowIndex >= ViewCount Then Return
        Dim dc As C1DisplayColumn = DisplayAt(e.ColumnIndex)
        If dc IsNot Nothing Then ApplyStyle(dc.Style, e.CellStyle)
        If m_fetchRowStyles Then
            Dim rs As New Style
            rs.Font = Nothing
            RaiseEvent FetchRowStyle(Me, New FetchRowStyleEventArgs(e.RowIndex, rs))
            ApplyStyle(rs, e.CellStyle)
        End If
        Dim text As String = Convert.ToString(e.Value)
        For Each kv As KeyValuePair(Of Regex, Style) In m_regexStyles
            If text <> "" AndAlso kv.Key.IsMatch(text) Then ApplyStyle(kv.Value, e.CellStyle)
        Next
    End Sub

    Private Shared Sub ApplyStyle(ByVal st As Style, ByVal cs As DataGridViewCellStyle)
        If Not st.BackColor.IsEmpty Then cs.BackColor = st.BackColor
        If Not st.ForeColor.IsEmpty Then cs.ForeColor = st.ForeColor
        If st.Font IsNot Nothing AndAlso st.Font IsNot Control.DefaultFont Then cs.Font = st.Font
    End Sub

    Private Function HasButton(ByVal r As Integer, ByVal c As Integer) As Boolean
        Dim dc As C1DisplayColumn = DisplayAt(c)
        If dc Is Nothing OrElse Not dc.Button Then Return False
        Return dc.ButtonAlways OrElse (m_grid.CurrentCell IsNot Nothing AndAlso m_grid.CurrentCell.RowIndex = r)
    End Function

    ''' <summary>
    ''' Button cells get their button. Text cells draw their formatted text themselves, clipped to
    ''' the cell: the view's own drawing takes "&amp;" as a mnemonic prefix and, under Mono, leaves
    ''' out text whose line does not fit whole (RowHeight 15 with a 10-point bold column).
    ''' </summary>
    Private Sub Grid_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        If HasButton(e.RowIndex, e.ColumnIndex) Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim b As New Rectangle(e.CellBounds.Right - cButtonWidth - 1, e.CellBounds.Top + 1, cButtonWidth, e.CellBounds.Height - 3)
            ControlPaint.DrawButton(e.Graphics, b, ButtonState.Normal)
        ElseIf TypeOf m_grid(e.ColumnIndex, e.RowIndex) Is DataGridViewTextBoxCell Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
            Dim selected As Boolean = (e.State And DataGridViewElementStates.Selected) <> 0
            TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font,
                                  New Rectangle(e.CellBounds.X + 1, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height),
                                  If(selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor),
                                  TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
        Else
            Return
        End If
        e.Handled = True
    End Sub

    Private Sub Grid_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        If HasButton(e.RowIndex, e.ColumnIndex) AndAlso e.X >= m_grid.Columns(e.ColumnIndex).Width - cButtonWidth - 1 Then
            RaiseEvent ButtonClick(Me, New ColEventArgs(ColumnAt(e.ColumnIndex)))
        End If
    End Sub
#End Region
End Class
