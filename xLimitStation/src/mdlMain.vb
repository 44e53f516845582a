''' <summary>
''' Entry point: the splash does the start-up work and disposes itself, so the message loop runs
''' without a main form until the MDI window appears (its Disposed handler ends the program). When
''' the splash opened no main window and left no connection waiting for the server, the program ends.
''' </summary>
Module mdlMain
    <STAThread()> _
    Public Sub Main()
        SetOSVersion()
        Dim ofrmSplash As New frmSplashScreen
        ofrmSplash.Show()
        If g_objMDIMain IsNot Nothing OrElse g_objclient.IsConnected Then Application.Run()
    End Sub
End Module
