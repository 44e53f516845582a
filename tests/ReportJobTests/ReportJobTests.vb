Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit
Imports xLimitStation

''' <summary>
''' The list and report jobs from the client's start: HO01 logs in through the client's own forms,
''' each report is opened from its menu and driven through its own handlers (on the client's UI
''' thread) against the SQL Server and Limit server stand-ins. Figures come from stubs/SqlServer's
''' seed (MisDaily: R1 x1.0, R2 x0.6 under Z1, R3 x0.8 under Z2; yesterday NSE 12000 + BSE 5000,
''' two days ago MCX 7000 + CDS 2000 brokerage).
''' </summary>
Public Class ReportJobTests
    Implements IClassFixture(Of StandIns)

    ''' <summary>
    ''' Shared across instances. xUnit builds a class instance for each test, but the client is
    ''' started and logged in only once. All tests then share one session and the forms kept in its
    ''' globals, so a test may find forms left open by another test.
    ''' </summary>
    Private Shared s_bLoggedIn As Boolean

    Public Sub New(ByVal f As StandIns)
        If s_bLoggedIn Then Return
        Dim o As New ClassLibrary.clsPersistValues(Path.Combine(Application.StartupPath, "ServerConfLimit.cfg"))
        o.WriteValue("IP", "127.0.0.1") : o.WriteValue("PIP", "127.0.0.1") : o.WriteValue("PORT", f.LimitPort.ToString)
        o.SaveToFile()
        ' Removes cached colours, logos and HO01's settings so the client starts without them.
        ' File.Delete does not fail on a missing file.
        For Each sFile As String In {"ColorDef.dat", "BrokerLogo.jpg", "BrokerLogoSmall.jpg", "UserSettings/HO01.dat"}
            File.Delete(Path.Combine(Application.StartupPath, sFile))
        Next
        ' Shows the splash screen on the UI thread, then waits up to 30 s for the main form and a
        ' visible login form.
        Ui.Run(Sub() Call New frmSplashScreen().Show())
        Assert.True(Ui.WaitFor(Function() g_objMDIMain IsNot Nothing AndAlso g_objfrmLogin IsNot Nothing AndAlso g_objfrmLogin.Visible, 30000))
        Ui.Run(Sub()
                   ' Fills the login form's controls by name and calls its click handler directly.
                   CType(Member(g_objfrmLogin, "xtbLogin"), Control).Text = "HO01"
                   CType(Member(g_objfrmLogin, "xtbPassword"), Control).Text = "ho123"
                   CType(Member(g_objfrmLogin, "optLAN"), RadioButton).Checked = True
                   CallPrivate(g_objfrmLogin, "btnLogin_Click", Nothing, EventArgs.Empty)
               End Sub)
        ' The base-report menu becoming available is taken as the sign that the login has
        ' finished.
        Assert.True(Ui.WaitFor(Function() CType(Member(g_objMDIMain, "mnuBaseReport"), ToolStripItem).Available, 30000))
        s_bLoggedIn = True
    End Sub

    <Fact>
    Public Sub LimitUpdationLogListsEachLoginsChangeNewestFirst()
        ' Four rows means the header plus three log entries.
        Dim g As C1FlexGrid = Open("mnuLimitUpdationLog_Click", Function() g_ofrmLimitUpdationLog, "cfgLimitUpdationLog", 4)
        Assert.Equal({"HO01", "BR02", "BR01"}, Column(g, "LoginId"))
        Assert.Equal(4000000.0, CDbl(Cell(g, 1, "PrevLimitAmt")))
        Assert.Equal(5000000.0, CDbl(Cell(g, 1, "UpdatedLimitAmt")))
        ' The time is shown as dd-MMM-yyyy followed by the clock time.
        Assert.Equal(Today.AddDays(-1).ToString("dd-MMM-yyyy") & " 15:20:34", Cell(g, 1, "UpdatationTime"))
    End Sub

    <Fact>
    Public Sub MappedIPListShowsEachBranchsAddress()
        Dim g As C1FlexGrid = Open("mnuMappedIPAddress_Click", Function() g_ofrmMappedIPList, "cfgMappedIpAddresses", 4)
        ' Three branches, so the status reads 3 records. Row 2 is B02.
        Assert.Equal({"B01", "B02", "HO"}, Column(g, "BranchCode"))
        Assert.Equal("192.168.2.10", Cell(g, 2, "IPAddress"))
        Assert.Equal("Total Records : 3", Status(g_ofrmMappedIPList))
    End Sub

    <Fact>
    Public Sub ClientCodeManagerMismatchHighlightsTheOtherManager()
        Dim g As C1FlexGrid = Open("mnuClientCodeManagerMismatch_Click", Function() g_ofrmDuplicateMappedIPDetails, "cfgMisMatchClIPList", 4)
        Assert.Equal({"BPT01", "NIR01", "NIR01"}, Column(g, "ClientCode"))
        ' Checks rows 1 to 3 for the MisMatch style. Only row 2, the second NIR01 row, carries it.
        Dim aStyled = Enumerable.Range(1, 3).Where(Function(r) Ui.Get(Function() g.Rows(r).Style IsNot Nothing AndAlso g.Rows(r).Style.Name = "MisMatch")).ToArray
        Assert.Equal({2}, aStyled)
        Assert.StartsWith("Ravi", Cell(g, 2, "Manager"))
        Assert.Equal("Total Records : 3", Status(g_ofrmDuplicateMappedIPDetails))
    End Sub

    <Fact>
    Public Sub LimitHistoryGoesFromDatesToClientCodesToRows()
        Dim frm As frmLimitHistory = History("mnuLimitRequestHistory_Click", Function() g_ofrmLimitHistory)
        Dim g As C1FlexGrid = Grid(frm, "cfgLimitHistory")
        ' The newest day (two days ago) is picked by itself: BPT01's request, approved then.
        Assert.Equal({"BPT01"}, Column(g, "ClientCode"))
        Assert.Equal("Approved", Cell(g, 1, "Status"))
        Assert.Equal("HO01", Cell(g, 1, "ApprovedBy"))
        Assert.Equal(12000.0, CDbl(Cell(g, 1, "APPM2MLimit")))
        Assert.Equal(Today.AddDays(-2).ToString("dd-MMM-yy") & " 14:00:00", Cell(g, 1, "ReqDateTime"))
        Assert.Equal(Today.AddDays(-2).ToString("dd-MMM-yy") & " 15:20:34", Cell(g, 1, "AppDateTime"))
        ' Ten days ago: ENR01's F&O request, rejected.
        Ui.Run(Sub() Ctl(Of ComboBox)(frm, "cmbHistoryDates").SelectedIndex = 1)
        Assert.True(Ui.WaitFor(Function() Ctl(Of ComboBox)(frm, "cmbClientCode").Items.Contains("ENR01")))
        Ui.Run(Sub() CallPrivate(frm, "btnSearch_Click", Nothing, EventArgs.Empty))
        ' Two rows means the header plus ENR01's single request.
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = 2 AndAlso Cell(g, 1, "ClientCode") = "ENR01"))
        Assert.Equal("Rejected", Cell(g, 1, "Status"))
        Assert.Equal(50000.0, CDbl(Cell(g, 1, "M2MLimit")))
        Assert.Equal(0.0, CDbl(Cell(g, 1, "APPM2MLimit")))
    End Sub

    <Fact>
    Public Sub LimitHistoryNewShowsTheRiskColumnsAndClosesOnlyItsOwnMenu()
        ' The old history form is opened first so the test can check that closing the new form
        ' re-enables only its own menu.
        Ui.Run(Sub() CallPrivate(g_objMDIMain, "mnuLimitRequestHistory_Click", Nothing, EventArgs.Empty))
        Dim frm As frmLimitHistory = History("mnuLimitRequestHistoryNew_Click", Function() g_ofrmLimitHistoryBP)
        Dim g As C1FlexGrid = Grid(frm, "cfgLimitHistory")
        ' Same path as the previous test, but this form shows the segment and risk columns for
        ' ENR01's request.
        Ui.Run(Sub() Ctl(Of ComboBox)(frm, "cmbHistoryDates").SelectedIndex = 1)
        Assert.True(Ui.WaitFor(Function() Ctl(Of ComboBox)(frm, "cmbClientCode").Items.Contains("ENR01")))
        Ui.Run(Sub() CallPrivate(frm, "btnSearch_Click", Nothing, EventArgs.Empty))
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = 2 AndAlso Cell(g, 1, "ClientCode") = "ENR01"))
        Assert.Equal("COMMODITY", Cell(g, 1, "Segment"))
        Assert.Equal(12000.0, CDbl(Cell(g, 1, "FNOMargin")))
        Assert.Equal(1200000.0, CDbl(Cell(g, 1, "ActualRisk")))
        Ui.Run(Sub() CallPrivate(frm, "CloseForm"))
        ' After CloseForm the New menu is enabled again, while the old menu stays disabled because
        ' its form is still open.
        Assert.True(Ui.Get(Function() Ctl(Of ToolStripItem)(g_objMDIMain, "mnuLimitRequestHistoryNew").Enabled))
        Assert.False(Ui.Get(Function() Ctl(Of ToolStripItem)(g_objMDIMain, "mnuLimitRequestHistory").Enabled))
    End Sub

    <Fact>
    Public Sub BaseReportSumsEachSubtreeWithATotalsRow()
        Dim frm As frmSalesMisReport = MisReport("mnuBaseReport_Click", Function() g_ofrmSalesMisReport)
        ' Four rows: header, Totals in row 1, and Z1 and Z2 in rows 2 and 3. From the seed, Z1 =
        ' 17000 × (1.0 + 0.6) = 27200, Z2 = 17000 × 0.8 = 13600, and the total is 40800.
        Dim g As C1FlexGrid = GetData(frm, 2)
        Assert.Equal({"Z1", "Z2"}, Column(g, "EntityID", 2))
        Assert.Equal(27200.0, CDbl(Cell(g, 2, "EquityBrokearge")))
        Assert.Equal(13600.0, CDbl(Cell(g, 3, "EquityBrokearge")))
        Assert.Equal("Totals", Cell(g, 1, "EntityID"))
        Assert.Equal(40800.0, CDbl(Cell(g, 1, "EquityBrokearge")))
        Assert.Equal(" Total Records :2", Status(frm))
    End Sub

    <Fact>
    Public Sub DrillDownAndBackWalkTheHierarchyAndAnEmptyLevelClearsTheGrid()
        Dim frm As frmSalesMisReport = MisReport("mnuBaseReport_Click", Function() g_ofrmSalesMisReport)
        Dim g As C1FlexGrid = GetData(frm, 2)
        ' Double-clicking Z1 drills down to R1 and R2, whose Totals row is again 27200.
        DoubleClickRow(g, 2)
        Assert.True(Ui.WaitFor(Function() Column(g, "EntityID", 2).SequenceEqual({"R1", "R2"})))
        Assert.Equal(27200.0, CDbl(Cell(g, 1, "EquityBrokearge")))
        ' Row 2 is now R1, and drilling into it reaches a level with no data, which leaves only
        ' the fixed rows.
        DoubleClickRow(g, 2)
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = g.Rows.Fixed))
        ' The server's message for the empty level disables the form until it is closed, as a user must before Back.
        Assert.True(Ui.WaitFor(Function() Ui.Shown.Any(Function(s) s.StartsWith("Unable to Process GetBrokData")) AndAlso frm.Enabled))
        ' Back goes up one level per click: R level, then Z level, then at the root it only shows
        ' a message.
        Ui.Run(Sub() CallPrivate(frm, "btnBack_Click", Nothing, EventArgs.Empty))
        Assert.True(Ui.WaitFor(Function() Column(g, "EntityID", 2).SequenceEqual({"R1", "R2"})))
        Ui.Run(Sub() CallPrivate(frm, "btnBack_Click", Nothing, EventArgs.Empty))
        Assert.True(Ui.WaitFor(Function() Column(g, "EntityID", 2).SequenceEqual({"Z1", "Z2"})))
        Ui.Run(Sub() CallPrivate(frm, "btnBack_Click", Nothing, EventArgs.Empty))
        Assert.Contains("You are at root", Ui.Shown)
    End Sub

    ''' <summary>Expanding a zone lists its relationship managers; a search for R3 opens South Zone down to it.</summary>
    <Fact>
    Public Sub TreeExpandsBelowAZoneAndSearchOpensThePath()
        Dim frm As frmSalesMisReport = MisReport("mnuBaseReport_Click", Function() g_ofrmSalesMisReport)
        Dim tv As TreeView = Ctl(Of TreeView)(frm, "TreeView1")
        ' Returns the names of the nodes under a zone, read on the UI thread. Zones are looked up
        ' by node name.
        Dim children As Func(Of String, String()) = Function(s) Ui.Get(Function() tv.Nodes(0).Nodes(s).Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray)
        Ui.Run(Sub() tv.Nodes(0).Nodes("Z1").Expand())
        ' Sorted because the order of the child nodes is not checked.
        Assert.Equal({"R1", "R2"}, children("Z1").OrderBy(Function(s) s))
        Ui.Run(Sub()
                   Ctl(Of Control)(frm, "xtbSearch").Text = "R3"
                   CallPrivate(frm, "btnSearch_Click", Nothing, EventArgs.Empty)
               End Sub)
        ' The search loads Z2 down to R3, so R3 is its only child.
        Assert.Equal({"R3"}, children("Z2"))
    End Sub

    <Fact>
    Public Sub ExchangeWiseBaseReportNeedsAnExchangeAndNetsRefunds()
        Dim frm As frmSalesMisReport = MisReport("mnuExchWiseBaseReport_Click", Function() g_ofrmExchWiseBaseReport)
        Dim cmb As ComboBox = Ctl(Of ComboBox)(frm, "cmbExch")
        ' The test waits for the four exchange entries before asking for data without an exchange.
        Assert.True(Ui.WaitFor(Function() cmb.Items.Count = 4))
        Dim g As C1FlexGrid = Grid(frm, "cfgbrokearge")
        Ui.Run(Sub() SelectRootAndRange(frm))
        Assert.Contains("Please Select the Exchange", Ui.Shown)
        ' With NSE selected, row 2 is Z1's NSE share: 12000 × 1.6 = 19200.
        Ui.Run(Sub() cmb.SelectedItem = "NSE")
        g = GetData(frm, 2)
        Assert.Equal("NSE", Cell(g, 2, "Exch"))
        Assert.Equal(19200.0, CDbl(Cell(g, 2, "EquityBrokearge")))
        Assert.Equal(16800.0, CDbl(Cell(g, 2, "EquityNet")))
    End Sub

    <Fact>
    Public Sub RMPerformanceListsEveryRelationshipManagerBelow()
        Dim frm As frmSalesMisReport = MisReport("mnuRMPerformance_Click", Function() g_ofrmRMPerf)
        ' One row per relationship manager below a totals row. R1's equity brokerage is the 12000
        ' + 5000 from the seed at a factor of 1.0.
        Dim g As C1FlexGrid = GetData(frm, 3)
        Assert.Equal({"R1", "R2", "R3"}, Column(g, "EntityID", 2))
        Assert.Equal(17000.0, CDbl(Cell(g, 2, "EquityBrokearge")))
    End Sub

    <Fact>
    Public Sub EntityWiseTrackerShowsTheDesignationsEntities()
        Ui.Run(Sub() CallPrivate(g_objMDIMain, "mnuEntityWiseRT_Click", Nothing, EventArgs.Empty))
        Dim frm As frmEntityWiseRevenueTracker = Ui.Get(Function() g_ofrmEntityWiseRevenueTracker)
        Dim cmb As ComboBox = Ctl(Of ComboBox)(frm, "cmbDesignation")
        ' The test waits for all three designations before clearing the selection to trigger the
        ' check.
        Assert.True(Ui.WaitFor(Function() cmb.Items.Count = 3))
        Ui.Run(Sub()
                   cmb.SelectedIndex = -1
                   Ctl(Of Button)(frm, "btnGetData").PerformClick()
               End Sub)
        Assert.Contains("Please Select AtLeast One Designation", Ui.Shown)
        Ui.Run(Sub()
                   ' Index 2 is the designation whose entities are R1 to R3, giving header, Totals
                   ' and three rows. R1 = 17000 + 9000 = 26000, and the total is 26000 × 2.4 =
                   ' 62400.
                   cmb.SelectedIndex = 2
                   SetRange(frm, Today.AddDays(-7), Today)
                   Ctl(Of Button)(frm, "btnGetData").PerformClick()
               End Sub)
        Dim g As C1FlexGrid = Grid(frm, "cfgbrokearge")
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = 5))
        Assert.Equal({"R1", "R2", "R3"}, Column(g, "EntityID", 2))
        Assert.Equal(26000.0, CDbl(Cell(g, 2, "Brokearge")))
        Assert.Equal(62400.0, CDbl(Cell(g, 1, "Brokearge")))
    End Sub

    <Fact>
    Public Sub DateWiseTrackerOpensFromTheReportsContextMenuWithItsPeriod()
        Dim frm As frmSalesMisReport = MisReport("mnuBaseReport_Click", Function() g_ofrmSalesMisReport)
        Dim g As C1FlexGrid = GetData(frm, 2)
        Ui.Run(Sub()
                   ' Sets the private current row to 2 (Z1), as a right-click would, before the
                   ' context menu opens the date-wise tracker for that row.
                   frm.GetType.GetField("m_iCurrRow", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, 2)
                   CallPrivate(frm, "cmnuDateWiseRT_Click", Nothing, EventArgs.Empty)
               End Sub)
        Dim g2 As C1FlexGrid = Ui.Get(Function() Grid(g_ofrmDateWiseRevenueTracker, "cfgbrokearge"))
        ' Four rows: header, Totals, two days ago, then yesterday. Two days ago is 9000 × 1.6 =
        ' 14400, yesterday is 17000 × 1.6 = 27200, and the total is 41600.
        Assert.True(Ui.WaitFor(Function() g2.Rows.Count = 4))
        Assert.Equal(Today.AddDays(-2), CDate(Ui.Get(Function() g2.Rows(2)("TransactionDate"))))
        Assert.Equal(14400.0, CDbl(Cell(g2, 2, "Brokearge")))
        Assert.Equal(27200.0, CDbl(Cell(g2, 3, "Brokearge")))
        Assert.Equal(41600.0, CDbl(Cell(g2, 1, "Brokearge")))
    End Sub

    <Fact>
    Public Sub FormChecksStopARequestWithTheirMessage()
        Dim frm As frmSalesMisReport = MisReport("mnuBaseReport_Click", Function() g_ofrmSalesMisReport)
        ' No tree node is selected yet, so Get Data stops at the node check.
        Ui.Run(Sub() Ctl(Of Button)(frm, "btnGetData").PerformClick())
        Assert.Contains("Please Select The Node First", Ui.Shown)
        Ui.Run(Sub()
                   Dim tv As TreeView = Ctl(Of TreeView)(frm, "TreeView1")
                   tv.SelectedNode = tv.Nodes(0)
                   For Each sOpt As String In {"radDateRange", "radMtoD", "RadYtoD"}
                       Ctl(Of RadioButton)(frm, sOpt).Checked = False
                   Next
                   Ctl(Of Button)(frm, "btnGetData").PerformClick()
               End Sub)
        Assert.Contains("Please Select AtLeast One Option", Ui.Shown)
        ' A From date after the To date gives the wrong-date message.
        Ui.Run(Sub() SelectRootAndRange(frm, Today, Today.AddDays(-3)))
        Assert.Contains("Wrong Date Selection", Ui.Shown)
        ' The date-wise tracker refuses to search with an empty entity box.
        Ui.Run(Sub() CallPrivate(g_objMDIMain, "mnuDateWiseRT_Click", Nothing, EventArgs.Empty))
        Ui.Run(Sub()
                   Ctl(Of Control)(g_ofrmDateWiseRevenueTracker, "xtbSearch").Text = ""
                   Ctl(Of Button)(g_ofrmDateWiseRevenueTracker, "btnGetData").PerformClick()
               End Sub)
        Assert.Contains("Please Enter Entity Id For Search", Ui.Shown)
        ' Enter in the entity box asks for the typed entity.
        Ui.Run(Sub()
                   Ctl(Of Control)(g_ofrmDateWiseRevenueTracker, "xtbSearch").Text = "Z2"
                   CallPrivate(g_ofrmDateWiseRevenueTracker, "xtbSearch_KeyDown", Nothing, New KeyEventArgs(Keys.Enter))
               End Sub)
        Assert.True(Ui.WaitFor(Function() Grid(g_ofrmDateWiseRevenueTracker, "cfgbrokearge").Rows.Count > 2))
    End Sub

    <Fact>
    Public Sub PeriodsRunFromTheMonthOrTheFinancialYearStartAndARangeMayBeOneDay()
        Dim frm As frmSalesMisReport = MisReport("mnuBaseReport_Click", Function() g_ofrmSalesMisReport)
        Dim dt As Func(Of String, Date) = Function(s) CDate(Ui.Get(Function() frm.GetType.GetField(s, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
        ' The financial year starts on the first day of month 4. From January to March that is in
        ' the previous calendar year.
        Dim dtYearStart As New Date(If(Now.Month < 4, Now.Year - 1, Now.Year), 4, 1)
        Ui.Run(Sub() Ctl(Of RadioButton)(frm, "RadYtoD").Checked = True)
        Assert.Equal(dtYearStart, dt("m_dtFrom"))
        Ui.Run(Sub() Ctl(Of RadioButton)(frm, "radMtoD").Checked = True)
        Assert.Equal(New Date(Now.Year, Now.Month, 1), dt("m_dtFrom"))
        ' To date is the current time, so it must fall within a minute of Now.
        Assert.True((Now - dt("m_dtTo")).TotalMinutes < 1)
        ' Calls the form's private date check through reflection. A one-day range is valid, and a
        ' To date before the From date is not.
        Dim valid As Func(Of Object, Boolean) = Function(f) CBool(f.GetType.GetMethod("ISdateValid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing))
        Ui.Run(Sub() SetRange(frm, Today, Today))
        Assert.True(Ui.Get(Function() valid(frm)))
        Ui.Run(Sub() CallPrivate(g_objMDIMain, "mnuEntityWiseRT_Click", Nothing, EventArgs.Empty))
        Ui.Run(Sub() Ctl(Of RadioButton)(g_ofrmEntityWiseRevenueTracker, "RadYtoD").Checked = True)
        Assert.Equal(dtYearStart, CDate(Ui.Get(Function() g_ofrmEntityWiseRevenueTracker.GetType.GetField("m_dtFrom", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g_ofrmEntityWiseRevenueTracker))))
        Ui.Run(Sub() SetRange(g_ofrmEntityWiseRevenueTracker, Today, Today))
        Assert.True(Ui.Get(Function() valid(g_ofrmEntityWiseRevenueTracker)))
        Ui.Run(Sub() SetRange(g_ofrmEntityWiseRevenueTracker, Today, Today.AddDays(-1)))
        Assert.False(Ui.Get(Function() valid(g_ofrmEntityWiseRevenueTracker)))
    End Sub

#Region "Driving the client"

    ''' <summary>Opens a list from its menu and waits for its grid to hold iRows rows (header included).</summary>
    Private Function Open(ByVal sMenu As String, ByVal frm As Func(Of Form), ByVal sGrid As String, ByVal iRows As Integer) As C1FlexGrid
        ' Runs the menu handler on the UI thread, then fetches the form through the accessor,
        ' which is read only after the handler has run.
        Ui.Run(Sub() CallPrivate(g_objMDIMain, sMenu, Nothing, EventArgs.Empty))
        Dim g As C1FlexGrid = Ui.Get(Function() Grid(frm(), sGrid))
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = iRows))
        Return g
    End Function

    ''' <summary>Opens a history form from its menu and waits for the first date's client codes and their rows.</summary>
    Private Function History(ByVal sMenu As String, ByVal frm As Func(Of frmLimitHistory)) As frmLimitHistory
        Ui.Run(Sub() CallPrivate(g_objMDIMain, sMenu, Nothing, EventArgs.Empty))
        Dim f As frmLimitHistory = Ui.Get(frm)
        Dim cmbDates As ComboBox = Ctl(Of ComboBox)(f, "cmbHistoryDates")
        ' Exactly two history dates must load, together with at least one client code. The default
        ' date must be the newest one, two days ago.
        Assert.True(Ui.WaitFor(Function() cmbDates.Items.Count = 2 AndAlso Ctl(Of ComboBox)(f, "cmbClientCode").Items.Count > 0))
        Assert.Equal(Today.AddDays(-2).ToString("dd-MMM-yyyy"), Ui.Get(Function() cmbDates.Text))
        Ui.Run(Sub() CallPrivate(f, "btnSearch_Click", Nothing, EventArgs.Empty))
        Assert.True(Ui.WaitFor(Function() Grid(f, "cfgLimitHistory").Rows.Count > 1))
        Return f
    End Function

    ''' <summary>Opens a revenue report from its menu (a fresh form) and waits for its entity tree.</summary>
    Private Function MisReport(ByVal sMenu As String, ByVal frm As Func(Of frmSalesMisReport)) As frmSalesMisReport
        Ui.Run(Sub()
                   ' Closes any open copy first, so each test starts without an earlier test's
                   ' drill-down or selections.
                   If frm() IsNot Nothing AndAlso Not frm().IsDisposed Then frm().Close()
                   CallPrivate(g_objMDIMain, sMenu, Nothing, EventArgs.Empty)
               End Sub)
        Dim f As frmSalesMisReport = Ui.Get(frm)
        ' The tree is ready once it shows its single Head Office root node.
        Assert.True(Ui.WaitFor(Function() Ctl(Of TreeView)(f, "TreeView1").Nodes.Count = 1))
        Assert.Equal("Head Office(HO)", Ui.Get(Function() Ctl(Of TreeView)(f, "TreeView1").Nodes(0).Text))
        Return f
    End Function

    ''' <summary>Get Data for the root over the last week; waits for iRows data rows.</summary>
    Private Function GetData(ByVal frm As frmSalesMisReport, ByVal iRows As Integer) As C1FlexGrid
        Dim g As C1FlexGrid = Grid(frm, "cfgbrokearge")
        Ui.Run(Sub() SelectRootAndRange(frm))
        ' 2 + iRows counts the header and the Totals row.
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = 2 + iRows))
        Return g
    End Function

    Private Sub SelectRootAndRange(ByVal frm As frmSalesMisReport, Optional ByVal dtFrom As Date = Nothing, Optional ByVal dtTo As Date = Nothing)
        Dim tv As TreeView = Ctl(Of TreeView)(frm, "TreeView1")
        tv.SelectedNode = tv.Nodes(0)
        ' A Date argument left at Nothing holds MinValue. Either default therefore means the last
        ' seven days up to today.
        SetRange(frm, If(dtFrom = Nothing, Today.AddDays(-7), dtFrom), If(dtTo = Nothing, Today, dtTo))
        Ctl(Of Button)(frm, "btnGetData").PerformClick()
    End Sub

    Private Sub SetRange(ByVal frm As Form, ByVal dtFrom As Date, ByVal dtTo As Date)
        ' The range option is checked before both pickers are set.
        Ctl(Of RadioButton)(frm, "radDateRange").Checked = True
        Ctl(Of DateTimePicker)(frm, "dtpFrom").Value = dtFrom
        Ctl(Of DateTimePicker)(frm, "dtpTO").Value = dtTo
    End Sub

    ''' <summary>
    ''' A double-click on the row's first cell as the grid's view receives it (down, up, down,
    ''' double-click, up); no cell editor may open to take the second click.
    ''' </summary>
    Private Sub DoubleClickRow(ByVal g As C1FlexGrid, ByVal iRow As Integer)
        ' The grid's first child control is the DataGridView that receives the mouse input.
        Dim view As DataGridView = CType(g.Controls(0), DataGridView)
        Ui.Run(Sub()
                   Dim rc As Drawing.Rectangle = view.GetCellDisplayRectangle(0, iRow, False)
                   ' The first pass is a single click: down, then up. The second pass is down,
                   ' double-click, then up. The assert fails if an editor opened on a mouse-down
                   ' and would take the next click.
                   For Each iClicks As Integer In {1, 2}
                       Dim e As New MouseEventArgs(MouseButtons.Left, iClicks, rc.X + 5, rc.Y + 5, 0)
                       CallPrivate(view, "OnMouseDown", e)
                       Assert.False(view.IsCurrentCellInEditMode)
                       If iClicks = 2 Then CallPrivate(view, "OnDoubleClick", EventArgs.Empty)
                       CallPrivate(view, "OnMouseUp", e)
                   Next
               End Sub)
    End Sub

    Private Shared Function Ctl(Of T)(ByVal frm As Object, ByVal sName As String) As T
        ' Finds the member by name and casts it to T. A wrong name or type fails here.
        Return CType(Member(frm, sName), T)
    End Function

    Private Shared Function Grid(ByVal frm As Object, ByVal sName As String) As C1FlexGrid
        Return Ctl(Of C1FlexGrid)(frm, sName)
    End Function

    Private Shared Function Cell(ByVal g As C1FlexGrid, ByVal iRow As Integer, ByVal sCol As String) As String
        ' Read on the UI thread. Convert.ToString turns Nothing or DBNull into an empty string.
        Return Ui.Get(Function() Convert.ToString(g.Rows(iRow)(sCol)))
    End Function

    ''' <summary>A column's cells below the fixed rows (or from iFrom).</summary>
    Private Shared Function Column(ByVal g As C1FlexGrid, ByVal sCol As String, Optional ByVal iFrom As Integer = 1) As String()
        ' Math.Max makes a grid shorter than iFrom give an empty array instead of a negative
        ' count.
        Return Ui.Get(Function() Enumerable.Range(iFrom, Math.Max(0, g.Rows.Count - iFrom)).Select(Function(r) Convert.ToString(g.Rows(r)(sCol))).ToArray)
    End Function

    Private Shared Function Status(ByVal frm As Form) As String
        ' The text of the form's total-records status item.
        Return Ui.Get(Function() Ctl(Of ToolStripItem)(frm, "tlpTotalRecords").Text)
    End Function

#End Region
End Class
