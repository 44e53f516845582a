Imports System.IO
Imports ClassLibrary.mdlCommon
''' <summary>
''' Keeps the client's files in step with the server: version packets are gathered, compared with
''' the files in the startup folder, and any that are stale are requested again. The replies arrive
''' in chunks and are joined in slFilesToUpload, then written to disk.
''' </summary>
Module mdlDownLoad
    Public g_objfrmDownLoad As frmDownLoad
    Public g_alFilesReq() As String = {"xtb.dll", "ClientServer.dll", "ClassLibrary.dll", "C1.Common.dll", "C1.Win.C1FlexGrid.dll", "zlib.dll", "LimitStructure.dll", "xLimitStation.exe", "GridSettings.dll", "C1.Win.C1TrueDBGrid.dll"}
    Public arrMissingFiles As New ArrayList
    Public arrOutDated As New ArrayList
    ''' <summary>
    ''' Bytes received so far for each file, keyed by its trimmed name. The first chunk creates the
    ''' entry, later chunks are appended to it, and CreateFile writes out whatever the entry holds.
    ''' </summary>
    Public slFilesToUpload As New SortedList
    Public Sub ProcessClientVersionRes(ByVal bytes2Process() As Byte)
        Try
            ' The Static list holds VersionDetails packets across calls until the packet with
            ' iLastPkt = 1 arrives. That packet hands the whole batch to SendUpdatedFiles.
            Static slFiles As ArrayList
            If slFiles Is Nothing Then
                slFiles = New ArrayList
            End If
            Dim objVersion As New LimitStructure.mdlAutoUpdateStruct.VersionDetails
            objVersion = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, objVersion.GetType)
            slFiles.Add(objVersion)
            If objVersion.iLastPkt = 1 Then
                SendUpdatedFiles(slFiles)
                ' The list is cleared after the hand-off, so the next version check starts with an
                ' empty batch.
                slFiles.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SendUpdatedFiles(ByVal alReqFiles As ArrayList)
        Try
            Dim alFiles2Send As ArrayList = Files2DwnLoad(alReqFiles)
            ' An empty list means that no file needs updating. The user is asked to restart, the
            ' session is logged off, and End stops the process.
            If alFiles2Send.Count > 0 Then
                For iPktCounter As Integer = 0 To alFiles2Send.Count - 1
                    ' Packets go out in the order they were built. At the first failed send, a
                    ' message is shown and the remaining packets are not sent.
                    If Not (SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(alFiles2Send(iPktCounter)), LimitStructure.mdlStructureServer.MessageCodes.AutoUpdateReq)) Then
                        MsgBox("Failed to send AutoUpdate Request to server")
                        Return
                    End If
                Next
            Else
                MsgBox("Please Restart your application.")
                RequestLogOff()
                End
            End If
        Catch ex As Exception
            MsgBox("Error occured ..Sending updated files")
            ErrorLog(ex)

        End Try
    End Sub

    Public Function Files2DwnLoad(ByVal alFiles As ArrayList) As ArrayList
        Dim alFiles2Send As New ArrayList
        Try
            Dim objSlFiles As New ArrayList
            For iCount As Integer = 0 To alFiles.Count - 1
                With CType(alFiles(iCount), LimitStructure.mdlAutoUpdateStruct.VersionDetails)
                    ' Each VersionDetails carries exactly ten ClientVersion slots.
                    For iFileCount As Integer = 0 To 9
                        ' Slots whose name is empty or starts with a NUL character are padding.
                        ' Names that resolve outside the startup folder are skipped as well.
                        If (.ClientVersion(iFileCount).FileName <> "" AndAlso Asc(.ClientVersion(iFileCount).FileName) <> 0) AndAlso IsInStartupFolder(.ClientVersion(iFileCount).FileName.Trim()) Then
                            Dim sFilePath As String = Application.StartupPath & "\" & .ClientVersion(iFileCount).FileName.Trim()
                            If File.Exists(sFilePath) Then
                                ' When the local file has no version info, or the server version
                                ' is blank once the dots are removed, only the last write times
                                ' are compared.
                                If (IsNothing(FileVersionInfo.GetVersionInfo(sFilePath).FileVersion) OrElse .ClientVersion(iFileCount).ClientVersion.Trim.Replace(".", "") = "") Then
                                    If File.GetLastWriteTime(sFilePath) < N2D(.ClientVersion(iFileCount).lastModified) Then
                                        objSlFiles.Add(.ClientVersion(iFileCount))
                                    End If
                                Else
                                    If CLng(FileVersionInfo.GetVersionInfo(sFilePath).FileVersion.Replace(".", "")) < CLng(IIf(.ClientVersion(iFileCount).ClientVersion.Trim.Replace(".", "") = "", 0, .ClientVersion(iFileCount).ClientVersion.Trim.Replace(".", ""))) OrElse File.GetLastWriteTime(sFilePath) < N2D(.ClientVersion(iFileCount).lastModified) Then
                                        objSlFiles.Add(.ClientVersion(iFileCount))
                                    End If
                                End If
                            Else
                                ' A file that does not exist locally is always requested.
                                objSlFiles.Add(.ClientVersion(iFileCount))
                            End If
                        End If
                    Next
                End With
            Next
            If objSlFiles.Count = 0 Then
                Return alFiles2Send
            End If

            Dim stFileRes As New LimitStructure.mdlAutoUpdateStruct.VersionDetails
            ReDim stFileRes.ClientVersion(9)
            ' Files are packed ten per packet. Example: 23 files give three packets with 10, 10
            ' and 3 filled slots, and only the last has iLastPkt = 1. With exactly 10 files, the
            ' final packet has no filled slots.
            For i As Integer = 0 To objSlFiles.Count - 1
                With stFileRes
                    .ClientVersion(i Mod 10) = objSlFiles.Item(i)

                    If (i + 1) Mod 10 = 0 Then
                        .iLastPkt = 0
                        alFiles2Send.Add(stFileRes)
                        ReDim stFileRes.ClientVersion(9)
                    End If
                End With
            Next
            stFileRes.iLastPkt = 1
            alFiles2Send.Add(stFileRes)
        Catch ex As Exception
            MsgBox("error occured while finding updated files")
            ErrorLog(ex)
        End Try

        ' After an exception, the caller gets whatever had been built up to that point.
        Return alFiles2Send
    End Function

    Public Sub ProcessAutoUpdateResp(ByVal bytes2Process() As Byte)
        Try
            Dim stFileData As New LimitStructure.mdlAutoUpdateStruct.FileData
            stFileData = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, stFileData.GetType)
            AutoUpdate(stFileData)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub AutoUpdate(ByVal stFileData2Send As LimitStructure.mdlAutoUpdateStruct.FileData)
        Try
            ' AllDone = 1 means that every file has arrived. The session is logged off and End
            ' stops the process.
            If stFileData2Send.AllDone = 1 Then
                MsgBox("Download complete.Rerun the application")
                RequestLogOff()
                End
            End If
            ' A name that starts with a NUL character carries no file, so the packet is ignored.
            If Asc(stFileData2Send.FileName.Trim()) = 0 Then
                Return
            End If


            If (Not IsNothing(g_objfrmDownLoad)) Then
                g_objfrmDownLoad.ShowProgress()
            End If
            ' On the first chunk, FileContent is cut down to FileLength before it is stored.
            If IsNothing(slFilesToUpload.Item(stFileData2Send.FileName.Trim)) Then
                ReDim Preserve stFileData2Send.FileContent(stFileData2Send.FileLength - 1)
                slFilesToUpload.Add(stFileData2Send.FileName.Trim, stFileData2Send.FileContent)
                If stFileData2Send.LastData = 1 Then
                    CreateFile(stFileData2Send.FileName.Trim)
                End If
            Else
                Dim bytFile As Byte()
                bytFile = CType(slFilesToUpload.Item(stFileData2Send.FileName.Trim), Byte())
                Dim iLast As Integer = bytFile.Length
                ' Later chunks extend the stored array by FileLength. Example: 1000 bytes held
                ' plus a 700-byte chunk gives 1700, and the chunk is copied in starting at index
                ' 1000.
                ReDim Preserve bytFile(iLast + stFileData2Send.FileLength - 1)
                Array.Copy(stFileData2Send.FileContent, 0, bytFile, iLast, stFileData2Send.FileLength)
                slFilesToUpload.Item(stFileData2Send.FileName.Trim) = bytFile
                If stFileData2Send.LastData = 1 Then
                    CreateFile(stFileData2Send.FileName.Trim)
                End If
            End If
        Catch ex As Exception
            MsgBox("Error occured .. downloading the files")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the name, joined to the startup folder and normalized, still lies
    ''' under that folder. Any exception, such as one caused by invalid path characters, returns
    ''' False.
    ''' </summary>
    Private Function IsInStartupFolder(ByVal sFileName As String) As Boolean
        Try
            Dim sBase As String = Path.GetFullPath(Application.StartupPath)
            ' The trailing separator keeps a sibling folder whose name shares the prefix from
            ' matching.
            If Not sBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                sBase &= Path.DirectorySeparatorChar
            End If
            Dim sFull As String = Path.GetFullPath(Application.StartupPath & "\" & sFileName)
            Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub CreateFile(ByVal sfileName As String)
        Try
            If Not IsInStartupFolder(sfileName.Trim) Then
                Return
            End If
            Dim sFileFullPath = Application.StartupPath & "\" & sfileName.Trim
            ' The current file is renamed to its name plus "Old", for example xtb.dll to
            ' xtbOld.dll. Any earlier Old copy is deleted first, because RenameFile throws if the
            ' target already exists.
            If File.Exists(sFileFullPath) Then
                Dim sOldPath As String = Application.StartupPath & "\" & Path.GetFileNameWithoutExtension(sfileName.Trim) & "Old" & Path.GetExtension(sfileName.Trim)
                If File.Exists(sOldPath) Then
                    My.Computer.FileSystem.DeleteFile(sOldPath)
                End If
                My.Computer.FileSystem.RenameFile(sFileFullPath, Path.GetFileNameWithoutExtension(sfileName.Trim) & "Old" & Path.GetExtension(sfileName.Trim))
            End If
            File.WriteAllBytes(sFileFullPath, slFilesToUpload.Item(sfileName.Trim))
        Catch ex As Exception
            MsgBox("Error occured .. creating the files")
            ErrorLog(ex)
        End Try
    End Sub
End Module
