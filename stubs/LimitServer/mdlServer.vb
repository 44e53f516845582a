' Stand-in for the Limit server (the real one is not in the repo): the core. Listens on 127.0.0.1 at
' PORT of LimitServer.cfg, keeps one clsSession per connected client, reads the client's frames with
' lib/ClientServer's helpers and hands each request to the handler registered for its MessageCode.
' Handlers live in files named mdl*Handlers.vb; each such module has a Public Sub Register() that
' calls mdlServer.Handle(code, AddressOf ...) for its codes. Register is found and called at start,
' so a new handler file needs no edit here.
' Console: a typed line goes to every client as a Notification; "/shutdown [text]" sends
' PerformShutdown; "/quit" stops the server.
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports LimitStructure.mdlStructureServer

Public Module mdlServer

    Public Delegate Sub RequestHandler(ByVal oSession As clsSession, ByVal bytData() As Byte)

    ''' <summary>Code 0x36CD (free in MessageCodes) carries the limit-closed clients list; 005's ProcessData joins it to ProcessLimitClosedClientCodeList.</summary>
    Public Const LimitClosedClients As MessageCodes = CType(&H36CD, MessageCodes)

    Private ReadOnly m_htHandlers As New Dictionary(Of MessageCodes, RequestHandler)
    Private ReadOnly m_htBeforeLogin As New HashSet(Of MessageCodes)
    Private ReadOnly m_alSessions As New List(Of clsSession)
    ''' <summary>Session id -> UserID of every logged-in session; clsBusLogic.ValidateLogin refuses an ID found among the values.</summary>
    Public ReadOnly g_slLoggedIn As New SortedList
    ''' <summary>Settings: LimitServer.cfg beside the program, overridden by KEY=VALUE arguments.</summary>
    Public g_Cfg As ClassLibrary.clsPersistValues
    ''' <summary>Whether the client's version (oSession.VerNo) is older than the release; set by the auto-update handlers, False until then.</summary>
    Public g_IsNewVersion As Func(Of clsSession, Boolean) = Function(s) False
    Private m_Listener As TcpListener
    Private m_iNextId As Integer

    Public Sub Main(ByVal args() As String)
        Start(args)
        Console.WriteLine("Limit server stand-in on 127.0.0.1:" & Port & ". Type a message for all clients, /shutdown [text], /quit.")
        Do
            Dim sLine As String = Console.ReadLine()
            If sLine Is Nothing Then Thread.Sleep(Timeout.Infinite)
            If Not HandleConsoleLine(sLine) Then Exit Do
        Loop
        [Stop]()
    End Sub

    ''' <summary>Reads the settings, registers the handler modules and starts listening.</summary>
    Public Sub Start(ByVal args() As String)
        g_Cfg = New ClassLibrary.clsPersistValues(Path.Combine(BaseDir, "LimitServer.cfg"))
        For Each sArg As String In args
            Dim i As Integer = sArg.IndexOf("="c)
            If i > 0 Then g_Cfg.WriteValue(sArg.Substring(0, i), sArg.Substring(i + 1))
        Next
        If m_htHandlers.Count = 0 Then
            For Each t As Type In GetType(mdlServer).Assembly.GetTypes()
                If t.Name.StartsWith("mdl") AndAlso t.Name.EndsWith("Handlers") Then
                    Dim mi As MethodInfo = t.GetMethod("Register", BindingFlags.Public Or BindingFlags.Static)
                    If mi IsNot Nothing Then mi.Invoke(Nothing, Nothing)
                End If
            Next
        End If
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        m_Listener.Start()
        Dim th As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "LimitServer accept"}
        th.Start()
    End Sub

    Public Sub [Stop]()
        Try
            If m_Listener IsNot Nothing Then m_Listener.Stop()
        Catch ex As Exception
        End Try
        For Each s As clsSession In Sessions()
            s.Close()
        Next
    End Sub

    Public ReadOnly Property BaseDir As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Public ReadOnly Property Port As Integer
        Get
            Return CInt(g_Cfg.ReadValue("PORT"))
        End Get
    End Property

    ''' <summary>A setting that names a file or folder, made absolute against the program's folder.</summary>
    Public Function CfgPath(ByVal sKey As String) As String
        Return Path.GetFullPath(Path.Combine(BaseDir, g_Cfg.ReadValue(sKey)))
    End Function

    ''' <summary>A data layer for one request, on the UDL of the settings (clsBusLogic keeps no state between calls).</summary>
    Public Function NewBusLogic() As LimitDataLayer.clsBusLogic
        Return New LimitDataLayer.clsBusLogic(CfgPath("UDL"))
    End Function

    ''' <summary>Registers the handler of a request code; bBeforeLogin lets it run on a session that has not logged in.</summary>
    Public Sub Handle(ByVal code As MessageCodes, ByVal handler As RequestHandler, Optional ByVal bBeforeLogin As Boolean = False)
        m_htHandlers(code) = handler
        If bBeforeLogin Then m_htBeforeLogin.Add(code)
    End Sub

    Public Function Sessions() As clsSession()
        SyncLock m_alSessions
            Return m_alSessions.ToArray
        End SyncLock
    End Function

    ''' <summary>Sends to every connected session (or those oFilter accepts).</summary>
    Public Sub Broadcast(ByVal code As MessageCodes, ByVal oData As Object, Optional ByVal oFilter As Func(Of clsSession, Boolean) = Nothing)
        For Each s As clsSession In Sessions()
            If oFilter Is Nothing OrElse oFilter(s) Then s.Send(code, oData)
        Next
    End Sub

    ''' <summary>One console line: False for /quit.</summary>
    Public Function HandleConsoleLine(ByVal sLine As String) As Boolean
        sLine = sLine.Trim
        If sLine = "" Then Return True
        If sLine.Equals("/quit", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim stMsg As New stMessageAll With {.iMsgTyp = eMsgType.Notification, .LoginID = "HO"}
        If sLine.StartsWith("/shutdown", StringComparison.OrdinalIgnoreCase) Then
            Dim sText As String = sLine.Substring(9).Trim
            stMsg.Msg = If(sText = "", "The Limit server is shutting down. xLimitStation will close now.", sText)
            Broadcast(MessageCodes.PerformShutdown, stMsg)
        Else
            stMsg.Msg = sLine
            Broadcast(MessageCodes.Notification, stMsg)
        End If
        Return True
    End Function

    Private Sub AcceptLoop()
        Do
            Dim tcp As TcpClient
            Try
                tcp = m_Listener.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Dim s As New clsSession(Interlocked.Increment(m_iNextId), tcp)
            SyncLock m_alSessions
                m_alSessions.Add(s)
            End SyncLock
            Log(s, "connected from " & tcp.Client.RemoteEndPoint.ToString)
            Dim th As New Thread(AddressOf s.Run) With {.IsBackground = True, .Name = "LimitServer session " & s.Id}
            th.Start()
        Loop
    End Sub

    ''' <summary>Runs the handler of one request; refuses codes that need a login, answers unknown codes and failures with ErrorMsg.</summary>
    Friend Sub Dispatch(ByVal s As clsSession, ByVal code As MessageCodes, ByVal bytData() As Byte)
        Dim handler As RequestHandler = Nothing
        If Not m_htHandlers.TryGetValue(code, handler) Then
            Log(s, "no handler for " & code.ToString)
            SendError(s, code, "Request " & CUShort(code) & " is not served by this server")
        ElseIf Not s.LoggedIn AndAlso Not m_htBeforeLogin.Contains(code) Then
            SendError(s, code, "Please login first")
        Else
            Try
                handler(s, bytData)
            Catch ex As Exception
                ClassLibrary.mdlCommon.ErrorLog(ex)
                Log(s, code.ToString & " failed: " & ex.Message)
                SendError(s, code, "Unable to process request: " & ex.Message)
            End Try
        End If
    End Sub

    Friend Sub Closed(ByVal s As clsSession)
        SyncLock m_alSessions
            m_alSessions.Remove(s)
        End SyncLock
        SyncLock g_slLoggedIn
            g_slLoggedIn.Remove(s.Id)
        End SyncLock
        Log(s, "disconnected")
    End Sub

    Public Sub SendError(ByVal s As clsSession, ByVal code As MessageCodes, ByVal sMsg As String)
        s.Send(MessageCodes.ErrorMsg, New ErrorMessage With {.ErrorMessage = sMsg, .MsgCode = code})
    End Sub

    Public Sub Log(ByVal s As clsSession, ByVal sMsg As String)
        Console.WriteLine(Now.ToString("HH:mm:ss") & " [" & If(s Is Nothing, "-", s.Id & If(s.UserID = "", "", " " & s.UserID)) & "] " & sMsg)
    End Sub

#Region "Tables to structures"

    ''' <summary>
    ''' Fills a structure of type t from a row: each column sets the property or field of the same
    ''' name (case ignored); a column no top-level member takes goes to a nested structure (see
    ''' SetMember). Dates to numbers and numbers to dates go through D2N/N2D; Nulls are skipped; a
    ''' value that does not convert is left out and logged.
    ''' </summary>
    Public Function Row2Struct(ByVal row As DataRow, ByVal t As Type) As ValueType
        Dim oStruct As ValueType = CType(Activator.CreateInstance(t), ValueType)
        For Each col As DataColumn In row.Table.Columns
            Try
                If Not IsDBNull(row(col)) Then SetMember(oStruct, col.ColumnName, row(col))
            Catch ex As Exception
                Log(Nothing, t.Name & "." & col.ColumnName & ": " & ex.Message)
            End Try
        Next
        Return oStruct
    End Function

    Private Const FLAGS As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase

    Private Function SetMember(ByVal oStruct As ValueType, ByVal sName As String, ByVal oValue As Object) As Boolean
        Dim t As Type = oStruct.GetType
        Dim pi As PropertyInfo = t.GetProperty(sName, FLAGS)
        If pi IsNot Nothing AndAlso pi.CanWrite Then
            pi.SetValue(oStruct, ConvertTo(oValue, pi.PropertyType), Nothing)
            Return True
        End If
        Dim fi As FieldInfo = t.GetField(sName, FLAGS)
        If fi IsNot Nothing AndAlso Not fi.FieldType.IsArray AndAlso Not IsNested(fi.FieldType) Then
            fi.SetValue(oStruct, ConvertTo(oValue, fi.FieldType))
            Return True
        End If
        ' A prefixed column goes to the nested structure its prefix names ("App" or "AppLimit_" for
        ' AppLimit), an unprefixed one to the first nested structure that has the member.
        Dim aNested() As FieldInfo = t.GetFields(BindingFlags.Public Or BindingFlags.Instance).Where(Function(f) IsNested(f.FieldType)).ToArray
        For iPass As Integer = 0 To 1
            For Each nf As FieldInfo In aNested
                Dim sInner As String = sName
                If iPass = 0 Then
                    Dim sPrefix As String = If(sName.StartsWith(nf.Name & "_", StringComparison.OrdinalIgnoreCase), nf.Name & "_", nf.Name.Replace("Limit", ""))
                    If sPrefix = "" OrElse sPrefix = nf.Name OrElse Not sName.StartsWith(sPrefix, StringComparison.OrdinalIgnoreCase) Then Continue For
                    sInner = sName.Substring(sPrefix.Length)
                End If
                Dim oInner As ValueType = CType(nf.GetValue(oStruct), ValueType)
                If SetMember(oInner, sInner, oValue) Then
                    nf.SetValue(oStruct, oInner)
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    Private Function IsNested(ByVal t As Type) As Boolean
        Return t.IsValueType AndAlso Not t.IsPrimitive AndAlso Not t.IsEnum AndAlso t.Namespace <> "System"
    End Function

    Private Function ConvertTo(ByVal oValue As Object, ByVal t As Type) As Object
        If t Is GetType(String) Then Return CStr(oValue).Trim
        If t Is GetType(Date) Then Return If(TypeOf oValue Is Date, oValue, ClassLibrary.mdlCommon.N2D(Convert.ToInt64(oValue)))
        If t Is GetType(Boolean) Then Return If(TypeOf oValue Is String, CStr(oValue).Trim = "1" OrElse CStr(oValue).Trim.ToUpper = "TRUE", CBool(oValue))
        If TypeOf oValue Is Date Then oValue = ClassLibrary.mdlCommon.D2N(CDate(oValue))
        If t.IsEnum Then Return [Enum].ToObject(t, Convert.ToInt64(oValue))
        Return Convert.ChangeType(oValue, t)
    End Function

    ''' <summary>
    ''' Sends the rows in packets of type tPacket (a structure with one fixed array of records and,
    ''' usually, PktCount): each record made by fill (Row2Struct when Nothing), PktCount = packets
    ''' still to come, so the last has 0. No rows still send one empty packet, so the client's list
    ''' is completed.
    ''' </summary>
    Public Sub SendInPackets(ByVal s As clsSession, ByVal code As MessageCodes, ByVal tPacket As Type, ByVal oTable As DataTable,
                             Optional ByVal fill As Func(Of DataRow, Object) = Nothing)
        Dim fData As FieldInfo = tPacket.GetFields(BindingFlags.Public Or BindingFlags.Instance).First(Function(f) f.FieldType.IsArray)
        Dim fCount As FieldInfo = tPacket.GetField("PktCount")
        Dim tRec As Type = fData.FieldType.GetElementType
        Dim iPer As Integer = CType(Attribute.GetCustomAttribute(fData, GetType(Runtime.InteropServices.MarshalAsAttribute)), Runtime.InteropServices.MarshalAsAttribute).SizeConst
        Dim iRows As Integer = If(oTable Is Nothing, 0, oTable.Rows.Count)
        Dim iPkts As Integer = Math.Max(1, (iRows + iPer - 1) \ iPer)
        For p As Integer = 0 To iPkts - 1
            Dim oPkt As ValueType = CType(Activator.CreateInstance(tPacket), ValueType)
            Dim aRecs As Array = Array.CreateInstance(tRec, iPer)
            For i As Integer = 0 To iPer - 1
                Dim r As Integer = p * iPer + i
                If r >= iRows Then Exit For
                aRecs.SetValue(If(fill Is Nothing, Row2Struct(oTable.Rows(r), tRec), fill(oTable.Rows(r))), i)
            Next
            fData.SetValue(oPkt, aRecs)
            If fCount IsNot Nothing Then fCount.SetValue(oPkt, iPkts - 1 - p)
            s.Send(code, oPkt)
        Next
    End Sub

#End Region

End Module
