<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLimitStation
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimitStation))
        Me.cfgParams = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cmnuGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuCancel = New System.Windows.Forms.ToolStripMenuItem
        Me.lblClientCode = New System.Windows.Forms.Label
        Me.cmbClientCode = New System.Windows.Forms.ComboBox
        Me.lblBranchName = New System.Windows.Forms.Label
        Me.lblBranch = New System.Windows.Forms.Label
        Me.lblChequeNo = New System.Windows.Forms.Label
        Me.lblMode = New System.Windows.Forms.Label
        Me.xtbChequeNo = New xtb.xtb(Me.components)
        Me.cmbMode = New System.Windows.Forms.ComboBox
        Me.cmbBankName = New System.Windows.Forms.ComboBox
        Me.lblBankName = New System.Windows.Forms.Label
        Me.lblChequeDate = New System.Windows.Forms.Label
        Me.dtpForBankCheque = New System.Windows.Forms.DateTimePicker
        Me.lblBranchRemarks = New System.Windows.Forms.Label
        Me.xtbBranchRemarks = New xtb.xtb(Me.components)
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.picImageUploaded = New System.Windows.Forms.PictureBox
        Me.lblUploadChequeImage = New System.Windows.Forms.Label
        Me.xtbFilePath = New xtb.xtb(Me.components)
        Me.lblclname = New System.Windows.Forms.Label
        Me.lblclientname = New System.Windows.Forms.Label
        Me.lblMargin = New System.Windows.Forms.Label
        Me.xtbLimitAmount = New xtb.xtb(Me.components)
        Me.grpAmount = New System.Windows.Forms.GroupBox
        Me.lblNoOfTimesOpt = New System.Windows.Forms.Label
        Me.XtbExpo = New xtb.xtb(Me.components)
        Me.xtbEquity = New xtb.xtb(Me.components)
        Me.lblMorningLimit = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblNoOfTimes = New System.Windows.Forms.Label
        Me.radOptions = New System.Windows.Forms.RadioButton
        Me.lblMarginAmt = New System.Windows.Forms.Label
        Me.radCommodity = New System.Windows.Forms.RadioButton
        Me.radEquity = New System.Windows.Forms.RadioButton
        Me.lblSegment = New System.Windows.Forms.Label
        Me.lblLimitClosed = New System.Windows.Forms.Label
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
        CType(Me.cfgParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuGrid.SuspendLayout()
        CType(Me.picImageUploaded, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAmount.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgParams
        '
        Me.cfgParams.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cfgParams.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgParams.Location = New System.Drawing.Point(0, 233)
        Me.cfgParams.Name = "cfgParams"
        Me.cfgParams.Rows.Count = 1
        Me.cfgParams.Rows.DefaultSize = 18
        Me.cfgParams.Size = New System.Drawing.Size(857, 224)
        Me.cfgParams.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgParams.Styles"))
        Me.cfgParams.TabIndex = 1
        Me.cfgParams.Tag = "NewLimitReqTest"
        '
        'cmnuGrid
        '
        Me.cmnuGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuCancel})
        Me.cmnuGrid.Name = "cmnuGrid"
        Me.cmnuGrid.Size = New System.Drawing.Size(118, 26)
        '
        'cmnuCancel
        '
        Me.cmnuCancel.Name = "cmnuCancel"
        Me.cmnuCancel.Size = New System.Drawing.Size(117, 22)
        Me.cmnuCancel.Text = "Cancel"
        '
        'lblClientCode
        '
        Me.lblClientCode.AutoSize = True
        Me.lblClientCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientCode.Location = New System.Drawing.Point(6, 18)
        Me.lblClientCode.Name = "lblClientCode"
        Me.lblClientCode.Size = New System.Drawing.Size(72, 13)
        Me.lblClientCode.TabIndex = 0
        Me.lblClientCode.Text = "Client Code"
        '
        'cmbClientCode
        '
        Me.cmbClientCode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbClientCode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbClientCode.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.cmbClientCode.Location = New System.Drawing.Point(92, 15)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(139, 21)
        Me.cmbClientCode.TabIndex = 1
        Me.cmbClientCode.Tag = "*"
        '
        'lblBranchName
        '
        Me.lblBranchName.AutoSize = True
        Me.lblBranchName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblBranchName.Location = New System.Drawing.Point(259, 18)
        Me.lblBranchName.Name = "lblBranchName"
        Me.lblBranchName.Size = New System.Drawing.Size(70, 13)
        Me.lblBranchName.TabIndex = 2
        Me.lblBranchName.Text = "Branch Name"
        '
        'lblBranch
        '
        Me.lblBranch.AutoSize = True
        Me.lblBranch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblBranch.Location = New System.Drawing.Point(335, 18)
        Me.lblBranch.Name = "lblBranch"
        Me.lblBranch.Size = New System.Drawing.Size(24, 13)
        Me.lblBranch.TabIndex = 3
        Me.lblBranch.Text = "dsf"
        '
        'lblChequeNo
        '
        Me.lblChequeNo.AutoSize = True
        Me.lblChequeNo.Location = New System.Drawing.Point(215, 103)
        Me.lblChequeNo.Name = "lblChequeNo"
        Me.lblChequeNo.Size = New System.Drawing.Size(60, 13)
        Me.lblChequeNo.TabIndex = 26
        Me.lblChequeNo.Text = "Cheque No"
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(242, 70)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(33, 13)
        Me.lblMode.TabIndex = 22
        Me.lblMode.Text = "Mode"
        '
        'xtbChequeNo
        '
        Me.xtbChequeNo.Alignment = 0
        Me.xtbChequeNo.AllowNegative = False
        Me.xtbChequeNo.AllowSpaces = True
        Me.xtbChequeNo.AllowSplChars = False
        Me.xtbChequeNo.Appearance = 0
        Me.xtbChequeNo.AssocCtl = ""
        Me.xtbChequeNo.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbChequeNo.BorderStyle1 = 1
        Me.xtbChequeNo.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbChequeNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.xtbChequeNo.DataType = CType(4, xtb.xtb.eDataType)
        Me.xtbChequeNo.DateMask = "dd/mm/yyyy"
        Me.xtbChequeNo.DecimalPlaces = CType(0, Short)
        Me.xtbChequeNo.DefaultText = ""
        Me.xtbChequeNo.DisabledColor = System.Drawing.Color.FromArgb(221, 221, 221)
        Me.xtbChequeNo.Editable = True
        Me.xtbChequeNo.Enabled = False
        Me.xtbChequeNo.FieldName = ""
        Me.xtbChequeNo.ForeColor = System.Drawing.Color.Gray
        Me.xtbChequeNo.GotFocusColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.xtbChequeNo.Location = New System.Drawing.Point(288, 97)
        Me.xtbChequeNo.LockedColor = System.Drawing.Color.FromArgb(190, 222, 223)
        Me.xtbChequeNo.LockedForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Me.xtbChequeNo.LostFocusColor = System.Drawing.Color.FromArgb(220, 240, 255)
        Me.xtbChequeNo.MaintainState = True
        Me.xtbChequeNo.MaxLength = 20
        Me.xtbChequeNo.MustFillColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbChequeNo.Name = "xtbChequeNo"
        Me.xtbChequeNo.Persist = False
        Me.xtbChequeNo.RangeMax = 0.0R
        Me.xtbChequeNo.RangeMin = 0.0R
        Me.xtbChequeNo.Required = False
        Me.xtbChequeNo.SaveData = True
        Me.xtbChequeNo.Size = New System.Drawing.Size(94, 21)
        Me.xtbChequeNo.TabIndex = 27
        Me.xtbChequeNo.TabOnReturnKey = True
        Me.xtbChequeNo.Tag = "*"
        Me.xtbChequeNo.ValidData = True
        Me.xtbChequeNo.ValidKeys = ""
        Me.xtbChequeNo.ValidKeysData = Nothing
        '
        'cmbMode
        '
        Me.cmbMode.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.cmbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMode.FormattingEnabled = True
        Me.cmbMode.Location = New System.Drawing.Point(288, 69)
        Me.cmbMode.Name = "cmbMode"
        Me.cmbMode.Size = New System.Drawing.Size(135, 21)
        Me.cmbMode.TabIndex = 23
        Me.cmbMode.Tag = "*"
        '
        'cmbBankName
        '
        Me.cmbBankName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbBankName.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.cmbBankName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBankName.Enabled = False
        Me.cmbBankName.FormattingEnabled = True
        Me.cmbBankName.Location = New System.Drawing.Point(495, 70)
        Me.cmbBankName.Name = "cmbBankName"
        Me.cmbBankName.Size = New System.Drawing.Size(260, 21)
        Me.cmbBankName.TabIndex = 25
        '
        'lblBankName
        '
        Me.lblBankName.AutoSize = True
        Me.lblBankName.Location = New System.Drawing.Point(429, 75)
        Me.lblBankName.Name = "lblBankName"
        Me.lblBankName.Size = New System.Drawing.Size(60, 13)
        Me.lblBankName.TabIndex = 24
        Me.lblBankName.Text = "Bank Name"
        '
        'lblChequeDate
        '
        Me.lblChequeDate.AutoSize = True
        Me.lblChequeDate.Location = New System.Drawing.Point(429, 103)
        Me.lblChequeDate.Name = "lblChequeDate"
        Me.lblChequeDate.Size = New System.Drawing.Size(70, 13)
        Me.lblChequeDate.TabIndex = 28
        Me.lblChequeDate.Text = "Cheque Date"
        '
        'dtpForBankCheque
        '
        Me.dtpForBankCheque.CalendarMonthBackground = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.dtpForBankCheque.Enabled = False
        Me.dtpForBankCheque.Location = New System.Drawing.Point(555, 97)
        Me.dtpForBankCheque.Name = "dtpForBankCheque"
        Me.dtpForBankCheque.Size = New System.Drawing.Size(200, 21)
        Me.dtpForBankCheque.TabIndex = 29
        '
        'lblBranchRemarks
        '
        Me.lblBranchRemarks.AutoSize = True
        Me.lblBranchRemarks.Location = New System.Drawing.Point(198, 159)
        Me.lblBranchRemarks.Name = "lblBranchRemarks"
        Me.lblBranchRemarks.Size = New System.Drawing.Size(84, 13)
        Me.lblBranchRemarks.TabIndex = 33
        Me.lblBranchRemarks.Text = "Branch Remarks"
        '
        'xtbBranchRemarks
        '
        Me.xtbBranchRemarks.Alignment = 0
        Me.xtbBranchRemarks.AllowNegative = False
        Me.xtbBranchRemarks.AllowSpaces = True
        Me.xtbBranchRemarks.AllowSplChars = False
        Me.xtbBranchRemarks.Appearance = 0
        Me.xtbBranchRemarks.AssocCtl = ""
        Me.xtbBranchRemarks.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbBranchRemarks.BorderStyle1 = 1
        Me.xtbBranchRemarks.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbBranchRemarks.DataType = CType(4, xtb.xtb.eDataType)
        Me.xtbBranchRemarks.DateMask = "dd/mm/yyyy"
        Me.xtbBranchRemarks.DecimalPlaces = CType(0, Short)
        Me.xtbBranchRemarks.DefaultText = ""
        Me.xtbBranchRemarks.DisabledColor = System.Drawing.Color.FromArgb(221, 221, 221)
        Me.xtbBranchRemarks.Editable = True
        Me.xtbBranchRemarks.FieldName = ""
        Me.xtbBranchRemarks.ForeColor = System.Drawing.Color.Gray
        Me.xtbBranchRemarks.GotFocusColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.xtbBranchRemarks.Location = New System.Drawing.Point(288, 156)
        Me.xtbBranchRemarks.LockedColor = System.Drawing.Color.FromArgb(190, 222, 223)
        Me.xtbBranchRemarks.LockedForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Me.xtbBranchRemarks.LostFocusColor = System.Drawing.Color.FromArgb(220, 240, 255)
        Me.xtbBranchRemarks.MaintainState = True
        Me.xtbBranchRemarks.MaxLength = 200
        Me.xtbBranchRemarks.Multiline = True
        Me.xtbBranchRemarks.MustFillColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbBranchRemarks.Name = "xtbBranchRemarks"
        Me.xtbBranchRemarks.Persist = False
        Me.xtbBranchRemarks.RangeMax = 0.0R
        Me.xtbBranchRemarks.RangeMin = 0.0R
        Me.xtbBranchRemarks.Required = False
        Me.xtbBranchRemarks.SaveData = True
        Me.xtbBranchRemarks.Size = New System.Drawing.Size(467, 60)
        Me.xtbBranchRemarks.TabIndex = 34
        Me.xtbBranchRemarks.TabOnReturnKey = True
        Me.xtbBranchRemarks.Tag = "*"
        Me.xtbBranchRemarks.ValidData = True
        Me.xtbBranchRemarks.ValidKeys = ""
        Me.xtbBranchRemarks.ValidKeysData = Nothing
        '
        'btnBrowse
        '
        Me.btnBrowse.Enabled = False
        Me.btnBrowse.Location = New System.Drawing.Point(692, 128)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(27, 23)
        Me.btnBrowse.TabIndex = 32
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(761, 193)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 35
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'picImageUploaded
        '
        Me.picImageUploaded.Enabled = False
        Me.picImageUploaded.Location = New System.Drawing.Point(723, 124)
        Me.picImageUploaded.Name = "picImageUploaded"
        Me.picImageUploaded.Size = New System.Drawing.Size(21, 26)
        Me.picImageUploaded.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picImageUploaded.TabIndex = 27
        Me.picImageUploaded.TabStop = False
        '
        'lblUploadChequeImage
        '
        Me.lblUploadChequeImage.AutoSize = True
        Me.lblUploadChequeImage.Enabled = False
        Me.lblUploadChequeImage.Location = New System.Drawing.Point(198, 131)
        Me.lblUploadChequeImage.Name = "lblUploadChequeImage"
        Me.lblUploadChequeImage.Size = New System.Drawing.Size(77, 13)
        Me.lblUploadChequeImage.TabIndex = 30
        Me.lblUploadChequeImage.Text = "Cheque Image"
        '
        'xtbFilePath
        '
        Me.xtbFilePath.Alignment = 0
        Me.xtbFilePath.AllowNegative = False
        Me.xtbFilePath.AllowSpaces = True
        Me.xtbFilePath.AllowSplChars = False
        Me.xtbFilePath.Appearance = 0
        Me.xtbFilePath.AssocCtl = ""
        Me.xtbFilePath.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbFilePath.BorderStyle1 = 1
        Me.xtbFilePath.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbFilePath.DataType = CType(0, xtb.xtb.eDataType)
        Me.xtbFilePath.DateMask = "dd/mm/yyyy"
        Me.xtbFilePath.DecimalPlaces = CType(2, Short)
        Me.xtbFilePath.DefaultText = ""
        Me.xtbFilePath.DisabledColor = System.Drawing.Color.FromArgb(221, 221, 221)
        Me.xtbFilePath.Editable = True
        Me.xtbFilePath.Enabled = False
        Me.xtbFilePath.FieldName = ""
        Me.xtbFilePath.ForeColor = System.Drawing.Color.Gray
        Me.xtbFilePath.GotFocusColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.xtbFilePath.Location = New System.Drawing.Point(288, 128)
        Me.xtbFilePath.LockedColor = System.Drawing.Color.FromArgb(190, 222, 223)
        Me.xtbFilePath.LockedForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Me.xtbFilePath.LostFocusColor = System.Drawing.Color.FromArgb(220, 240, 255)
        Me.xtbFilePath.MaintainState = True
        Me.xtbFilePath.MustFillColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbFilePath.Name = "xtbFilePath"
        Me.xtbFilePath.Persist = False
        Me.xtbFilePath.RangeMax = 0.0R
        Me.xtbFilePath.RangeMin = 0.0R
        Me.xtbFilePath.Required = False
        Me.xtbFilePath.SaveData = True
        Me.xtbFilePath.Size = New System.Drawing.Size(398, 21)
        Me.xtbFilePath.TabIndex = 31
        Me.xtbFilePath.TabOnReturnKey = True
        Me.xtbFilePath.ValidData = True
        Me.xtbFilePath.ValidKeys = ""
        Me.xtbFilePath.ValidKeysData = Nothing
        '
        'lblclname
        '
        Me.lblclname.AutoSize = True
        Me.lblclname.Location = New System.Drawing.Point(552, 18)
        Me.lblclname.Name = "lblclname"
        Me.lblclname.Size = New System.Drawing.Size(64, 13)
        Me.lblclname.TabIndex = 4
        Me.lblclname.Text = "Client Name"
        '
        'lblclientname
        '
        Me.lblclientname.AutoSize = True
        Me.lblclientname.Location = New System.Drawing.Point(622, 18)
        Me.lblclientname.Name = "lblclientname"
        Me.lblclientname.Size = New System.Drawing.Size(0, 13)
        Me.lblclientname.TabIndex = 5
        '
        'lblMargin
        '
        Me.lblMargin.AutoSize = True
        Me.lblMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMargin.Location = New System.Drawing.Point(7, 67)
        Me.lblMargin.Name = "lblMargin"
        Me.lblMargin.Size = New System.Drawing.Size(82, 13)
        Me.lblMargin.TabIndex = 9
        Me.lblMargin.Text = "Limit Req For"
        '
        'xtbLimitAmount
        '
        Me.xtbLimitAmount.Alignment = 0
        Me.xtbLimitAmount.AllowNegative = False
        Me.xtbLimitAmount.AllowSpaces = False
        Me.xtbLimitAmount.AllowSplChars = False
        Me.xtbLimitAmount.Appearance = 0
        Me.xtbLimitAmount.AssocCtl = ""
        Me.xtbLimitAmount.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbLimitAmount.BorderStyle1 = 1
        Me.xtbLimitAmount.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbLimitAmount.DataType = CType(5, xtb.xtb.eDataType)
        Me.xtbLimitAmount.DateMask = "dd/mm/yyyy"
        Me.xtbLimitAmount.DecimalPlaces = CType(2, Short)
        Me.xtbLimitAmount.DefaultText = "0"
        Me.xtbLimitAmount.DisabledColor = System.Drawing.Color.FromArgb(221, 221, 221)
        Me.xtbLimitAmount.Editable = True
        Me.xtbLimitAmount.FieldName = ""
        Me.xtbLimitAmount.ForeColor = System.Drawing.Color.Gray
        Me.xtbLimitAmount.GotFocusColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.xtbLimitAmount.Location = New System.Drawing.Point(92, 64)
        Me.xtbLimitAmount.LockedColor = System.Drawing.Color.FromArgb(190, 222, 223)
        Me.xtbLimitAmount.LockedForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Me.xtbLimitAmount.LostFocusColor = System.Drawing.Color.FromArgb(220, 240, 255)
        Me.xtbLimitAmount.MaintainState = True
        Me.xtbLimitAmount.MaxLength = 7
        Me.xtbLimitAmount.MustFillColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbLimitAmount.Name = "xtbLimitAmount"
        Me.xtbLimitAmount.Persist = False
        Me.xtbLimitAmount.RangeMax = 0.0R
        Me.xtbLimitAmount.RangeMin = 0.0R
        Me.xtbLimitAmount.Required = False
        Me.xtbLimitAmount.SaveData = True
        Me.xtbLimitAmount.Size = New System.Drawing.Size(81, 21)
        Me.xtbLimitAmount.TabIndex = 10
        Me.xtbLimitAmount.TabOnReturnKey = True
        Me.xtbLimitAmount.Tag = "*"
        Me.xtbLimitAmount.Text = "0"
        Me.xtbLimitAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbLimitAmount.ValidData = True
        Me.xtbLimitAmount.ValidKeys = ""
        Me.xtbLimitAmount.ValidKeysData = Nothing
        '
        'grpAmount
        '
        Me.grpAmount.Controls.Add(Me.lblNoOfTimesOpt)
        Me.grpAmount.Controls.Add(Me.XtbExpo)
        Me.grpAmount.Controls.Add(Me.xtbEquity)
        Me.grpAmount.Controls.Add(Me.lblMorningLimit)
        Me.grpAmount.Controls.Add(Me.Label2)
        Me.grpAmount.Controls.Add(Me.Label1)
        Me.grpAmount.Controls.Add(Me.lblNoOfTimes)
        Me.grpAmount.Controls.Add(Me.xtbLimitAmount)
        Me.grpAmount.Controls.Add(Me.radOptions)
        Me.grpAmount.Controls.Add(Me.lblMarginAmt)
        Me.grpAmount.Controls.Add(Me.radCommodity)
        Me.grpAmount.Controls.Add(Me.radEquity)
        Me.grpAmount.Controls.Add(Me.lblSegment)
        Me.grpAmount.Controls.Add(Me.lblLimitClosed)
        Me.grpAmount.Controls.Add(Me.lblMargin)
        Me.grpAmount.Controls.Add(Me.lblclientname)
        Me.grpAmount.Controls.Add(Me.lblclname)
        Me.grpAmount.Controls.Add(Me.xtbFilePath)
        Me.grpAmount.Controls.Add(Me.lblUploadChequeImage)
        Me.grpAmount.Controls.Add(Me.picImageUploaded)
        Me.grpAmount.Controls.Add(Me.btnSave)
        Me.grpAmount.Controls.Add(Me.btnBrowse)
        Me.grpAmount.Controls.Add(Me.xtbBranchRemarks)
        Me.grpAmount.Controls.Add(Me.lblBranchRemarks)
        Me.grpAmount.Controls.Add(Me.dtpForBankCheque)
        Me.grpAmount.Controls.Add(Me.lblChequeDate)
        Me.grpAmount.Controls.Add(Me.lblBankName)
        Me.grpAmount.Controls.Add(Me.cmbBankName)
        Me.grpAmount.Controls.Add(Me.cmbMode)
        Me.grpAmount.Controls.Add(Me.xtbChequeNo)
        Me.grpAmount.Controls.Add(Me.lblMode)
        Me.grpAmount.Controls.Add(Me.lblChequeNo)
        Me.grpAmount.Controls.Add(Me.lblBranch)
        Me.grpAmount.Controls.Add(Me.lblBranchName)
        Me.grpAmount.Controls.Add(Me.cmbClientCode)
        Me.grpAmount.Controls.Add(Me.lblClientCode)
        Me.grpAmount.Location = New System.Drawing.Point(5, 0)
        Me.grpAmount.Name = "grpAmount"
        Me.grpAmount.Size = New System.Drawing.Size(846, 238)
        Me.grpAmount.TabIndex = 0
        Me.grpAmount.TabStop = False
        '
        'lblNoOfTimesOpt
        '
        Me.lblNoOfTimesOpt.AutoSize = True
        Me.lblNoOfTimesOpt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoOfTimesOpt.ForeColor = System.Drawing.Color.Blue
        Me.lblNoOfTimesOpt.Location = New System.Drawing.Point(10, 173)
        Me.lblNoOfTimesOpt.Name = "lblNoOfTimesOpt"
        Me.lblNoOfTimesOpt.Size = New System.Drawing.Size(96, 13)
        Me.lblNoOfTimesOpt.TabIndex = 50
        Me.lblNoOfTimesOpt.Text = "No Of Times Opt"
        '
        'XtbExpo
        '
        Me.XtbExpo.Alignment = 0
        Me.XtbExpo.AllowNegative = False
        Me.XtbExpo.AllowSpaces = False
        Me.XtbExpo.AllowSplChars = False
        Me.XtbExpo.Appearance = 0
        Me.XtbExpo.AssocCtl = ""
        Me.XtbExpo.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.XtbExpo.BorderStyle1 = 1
        Me.XtbExpo.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.XtbExpo.DataType = CType(5, xtb.xtb.eDataType)
        Me.XtbExpo.DateMask = "dd/mm/yyyy"
        Me.XtbExpo.DecimalPlaces = CType(2, Short)
        Me.XtbExpo.DefaultText = "0"
        Me.XtbExpo.DisabledColor = System.Drawing.Color.FromArgb(221, 221, 221)
        Me.XtbExpo.Editable = True
        Me.XtbExpo.FieldName = ""
        Me.XtbExpo.ForeColor = System.Drawing.Color.Gray
        Me.XtbExpo.GotFocusColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.XtbExpo.Location = New System.Drawing.Point(114, 195)
        Me.XtbExpo.LockedColor = System.Drawing.Color.FromArgb(190, 222, 223)
        Me.XtbExpo.LockedForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Me.XtbExpo.LostFocusColor = System.Drawing.Color.FromArgb(220, 240, 255)
        Me.XtbExpo.MaintainState = True
        Me.XtbExpo.MaxLength = 7
        Me.XtbExpo.MustFillColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.XtbExpo.Name = "XtbExpo"
        Me.XtbExpo.Persist = False
        Me.XtbExpo.RangeMax = 0.0R
        Me.XtbExpo.RangeMin = 0.0R
        Me.XtbExpo.Required = False
        Me.XtbExpo.SaveData = True
        Me.XtbExpo.Size = New System.Drawing.Size(81, 21)
        Me.XtbExpo.TabIndex = 49
        Me.XtbExpo.TabOnReturnKey = True
        Me.XtbExpo.Tag = "*"
        Me.XtbExpo.Text = "0"
        Me.XtbExpo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.XtbExpo.ValidData = True
        Me.XtbExpo.ValidKeys = ""
        Me.XtbExpo.ValidKeysData = Nothing
        '
        'xtbEquity
        '
        Me.xtbEquity.Alignment = 0
        Me.xtbEquity.AllowNegative = False
        Me.xtbEquity.AllowSpaces = False
        Me.xtbEquity.AllowSplChars = False
        Me.xtbEquity.Appearance = 0
        Me.xtbEquity.AssocCtl = ""
        Me.xtbEquity.BackColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbEquity.BorderStyle1 = 1
        Me.xtbEquity.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbEquity.DataType = CType(5, xtb.xtb.eDataType)
        Me.xtbEquity.DateMask = "dd/mm/yyyy"
        Me.xtbEquity.DecimalPlaces = CType(2, Short)
        Me.xtbEquity.DefaultText = "0"
        Me.xtbEquity.DisabledColor = System.Drawing.Color.FromArgb(221, 221, 221)
        Me.xtbEquity.Editable = True
        Me.xtbEquity.FieldName = ""
        Me.xtbEquity.ForeColor = System.Drawing.Color.Gray
        Me.xtbEquity.GotFocusColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.xtbEquity.Location = New System.Drawing.Point(9, 195)
        Me.xtbEquity.LockedColor = System.Drawing.Color.FromArgb(190, 222, 223)
        Me.xtbEquity.LockedForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Me.xtbEquity.LostFocusColor = System.Drawing.Color.FromArgb(220, 240, 255)
        Me.xtbEquity.MaintainState = True
        Me.xtbEquity.MaxLength = 7
        Me.xtbEquity.MustFillColor = System.Drawing.Color.FromArgb(191, 227, 247)
        Me.xtbEquity.Name = "xtbEquity"
        Me.xtbEquity.Persist = False
        Me.xtbEquity.RangeMax = 0.0R
        Me.xtbEquity.RangeMin = 0.0R
        Me.xtbEquity.Required = False
        Me.xtbEquity.SaveData = True
        Me.xtbEquity.Size = New System.Drawing.Size(81, 21)
        Me.xtbEquity.TabIndex = 48
        Me.xtbEquity.TabOnReturnKey = True
        Me.xtbEquity.Tag = "*"
        Me.xtbEquity.Text = "0"
        Me.xtbEquity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbEquity.ValidData = True
        Me.xtbEquity.ValidKeys = ""
        Me.xtbEquity.ValidKeysData = Nothing
        '
        'lblMorningLimit
        '
        Me.lblMorningLimit.AutoSize = True
        Me.lblMorningLimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMorningLimit.Location = New System.Drawing.Point(97, 127)
        Me.lblMorningLimit.Name = "lblMorningLimit"
        Me.lblMorningLimit.Size = New System.Drawing.Size(0, 13)
        Me.lblMorningLimit.TabIndex = 47
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 127)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "BOD Limit"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Existing Limit"
        '
        'lblNoOfTimes
        '
        Me.lblNoOfTimes.AutoSize = True
        Me.lblNoOfTimes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoOfTimes.ForeColor = System.Drawing.Color.Blue
        Me.lblNoOfTimes.Location = New System.Drawing.Point(9, 152)
        Me.lblNoOfTimes.Name = "lblNoOfTimes"
        Me.lblNoOfTimes.Size = New System.Drawing.Size(111, 13)
        Me.lblNoOfTimes.TabIndex = 44
        Me.lblNoOfTimes.Text = "No Of Times Equity"
        '
        'radOptions
        '
        Me.radOptions.AutoSize = True
        Me.radOptions.Location = New System.Drawing.Point(237, 41)
        Me.radOptions.Name = "radOptions"
        Me.radOptions.Size = New System.Drawing.Size(62, 17)
        Me.radOptions.TabIndex = 43
        Me.radOptions.TabStop = True
        Me.radOptions.Text = "Options"
        Me.radOptions.UseVisualStyleBackColor = True
        Me.radOptions.Visible = False
        '
        'lblMarginAmt
        '
        Me.lblMarginAmt.AutoSize = True
        Me.lblMarginAmt.Location = New System.Drawing.Point(96, 100)
        Me.lblMarginAmt.Name = "lblMarginAmt"
        Me.lblMarginAmt.Size = New System.Drawing.Size(0, 13)
        Me.lblMarginAmt.TabIndex = 42
        '
        'radCommodity
        '
        Me.radCommodity.AutoSize = True
        Me.radCommodity.Location = New System.Drawing.Point(153, 40)
        Me.radCommodity.Name = "radCommodity"
        Me.radCommodity.Size = New System.Drawing.Size(78, 17)
        Me.radCommodity.TabIndex = 40
        Me.radCommodity.TabStop = True
        Me.radCommodity.Text = "Commodity"
        Me.radCommodity.UseVisualStyleBackColor = True
        Me.radCommodity.Visible = False
        '
        'radEquity
        '
        Me.radEquity.AutoSize = True
        Me.radEquity.Location = New System.Drawing.Point(92, 41)
        Me.radEquity.Name = "radEquity"
        Me.radEquity.Size = New System.Drawing.Size(55, 17)
        Me.radEquity.TabIndex = 39
        Me.radEquity.TabStop = True
        Me.radEquity.Text = "Equity"
        Me.radEquity.UseVisualStyleBackColor = True
        Me.radEquity.Visible = False
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSegment.Location = New System.Drawing.Point(7, 42)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(56, 13)
        Me.lblSegment.TabIndex = 38
        Me.lblSegment.Text = "Segment"
        '
        'lblLimitClosed
        '
        Me.lblLimitClosed.AutoSize = True
        Me.lblLimitClosed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLimitClosed.ForeColor = System.Drawing.Color.Red
        Me.lblLimitClosed.Location = New System.Drawing.Point(552, 42)
        Me.lblLimitClosed.Name = "lblLimitClosed"
        Me.lblLimitClosed.Size = New System.Drawing.Size(0, 13)
        Me.lblLimitClosed.TabIndex = 37
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpDepositCash, Me.tlpSpace, Me.tlpDepositFNO, Me.ToolStripStatusLabel1, Me.tlpTotalLimit, Me.ToolStripStatusLabel2, Me.tlpLimitAvailed, Me.ToolStripStatusLabel3, Me.tlpAvailableLimit})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 460)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(857, 22)
        Me.StatusStrip1.TabIndex = 2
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
        'frmLimitStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(857, 482)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cfgParams)
        Me.Controls.Add(Me.grpAmount)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(865, 516)
        Me.Name = "frmLimitStation"
        Me.Text = "-"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.cfgParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuGrid.ResumeLayout(False)
        CType(Me.picImageUploaded, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAmount.ResumeLayout(False)
        Me.grpAmount.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgParams As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmnuGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblClientCode As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblBranchName As System.Windows.Forms.Label
    Friend WithEvents lblBranch As System.Windows.Forms.Label
    Friend WithEvents lblChequeNo As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents xtbChequeNo As xtb.xtb
    Friend WithEvents cmbMode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBankName As System.Windows.Forms.ComboBox
    Friend WithEvents lblBankName As System.Windows.Forms.Label
    Friend WithEvents lblChequeDate As System.Windows.Forms.Label
    Friend WithEvents dtpForBankCheque As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblBranchRemarks As System.Windows.Forms.Label
    Friend WithEvents xtbBranchRemarks As xtb.xtb
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents picImageUploaded As System.Windows.Forms.PictureBox
    Friend WithEvents lblUploadChequeImage As System.Windows.Forms.Label
    Friend WithEvents xtbFilePath As xtb.xtb
    Friend WithEvents lblclname As System.Windows.Forms.Label
    Friend WithEvents lblclientname As System.Windows.Forms.Label
    Friend WithEvents lblMargin As System.Windows.Forms.Label
    Friend WithEvents xtbLimitAmount As xtb.xtb
    Friend WithEvents grpAmount As System.Windows.Forms.GroupBox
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
    Friend WithEvents lblLimitClosed As System.Windows.Forms.Label
    Friend WithEvents radCommodity As System.Windows.Forms.RadioButton
    Friend WithEvents radEquity As System.Windows.Forms.RadioButton
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents lblMarginAmt As System.Windows.Forms.Label
    Friend WithEvents radOptions As System.Windows.Forms.RadioButton
    Friend WithEvents lblNoOfTimes As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMorningLimit As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents xtbEquity As xtb.xtb
    Friend WithEvents XtbExpo As xtb.xtb
    Friend WithEvents lblNoOfTimesOpt As System.Windows.Forms.Label

End Class
