Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports ClientServer
Imports LimitStructure.mdlStructureServer

Public Class ClientTests

    ' Runs the message loop of this (UI) thread until cond holds or 5 seconds pass.
    Private Shared Sub PumpUntil(ByVal cond As Func(Of Boolean))
        ' The stopwatch caps the wait at 5 seconds, so a missing event makes the next assertion
        ' fail instead of hanging the test. DoEvents is what runs the callbacks posted through the
        ' WindowsFormsSynchronizationContext.
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Do Until cond() OrElse sw.ElapsedMilliseconds > 5000
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    <Fact>
    Public Sub ConnectReceiveSendAndServerCloseOnUiThread()
        ' clsClient's events are posted to the context current when it connects, so a WinForms
        ' context is installed here. The previous one is restored in Finally so later tests start
        ' unchanged.
        Dim oldCtx As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' Port 0 makes the OS pick a free port, read back from LocalEndpoint.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            ' Kept so every SocketDataArrival call can be checked against the thread that
            ' connected.
            Dim uiThread As Integer = Thread.CurrentThread.ManagedThreadId
            Dim client As New clsClient
            Dim received As New List(Of Byte)
            Dim threads As New List(Of Integer)
            Dim connected, disconnected As Boolean
            AddHandler client.SocketConnected, Sub() connected = True
            AddHandler client.SocketDisconnected, Sub() disconnected = True
            AddHandler client.SocketDataArrival, Sub(b() As Byte)
                                                     received.AddRange(b)
                                                     threads.Add(Thread.CurrentThread.ManagedThreadId)
                                                 End Sub

            ' The connection completes into the listener's backlog, so AcceptTcpClient below
            ' returns at once.
            Assert.True(client.Connect("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port, True, False, True, True))
            Assert.True(client.IsConnected)
            Assert.Equal("127.0.0.1", client.LocalIP)
            Using server As TcpClient = listener.AcceptTcpClient()
                ' 200 zero bytes framed as a ServerConfig message. Received bytes are compared
                ' with the whole frame, so the client passes raw bytes up without splitting
                ' frames.
                Dim frame() As Byte = BuildFrame(GetBytes2Send(New Byte(199) {}, MessageCodes.ServerConfig, eOSBit.x86))
                server.GetStream().Write(frame, 0, frame.Length)
                ' Data may come in several arrival events, so the wait is on the running total,
                ' not on one call.
                PumpUntil(Function() received.Count >= frame.Length)
                Assert.True(connected)
                Assert.Equal(frame, received.ToArray())
                Assert.All(threads, Sub(t) Assert.Equal(uiThread, t))

                ' Send frames the message; the server side splits it with the same helpers.
                client.Send(GetBytes2Send(New Byte() {5, 6}, MessageCodes.Login, eOSBit.x86))
                ' A single Read is taken to hold the whole small frame. GetBytes2Process then
                ' strips the compression header and the 4-byte message header sits before the
                ' payload.
                Dim buf(99) As Byte
                Dim n As Integer = server.GetStream().Read(buf, 0, buf.Length)
                Dim data() As Byte = buf.Take(n).ToArray()
                Dim msg() As Byte = GetBytes2Process(data, GetCompHdr(data), eOSBit.x86)
                Assert.Equal(MessageCodes.Login, GetMsgHdr(msg).MsgCd)
                Assert.Equal(New Byte() {5, 6}, msg.Skip(4).ToArray())
            End Using
            ' Closing the server side at End Using is what makes the client raise
            ' SocketDisconnected and clear IsConnected.
            PumpUntil(Function() disconnected)
            Assert.True(disconnected)
            Assert.False(client.IsConnected)
        Finally
            listener.Stop()
            SynchronizationContext.SetSynchronizationContext(oldCtx)
        End Try
    End Sub

    <Fact>
    Public Sub ConnectToClosedPortFailsAndRaisesServerSocketNotAvailable()
        ' The listener is stopped once its port is known, so the connect is refused.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim client As New clsClient
        Dim notAvailable As Boolean
        AddHandler client.ServerSocketNotAvailable, Sub() notAvailable = True
        Assert.False(client.Connect("127.0.0.1", port, True, False, True, True))
        Assert.True(notAvailable)
        Assert.False(client.IsConnected)
        ' A client that never connected throws InvalidOperationException on Send.
        Assert.Throws(Of InvalidOperationException)(Sub() client.Send(New Byte() {0, 0, 0, 0}))
    End Sub

End Class
