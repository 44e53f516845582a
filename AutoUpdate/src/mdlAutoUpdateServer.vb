' Scans a folder and returns, for each file, its FileVersion and last write time, keyed by file
' name. Unlike the client-side scan, it neither packs nor serializes the entries.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Public Module mdlAutoUpdateServer

#Region "Functions"

    ''' <returns> Return Message If FAil else version</returns>
    Public Function getVersions4AllFiles(ByVal sPath As String) As FuncResponse
        Dim ocFuncResp As New FuncResponse
        Try
            If System.IO.Directory.Exists(sPath) Then
                Dim aFiles() As String = System.IO.Directory.GetFiles(sPath)
                If aFiles.Length > 0 Then
                    ' File names in one directory are unique, so Add never meets a duplicate key,
                    ' and SortedList keeps the entries ordered by name.
                    Dim alFilename As New SortedList
                    For iIndex As Integer = 0 To aFiles.Length - 1
                        Dim sFileName As String = System.IO.Path.GetFileName(aFiles(iIndex))
                        Dim alData As New ArrayList
                        ' Each value holds the FileVersion string at position 0, which is Nothing
                        ' for files without a version resource, and the last write DateTime at
                        ' position 1.
                        alData.Add(System.Diagnostics.FileVersionInfo.GetVersionInfo(aFiles(iIndex)).FileVersion)
                        alData.Add(IO.File.GetLastWriteTime(aFiles(iIndex)))
                        alFilename.Add(sFileName, alData)
                    Next
                    ocFuncResp.bStatus = True
                    ocFuncResp.oRetObject = alFilename
                Else
                    ocFuncResp.bStatus = False
                    ocFuncResp.Msg = "No file found in the directory"
                End If
            Else
                ocFuncResp.bStatus = False
                ocFuncResp.Msg = "Directory Does not exist"
            End If
        Catch ex As Exception
            ocFuncResp.Msg = " Error occured, while getting updated Version."
            ocFuncResp.bStatus = False
            ErrorLog(ex)
        End Try
        Return ocFuncResp
    End Function




#End Region
End Module
