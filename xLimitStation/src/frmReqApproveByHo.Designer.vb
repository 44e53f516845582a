<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReqApproveByHo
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReqApproveByHo))
        Me.xtbMargin = New xtb.xtb(Me.components)
        Me.btnApprove = New System.Windows.Forms.Button()
        Me.lblMargin = New System.Windows.Forms.Label()
        Me.cmbClientCode = New System.Windows.Forms.ComboBox()
        Me.lblClientCode = New System.Windows.Forms.Label()
        Me.lblBranch = New System.Windows.Forms.Label()
        Me.lblBranchName = New System.Windows.Forms.Label()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.lblClientName = New System.Windows.Forms.Label()
        Me.cmbAddUpdate = New System.Windows.Forms.ComboBox()
        Me.lblDesposit = New System.Windows.Forms.Label()
        Me.lblDepositAmt = New System.Windows.Forms.Label()
        Me.lnlMargin1 = New System.Windows.Forms.Label()
        Me.lblMarginAmt = New System.Windows.Forms.Label()
        Me.lblLimitClosed = New System.Windows.Forms.Label()
        Me.lblSegment = New System.Windows.Forms.Label()
        Me.radEquity = New System.Windows.Forms.RadioButton()
        Me.radCommodity = New System.Windows.Forms.RadioButton()
        Me.radOptions = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'xtbMargin
        '
        Me.xtbMargin.Alignment = xtb.xtb.xAlign.Left
        Me.xtbMargin.AllowNegative = False
        Me.xtbMargin.AllowSpaces = False
        Me.xtbMargin.AllowSplChars = False
        Me.xtbMargin.Appearance = System.Windows.Forms.Appearance.Normal
        Me.xtbMargin.AssocCtl = ""
        Me.xtbMargin.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMargin.BorderStyle1 = 1
        Me.xtbMargin.CaseType = xtb.xtb.eCaseType.xNormal
        Me.xtbMargin.DataType = xtb.xtb.eDataType.xNUMERIC
        Me.xtbMargin.DateMask = "dd/mm/yyyy"
        Me.xtbMargin.DecimalPlaces = CType(0, Short)
        Me.xtbMargin.DefaultText = "0"
        Me.xtbMargin.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbMargin.Editable = True
        Me.xtbMargin.FieldName = ""
        Me.xtbMargin.ForeColor = System.Drawing.Color.Gray
        Me.xtbMargin.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMargin.Location = New System.Drawing.Point(87, 120)
        Me.xtbMargin.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbMargin.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMargin.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMargin.MaintainState = True
        Me.xtbMargin.MaxLength = 7
        Me.xtbMargin.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMargin.Name = "xtbMargin"
        Me.xtbMargin.Persist = False
        Me.xtbMargin.RangeMax = 0.0R
        Me.xtbMargin.RangeMin = 0.0R
        Me.xtbMargin.Required = True
        Me.xtbMargin.SaveData = True
        Me.xtbMargin.Size = New System.Drawing.Size(100, 21)
        Me.xtbMargin.TabIndex = 7
        Me.xtbMargin.TabOnReturnKey = True
        Me.xtbMargin.Text = "0"
        Me.xtbMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbMargin.ValidData = False
        Me.xtbMargin.ValidKeys = ""
        Me.xtbMargin.ValidKeysData = Nothing
        '
        'btnApprove
        '
        Me.btnApprove.Enabled = False
        Me.btnApprove.Location = New System.Drawing.Point(251, 160)
        Me.btnApprove.Name = "btnApprove"
        Me.btnApprove.Size = New System.Drawing.Size(75, 23)
        Me.btnApprove.TabIndex = 15
        Me.btnApprove.Text = "Approve"
        Me.btnApprove.UseVisualStyleBackColor = True
        '
        'lblMargin
        '
        Me.lblMargin.AutoSize = True
        Me.lblMargin.Location = New System.Drawing.Point(6, 123)
        Me.lblMargin.Name = "lblMargin"
        Me.lblMargin.Size = New System.Drawing.Size(78, 13)
        Me.lblMargin.TabIndex = 6
        Me.lblMargin.Text = "AdHoc Amount"
        '
        'cmbClientCode
        '
        Me.cmbClientCode.FormattingEnabled = True
        Me.cmbClientCode.Location = New System.Drawing.Point(87, 19)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(121, 21)
        Me.cmbClientCode.TabIndex = 1
        '
        'lblClientCode
        '
        Me.lblClientCode.AutoSize = True
        Me.lblClientCode.Location = New System.Drawing.Point(25, 23)
        Me.lblClientCode.Name = "lblClientCode"
        Me.lblClientCode.Size = New System.Drawing.Size(59, 13)
        Me.lblClientCode.TabIndex = 0
        Me.lblClientCode.Text = "ClientCode"
        '
        'lblBranch
        '
        Me.lblBranch.AutoSize = True
        Me.lblBranch.Location = New System.Drawing.Point(17, 73)
        Me.lblBranch.Name = "lblBranch"
        Me.lblBranch.Size = New System.Drawing.Size(67, 13)
        Me.lblBranch.TabIndex = 4
        Me.lblBranch.Text = "BranchName"
        '
        'lblBranchName
        '
        Me.lblBranchName.AutoSize = True
        Me.lblBranchName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBranchName.Location = New System.Drawing.Point(87, 73)
        Me.lblBranchName.Name = "lblBranchName"
        Me.lblBranchName.Size = New System.Drawing.Size(44, 13)
        Me.lblBranchName.TabIndex = 5
        Me.lblBranchName.Text = "Label2"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(23, 48)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(61, 13)
        Me.lblClient.TabIndex = 2
        Me.lblClient.Text = "ClientName"
        '
        'lblClientName
        '
        Me.lblClientName.AutoSize = True
        Me.lblClientName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientName.Location = New System.Drawing.Point(87, 48)
        Me.lblClientName.Name = "lblClientName"
        Me.lblClientName.Size = New System.Drawing.Size(44, 13)
        Me.lblClientName.TabIndex = 3
        Me.lblClientName.Text = "Label4"
        '
        'cmbAddUpdate
        '
        Me.cmbAddUpdate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAddUpdate.FormattingEnabled = True
        Me.cmbAddUpdate.Items.AddRange(New Object() {"ADD", "UPDATE"})
        Me.cmbAddUpdate.Location = New System.Drawing.Point(205, 120)
        Me.cmbAddUpdate.Name = "cmbAddUpdate"
        Me.cmbAddUpdate.Size = New System.Drawing.Size(121, 21)
        Me.cmbAddUpdate.TabIndex = 8
        '
        'lblDesposit
        '
        Me.lblDesposit.AutoSize = True
        Me.lblDesposit.Location = New System.Drawing.Point(41, 148)
        Me.lblDesposit.Name = "lblDesposit"
        Me.lblDesposit.Size = New System.Drawing.Size(43, 13)
        Me.lblDesposit.TabIndex = 9
        Me.lblDesposit.Text = "Deposit"
        '
        'lblDepositAmt
        '
        Me.lblDepositAmt.AutoSize = True
        Me.lblDepositAmt.Location = New System.Drawing.Point(87, 148)
        Me.lblDepositAmt.Name = "lblDepositAmt"
        Me.lblDepositAmt.Size = New System.Drawing.Size(13, 13)
        Me.lblDepositAmt.TabIndex = 10
        Me.lblDepositAmt.Text = "0"
        '
        'lnlMargin1
        '
        Me.lnlMargin1.AutoSize = True
        Me.lnlMargin1.Location = New System.Drawing.Point(45, 170)
        Me.lnlMargin1.Name = "lnlMargin1"
        Me.lnlMargin1.Size = New System.Drawing.Size(39, 13)
        Me.lnlMargin1.TabIndex = 11
        Me.lnlMargin1.Text = "Margin"
        '
        'lblMarginAmt
        '
        Me.lblMarginAmt.AutoSize = True
        Me.lblMarginAmt.Location = New System.Drawing.Point(87, 170)
        Me.lblMarginAmt.Name = "lblMarginAmt"
        Me.lblMarginAmt.Size = New System.Drawing.Size(13, 13)
        Me.lblMarginAmt.TabIndex = 12
        Me.lblMarginAmt.Text = "0"
        '
        'lblLimitClosed
        '
        Me.lblLimitClosed.AutoSize = True
        Me.lblLimitClosed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLimitClosed.ForeColor = System.Drawing.Color.Red
        Me.lblLimitClosed.Location = New System.Drawing.Point(248, 22)
        Me.lblLimitClosed.Name = "lblLimitClosed"
        Me.lblLimitClosed.Size = New System.Drawing.Size(44, 13)
        Me.lblLimitClosed.TabIndex = 16
        Me.lblLimitClosed.Text = "Label1"
        Me.lblLimitClosed.Visible = False
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(35, 97)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(49, 13)
        Me.lblSegment.TabIndex = 17
        Me.lblSegment.Text = "Segment"
        '
        'radEquity
        '
        Me.radEquity.AutoSize = True
        Me.radEquity.Location = New System.Drawing.Point(87, 95)
        Me.radEquity.Name = "radEquity"
        Me.radEquity.Size = New System.Drawing.Size(55, 17)
        Me.radEquity.TabIndex = 18
        Me.radEquity.TabStop = True
        Me.radEquity.Text = "Equity"
        Me.radEquity.UseVisualStyleBackColor = True
        Me.radEquity.Visible = False
        '
        'radCommodity
        '
        Me.radCommodity.AutoSize = True
        Me.radCommodity.Location = New System.Drawing.Point(148, 97)
        Me.radCommodity.Name = "radCommodity"
        Me.radCommodity.Size = New System.Drawing.Size(78, 17)
        Me.radCommodity.TabIndex = 19
        Me.radCommodity.TabStop = True
        Me.radCommodity.Text = "Commodity"
        Me.radCommodity.UseVisualStyleBackColor = True
        Me.radCommodity.Visible = False
        '
        'radOptions
        '
        Me.radOptions.AutoSize = True
        Me.radOptions.Location = New System.Drawing.Point(232, 97)
        Me.radOptions.Name = "radOptions"
        Me.radOptions.Size = New System.Drawing.Size(62, 17)
        Me.radOptions.TabIndex = 20
        Me.radOptions.TabStop = True
        Me.radOptions.Text = "Options"
        Me.radOptions.UseVisualStyleBackColor = True
        '
        'frmReqApproveByHo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(332, 192)
        Me.Controls.Add(Me.radOptions)
        Me.Controls.Add(Me.radCommodity)
        Me.Controls.Add(Me.radEquity)
        Me.Controls.Add(Me.lblSegment)
        Me.Controls.Add(Me.lblLimitClosed)
        Me.Controls.Add(Me.lblMarginAmt)
        Me.Controls.Add(Me.lnlMargin1)
        Me.Controls.Add(Me.lblDepositAmt)
        Me.Controls.Add(Me.lblDesposit)
        Me.Controls.Add(Me.cmbAddUpdate)
        Me.Controls.Add(Me.lblClientName)
        Me.Controls.Add(Me.lblClient)
        Me.Controls.Add(Me.lblBranchName)
        Me.Controls.Add(Me.lblBranch)
        Me.Controls.Add(Me.lblClientCode)
        Me.Controls.Add(Me.cmbClientCode)
        Me.Controls.Add(Me.lblMargin)
        Me.Controls.Add(Me.btnApprove)
        Me.Controls.Add(Me.xtbMargin)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmReqApproveByHo"
        Me.Tag = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents xtbMargin As xtb.xtb
    Friend WithEvents btnApprove As System.Windows.Forms.Button
    Friend WithEvents lblMargin As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblClientCode As System.Windows.Forms.Label
    Friend WithEvents lblBranch As System.Windows.Forms.Label
    Friend WithEvents lblBranchName As System.Windows.Forms.Label
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents lblClientName As System.Windows.Forms.Label
    Friend WithEvents cmbAddUpdate As System.Windows.Forms.ComboBox
    Friend WithEvents lblDesposit As System.Windows.Forms.Label
    Friend WithEvents lblDepositAmt As System.Windows.Forms.Label
    Friend WithEvents lnlMargin1 As System.Windows.Forms.Label
    Friend WithEvents lblMarginAmt As System.Windows.Forms.Label
    Friend WithEvents lblLimitClosed As System.Windows.Forms.Label
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents radEquity As System.Windows.Forms.RadioButton
    Friend WithEvents radCommodity As System.Windows.Forms.RadioButton
    Friend WithEvents radOptions As System.Windows.Forms.RadioButton
End Class
