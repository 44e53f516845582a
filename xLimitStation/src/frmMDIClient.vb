' Serves as the MDI parent window of the limit station client. It opens each child form from the
' menus and toolbar, applies the user's menu rights, and runs the confirmed shutdown. Server
' responses arrive on other threads. Each public callback first calls itself again on the UI
' thread through Me.Invoke, and only then fills the shared global collections or updates controls.
' At load, numeric Tags are put on the menu items, and EnableDisableMenu later compares those Tags
' with a pipe-delimited rights string to show or hide each item. Closing the window is gated by
' m_bExit: FormClosing cancels until the user confirms exit, and the confirmed path then runs
' ApplicationClose.
Imports System.Threading
Imports LimitStructure
Imports ClassLibrary

Public Class frmMDIClient

    ''' <summary>
    ''' Exit gate read by FormClosing. It becomes True only after a Yes on the exit prompt, from the
    ''' menu or the toolbar, or when a caller sets ConfirmedExit.
    ''' </summary>
    Private m_bExit As Boolean
    ''' <summary>
    ''' Declared WithEvents so that its AboutUsclosed event can enable the About menu again once the
    ''' About window closes.
    ''' </summary>
    Public WithEvents oclsxUtil As New xAboutUs.clsUtilAboutUs
    ''' <summary>
    ''' Flags for FlashWindowEx. FLASHW_ALL is caption (1) Or tray (2), which is 3, so both the
    ''' title bar and the taskbar button flash.
    ''' </summary>
    Private Const FLASHW_CAPTION = 1
    Private Const FLASHW_TRAY = 2
    Private Const FLASHW_ALL = 3

    ''' <summary>
    ''' Lets other code mark the exit as already confirmed, so the next FormClosing is not cancelled
    ''' and no prompt appears.
    ''' </summary>
    Public WriteOnly Property ConfirmedExit() As Boolean
        Set(ByVal value As Boolean)
            m_bExit = value
        End Set
    End Property

    Private m_sTitle As String

    ''' <summary>
    ''' Holds the base caption apart from Me.Text. DisplayCounter adds progress text to Me.Text and
    ''' needs this untouched value to restore the caption.
    ''' </summary>
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal value As String)
            m_sTitle = value
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Each delegate below has the exact signature of one public method. That method uses it to
    ''' queue itself onto the UI thread with Me.Invoke.
    ''' </summary>
    Private Delegate Sub dgOnLoginResponse(ByVal stLoginResponse As LimitStructure.mdlStructureServer.LoginResponse)
    Private Delegate Sub dgShowActivity(ByVal sActivity As String)
    Private Delegate Sub dgOnLoginSuccess(ByVal stLoginResp As LimitStructure.mdlStructureServer.LoginResponse)
    ''' <summary>
    ''' Win32 import. The structure is passed ByRef, so the native function receives a pointer to
    ''' it.
    ''' </summary>
    Private Declare Function FlashWindowEx Lib "user32.dll" (ByRef pfwi As FLASHWINFO) As Integer
    'Write a copy of the FLASHWINFO opject/structure within your VB file
    Public Structure FLASHWINFO
        Dim cbSize As Integer
        Dim hwnd As IntPtr
        Dim dwFlags As Integer
        Dim uCount As Integer
        Dim dwTimeout As Integer
    End Structure

    Private Delegate Sub dg_EnableDisableMenu(ByVal alUseMnu As ArrayList)
    Private Delegate Sub dg_ShowHoMsg1(ByVal stMsg As LimitStructure.mdlStructureServer.stMessageAll)
    Public Delegate Sub dgChangeState(ByVal NewState As Boolean)
    Private Delegate Sub dgDispChqImg(ByVal arChqImg() As Byte)
    Private Delegate Sub dgCloseFormsOnLogOff()
    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Int32, ByVal sTypeOfData As String)
    Private Delegate Sub dgAddxtb(stxtbData As ArrayList)
    Private Delegate Sub dgLoginIDWiseLimit(stData As ArrayList)
    Private Delegate Sub dgAddColumName(stxtbData As ArrayList)
    Private Delegate Sub dgGetMenusBasedOnRights(ByVal iAppID As Integer)
    Private Delegate Sub dggetSubMenus1(ByVal oMenu As ToolStripItem, ByVal iAppID As Integer)
    Private Delegate Sub dgUpdLogoSmall()
    Private Delegate Sub dgLimitClosedClientsList(ByVal stData As ArrayList)
    Private Delegate Sub dgAddReason(ByVal stData As ArrayList)
    Private Delegate Sub dgDrawFilledCircle(ByRef picBox As PictureBox, ByVal Fillcolor As System.Drawing.Color, ByVal sText As String)

    ''' <summary>
    ''' Disposing the main window ends the message loop, so every other open form goes down with it.
    ''' </summary>
    Private Sub frmMDIClient_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        Try
            Application.Exit()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A close from the title bar or the system menu is cancelled until m_bExit is set. It is sent
    ''' through the Exit menu click instead, so the user sees the same confirmation, and a No leaves
    ''' the window open.
    ''' </summary>
    Private Sub frmMDIClient_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not m_bExit Then
                e.Cancel = True
                mnuLimit_Exit.PerformClick()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters here: mnuLimit is hidden and the Tags are assigned before any rights
    ''' response can reach EnableDisableMenu.
    ''' </summary>
    Private Sub frmMDIClient_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try


            mnsLIMIT.Renderer = New clsRenderer(True)
            ' Stays hidden until EnableDisableMenu runs. That method sets Visible from the rights
            ' string, so the menu appears only if the rights contain its tag.
            mnuLimit.Visible = False
            ' The Tags must exist before rights are applied. An item without a tag is treated as
            ' not permitted and is hidden.
            AssgnTags2Menus()

            Dim objLoginThread As Thread


            ' When the flag is False, the machine details are gathered and the login form is
            ' shown. Otherwise the connection-type comparison is taken before SetGlobalVariables
            ' runs and is passed to ConnectServer as its force-reconnect flag.
            If g_bRunningfromHawkeye = False Then
                SetGlobalVariables()
                ShowLoginForm()
            Else
                Dim bURLconnType As Boolean = (gblVar.ConnType <> GetConnType)
                SetGlobalVariables()
                ConnectServer(bURLconnType)
            End If

            ' ObtainMachineID matches the ParameterizedThreadStart shape, and Start() with no
            ' argument passes Nothing. IsBackground keeps this thread from holding the process
            ' open at exit.
            objLoginThread = New Thread(AddressOf ObtainMachineID)
            objLoginThread.IsBackground = True
            objLoginThread.Start()

            ' Hidden at load. The toolbar button tsbChangePassword still opens the same form.
            mnuChangePassword.Visible = False
            ' The small logo is optional and is loaded only when the file sits in the startup
            ' folder.
            If System.IO.File.Exists(Application.StartupPath & "\BrokerLogoSmall.jpg") Then
                picSmallLogo.Image = Image.FromFile(IO.Path.Combine(Application.StartupPath, "BrokerLogoSmall.jpg"))
            End If
            ' Hooks the MdiClient background painting, which needs the form's controls to already
            ' exist.
            ShowImg()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the global login form unless it is Nothing or disposed. It is shown as a TopMost MDI
    ''' child centered on screen.
    ''' </summary>
    Private Sub ShowLoginForm()
        Try
            'Show Login Form
            If g_objfrmLogin Is Nothing OrElse g_objfrmLogin.IsDisposed Then
                g_objfrmLogin = New frmClientLogin
            End If
            With g_objfrmLogin
                .MdiParent = Me
                .StartPosition = FormStartPosition.CenterScreen
                .TopMost = True
                .Name = "g_objFrmLogin"
            End With
            g_objfrmLogin.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The menu handlers below share one pattern. Create the global child form only when it is
    ''' Nothing or disposed, attach it to this window, set its title, show it, and disable the menu
    ''' item so it cannot open a second copy. This window does not enable these items again itself.
    ''' </summary>
    Private Sub mnuLimit_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLimit_New.Click
        Try
            If g_ofrmLimit Is Nothing OrElse g_ofrmLimit.IsDisposed Then g_ofrmLimit = New frmLimitStation
            g_ofrmLimit.MdiParent = Me
            ' Tells the shared frmLimitStation which view to present, here the new-request view.
            g_ofrmLimit.ReportView = eViewReportType.NewLimitRequest
            ' Goes through the global g_objMDIMain reference, so it changes the menu of the
            ' instance stored there.
            g_objMDIMain.mnuLimit_New.Enabled = False
            g_ofrmLimit.Title = "New Limit Request"
            g_ofrmLimit.Show()

        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub

    Private Sub mnuLimit_Approve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLimit_Approve.Click
        Try

            ' Unlike its siblings, this handler leaves its menu item enabled. Repeated clicks show
            ' the same form again.
            If g_ofrmLimitHO Is Nothing OrElse g_ofrmLimitHO.IsDisposed Then g_ofrmLimitHO = New frmLimitStationForHo
            g_ofrmLimitHO.MdiParent = Me
            g_ofrmLimitHO.Title = "Limit Approval "
            g_ofrmLimitHO.Show()

        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try

    End Sub

    Private Sub mnuViewAllLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewAllLimit.Click
        Try
            If g_ofrmViewAllLimit Is Nothing OrElse g_ofrmViewAllLimit.IsDisposed Then g_ofrmViewAllLimit = New frmViewAllLimit
            g_ofrmViewAllLimit.MdiParent = Me
            g_ofrmViewAllLimit.Title = "View All Limit Request "
            g_objMDIMain.mnuViewAllLimit.Enabled = False
            g_ofrmViewAllLimit.Show()

        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' This handler has no Try block, so an exception here leaves the handler and is not logged
    ''' through ErrorLog.
    ''' </summary>
    Private Sub mnuApproveLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuApproveLimit.Click

        If g_ofrmTBGrid Is Nothing OrElse g_ofrmTBGrid.IsDisposed Then g_ofrmTBGrid = New FrmTBGrid
        g_ofrmTBGrid.MdiParent = Me
        g_objMDIMain.mnuApproveLimit.Enabled = False
        g_ofrmTBGrid.Show()

    End Sub

    Private Sub mnuRequestAndApprove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRequestAndApprove.Click
        Try


            ' The title is set only when the form is newly created. A reused instance keeps
            ' whatever title it has.
            If g_ofrmReqApproveByHo Is Nothing OrElse g_ofrmReqApproveByHo.IsDisposed Then
                g_ofrmReqApproveByHo = New frmReqApproveByHo
                g_ofrmReqApproveByHo.Title = "Request and Approve"
            End If
            g_ofrmReqApproveByHo.MdiParent = Me
            g_objMDIMain.mnuRequestAndApprove.Enabled = False
            g_ofrmReqApproveByHo.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuLimitUpdationLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLimitUpdationLog.Click
        Try
            If g_ofrmLimitUpdationLog Is Nothing OrElse g_ofrmLimitUpdationLog.IsDisposed Then g_ofrmLimitUpdationLog = New frmLimitUpdationLog
            g_ofrmLimitUpdationLog.MdiParent = Me
            g_ofrmLimitUpdationLog.Title = " Limit Updation Log "
            g_objMDIMain.mnuLimitUpdationLog.Enabled = False
            g_ofrmLimitUpdationLog.Show()

        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub
    Private Sub mnuIndAppReq_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuIndAppReq.Click
        Try
            If g_ofrmIndLimitReq Is Nothing OrElse g_ofrmIndLimitReq.IsDisposed Then g_ofrmIndLimitReq = New frmIndLimitReq
            g_ofrmIndLimitReq.MdiParent = Me
            g_ofrmIndLimitReq.Title = "Individual Approved Limit Request "
            g_ofrmIndLimitReq.Show()
            mnuIndAppReq.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub
    Private Sub mnuUserIDWiseLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUserIDWiseLimit.Click
        Try
            If g_ofrmUserIDWiseLimit Is Nothing OrElse g_ofrmUserIDWiseLimit.IsDisposed Then g_ofrmUserIDWiseLimit = New frmUserIDWiseLimit
            g_ofrmUserIDWiseLimit.MdiParent = Me
            g_ofrmUserIDWiseLimit.Title = " User Id Wise Limit Amount "
            g_ofrmUserIDWiseLimit.Show()
            mnuUserIDWiseLimit.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub
    Private Sub mnuMappedIPAddress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMappedIPAddress.Click
        Try
            If g_ofrmMappedIPList Is Nothing OrElse g_ofrmMappedIPList.IsDisposed Then g_ofrmMappedIPList = New frmMappedIPList
            g_ofrmMappedIPList.MdiParent = Me
            g_ofrmMappedIPList.Title = " Mapped IP Addresses Details "
            g_ofrmMappedIPList.Show()
            mnuMappedIPAddress.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub
    Private Sub mnuClientCodeManagerMismatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClientCodeManagerMismatch.Click
        Try
            If g_ofrmDuplicateMappedIPDetails Is Nothing OrElse g_ofrmDuplicateMappedIPDetails.IsDisposed Then g_ofrmDuplicateMappedIPDetails = New frmDuplicateMappedIPDetails
            g_ofrmDuplicateMappedIPDetails.MdiParent = Me
            g_ofrmDuplicateMappedIPDetails.Title = "Client Code Manager Mismatch"
            g_ofrmDuplicateMappedIPDetails.Show()
            mnuClientCodeManagerMismatch.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub
    Private Sub mnuLimitRequestHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLimitRequestHistory.Click
        Try
            ' The same frmLimitHistory class is created with a different enum value in
            ' mnuLimitRequestHistoryNew_Click. Each value has its own global slot, so both views
            ' can be open at once.
            If g_ofrmLimitHistory Is Nothing OrElse g_ofrmLimitHistory.IsDisposed Then g_ofrmLimitHistory = New frmLimitHistory(eRepTypeHistory.History)
            g_ofrmLimitHistory.MdiParent = Me
            g_ofrmLimitHistory.Title = "Limit Requests History"
            g_ofrmLimitHistory.Show()
            mnuLimitRequestHistory.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub

    Private Sub mnuLimitRequestHistoryNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLimitRequestHistoryNew.Click
        Try
            If g_ofrmLimitHistoryBP Is Nothing OrElse g_ofrmLimitHistoryBP.IsDisposed Then g_ofrmLimitHistoryBP = New frmLimitHistory(eRepTypeHistory.HistoryBP)
            g_ofrmLimitHistoryBP.MdiParent = Me
            g_ofrmLimitHistoryBP.Title = "Limit Requests History New"
            g_ofrmLimitHistoryBP.Show()
            mnuLimitRequestHistoryNew.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub
    Private Sub mnuAllClientMarginLedger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllClientMarginLedger.Click
        Try
            If g_ofrmAllClientMarginLedger Is Nothing OrElse g_ofrmAllClientMarginLedger.IsDisposed Then g_ofrmAllClientMarginLedger = New frmAllClientMarginLedger
            g_ofrmAllClientMarginLedger.MdiParent = Me
            g_ofrmAllClientMarginLedger.Title = "ALL Client Margin Ledger "
            g_ofrmAllClientMarginLedger.Show()
            mnuAllClientMarginLedger.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Matches tsbChangePassword_Click. Both use the same global form and disable the same menu
    ''' item.
    ''' </summary>
    Private Sub mnuChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChangePassword.Click
        Try
            If g_ofrmChangePassword Is Nothing OrElse g_ofrmChangePassword.IsDisposed Then g_ofrmChangePassword = New frmChangePassword
            g_ofrmChangePassword.MdiParent = Me
            mnuChangePassword.Enabled = False
            g_ofrmChangePassword.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Both exit flags are set before ApplicationClose. Application.Exit raises FormClosing on this
    ''' window, and without m_bExit already True that handler would cancel the close and prompt
    ''' again.
    ''' </summary>
    Private Sub mnuLimit_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLimit_Exit.Click
        Try
            If MsgBox("Are you sure ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Exit xLimitStation") = MsgBoxResult.Yes Then
                m_bExit = True
                g_Exit = True
                ApplicationClose()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub
    Private Sub mnuAboutUs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAboutUs.Click
        Try
            ShowAboutUs()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' frmSalesMisReport is shared with the exchange-wise and RM reports. Each report type has its
    ''' own global slot and menu item.
    ''' </summary>
    Private Sub mnuBaseReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseReport.Click
        Try
            If g_ofrmSalesMisReport Is Nothing OrElse g_ofrmSalesMisReport.IsDisposed Then g_ofrmSalesMisReport = New frmSalesMisReport(eMisReportType.MisReport)
            g_ofrmSalesMisReport.MdiParent = Me
            g_ofrmSalesMisReport.Title = "Base Report"
            g_ofrmSalesMisReport.Show()
            mnuBaseReport.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same class and the same "Base Report" title as mnuBaseReport. Only the report type
    ''' tells the two windows apart.
    ''' </summary>
    Private Sub mnuExchWiseBaseReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExchWiseBaseReport.Click
        Try
            If g_ofrmExchWiseBaseReport Is Nothing OrElse g_ofrmExchWiseBaseReport.IsDisposed Then g_ofrmExchWiseBaseReport = New frmSalesMisReport(eMisReportType.ExchWiseMisReport)
            g_ofrmExchWiseBaseReport.MdiParent = Me
            g_ofrmExchWiseBaseReport.Title = "Base Report"
            g_ofrmExchWiseBaseReport.Show()
            mnuExchWiseBaseReport.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' A third frmSalesMisReport instance, with the RMPerf report type.
    ''' </summary>
    Private Sub mnuRMPerformance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRMPerformance.Click
        Try
            If g_ofrmRMPerf Is Nothing OrElse g_ofrmRMPerf.IsDisposed Then g_ofrmRMPerf = New frmSalesMisReport(eMisReportType.RMPerf)
            g_ofrmRMPerf.MdiParent = Me
            g_ofrmRMPerf.Title = "RM Performance"
            g_ofrmRMPerf.Show()
            mnuRMPerformance.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' frmEntityWiseRevenueTracker is also created by mnuDateWiseRT_Click with another report type,
    ''' and each type has its own global slot.
    ''' </summary>
    Private Sub mnuEntityWiseRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntityWiseRT.Click
        Try
            If g_ofrmEntityWiseRevenueTracker Is Nothing OrElse g_ofrmEntityWiseRevenueTracker.IsDisposed Then g_ofrmEntityWiseRevenueTracker = New frmEntityWiseRevenueTracker(eReportType.RTEntityWise)
            g_ofrmEntityWiseRevenueTracker.MdiParent = Me
            g_ofrmEntityWiseRevenueTracker.Title = "Entity Wise Revenue Tracker"
            g_ofrmEntityWiseRevenueTracker.Show()
            mnuEntityWiseRT.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' This handler has no Try block, so an exception here escapes the click handler.
    ''' </summary>
    Private Sub mnuDateWiseRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDateWiseRT.Click
        If g_ofrmDateWiseRevenueTracker Is Nothing OrElse g_ofrmDateWiseRevenueTracker.IsDisposed Then g_ofrmDateWiseRevenueTracker = New frmEntityWiseRevenueTracker(eReportType.RTDateWise)
        g_ofrmDateWiseRevenueTracker.MdiParent = Me
        g_ofrmDateWiseRevenueTracker.Title = "Date Wise Revenue Tracker"
        g_ofrmDateWiseRevenueTracker.Show()
        mnuDateWiseRT.Enabled = False
    End Sub
    ''' <summary>
    ''' The thread-hop pattern used by every public callback below. If the call comes from a non-UI
    ''' thread, the method wraps itself in its delegate and calls Me.Invoke with the same arguments.
    ''' Invoke blocks the caller until the UI thread has run it, and the second pass takes the Else
    ''' branch.
    ''' </summary>
    Public Sub ChangeState(ByVal NewState As Boolean)
        Dim dgChgState As dgChangeState
        Dim iChanged As Integer
        Try
            If Me.InvokeRequired = True Then
                dgChgState = New dgChangeState(AddressOf ChangeState)
                Me.Invoke(dgChgState, New Object() {NewState})
            Else
                iChanged = 0
                If NewState = False Then
                    iChanged = 1
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the server's menu rights. Each UserMenuResponse in the list overwrites the rights
    ''' string and the exposure and client globals, so the last entry wins. The menu tree is then
    ''' walked once with that string. With an empty list the string stays empty and becomes "||" in
    ''' GetMenuStatus, so only items tagged -1 remain visible.
    ''' </summary>
    Public Sub EnableDisableMenu(ByVal alUseMnu As ArrayList)
        Dim stUseMnu As New mdlStructureServer.UserMenuResponse
        Dim stUseMnu1 As mdlStructureServer.UserMenuResponse
        Dim sUsermnu As String = String.Empty
        Dim arMnu() As String
        Dim iUNMnu As Integer
        Dim iMnuCount As Int32
        Dim iMnuCounter As Int32
        Try
            If Me.InvokeRequired = True Then
                Dim dg_EnbleDisbleMenu As New dg_EnableDisableMenu(AddressOf EnableDisableMenu)
                Me.Invoke(dg_EnbleDisbleMenu, New Object() {alUseMnu})
            Else

                ' Later entries overwrite the globals set by earlier ones, so the values left
                ' behind come from the final element.
                For iMnuCount = 0 To alUseMnu.Count - 1 Step 1
                    stUseMnu1 = CType(alUseMnu(iMnuCount), mdlStructureServer.UserMenuResponse)
                    stUseMnu = stUseMnu1
                    sUsermnu = stUseMnu.UserMenu.ToString
                    g_iGrossExposure = stUseMnu.iGrosExposure
                    g_iLimitExposure = stUseMnu.iLimitExposure
                    g_ClientName = stUseMnu.ClientName
                    g_ClientType = stUseMnu.ClientType
                Next
                ' Each top-level item is passed in, and GetSubMenus recurses into its dropdowns.
                For iUNMnu = 0 To mnsLIMIT.Items.Count - 1
                    GetSubMenus(mnsLIMIT.Items(iUNMnu), sUsermnu)
                Next
                ' Restores the cursor that OnLoginSuccess switched to WaitCursor, and enables the
                ' tlsSPEX toolbar only now that the rights are applied.
                Me.Cursor = Cursors.Default
                tlsSPEX.Enabled = True
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recursive visibility pass. Only ToolStripMenuItem instances are handled, so separators and
    ''' other strip items are skipped and keep their state. Children are processed even when their
    ''' parent is hidden.
    ''' </summary>
    Public Sub GetSubMenus(ByVal oMenu As ToolStripItem, ByVal RightsAssigned As String)
        Dim sMnuName As String
        Dim OToolStripItem As ToolStripMenuItem
        Dim iSubMenuCount As Integer
        Try
            If oMenu.GetType Is GetType(ToolStripMenuItem) Then

                OToolStripItem = CType(oMenu, ToolStripMenuItem)
                sMnuName = OToolStripItem.Tag
                ' The String tag is compared numerically, so a tag of -1 always shows the item. An
                ' item with no tag becomes 0 here and falls through to GetMenuStatus, which
                ' returns False for it.
                If sMnuName = -1 Then
                    OToolStripItem.Visible = True
                Else
                    OToolStripItem.Visible = GetMenuStatus(OToolStripItem.Tag, RightsAssigned)
                End If
                For iSubMenuCount = 0 To OToolStripItem.DropDownItems.Count - 1 Step 1
                    If OToolStripItem.DropDownItems(iSubMenuCount).GetType Is GetType(ToolStripMenuItem) Then
                        GetSubMenus(OToolStripItem.DropDownItems(iSubMenuCount), RightsAssigned)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps both the rights and the tag in pipes so that only whole IDs match. Rights
    ''' "801|802|805" become "|801|802|805|". Tag 802 is found as "|802|" and returns True, while
    ''' tag 80 as "|80|" is not found and returns False. The outer pipes let the first and last IDs
    ''' match too. If an exception is caught, the function returns False, the Boolean default.
    ''' </summary>
    Private Function GetMenuStatus(ByVal sMenuTag As Object, ByVal RightsAssigned As String) As Boolean
        Dim sRightsAsgned As String
        Dim sCheckSM As String
        Dim iFoundAt As Integer
        Try
            If CInt(sMenuTag) = -1 Then
                Return True
            Else
                sRightsAsgned = "|" & RightsAssigned & "|"
                If Not IsNothing(sMenuTag) Then
                    sCheckSM = "|" & sMenuTag.ToString & "|"
                    iFoundAt = sRightsAsgned.IndexOf(sCheckSM)
                    If iFoundAt = -1 Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' MdiChildren returns a snapshot array, so each Close call does not change the collection
    ''' being iterated.
    ''' </summary>
    Public Sub CloseFormsOnLogOff()
        Dim oforms As Form
        Dim MDIChildForms() As Form

        Try
            If Me.InvokeRequired = True Then
                Me.Invoke(New dgCloseFormsOnLogOff(AddressOf CloseFormsOnLogOff))
            Else
                MDIChildForms = Me.MdiChildren
                For Each oforms In MDIChildForms
                    oforms.Close()
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prepends each line with the time of day, so the newest activity is always at the top of
    ''' txtActivity.
    ''' </summary>
    Public Sub ShowActivity(ByVal sActivity As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgShowActivity(AddressOf ShowActivity), New Object() {sActivity})
            Else
                txtActivity.Text = Now.TimeOfDay.ToString & " " & sActivity & vbCrLf & txtActivity.Text
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the cheque image modally on the UI thread. A background caller stays blocked in Invoke
    ''' until the dialog closes.
    ''' </summary>
    Public Sub DispChqImg(ByVal arChqImg() As Byte)
        Dim frmChq As frmUploadCheque

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgDispChqImg(AddressOf DispChqImg), New Object() {arChqImg})
            Else
                frmChq = New frmUploadCheque(arChqImg, "ChqImage")
                frmChq.ShowInTaskbar = False
                frmChq.ShowDialog()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the caption from Title with no separator. For Title "T", type "Orders" and 5 packets,
    ''' the caption reads "TOrders :- Data Remaining :5 Packets.". When the count reaches 0, the
    ''' plain Title is put back.
    ''' </summary>
    Public Sub DisplayCounter(ByVal iPktcount As Int32, ByVal sTypeOfData As String)
        Dim dgDispPktCount As dgDisplayCounter
        Try
            If Me.InvokeRequired = True Then
                dgDispPktCount = New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(dgDispPktCount, New Object() {iPktcount, sTypeOfData})
            Else
                Me.Text = Title & sTypeOfData & " :- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then
                    Me.Text = Title
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds each request type and its rights to g_alxtb. The collection is not cleared first, so
    ''' repeated calls add to what is already there.
    ''' </summary>
    Public Sub Addxtb(stxtbData As ArrayList)
        Dim stEnable As New mdlStructureServer.XtbForEnable
        Dim stEnable1 As mdlStructureServer.XtbForEnable
        Dim icnt As Integer
        Dim jcnt As Integer
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgAddxtb(AddressOf Addxtb), New Object() {stxtbData})
            Else
                For icnt = 0 To stxtbData.Count - 1
                    stEnable1 = CType(stxtbData(icnt), mdlStructureServer.XtbForEnable)
                    stEnable = stEnable1
                    For jcnt = 0 To stEnable.Data.GetUpperBound(0)
                        ' Asc gives the code of the first character. A leading 0 marks an unfilled
                        ' slot in the structure's array, and that slot is skipped.
                        If Not Asc(stEnable.Data(jcnt).TypeOfRequest) = 0 Then
                            g_alxtb.Add(stEnable.Data(jcnt).TypeOfRequest, stEnable.Data(jcnt).xtbRights)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds g_alReasons from scratch. It is cleared first, and each non-empty reason is trimmed
    ''' before being stored.
    ''' </summary>
    Public Sub AddReason(stData As ArrayList)
        Dim stReason As New mdlStructureServer.PreDefinedReason
        Dim stReason1 As mdlStructureServer.PreDefinedReason
        Dim icnt As Integer
        Dim jcnt As Integer
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgAddReason(AddressOf AddReason), New Object() {stData})
            Else
                g_alReasons.Clear()
                For icnt = 0 To stData.Count - 1
                    stReason1 = CType(stData(icnt), mdlStructureServer.PreDefinedReason)
                    stReason = stReason1
                    For jcnt = 0 To stReason.Data.GetUpperBound(0)
                        If Not Asc(stReason.Data(jcnt).Reasons) = 0 Then
                            g_alReasons.Add(stReason.Data(jcnt).Reasons.Trim.ToString)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds both login-ID tables. The main table maps each trimmed ID to DayLimitAppAmt, and
    ''' the clone maps it to LimitAmt. The current user's ExposureAmt replaces the g_iLimitExposure
    ''' value set by EnableDisableMenu. SetUserIDWiseLimitAmt runs only after both tables are
    ''' complete.
    ''' </summary>
    Public Sub LoginIDWiseLimit(stData As ArrayList)
        Dim stRespLimit As New mdlStructureServer.LoginIdWiseLimitAmt
        Dim stRespLimit1 As mdlStructureServer.LoginIdWiseLimitAmt
        Dim icnt As Integer
        Dim jcnt As Integer
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgLoginIDWiseLimit(AddressOf LoginIDWiseLimit), New Object() {stData})
            Else
                g_htLoginIDWiseLimitAmt.Clear()
                g_htLoginIDWiseLimitAmtClone.Clear()
                For icnt = 0 To stData.Count - 1
                    stRespLimit1 = CType(stData(icnt), mdlStructureServer.LoginIdWiseLimitAmt)
                    stRespLimit = stRespLimit1
                    For jcnt = 0 To stRespLimit.Data.GetUpperBound(0)
                        If stRespLimit.Data(jcnt).LoginId <> "" Then
                            g_htLoginIDWiseLimitAmt.Add(stRespLimit.Data(jcnt).LoginId.Trim, stRespLimit.Data(jcnt).DayLimitAppAmt)
                            g_htLoginIDWiseLimitAmtClone.Add(stRespLimit.Data(jcnt).LoginId.Trim, stRespLimit.Data(jcnt).LimitAmt)
                            If stRespLimit.Data(jcnt).LoginId = gblVar.UserID.Trim Then
                                g_iLimitExposure = stRespLimit.Data(jcnt).ExposureAmt
                            End If
                        Else
                            ' Leaves only the inner loop. The first empty LoginId ends one
                            ' structure's data, and the next structure in stData is still read.
                            Exit For
                        End If
                    Next
                Next
                SetUserIDWiseLimitAmt()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds column names to g_alColumn2Hide without clearing it first, so names from earlier calls
    ''' remain.
    ''' </summary>
    Public Sub AddColumName(stxtbData As ArrayList)
        Dim stColumn2Hide As New mdlStructureServer.ColumnToHIDE
        Dim stHideColumn As mdlStructureServer.ColumnToHIDE
        Dim icnt As Integer
        Dim jcnt As Integer
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgAddColumName(AddressOf AddColumName), New Object() {stxtbData})
            Else
                For icnt = 0 To stxtbData.Count - 1
                    stHideColumn = CType(stxtbData(icnt), mdlStructureServer.ColumnToHIDE)
                    stColumn2Hide = stHideColumn
                    For jcnt = 0 To stColumn2Hide.Data.GetUpperBound(0)
                        ' AndAlso checks for blank first, so Asc is never called on an empty
                        ' string, where it would throw.
                        If Not stColumn2Hide.Data(jcnt).ColumnName.Trim = "" AndAlso Not Asc(stColumn2Hide.Data(jcnt).ColumnName.Trim) = 0 Then
                            g_alColumn2Hide.Add(stColumn2Hide.Data(jcnt).ColumnName.Trim.ToString)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the same LoginIdWiseLimitAmt structure and stores each trimmed ID as both key and
    ''' value. The table acts as a membership set of limit-closed clients.
    ''' </summary>
    Public Sub LimitClosedClientsList(stData As ArrayList)
        Dim stRespLimit As New mdlStructureServer.LoginIdWiseLimitAmt
        Dim stRespLimit1 As mdlStructureServer.LoginIdWiseLimitAmt
        Dim icnt As Integer
        Dim jcnt As Integer
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgLimitClosedClientsList(AddressOf LimitClosedClientsList), New Object() {stData})
            Else
                g_htLimitClosedClients.Clear()
                For icnt = 0 To stData.Count - 1
                    stRespLimit1 = CType(stData(icnt), mdlStructureServer.LoginIdWiseLimitAmt)
                    stRespLimit = stRespLimit1
                    For jcnt = 0 To stRespLimit.Data.GetUpperBound(0)
                        If stRespLimit.Data(jcnt).LoginId <> "" Then
                            g_htLimitClosedClients.Add(stRespLimit.Data(jcnt).LoginId.Trim, stRespLimit.Data(jcnt).LoginId.Trim)
                        Else
                            Exit For
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The notification is always shown. The window is also flashed only when it is minimized, so
    ''' the message still draws attention.
    ''' </summary>
    Public Sub ShowHoMsg1(ByVal stMsg As mdlStructureServer.stMessageAll)
        Dim dgshMsg As dg_ShowHoMsg1
        Try
            If Me.InvokeRequired = True Then
                dgshMsg = New dg_ShowHoMsg1(AddressOf ShowHoMsg1)
                Me.Invoke(dgshMsg, New Object() {stMsg})
            Else
                If Me.WindowState = FormWindowState.Minimized Then
                    ShowNotification(stMsg.Msg)
                    flash()
                Else
                    ShowNotification(stMsg.Msg)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Draws into a new bitmap the size of the picture box's client area and then swaps it in as
    ''' the image. The ellipse is inset by one pixel on each side so its antialiased edge and border
    ''' stay inside the bitmap.
    ''' </summary>
    Public Sub DrawFilledCircle(ByRef picBox As PictureBox, ByVal FillColor As System.Drawing.Color, ByVal sText As String)
        Dim dgDrawCircle As dgDrawFilledCircle
        Dim bmp As Bitmap
        Dim BorderColor As Color
        Dim g As Graphics
        Dim Font As Font
        Dim Rectangle As System.Drawing.Rectangle

        Try
            If Me.InvokeRequired = True Then
                dgDrawCircle = New dgDrawFilledCircle(AddressOf DrawFilledCircle)
                Me.Invoke(dgDrawCircle, New Object() {picBox, FillColor, sText})
            Else
                Rectangle = picBox.ClientRectangle
                bmp = New Bitmap(Rectangle.Width, Rectangle.Height)
                g = Graphics.FromImage(bmp)

                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                Rectangle = New System.Drawing.Rectangle(Rectangle.X + 1, Rectangle.Y + 1, Rectangle.Width - 2, Rectangle.Height - 2)
                g.FillEllipse(New SolidBrush(FillColor), Rectangle)

                ' The border is the fill darkened to 20% per channel. A fill of (200,100,50) gives
                ' a border of (40,20,10).
                BorderColor = Color.FromArgb(CInt(0.2 * FillColor.R), CInt(0.2 * FillColor.G), CInt(0.2 * FillColor.B))
                g.DrawEllipse(New Pen(BorderColor), Rectangle)

                Font = New Font("Verdana", Me.Font.Size + 5, FontStyle.Bold)
                ' White Verdana text 5 points larger than the form's font, at the fixed offset
                ' (2.45, 1) from the top-left corner.
                g.DrawString(sText, Font, Brushes.White, 2.45, 1)

                picBox.Image = bmp
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the reconnection flag, maximizes the window, and shows a wait cursor.
    ''' EnableDisableMenu resets the cursor to Default when the rights arrive.
    ''' </summary>
    Public Sub OnLoginSuccess(ByVal stLoginResp As mdlStructureServer.LoginResponse)
        Dim dgLogin As dgOnLoginSuccess
        Try
            If Me.InvokeRequired Then
                dgLogin = New dgOnLoginSuccess(AddressOf OnLoginSuccess)
                Me.Invoke(dgLogin, New Object() {stLoginResp})
            Else
                With Me
                    gblVar.ReConnection = False
                    .WindowState = FormWindowState.Maximized
                    .Cursor = Cursors.WaitCursor
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only a successful response changes the caption, through Title, to the product version and
    ''' the user ID. A failed response leaves the window unchanged here.
    ''' </summary>
    Public Sub OnLoginResponse(ByVal stLoginResponse As mdlStructureServer.LoginResponse)
        Dim dgLogin As dgOnLoginResponse
        Try
            If Me.InvokeRequired = True Then
                dgLogin = New dgOnLoginResponse(AddressOf OnLoginResponse)
                Me.Invoke(dgLogin, New Object() {stLoginResponse})
            Else
                If stLoginResponse.Success Then
                    g_objMDIMain.Title = "xLimitStation :" & Application.ProductVersion & " :  " & gblVar.UserID
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. The logoff request goes out while the connection is still up, then the
    ''' MDI children close, and only then does Application.Exit shut the process down.
    ''' </summary>
    Public Sub ApplicationClose()
        Try
            RequestLogOff()
            g_objMDIMain.CloseFormsOnLogOff()
            Application.Exit()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the background thread started in Load. ObtainingMachID stays True while the ID is
    ''' computed, and SetGlobalVariables waits on that flag.
    ''' </summary>
    Public Sub ObtainMachineID(ByVal State As Object)
        Try
            Dim objMachineID As clsMachineID
            gblVar.ObtainingMachID = True
            objMachineID = New clsMachineID
            gblVar.MachineID = objMachineID.GetMachineID
            gblVar.ObtainingMachID = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new notifier for each message, so several popups can be open at once.
    ''' </summary>
    Private Sub ShowNotification(ByVal sMsg As String)
        Dim x As Short
        Dim y As Short
        Dim oclsxNotifier As xNotifier.xNotifier
        Try
            x = 50
            y = 50
            oclsxNotifier = New xNotifier.xNotifier()
            With oclsxNotifier
                .Msg = sMsg
                .Show()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' cbSize must equal the marshalled size of the structure or Windows ignores the call. This
    ''' setup flashes the caption and the taskbar button 3 times at a 1000 ms rate.
    ''' </summary>
    Private Sub flash()
        Try
            Dim Info As FLASHWINFO
            Info = New FLASHWINFO
            Info.cbSize = Runtime.InteropServices.Marshal.SizeOf(Info)
            Info.hwnd = Handle
            Info.dwFlags = FLASHW_ALL
            Info.uCount = 3
            Info.dwTimeout = 1000
            FlashWindowEx(Info) 'Start Flashing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the MDI client area with the configured background color, then centers the logo using
    ''' the form's size rather than the client area. With a 1000x700 form and a 400x200 image, the
    ''' logo is drawn at (300, 250), using integer division.
    ''' </summary>
    Private Sub PaintSEBIRegnNo(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            '
            'Set up temporary variables to deal with graphics
            Dim objGraphics As Graphics = e.Graphics
            Dim MDIControl As MdiClient = CType(sender, MdiClient)
            Dim MDIClientArea As Rectangle = MDIControl.ClientRectangle
            'Paint the background
            objGraphics.FillRectangle(New SolidBrush(gblParam.MDIBkClr.Color), MDIClientArea)
            If System.IO.File.Exists(Application.StartupPath & "\BrokerLogo.jpg") Then
                Dim img As Image = Image.FromFile(IO.Path.Combine(Application.StartupPath, "BrokerLogo.jpg"))
                Dim iX, iY As Integer
                iX = (Me.Width - img.Width) \ 2
                iY = (Me.Height - img.Height) \ 2
                objGraphics.DrawImage(img, iX, iY, img.Width, img.Height)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the About window as an MDI child and disables its menu item. xUtil_AboutUsclosed
    ''' enables the item again when the About window closes.
    ''' </summary>
    Public Sub ShowAboutUs()
        Try
            'Show Help File About us
            With oclsxUtil
                .ProductName = g_ProductName
                .ProductVersion = g_ProductVersion
                .ofrmAboutUs.MdiParent = Me
                .ShowAboutUs()
                g_objMDIMain.mnuAboutUs.Enabled = False
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub xUtil_AboutUsclosed() Handles oclsxUtil.AboutUsclosed
        g_objMDIMain.mnuAboutUs.Enabled = True
    End Sub
    ''' <summary>
    ''' Collects the machine details needed for login. LocalIP ends up taken from g_objclient, the
    ''' HDD serial is read only when empty, and LastLoginDt is looked up from the current UserID's
    ''' file.
    ''' </summary>
    Private Sub SetGlobalVariables()
        Try
            Dim oMachID As clsMachineID = New clsMachineID
            If gblVar.LocalIP = "" Then
                gblVar.LocalIP = GetLocalIP()
            End If
            gblVar.LocalIP = g_objclient.LocalIP
            If gblVar.HDDSrNo = "" OrElse gblVar.HDDSrNo Is Nothing Then
                gblVar.HDDSrNo = oMachID.GetHDDSrNo()
            End If
            gblVar.MACAddress = oMachID.GetMACAddress
            gblVar.VersionNo = My.Application.Info.Version.ToString
            gblVar.LastLoginDt = getLastLoginDt(gblVar.UserID)
