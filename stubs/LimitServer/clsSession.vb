' Stand-in for the Limit server: one connected client. Reads its frames (ComprMsgHdr + message, split
' and inflated by lib/ClientServer's GetCompHdr/GetBytes2Process/GetMsgHdr) and sends replies framed
' the same way, with MSGHEADER.MsgLen = payload length, as the client's ProcessDataPackets reads it.
Imports System.Net.Sockets
Imports ClientServer
Imports LimitStructure.mdlStructureServer

Public Class clsSession
    Public ReadOnly Id As Integer
    ''' <summary>Login ID once logged in (trimmed).</summary>
    Public UserID As String = ""
    Public IsHO As Boolean
    Public LoggedIn As Boolean
    ''' <summary>The client's version, from its VerNo message.</summary>
    Public VerNo As String = ""
    ''' <summary>Work in progress of the handler files, by a key of their choosing (e.g. chunks of an upload).</summary>
    Public ReadOnly State As New Hashtable

    Private ReadOnly m_tcp As TcpClient
    Private ReadOnly m_stream As NetworkStream
    Private ReadOnly m_lock As New Object
    Private m_bClosed As Boolean

    Public Sub New(ByVal iId As Integer, ByVal tcp As TcpClient)
        Id = iId
        m_tcp = tcp
        m_tcp.NoDelay = True
        m_stream = tcp.GetStream()
    End Sub

    ''' <summary>Sends one reply: oData is a structure, a Byte() payload or Nothing. A failed write closes the session.</summary>
    Public Sub Send(ByVal code As MessageCodes, ByVal oData As Object)
        Dim msg() As Byte = GetBytes2Send(oData, code, eOSBit.x86)
        BitConverter.GetBytes(CUShort(msg.Length - 4)).CopyTo(msg, 0)
        Dim frame() As Byte = BuildFrame(msg, True)
        Try
            SyncLock m_lock
                If m_bClosed Then Return
                m_stream.Write(frame, 0, frame.Length)
            End SyncLock
        Catch ex As Exception
            Close()
        End Try
    End Sub

    ''' <summary>True once the client has closed its end (a reconnect drops the old connection just before the new one logs in).</summary>
    Public ReadOnly Property IsGone As Boolean
        Get
            Try
                Return m_bClosed OrElse (m_tcp.Client.Poll(0, SelectMode.SelectRead) AndAlso m_tcp.Client.Available = 0)
            Catch ex As Exception
                Return True
            End Try
        End Get
    End Property

    Public Sub Close()
        SyncLock m_lock
            If m_bClosed Then Return
            m_bClosed = True
            m_tcp.Close()
        End SyncLock
    End Sub

    ''' <summary>The read loop: takes each whole frame out of what has arrived and dispatches it.</summary>
    Friend Sub Run()
        Dim buf(65535) As Byte
        Dim pending() As Byte = New Byte() {}
        Try
            Do
                Dim n As Integer = m_stream.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                Dim chunk(n - 1) As Byte
                Array.Copy(buf, chunk, n)
                pending = LimitStructure.mdlCommon.AddUp(pending, chunk)
                Do While pending.Length >= 4
                    Dim hdr As ComprMsgHdr = GetCompHdr(pending)
                    If pending.Length < 4 + hdr.MsgCompLen Then Exit Do
                    Dim msg() As Byte = GetBytes2Process(pending, hdr, eOSBit.x86)
                    If msg Is Nothing OrElse msg.Length < 4 Then Continue Do
                    Dim payload(msg.Length - 5) As Byte
                    Array.Copy(msg, 4, payload, 0, payload.Length)
                    Dispatch(Me, GetMsgHdr(msg).MsgCd, payload)
                Loop
            Loop
        Catch ex As Exception
            ' A reset or a Close ends the loop.
        End Try
        Close()
        Closed(Me)
    End Sub
End Class
