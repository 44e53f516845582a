''' <summary>
''' Shows a small About box (product name and version) and raises AboutUsclosed when it closes.
''' The caller may set ofrmAboutUs.MdiParent before ShowAboutUs; a closed box is replaced by a new
''' one the next time ofrmAboutUs is read.
''' </summary>
Public Class clsUtilAboutUs

    Public Event AboutUsclosed()

    Public Property ProductName As String = ""
    Public Property ProductVersion As String = ""

    Private m_frm As Form
    Private m_lbl As Label

    Public ReadOnly Property ofrmAboutUs As Form
        Get
            If m_frm Is Nothing OrElse m_frm.IsDisposed Then
                m_frm = New Form With {.Text = "About Us", .FormBorderStyle = FormBorderStyle.FixedDialog,
                    .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False,
                    .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(320, 120)}
                m_lbl = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
                Dim btn As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}
                AddHandler btn.Click, Sub() m_frm.Close()
                m_frm.Controls.Add(m_lbl)
                m_frm.Controls.Add(btn)
                AddHandler m_frm.FormClosed, Sub() RaiseEvent AboutUsclosed()
            End If
            Return m_frm
        End Get
    End Property

    Public Sub ShowAboutUs()
        Dim frm As Form = ofrmAboutUs
        m_lbl.Text = ProductName & vbCrLf & "Version " & ProductVersion
        frm.Show()
        frm.BringToFront()
    End Sub

End Class
