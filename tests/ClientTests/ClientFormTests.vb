Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports Xunit
Imports xLimitStation

' Run under xvfb-run with MONO_IOMAP=all: every test creates forms.
Public Class ClientFormTests

    <Fact>
    Public Sub EveryFormIsCreatedAndDisposed()
        Dim makers As New List(Of Func(Of Form)) From {
            Function() New frmSplashScreen, Function() New frmClientLogin, Function() New frmChangePassword,
            Function() New frmDownLoad, Function() New frmLimitStation, Function() New frmLimitStationForHo,
            Function() New frmViewAllLimit, Function() New frmIndLimitReq, Function() New frmReqApproveByHo,
            Function() New frmUploadCheque(New Byte() {}, "x.jpg"), Function() New frmUserIDWiseLimit,
            Function() New frmLimitUpdationLog, Function() New frmMappedIPList, Function() New frmDuplicateMappedIPDetails,
            Function() New frmLimitHistory(eRepTypeHistory.History), Function() New frmLimitHistory(eRepTypeHistory.HistoryBP),
            Function() New frmAllClientMarginLedger, Function() New frmPredefinedReasons, Function() New FrmTBGrid,
            Function() New frmSalesMisReport(eMisReportType.MisReport), Function() New frmSalesMisReport(eMisReportType.ExchWiseMisReport),
            Function() New frmSalesMisReport(eMisReportType.RMPerf), Function() New frmEntityWiseRevenueTracker(eReportType.RTEntityWise),
            Function() New frmEntityWiseRevenueTracker(eReportType.RTDateWise), Function() New frmMDIClient}
        For Each make In makers
            make().Dispose()
        Next
    End Sub

    ''' <summary>
    ''' First run (no colordef.dat) with nobody listening on the configured port: the splash's
    ''' connect fails, it says so in a message box and disposes itself.
    ''' </summary>
    <Fact>
    Public Sub SplashWithNoServerSaysFailedToConnect()
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim iPort As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Assert.Contains("Failed to connect to Limit Server", RunSplash(iPort))
    End Sub

    ''' <summary>First run with the server up: the splash connects to the address in ServerConfLimit.cfg and asks for the server config.</summary>
    <Fact>
    Public Sub SplashAsksTheConfiguredServerForItsConfig()
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Try
            Assert.Empty(RunSplash(CType(l.LocalEndpoint, IPEndPoint).Port))
            Using c As Sockets.TcpClient = l.AcceptTcpClient()
                c.ReceiveTimeout = 5000
                Dim buf(4095) As Byte
                Dim n As Integer = c.GetStream().Read(buf, 0, buf.Length)
                ReDim Preserve buf(n - 1)
                Dim msg() As Byte = ClientServer.GetBytes2Process(buf, ClientServer.GetCompHdr(buf), ClientServer.eOSBit.x86)
                Assert.Equal(CUShort(LimitStructure.mdlStructureServer.MessageCodes.ServerConfig), CUShort(ClientServer.GetMsgHdr(msg).MsgCd))
            End Using
        Finally
            l.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the client's settings for 127.0.0.1:iPort, shows the splash (first run) and returns
    ''' the texts of the message boxes it showed, closing each as it appears.
    ''' </summary>
    Private Function RunSplash(ByVal iPort As Integer) As List(Of String)
        File.WriteAllText(Path.Combine(Application.StartupPath, "ServerConfLimit.cfg"), "IP=127.0.0.1" & vbCrLf & "PIP=127.0.0.1" & vbCrLf & "PORT=" & iPort & vbCrLf)
        File.Delete(Path.Combine(Application.StartupPath, "colordef.dat"))
        ' The splash reads StartupPath & "\ServerConfLimit.cfg": without MONO_IOMAP=all it would end the process.
        Assert.True(File.Exists(Application.StartupPath & "\ServerConfLimit.cfg"), "run with MONO_IOMAP=all")

        Dim alShown As New List(Of String)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If f.GetType().Name = "MessageBoxForm" Then
                                         alShown.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        ' The client's socket events go to this thread's context, as in the program.
        Dim oldCtx As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim ofrm As New frmSplashScreen
        Try
            tmr.Start()
            ofrm.Show()
            For i As Integer = 1 To 20
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Next
        Finally
            tmr.Stop()
            Threading.SynchronizationContext.SetSynchronizationContext(oldCtx)
        End Try
        Assert.True(ofrm.IsDisposed)
        Return alShown
    End Function
End Class
