' Stand-in for System.Messaging (MSMQ) under Mono: only the members LimitDataLayer.clsMSMQ calls.
' A queue is a folder <root>/<host>/private$/<name> (lower case); root comes from the MSMQ_ROOT
' environment variable (default <temp>/msmq). Each sent message is filed as <n>.body (the body
' bytes) and <n>.props (Label=, AppSpecific=, BodyType= lines), n counting up from 000001.
Imports System.IO
Imports System.Reflection

<Assembly: AssemblyVersion("4.0.0.0")>
<Assembly: AssemblyFileVersion("4.0.0.0")>

Namespace System.Messaging

    Public Class MessageQueue
        Private m_Path As String = ""

        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                m_Path = value
            End Set
        End Property

        ''' <summary>The queue can be read when its folder exists.</summary>
        Public ReadOnly Property CanRead() As Boolean
            Get
                Return Directory.Exists(QueueFolder())
            End Get
        End Property

        Public Sub Send(ByVal obj As Object)
            Dim msg As Message = DirectCast(obj, Message)
            If msg.BodyStream Is Nothing Then
                If msg.Formatter Is Nothing Then Throw New MessageQueueException("No formatter for the message body.")
                msg.Formatter.Write(msg, msg.Body)
            End If
            Dim dir As String = QueueFolder()
            If Not Directory.Exists(dir) Then Throw New MessageQueueException("Queue not found: " & m_Path)
            Dim body(CInt(msg.BodyStream.Length) - 1) As Byte
            msg.BodyStream.Position = 0
            msg.BodyStream.Read(body, 0, body.Length)
            ' Take the next free number; CreateNew keeps two senders from sharing one.
            Dim n As Integer = Directory.GetFiles(dir, "*.body").Length
            Dim fs As FileStream = Nothing
            Do
                n += 1
                Try
                    fs = New FileStream(IO.Path.Combine(dir, n.ToString("D6") & ".body"), FileMode.CreateNew)
                Catch ex As IOException When File.Exists(IO.Path.Combine(dir, n.ToString("D6") & ".body"))
                End Try
            Loop While fs Is Nothing
            Using fs
                fs.Write(body, 0, body.Length)
            End Using
            File.WriteAllText(IO.Path.Combine(dir, n.ToString("D6") & ".props"),
                "Label=" & msg.Label & vbLf & "AppSpecific=" & msg.AppSpecific & vbLf & "BodyType=" & msg.BodyType & vbLf)
        End Sub

        ''' <summary>Maps "FormatName:DIRECT=TCP:host\private$\name" (or OS:, or a plain
        ''' "host\private$\name") to the queue folder.</summary>
        Private Function QueueFolder() As String
            Dim p As String = m_Path.Trim()
            If p.StartsWith("FormatName:", StringComparison.OrdinalIgnoreCase) Then
                p = p.Substring(p.IndexOf(":"c) + 1)
                If p.StartsWith("DIRECT=", StringComparison.OrdinalIgnoreCase) Then p = p.Substring(p.IndexOf(":"c) + 1)
            End If
            Dim parts() As String = p.Split("\"c)
            If parts.Length < 2 OrElse parts(0) = "" Then Throw New MessageQueueException("Invalid queue path: " & m_Path)
            If parts(0) = "." Then parts(0) = "localhost"
            Dim root As String = Environment.GetEnvironmentVariable("MSMQ_ROOT")
            If String.IsNullOrEmpty(root) Then root = IO.Path.Combine(IO.Path.GetTempPath(), "msmq")
            For Each part As String In parts
                root = IO.Path.Combine(root, part.ToLowerInvariant())
            Next
            Return root
        End Function
    End Class

    Public Class Message
        Public Property Body() As Object
        Public Property BodyStream() As Stream
        Public Property BodyType() As Integer
        Public Property Formatter() As IMessageFormatter
        Public Property Label() As String = ""
        Public Property AppSpecific() As Integer
    End Class

    Public Interface IMessageFormatter
        Sub Write(ByVal message As Message, ByVal obj As Object)
    End Interface

    ''' <summary>Writes a byte array as raw bytes with body type VT_VECTOR | VT_UI1, the way the
    ''' MSMQ ActiveX formatter stores one.</summary>
    Public Class ActiveXMessageFormatter
        Implements IMessageFormatter

        Public Sub Write(ByVal message As Message, ByVal obj As Object) Implements IMessageFormatter.Write
            If Not TypeOf obj Is Byte() Then Throw New InvalidOperationException("Only a byte array body is supported.")
            message.BodyStream = New MemoryStream(DirectCast(obj, Byte()))
            message.BodyType = &H1011
        End Sub
    End Class

    Public Class MessageQueueException
        Inherits Runtime.InteropServices.ExternalException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
