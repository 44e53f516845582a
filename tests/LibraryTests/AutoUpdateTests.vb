Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class AutoUpdateTests
    ''' <summary>
    ''' The first eight characters of a GUID keep concurrent and repeated runs in separate folders.
    ''' Every test scans the same two files, a.txt and b.txt.
    ''' </summary>
    Private Shared Function NewReleaseFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath, "release" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "a.txt"), "one")
        File.WriteAllText(Path.Combine(sDir, "b.txt"), "two")
        Return sDir
    End Function

    <Fact> Public Sub FirstScanIsNewVersionAndAChangedFileAddsHistoryLine()
        Dim sDir As String = NewReleaseFolder()
        ' With no saved version file, the first scan is expected to report a new version.
        ' File.Delete does not fail when the file is absent.
        File.Delete(Path.Combine(Application.StartupPath, "CLIENTVERSION.dat"))
        Dim sHistory As String = Path.Combine(Application.StartupPath, "VersionHistory.log")
        File.Delete(sHistory)
        Dim oUpdate As New AutoUpdate.ClsAutoUpdate
        Dim bNew As Boolean
        Assert.True(oUpdate.UpdatendSaveClientVersion(sDir, bNew).bStatus)
        Assert.True(bNew)
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "CLIENTVERSION.dat")))

        ' bNew is cleared before each call, so the assert shows what this call set.
        bNew = False
        oUpdate.UpdatendSaveClientVersion(sDir, bNew)
        Assert.False(bNew)

        ' Moving b.txt's write time a day ahead is enough for the scan to treat the file as
        ' changed.
        File.SetLastWriteTime(Path.Combine(sDir, "b.txt"), Now.AddDays(1))
        oUpdate.UpdatendSaveClientVersion(sDir, bNew)
        Assert.True(bNew)
        Assert.Contains("b.txt" & vbTab & " - File Changed", File.ReadAllText(sHistory))
        ' The last line of the update log ends with a time and AM or PM.
        Assert.Matches(" Version Updated  Status at \S+ \S+ [AP]M$", File.ReadAllLines(Path.Combine(Application.StartupPath, "AutoUpdateLog.log")).Last)
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "CLIENTVERSION_OLD.dat")))
    End Sub

    ''' <summary>Ten files saved, then one taken away: the empty slots of the new scan's last packet are no new files.</summary>
    <Fact> Public Sub EmptySlotsOfTheLastPacketAreNoNewRelease()
        Dim sDir As String = NewReleaseFolder()
        ' Files 3 to 10 join a.txt and b.txt, making ten. Deleting a.txt leaves nine, so one slot
        ' of the new scan's last packet stays empty.
        For i As Integer = 3 To 10
            File.WriteAllText(Path.Combine(sDir, i & ".txt"), "")
        Next
        File.Delete(Path.Combine(Application.StartupPath, "CLIENTVERSION.dat"))
        Dim oUpdate As New AutoUpdate.ClsAutoUpdate
        Dim bNew As Boolean
        oUpdate.UpdatendSaveClientVersion(sDir, bNew)
        File.Delete(Path.Combine(sDir, "a.txt"))
        bNew = False
        oUpdate.UpdatendSaveClientVersion(sDir, bNew)
        Assert.False(bNew)
    End Sub

    <Fact> Public Sub VersionsOfAllFilesAreKeyedByName()
        Dim oResp = AutoUpdate.mdlAutoUpdateServer.getVersions4AllFiles(NewReleaseFolder())
        Dim slFiles As SortedList = oResp.oRetObject
        ' The files come back sorted by name.
        Assert.Equal(New String() {"a.txt", "b.txt"}, slFiles.Keys.Cast(Of String).ToArray)
        ' A folder that does not exist gives bStatus False rather than an exception.
        Assert.False(AutoUpdate.mdlAutoUpdateServer.getVersions4AllFiles("/no/such/folder").bStatus)
    End Sub

    <Fact> Public Sub CheckAllFilesExistNamesTheMissingOne()
        File.WriteAllText(Path.Combine(Application.StartupPath, "present.txt"), "")
        Dim oResp = AutoUpdate.mdlAutoUpdateClient.CheckAllFilesExist({"present.txt", "absent.txt"})
        Assert.False(oResp.bStatus)
        ' Each missing name is followed by a comma, including the last.
        Assert.Equal("Missing Files absent.txt,", oResp.Msg)
    End Sub
End Class
