' Helpers shared by the auto-update client. They check that the required files exist in the
' application folder, hold the result type that UpdatendSaveClientVersion returns, and write
' timestamped lines to AutoUpdateLog.log.
Imports System.Windows.Forms
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Public Module mdlAutoUpdateClient
    Public Function CheckAllFilesExist(ByVal alfiles() As String) As ClassLibrary.mdlStructure.FuncResponse
        Dim ocFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Dim sMissingFiles As String = ""
        Try
            Dim alMissingFiles As New ArrayList
            Dim HaveAllFiles As Boolean = False
            If Not IsNothing(alfiles) Then
                Dim i As Integer
                For i = 0 To alfiles.Length - 1
                    ' Each name is trimmed for the existence check, but the untrimmed name is what
                    ' goes into the missing list.
                    If Not System.IO.File.Exists(Application.StartupPath & "\" & alfiles(i).Trim()) Then
                        alMissingFiles.Add(alfiles(i))
                        sMissingFiles += alfiles(i) & ","
                    End If
                Next
            End If
            ' Status is True when nothing is missing, including when alfiles is Nothing. Msg is
            ' always set and ends with a trailing comma whenever any files are listed.
            ocFuncResp.bStatus = alMissingFiles.Count < 1
            ocFuncResp.oRetObject = alMissingFiles
            ocFuncResp.Msg = "Missing Files " & sMissingFiles
        Catch ex As Exception
            ocFuncResp.Msg = "Error Occured "
            ocFuncResp.bStatus = False
            ErrorLog(ex)
        End Try
        Return ocFuncResp
    End Function

    ''' <summary>
    ''' oVersionDetails holds either the history StringBuilder from CompareVersions or a packet
    ''' ArrayList from UpdatendSaveClientVersion, so callers must know which one to expect.
    ''' </summary>
    Public Structure CompareVersionDetails
        Dim isNewVersionReleased As Boolean
        Dim oVersionDetails As Object
    End Structure
    Public Sub MaintainAutoUpdateLog(ByVal bStatus As Boolean, ByVal sMsg As String)
        Try
            Dim ocFileIO As New clsFileIO
            With ocFileIO
                If Not bStatus Then
                    ' The prefix separates failures from successes in the log; hh with tt gives a
                    ' 12-hour clock.
                    sMsg &= " Error occured at " & Now.ToString("dd-MMM-yyyy hh:mm:ss tt")
                Else
                    sMsg &= " Status at " & Now.ToString("dd-MMM-yyyy hh:mm:ss tt")
                End If
                .WriteToFile(Application.StartupPath & "\AutoUpdateLog.log", sMsg & vbNewLine, False)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
