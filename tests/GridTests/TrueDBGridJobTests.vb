Imports System.Data
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid
Imports Xunit

''' <summary>
''' The approval grid's job as FrmTBGrid does it: a DataTable bound, its DefaultView filtered by
''' status, rows walked by view position through CellText, and edits refused by BeforeColEdit.
''' </summary>
Public Class TrueDBGridJobTests
    <Fact>
    Public Sub FilteredViewDrivesRowsCellTextAndEditing()
        Dim dt As New DataTable
        dt.Columns.Add("Tick", GetType(Boolean))
        dt.Columns.Add("ClientCode", GetType(String))
        dt.Columns.Add("Status", GetType(String))
        dt.Columns.Add("HORemarks", GetType(String))
        Dim data(,) As String = {{"C1", "Pending"}, {"C2", "Approved"}, {"C3", "Pending"}}
        For i As Integer = 0 To 2
            dt.Rows.Add(False, data(i, 0), data(i, 1), "r" & i)
        Next
        Dim frm As New Form
        Dim grid As New C1TrueDBGrid
        frm.Controls.Add(grid)
        grid.DataSource = dt
        Dim refused As New List(Of String)
        AddHandler grid.BeforeColEdit, Sub(s, e)
                                           ' As ctbtest_BeforeColEdit: decided rows are not edited.
                                           If grid.Columns("Status").CellText(grid.Row) <> "Pending" Then
                                               e.Cancel = True
                                               refused.Add(grid.Columns("ClientCode").CellText(grid.Row))
                                           End If
                                       End Sub
        frm.Show()
        Application.DoEvents()

        dt.DefaultView.RowFilter = "Status = 'Pending'"
        grid.DataSource = dt.DefaultView
        Assert.Equal(2, grid.Splits(0).Rows.Count)
        Assert.Equal("C3", grid.Columns("ClientCode").CellText(1))
        Assert.Equal("r2", grid.Columns("Horemarks").CellText(1))
        ' As chkSelectAll: ticks set through the grid land in the table rows shown.
        For i As Integer = 0 To grid.Splits(0).Rows.Count - 1
            grid(i, "Tick") = True
        Next
        Assert.True(CBool(grid.Columns("Tick").CellText(0)))
        Assert.False(CBool(dt.Rows(1)("Tick")))
        Assert.True(CBool(dt.Rows(2)("Tick")))

        dt.DefaultView.RowFilter = ""
        Dim view As DataGridView = DirectCast(grid.Controls(0), DataGridView)
        view.CurrentCell = view(view.Columns("HORemarks").Index, 1)
        Assert.False(view.BeginEdit(False))
        Assert.Equal(New String() {"C2"}, refused.ToArray())
        view.CurrentCell = view(view.Columns("HORemarks").Index, 0)
        Assert.True(view.BeginEdit(False))
        frm.Close()
    End Sub

    ''' <summary>As Form1_Load: a 10-point bold column on the designer's 15-pixel rows still shows its text.</summary>
    <Fact>
    Public Sub BoldColumnTextIsDrawnOnShortRows()
        Dim dt As New DataTable
        dt.Columns.Add("ClientCode", GetType(String))
        dt.Rows.Add("BPT01")
        Dim frm As New Form
        Dim grid As New C1TrueDBGrid With {.RowHeight = 15, .Dock = DockStyle.Fill}
        frm.Controls.Add(grid)
        grid.DataSource = dt
        grid.Splits(0).DisplayColumns("ClientCode").Style.Font = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 10, Drawing.FontStyle.Bold)
        frm.Show()
        Application.DoEvents()
        Dim view As DataGridView = DirectCast(grid.Controls(0), DataGridView)
        view.ClearSelection()
        Dim rc As Drawing.Rectangle = view.GetCellDisplayRectangle(0, 0, False)
        Dim b As New Drawing.Bitmap(view.Width, view.Height)
        view.DrawToBitmap(b, New Drawing.Rectangle(Drawing.Point.Empty, view.Size))
        frm.Close()
        ' Dark text pixels inside the cell.
        Assert.True(Enumerable.Range(rc.Left + 1, rc.Width - 2).Sum(Function(x) Enumerable.Range(rc.Top + 1, rc.Height - 2).Count(Function(y) b.GetPixel(x, y).GetBrightness < 0.3)) > 20)
    End Sub
End Class
