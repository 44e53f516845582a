Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class AutoUpdateTests
    Private Shared Function NewReleaseFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath, "release" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "a.txt"), "one")
        File.WriteAllText(Path.Combine(sDir, "b.txt"), "two")
        Return sDir
    End Function

    <Fact> Public Sub FirstScanIsNewVersionAndAChangedFileAddsHistoryLine()
        Dim sDir As String = NewReleaseFolder()
        File.Delete(Path.Combine(Application.StartupPath, "CLIENTVERSION.dat"))
        Dim sHistory As String = Path.Combine(Application.StartupPath, "VersionHistory.log")
        File.Delete(sHistory)
        Dim oUpdate As New AutoUpdate.ClsAutoUpdate
        Dim bNew As Boolean
        Assert.True(oUpdate.UpdatendSaveClientVersion(sDir, bNew).bStatus)
        Assert.True(bNew)
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "CLIENTVERSION.dat")))

        bNew = False
        oUpdate.UpdatendSaveClientVersion(sDir, bNew)
        Assert.False(bNew)

        File.SetLastWriteTime(Path.Combine(sDir, "b.txt"), Now.AddDays(1))
        oUpdate.UpdatendSaveClientVersion(sDir, bNew)
        Assert.True(bNew)
        Assert.Contains("b.txt" & vbTab & " - File Changed", File.ReadAllText(sHistory))
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "CLIENTVERSION_OLD.dat")))
    End Sub

    <Fact> Public Sub VersionsOfAllFilesAreKeyedByName()
        Dim oResp = AutoUpdate.mdlAutoUpdateServer.getVersions4AllFiles(NewReleaseFolder())
        Dim slFiles As SortedList = oResp.oRetObject
        Assert.Equal(New String() {"a.txt", "b.txt"}, slFiles.Keys.Cast(Of String).ToArray)
        Assert.False(AutoUpdate.mdlAutoUpdateServer.getVersions4AllFiles("/no/such/folder").bStatus)
    End Sub

    <Fact> Public Sub CheckAllFilesExistNamesTheMissingOne()
        File.WriteAllText(Path.Combine(Application.StartupPath, "present.txt"), "")
        Dim oResp = AutoUpdate.mdlAutoUpdateClient.CheckAllFilesExist({"present.txt", "absent.txt"})
        Assert.False(oResp.bStatus)
        Assert.Equal("Missing Files absent.txt,", oResp.Msg)
    End Sub
End Class
