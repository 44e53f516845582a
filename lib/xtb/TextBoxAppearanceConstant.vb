' frmChangePassword.Designer.vb assigns xtb.Appearance = System.Windows.Forms.TextBoxAppearanceConstant.SingleLine.
' WinForms has no such type, so the line compiles only if the control's assembly supplies it; this is
' the one type xtb adds to the System.Windows.Forms namespace (xtb.Appearance is an Integer).
Namespace Global.System.Windows.Forms
    Public Enum TextBoxAppearanceConstant
        SingleLine = 0
    End Enum
End Namespace
