Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports ClientServer
Imports LimitStructure.mdlStructureServer
Imports Xunit
Imports Xunit.Abstractions
Imports Xunit.Sdk
Imports xLimitStation

''' <summary>
''' The session jobs from the client's start: the client's own forms and requests (on a UI thread,
''' in this process) against the SQL Server and Limit server stand-ins (processes). Run under
''' xvfb-run with MONO_IOMAP=all, from the test's output folder.
''' </summary>
<TestCaseOrderer("ServerTests.FirstRunFirst", "ServerTests")>
Public Class SessionJobTests
    Implements IClassFixture(Of StandIns)

    ''' <summary>
    ''' xUnit gives every test in the class this one fixture, so server state such as who is logged
    ''' in and changed passwords carries from one test into the next. The test order set by
    ''' FirstRunFirst therefore matters.
    ''' </summary>
    Private ReadOnly m_f As StandIns
    ''' <summary>
    ''' The config file is written here, and the first-run test checks for the downloaded colour and
    ''' logo files in this folder, the folder of the running test executable.
    ''' </summary>
    Private ReadOnly m_sDir As String = Application.StartupPath

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so the config is rewritten before
    ''' every test with the loopback address and the port the fixture found.
    ''' </summary>
    Public Sub New(ByVal f As StandIns)
        m_f = f
        Dim o As New ClassLibrary.clsPersistValues(Path.Combine(m_sDir, "ServerConfLimit.cfg"))
        o.WriteValue("IP", "127.0.0.1") : o.WriteValue("PIP", "127.0.0.1") : o.WriteValue("PORT", f.LimitPort.ToString)
        o.SaveToFile()
    End Sub

    <Fact>
    Public Sub FirstRunTakesColoursAndLogosFromTheServerThenShowsLogin()
        ' Deleting these files first means that finding them afterwards shows they were fetched
        ' from the server during this run.
        For Each s As String In {"ColorDef.dat", "BrokerLogo.jpg", "BrokerLogoSmall.jpg"}
            File.Delete(Path.Combine(m_sDir, s))
        Next
        ' LogOff returns at once when the client isn't connected, so this call does nothing the
        ' first time.
        LogOff()
        ' The splash screen is created on the UI thread so that it, and every form it leads to,
        ' lives on that thread's message loop.
        Ui.Run(Sub() Call New frmSplashScreen().Show())

        ' WaitFor polls on the UI thread every 100 ms, for up to 15 s, until the main window and
        ' the login form are both visible.
        Assert.True(Ui.WaitFor(Function() g_objMDIMain IsNot Nothing AndAlso g_objMDIMain.Visible AndAlso g_objfrmLogin IsNot Nothing AndAlso g_objfrmLogin.Visible))
        Assert.True(File.Exists(Path.Combine(m_sDir, "ColorDef.dat")))
        Assert.Equal("Limit", gblParam.ShortName)
        ' This climbs five folders from the output folder to the project root, the same root
        ' StandIns resolves, and then goes into the server's Logos folder.
        Dim sLogos As String = Path.Combine(m_sDir, "../../../../../stubs/LimitServer/Logos")
        Assert.Equal(File.ReadAllBytes(Path.Combine(sLogos, "BrokerLogo.jpg")), File.ReadAllBytes(Path.Combine(m_sDir, "BrokerLogo.jpg")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(sLogos, "BrokerLogoSmall.jpg")), File.ReadAllBytes(Path.Combine(m_sDir, "BrokerLogoSmall.jpg")))
    End Sub

    <Fact>
    Public Sub LoginShowsTheMenusOfTheUsersRights()
        Login("BR01", "branch123")
        ' The menus are cleared before each login, so the first menu appearing marks the login
        ' reply. The other menus are then read once with Get, on the assumption that the same
        ' reply set them.
        Assert.True(Ui.WaitFor(Menu("mnuLimit")))
        Assert.True(Ui.Get(Menu("mnuLimit_New")))
        Assert.True(Ui.Get(Menu("mnuChangePassword")))
        Assert.False(Ui.Get(Menu("mnuLimit_Approve")))
        Assert.False(Ui.Get(Menu("mnuUserIDWiseLimit")))

        ' Login logs off and clears the menus again, so mnuLimit_New being absent afterwards shows
        ' that BR01's rights did not carry over.
        Login("HO01", "ho123")
        Assert.True(Ui.WaitFor(Menu("mnuLimit_Approve")))
        Assert.True(Ui.Get(Menu("mnuUserIDWiseLimit")))
        Assert.False(Ui.Get(Menu("mnuLimit_New")))
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsTheServersMessageAndKeepsTheLoginForm()
        Login("BR01", "wrong1")
        ' Ui.Shown holds the texts of the message boxes the Ui timer closed. List.Contains needs
        ' an exact text match.
        Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Invalid Password")))
        Assert.True(Ui.Get(Function() g_objfrmLogin.Visible))
        ' Login cleared the menus before sending the request, so the menu stays hidden only
        ' because no rights arrived.
        Assert.False(Ui.Get(Menu("mnuLimit")))
    End Sub

    <Fact>
    Public Sub LoggedInIDIsRefusedElsewhereUntilItLogsOff()
        ' BR02 is logged in by no other test, so only this test's sessions affect whether the
        ' server refuses it.
        Login("BR02", "branch123")
        Assert.True(Ui.WaitFor(Menu("mnuLimit")))

        ' RawLogin opens a separate connection, so the server sees this as a second login while
        ' the client is still connected.
        Dim refused As LoginResponse = RawLogin("BR02", "branch123")
        Assert.False(refused.Success)
        Assert.Equal("Client Already Logged in", refused.Message)

        LogOff()
        ' The server prints the ID followed by "] log off". Waiting for that line ensures the
        ' server has handled the log-off before the next login is tried.
        Assert.True(Ui.WaitFor(Function() m_f.ServerLog.Contains("BR02] log off")))
        Assert.True(RawLogin("BR02", "branch123").Success)
    End Sub

    <Fact>
    Public Sub ChangePasswordRuleStopsAShortPasswordBeforeTheServer()
        Login("BR01", "branch123")
        Assert.True(Ui.WaitFor(Menu("mnuChangePassword")))
        ' "abc1" has 4 characters, below the 8-character minimum in the rule's message.
        ChangePassword("branch123", "abc1")
        Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Password should be minimum 8 and maximum 12 character long")))
        ' The pause gives the server time to log a change-password request if one had been sent,
        ' so the line being absent means something.
        Thread.Sleep(500)
        Assert.DoesNotContain("BR01] change password", m_f.ServerLog)
    End Sub

    ''' <summary>The Revenue Tracker login (West Zone's manager) gets its tree and the Base Report rows of its managers.</summary>
    <Fact>
    Public Sub BaseReportOfTheZoneLoginListsItsRelationshipManagers()
        ' zm123 still works here because ordering by name runs this test before
        ' ChangePasswordShows…, which changes Z1's password to limit2024.
        Login("Z1", "zm123")
        Assert.True(Ui.WaitFor(Menu("mnuBaseReport")))
        ' The menu handler is called by reflection, which stands in for a click. The handler sets
        ' g_ofrmSalesMisReport, which is read on the next line.
        Ui.Run(Sub() CallPrivate(g_objMDIMain, "mnuBaseReport_Click", Nothing, EventArgs.Empty))
        Dim frm As frmSalesMisReport = Ui.Get(Function() g_ofrmSalesMisReport)
        Dim tv As TreeView = CType(Member(frm, "TreeView1"), TreeView)
        ' Z1's tree is expected to have one root node with two child nodes.
        Assert.True(Ui.WaitFor(Function() tv.Nodes.Count = 1 AndAlso tv.Nodes(0).Nodes.Count = 2))
        Assert.Equal("West Zone(Z1)", Ui.Get(Function() tv.Nodes(0).Text))
        Ui.Run(Sub()
                   tv.SelectedNode = tv.Nodes(0)
                   CType(Member(frm, "radDateRange"), RadioButton).Checked = True
                   CType(Member(frm, "dtpFrom"), DateTimePicker).Value = Today.AddDays(-7)
                   CType(Member(frm, "btnGetData"), Button).PerformClick()
               End Sub)
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = CType(Member(frm, "cfgbrokearge"), C1.Win.C1FlexGrid.C1FlexGrid)
        ' The grid must have four rows, with EntityID R1 at row 2 and R2 at row 3. SequenceEqual
        ' also checks that order.
        Assert.True(Ui.WaitFor(Function() g.Rows.Count = 4 AndAlso {2, 3}.Select(Function(r) CStr(g.Rows(r)("EntityID"))).SequenceEqual({"R1", "R2"})))
    End Sub

    <Fact>
    Public Sub ChangePasswordShowsTheServersAnswerAndTheNewPasswordLogsIn()
        Login("Z1", "zm123")
        Assert.True(Ui.WaitFor(Menu("mnuChangePassword")))
        ' The wrong old password comes first, so the server's refusal is seen before the real
        ' change succeeds.
        ChangePassword("wrong1", "limit2024")
        Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Old password is wrong")))
        ChangePassword("zm123", "limit2024")
        Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Password changed successfully")))

        ' Logging in with the new password shows that the server stored it. No test ordered after
        ' this one logs in as Z1.
        Login("Z1", "limit2024")
        Assert.True(Ui.WaitFor(Menu("RevenueTrackerToolStripMenuItem")))
    End Sub

    <Fact>
    Public Sub ReconnectLogsInAgainAndGetsTheRightsAgain()
        Login("BR01", "branch123")
        Assert.True(Ui.WaitFor(Menu("mnuLimit")))
        ' The menus are cleared before the reconnect, so their return can only come from the
        ' rights sent after the new login.
        Ui.Run(Sub()
                   g_objMDIMain.EnableDisableMenu(New ArrayList)
                   CallPrivate(g_objMDIMain, "mnuMain_ReconnectToServer_Click", Nothing, EventArgs.Empty)
               End Sub)
        Assert.True(Ui.WaitFor(Menu("mnuLimit")))
    End Sub

    <Fact>
    Public Sub HOMessageTypedAtTheServerShowsInTheNotifier()
        Login("BR01", "branch123")
        Assert.True(Ui.WaitFor(Menu("mnuLimit")))
        ' A line typed into the server's console is expected to reach the client, where it appears
        ' in a PopupForm whose first control holds the text.
        m_f.Type("Markets close at 1 pm today")
        Assert.True(Ui.WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(
            Function(f) f.GetType().Name = "PopupForm" AndAlso f.Controls(0).Text.Trim = "Markets close at 1 pm today")))
    End Sub

#Region "Driving the client"

    ''' <summary>
    ''' This returns an unevaluated check, so WaitFor and Get can run it on the UI thread on each
    ''' poll. Member finds the menu item as a property by reflection.
    ''' </summary>
    Private Function Menu(ByVal sName As String) As Func(Of Boolean)
        Return Function() CType(Member(g_objMDIMain, sName), ToolStripItem).Available
    End Function

    ''' <summary>The client's log-off request, then the connection closed, as Exit does before the program ends.</summary>
    Private Sub LogOff()
        Ui.Run(Sub()
                   ' Returning when not connected lets LogOff run safely before the client ever
                   ' connects, and twice in a row.
                   If Not g_objclient.IsConnected Then Return
                   ' RequestLogOff is found on the xLimitStation.mdlRequests module type.
                   ' CallPrivate is given a Type, so it invokes the method with no target.
                   CallPrivate(GetType(frmMDIClient).Assembly.GetType("xLimitStation.mdlRequests"), "RequestLogOff")
                   g_objclient.Disconnect("test")
               End Sub)
    End Sub

    ''' <summary>Logs off and shows the login form on a main window whose menus show no rights, then logs in through the form.</summary>
    Private Sub Login(ByVal sID As String, ByVal sPwd As String)
        ' When the test runs without the first-run test before it, this starts the client the same
        ' way that test does.
        If Ui.Get(Function() g_objMDIMain Is Nothing) Then FirstRunTakesColoursAndLogosFromTheServerThenShowsLogin()
        LogOff()
        Ui.Run(Sub()
                   ' An empty list hides every rights menu, so menus seen after this login come
                   ' only from its reply.
                   g_objMDIMain.EnableDisableMenu(New ArrayList)
                   CallPrivate(g_objMDIMain, "ShowLoginForm")
                   CType(Member(g_objfrmLogin, "xtbLogin"), Control).Text = sID
                   CType(Member(g_objfrmLogin, "xtbPassword"), Control).Text = sPwd
                   CType(Member(g_objfrmLogin, "optLAN"), RadioButton).Checked = True
                   CallPrivate(g_objfrmLogin, "btnLogin_Click", Nothing, EventArgs.Empty)
               End Sub)
    End Sub

    ''' <summary>
    ''' The new password also goes into the confirm box, so the only check left to fail is the one
    ''' under test.
    ''' </summary>
    Private Sub ChangePassword(ByVal sOld As String, ByVal sNew As String)
        Ui.Run(Sub()
                   CallPrivate(g_objMDIMain, "mnuChangePassword_Click", Nothing, EventArgs.Empty)
                   CType(Member(g_ofrmChangePassword, "xtbOldPwd"), Control).Text = sOld
                   CType(Member(g_ofrmChangePassword, "xtbNewPwd"), Control).Text = sNew
                   CType(Member(g_ofrmChangePassword, "xtbConfirmPwd"), Control).Text = sNew
                   CallPrivate(g_ofrmChangePassword, "btnDone_Click", Nothing, EventArgs.Empty)
               End Sub)
    End Sub

    ''' <summary>A second client's login through lib/ClientServer's clsClient, decoded with LimitStructure.</summary>
    Private Function RawLogin(ByVal sID As String, ByVal sPwd As String) As LoginResponse
        Dim c As New clsClient
        ' Arriving chunks build up here until a whole message is present, because one chunk may
        ' hold part of a message or several messages.
        Dim pending() As Byte = New Byte() {}
        Dim resp As LoginResponse = Nothing
        Dim got As New ManualResetEvent(False)
        AddHandler c.SocketDataArrival, Sub(b)
                                            ' The handler may run on a socket thread, so the
                                            ' buffer and the result are guarded by one lock.
                                            SyncLock got
                                                pending = LimitStructure.mdlCommon.AddUp(pending, b)
                                                ' The loop runs while the buffer holds the 4-byte
                                                ' header plus the length that header declares. For
                                                ' example, with 50 bytes buffered and MsgCompLen 60,
                                                ' the loop waits for 64 bytes.
                                                Do While pending.Length >= 4 AndAlso pending.Length >= 4 + GetCompHdr(pending).MsgCompLen
                                                    Dim msg() As Byte = GetBytes2Process(pending, GetCompHdr(pending), eOSBit.x86)
                                                    ' Only login replies are decoded. Any other message
                                                    ' code is passed over.
                                                    If GetMsgHdr(msg).MsgCd = MessageCodes.Login Then
                                                        ' The first four bytes of the message are skipped
                                                        ' before the rest is decoded as a LoginResponse.
                                                        resp = CType(LimitStructure.mdlCommon.Bytes2Struct(msg.Skip(4).ToArray, GetType(LoginResponse)), LoginResponse)
                                                        got.Set()
                                                    End If
                                                Loop
                                            End SyncLock
                                        End Sub
        Assert.True(c.Connect("127.0.0.1", m_f.LimitPort, True, False, True, True))
        ' The password is sent as its MD5 hash. The machine identifiers are sent empty.
        Dim req As New LoginRequest With {.UserID = sID, .Password = ClassLibrary.mdlCommon.GetMD5Hash(sPwd), .LocalIP = "127.0.0.1",
                                          .HDSerialNumber = "", .MACAddress = "", .MachineID = ""}
        c.Send(GetBytes2Send(req, MessageCodes.Login, eOSBit.x86))
        ' The test fails if no login reply arrives within 10 s.
        Assert.True(got.WaitOne(10000))
        c.Disconnect("test")
        Return resp
    End Function

#End Region
End Class

''' <summary>Runs the first-run test first (it starts the client as the program does); the rest by name.</summary>
Public Class FirstRunFirst
    Implements ITestCaseOrderer
    Public Function OrderTestCases(Of TTestCase As ITestCase)(ByVal testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        ' A method whose name starts with "FirstRun" gets the empty string as its key, which sorts
        ' before every other name. The remaining tests sort by name.
        Return testCases.OrderBy(Function(t) If(t.TestMethod.Method.Name.StartsWith("FirstRun"), "", t.TestMethod.Method.Name))
    End Function
End Class
