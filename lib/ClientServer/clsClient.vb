Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The client's TCP connection to the Limit server.
''' Connect is synchronous: it returns True once the connection is up (so a Send right after it goes
''' out); on failure it raises ServerSocketNotAvailable and returns False.
''' A background thread reads the socket and raises SocketDataArrival with each chunk as it arrives
''' (raw frames, possibly several or part of one: the client splits them with the mdlFraming helpers).
''' Send frames a message (MSGHEADER + payload) with BuildFrame and writes it.
''' The events are posted to the SynchronizationContext of the thread that called Connect (the UI
''' thread, so handlers may open forms), in the order they happen; with no context they are raised on
''' the calling/reader thread. ProcessDataPacket is declared for the client's handler but never
''' raised: the client takes its messages from SocketDataArrival (only one of the two may deliver).
''' SocketDisconnected is raised when the server or the network ends the connection, not by Disconnect.
''' </summary>
Public Class clsClient

    Public Event ProcessDataPacket(ByVal Bytes2Process() As Byte, ByVal MsgCd As UShort)
    Public Event SocketDataArrival(ByVal BytesRecd() As Byte)
    Public Event SocketConnected()
    Public Event SocketDisconnected()
    Public Event ServerSocketNotAvailable()

    Private Const CONNECT_TIMEOUT_MS As Integer = 5000

    ''' <summary>Kept for the callers (they set it False before connecting); it changes nothing here.</summary>
    Public Property PerformDnld As Boolean

    Private m_tcp As TcpClient
    Private m_stream As NetworkStream
    Private m_ctx As SynchronizationContext
    Private m_bCompress As Boolean = True
    Private m_iGen As Integer               ' bumped by every Connect/Disconnect; an old reader stays quiet
    Private ReadOnly m_lock As New Object

    Public ReadOnly Property IsConnected As Boolean
        Get
            Dim tcp As TcpClient = m_tcp
            Return tcp IsNot Nothing AndAlso tcp.Client IsNot Nothing AndAlso tcp.Connected
        End Get
    End Property

    ''' <summary>The local address of the connection; when not connected, this machine's first IPv4 address.</summary>
    Public ReadOnly Property LocalIP As String
        Get
            Try
                If IsConnected Then Return CType(m_tcp.Client.LocalEndPoint, IPEndPoint).Address.ToString
                For Each ip As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
                    If ip.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(ip) Then Return ip.ToString
                Next
            Catch ex As Exception
            End Try
            Return "127.0.0.1"
        End Get
    End Property

    ''' <param name="bKeepAlive">sets the socket's keep-alive option</param>
    ''' <param name="bRaisePackets">accepted for the callers (they pass False): arrivals always go out raw through SocketDataArrival</param>
    ''' <param name="bCompress">Send compresses a message when that makes it shorter</param>
    ''' <param name="bNoDelay">turns Nagle's delay off</param>
    Public Function Connect(ByVal sIP As String, ByVal iPort As Integer, ByVal bKeepAlive As Boolean, ByVal bRaisePackets As Boolean,
                            ByVal bCompress As Boolean, ByVal bNoDelay As Boolean) As Boolean
        If SynchronizationContext.Current IsNot Nothing Then m_ctx = SynchronizationContext.Current
        Disconnect("Reconnect")
        Dim tcp As New TcpClient
        Try
            Dim ar As IAsyncResult = tcp.BeginConnect(sIP, iPort, Nothing, Nothing)
            If Not ar.AsyncWaitHandle.WaitOne(CONNECT_TIMEOUT_MS) Then Throw New TimeoutException("No answer from " & sIP & ":" & iPort)
            tcp.EndConnect(ar)
            tcp.NoDelay = bNoDelay
            tcp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, bKeepAlive)
        Catch ex As Exception
            tcp.Close()
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Raise(Sub() RaiseEvent ServerSocketNotAvailable())
            Return False
        End Try
        Dim iGen As Integer
        SyncLock m_lock
            m_iGen += 1
            iGen = m_iGen
            m_tcp = tcp
            m_stream = tcp.GetStream()
            m_bCompress = bCompress
        End SyncLock
        Raise(Sub() RaiseEvent SocketConnected())
        Dim th As New Thread(Sub() ReadLoop(tcp, iGen)) With {.IsBackground = True, .Name = "clsClient reader"}
        th.Start()
        Return True
    End Function

    ''' <summary>Closes the connection without raising SocketDisconnected.</summary>
    Public Sub Disconnect(ByVal sReason As String)
        SyncLock m_lock
            m_iGen += 1
            If m_tcp IsNot Nothing Then m_tcp.Close()
            m_tcp = Nothing
            m_stream = Nothing
        End SyncLock
    End Sub

    ''' <summary>Sends one message (MSGHEADER + payload) as a frame. Throws when not connected or the write fails.</summary>
    Public Sub Send(ByVal data() As Byte)
        Dim iGen As Integer
        Try
            SyncLock m_lock
                If m_stream Is Nothing Then Throw New InvalidOperationException("Not connected to the server")
                iGen = m_iGen
                Dim frame() As Byte = BuildFrame(data, m_bCompress)
                m_stream.Write(frame, 0, frame.Length)
            End SyncLock
        Catch ex As IOException
            Dropped(iGen)
            Throw
        End Try
    End Sub

    Private Sub ReadLoop(ByVal tcp As TcpClient, ByVal iGen As Integer)
        Dim buf(65535) As Byte
        Try
            Dim stream As NetworkStream = tcp.GetStream()
            Do
                Dim n As Integer = stream.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                Dim chunk(n - 1) As Byte
                Array.Copy(buf, chunk, n)
                RaiseArrival(chunk)
            Loop
        Catch ex As Exception
            ' Reading a socket closed by Disconnect ends here too; Dropped ignores that case.
        End Try
        Dropped(iGen)
    End Sub

    Private Sub RaiseArrival(ByVal chunk() As Byte)
        Raise(Sub() RaiseEvent SocketDataArrival(chunk))
    End Sub

    ''' <summary>The connection of generation iGen has ended: if it is still the current one, close it and tell the client.</summary>
    Private Sub Dropped(ByVal iGen As Integer)
        SyncLock m_lock
            If iGen <> m_iGen Then Return
            m_iGen += 1
            If m_tcp IsNot Nothing Then m_tcp.Close()
            m_tcp = Nothing
            m_stream = Nothing
        End SyncLock
        Raise(Sub() RaiseEvent SocketDisconnected())
    End Sub

    Private Sub Raise(ByVal a As Action)
        Dim ctx As SynchronizationContext = m_ctx
        If ctx Is Nothing OrElse ctx Is SynchronizationContext.Current Then
            Invoke(a)
        Else
            ctx.Post(Sub(o) Invoke(a), Nothing)
        End If
    End Sub

    Private Shared Sub Invoke(ByVal a As Action)
        Try
            a()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

End Class
