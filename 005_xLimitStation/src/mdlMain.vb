''' <summary>
''' Entry point: the splash does the start-up work and disposes itself, so the message loop runs
''' without a main form until the MDI window appears (its Disposed handler ends the program).
''' </summary>
Module mdlMain
    <STAThread()> _
    Public Sub Main()
        SetOSVersion()
        Dim ofrmSplash As New frmSplashScreen
        ofrmSplash.Show()
        Application.Run()
    End Sub
End Module
