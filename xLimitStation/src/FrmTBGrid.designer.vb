<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTBGrid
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTBGrid))
        Me.cmbStatus = New System.Windows.Forms.ComboBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpDepositCash = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpSpace = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpDepositFNO = New System.Windows.Forms.ToolStripStatusLabel
        Me.tblSpace1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpExposureLimit = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpSpaces = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        Me.cmnuFileToXL = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuXL = New System.Windows.Forms.ToolStripMenuItem
        Me.chkselect = New System.Windows.Forms.CheckBox
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.ctbtest = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.btnApprove = New System.Windows.Forms.Button
        Me.btnPartlyApproved = New System.Windows.Forms.Button
        Me.btnReject = New System.Windows.Forms.Button
        Me.grpLimitRequest = New System.Windows.Forms.GroupBox
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.chkPending = New System.Windows.Forms.CheckBox
        Me.chkRejected = New System.Windows.Forms.CheckBox
        Me.chkApproved = New System.Windows.Forms.CheckBox
        Me.chkPartlyApproved = New System.Windows.Forms.CheckBox
        Me.grpStatus = New System.Windows.Forms.GroupBox
        Me.btnSearch = New System.Windows.Forms.Button
        Me.cmbSearchOption = New System.Windows.Forms.ComboBox
        Me.cmbSearchBy = New System.Windows.Forms.ComboBox
        Me.grpSearchBy = New System.Windows.Forms.GroupBox
        Me.grpView = New System.Windows.Forms.GroupBox
        Me.OptV = New System.Windows.Forms.RadioButton
        Me.OptMulti = New System.Windows.Forms.RadioButton
        Me.OptSingle = New System.Windows.Forms.RadioButton
        Me.StatusStrip1.SuspendLayout()
        Me.cmnuFileToXL.SuspendLayout()
        CType(Me.ctbtest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLimitRequest.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.grpSearchBy.SuspendLayout()
        Me.grpView.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbStatus
        '
        Me.cmbStatus.Location = New System.Drawing.Point(0, 0)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(121, 21)
        Me.cmbStatus.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpDepositCash, Me.tlpSpace, Me.tlpDepositFNO, Me.tblSpace1, Me.tlpExposureLimit, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.tlpSpaces, Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 624)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1180, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tlpDepositCash
        '
        Me.tlpDepositCash.BackColor = System.Drawing.Color.Black
        Me.tlpDepositCash.ForeColor = System.Drawing.Color.Lime
        Me.tlpDepositCash.Name = "tlpDepositCash"
        Me.tlpDepositCash.Size = New System.Drawing.Size(77, 17)
        Me.tlpDepositCash.Text = "Deposit Cash :"
        '
        'tlpSpace
        '
        Me.tlpSpace.BackColor = System.Drawing.Color.Transparent
        Me.tlpSpace.Name = "tlpSpace"
        Me.tlpSpace.Size = New System.Drawing.Size(37, 17)
        Me.tlpSpace.Text = "          "
        Me.tlpSpace.ToolTipText = "                                                                                              "
        '
        'tlpDepositFNO
        '
        Me.tlpDepositFNO.BackColor = System.Drawing.Color.Black
        Me.tlpDepositFNO.ForeColor = System.Drawing.Color.Lime
        Me.tlpDepositFNO.Name = "tlpDepositFNO"
        Me.tlpDepositFNO.Size = New System.Drawing.Size(74, 17)
        Me.tlpDepositFNO.Text = "Deposit FNO :"
        '
        'tblSpace1
        '
        Me.tblSpace1.Name = "tblSpace1"
        Me.tblSpace1.Size = New System.Drawing.Size(37, 17)
        Me.tblSpace1.Text = "          "
        '
        'tlpExposureLimit
        '
        Me.tlpExposureLimit.BackColor = System.Drawing.Color.Black
        Me.tlpExposureLimit.ForeColor = System.Drawing.Color.Lime
        Me.tlpExposureLimit.Name = "tlpExposureLimit"
        Me.tlpExposureLimit.Size = New System.Drawing.Size(59, 17)
        Me.tlpExposureLimit.Text = "Exposure :"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(121, 17)
        Me.ToolStripStatusLabel1.Text = "                                      "
        Me.ToolStripStatusLabel1.ToolTipText = "                  "
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.Color.Black
        Me.ToolStripStatusLabel2.ForeColor = System.Drawing.Color.Lime
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(622, 17)
        Me.ToolStripStatusLabel2.Text = "Press F5 To Approve,F6 To Partly Approve ,F7 For Reject Limit Request. Press F2 " & _
            "For Edit Cells. Ctrl+R For Predefined Reasons"
        '
        'tlpSpaces
        '
        Me.tlpSpaces.BackColor = System.Drawing.Color.Transparent
        Me.tlpSpaces.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpSpaces.Name = "tlpSpaces"
        Me.tlpSpaces.Size = New System.Drawing.Size(19, 17)
        Me.tlpSpaces.Text = "    "
        '
        'tlpTotalRecords
        '
        Me.tlpTotalRecords.BackColor = System.Drawing.Color.Black
        Me.tlpTotalRecords.ForeColor = System.Drawing.Color.Lime
        Me.tlpTotalRecords.Name = "tlpTotalRecords"
        Me.tlpTotalRecords.Size = New System.Drawing.Size(91, 17)
        Me.tlpTotalRecords.Text = "Total Records -> "
        '
        'cmnuFileToXL
        '
        Me.cmnuFileToXL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuXL})
        Me.cmnuFileToXL.Name = "cmnuFileToXL"
        Me.cmnuFileToXL.Size = New System.Drawing.Size(149, 26)
        '
        'cmnuXL
        '
        Me.cmnuXL.Name = "cmnuXL"
        Me.cmnuXL.Size = New System.Drawing.Size(148, 22)
        Me.cmnuXL.Text = "Export TO XL"
        Me.cmnuXL.Visible = False
        '
        'chkselect
        '
        Me.chkselect.Location = New System.Drawing.Point(0, 0)
        Me.chkselect.Name = "chkselect"
        Me.chkselect.Size = New System.Drawing.Size(104, 24)
        Me.chkselect.TabIndex = 0
        '
        'ctbtest
        '
        Me.ctbtest.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctbtest.CaptionHeight = 17
        Me.ctbtest.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
        Me.ctbtest.GroupByCaption = "Drag a column header here to group by that column"
        Me.ctbtest.Images.Add(CType(resources.GetObject("ctbtest.Images"), System.Drawing.Image))
        Me.ctbtest.LinesPerRow = 2
        Me.ctbtest.Location = New System.Drawing.Point(0, 51)
        Me.ctbtest.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.ctbtest.Name = "ctbtest"
        Me.ctbtest.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.ctbtest.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.ctbtest.PreviewInfo.ZoomFactor = 75
        Me.ctbtest.PrintInfo.PageSettings = CType(resources.GetObject("ctbtest.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.ctbtest.RecordSelectorWidth = 17
        Me.ctbtest.RowDivider.Color = System.Drawing.Color.DarkGray
        Me.ctbtest.RowDivider.Style = C1.Win.C1TrueDBGrid.LineStyleEnum.[Single]
        Me.ctbtest.RowHeight = 15
        Me.ctbtest.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.ctbtest.Size = New System.Drawing.Size(1180, 570)
        Me.ctbtest.TabIndex = 5
        Me.ctbtest.Text = "C1TrueDBGrid1"
        Me.ctbtest.PropBag = resources.GetString("ctbtest.PropBag")
        '
        'btnApprove
        '
        Me.btnApprove.Location = New System.Drawing.Point(81, 12)
        Me.btnApprove.Name = "btnApprove"
        Me.btnApprove.Size = New System.Drawing.Size(58, 23)
        Me.btnApprove.TabIndex = 6
        Me.btnApprove.Text = "&App"
        Me.btnApprove.UseVisualStyleBackColor = True
        '
        'btnPartlyApproved
        '
        Me.btnPartlyApproved.Location = New System.Drawing.Point(145, 12)
        Me.btnPartlyApproved.Name = "btnPartlyApproved"
        Me.btnPartlyApproved.Size = New System.Drawing.Size(58, 23)
        Me.btnPartlyApproved.TabIndex = 7
        Me.btnPartlyApproved.Text = "&Part App"
        Me.btnPartlyApproved.UseVisualStyleBackColor = True
        '
        'btnReject
        '
        Me.btnReject.Location = New System.Drawing.Point(209, 12)
        Me.btnReject.Name = "btnReject"
        Me.btnReject.Size = New System.Drawing.Size(58, 23)
        Me.btnReject.TabIndex = 8
        Me.btnReject.Text = "&Reject"
        Me.btnReject.UseVisualStyleBackColor = True
        '
        'grpLimitRequest
        '
        Me.grpLimitRequest.Controls.Add(Me.btnApprove)
        Me.grpLimitRequest.Controls.Add(Me.chkSelectAll)
        Me.grpLimitRequest.Controls.Add(Me.btnReject)
        Me.grpLimitRequest.Controls.Add(Me.btnPartlyApproved)
        Me.grpLimitRequest.Location = New System.Drawing.Point(12, 4)
        Me.grpLimitRequest.Name = "grpLimitRequest"
        Me.grpLimitRequest.Size = New System.Drawing.Size(277, 41)
        Me.grpLimitRequest.TabIndex = 9
        Me.grpLimitRequest.TabStop = False
        Me.grpLimitRequest.Text = "Request"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(6, 16)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(69, 17)
        Me.chkSelectAll.TabIndex = 11
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'chkPending
        '
        Me.chkPending.AutoSize = True
        Me.chkPending.Location = New System.Drawing.Point(6, 18)
        Me.chkPending.Name = "chkPending"
        Me.chkPending.Size = New System.Drawing.Size(64, 17)
        Me.chkPending.TabIndex = 10
        Me.chkPending.Text = "Pending"
        Me.chkPending.UseVisualStyleBackColor = True
        '
        'chkRejected
        '
        Me.chkRejected.AutoSize = True
        Me.chkRejected.Location = New System.Drawing.Point(198, 18)
        Me.chkRejected.Name = "chkRejected"
        Me.chkRejected.Size = New System.Drawing.Size(42, 17)
        Me.chkRejected.TabIndex = 12
        Me.chkRejected.Text = "Rej"
        Me.chkRejected.UseVisualStyleBackColor = True
        '
        'chkApproved
        '
        Me.chkApproved.AutoSize = True
        Me.chkApproved.Location = New System.Drawing.Point(76, 18)
        Me.chkApproved.Name = "chkApproved"
        Me.chkApproved.Size = New System.Drawing.Size(45, 17)
        Me.chkApproved.TabIndex = 13
        Me.chkApproved.Text = "App"
        Me.chkApproved.UseVisualStyleBackColor = True
        '
        'chkPartlyApproved
        '
        Me.chkPartlyApproved.AutoSize = True
        Me.chkPartlyApproved.Location = New System.Drawing.Point(124, 18)
        Me.chkPartlyApproved.Name = "chkPartlyApproved"
        Me.chkPartlyApproved.Size = New System.Drawing.Size(73, 17)
        Me.chkPartlyApproved.TabIndex = 14
        Me.chkPartlyApproved.Text = "PartlyApp"
        Me.chkPartlyApproved.UseVisualStyleBackColor = True
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.chkPending)
        Me.grpStatus.Controls.Add(Me.chkApproved)
        Me.grpStatus.Controls.Add(Me.chkRejected)
        Me.grpStatus.Controls.Add(Me.chkPartlyApproved)
        Me.grpStatus.Location = New System.Drawing.Point(295, 4)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(246, 41)
        Me.grpStatus.TabIndex = 15
        Me.grpStatus.TabStop = False
        Me.grpStatus.Text = "Status"
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(322, 14)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(53, 23)
        Me.btnSearch.TabIndex = 18
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'cmbSearchOption
        '
        Me.cmbSearchOption.FormattingEnabled = True
        Me.cmbSearchOption.Location = New System.Drawing.Point(6, 16)
        Me.cmbSearchOption.Name = "cmbSearchOption"
        Me.cmbSearchOption.Size = New System.Drawing.Size(121, 21)
        Me.cmbSearchOption.TabIndex = 19
        '
        'cmbSearchBy
        '
        Me.cmbSearchBy.FormattingEnabled = True
        Me.cmbSearchBy.Location = New System.Drawing.Point(133, 16)
        Me.cmbSearchBy.Name = "cmbSearchBy"
        Me.cmbSearchBy.Size = New System.Drawing.Size(183, 21)
        Me.cmbSearchBy.TabIndex = 20
        '
        'grpSearchBy
        '
        Me.grpSearchBy.Controls.Add(Me.cmbSearchOption)
        Me.grpSearchBy.Controls.Add(Me.cmbSearchBy)
        Me.grpSearchBy.Controls.Add(Me.btnSearch)
        Me.grpSearchBy.Location = New System.Drawing.Point(677, 4)
        Me.grpSearchBy.Name = "grpSearchBy"
        Me.grpSearchBy.Size = New System.Drawing.Size(382, 41)
        Me.grpSearchBy.TabIndex = 21
        Me.grpSearchBy.TabStop = False
        Me.grpSearchBy.Text = "SearchBy"
        '
        'grpView
        '
        Me.grpView.Controls.Add(Me.OptV)
        Me.grpView.Controls.Add(Me.OptMulti)
        Me.grpView.Controls.Add(Me.OptSingle)
        Me.grpView.Location = New System.Drawing.Point(552, 4)
        Me.grpView.Name = "grpView"
        Me.grpView.Size = New System.Drawing.Size(110, 40)
        Me.grpView.TabIndex = 22
        Me.grpView.TabStop = False
        Me.grpView.Text = "View"
        '
        'OptV
        '
        Me.OptV.AutoSize = True
        Me.OptV.Location = New System.Drawing.Point(77, 16)
        Me.OptV.Name = "OptV"
        Me.OptV.Size = New System.Drawing.Size(32, 17)
        Me.OptV.TabIndex = 2
        Me.OptV.Text = "H"
        Me.OptV.UseVisualStyleBackColor = True
        '
        'OptMulti
        '
        Me.OptMulti.AutoSize = True
        Me.OptMulti.Checked = True
        Me.OptMulti.Location = New System.Drawing.Point(43, 16)
        Me.OptMulti.Name = "OptMulti"
        Me.OptMulti.Size = New System.Drawing.Size(33, 17)
        Me.OptMulti.TabIndex = 1
        Me.OptMulti.TabStop = True
        Me.OptMulti.Text = "M"
        Me.OptMulti.UseVisualStyleBackColor = True
        '
        'OptSingle
        '
        Me.OptSingle.AutoSize = True
        Me.OptSingle.Location = New System.Drawing.Point(8, 17)
        Me.OptSingle.Name = "OptSingle"
        Me.OptSingle.Size = New System.Drawing.Size(31, 17)
        Me.OptSingle.TabIndex = 0
        Me.OptSingle.Text = "S"
        Me.OptSingle.UseVisualStyleBackColor = True
        '
        'FrmTBGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(1180, 646)
        Me.ContextMenuStrip = Me.cmnuFileToXL
        Me.Controls.Add(Me.grpView)
        Me.Controls.Add(Me.grpSearchBy)
        Me.Controls.Add(Me.ctbtest)
        Me.Controls.Add(Me.grpStatus)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grpLimitRequest)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FrmTBGrid"
        Me.Text = "Approve Limit"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.cmnuFileToXL.ResumeLayout(False)
        CType(Me.ctbtest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLimitRequest.ResumeLayout(False)
        Me.grpLimitRequest.PerformLayout()
        Me.grpStatus.ResumeLayout(False)
        Me.grpStatus.PerformLayout()
        Me.grpSearchBy.ResumeLayout(False)
        Me.grpView.ResumeLayout(False)
        Me.grpView.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpDepositCash As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpSpace As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpDepositFNO As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmnuFileToXL As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuXL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkselect As New System.Windows.Forms.CheckBox
    Friend WithEvents ctbtest As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnApprove As System.Windows.Forms.Button
    Friend WithEvents btnPartlyApproved As System.Windows.Forms.Button
    Friend WithEvents btnReject As System.Windows.Forms.Button
    Friend WithEvents grpLimitRequest As System.Windows.Forms.GroupBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkPending As System.Windows.Forms.CheckBox
    Friend WithEvents chkRejected As System.Windows.Forms.CheckBox
    Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartlyApproved As System.Windows.Forms.CheckBox
    Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents tlpSpaces As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmbSearchOption As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSearchBy As System.Windows.Forms.ComboBox
    Friend WithEvents grpSearchBy As System.Windows.Forms.GroupBox
    Friend WithEvents tlpExposureLimit As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tblSpace1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents grpView As System.Windows.Forms.GroupBox
    Friend WithEvents OptV As System.Windows.Forms.RadioButton
    Friend WithEvents OptMulti As System.Windows.Forms.RadioButton
    Friend WithEvents OptSingle As System.Windows.Forms.RadioButton
End Class
