' Detects which files in a folder have changed since the last run and records the result next to
' the application. UpdatendSaveClientVersion drives the flow: getVersions4AllFiles scans the
' folder into serialized packets of ten file entries, getOldVersion reads the packets saved last
' time, and CompareVersions flattens both through GetStructfrmArraylst and builds a text history
' of differences. When anything differs, or no earlier file could be read, the new packets are
' saved through SaveVersionDetails, which first renames the previous file to an _OLD backup via
' BackupOldFile and AddtextInName. Every stage reports through a FuncResponse and writes a line to
' the auto-update log.
Imports System.Windows.Forms
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlAutoUpdateStruct
Imports LimitStructure.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Public Class ClsAutoUpdate
#Region "Private const variables"
    ''' <summary>
    ''' Saved packet list in the startup folder; SaveVersionDetails writes it and getOldVersion
    ''' reads it back on the next run.
    ''' </summary>
    Private Const g_CFILENAME_VERSION = "CLIENTVERSION.dat"
#End Region

#Region "Enum Declaration"
    ''' <summary>
    ''' AddtextInName acts only on BeforeExtension; any other value returns the file name unchanged.
    ''' </summary>
    Enum eAppendTextPosition
        BeforeExtension
        InExtension
        StartofFile
        AfterExtension
    End Enum
#End Region

#Region "Public Function"
    ''' <summary>
    '''  Update the Version file and save it.
    ''' </summary>
    Public Function UpdatendSaveClientVersion(ByVal sPath As String, ByRef isNewVersionReleased As Boolean) As ClassLibrary.mdlStructure.FuncResponse
        ' isNewVersionReleased is only ever set to True here, so when nothing changed the caller's
        ' value is left as it was passed in.
        Dim ocFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim ocFuncRespLatestVersion As ClassLibrary.mdlStructure.FuncResponse = getVersions4AllFiles(sPath)
            If ocFuncRespLatestVersion.bStatus Then
                ' A failed read of the saved file is treated as a first run and handled by the
                ' outer Else branch below.
                Dim ocFuncRespOldVersion As ClassLibrary.mdlStructure.FuncResponse = getOldVersion()
                If ocFuncRespOldVersion.bStatus Then
                    Dim ocFuncRespUpdatedVersion As ClassLibrary.mdlStructure.FuncResponse = CompareVersions(ocFuncRespOldVersion.oRetObject, ocFuncRespLatestVersion.oRetObject)
                    If ocFuncRespUpdatedVersion.bStatus Then
                        ocFuncResp.bStatus = ocFuncRespUpdatedVersion.bStatus
                        Dim ocRetContent As CompareVersionDetails = ocFuncRespUpdatedVersion.oRetObject
                        If ocRetContent.isNewVersionReleased Then
                            isNewVersionReleased = True
                            ' On a change the returned details carry the freshly scanned packet
                            ' ArrayList, not the history text produced by CompareVersions.
                            ocFuncResp.oRetObject = New CompareVersionDetails With {.oVersionDetails = ocFuncRespLatestVersion.oRetObject, .isNewVersionReleased = ocRetContent.isNewVersionReleased}
                            ''Saved updated version file nre version file.
                            SaveVersionDetails(ocFuncRespLatestVersion.oRetObject)
                            ' The history StringBuilder built by CompareVersions travels in
                            ' oVersionDetails and is written to VersionHistory.log.
                            Dim ocRetContent1 As New CompareVersionDetails
                            ocRetContent1 = ocFuncRespUpdatedVersion.oRetObject
                            SaveUpdatedVersionDetails(ocRetContent1.oVersionDetails)
                            ocFuncResp.Msg = " Version Updated "
                        Else
                            ' With no change the previously saved packets are returned and nothing
                            ' is written to disk.
                            ocFuncResp.oRetObject = New CompareVersionDetails With {.oVersionDetails = ocFuncRespOldVersion.oRetObject, .isNewVersionReleased = ocRetContent.isNewVersionReleased}
                        End If
                    Else
                        ocFuncResp.bStatus = False
                        ocFuncResp.Msg = " Unable to get latest version for Client"
                    End If
                Else
                    ' No earlier version file: every file counts as new, the scan is saved as the
                    ' baseline, and no history log is written.
                    ocFuncResp.Msg = " New Version Updated "
                    ocFuncResp.bStatus = True
                    isNewVersionReleased = True
                    ocFuncResp.oRetObject = New CompareVersionDetails With {.oVersionDetails = ocFuncRespLatestVersion.oRetObject, .isNewVersionReleased = True}
                    SaveVersionDetails(ocFuncRespLatestVersion.oRetObject)
                End If
            Else
                ocFuncResp.bStatus = False
                ocFuncResp.Msg = " Unable to get latest version for Client"
            End If
        Catch ex As Exception
            ocFuncResp.Msg = " Error occured, while getting updated Version."
            ocFuncResp.bStatus = False
            ErrorLog(ex)
        End Try
        ' Logged once more here, after each helper has already logged its own step.
        MaintainAutoUpdateLog(ocFuncResp.bStatus, ocFuncResp.Msg)
        Return ocFuncResp
    End Function
