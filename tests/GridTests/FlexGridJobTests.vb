Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports C1.Win.C1FlexGrid
Imports GridSettings
Imports Xunit

' Windows Forms controls are made on one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Grid jobs of the limit forms, run the way the forms run them: a form with a C1FlexGrid whose
''' Tag names its layout, a clsGridSettings (and clsFormSettings) kept only as locals, the form shown
''' so that Load lays the grid out and AfterFormLoad fills it.
''' </summary>
Public Class FlexGridJobTests
    Implements IDisposable

    ''' <summary>
    ''' Every user ID a test opens a form for is recorded here, so Dispose can delete that user's
    ''' saved settings file afterwards.
    ''' </summary>
    Private ReadOnly m_users As New List(Of String)

    ''' <summary>A form set up like the 005 forms' constructors; returns once AfterFormLoad has run.</summary>
    Private Function OpenForm(ByVal tag As String, ByVal userId As String, Optional ByVal afterLoad As Action(Of C1FlexGrid) = Nothing) As Form
        ' The same user may open the same layout more than once (as in the per-user test), so the
        ' ID is added only once.
        If Not m_users.Contains(userId) Then m_users.Add(userId)
        Dim frm As New Form
        frm.Name = "frmTest" & tag
        Dim grid As New C1FlexGrid
        ' The test expects this designer column setup to be replaced once the form loads: the
        ' IPAddressList layout ends up with 4 columns whatever this string declares.
        grid.ColumnInfo = "10,0,0,0,0,90,Columns:"
        grid.Rows.Count = 1
        grid.Tag = tag
        frm.Controls.Add(grid)
        Dim fs As New clsFormSettings
        fs.ParentForm = frm
        fs.FormName = frm.Name
        fs.UserId = userId
        Dim gs As New clsGridSettings
        gs.ParentForm = frm
        gs.GridName = grid.Tag.ToString
        gs.Grid = grid
        gs.UserId = userId
        gs.CloseOnEscapeKey = False
        ' AfterFormLoad runs inside the Load that Show raises. The flag and the optional callback
        ' let a caller fill the grid at the same moment the forms do.
        Dim loaded As Boolean = False
        AddHandler gs.AfterFormLoad, Sub()
                                         loaded = True
                                         If afterLoad IsNot Nothing Then afterLoad(grid)
                                     End Sub
        frm.Show()
        ' DoEvents pumps the messages queued by Show. If AfterFormLoad never fired, the test stops
        ' at the assert below rather than failing later on an empty grid.
        Application.DoEvents()
        Assert.True(loaded)
        Return frm
    End Function

    ''' <summary>
    ''' Relies on the grid being the form's first control; OpenForm adds no other control.
    ''' </summary>
    Private Shared Function GridOf(ByVal frm As Form) As C1FlexGrid
        Return DirectCast(frm.Controls(0), C1FlexGrid)
    End Function

    <Fact>
    Public Sub LayoutNamesColumnsAndIsKeptPerUser()
        ' First run: the default layout names the designer's unnamed columns.
        Dim frm As Form = OpenForm("IPAddressList", "gtUserA")
        Dim grid As C1FlexGrid = GridOf(frm)
        ' The default layout gives 4 columns with IPAddress at index 3, and none of the
        ' NewLimitReqTest layout's columns such as ReqID. The fixed row 0 holds the caption
        ' "Manager" under the column of that name.
        Assert.Equal(4, grid.Cols.Count)
        Assert.Equal(3, grid.Cols.IndexOf("IPAddress"))
        Assert.Equal(-1, grid.Cols.IndexOf("ReqID"))
        Assert.Equal("Manager", grid.Rows(0)("Manager"))
        ' The user widens a column and closes the form: the layout is written for him only.
        grid.Cols("BranchName").Width = 211
        frm.Location = New Drawing.Point(123, 77)
        frm.Close()
        Dim frmAgain As Form = OpenForm("IPAddressList", "gtUserA")
        Assert.Equal(211, GridOf(frmAgain).Cols("BranchName").Width)
        Assert.Equal(New Drawing.Point(123, 77), frmAgain.Location)
        ' A second user with no saved settings must get the default width and position. This holds
        ' only because Dispose deletes each user's file after every test.
        Dim frmOther As Form = OpenForm("IPAddressList", "gtUserB")
        Dim other As C1FlexGrid = GridOf(frmOther)
        Assert.NotEqual(211, other.Cols("BranchName").Width)
        Assert.NotEqual(New Drawing.Point(123, 77), frmOther.Location)
        Assert.Equal(4, other.Cols.Count)
    End Sub

    ''' <summary>The heading row is drawn with its captions on the designers' 17-pixel rows.</summary>
    <Fact>
    Public Sub HeadingRowIsDrawnOnShortRows()
        Dim grid As C1FlexGrid = GridOf(OpenForm("IPAddressList", "gtUserG"))
        ' DefaultSize is set after the load, so the layout's row height is overridden with the
        ' 17-pixel rows the designers use.
        grid.Rows.DefaultSize = 17
        ' The grid draws through its first child control, which later tests cast to DataGridView.
        Dim view As Control = grid.Controls(0)
        Dim b As New Drawing.Bitmap(view.Width, view.Height)
        view.DrawToBitmap(b, New Drawing.Rectangle(Drawing.Point.Empty, view.Size))
        ' Dark text pixels inside the heading row's cells.
        Assert.True(Enumerable.Range(0, b.Width).Sum(Function(x) Enumerable.Range(2, 13).Count(Function(y) b.GetPixel(x, y).GetBrightness < 0.3)) > 50)
    End Sub

    <Fact>
    Public Sub CellsByNameAndFindRowLocateARequest()
        Dim grid As C1FlexGrid = GridOf(OpenForm("NewLimitReqTest", "gtUserC"))
        ' As frmLimitStation: rows added, cells set by column name, a request found by its docket.
        For i As Integer = 1 To 3
            ' Rows.Add appends after the fixed row, so the loop fills rows 1 to 3 with ReqID 101,
            ' 102 and 103.
            Dim gr As Row = grid.Rows.Add()
            gr("ReqID") = 100 + i
            gr("Status") = "Pending"
            gr("LimitApproved ") = New DateTime(2024, 1, i)
        Next
        Dim c As Short = CShort(grid.Cols("ReqID").Index)
        ' The search looks for the text "102" in the ReqID column, starting at row 0,
        ' case-insensitive, whole-cell match, no wrap. 101 is in row 1, so the match is row 2.
        Dim r As Integer = grid.FindRow(CStr(102), 0, c, False, True, False)
        Assert.Equal(2, r)
        grid.Rows(r)("Status") = "Approved"
        Assert.Equal("Approved", grid.Rows(2)("Status").ToString)
        ' The cell keeps the Integer it was given, even though FindRow matched it as text.
        Assert.IsType(Of Integer)(grid.Rows(2)("ReqID"))
        ' A docket that is not in the grid gives -1, not an exception; an unknown column name, by
        ' contrast, throws ArgumentException.
        Assert.Equal(-1, grid.FindRow("999", 0, c, False, True, False))
        Assert.Throws(Of ArgumentException)(Function() grid.Rows(1)("NoSuchColumn"))
    End Sub

    <Fact>
    Public Sub StatusFilterHidesRowsOnScreen()
        Dim grid As C1FlexGrid = GridOf(OpenForm("ViewAllLimit1", "gtUserD"))
        Dim statuses() As String = {"Pending", "Approved", "Rejected", "Pending"}
        ' One data row per status, placed after however many fixed rows the loaded layout has.
        grid.Rows.Count = grid.Rows.Fixed + statuses.Length
        For i As Integer = 0 To statuses.Length - 1
            grid.Rows(grid.Rows.Fixed + i)("Status") = statuses(i)
            ' UserData carries each row's position in the statuses array, so the rows shown can be
            ' identified without depending on row indexes.
            grid.Rows(grid.Rows.Fixed + i).UserData = i
        Next
        ' As frmLimitStationForHo.ApplyFilter2Grid with only "Pending" ticked.
        For i As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
            ' Only "Pending" stays visible. Statuses 0 and 3 are Pending, which gives the expected
            ' {0, 3}.
            grid.Rows(i).Visible = (grid.Rows(i)("Status").ToString = "Pending")
        Next
        Application.DoEvents()
        Dim view As DataGridView = DirectCast(grid.Controls(0), DataGridView)
        Dim shown As New List(Of Integer)
        ' Starts at the grid's fixed-row count, which assumes the view's rows line up one to one
        ' with the grid's rows.
        For i As Integer = grid.Rows.Fixed To view.RowCount - 1
            If view.Rows(i).Visible Then shown.Add(CInt(grid.Rows(i).UserData))
        Next
        Assert.Equal(New Integer() {0, 3}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub SaveExcelWritesSelectedRowsOfEachSheet()
        Dim grid As C1FlexGrid = GridOf(OpenForm("UsersLimit", "gtUserE"))
        ' One heading row plus three data rows: U1 to U3 with TotalAmount 1000, 2000 and 3000.
        grid.Rows.Count = 1 + 3
        For i As Integer = 1 To 3
            grid.Rows(i)("UserId") = "U" & i
            grid.Rows(i)("TotalAmount") = 1000 * i
        Next
        Dim file As String = Path.Combine(Path.GetTempPath(), "gridtest_" & Guid.NewGuid().ToString("N") & ".xls")
        Try
            ' As mdlCommon.SaveExcel: a range from row 1 selected, fixed cells included; two sheets.
            grid.Select(grid.GetCellRange(1, 0, 2, grid.Cols.Count - 1), False)
            grid.SaveExcel(file, "Sheet1", FileFlags.IncludeFixedCells Or FileFlags.SelectedRowsOnly)
            grid.Select(grid.GetCellRange(3, 0, 3, grid.Cols.Count - 1), False)
            ' A second SaveExcel to the same file is expected to add Sheet2 next to Sheet1 rather
            ' than overwrite it. Sheet2 holds the headings plus U3, which makes 2 rows.
            grid.SaveExcel(file, "Sheet2", FileFlags.IncludeFixedCells Or FileFlags.SelectedRowsOnly)
            ' The file is read back as an XML Spreadsheet document in this namespace;
            ' XDocument.Load fails if the grid wrote another format.
            Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
            Dim sheets = XDocument.Load(file).Root.Elements(ss + "Worksheet").ToList()
            Assert.Equal(2, sheets.Count)
            Dim rows1 = sheets(0).Descendants(ss + "Row").Select(Function(x) x.Elements(ss + "Cell").Select(Function(cell) cell.Value).ToArray()).ToList()
            Assert.Equal(3, rows1.Count)
            Assert.Equal(New String() {"UserId", "TotalAmount", "AvailableLimit"}, rows1(0))
            Assert.Equal("U2", rows1(2)(0))
            ' Cell values come back as text: row 2 carries 1000 * 2, read as "2000".
            Assert.Equal("2000", rows1(2)(1))
            Dim rows2 = sheets(1).Descendants(ss + "Row").ToList()
            Assert.Equal(2, rows2.Count)
            Assert.Equal("U3", rows2(1).Elements(ss + "Cell").First().Value)
        Finally
            ' Finally deletes the file even when an assert above fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TotalsRowSumsTheNumbersBelowIt()
        Dim gs As clsGridSettings = Nothing
        ' The form is built by hand because the grid starts with Fixed = 0 and no AfterFormLoad
        ' handler is needed here.
        Dim frm As New Form
        Dim grid As New C1FlexGrid
        grid.ColumnInfo = "0,0,0,0,0,90,Columns:"
        grid.Rows.Fixed = 0
        grid.Tag = "MisReportEntityWise"
        frm.Controls.Add(grid)
        gs = New clsGridSettings
        gs.ParentForm = frm
        gs.GridName = grid.Tag.ToString
        gs.Grid = grid
        gs.UserId = "gtUserF"
        ' Added directly because OpenForm, which normally records users, is not used.
        m_users.Add("gtUserF")
        frm.Show()
        Application.DoEvents()
        ' As frmEntityWiseRevenueTracker.Populategrid.
        grid.Rows.Count = 2
        grid.Rows(1).Item("EntityID") = "Totals"
        Dim turnover() As Double = {1500.5, 2500.25}
        For i As Integer = 0 To 1
            ' Each Add appends one row, so the two data rows are rows 2 and 3.
            grid.Rows.Add()
            grid.Rows(2 + i).Item("EntityID") = "E" & i
            grid.Rows(2 + i).Item("EntityName") = "Name" & i
            grid.Rows(2 + i).Item("TurnOver") = turnover(i)
            grid.Rows(2 + i).Item("Salary") = 10 * (i + 1)
        Next
        gs.UpdateTotals(0)
        ' 1500.5 + 2500.25 = 4000.75 and 10 + 20 = 30. The text column EntityName is expected to
        ' stay empty.
        Assert.Equal(4000.75, CDbl(grid.Rows(1)("TurnOver")))
        Assert.Equal(30.0, CDbl(grid.Rows(1)("Salary")))
        Assert.Null(grid.Rows(1)("EntityName"))
        ' As ClearGrid: the fixed rows stay, the totals come back blank.
        grid.Rows.Count = grid.Rows.Fixed
        grid.Rows.Count = grid.Rows.Fixed + 1
        gs.UpdateTotals(0)
        grid.Rows.Count = grid.Rows.Fixed
        Assert.Equal(2, grid.Rows.Count)
        Assert.Equal("Totals", grid.Rows(1)("EntityID"))
        Assert.Null(grid.Rows(1)("TurnOver"))
    End Sub

    ''' <summary>A key as Mono's message loop takes it: to the focused window, pre-processed, else dispatched.</summary>
    Private Shared Sub Press(ByVal k As Keys)
        Dim flags As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic
        ' XplatUI and Msg are not public in the forms assembly, so they are reached by reflection
        ' with NonPublic and Static bindings.
        Dim xplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim msgType As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim focus As IntPtr = CType(xplat.GetMethod("GetFocus", flags).Invoke(Nothing, Nothing), IntPtr)
        Dim post As MethodInfo = xplat.GetMethod("PostMessage", flags, Nothing, New Type() {GetType(IntPtr), msgType, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        ' FromHandle gives Nothing when the focused handle belongs to no managed control; the
        ' first message is then posted without pre-processing.
        Dim target As Control = Control.FromHandle(focus)
        Dim m As Message = Message.Create(focus, &H100, New IntPtr(k), IntPtr.Zero)
        ' The first message is posted only when PreProcessMessage did not take the key. The second
        ' is always posted, and DoEvents then dispatches both.
        If target Is Nothing OrElse Not target.PreProcessMessage(m) Then post.Invoke(Nothing, New Object() {focus, [Enum].ToObject(msgType, &H100), New IntPtr(k), IntPtr.Zero})
        post.Invoke(Nothing, New Object() {focus, [Enum].ToObject(msgType, &H101), New IntPtr(k), IntPtr.Zero})
        Application.DoEvents()
    End Sub

    ''' <summary>A typed digit opens the cell editor; after Escape cancels it the grid still takes the keys.</summary>
    <Fact>
    Public Sub EscapeInACellLeavesTheKeysWithTheGrid()
        Dim grid As C1FlexGrid = GridOf(OpenForm("NewLimitReqTest", "gtUserH"))
        ' The NewLimitReqTest layout's columns plus 4 rows, so view(3, 2) is column 3 of row 2 and
        ' column 4 exists to move into.
        grid.Rows.Count = 4
        Dim view As DataGridView = DirectCast(grid.Controls(0), DataGridView)
        Dim pressed As New List(Of Keys)
        AddHandler grid.KeyDown, Sub(s, e) pressed.Add(e.KeyCode)
        view.CurrentCell = view(3, 2)
        view.Focus()
        ' A digit typed into the current cell is expected to put it into edit mode, as typing does
        ' in the forms.
        Press(Keys.D7)
        Assert.True(view.IsCurrentCellInEditMode)
        Press(Keys.Escape)
        Assert.False(view.IsCurrentCellInEditMode)
        Press(Keys.Right)
        ' After Escape, Right must move from column 3 to column 4 and still reach the grid's
        ' KeyDown handlers.
        Assert.Equal(4, view.CurrentCell.ColumnIndex)
        Assert.Contains(Keys.Right, pressed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Close takes a form out of OpenForms, so the forms are copied into a list first; looping
        ' over the live collection would change it mid-loop.
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            f.Close()
        Next
        For Each u As String In m_users
            ' A settings object with only UserId set is asked for that user's file name. Deleting
            ' the file makes the next test start from the default layout.
            Dim sFile As String = New clsGridSettings With {.UserId = u}.GetSettingsFileName()
            If File.Exists(sFile) Then File.Delete(sFile)
        Next
    End Sub
End Class
