<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLimitStationForHo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimitStationForHo))
        Me.cfgViewAllLimit = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpDepositCash = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpSpace = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlpDepositFNO = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblSelect = New System.Windows.Forms.Label
        Me.chkPending = New System.Windows.Forms.CheckBox
        Me.chkApproved = New System.Windows.Forms.CheckBox
        Me.chkPartlyApproved = New System.Windows.Forms.CheckBox
        Me.chkRejected = New System.Windows.Forms.CheckBox
        Me.cmbStatus = New System.Windows.Forms.ComboBox
        CType(Me.cfgViewAllLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgViewAllLimit
        '
        Me.cfgViewAllLimit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cfgViewAllLimit.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.cfgViewAllLimit.Location = New System.Drawing.Point(0, 36)
        Me.cfgViewAllLimit.Name = "cfgViewAllLimit"
        Me.cfgViewAllLimit.Rows.Count = 1
        Me.cfgViewAllLimit.Rows.DefaultSize = 18
        Me.cfgViewAllLimit.Size = New System.Drawing.Size(1012, 647)
        Me.cfgViewAllLimit.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgViewAllLimit.Styles"))
        Me.cfgViewAllLimit.TabIndex = 1
        Me.cfgViewAllLimit.Tag = "ViewAllLimit1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpDepositCash, Me.tlpSpace, Me.tlpDepositFNO, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 686)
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
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(373, 17)
        Me.ToolStripStatusLabel1.Text = "                                                                                                                          "
        Me.ToolStripStatusLabel1.ToolTipText = "                  "
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(409, 17)
        Me.ToolStripStatusLabel2.Text = "Press F4 For Submit Request,F5 For Approve,F6 For  Partly Approve, F7 For Reject"
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(12, 9)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(36, 13)
        Me.lblSelect.TabIndex = 4
        Me.lblSelect.Text = "Select"
        '
        'chkPending
        '
        Me.chkPending.AutoSize = True
        Me.chkPending.Location = New System.Drawing.Point(56, 8)
        Me.chkPending.Name = "chkPending"
        Me.chkPending.Size = New System.Drawing.Size(64, 17)
        Me.chkPending.TabIndex = 5
        Me.chkPending.Text = "Pending"
        Me.chkPending.UseVisualStyleBackColor = True
        '
        'chkApproved
        '
        Me.chkApproved.AutoSize = True
        Me.chkApproved.Location = New System.Drawing.Point(126, 8)
        Me.chkApproved.Name = "chkApproved"
        Me.chkApproved.Size = New System.Drawing.Size(73, 17)
        Me.chkApproved.TabIndex = 6
        Me.chkApproved.Text = "Approved"
        Me.chkApproved.UseVisualStyleBackColor = True
        '
        'chkPartlyApproved
        '
        Me.chkPartlyApproved.AutoSize = True
        Me.chkPartlyApproved.Location = New System.Drawing.Point(205, 8)
        Me.chkPartlyApproved.Name = "chkPartlyApproved"
        Me.chkPartlyApproved.Size = New System.Drawing.Size(104, 17)
        Me.chkPartlyApproved.TabIndex = 7
        Me.chkPartlyApproved.Text = "Partly Approved"
        Me.chkPartlyApproved.UseVisualStyleBackColor = True
        '
        'chkRejected
        '
        Me.chkRejected.AutoSize = True
        Me.chkRejected.Location = New System.Drawing.Point(315, 8)
        Me.chkRejected.Name = "chkRejected"
        Me.chkRejected.Size = New System.Drawing.Size(69, 17)
        Me.chkRejected.TabIndex = 8
        Me.chkRejected.Text = "Rejected"
        Me.chkRejected.UseVisualStyleBackColor = True
        '
        'cmbStatus
        '
        Me.cmbStatus.Location = New System.Drawing.Point(0, 0)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(121, 21)
        Me.cmbStatus.TabIndex = 0
        '
        'frmLimitStationForHo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(1012, 708)
        Me.Controls.Add(Me.chkRejected)
        Me.Controls.Add(Me.chkPartlyApproved)
        Me.Controls.Add(Me.chkApproved)
        Me.Controls.Add(Me.chkPending)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cfgViewAllLimit)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmLimitStationForHo"
        Me.Text = "Limit Station Ho"
        CType(Me.cfgViewAllLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgViewAllLimit As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpDepositCash As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpSpace As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlpDepositFNO As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents chkPending As System.Windows.Forms.CheckBox
    Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartlyApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkRejected As System.Windows.Forms.CheckBox
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
End Class
