' Holds values shared across the data layer: two process-wide hashtables and the names of the
' stored procedures it calls. It also has one helper that writes MSMQ log text to a file beside
' the executable. Errors from that write are passed to ErrorLog instead of being raised to the
' caller.
Imports ClassLibrary
Imports System.Text


Public Module mdlcommon
    ''' <summary>
    ''' These module-level tables live for the whole process and are visible to every caller.
    ''' </summary>
    Public g_htClientMapeedIpDetails As Hashtable = New Hashtable
    Public g_htClientMappedEntityDetails As Hashtable = New Hashtable

    ''' <summary>
    ''' These are public, writable fields, so any code can change which procedure a name resolves
    ''' to.
    ''' </summary>
    Public g_sSP_Proc_CheckLogin As String = "Proc_UserLogin"
    Public g_sSP_Proc_GetCustOfEntity As String = "Proc_GetCustOfEntity"
    Public g_sSP_Proc_GetClientCodes As String = "Proc_GetClientCodes"
    Public g_sSP_PROC_GetStatus As String = "PROC_GetStatus"
    Public g_sSP_PROC_GetInitLimits As String = "PROC_GetInitLimits"
    Public g_sSP_PROC_GetDayLimitReqs As String = "PROC_GetDayLimitReqs"
    Public g_sSP_PROC_GetChequeImage As String = "PROC_GetChequeImage"
    Public g_sSP_PROC_CancelNewLimitReq As String = "PROC_CancelNewLimitReq"
    Public g_sSP_Proc_GetBankName As String = "Proc_GetBankName"
    Public g_sSP_PROC_NewLimitReq As String = "PROC_NewLimitReq"
    Public g_sSP_PROC_NewLimitReqByHO As String = "PROC_NewLimitReqByHO"
    Public g_sSP_PROC_AddChqImg As String = "PROC_AddChqImg"
    Public g_sSP_PROC_UpdateStatusByHO As String = "PROC_UpdateStatusByHO"
    Public g_sSP_proc_CancelUpdateByHo As String = "proc_CancelUpdateByHo"
    Public g_sSP_proc_DeleteUpdateByHo As String = "proc_DeleteUpdateByHo"
    Public g_sSP_Proc_GetTotAppAmt As String = "Proc_GetTotAppAmt"
    Public g_sSP_Proc_SendAllMornLimitToMSMQ As String = "Proc_SendAllMornLimitToMSMQ"
    Public g_sSP_Proc_UpdateMornLimitStatus As String = "Proc_UpdateMornLimitStatus"
    Public g_sSp_Proc_CancelUpdateMornLimitStatus As String = "Proc_CancelUpdateMornLimitStatus"

    ''' <summary>
    ''' Writes the builder's full text to MSMQCorrect.txt in the application's startup folder,
    ''' passing False as WriteToFile's third argument. It depends on System.Windows.Forms for that
    ''' path.
    ''' </summary>
    Public Sub WriteMSMQLog(ByVal oStr As StringBuilder)
        Try
            Dim oFileIO As ClassLibrary.clsFileIO = New ClassLibrary.clsFileIO()
            oFileIO.WriteToFile(System.Windows.Forms.Application.StartupPath & "\MSMQCorrect.txt", oStr.ToString(), False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