' Repeats the test until ObtainMachineID clears the flag, so this method does not return before
' the machine ID has been stored.
tryMachID:  If gblVar.ObtainingMachID Then GoTo tryMachID
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns LAN or Internet to match gblVar.ConnType. Any other value leaves the Function
    ''' default, the enum's zero value.
    ''' </summary>
    Private Function GetConnType() As LimitStructure.mdlStructureServer.eConnType
        Try
            If gblVar.ConnType = mdlStructureServer.eConnType.LAN Then
                Return mdlStructureServer.eConnType.LAN
            ElseIf gblVar.ConnType = mdlStructureServer.eConnType.Internet Then
                Return mdlStructureServer.eConnType.Internet
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' When forced or not connected, it drops any existing link when forced and connects to the
    ''' address from GetServerIP, with a message box on failure. When already connected and not
    ''' forced, it sends a login request instead.
    ''' </summary>
    Private Function ConnectServer(Optional ByVal bForceReconnect As Boolean = False) As Boolean
        Try
            If bForceReconnect OrElse Not g_objclient.IsConnected Then
                'Connect through clsClient
                If bForceReconnect Then g_objclient.Disconnect("Unknown Reason")
                If Not g_objclient.Connect(GetServerIP, CType(gblVar.Port, Integer), True, False, True, True) Then
                    MsgBox("Failed to connect to Limit Server")
                End If
            Else
                RequestLogin()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Reads &lt;startup folder&gt;\&lt;code&gt;.bin and converts its text with Conv2Int. When the
    ''' file is missing, the Function default of 0 is returned.
    ''' </summary>
    Private Function getLastLoginDt(ByVal sClientCode As String) As Integer
        Try
            If System.IO.File.Exists(Application.StartupPath & "\" & sClientCode & ".bin") Then
                Return Conv2Int(System.IO.File.ReadAllText(Application.StartupPath & "\" & sClientCode & ".bin"))
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Internet connections use the public server address, and every other connection type uses the
    ''' local one.
    ''' </summary>
    Private Function GetServerIP() As String
        If gblVar.ConnType = mdlStructureServer.eConnType.Internet Then
            Return gblVar.ServerPublicIP
        Else
            Return gblVar.ServerLocalIP
        End If
    End Function
    ''' <summary>
    ''' Walks the whole menu tree and writes each item's details to FormMaster.xls through
    ''' WriteMenuDetails. It then shows " Done ". The rights themselves are not read here.
    ''' </summary>
    Public Sub GetMenusBasedOnRights(ByVal iAppID As Integer)
        Dim dggetmenus As dgGetMenusBasedOnRights
        Dim iMenuCount As Integer
        Try
            If Me.InvokeRequired = True Then
                dggetmenus = New dgGetMenusBasedOnRights(AddressOf GetMenusBasedOnRights)
                Me.Invoke(dggetmenus, New Object() {iAppID})
            Else
                For iMenuCount = 0 To mnsLIMIT.Items.Count - 1
                    GetSubMenus1(mnsLIMIT.Items(iMenuCount), iAppID)
                Next
                MsgBox(" Done ")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recursive walk that mirrors GetSubMenus. It writes a row for each ToolStripMenuItem and then
    ''' descends into its dropdowns.
    ''' </summary>
    Public Sub GetSubMenus1(ByVal oMenu As ToolStripItem, ByVal iAppID As Integer)
        Dim sMnuName As String
        Dim OToolStripItem As ToolStripMenuItem
        Dim iSubMenuCount As Integer
        Dim dggetsubmenus As dggetSubMenus1
        Try
            If Me.InvokeRequired = True Then
                dggetsubmenus = New dggetSubMenus1(AddressOf GetSubMenus1)
                Me.Invoke(dggetsubmenus, New Object() {oMenu, iAppID})
            Else
                If oMenu.GetType Is GetType(ToolStripMenuItem) Then
                    OToolStripItem = CType(oMenu, ToolStripMenuItem)
                    sMnuName = OToolStripItem.Tag
                    WriteMenuDetails(OToolStripItem, iAppID)
                    For iSubMenuCount = 0 To OToolStripItem.DropDownItems.Count - 1 Step 1
                        If OToolStripItem.DropDownItems(iSubMenuCount).GetType Is GetType(ToolStripMenuItem) Then
                            GetSubMenus1(OToolStripItem.DropDownItems(iSubMenuCount), iAppID)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one CSV row per item: menu ID, Name, Text, owner's tag, 0, whether the ID is
    ''' nonzero, 0, and the app ID. For an item tagged 802 whose owner is tagged 801 and app ID 5,
    ''' the row reads "802,&lt;Name&gt;,&lt;Text&gt;,801,0,True,0,5". Top-level items have no
    ''' OwnerItem, so their owner field is 0.
    ''' </summary>
    Private Sub WriteMenuDetails(ByVal oTlStrpMenuItem As System.Windows.Forms.ToolStripMenuItem, ByVal iAppID As Integer)
        Dim iOwnerID As Integer
        Dim iMnuID As Integer
        Dim oclsFileIO As clsFileIO
        Dim oTSItemOwner As ToolStripItem
        Dim sCSVFile As String
        Try
            oTSItemOwner = oTlStrpMenuItem.OwnerItem
            iOwnerID = 0
            If Not IsNothing(oTSItemOwner) Then
                iOwnerID = oTSItemOwner.Tag
            End If
            iMnuID = 0
            If Not IsNothing(oTlStrpMenuItem.Tag) Then iMnuID = CInt(oTlStrpMenuItem.Tag)

            sCSVFile = iMnuID
            sCSVFile = sCSVFile & "," & oTlStrpMenuItem.Name
            sCSVFile = sCSVFile & "," & oTlStrpMenuItem.Text
            sCSVFile = sCSVFile & "," & iOwnerID
            sCSVFile = sCSVFile & ",0"
            sCSVFile = sCSVFile & "," & CBool(Not iMnuID = 0)
            sCSVFile = sCSVFile & ",0"
            sCSVFile = sCSVFile & "," & iAppID

            sCSVFile = sCSVFile & vbCrLf
            oclsFileIO = New clsFileIO
            With oclsFileIO
                .WriteToFile(Application.StartupPath & "\FormMaster.xls", sCSVFile, False)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The Tags link each menu item to the IDs in the rights string. A value of -1 keeps the File,
    ''' Exit, Window, Help and About items visible for every user. Changing a number changes which
    ''' right reveals that item.
    ''' </summary>
    Private Sub AssgnTags2Menus()
        Try
            mnuFile.Tag = -1
            mnuChangePassword.Tag = 90909
            mnuLimit_Exit.Tag = -1
            mnuLimit.Tag = 801
            mnuApproveLimit.Tag = 803
            mnuLimit_New.Tag = 802
            mnuLimit_Approve.Tag = 830
            mnuViewAllLimit.Tag = 805
            mnuIndAppReq.Tag = 808
            mnuRequestAndApprove.Tag = 807
            mnuUserIDWiseLimit.Tag = 812
            mnuLimitUpdationLog.Tag = 813
            mnuMappedIPAddress.Tag = 814
            mnuClientCodeManagerMismatch.Tag = 815
            mnuLimitRequestHistory.Tag = 816
            mnuAllClientMarginLedger.Tag = 817
            mnuLimitRequestHistoryNew.Tag = 818
            RevenueTrackerToolStripMenuItem.Tag = 821
            mnuBaseReport.Tag = 822
            mnuEntityWiseRT.Tag = 823
            mnuDateWiseRT.Tag = 824
            mnuExchWiseBaseReport.Tag = 826
            mnuRMPerformance.Tag = 827

            mnuWindow.Tag = -1
            mnuHelp.Tag = -1
            mnuAboutUs.Tag = -1
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always forces a fresh connection, even when one is up. It matches tsbReconnect_Click.
    ''' </summary>
    Private Sub mnuMain_ReconnectToServer_Click(sender As Object, e As EventArgs) Handles mnuMain_ReconnectToServer.Click
        Try
            ConnectServer(True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MsgBox with the default style has only OK, so closing it ends the process through End. This
    ''' path skips FormClosing and ApplicationClose, so no logoff request is sent.
    ''' </summary>
    Public Sub PerformShutDown(ByVal sMsg As String)
        Try
            If MsgBox(sMsg.Trim) = MsgBoxResult.Ok Then
                'Exit Application
                End
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handler attached by ShowImg. It fills the whole MDI client area with a fixed dark color on
    ''' every paint.
    ''' </summary>
    Protected Sub PaintBkGrnd(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try

            'Set up temporary variables to deal with graphics
            Dim objGraphics As Graphics = e.Graphics
            Dim MDIControl As MdiClient = CType(sender, MdiClient)
            Dim MDIClientArea As Rectangle = MDIControl.ClientRectangle
            'Paint the background
            objGraphics.FillRectangle(New SolidBrush(Color.FromArgb(68, 75, 95)), MDIClientArea)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Searches the form's controls for the MdiClient that hosts the child windows, attaches the
    ''' paint and resize handlers to the first one found, and stops.
    ''' </summary>
    Private Sub ShowImg()
        Try
            Dim ctrl As ControlCollection = Me.Controls()
            Dim i As System.Windows.Forms.Control
            For Each i In ctrl
                If TypeOf i Is MdiClient Then
                    ' Since MDIClient does not support painting you'll have to handle that yourself
                    AddHandler i.Paint, AddressOf PaintBkGrnd
                    AddHandler i.SizeChanged, AddressOf SizeBkGrnd
                    Exit For
                End If
            Next i
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Invalidates the whole client area on resize so the background repaints fully, not just the
    ''' newly exposed strips.
    ''' </summary>
    Protected Sub SizeBkGrnd(ByVal sender As Object, ByVal e As EventArgs)
        ' Invalidate to redraw bkgrnd
        CType(sender, MdiClient).Invalidate()
    End Sub
    ''' <summary>
    ''' Reloads the small logo on the UI thread. If the file is missing, FromFile throws and the
    ''' error is logged, leaving the old image in place.
    ''' </summary>
    Public Sub UpdLogoSmall()
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New dgUpdLogoSmall(AddressOf UpdLogoSmall))
            Else
                picSmallLogo.Image = Image.FromFile(IO.Path.Combine(Application.StartupPath, "BrokerLogoSmall.jpg"))
                picSmallLogo.Invalidate()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same confirmation and flag order as mnuLimit_Exit_Click, so the FormClosing raised by
    ''' ApplicationClose is not cancelled.
    ''' </summary>
    Private Sub tsbExit_Click(sender As Object, e As EventArgs) Handles tsbExit.Click
        Try
            If MsgBox("Are you sure ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Exit xLimitStation") = MsgBoxResult.Yes Then
                m_bExit = True
                g_Exit = True
                ApplicationClose()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Toolbar twin of the Reconnect menu item. It forces a disconnect and a new connection.
    ''' </summary>
    Private Sub tsbReconnect_Click(sender As Object, e As EventArgs) Handles tsbReconnect.Click
        Try
            'Connect Server
            ConnectServer(True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same About window as the Help menu, so its menu item is disabled here as well.
    ''' </summary>
    Private Sub tsbHelp_Click(sender As Object, e As EventArgs) Handles tsbHelp.Click
        Try
            ShowAboutUs()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as mnuChangePassword_Click, so the menu item and the toolbar button share one
    ''' form instance.
    ''' </summary>
    Private Sub tsbChangePassword_Click(sender As Object, e As EventArgs) Handles tsbChangePassword.Click
        Try
            If g_ofrmChangePassword Is Nothing OrElse g_ofrmChangePassword.IsDisposed Then g_ofrmChangePassword = New frmChangePassword
            g_ofrmChangePassword.MdiParent = Me
            mnuChangePassword.Enabled = False
            g_ofrmChangePassword.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
