Imports System.Net.Sockets
Imports System.Threading
Imports ClientServer
Imports LimitStructure.mdlStructureServer
Imports Xunit

''' <summary>The other client of a job (one client program runs per process): a raw connection speaking the client's framing.</summary>
Public Class Peer
    Implements IDisposable

    ''' <summary>
    ''' The socket to the server. Dispose closes it, and after that the reader thread stops at its
    ''' next failed read.
    ''' </summary>
    Private ReadOnly m_tcp As New TcpClient
    ''' <summary>
    ''' Messages received so far, as code plus payload, in arrival order. The reader thread adds to
    ''' this list and Take removes from it, so every access locks on the list itself.
    ''' </summary>
    Private ReadOnly m_alMsgs As New List(Of KeyValuePair(Of MessageCodes, Byte()))

    ''' <summary>
    ''' Connects, starts the reader and logs in. The peer is ready only after the Login reply
    ''' reports Success and a StatusDetails message has arrived. Either wait throws TimeoutException
    ''' after 10 s, and a failed login fails the test through the Assert.
    ''' </summary>
    Public Sub New(ByVal iPort As Integer, ByVal sUser As String, ByVal sPwd As String)
        m_tcp.Connect("127.0.0.1", iPort)
        ' The reader must already be running, because WaitFor sees only what it has queued. It is
        ' a background thread, so a thread blocked in Read does not keep the test process alive.
        Dim th As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
        th.Start()
        ' The password goes out as the GetMD5Hash of sPwd. The machine fields are fixed values.
        Send(MessageCodes.Login, New LoginRequest With {.UserID = sUser, .Password = ClassLibrary.mdlCommon.GetMD5Hash(sPwd),
             .LocalIP = "127.0.0.1", .HDSerialNumber = "T", .MACAddress = "T", .MachineID = "T"})
        Assert.True(Decode(Of LoginResponse)(WaitFor(MessageCodes.Login)).Success)
        ' Taking StatusDetails here means later WaitFor calls start after the login traffic.
        WaitFor(MessageCodes.StatusDetails)
    End Sub

    Public Sub Send(ByVal code As MessageCodes, ByVal oData As Object)
        ' Serialises oData under code, wraps it with BuildFrame and writes the whole frame on the
        ' caller's thread with a single Write.
        Dim frame() As Byte = BuildFrame(GetBytes2Send(oData, code, eOSBit.x86))
        m_tcp.GetStream.Write(frame, 0, frame.Length)
    End Sub

    ''' <summary>Takes the first message received with this code (and passing oTest), waiting up to 10 s.</summary>
    Public Function WaitFor(ByVal code As MessageCodes, Optional ByVal oTest As Func(Of Byte(), Boolean) = Nothing) As Byte()
        Return Take({code}, oTest).Value
    End Function

    ''' <summary>The first message received with one of these codes (and passing oTest), waiting up to 10 s.</summary>
    Public Function Take(ByVal codes() As MessageCodes, Optional ByVal oTest As Func(Of Byte(), Boolean) = Nothing) As KeyValuePair(Of MessageCodes, Byte())
        ' Polls every 20 ms. After 10 s without a match it throws a TimeoutException that names
        ' the codes it waited for.
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do While sw.ElapsedMilliseconds < 10000
            SyncLock m_alMsgs
                ' FindIndex scans from the oldest message, so the earliest match wins. Messages
                ' that do not match stay queued for later calls. oTest runs while the lock is
                ' held.
                Dim i As Integer = m_alMsgs.FindIndex(Function(m) codes.Contains(m.Key) AndAlso (oTest Is Nothing OrElse oTest(m.Value)))
                If i >= 0 Then
                    Dim m As KeyValuePair(Of MessageCodes, Byte()) = m_alMsgs(i)
                    ' Removing the match means each message is handed to at most one caller.
                    m_alMsgs.RemoveAt(i)
                    Return m
                End If
            End SyncLock
            Thread.Sleep(20)
        Loop
        Throw New TimeoutException("no " & String.Join(", ", codes))
    End Function

    Public Shared Function Decode(Of T)(ByVal b() As Byte) As T
        ' Turns a payload into the structure T through Bytes2Struct.
        Return CType(LimitStructure.mdlCommon.Bytes2Struct(b, GetType(T)), T)
    End Function

    Private Sub ReadLoop()
        Dim buf(65535) As Byte
        ' Bytes carried across reads, because one read may end partway through a frame or hold
        ' several frames.
        Dim pending() As Byte = New Byte() {}
        Try
            Do
                Dim n As Integer = m_tcp.GetStream.Read(buf, 0, buf.Length)
                ' A read of zero means the server closed the connection, so no further messages
                ' will arrive.
                If n <= 0 Then Return
                Dim chunk(n - 1) As Byte
                Array.Copy(buf, chunk, n)
                pending = LimitStructure.mdlCommon.AddUp(pending, chunk)
                ' Extracts a frame only when pending holds at least 4 bytes plus the MsgCompLen
                ' from its header. For example, a MsgCompLen of 20 needs 24 bytes in pending.
                Do While pending.Length >= 4 AndAlso pending.Length >= 4 + GetCompHdr(pending).MsgCompLen
                    Dim msg() As Byte = GetBytes2Process(pending, GetCompHdr(pending), eOSBit.x86)
                    ' The payload is the message without its first 4 bytes. With an upper bound of
                    ' Length − 5 the array has Length − 4 elements, so a 30-byte message gives 26
                    ' payload bytes copied from offset 4.
                    Dim payload(msg.Length - 5) As Byte
                    Array.Copy(msg, 4, payload, 0, payload.Length)
                    SyncLock m_alMsgs
                        ' The code is read from the message header, while only the payload is
                        ' queued.
                        m_alMsgs.Add(New KeyValuePair(Of MessageCodes, Byte())(GetMsgHdr(msg).MsgCd, payload))
                    End SyncLock
                Loop
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tcp.Close()
    End Sub
End Class
