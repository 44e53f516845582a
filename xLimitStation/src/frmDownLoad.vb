''' <summary>
''' A Windows form that shows progress while missing files are downloaded, then lets the user start
''' again. ChangeStatus, SetPrgBarValues, IncreasePrgBarValues and ShowProgress may be called from a
''' worker thread. Each checks InvokeRequired and calls itself again on the UI thread through its
''' own private delegate. SetPrgBarValues sets the maximum that the two progress methods work
''' against. Every handler logs exceptions through ErrorLog instead of rethrowing them.
''' </summary>
Public Class frmDownLoad

    Private localVar As Int16
    Private lSize As Long

    Public Property DownLoadFileType() As Int16
        Get
            DownLoadFileType = localVar
        End Get
        Set(ByVal Value As Int16)
            localVar = Value
        End Set
    End Property


    Private Sub frmDownLoad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            lblMessage.Text = "DownLoad For Missing Files...."
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Function GetFileName(ByVal sFileName As String) As String
        Try
            'Function Purpose: Change Given Extension file to .dat
            GetFileName = Strings.Left(sFileName, sFileName.Length - 3) + "dat"
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            GetFileName = Nothing
        End Try
    End Function

    Private Delegate Sub dg_ChangeStatus()
    Public Sub ChangeStatus()
        Try
            'Function Purpose : To change the state of buttons in th form after downloading
            If Me.InvokeRequired Then
                Dim _lc_ChangeStatus As New dg_ChangeStatus(AddressOf ChangeStatus)
                ' Invoke blocks the calling thread until the UI thread has run this same method,
                ' where InvokeRequired is False.
                Me.Invoke(_lc_ChangeStatus)
            Else
                Me.Cursor = Cursors.Default
                btnStart.Enabled = True
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dg_SetPrgBarValues(ByVal lFileSize As Long)
    Public Sub SetPrgBarValues(ByVal lFileSize As Long)
        Try
            'Function Purpose : To set the progress bar values
            If Me.InvokeRequired Then
                Dim _lc_SetPrgBarValues As New dg_SetPrgBarValues(AddressOf SetPrgBarValues)
                Me.Invoke(_lc_SetPrgBarValues, New Object() {lFileSize})
            Else
                ' CInt overflows for sizes above Int32.MaxValue; the exception is logged and the
                ' bar keeps its previous settings.
                prgDownLoad.Maximum = CInt(lFileSize)
                prgDownLoad.Value = 0
                prgDownLoad.Minimum = 0
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Delegate Sub dg_IncreasePrgBarValues(ByVal BytesRead As Long)
    Public Sub IncreasePrgBarValues(ByVal BytesRead As Long)
        Try
            'Function Purpose : Show the progress of download 
            If Me.InvokeRequired Then
                Dim _lc_IncreasePrgBarValues As New dg_IncreasePrgBarValues(AddressOf IncreasePrgBarValues)
                Me.Invoke(_lc_IncreasePrgBarValues, New Object() {BytesRead})
            Else
                ' BytesRead is treated as a running total, not an increment. A total above Maximum
                ' makes the ProgressBar throw, which is logged and leaves the bar unchanged.
                prgDownLoad.Value = CInt(BytesRead)
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            'Function Purpose : Confirm the user for closing the form with out downloading
            If MsgBox(" Are you sure, you do not want to download the required files?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The form closes only on Yes; No leaves it open.
                Me.Close()
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dg_ShowProgress()
    Public Sub ShowProgress()
        Try
            'Function Purpose : Show the progress 
            If Me.InvokeRequired Then
                Dim _lc_ShowProgress As New dg_ShowProgress(AddressOf ShowProgress)
                Me.Invoke(_lc_ShowProgress)
            Else
                ' This guard stops Value from passing Maximum. For example, once a bar with
                ' Maximum 5 reaches 5, further calls leave it there.
                If prgDownLoad.Value < prgDownLoad.Maximum Then
                    prgDownLoad.Value += 1
                End If
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Class
