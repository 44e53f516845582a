Imports System.IO
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports ClientServer
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlAutoUpdateStruct
Imports Xunit

''' <summary>
''' The auto-update job: the Limit server stand-in (a process) serving its release folder and the
''' client's own download code (mdlDownLoad, on the client's UI thread) writing into the program's
''' folder. The test carries the messages between them as the client's socket does; the client's
''' last step (AllDone: a message, then End) would end this process, so AllDone is only checked.
''' Run under xvfb-run with MONO_IOMAP=all, from the test's output folder.
''' </summary>
Public Class UpdateJobTests
    Implements IClassFixture(Of StandIns)

    Private ReadOnly m_f As StandIns
    ''' <summary>
    ''' Application.StartupPath is the client's program folder, where the client's download code
    ''' writes, so the download test checks and cleans its files here.
    ''' </summary>
    Private ReadOnly m_sDir As String = Application.StartupPath
    ''' <summary>RELEASE of the stand-in's LimitServer.cfg, beside its program.</summary>
    Private ReadOnly m_sRelease As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/LimitServer/bin/Debug/net48/Release"))
    Private ReadOnly m_sClientVer As String = FileVersionInfo.GetVersionInfo(GetType(xLimitStation.frmDownLoad).Assembly.Location).ProductVersion

    Public Sub New(ByVal f As StandIns)
        m_f = f
        ' The fixture's release folder may not exist yet, and each test writes its release files
        ' into it.
        Directory.CreateDirectory(m_sRelease)
    End Sub

    <Fact>
    Public Sub NewerClientProgramInTheReleaseIsOfferedAtLogin()
        Dim sExe As String = Path.Combine(m_sRelease, "xLimitStation.exe")
        ' Any assembly file works as the release's client program, because only its version is
        ' compared.
        Dim sNewer As String = GetType(FactAttribute).Assembly.Location
        File.Copy(sNewer, sExe, True)
        Try
            Using w As New Wire(m_f.LimitPort)
                Assert.True(w.Login("BR02", m_sClientVer).NewVersion)
                ' Logging in with the release file's own FileVersion gets no offer, so the offer
                ' rests on the version comparison and not just on the file being present.
                Assert.False(w.Login("BR02", FileVersionInfo.GetVersionInfo(sNewer).FileVersion).NewVersion)
            End Using
        Finally
            ' The release program is removed so that later logins in other tests are not offered
            ' an update.
            File.Delete(sExe)
        End Try
    End Sub

    <Fact>
    Public Sub NewerReleaseFileIsDownloadedIntoTheProgramsFolderKeepingTheOldOne()
        Dim abData(20000) As Byte
        ' A fixed seed gives the same 20001 bytes on every run (VB arrays include the upper
        ' bound).
        Call New Random(7).NextBytes(abData)
        File.WriteAllText(Path.Combine(m_sRelease, "UpdJob.Notes.txt"), "new notes")
        File.WriteAllBytes(Path.Combine(m_sRelease, "UpdJob.Data.bin"), abData)
        ' Because the old text is longer than the new, the text check below would also catch bytes
        ' left behind by a write that did not truncate the file.
        File.WriteAllText(Path.Combine(m_sDir, "UpdJob.Notes.txt"), "old notes, longer")
        ' Backdating the local copy by a day makes the release copy the newer one.
        File.SetLastWriteTime(Path.Combine(m_sDir, "UpdJob.Notes.txt"), Now.AddDays(-1))
        Try
            Using w As New Wire(m_f.LimitPort)
                Assert.True(w.Login("BR01", m_sClientVer).Success)
                ' The empty payload matches what OnLoginSuccess sends, since the request is
                ' identified by its code alone.
                w.Send(MessageCodes.ClientVersionReq, New Byte() {})
                Dim alList As New ArrayList
                ' The version list can arrive in several packets, and the one with iLastPkt = 1
                ' ends it.
                Do
                    alList.Add(LimitStructure.mdlCommon.Bytes2Struct(w.Receive(MessageCodes.ClientVersionRes), GetType(VersionDetails)))
                Loop Until CType(alList(alList.Count - 1), VersionDetails).iLastPkt = 1

                ' The client's own Files2DwnLoad decides which release files it lacks or holds
                ' older, and returns them as VersionDetails entries to request.
                Dim alReq As ArrayList = CType(Client("Files2DwnLoad", alList), ArrayList)
                Dim asAsked As List(Of String) = alReq.Cast(Of VersionDetails).SelectMany(Function(v) v.ClientVersion).Select(Function(c) c.FileName).ToList
                Assert.Contains("UpdJob.Notes.txt", asAsked)
                Assert.Contains("UpdJob.Data.bin", asAsked)
                ' Each selected entry goes to the server as its own AutoUpdateReq, just as the
                ' client would send it.
                For Each v As VersionDetails In alReq
                    w.Send(MessageCodes.AutoUpdateReq, v)
                Next
                Do
                    Dim b() As Byte = w.Receive(MessageCodes.AutoUpdateResp)
                    ' The AllDone packet is only read here and is never passed to the client.
                    If CType(LimitStructure.mdlCommon.Bytes2Struct(b, GetType(FileData)), FileData).AllDone = 1 Then Exit Do
                    Ui.Run(Sub() Client("ProcessAutoUpdateResp", b))
                Loop
            End Using
            Assert.Empty(Ui.Shown)
            Assert.Equal("new notes", File.ReadAllText(Path.Combine(m_sDir, "UpdJob.Notes.txt")))
            ' The replaced file survives under the same name with "Old" before its extension.
            Assert.Equal("old notes, longer", File.ReadAllText(Path.Combine(m_sDir, "UpdJob.NotesOld.txt")))
            Assert.Equal(abData, File.ReadAllBytes(Path.Combine(m_sDir, "UpdJob.Data.bin")))
        Finally
            For Each s As String In {"UpdJob.Notes.txt", "UpdJob.Data.bin"}
                File.Delete(Path.Combine(m_sRelease, s))
            Next
            For Each s As String In {"UpdJob.Notes.txt", "UpdJob.NotesOld.txt", "UpdJob.Data.bin"}
                File.Delete(Path.Combine(m_sDir, s))
            Next
        End Try
    End Sub

    ''' <summary>A public member of the client's mdlDownLoad (a Friend module).</summary>
    Private Function Client(ByVal sName As String, ByVal oArg As Object) As Object
        ' The method is looked up by name on the module and invoked with no instance; an unknown
        ' name makes GetMethod return Nothing and the call fail.
        Return GetType(xLimitStation.frmDownLoad).Assembly.GetType("xLimitStation.mdlDownLoad").GetMethod(sName).Invoke(Nothing, {oArg})
    End Function

    ''' <summary>One connection to the Limit server, framed with lib/ClientServer as the client frames it.</summary>
    Private Class Wire
        Implements IDisposable
        Private ReadOnly m_tcp As New TcpClient
        Private m_abPending() As Byte = New Byte() {}

        Public Sub New(ByVal iPort As Integer)
            m_tcp.Connect("127.0.0.1", iPort)
            ' A missing reply then fails the read after 15 seconds instead of hanging the test.
            m_tcp.ReceiveTimeout = 15000
        End Sub

        Public Sub Send(ByVal code As MessageCodes, ByVal oData As Object)
            ' Frames are built for the x86 layout, as the client builds them.
            Dim frame() As Byte = BuildFrame(GetBytes2Send(oData, code, eOSBit.x86))
            m_tcp.GetStream().Write(frame, 0, frame.Length)
        End Sub

        ''' <summary>The payload of the next message with this code (others are skipped).</summary>
        Public Function Receive(ByVal code As MessageCodes) As Byte()
            Dim buf(65535) As Byte
            Do
                ' A frame is complete once the 4-byte compressed header plus MsgCompLen bytes are
                ' buffered; for example, MsgCompLen 100 needs 104 bytes.
                Do While m_abPending.Length >= 4 AndAlso m_abPending.Length >= 4 + GetCompHdr(m_abPending).MsgCompLen
                    Dim msg() As Byte = GetBytes2Process(m_abPending, GetCompHdr(m_abPending), eOSBit.x86)
                    ' The 4-byte message header is dropped and only the payload is returned.
                    If GetMsgHdr(msg).MsgCd = code Then Return msg.Skip(4).ToArray
                Loop
                Dim n As Integer = m_tcp.GetStream().Read(buf, 0, buf.Length)
                ' A read of zero bytes means the server closed the connection, so no more frames
                ' can arrive.
                If n <= 0 Then Throw New IOException("connection closed")
                m_abPending = LimitStructure.mdlCommon.AddUp(m_abPending, buf.Take(n).ToArray)
            Loop
        End Function

        ''' <summary>The client's version message then its login, as SocketConnected sends them.</summary>
        Public Function Login(ByVal sID As String, ByVal sVerNo As String) As LoginResponse
            ' The version message must come first, because the server answers the login with
            ' NewVersion judged against it.
            Send(MessageCodes.VerNo, New ClientEXEVerNo With {.VerNo = sVerNo})
            Send(MessageCodes.Login, New LoginRequest With {.UserID = sID, .Password = ClassLibrary.mdlCommon.GetMD5Hash("branch123"),
                 .LocalIP = "127.0.0.1", .HDSerialNumber = "", .MACAddress = "", .MachineID = ""})
            Return CType(LimitStructure.mdlCommon.Bytes2Struct(Receive(MessageCodes.Login), GetType(LoginResponse)), LoginResponse)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_tcp.Close()
        End Sub
    End Class
End Class
