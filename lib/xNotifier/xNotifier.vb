''' <summary>
''' Small pop-up in the lower right corner of the screen showing Msg. It does not take the focus,
''' stays on top and closes itself after 10 seconds or when clicked.
''' </summary>
Public Class xNotifier

    Public Property Msg As String = ""

    Private Class PopupForm
        Inherits Form
        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Sub Show()
        Dim frm As New PopupForm With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .Text = "Message",
            .ShowInTaskbar = False, .TopMost = True, .StartPosition = FormStartPosition.Manual,
            .ClientSize = New Size(280, 90), .BackColor = Color.LightYellow}
        Dim lbl As New Label With {.Dock = DockStyle.Fill, .Text = Msg, .TextAlign = ContentAlignment.MiddleCenter}
        frm.Controls.Add(lbl)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        frm.Location = New Point(area.Right - frm.Width - 10, area.Bottom - frm.Height - 10)
        Dim tmr As New Timer With {.Interval = 10000}
        AddHandler tmr.Tick, Sub() frm.Close()
        AddHandler lbl.Click, Sub() frm.Close()
        AddHandler frm.FormClosed, Sub() tmr.Dispose()
        frm.Show()
        tmr.Start()
    End Sub

End Class
