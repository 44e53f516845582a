<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewAllLimit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewAllLimit))
        Me.cfgViewAllLimit = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chkPending = New System.Windows.Forms.CheckBox
        Me.chkApproved = New System.Windows.Forms.CheckBox
        Me.chkPartlyApproved = New System.Windows.Forms.CheckBox
        Me.chkRejected = New System.Windows.Forms.CheckBox
        Me.cfgSingleClient = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblSelect = New System.Windows.Forms.Label
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpDepositCash = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpSpace = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpDepositFNO = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpTotalLimit = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpLimitAvailed = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpAvailableLimit = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.cfgViewAllLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgSingleClient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgViewAllLimit
        '
        Me.cfgViewAllLimit.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgViewAllLimit.ColumnInfo = "3,1,0,0,0,90,Columns:"
        Me.cfgViewAllLimit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgViewAllLimit.Location = New System.Drawing.Point(0, 0)
        Me.cfgViewAllLimit.Name = "cfgViewAllLimit"
        Me.cfgViewAllLimit.Rows.Count = 1
        Me.cfgViewAllLimit.Rows.DefaultSize = 18
        Me.cfgViewAllLimit.Size = New System.Drawing.Size(1012, 447)
        Me.cfgViewAllLimit.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgViewAllLimit.Styles"))
        Me.cfgViewAllLimit.TabIndex = 0
        Me.cfgViewAllLimit.Tag = "NewLimitReqTest"
        '
        'chkPending
        '
        Me.chkPending.AutoSize = True
        Me.chkPending.Checked = True
        Me.chkPending.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPending.Location = New System.Drawing.Point(41, 5)
        Me.chkPending.Name = "chkPending"
        Me.chkPending.Size = New System.Drawing.Size(64, 17)
        Me.chkPending.TabIndex = 2
        Me.chkPending.Text = "Pending"
        Me.chkPending.UseVisualStyleBackColor = True
        '
        'chkApproved
        '
        Me.chkApproved.AutoSize = True
        Me.chkApproved.Location = New System.Drawing.Point(111, 5)
        Me.chkApproved.Name = "chkApproved"
        Me.chkApproved.Size = New System.Drawing.Size(73, 17)
        Me.chkApproved.TabIndex = 3
        Me.chkApproved.Text = "Approved"
        Me.chkApproved.UseVisualStyleBackColor = True
        '
        'chkPartlyApproved
        '
        Me.chkPartlyApproved.AutoSize = True
        Me.chkPartlyApproved.Location = New System.Drawing.Point(190, 5)
        Me.chkPartlyApproved.Name = "chkPartlyApproved"
        Me.chkPartlyApproved.Size = New System.Drawing.Size(104, 17)
        Me.chkPartlyApproved.TabIndex = 4
        Me.chkPartlyApproved.Text = "Partly Approved"
        Me.chkPartlyApproved.UseVisualStyleBackColor = True
        '
        'chkRejected
        '
        Me.chkRejected.AutoSize = True
        Me.chkRejected.Location = New System.Drawing.Point(300, 5)
        Me.chkRejected.Name = "chkRejected"
        Me.chkRejected.Size = New System.Drawing.Size(69, 17)
        Me.chkRejected.TabIndex = 5
        Me.chkRejected.Text = "Rejected"
        Me.chkRejected.UseVisualStyleBackColor = True
        '
        'cfgSingleClient
        '
        Me.cfgSingleClient.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgSingleClient.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.cfgSingleClient.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSingleClient.Location = New System.Drawing.Point(0, 0)
        Me.cfgSingleClient.Name = "cfgSingleClient"
        Me.cfgSingleClient.Rows.Count = 1
        Me.cfgSingleClient.Rows.DefaultSize = 18
        Me.cfgSingleClient.Size = New System.Drawing.Size(1012, 187)
        Me.cfgSingleClient.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgSingleClient.Styles"))
        Me.cfgSingleClient.TabIndex = 6
        Me.cfgSingleClient.Tag = "DetailGridClientWise"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(1012, 708)
        Me.SplitContainer1.SplitterDistance = 488
        Me.SplitContainer1.TabIndex = 8
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.cfgViewAllLimit)
        Me.SplitContainer2.Size = New System.Drawing.Size(1012, 488)
        Me.SplitContainer2.SplitterDistance = 37
        Me.SplitContainer2.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblSelect)
        Me.Panel1.Controls.Add(Me.chkRejected)
        Me.Panel1.Controls.Add(Me.chkPending)
        Me.Panel1.Controls.Add(Me.chkApproved)
        Me.Panel1.Controls.Add(Me.chkPartlyApproved)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1012, 37)
        Me.Panel1.TabIndex = 9
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(3, 6)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(36, 13)
        Me.lblSelect.TabIndex = 6
        Me.lblSelect.Text = "Select"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.cfgSingleClient)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.StatusStrip1)
        Me.SplitContainer3.Size = New System.Drawing.Size(1012, 216)
        Me.SplitContainer3.SplitterDistance = 187
        Me.SplitContainer3.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpDepositCash, Me.tlpSpace, Me.tlpDepositFNO, Me.ToolStripStatusLabel1, Me.tlpTotalLimit, Me.ToolStripStatusLabel2, Me.tlpLimitAvailed, Me.ToolStripStatusLabel3, Me.tlpAvailableLimit})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 3)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1012, 22)
        Me.StatusStrip1.TabIndex = 3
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
        Me.tlpSpace.ToolTipText = "                                                                                      " & _
            "        "
        '
        'tlpDepositFNO
        '
        Me.tlpDepositFNO.BackColor = System.Drawing.Color.Black
        Me.tlpDepositFNO.ForeColor = System.Drawing.Color.Lime
        Me.tlpDepositFNO.Name = "tlpDepositFNO"
        Me.tlpDepositFNO.Size = New System.Drawing.Size(46, 17)
        Me.tlpDepositFNO.Text = "Margin :"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(46, 17)
        Me.ToolStripStatusLabel1.Text = "             "
        '
        'tlpTotalLimit
        '
        Me.tlpTotalLimit.ActiveLinkColor = System.Drawing.Color.Red
        Me.tlpTotalLimit.BackColor = System.Drawing.Color.Black
        Me.tlpTotalLimit.ForeColor = System.Drawing.Color.Lime
        Me.tlpTotalLimit.Name = "tlpTotalLimit"
        Me.tlpTotalLimit.Size = New System.Drawing.Size(62, 17)
        Me.tlpTotalLimit.Text = "Total Limit :"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(52, 17)
        Me.ToolStripStatusLabel2.Text = "               "
        Me.ToolStripStatusLabel2.ToolTipText = "                          "
        '
        'tlpLimitAvailed
        '
        Me.tlpLimitAvailed.BackColor = System.Drawing.Color.Black
        Me.tlpLimitAvailed.ForeColor = System.Drawing.Color.Lime
        Me.tlpLimitAvailed.Name = "tlpLimitAvailed"
        Me.tlpLimitAvailed.Size = New System.Drawing.Size(73, 17)
        Me.tlpLimitAvailed.Text = "Limit Availed :"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(52, 17)
        Me.ToolStripStatusLabel3.Text = "               "
        '
        'tlpAvailableLimit
        '
        Me.tlpAvailableLimit.BackColor = System.Drawing.Color.Black
        Me.tlpAvailableLimit.ForeColor = System.Drawing.Color.Lime
        Me.tlpAvailableLimit.Name = "tlpAvailableLimit"
        Me.tlpAvailableLimit.Size = New System.Drawing.Size(81, 17)
        Me.tlpAvailableLimit.Text = "Available Limit :"
        '
        'frmViewAllLimit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(1012, 708)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewAllLimit"
        Me.Text = "View All Limit"
        CType(Me.cfgViewAllLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgSingleClient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        Me.SplitContainer3.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cfgViewAllLimit As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkPending As System.Windows.Forms.CheckBox
    Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartlyApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkRejected As System.Windows.Forms.CheckBox
    Friend WithEvents cfgSingleClient As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpDepositCash As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpSpace As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpDepositFNO As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpTotalLimit As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpLimitAvailed As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpAvailableLimit As System.Windows.Forms.ToolStripStatusLabel
End Class
