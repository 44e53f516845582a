<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClientLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClientLogin))
        Me.btnClose = New System.Windows.Forms.Button
        Me.pnlControls = New System.Windows.Forms.Panel
        Me.xtbLogin = New xtb.xtb(Me.components)
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.xtbPassword = New xtb.xtb(Me.components)
        Me.btnLogin = New System.Windows.Forms.Button
        Me.pctLogin = New System.Windows.Forms.PictureBox
        Me.gbConnectionType = New System.Windows.Forms.GroupBox
        Me.optLAN = New System.Windows.Forms.RadioButton
        Me.optInternet = New System.Windows.Forms.RadioButton
        Me.pnlControls.SuspendLayout()
        CType(Me.pctLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbConnectionType.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(259, 151)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(55, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.pnlControls.Controls.Add(Me.xtbLogin)
        Me.pnlControls.Controls.Add(Me.lblPassword)
        Me.pnlControls.Controls.Add(Me.lblUserName)
        Me.pnlControls.Controls.Add(Me.xtbPassword)
        Me.pnlControls.Location = New System.Drawing.Point(136, 0)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(178, 97)
        Me.pnlControls.TabIndex = 0
        '
        'xtbLogin
        '
        Me.xtbLogin.Alignment = 0
        Me.xtbLogin.AllowNegative = False
        Me.xtbLogin.AllowSpaces = True
        Me.xtbLogin.AllowSplChars = False
        Me.xtbLogin.Appearance = 0
        Me.xtbLogin.AssocCtl = ""
        Me.xtbLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbLogin.BorderStyle1 = 1
        Me.xtbLogin.CaseType = xtb.xtb.eCaseType.Upper
        Me.xtbLogin.DataType = xtb.xtb.eDataType.Char
        Me.xtbLogin.DateMask = "dd/mm/yyyy"
        Me.xtbLogin.DecimalPlaces = CType(0, Short)
        Me.xtbLogin.DefaultText = ""
        Me.xtbLogin.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbLogin.Editable = True
        Me.xtbLogin.FieldName = ""
        Me.xtbLogin.ForeColor = System.Drawing.Color.Gray
        Me.xtbLogin.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbLogin.Location = New System.Drawing.Point(72, 13)
        Me.xtbLogin.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbLogin.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbLogin.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbLogin.MaintainState = True
        Me.xtbLogin.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbLogin.Name = "xtbLogin"
        Me.xtbLogin.Persist = False
        Me.xtbLogin.RangeMax = 0
        Me.xtbLogin.RangeMin = 0
        Me.xtbLogin.Required = False
        Me.xtbLogin.SaveData = True
        Me.xtbLogin.Size = New System.Drawing.Size(95, 21)
        Me.xtbLogin.TabIndex = 1
        Me.xtbLogin.TabOnReturnKey = True
        Me.xtbLogin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbLogin.ValidData = True
        Me.xtbLogin.ValidKeys = ""
        Me.xtbLogin.ValidKeysData = Nothing
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblPassword.Location = New System.Drawing.Point(6, 53)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(61, 13)
        Me.lblPassword.TabIndex = 2
        Me.lblPassword.Text = "Password"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblUserName.Location = New System.Drawing.Point(7, 16)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(53, 13)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "Login ID"
        '
        'xtbPassword
        '
        Me.xtbPassword.Alignment = 0
        Me.xtbPassword.AllowNegative = False
        Me.xtbPassword.AllowSpaces = True
        Me.xtbPassword.AllowSplChars = False
        Me.xtbPassword.Appearance = 0
        Me.xtbPassword.AssocCtl = ""
        Me.xtbPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPassword.BorderStyle1 = 1
        Me.xtbPassword.CaseType = xtb.xtb.eCaseType.Content
        Me.xtbPassword.DataType = xtb.xtb.eDataType.AlphaNumeric
        Me.xtbPassword.DateMask = "dd/mm/yyyy"
        Me.xtbPassword.DecimalPlaces = CType(0, Short)
        Me.xtbPassword.DefaultText = ""
        Me.xtbPassword.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPassword.Editable = True
        Me.xtbPassword.FieldName = ""
        Me.xtbPassword.ForeColor = System.Drawing.Color.Gray
        Me.xtbPassword.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPassword.Location = New System.Drawing.Point(72, 50)
        Me.xtbPassword.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPassword.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPassword.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPassword.MaintainState = True
        Me.xtbPassword.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPassword.Name = "xtbPassword"
        Me.xtbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbPassword.Persist = False
        Me.xtbPassword.RangeMax = 0
        Me.xtbPassword.RangeMin = 0
        Me.xtbPassword.Required = False
        Me.xtbPassword.SaveData = True
        Me.xtbPassword.Size = New System.Drawing.Size(95, 21)
        Me.xtbPassword.TabIndex = 3
        Me.xtbPassword.TabOnReturnKey = True
        Me.xtbPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbPassword.ValidData = True
        Me.xtbPassword.ValidKeys = ""
        Me.xtbPassword.ValidKeysData = Nothing
        '
        'btnLogin
        '
        Me.btnLogin.BackColor = System.Drawing.SystemColors.Control
        Me.btnLogin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogin.Location = New System.Drawing.Point(198, 151)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(55, 23)
        Me.btnLogin.TabIndex = 2
        Me.btnLogin.Text = "&Login"
        Me.btnLogin.UseVisualStyleBackColor = False
        '
        'pctLogin
        '
        Me.pctLogin.Image = CType(resources.GetObject("pctLogin.Image"), System.Drawing.Image)
        Me.pctLogin.InitialImage = CType(resources.GetObject("pctLogin.InitialImage"), System.Drawing.Image)
        Me.pctLogin.Location = New System.Drawing.Point(4, 13)
        Me.pctLogin.Name = "pctLogin"
        Me.pctLogin.Size = New System.Drawing.Size(134, 145)
        Me.pctLogin.TabIndex = 45
        Me.pctLogin.TabStop = False
        '
        'gbConnectionType
        '
        Me.gbConnectionType.BackColor = System.Drawing.Color.Transparent
        Me.gbConnectionType.Controls.Add(Me.optLAN)
        Me.gbConnectionType.Controls.Add(Me.optInternet)
        Me.gbConnectionType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbConnectionType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.gbConnectionType.Location = New System.Drawing.Point(136, 103)
        Me.gbConnectionType.Name = "gbConnectionType"
        Me.gbConnectionType.Size = New System.Drawing.Size(178, 42)
        Me.gbConnectionType.TabIndex = 1
        Me.gbConnectionType.TabStop = False
        Me.gbConnectionType.Text = "My PC is On"
        '
        'optLAN
        '
        Me.optLAN.AutoSize = True
        Me.optLAN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLAN.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.optLAN.Location = New System.Drawing.Point(41, 19)
        Me.optLAN.Name = "optLAN"
        Me.optLAN.Size = New System.Drawing.Size(44, 17)
        Me.optLAN.TabIndex = 0
        Me.optLAN.Tag = "isOnLAN"
        Me.optLAN.Text = "LAN"
        Me.optLAN.UseVisualStyleBackColor = True
        '
        'optInternet
        '
        Me.optInternet.AutoSize = True
        Me.optInternet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optInternet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.optInternet.Location = New System.Drawing.Point(102, 19)
        Me.optInternet.Name = "optInternet"
        Me.optInternet.Size = New System.Drawing.Size(65, 17)
        Me.optInternet.TabIndex = 1
        Me.optInternet.Tag = "isOnInternet"
        Me.optInternet.Text = "Internet"
        Me.optInternet.UseVisualStyleBackColor = True
        '
        'frmClientLogin
        '
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(318, 181)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbConnectionType)
        Me.Controls.Add(Me.pctLogin)
        Me.Controls.Add(Me.pnlControls)
        Me.Controls.Add(Me.btnLogin)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClientLogin"
        Me.Opacity = 0.1
        Me.Text = "xLimitStation Client Login"
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        CType(Me.pctLogin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbConnectionType.ResumeLayout(False)
        Me.gbConnectionType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pctLogin As System.Windows.Forms.PictureBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents xtbLogin As xtb.xtb
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents xtbPassword As xtb.xtb
    Friend WithEvents gbConnectionType As System.Windows.Forms.GroupBox
    Friend WithEvents optLAN As System.Windows.Forms.RadioButton
    Friend WithEvents optInternet As System.Windows.Forms.RadioButton
End Class
