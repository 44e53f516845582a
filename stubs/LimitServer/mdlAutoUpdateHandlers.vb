' Stand-in for the Limit server: auto-update of the client xLimitStation from the release folder
' (RELEASE of LimitServer.cfg). At login, LoginResponse.NewVersion is set when the release's
' xLimitStation.exe has a higher file version than the version the client sent (VerNo). The client then
' sends ClientVersionReq: the release's file list goes back as VersionDetails packets, built by
' AutoUpdate's ClsAutoUpdate. It answers with AutoUpdateReq packets naming the files it lacks or has
' older: each goes back as FileData chunks, and FileData{AllDone = 1} follows the request's last packet.
Imports System.Text.RegularExpressions
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlAutoUpdateStruct

Public Module mdlAutoUpdateHandlers

    ''' <summary>The client's program: its version in the release is the release's version.</summary>
    Public Const ClientExe As String = "xLimitStation.exe"
    ''' <summary>ClsAutoUpdate keeps its record (CLIENTVERSION.dat) beside the server: one scan at a time.</summary>
    Private ReadOnly m_lock As New Object

    Public Sub Register()
        Handle(MessageCodes.ClientVersionReq, AddressOf OnClientVersionReq)
        Handle(MessageCodes.AutoUpdateReq, AddressOf OnAutoUpdateReq)
        g_IsNewVersion = AddressOf IsNewVersion
    End Sub

    ''' <summary>True when the release holds xLimitStation.exe with a file version above the client's VerNo.</summary>
    Public Function IsNewVersion(ByVal s As clsSession) As Boolean
        Dim r As ClassLibrary.mdlStructure.FuncResponse = AutoUpdate.mdlAutoUpdateServer.getVersions4AllFiles(CfgPath("RELEASE"))
        If Not r.bStatus Then Return False
        For Each de As DictionaryEntry In CType(r.oRetObject, SortedList)
            If CStr(de.Key).Equals(ClientExe, StringComparison.OrdinalIgnoreCase) Then
                Return ToVersion(CStr(CType(de.Value, ArrayList)(0))) > ToVersion(s.VerNo)
            End If
        Next
        Return False
    End Function

    ''' <summary>The leading "a.b.c.d" of a version text, missing parts 0 ("1.0.1+abc" is 1.0.1.0).</summary>
    Private Function ToVersion(ByVal sText As String) As Version
        Dim m As Match = Regex.Match(If(sText, "").Trim, "^\d+(\.\d+){0,3}")
        Dim a As New List(Of Integer)(If(m.Success, m.Value.Split("."c).Select(Function(x) CInt(Math.Min(Long.Parse(x), Integer.MaxValue))), {}))
        Do While a.Count < 4
            a.Add(0)
        Loop
        Return New Version(a(0), a(1), a(2), a(3))
    End Function

    ''' <summary>The release's file list: ClsAutoUpdate's VersionDetails packets (ten files each, iLastPkt = 1 on the last).</summary>
    Private Sub OnClientVersionReq(ByVal s As clsSession, ByVal bytData() As Byte)
        Dim bNew As Boolean = False
        Dim r As ClassLibrary.mdlStructure.FuncResponse
        SyncLock m_lock
            r = New AutoUpdate.ClsAutoUpdate().UpdatendSaveClientVersion(CfgPath("RELEASE"), bNew)
        End SyncLock
        If Not r.bStatus Then
            SendError(s, MessageCodes.ClientVersionReq, "No client release to download:" & r.Msg)
            Return
        End If
        Dim alPkts As ArrayList = CType(CType(r.oRetObject, AutoUpdate.CompareVersionDetails).oVersionDetails, ArrayList)
        For Each pkt As Byte() In alPkts
            s.Send(MessageCodes.ClientVersionRes, pkt)
        Next
        Log(s, "release list: " & alPkts.Count & " packet(s)")
    End Sub

    ''' <summary>Sends each named file of the release in FileData chunks; after the last packet, AllDone.</summary>
    Private Sub OnAutoUpdateReq(ByVal s As clsSession, ByVal bytData() As Byte)
        Dim req As VersionDetails = CType(LimitStructure.mdlCommon.Bytes2Struct(bytData, GetType(VersionDetails)), VersionDetails)
        Dim sRelease As String = CfgPath("RELEASE")
        For Each cv As ClientVersion In If(req.ClientVersion, New ClientVersion() {})
            ' Only a plain name of a file in the release folder is served.
            Dim sName As String = Path.GetFileName(cv.FileName.Replace("\"c, "/"c))
            Dim sFile As String = Path.Combine(sRelease, sName)
            If sName = "" OrElse Not File.Exists(sFile) Then Continue For
            SendFile(s, sName, File.ReadAllBytes(sFile))
            Log(s, "sent " & sName)
        Next
        If req.iLastPkt = 1 Then s.Send(MessageCodes.AutoUpdateResp, New FileData With {.AllDone = 1, .FileName = ""})
    End Sub

    Private Sub SendFile(ByVal s As clsSession, ByVal sName As String, ByVal bytes() As Byte)
        Dim iChunks As Integer = Math.Max(1, (bytes.Length + FileData.cChunkSize - 1) \ FileData.cChunkSize)
        For i As Integer = 0 To iChunks - 1
            Dim chunk(FileData.cChunkSize - 1) As Byte
            Dim n As Integer = Math.Min(FileData.cChunkSize, bytes.Length - i * FileData.cChunkSize)
            Array.Copy(bytes, i * FileData.cChunkSize, chunk, 0, n)
            s.Send(MessageCodes.AutoUpdateResp, New FileData With {.FileName = sName, .FileContent = chunk, .FileLength = n, .LastData = If(i = iChunks - 1, 1, 0)})
        Next
    End Sub

End Module
