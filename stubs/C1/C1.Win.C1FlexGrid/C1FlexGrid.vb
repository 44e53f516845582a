' Stand-in for the third-party C1.Win.C1FlexGrid.C1FlexGrid control (not served by any registry),
' written from the xLimitStation callers. The rows and columns in Model.vb hold the data; a
' DataGridView in virtual mode inside this control shows it, edits it and draws the cell buttons.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq

Namespace Util.BaseControls
    Public Enum BorderStyleEnum
        FixedSingle = 1
    End Enum
End Namespace

Public Class C1FlexGrid
    Inherits Control
    Implements ISupportInitialize

    Private Const cButtonWidth As Integer = 16
    Private ReadOnly m_view As New DataGridView
    Private ReadOnly m_rows As RowCollection
    Private ReadOnly m_cols As ColumnCollection
    Private m_styles As New CellStyleCollection("")
    Private m_row As Integer = -1
    Private m_rowSel As Integer = -1
    Private m_col As Integer = -1
    Private m_selTop As Integer = -1
    Private m_selBottom As Integer = -1
    Private m_mouseRow As Integer = -1
    Private m_redraw As Boolean = True
    Private m_rowsPending As Boolean
    Private m_lastFixed As Integer
    Private m_syncing As Boolean
    Private m_showButtons As ShowButtonsEnum
    Private m_columnInfo As String = ""
    Private m_autoSearch As AutoSearchEnum
    Private m_borderStyle As Util.BaseControls.BorderStyleEnum
    Private m_keyActionEnter As KeyActionEnum
    Private m_editRow As Integer = -1
    Private m_editCol As Integer = -1
    Private m_mouseDown As Boolean

    ''' <summary>Raised when the button of a cell with ComboList "..." is clicked.</summary>
    Public Event CellButtonClick As EventHandler(Of RowColEventArgs)

    Public Sub New()
        m_rows = New RowCollection(Me)
        m_cols = New ColumnCollection(Me)
        With m_view
            .Dock = DockStyle.Fill
            .VirtualMode = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        End With
        AddHandler m_view.CellValueNeeded, AddressOf View_CellValueNeeded
        AddHandler m_view.CellValuePushed, AddressOf View_CellValuePushed
        AddHandler m_view.CellFormatting, AddressOf View_CellFormatting
        AddHandler m_view.CellBeginEdit, AddressOf View_CellBeginEdit
        AddHandler m_view.CellPainting, AddressOf View_CellPainting
        AddHandler m_view.CellMouseClick, AddressOf View_CellMouseClick
        AddHandler m_view.CurrentCellChanged, AddressOf View_CurrentCellChanged
        AddHandler m_view.KeyDown, Sub(s, e) OnKeyDown(e)
        AddHandler m_view.KeyPress, Sub(s, e) OnKeyPress(e)
        AddHandler m_view.DoubleClick, Sub(s, e) OnDoubleClick(e)
        AddHandler m_view.Click, Sub(s, e) OnClick(e)
        AddHandler m_view.MouseDown, AddressOf View_MouseDown
        AddHandler m_view.MouseMove, AddressOf View_MouseMove
        AddHandler m_view.MouseUp, Sub(s, e) m_mouseDown = False
        AddHandler m_view.MouseLeave, Sub(s, e)
                                          m_mouseRow = -1
                                          OnMouseLeave(e)
                                      End Sub
        ' Mono's CancelEdit (Escape) drops the focused cell editor without focusing the view, as EndEdit does.
        AddHandler m_view.ControlRemoved, Sub(s, e) If e.Control.Focused Then m_view.Focus()
        Controls.Add(m_view)
        Size = New Size(240, 150)
        m_rows.Count = 1
        m_cols.Count = 10
    End Sub

#Region "Properties"
    Public ReadOnly Property Rows() As RowCollection
        Get
            Return m_rows
        End Get
    End Property

    Public ReadOnly Property Cols() As ColumnCollection
        Get
            Return m_cols
        End Get
    End Property

    Public Property Styles() As CellStyleCollection
        Get
            Return m_styles
        End Get
        Set(ByVal value As CellStyleCollection)
            m_styles = If(value, New CellStyleCollection(""))
            m_view.Invalidate()
        End Set
    End Property

    ''' <summary>The cursor row; -1 when there is none.</summary>
    Public Property Row() As Integer
        Get
            Return m_row
        End Get
        Set(ByVal value As Integer)
            SetSelection(value, value, Math.Max(m_col, 0))
        End Set
    End Property

    ''' <summary>The last row of the selection (the cursor row after a click).</summary>
    Public Property RowSel() As Integer
        Get
            Return m_rowSel
        End Get
        Set(ByVal value As Integer)
            m_rowSel = value
            m_selTop = Math.Min(m_row, value)
            m_selBottom = Math.Max(m_row, value)
        End Set
    End Property

    ''' <summary>The row under the mouse; -1 when the mouse is over no row.</summary>
    Public ReadOnly Property MouseRow() As Integer
        Get
            Return m_mouseRow
        End Get
    End Property

    ''' <summary>False holds back painting while many cells are set.</summary>
    Public Property Redraw() As Boolean
        Get
            Return m_redraw
        End Get
        Set(ByVal value As Boolean)
            m_redraw = value
            If value Then
                SyncView()
                m_view.Invalidate()
            End If
        End Set
    End Property

    Public Property ShowButtons() As ShowButtonsEnum
        Get
            Return m_showButtons
        End Get
        Set(ByVal value As ShowButtonsEnum)
            m_showButtons = value
            m_view.Invalidate()
        End Set
    End Property

    ''' <summary>"count,fixedCols,...": sets the column count and the fixed columns.</summary>
    Public Property ColumnInfo() As String
        Get
            Return m_columnInfo
        End Get
        Set(ByVal value As String)
            m_columnInfo = If(value, "")
            Dim parts() As String = m_columnInfo.Split(","c)
            Dim n As Integer
            If parts.Length > 1 AndAlso Integer.TryParse(parts(1), n) Then m_cols.m_fixed = n
            ' Only the column count and the number of fixed columns are read from the string.
            ' C1FlexGrid also applies the per-column settings that follow them in ColumnInfo.
            If Integer.TryParse(parts(0), n) Then m_cols.Count = n
        End Set
    End Property

    Public Property AutoSearch() As AutoSearchEnum
        Get
            Return m_autoSearch
        End Get
        Set(ByVal value As AutoSearchEnum)
            ' The value is only stored, and typing in the grid does not search. C1FlexGrid's
            ' AutoSearch moves the cursor to a row that matches the keys typed.
            m_autoSearch = value
        End Set
    End Property

    Public Property BorderStyle() As Util.BaseControls.BorderStyleEnum
        Get
            Return m_borderStyle
        End Get
        Set(ByVal value As Util.BaseControls.BorderStyleEnum)
            m_borderStyle = value
            m_view.BorderStyle = If(value = Util.BaseControls.BorderStyleEnum.FixedSingle, System.Windows.Forms.BorderStyle.FixedSingle, System.Windows.Forms.BorderStyle.None)
        End Set
    End Property

    Public Property KeyActionEnter() As KeyActionEnum
        Get
            Return m_keyActionEnter
        End Get
        Set(ByVal value As KeyActionEnum)
            ' The value is only stored, so Enter does what the inner DataGridView does with it.
            ' C1FlexGrid's KeyActionEnter decides where the cursor moves on Enter.
            m_keyActionEnter = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' First row from startRow whose cell in col reads text (whole text when fullMatch, else its
    ''' start); wrap goes on from the top. Fixed rows are not searched. -1 when none matches.
    ''' </summary>
    Public Function FindRow(ByVal text As String, ByVal startRow As Integer, ByVal col As Integer, ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean, ByVal wrap As Boolean) As Integer
        Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        Dim first As Integer = Math.Max(startRow, m_rows.Fixed)
        Dim order As New List(Of Integer)
        For r As Integer = first To m_rows.Count - 1
            order.Add(r)
        Next
        If wrap Then
            For r As Integer = m_rows.Fixed To Math.Min(first, m_rows.Count) - 1
                order.Add(r)
            Next
        End If
        For Each r As Integer In order
            Dim s As String = Convert.ToString(m_rows(r)(col))
            If If(fullMatch, String.Equals(s, text, cmp), s.StartsWith(text, cmp)) Then Return r
        Next
        Return -1
    End Function

    Public Function GetCellRange(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As CellRange
        Dim cr As New CellRange
        cr.r1 = r1 : cr.c1 = c1 : cr.r2 = r2 : cr.c2 = c2
        Return cr
    End Function

    ''' <summary>Selects the rows of the range (SaveExcel with SelectedRowsOnly writes them).</summary>
    Public Overloads Sub [Select](ByVal range As CellRange, ByVal show As Boolean)
        ' Only the top and bottom rows and the first column of the range are used, and show is
        ' ignored. C1FlexGrid also selects the columns c1 to c2, and scrolls the range into view
        ' when show is True.
        SetSelection(range.r1, range.r2, range.c1)
    End Sub

    ''' <summary>Widens the columns c1..c2 to their longest text plus extra pixels.</summary>
    Public Sub AutoSizeCols(ByVal c1 As Integer, ByVal c2 As Integer, ByVal extra As Integer)
        Dim f As Font = If(m_styles("Normal").Font, Font)
        For c As Integer = Math.Max(0, c1) To Math.Min(c2, m_cols.Count - 1)
            Dim w As Integer = 20
            For r As Integer = 0 To Math.Min(m_rows.Count, 500) - 1
                w = Math.Max(w, TextRenderer.MeasureText(CellText(r, c), f).Width)
            Next
            m_cols(c).Width = w + extra
        Next
    End Sub

    ''' <summary>
    ''' Writes a sheet named sheetName into an Excel XML workbook (SpreadsheetML): the fixed rows
    ''' with IncludeFixedCells, then the selected rows with SelectedRowsOnly, else all other rows.
    ''' A sheet of the same name in an existing workbook file is replaced; other sheets are kept.
    ''' </summary>
    Public Sub SaveExcel(ByVal fileName As String, ByVal sheetName As String, ByVal flags As FileFlags)
        ' This stub writes an Excel 2003 XML (SpreadsheetML) workbook. C1FlexGrid's SaveExcel
        ' writes a native Excel file.
        Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
        Dim withFixed As Boolean = (flags And FileFlags.IncludeFixedCells) <> 0
        Dim rowList As New List(Of Integer)
        If withFixed Then
            For r As Integer = 0 To Math.Min(m_rows.Fixed, m_rows.Count) - 1
                rowList.Add(r)
            Next
        End If
        Dim top As Integer = m_rows.Fixed, bottom As Integer = m_rows.Count - 1
        If (flags And FileFlags.SelectedRowsOnly) <> 0 Then
            top = Math.Max(top, m_selTop)
            bottom = Math.Min(bottom, m_selBottom)
        End If
        For r As Integer = top To bottom
            rowList.Add(r)
        Next
        Dim table As New XElement(ss + "Table")
        For Each r As Integer In rowList
            Dim xr As New XElement(ss + "Row")
            For c As Integer = If(withFixed, 0, m_cols.m_fixed) To m_cols.Count - 1
                Dim v As Object = m_rows(r)(c)
                Dim isNum As Boolean = v IsNot Nothing AndAlso TypeOf v Is IConvertible AndAlso Not TypeOf v Is String _
                    AndAlso Not TypeOf v Is Boolean AndAlso Not TypeOf v Is Char AndAlso Not TypeOf v Is Date AndAlso Not TypeOf v Is [Enum]
                xr.Add(New XElement(ss + "Cell", New XElement(ss + "Data", New XAttribute(ss + "Type", If(isNum, "Number", "String")),
                    If(isNum, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Convert.ToString(v)))))
            Next
            table.Add(xr)
        Next
        Dim sheet As New XElement(ss + "Worksheet", New XAttribute(ss + "Name", sheetName), table)
        Dim doc As XDocument = Nothing
        If File.Exists(fileName) Then
            Try
                doc = XDocument.Load(fileName)
                If doc.Root Is Nothing OrElse doc.Root.Name <> ss + "Workbook" Then doc = Nothing
            Catch ex As Exception
                doc = Nothing
            End Try
        End If
        If doc Is Nothing Then
            doc = New XDocument(New XProcessingInstruction("mso-application", "progid=""Excel.Sheet"""),
                                New XElement(ss + "Workbook", New XAttribute(XNamespace.Xmlns + "ss", ss.NamespaceName)))
        End If
        For Each old As XElement In New List(Of XElement)(doc.Root.Elements(ss + "Worksheet"))
            If CStr(old.Attribute(ss + "Name")) = sheetName Then old.Remove()
        Next
        doc.Root.Add(sheet)
        doc.Save(fileName)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        SyncView()
    End Sub
#End Region

#Region "Showing the model"
    Private Sub SetSelection(ByVal r1 As Integer, ByVal r2 As Integer, ByVal col As Integer)
        m_row = r1
        m_rowSel = r2
        m_col = col
        m_selTop = Math.Min(r1, r2)
        m_selBottom = Math.Max(r1, r2)
        Try
            If r1 >= 0 AndAlso r1 < m_view.RowCount AndAlso col >= 0 AndAlso col < m_view.ColumnCount AndAlso m_view.Rows(r1).Visible AndAlso m_view.Columns(col).Visible Then
                m_syncing = True
                m_view.CurrentCell = m_view(col, r1)
            End If
        Catch ex As Exception
        Finally
            m_syncing = False
        End Try
    End Sub

    ''' <summary>Brings the view's row and column counts, fixed rows and sizes in line with the model.</summary>
    Friend Sub SyncView()
        If Not m_redraw OrElse m_syncing Then Return
        m_syncing = True
        Try
            m_view.RowTemplate.Height = Math.Max(m_rows.DefaultSize, m_rows.MinSize)
            If m_cols.Count = 0 Then m_view.RowCount = 0
            While m_view.ColumnCount > m_cols.Count
                m_view.Columns.RemoveAt(m_view.ColumnCount - 1)
            End While
            While m_view.ColumnCount < m_cols.Count
                Dim dc As New DataGridViewTextBoxColumn
                dc.SortMode = DataGridViewColumnSortMode.NotSortable
                m_view.Columns.Add(dc)
            End While
            For Each c As Column In m_cols.m_list
                ShowColumn(c)
            Next
            If m_cols.Count > 0 AndAlso m_view.RowCount <> m_rows.Count Then
                If m_view.RowCount > m_rows.Count Then m_view.CurrentCell = Nothing
                m_view.RowCount = m_rows.Count
            End If
            ' Only the fixed rows, and the rest when rows changed while Redraw was off, are
            ' checked; the row states are read without unsharing the view's rows.
            Dim n As Integer = If(m_rowsPending, m_rows.Count, Math.Max(m_rows.Fixed, m_lastFixed) + 1)
            For i As Integer = 0 To Math.Min(n, m_view.RowCount) - 1
                Dim st As DataGridViewElementStates = m_view.Rows.GetRowState(i)
                Dim frozen As Boolean = i < m_rows.Fixed
                If ((st And DataGridViewElementStates.Frozen) <> 0) <> frozen Then m_view.Rows(i).Frozen = frozen
                If ((st And DataGridViewElementStates.Visible) <> 0) <> m_rows(i).Visible Then SetViewRowVisible(i, m_rows(i).Visible)
            Next
            m_rowsPending = False
            m_lastFixed = m_rows.Fixed
        Catch ex As Exception
        Finally
            m_syncing = False
        End Try
        m_view.Invalidate()
    End Sub

    Friend Sub ShowColumn(ByVal c As Column)
        If c.m_index >= m_view.ColumnCount Then Return
        Try
            Dim dc As DataGridViewColumn = m_view.Columns(c.m_index)
            If c.Width > 0 AndAlso dc.Width <> c.Width Then dc.Width = c.Width
            If dc.Visible <> c.Visible Then dc.Visible = c.Visible
            Dim frozen As Boolean = c.m_index < m_cols.m_fixed
            If dc.Frozen <> frozen Then dc.Frozen = frozen
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ShowRow(ByVal r As Row)
        If Not m_redraw Then
            m_rowsPending = True
            Return
        End If
        If r.m_index >= m_view.RowCount Then Return
        Dim st As DataGridViewElementStates = m_view.Rows.GetRowState(r.m_index)
        If ((st And DataGridViewElementStates.Visible) <> 0) <> r.Visible Then SetViewRowVisible(r.m_index, r.Visible)
        m_view.InvalidateRow(r.m_index)
    End Sub

    ''' <summary>Rows made later at the same places start visible, whatever the dropped ones were.</summary>
    Friend Sub RowsDropped()
        m_rowsPending = True
    End Sub

    Private Sub SetViewRowVisible(ByVal i As Integer, ByVal visible As Boolean)
        Try
            If Not visible AndAlso m_view.CurrentCell IsNot Nothing AndAlso m_view.CurrentCell.RowIndex = i Then m_view.CurrentCell = Nothing
            m_view.Rows(i).Visible = visible
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ShowCell(ByVal r As Integer, ByVal c As Integer)
        If m_redraw AndAlso m_view.IsHandleCreated Then m_view.Invalidate()
    End Sub

    Friend Sub AttachEditor(ByVal editor As Control)
        If editor Is Nothing Then Return
        editor.Visible = False
        RemoveHandler editor.Leave, AddressOf Editor_Leave
        AddHandler editor.Leave, AddressOf Editor_Leave
        RemoveHandler editor.KeyDown, AddressOf Editor_KeyDown
        AddHandler editor.KeyDown, AddressOf Editor_KeyDown
        If TypeOf editor Is ComboBox Then
            RemoveHandler DirectCast(editor, ComboBox).SelectionChangeCommitted, AddressOf Editor_Leave
            AddHandler DirectCast(editor, ComboBox).SelectionChangeCommitted, AddressOf Editor_Leave
        End If
    End Sub

    Private Function CellText(ByVal r As Integer, ByVal c As Integer) As String
        Dim v As Object = m_rows(r)(c)
        Dim fmt As String = m_cols(c).Format
        If r >= m_rows.Fixed AndAlso fmt <> "" AndAlso TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(fmt, Nothing)
        Return Convert.ToString(v)
    End Function

    Private Function CanEdit(ByVal r As Integer, ByVal c As Integer) As Boolean
        Return r >= m_rows.Fixed AndAlso c >= m_cols.m_fixed AndAlso r < m_rows.Count AndAlso c < m_cols.Count _
            AndAlso m_rows(r).AllowEditing AndAlso m_cols(c).AllowEditing
    End Function

    ''' <summary>An editable cell whose column (or else row) ComboList is "..." shows a button.</summary>
    Private Function HasButton(ByVal r As Integer, ByVal c As Integer) As Boolean
        If Not CanEdit(r, c) Then Return False
        Dim list As String = m_cols(c).ComboList
        If list = "" Then list = m_rows(r).ComboList
        ' Only a ComboList of "..." gets a button in this stub; a list of choices gets no
        ' drop-down. C1FlexGrid shows a drop-down list for such a ComboList.
        Return list = "..." AndAlso (m_showButtons = ShowButtonsEnum.Always OrElse (r = m_row AndAlso c = m_col))
    End Function

    Private Sub View_CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
        If e.RowIndex < m_rows.Count AndAlso e.ColumnIndex < m_cols.Count Then e.Value = CellText(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub View_CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
        SetEditedValue(e.RowIndex, e.ColumnIndex, Convert.ToString(e.Value))
    End Sub

    Private Sub SetEditedValue(ByVal r As Integer, ByVal c As Integer, ByVal text As String)
        If r < 0 OrElse r >= m_rows.Count OrElse c < 0 OrElse c >= m_cols.Count Then Return
        Dim v As Object = text
        Dim t As Type = m_cols(c).DataType
        If t IsNot Nothing AndAlso t IsNot GetType(String) Then
            Try
                v = Convert.ChangeType(text, t)
            Catch ex As Exception
                Return
            End Try
        End If
        m_rows(r)(c) = v
    End Sub

    Private Sub View_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        If e.RowIndex < 0 OrElse e.RowIndex >= m_rows.Count OrElse e.ColumnIndex >= m_cols.Count Then Return
        Dim st As CellStyle
        If e.RowIndex < m_rows.Fixed OrElse e.ColumnIndex < m_cols.m_fixed Then
            st = m_styles.Fixed
        Else
            st = If(m_rows(e.RowIndex).Style, If(m_cols(e.ColumnIndex).Style, m_styles("Normal")))
        End If
        If Not st.BackColor.IsEmpty Then e.CellStyle.BackColor = st.BackColor
        If Not st.ForeColor.IsEmpty Then e.CellStyle.ForeColor = st.ForeColor
        If st.Font IsNot Nothing Then e.CellStyle.Font = st.Font
        e.CellStyle.Alignment = If(m_cols(e.ColumnIndex).TextAlign = TextAlignEnum.RightCenter, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleLeft)
    End Sub

    ''' <summary>
    ''' Edits begin on a keystroke or F2. Under Mono a click on the cursor cell begins one, whose
    ''' editor would take the second click of a double-click from the grid.
    ''' </summary>
    Private Sub View_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        Dim r As Integer = e.RowIndex, c As Integer = e.ColumnIndex
        If m_mouseDown OrElse Not CanEdit(r, c) OrElse HasButton(r, c) Then
            e.Cancel = True
        ElseIf m_cols(c).Editor IsNot Nothing Then
            e.Cancel = True
            Dim ed As Control = m_cols(c).Editor
            m_editRow = r
            m_editCol = c
            ed.Parent = m_view
            ed.Bounds = m_view.GetCellDisplayRectangle(c, r, False)
            ed.Text = CellText(r, c)
            ed.Visible = True
            ed.BringToFront()
            ed.Focus()
        End If
    End Sub

    Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim ed As Control = DirectCast(sender, Control)
        If m_editRow >= 0 Then SetEditedValue(m_editRow, m_editCol, ed.Text)
        m_editRow = -1
        ed.Visible = False
    End Sub

    Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then m_editRow = -1
        If e.KeyCode = Keys.Escape OrElse e.KeyCode = Keys.Enter Then
            Editor_Leave(sender, e)
            m_view.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Cell text is drawn here as it is, on one line centred in the cell: the view's own drawing
    ''' takes "&amp;" as a mnemonic prefix and, under Mono, leaves out text whose line does not fit
    ''' whole (the grids' 17-18 pixel rows).
    ''' </summary>
    Private Sub View_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
        Dim t As New Rectangle(e.CellBounds.X + 1, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height)
        If HasButton(e.RowIndex, e.ColumnIndex) Then
            Dim b As New Rectangle(e.CellBounds.Right - cButtonWidth - 1, e.CellBounds.Top + 1, cButtonWidth, e.CellBounds.Height - 3)
            ControlPaint.DrawButton(e.Graphics, b, ButtonState.Normal)
            TextRenderer.DrawText(e.Graphics, "...", Font, b, SystemColors.ControlText)
            t.Width -= cButtonWidth
        End If
        Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis _
            Or If(e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight, TextFormatFlags.Right, TextFormatFlags.Left)
        Dim selected As Boolean = (e.State And DataGridViewElementStates.Selected) <> 0
        TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font, t, If(selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor), flags)
        e.Handled = True
    End Sub

    Private Sub View_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        Dim w As Integer = m_view.Columns(e.ColumnIndex).Width
        If HasButton(e.RowIndex, e.ColumnIndex) AndAlso e.X >= w - cButtonWidth - 1 Then
            RaiseEvent CellButtonClick(Me, New RowColEventArgs(e.RowIndex, e.ColumnIndex))
        End If
    End Sub

    Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_syncing OrElse m_view.CurrentCell Is Nothing Then Return
        Dim r As Integer = m_view.CurrentCell.RowIndex
        m_row = r
        m_rowSel = r
        m_selTop = r
        m_selBottom = r
        m_col = m_view.CurrentCell.ColumnIndex
        m_view.Invalidate()
    End Sub

    ''' <summary>The clicked row is the cursor row already when MouseDown is raised.</summary>
    Private Sub View_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        m_mouseDown = True
        Dim hit As DataGridView.HitTestInfo = m_view.HitTest(e.X, e.Y)
        If hit.RowIndex >= 0 AndAlso hit.ColumnIndex >= 0 Then SetSelection(hit.RowIndex, hit.RowIndex, hit.ColumnIndex)
        OnMouseDown(e)
    End Sub

    Private Sub View_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        m_mouseRow = m_view.HitTest(e.X, e.Y).RowIndex
        OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
        m_view.ContextMenuStrip = ContextMenuStrip
        MyBase.OnContextMenuStripChanged(e)
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        m_view.BackgroundColor = BackColor
        MyBase.OnBackColorChanged(e)
    End Sub
#End Region
End Class
