<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangePassword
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblConfirmPassword = New System.Windows.Forms.Label
        Me.lblNewPassword = New System.Windows.Forms.Label
        Me.lblOldPassword = New System.Windows.Forms.Label
        Me.btnDone = New System.Windows.Forms.Button
        Me.xtbOldPwd = New xtb.xtb(Me.components)
        Me.xtbNewPwd = New xtb.xtb(Me.components)
        Me.xtbConfirmPwd = New xtb.xtb(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(6, -1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(310, 168)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(18, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "● does not contain ' or "" (single or double quotes)"
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.Color.Blue
        Me.Label7.Location = New System.Drawing.Point(4, 133)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(300, 32)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Your Password can contain Special characters like  ~ * / \ : ^ # <> ; @"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(18, 92)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(248, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "● is not made up entirely of periods and/or spaces"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(18, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(279, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "● is not the same, as your Login ID or your old Password"
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(18, 30)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(266, 30)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "● is alphanumeric i.e. it contains at least one alphabet    and one numeric charac" & _
            "ter"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(18, 58)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(183, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "● is between 8 to 12 characters long"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(206, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(6, 13)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(199, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Please ensure that your password"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Blue
        Me.btnCancel.Location = New System.Drawing.Point(244, 254)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 21)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lblConfirmPassword
        '
        Me.lblConfirmPassword.AutoSize = True
        Me.lblConfirmPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfirmPassword.ForeColor = System.Drawing.Color.Blue
        Me.lblConfirmPassword.Location = New System.Drawing.Point(117, 230)
        Me.lblConfirmPassword.Name = "lblConfirmPassword"
        Me.lblConfirmPassword.Size = New System.Drawing.Size(93, 13)
        Me.lblConfirmPassword.TabIndex = 5
        Me.lblConfirmPassword.Text = "Confirm Password"
        '
        'lblNewPassword
        '
        Me.lblNewPassword.AutoSize = True
        Me.lblNewPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewPassword.ForeColor = System.Drawing.Color.Blue
        Me.lblNewPassword.Location = New System.Drawing.Point(117, 203)
        Me.lblNewPassword.Name = "lblNewPassword"
        Me.lblNewPassword.Size = New System.Drawing.Size(77, 13)
        Me.lblNewPassword.TabIndex = 3
        Me.lblNewPassword.Text = "New Password"
        '
        'lblOldPassword
        '
        Me.lblOldPassword.AutoSize = True
        Me.lblOldPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOldPassword.ForeColor = System.Drawing.Color.Blue
        Me.lblOldPassword.Location = New System.Drawing.Point(117, 176)
        Me.lblOldPassword.Name = "lblOldPassword"
        Me.lblOldPassword.Size = New System.Drawing.Size(72, 13)
        Me.lblOldPassword.TabIndex = 1
        Me.lblOldPassword.Text = "Old Password"
        '
        'btnDone
        '
        Me.btnDone.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnDone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDone.ForeColor = System.Drawing.Color.Blue
        Me.btnDone.Location = New System.Drawing.Point(166, 254)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(72, 21)
        Me.btnDone.TabIndex = 7
        Me.btnDone.Text = "&Done"
        Me.btnDone.UseVisualStyleBackColor = False
        '
        'xtbOldPwd
        '
        Me.xtbOldPwd.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbOldPwd.AllowNegative = False
        Me.xtbOldPwd.AllowSpaces = True
        Me.xtbOldPwd.AllowSplChars = False
        Me.xtbOldPwd.Appearance = System.Windows.Forms.TextBoxAppearanceConstant.SingleLine
        Me.xtbOldPwd.AssocCtl = ""
        Me.xtbOldPwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbOldPwd.BorderStyle1 = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbOldPwd.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbOldPwd.DataType = xtb.xtb.eDataType.Text
        Me.xtbOldPwd.DateMask = "dd/mm/yyyy"
        Me.xtbOldPwd.DecimalPlaces = CType(2, Short)
        Me.xtbOldPwd.DefaultText = ""
        Me.xtbOldPwd.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbOldPwd.Editable = True
        Me.xtbOldPwd.FieldName = ""
        Me.xtbOldPwd.ForeColor = System.Drawing.Color.Gray
        Me.xtbOldPwd.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOldPwd.Location = New System.Drawing.Point(216, 173)
        Me.xtbOldPwd.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbOldPwd.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOldPwd.MaintainState = True
        Me.xtbOldPwd.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbOldPwd.Name = "xtbOldPwd"
        Me.xtbOldPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbOldPwd.Persist = False
        Me.xtbOldPwd.RangeMax = 0
        Me.xtbOldPwd.RangeMin = 0
        Me.xtbOldPwd.Required = False
        Me.xtbOldPwd.SaveData = True
        Me.xtbOldPwd.Size = New System.Drawing.Size(100, 21)
        Me.xtbOldPwd.TabIndex = 2
        Me.xtbOldPwd.TabOnReturnKey = True
        Me.xtbOldPwd.ValidData = False
        Me.xtbOldPwd.ValidKeys = ""
        Me.xtbOldPwd.ValidKeysData = Nothing
        '
        'xtbNewPwd
        '
        Me.xtbNewPwd.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbNewPwd.AllowNegative = False
        Me.xtbNewPwd.AllowSpaces = True
        Me.xtbNewPwd.AllowSplChars = False
        Me.xtbNewPwd.Appearance = System.Windows.Forms.TextBoxAppearanceConstant.SingleLine
        Me.xtbNewPwd.AssocCtl = ""
        Me.xtbNewPwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbNewPwd.BorderStyle1 = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbNewPwd.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbNewPwd.DataType = xtb.xtb.eDataType.Text
        Me.xtbNewPwd.DateMask = "dd/mm/yyyy"
        Me.xtbNewPwd.DecimalPlaces = CType(2, Short)
        Me.xtbNewPwd.DefaultText = ""
        Me.xtbNewPwd.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbNewPwd.Editable = True
        Me.xtbNewPwd.FieldName = ""
        Me.xtbNewPwd.ForeColor = System.Drawing.Color.Gray
        Me.xtbNewPwd.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbNewPwd.Location = New System.Drawing.Point(216, 200)
        Me.xtbNewPwd.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbNewPwd.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbNewPwd.MaintainState = True
        Me.xtbNewPwd.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbNewPwd.Name = "xtbNewPwd"
        Me.xtbNewPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbNewPwd.Persist = False
        Me.xtbNewPwd.RangeMax = 0
        Me.xtbNewPwd.RangeMin = 0
        Me.xtbNewPwd.Required = False
        Me.xtbNewPwd.SaveData = True
        Me.xtbNewPwd.Size = New System.Drawing.Size(100, 21)
        Me.xtbNewPwd.TabIndex = 4
        Me.xtbNewPwd.TabOnReturnKey = True
        Me.xtbNewPwd.ValidData = False
        Me.xtbNewPwd.ValidKeys = ""
        Me.xtbNewPwd.ValidKeysData = Nothing
        '
        'xtbConfirmPwd
        '
        Me.xtbConfirmPwd.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbConfirmPwd.AllowNegative = False
        Me.xtbConfirmPwd.AllowSpaces = True
        Me.xtbConfirmPwd.AllowSplChars = False
        Me.xtbConfirmPwd.Appearance = System.Windows.Forms.TextBoxAppearanceConstant.SingleLine
        Me.xtbConfirmPwd.AssocCtl = ""
        Me.xtbConfirmPwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbConfirmPwd.BorderStyle1 = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbConfirmPwd.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbConfirmPwd.DataType = xtb.xtb.eDataType.Text
        Me.xtbConfirmPwd.DateMask = "dd/mm/yyyy"
        Me.xtbConfirmPwd.DecimalPlaces = CType(2, Short)
        Me.xtbConfirmPwd.DefaultText = ""
        Me.xtbConfirmPwd.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbConfirmPwd.Editable = True
        Me.xtbConfirmPwd.FieldName = ""
        Me.xtbConfirmPwd.ForeColor = System.Drawing.Color.Gray
        Me.xtbConfirmPwd.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbConfirmPwd.Location = New System.Drawing.Point(216, 227)
        Me.xtbConfirmPwd.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbConfirmPwd.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbConfirmPwd.MaintainState = True
        Me.xtbConfirmPwd.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbConfirmPwd.Name = "xtbConfirmPwd"
        Me.xtbConfirmPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbConfirmPwd.Persist = False
        Me.xtbConfirmPwd.RangeMax = 0
        Me.xtbConfirmPwd.RangeMin = 0
        Me.xtbConfirmPwd.Required = False
        Me.xtbConfirmPwd.SaveData = True
        Me.xtbConfirmPwd.Size = New System.Drawing.Size(100, 21)
        Me.xtbConfirmPwd.TabIndex = 6
        Me.xtbConfirmPwd.TabOnReturnKey = True
        Me.xtbConfirmPwd.ValidData = False
        Me.xtbConfirmPwd.ValidKeys = ""
        Me.xtbConfirmPwd.ValidKeysData = Nothing
        '
        'frmChangePassword
        '
        Me.AcceptButton = Me.btnDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(324, 284)
        Me.Controls.Add(Me.xtbConfirmPwd)
        Me.Controls.Add(Me.xtbNewPwd)
        Me.Controls.Add(Me.xtbOldPwd)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblConfirmPassword)
        Me.Controls.Add(Me.lblNewPassword)
        Me.Controls.Add(Me.lblOldPassword)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangePassword"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Change Password"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label
    Friend WithEvents lblNewPassword As System.Windows.Forms.Label
    Friend WithEvents lblOldPassword As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents xtbOldPwd As xtb.xtb
    Friend WithEvents xtbNewPwd As xtb.xtb
    Friend WithEvents xtbConfirmPwd As xtb.xtb
End Class
