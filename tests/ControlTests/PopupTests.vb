''' <summary>
''' Runs two popup components on live forms. The xAboutUs box is shown as an MDI child of a shown
''' container, and each close raises AboutUsclosed exactly once, including for the box shown on the
''' second pass. The xNotifier popup is found as the last entry in Application.OpenForms, which must
''' be opened by Show. Its Msg text is in its first control, and it stays on top.
''' </summary>
Public Class PopupTests

    <Fact>
    Public Sub AboutBoxShowsOverMdiWindowAndReportsClose()
        Using mdi As New Form With {.IsMdiContainer = True}
            mdi.Show()
            Dim about As New xAboutUs.clsUtilAboutUs With {.ProductName = "xLimitStation", .ProductVersion = "1.2"}
            Dim closed As Integer
            AddHandler about.AboutUsclosed, Sub() closed += 1
            For i As Integer = 1 To 2                   ' a closed box is replaced the next time
                about.ofrmAboutUs.MdiParent = mdi
                about.ShowAboutUs()
                Assert.True(about.ofrmAboutUs.Visible)
                Assert.Contains(about.ofrmAboutUs, mdi.MdiChildren)
                about.ofrmAboutUs.Close()
                Assert.Equal(i, closed)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NotifierPopsUpWithMessage()
        Dim n As New xNotifier.xNotifier With {.Msg = "Limit approved for AB123"}
        n.Show()
        Dim popup As Form = Application.OpenForms.Cast(Of Form)().Last()
        Assert.Equal("Limit approved for AB123", popup.Controls(0).Text)
        Assert.True(popup.TopMost)
        popup.Close()
    End Sub

End Class