#End Region

#Region "Private Functions"
    Private Sub SaveUpdatedVersionDetails(ByVal oSbUpdatedContent As System.Text.StringBuilder)
        Try
            Dim ococFileIO As New clsFileIO
            With ococFileIO
                .WriteToFile(Application.StartupPath & "\VersionHistory.log", oSbUpdatedContent.ToString, False)
            End With
            MaintainAutoUpdateLog(True, "Updated Version History")
        Catch ex As Exception
            ErrorLog(ex)
            MaintainAutoUpdateLog(False, ex.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Both arguments are ArrayLists of serialized VersionDetails packets and are passed on to
    ''' GetStructfrmArraylst, which expects an ArrayList.
    ''' </summary>
    Private Function CompareVersions(ByVal alOldVersion As Object, ByVal alNewVersion As Object) As ClassLibrary.mdlStructure.FuncResponse
        Dim ocFuncRespMain As New ClassLibrary.mdlStructure.FuncResponse
        Dim ocRetVersion As New CompareVersionDetails
        Try
            ocFuncRespMain.bStatus = False
            Dim ocFuncRespNewVer As ClassLibrary.mdlStructure.FuncResponse = GetStructfrmArraylst(alNewVersion)
            Dim ocFuncRespOldVer As ClassLibrary.mdlStructure.FuncResponse = GetStructfrmArraylst(alOldVersion)
            Dim isNewVersionReleased As Boolean = False
            Dim sUpdateHist As New Text.StringBuilder
            sUpdateHist.Append("---------------------------------------------------" & vbNewLine)
            sUpdateHist.Append("Version History on " & Now.ToString("dd-MMM-yyyy") & vbNewLine)
            If ocFuncRespNewVer.bStatus AndAlso ocFuncRespOldVer.bStatus Then
                Dim ocNewVersion As VersionDetails = ocFuncRespNewVer.oRetObject
                Dim ocOldVersion As VersionDetails = ocFuncRespOldVer.oRetObject
                Dim isFileExist As Boolean = False
                Dim isFileVerChanged As Boolean = False
                ' Each new entry is matched to old entries by FileName with a nested scan. A
                ' differing version string is reported as a version update; an equal version with
                ' a different lastModified is reported as a file change; no match is reported as a
                ' new file. Files present only in the old list add no line.
                For iIndexNew = 0 To ocNewVersion.ClientVersion.GetUpperBound(0)
                    isFileExist = False
                    For iIndexOld = 0 To ocOldVersion.ClientVersion.GetUpperBound(0)
                        If ocNewVersion.ClientVersion(iIndexNew).FileName = ocOldVersion.ClientVersion(iIndexOld).FileName Then
                            isFileExist = True
                            If ocNewVersion.ClientVersion(iIndexNew).ClientVersion <> ocOldVersion.ClientVersion(iIndexOld).ClientVersion Then
                                sUpdateHist.Append(ocNewVersion.ClientVersion(iIndexNew).FileName & vbTab & " - Version Updated Released from " & ocOldVersion.ClientVersion(iIndexOld).ClientVersion & " to " & ocNewVersion.ClientVersion(iIndexNew).ClientVersion & vbNewLine)
                                isNewVersionReleased = True
                            ElseIf ocNewVersion.ClientVersion(iIndexNew).lastModified <> ocOldVersion.ClientVersion(iIndexOld).lastModified Then
                                sUpdateHist.Append(ocNewVersion.ClientVersion(iIndexNew).FileName & vbTab & " - File Changed from " & ocOldVersion.ClientVersion(iIndexOld).ClientVersion & " to " & ocNewVersion.ClientVersion(iIndexNew).ClientVersion & vbNewLine)
                                isNewVersionReleased = True
                            End If
                        End If
                    Next
                    If Not isFileExist Then
                        isNewVersionReleased = True
                        sUpdateHist.Append(ocNewVersion.ClientVersion(iIndexNew).FileName & vbTab & " - New File added " & vbNewLine)
                    End If
                Next
                ocFuncRespMain.bStatus = True
                sUpdateHist.Append("---------------------------------------------------" & vbNewLine)
                ocRetVersion.isNewVersionReleased = isNewVersionReleased
                ocRetVersion.oVersionDetails = sUpdateHist
                ocFuncRespMain.oRetObject = ocRetVersion
                ocFuncRespMain.Msg = "Version History Updated"
            ElseIf ocFuncRespNewVer.bStatus Then
                ocFuncRespMain.bStatus = True
                ocRetVersion.isNewVersionReleased = True
                ocRetVersion.oVersionDetails = sUpdateHist
                ocFuncRespMain.oRetObject = ocRetVersion
            Else
                ' The new packets could not be decoded; the failure is returned with an empty Msg.
                ocFuncRespMain.bStatus = False
            End If
        Catch ex As Exception
            ocFuncRespMain.Msg = " Error occured, ."
            ocFuncRespMain.bStatus = False
            ErrorLog(ex)
        End Try
        MaintainAutoUpdateLog(ocFuncRespMain.bStatus, ocFuncRespMain.Msg)
        Return ocFuncRespMain
    End Function
    ''' <summary>
    ''' Merges the packets into one VersionDetails whose ClientVersion holds only the filled slots.
    ''' Example: two packets, one with ten named entries and one with three named and seven blank,
    ''' yield thirteen entries.
    ''' </summary>
    Private Function GetStructfrmArraylst(ByVal alVersion As ArrayList) As ClassLibrary.mdlStructure.FuncResponse
        Dim ocFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim ossVersion As New VersionDetails
            ' An upper bound of -1 gives an empty array, so the first ReDim Preserve below grows
            ' it to exactly one element.
            ReDim ossVersion.ClientVersion(-1)
            For iIndexVer As Integer = 0 To alVersion.Count - 1
                Dim bytesVersion() As Byte = alVersion(iIndexVer)
                Dim osVersion As New VersionDetails
                osVersion = CType(Bytes2Struct(bytesVersion, osVersion.GetType), VersionDetails)
                For iIndex As Integer = 0 To osVersion.ClientVersion.GetUpperBound(0)
                    ' Unused slots in the last packet, left blank by getVersions4AllFiles, are
                    ' skipped here.
                    If String.IsNullOrEmpty(osVersion.ClientVersion(iIndex).FileName) Then Continue For
                    ReDim Preserve ossVersion.ClientVersion(ossVersion.ClientVersion.GetUpperBound(0) + 1)
                    ossVersion.ClientVersion(ossVersion.ClientVersion.GetUpperBound(0)) = osVersion.ClientVersion(iIndex)
                Next
            Next
            ocFuncResp.bStatus = True
            ocFuncResp.oRetObject = ossVersion
        Catch ex As Exception
            ocFuncResp.Msg = " Error occured,."
            ocFuncResp.bStatus = False
            ErrorLog(ex)
        End Try
        Return ocFuncResp
    End Function
    Private Function getOldVersion() As ClassLibrary.mdlStructure.FuncResponse
        Dim ocFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim occlsFileio As New clsFileIO
            Dim alVersion As New ArrayList
            Dim isOldVerFN As Boolean = occlsFileio.ReadBinaryFile(Application.StartupPath & "\" & g_CFILENAME_VERSION, alVersion)
            ocFuncResp.oRetObject = alVersion
            ocFuncResp.bStatus = isOldVerFN
            ocFuncResp.Msg = " Fetched Old Version File "
        Catch ex As Exception
            ocFuncResp.Msg = " Error occured, while getting Older Version."
            ocFuncResp.bStatus = False
            ErrorLog(ex)
        End Try
        MaintainAutoUpdateLog(ocFuncResp.bStatus, ocFuncResp.Msg)
        Return ocFuncResp
    End Function
    ''' <summary>
    ''' Packs each file's name, FileVersion and last write time into VersionDetails packets of ten
    ''' slots, each packet serialized to bytes. Example with 23 files: a packet is stored when index
    ''' 10 and index 20 are reached, and the final packet holds indices 20 to 22 in slots 0 to 2
    ''' with slots 3 to 9 left blank.
    ''' </summary>
    Private Function getVersions4AllFiles(ByVal sPath As String) As ClassLibrary.mdlStructure.FuncResponse
        Dim ocFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            If System.IO.Directory.Exists(sPath) Then
                Dim aFiles() As String = System.IO.Directory.GetFiles(sPath)
                If aFiles.Length > 0 Then
                    Dim alVersionPkts As New ArrayList
                    Dim isLstPkt As Boolean = False
                    Dim ocVersion As New VersionDetails
                    ocVersion.iDtUpdated = D2N(Now)
                    ' Slot index is iIndex Mod 10, so the array must hold exactly ten entries, 0
                    ' through 9.
                    ReDim ocVersion.ClientVersion(9)
                    ocVersion.iLastPkt = 0
                    For iIndex As Integer = 0 To aFiles.Length - 1
                        isLstPkt = True
                        If iIndex <> 0 Then
                            If (iIndex Mod 10) = 0 Then
                                alVersionPkts.Add(Struct2Bytes(ocVersion))
                                ' A fresh ten-slot array for the next packet, so entries from the
                                ' previous packet are not carried over.
                                ReDim ocVersion.ClientVersion(9)
                            End If
                        End If
                        ' Only the final packet gets iLastPkt = 1; earlier packets are serialized
                        ' with 0.
                        If iIndex = aFiles.Length - 1 Then
                            ocVersion.iLastPkt = 1
                        End If
                        Dim sFileName As String = System.IO.Path.GetFileName(aFiles(iIndex))
                        Dim indexNo As Integer = iIndex Mod 10
                        ocVersion.ClientVersion(indexNo).FileName = sFileName
                        Dim ofBuildNo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(aFiles(iIndex))
                        ' Files with no version resource keep a Nothing version, which
                        ' CompareVersions compares like any other string.
                        If Not IsNothing(ofBuildNo.FileVersion) Then
                            ocVersion.ClientVersion(indexNo).ClientVersion = ofBuildNo.FileVersion
                        End If
                        ocVersion.ClientVersion(indexNo).lastModified = D2N(IO.File.GetLastWriteTime(aFiles(iIndex)))
                    Next
                    ' The loop runs at least once, since the folder is known to be non-empty, so
                    ' the final partial or full packet is always added here.
                    If isLstPkt Then
                        ocVersion.iLastPkt = 1
                        alVersionPkts.Add(Struct2Bytes(ocVersion))
                    End If
                    ocFuncResp.bStatus = True
                    ocFuncResp.oRetObject = alVersionPkts
                    ocFuncResp.Msg = " Fetched all files from Required files folder"
                Else
                    ocFuncResp.bStatus = False
                    ocFuncResp.Msg = "No file found in the directory"
                End If
            Else
                ocFuncResp.bStatus = False
                ocFuncResp.Msg = "Directory Does not exist"
            End If
        Catch ex As Exception
            ocFuncResp.Msg = " Error occured, while getting file Version."
            ocFuncResp.bStatus = False
            ErrorLog(ex)
        End Try
        MaintainAutoUpdateLog(ocFuncResp.bStatus, ocFuncResp.Msg)
        Return ocFuncResp
    End Function
    ''' <summary>
    ''' Saves the packet list to the version file with backup enabled, so the previous file survives
    ''' as CLIENTVERSION_OLD.dat.
    ''' </summary>
    Public Function SaveVersionDetails(ByVal oAlVersionDetails As ArrayList) As ClassLibrary.mdlStructure.FuncResponse
        Dim ocFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            ocFuncResp.bStatus = True
            ocFuncResp.Msg = " Version Details saved "
            ' Serialize2File returns False when it catches an exception, the default value of a
            ' Function that exits without Return.
            ocFuncResp.bStatus = Serialize2File(Application.StartupPath & "\" & g_CFILENAME_VERSION, oAlVersionDetails, True, True)
            If Not ocFuncResp.bStatus Then
                ocFuncResp.Msg = " Unable to save Version file"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ocFuncResp.bStatus = False
            ocFuncResp.Msg = " Unable to save Version Details"
        End Try
        MaintainAutoUpdateLog(ocFuncResp.bStatus, ocFuncResp.Msg)
        Return ocFuncResp
    End Function
    ''' <summary>
    ''' Renames any existing target to its _OLD name before writing, removing an older backup first
    ''' so only one generation is kept; on an exception it returns False.
    ''' </summary>
    Private Function Write2Bin(ByVal sFile As String, ByVal Data() As Byte, Optional ByVal CreateNew As Boolean = False, Optional ByVal BackupOldFile As Boolean = False) As Boolean
        Try
            Dim objFileIO As New clsFileIO

            If BackupOldFile Then

                Dim sbackUpFileName As String = AddtextInName(sFile, "OLD", eAppendTextPosition.BeforeExtension)
                If System.IO.File.Exists(sbackUpFileName) Then System.IO.File.Delete(sbackUpFileName)
                If System.IO.File.Exists(sFile) Then System.IO.File.Move(sFile, sbackUpFileName)
            End If
            objFileIO.Write2Bin(sFile, Data, CreateNew)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Private Function Serialize2File(ByVal sFile As String, ByVal alFlContent As ArrayList, Optional ByVal CreateNew As Boolean = False, Optional ByVal bBackupOldFile As Boolean = False) As Boolean
        Try
            Dim ocFileIO As New clsFileIO
            Dim isBackedUp As Boolean = False
            If bBackupOldFile Then
                isBackedUp = BackupOldFile(sFile)
            End If
            ocFileIO.Serialize2File(alFlContent, sFile)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Keeps a single backup generation: the previous _OLD file is deleted and the current file is
    ''' renamed to take its place. Returns False on an exception.
    ''' </summary>
    Private Function BackupOldFile(ByVal sFile As String) As Boolean
        Try
            Dim sbackUpFileName As String = AddtextInName(sFile, "OLD", eAppendTextPosition.BeforeExtension)
            If System.IO.File.Exists(sbackUpFileName) Then System.IO.File.Delete(sbackUpFileName)
            If System.IO.File.Exists(sFile) Then System.IO.File.Move(sFile, sbackUpFileName)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Inserts an underscore and the text before the last dot. Example: CLIENTVERSION.dat with OLD
    ''' becomes CLIENTVERSION_OLD.dat. A name without a dot makes Substring throw, and the original
    ''' name is returned.
    ''' </summary>
    Private Function AddtextInName(ByVal sFile As String, ByVal sTextToadd As String, ByVal AppendPos As eAppendTextPosition) As String
        Dim sNewFileName As String = sFile
        Try
            Select Case AppendPos
                Case eAppendTextPosition.BeforeExtension
                    Dim iPointer As Integer = sFile.LastIndexOf(".")
                    Dim sFileName As String = sFile.Substring(0, iPointer) & "_" & sTextToadd & sFile.Substring(iPointer)
                    sNewFileName = sFileName
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sNewFileName
    End Function
#End Region
End Class
