<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMDIClient
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMDIClient))
        Me.mnsLIMIT = New System.Windows.Forms.MenuStrip()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChangePassword = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMain_ReconnectToServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLimit_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLimit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuApproveLimit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLimit_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLimit_Approve = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewAllLimit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIndAppReq = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRequestAndApprove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserIDWiseLimit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLimitUpdationLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMappedIPAddress = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClientCodeManagerMismatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLimitRequestHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAllClientMarginLedger = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLimitRequestHistoryNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.RevenueTrackerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBaseReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEntityWiseRT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDateWiseRT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExchWiseBaseReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRMPerformance = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAboutUs = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtActivity = New System.Windows.Forms.TextBox()
        Me.picOnOff = New System.Windows.Forms.PictureBox()
        Me.tlsSPEX = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbLogin = New System.Windows.Forms.ToolStripButton()
        Me.tsbChangePassword = New System.Windows.Forms.ToolStripButton()
        Me.tsbReconnect = New System.Windows.Forms.ToolStripButton()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.tsbSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbHelp = New System.Windows.Forms.ToolStripButton()
        Me.tslSmallLogo = New System.Windows.Forms.ToolStripLabel()
        Me.picSmallLogo = New System.Windows.Forms.PictureBox()
        Me.mnsLIMIT.SuspendLayout()
        CType(Me.picOnOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlsSPEX.SuspendLayout()
        CType(Me.picSmallLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnsLIMIT
        '
        Me.mnsLIMIT.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox1, Me.mnuFile, Me.mnuLimit, Me.RevenueTrackerToolStripMenuItem, Me.mnuWindow, Me.mnuHelp})
        Me.mnsLIMIT.Location = New System.Drawing.Point(0, 0)
        Me.mnsLIMIT.MdiWindowListItem = Me.mnuWindow
        Me.mnsLIMIT.Name = "mnsLIMIT"
        Me.mnsLIMIT.Size = New System.Drawing.Size(1284, 25)
        Me.mnsLIMIT.TabIndex = 1
        Me.mnsLIMIT.Text = "MenuStrip1"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 21)
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuChangePassword, Me.mnuMain_ReconnectToServer, Me.ToolStripMenuItem1, Me.mnuLimit_Exit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 21)
        Me.mnuFile.Tag = "11"
        Me.mnuFile.Text = "&File"
        Me.mnuFile.Visible = False
        '
        'mnuChangePassword
        '
        Me.mnuChangePassword.Name = "mnuChangePassword"
        Me.mnuChangePassword.Size = New System.Drawing.Size(186, 22)
        Me.mnuChangePassword.Tag = "901"
        Me.mnuChangePassword.Text = "Change Password"
        '
        'mnuMain_ReconnectToServer
        '
        Me.mnuMain_ReconnectToServer.Name = "mnuMain_ReconnectToServer"
        Me.mnuMain_ReconnectToServer.Size = New System.Drawing.Size(186, 22)
        Me.mnuMain_ReconnectToServer.Tag = "-1"
        Me.mnuMain_ReconnectToServer.Text = "Reconnect To Server"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(183, 6)
        '
        'mnuLimit_Exit
        '
        Me.mnuLimit_Exit.Name = "mnuLimit_Exit"
        Me.mnuLimit_Exit.Size = New System.Drawing.Size(186, 22)
        Me.mnuLimit_Exit.Tag = "4"
        Me.mnuLimit_Exit.Text = "E&xit"
        '
        'mnuLimit
        '
        Me.mnuLimit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuApproveLimit, Me.mnuLimit_New, Me.mnuLimit_Approve, Me.mnuViewAllLimit, Me.mnuIndAppReq, Me.mnuRequestAndApprove, Me.mnuUserIDWiseLimit, Me.mnuLimitUpdationLog, Me.mnuMappedIPAddress, Me.mnuClientCodeManagerMismatch, Me.mnuLimitRequestHistory, Me.mnuAllClientMarginLedger, Me.mnuLimitRequestHistoryNew})
        Me.mnuLimit.Name = "mnuLimit"
        Me.mnuLimit.Size = New System.Drawing.Size(40, 21)
        Me.mnuLimit.Tag = "1"
        Me.mnuLimit.Text = "&Limit"
        '
        'mnuApproveLimit
        '
        Me.mnuApproveLimit.Name = "mnuApproveLimit"
        Me.mnuApproveLimit.Size = New System.Drawing.Size(229, 22)
        Me.mnuApproveLimit.Tag = "3"
        Me.mnuApproveLimit.Text = "&Approve Limit Requests"
        '
        'mnuLimit_New
        '
        Me.mnuLimit_New.Name = "mnuLimit_New"
        Me.mnuLimit_New.Size = New System.Drawing.Size(229, 22)
        Me.mnuLimit_New.Tag = "2"
        Me.mnuLimit_New.Text = "&New Limit Request"
        '
        'mnuLimit_Approve
        '
        Me.mnuLimit_Approve.Name = "mnuLimit_Approve"
        Me.mnuLimit_Approve.Size = New System.Drawing.Size(229, 22)
        Me.mnuLimit_Approve.Tag = "30"
        Me.mnuLimit_Approve.Text = "&Approve Limit Requests1"
        '
        'mnuViewAllLimit
        '
        Me.mnuViewAllLimit.Name = "mnuViewAllLimit"
        Me.mnuViewAllLimit.Size = New System.Drawing.Size(229, 22)
        Me.mnuViewAllLimit.Tag = "5"
        Me.mnuViewAllLimit.Text = "View All Limit Requests"
        '
        'mnuIndAppReq
        '
        Me.mnuIndAppReq.Name = "mnuIndAppReq"
        Me.mnuIndAppReq.Size = New System.Drawing.Size(229, 22)
        Me.mnuIndAppReq.Tag = "8"
        Me.mnuIndAppReq.Text = "Individual Approved Request "
        '
        'mnuRequestAndApprove
        '
        Me.mnuRequestAndApprove.Name = "mnuRequestAndApprove"
        Me.mnuRequestAndApprove.Size = New System.Drawing.Size(229, 22)
        Me.mnuRequestAndApprove.Tag = "7"
        Me.mnuRequestAndApprove.Text = "Request and Approve "
        '
        'mnuUserIDWiseLimit
        '
        Me.mnuUserIDWiseLimit.Name = "mnuUserIDWiseLimit"
        Me.mnuUserIDWiseLimit.Size = New System.Drawing.Size(229, 22)
        Me.mnuUserIDWiseLimit.Tag = "12"
        Me.mnuUserIDWiseLimit.Text = "UserID Wise Limit"
        Me.mnuUserIDWiseLimit.Visible = False
        '
        'mnuLimitUpdationLog
        '
        Me.mnuLimitUpdationLog.Name = "mnuLimitUpdationLog"
        Me.mnuLimitUpdationLog.Size = New System.Drawing.Size(229, 22)
        Me.mnuLimitUpdationLog.Tag = "13"
        Me.mnuLimitUpdationLog.Text = "Limit Updation Log"
        '
        'mnuMappedIPAddress
        '
        Me.mnuMappedIPAddress.Name = "mnuMappedIPAddress"
        Me.mnuMappedIPAddress.Size = New System.Drawing.Size(229, 22)
        Me.mnuMappedIPAddress.Tag = "14"
        Me.mnuMappedIPAddress.Text = "Mapped IP Addresses List"
        '
        'mnuClientCodeManagerMismatch
        '
        Me.mnuClientCodeManagerMismatch.Name = "mnuClientCodeManagerMismatch"
        Me.mnuClientCodeManagerMismatch.Size = New System.Drawing.Size(229, 22)
        Me.mnuClientCodeManagerMismatch.Tag = "15"
        Me.mnuClientCodeManagerMismatch.Text = "ClientCode Manager Mismatch"
        '
        'mnuLimitRequestHistory
        '
        Me.mnuLimitRequestHistory.Name = "mnuLimitRequestHistory"
        Me.mnuLimitRequestHistory.Size = New System.Drawing.Size(229, 22)
        Me.mnuLimitRequestHistory.Tag = "16"
        Me.mnuLimitRequestHistory.Text = "Limit Requests History "
        '
        'mnuAllClientMarginLedger
        '
        Me.mnuAllClientMarginLedger.Name = "mnuAllClientMarginLedger"
        Me.mnuAllClientMarginLedger.Size = New System.Drawing.Size(229, 22)
        Me.mnuAllClientMarginLedger.Tag = "17"
        Me.mnuAllClientMarginLedger.Text = "All Client Margin Ledger "
        '
        'mnuLimitRequestHistoryNew
        '
        Me.mnuLimitRequestHistoryNew.Name = "mnuLimitRequestHistoryNew"
        Me.mnuLimitRequestHistoryNew.Size = New System.Drawing.Size(229, 22)
        Me.mnuLimitRequestHistoryNew.Text = "Limit Requests History New"
        '
        'RevenueTrackerToolStripMenuItem
        '
        Me.RevenueTrackerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBaseReport, Me.mnuEntityWiseRT, Me.mnuDateWiseRT, Me.mnuExchWiseBaseReport, Me.mnuRMPerformance})
        Me.RevenueTrackerToolStripMenuItem.Name = "RevenueTrackerToolStripMenuItem"
        Me.RevenueTrackerToolStripMenuItem.Size = New System.Drawing.Size(101, 21)
        Me.RevenueTrackerToolStripMenuItem.Tag = "21"
        Me.RevenueTrackerToolStripMenuItem.Text = "Revenue Tracker"
        Me.RevenueTrackerToolStripMenuItem.Visible = False
        '
        'mnuBaseReport
        '
        Me.mnuBaseReport.Name = "mnuBaseReport"
        Me.mnuBaseReport.Size = New System.Drawing.Size(224, 22)
        Me.mnuBaseReport.Tag = "22"
        Me.mnuBaseReport.Text = "Base Report"
        Me.mnuBaseReport.Visible = False
        '
        'mnuEntityWiseRT
        '
        Me.mnuEntityWiseRT.Name = "mnuEntityWiseRT"
        Me.mnuEntityWiseRT.Size = New System.Drawing.Size(224, 22)
        Me.mnuEntityWiseRT.Tag = "23"
        Me.mnuEntityWiseRT.Text = "Entity Wise Revenue Tracker"
        '
        'mnuDateWiseRT
        '
        Me.mnuDateWiseRT.Name = "mnuDateWiseRT"
        Me.mnuDateWiseRT.Size = New System.Drawing.Size(224, 22)
        Me.mnuDateWiseRT.Tag = "24"
        Me.mnuDateWiseRT.Text = "DateWise Revenue Tracker"
        '
        'mnuExchWiseBaseReport
        '
        Me.mnuExchWiseBaseReport.Name = "mnuExchWiseBaseReport"
        Me.mnuExchWiseBaseReport.Size = New System.Drawing.Size(224, 22)
        Me.mnuExchWiseBaseReport.Text = "Exchange Wise Base Report"
        '
        'mnuRMPerformance
        '
        Me.mnuRMPerformance.Name = "mnuRMPerformance"
        Me.mnuRMPerformance.Size = New System.Drawing.Size(224, 22)
        Me.mnuRMPerformance.Text = "RM Performance"
        '
        'mnuWindow
        '
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Size = New System.Drawing.Size(62, 21)
        Me.mnuWindow.Tag = "50"
        Me.mnuWindow.Text = "&Windows"
        Me.mnuWindow.Visible = False
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAboutUs})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 21)
        Me.mnuHelp.Tag = "-1"
        Me.mnuHelp.Text = "&Help"
        Me.mnuHelp.Visible = False
        '
        'mnuAboutUs
        '
        Me.mnuAboutUs.Name = "mnuAboutUs"
        Me.mnuAboutUs.Size = New System.Drawing.Size(129, 22)
        Me.mnuAboutUs.Tag = "-1"
        Me.mnuAboutUs.Text = "About Us"
        Me.mnuAboutUs.Visible = False
        '
        'txtActivity
        '
        Me.txtActivity.BackColor = System.Drawing.Color.Black
        Me.txtActivity.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtActivity.ForeColor = System.Drawing.Color.SandyBrown
        Me.txtActivity.Location = New System.Drawing.Point(0, 558)
        Me.txtActivity.Multiline = True
        Me.txtActivity.Name = "txtActivity"
        Me.txtActivity.Size = New System.Drawing.Size(1284, 43)
        Me.txtActivity.TabIndex = 3
        '
        'picOnOff
        '
        Me.picOnOff.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picOnOff.BackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.picOnOff.Location = New System.Drawing.Point(1188, 0)
        Me.picOnOff.Name = "picOnOff"
        Me.picOnOff.Size = New System.Drawing.Size(24, 24)
        Me.picOnOff.TabIndex = 8
        Me.picOnOff.TabStop = False
        '
        'tlsSPEX
        '
        Me.tlsSPEX.BackColor = System.Drawing.SystemColors.Control
        Me.tlsSPEX.Enabled = False
        Me.tlsSPEX.GripMargin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.tlsSPEX.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlsSPEX.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.tsbLogin, Me.tsbChangePassword, Me.tsbReconnect, Me.tsbExit, Me.tsbSep1, Me.tsbHelp, Me.tslSmallLogo})
        Me.tlsSPEX.Location = New System.Drawing.Point(0, 25)
        Me.tlsSPEX.Name = "tlsSPEX"
        Me.tlsSPEX.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.tlsSPEX.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tlsSPEX.Size = New System.Drawing.Size(1284, 27)
        Me.tlsSPEX.TabIndex = 41
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(113, 20)
        Me.ToolStripLabel1.Text = "ToolStripLabel1"
        '
        'tsbLogin
        '
        Me.tsbLogin.AccessibleName = "mnuFile_login"
        Me.tsbLogin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbLogin.Image = CType(resources.GetObject("tsbLogin.Image"), System.Drawing.Image)
        Me.tsbLogin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLogin.Name = "tsbLogin"
        Me.tsbLogin.Size = New System.Drawing.Size(23, 20)
        Me.tsbLogin.Text = "Login"
        '
        'tsbChangePassword
        '
        Me.tsbChangePassword.AccessibleName = "mnuFile_ChangePwd"
        Me.tsbChangePassword.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbChangePassword.Image = CType(resources.GetObject("tsbChangePassword.Image"), System.Drawing.Image)
        Me.tsbChangePassword.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbChangePassword.Name = "tsbChangePassword"
        Me.tsbChangePassword.Size = New System.Drawing.Size(23, 20)
        Me.tsbChangePassword.ToolTipText = "Change Password"
        '
        'tsbReconnect
        '
        Me.tsbReconnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbReconnect.Image = CType(resources.GetObject("tsbReconnect.Image"), System.Drawing.Image)
        Me.tsbReconnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReconnect.Name = "tsbReconnect"
        Me.tsbReconnect.Size = New System.Drawing.Size(23, 20)
        Me.tsbReconnect.Text = "ToolStripButton2"
        Me.tsbReconnect.ToolTipText = "Reconnect"
        '
        'tsbExit
        '
        Me.tsbExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExit.Image = CType(resources.GetObject("tsbExit.Image"), System.Drawing.Image)
        Me.tsbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Size = New System.Drawing.Size(23, 20)
        Me.tsbExit.Text = "ToolStripButton3"
        Me.tsbExit.ToolTipText = "Exit Application"
        '
        'tsbSep1
        '
        Me.tsbSep1.Name = "tsbSep1"
        Me.tsbSep1.Size = New System.Drawing.Size(6, 23)
        '
        'tsbHelp
        '
        Me.tsbHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbHelp.Image = CType(resources.GetObject("tsbHelp.Image"), System.Drawing.Image)
        Me.tsbHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHelp.Name = "tsbHelp"
        Me.tsbHelp.Size = New System.Drawing.Size(23, 20)
        Me.tsbHelp.Text = "ToolStripButton17"
        Me.tsbHelp.ToolTipText = "Help"
        '
        'tslSmallLogo
        '
        Me.tslSmallLogo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tslSmallLogo.AutoSize = False
        Me.tslSmallLogo.Name = "tslSmallLogo"
        Me.tslSmallLogo.Size = New System.Drawing.Size(56, 20)
        '
        'picSmallLogo
        '
        Me.picSmallLogo.Location = New System.Drawing.Point(0, -6)
        Me.picSmallLogo.Name = "picSmallLogo"
        Me.picSmallLogo.Size = New System.Drawing.Size(112, 59)
        Me.picSmallLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picSmallLogo.TabIndex = 61
        Me.picSmallLogo.TabStop = False
        '
        'frmMDIClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1284, 601)
        Me.Controls.Add(Me.picSmallLogo)
        Me.Controls.Add(Me.tlsSPEX)
        Me.Controls.Add(Me.picOnOff)
        Me.Controls.Add(Me.txtActivity)
        Me.Controls.Add(Me.mnsLIMIT)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnsLIMIT
        Me.Name = "frmMDIClient"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "xLimitStation"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mnsLIMIT.ResumeLayout(False)
        Me.mnsLIMIT.PerformLayout()
        CType(Me.picOnOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlsSPEX.ResumeLayout(False)
        Me.tlsSPEX.PerformLayout()
        CType(Me.picSmallLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnsLIMIT As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuLimit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLimit_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtActivity As System.Windows.Forms.TextBox
    Friend WithEvents mnuLimit_Approve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewAllLimit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuApproveLimit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRequestAndApprove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIndAppReq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picOnOff As System.Windows.Forms.PictureBox
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChangePassword As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLimit_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserIDWiseLimit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAboutUs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLimitUpdationLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMappedIPAddress As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClientCodeManagerMismatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLimitRequestHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllClientMarginLedger As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RevenueTrackerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBaseReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEntityWiseRT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDateWiseRT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMain_ReconnectToServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExchWiseBaseReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRMPerformance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLimitRequestHistoryNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSPEX As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbLogin As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbChangePassword As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbReconnect As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tslSmallLogo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents picSmallLogo As System.Windows.Forms.PictureBox
End Class
