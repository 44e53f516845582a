' Holds the client side of the socket link to the limit server, plus shared UI colour settings.
' Incoming chunks from g_objclient go through ProcessDataPackets, which joins partial data left in
' cfdBytes and splits it into whole messages. ProcessData then hands each message to a handler
' chosen by its message code. Outgoing objects go through SendData, and PrefixWithCompHdr builds
' the compression header used to frame them. gblParam holds server-supplied colours, which
' ColorForm and SetControlColors apply to forms and their controls, walking nested containers.
Option Explicit On

Imports ClassLibrary
Imports LimitStructure
Imports ClientServer
Imports ClientServer.eSocketMode
Imports ClientServer.eClntConnType

Public Module mdlClientCommon

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive its connect, disconnect, data and
    ''' packet events.
    ''' </summary>
    Public WithEvents g_objclient As New clsClient
    ''' <summary>
    ''' While this is True, a socket disconnect shows no message box and leaves the status indicator
    ''' unchanged.
    ''' </summary>
    Public g_Exit As Boolean
    Private m_ReportType As eViewReportType
    Public g_oCurrOSBit As ClientServer.eOSBit
    Private PreLoginConnect As Boolean
    ''' <summary>
    ''' Holds the tail of a received chunk that did not yet form a whole message; it is put in front
    ''' of the next chunk before parsing.
    ''' </summary>
    Private cfdBytes() As Byte

#Region "Variables Decleration"

    Public gblParam As New stGblParam
    ''' <summary>
    ''' Per-server branding and colour settings: the logos come with a file name and checksum each,
    ''' and the stColor fields are read through their Color member when forms are painted.
    ''' </summary>
    <Serializable()> Public Structure stGblParam
        Public Name As String
        Public ShortName As String
        Public MB As LimitStructure.mdlStructureServer.BarColors
        Public IB As LimitStructure.mdlStructureServer.BarColors
        Public MW_TBBkClr As LimitStructure.mdlStructureServer.stColor
        Public MW_EdColClr As LimitStructure.mdlStructureServer.stColor
        Public LogoBig() As Byte
        Public LBFileName As String
        Public LBChkSum As Long
        Public LogoSmall() As Byte
        Public LSFileName As String
        Public LSChkSum As Long
        Public SegAllwd As UShort
        Public xtbBkClr As LimitStructure.mdlStructureServer.stColor
        Public xtbDisClr As LimitStructure.mdlStructureServer.stColor
        Public xtbGFClr As LimitStructure.mdlStructureServer.stColor
        Public xtbLkdClr As LimitStructure.mdlStructureServer.stColor
        Public xtbMFClr As LimitStructure.mdlStructureServer.stColor
        Public MDIBkClr As LimitStructure.mdlStructureServer.stColor
        Public FrmBkClr As LimitStructure.mdlStructureServer.stColor
        Public BtnBkClr As LimitStructure.mdlStructureServer.stColor
        Public CmbBkClr As LimitStructure.mdlStructureServer.stColor
        Public GrpBkClr As LimitStructure.mdlStructureServer.stColor
    End Structure

#End Region


#Region "ClientServer Related"

#Region "Socket Events"

    ''' <summary>
    ''' A packet the client object has already framed goes straight to the same code dispatcher used
    ''' for raw socket data.
    ''' </summary>
    Private Sub g_objclient_ProcessDataPacket(ByVal Bytes2Process() As Byte, ByVal MsgCd As UShort) Handles g_objclient.ProcessDataPacket
        ProcessData(MsgCd, Bytes2Process)
    End Sub

    Private Sub objclient_ServerSocketNotAvailable() Handles g_objclient.ServerSocketNotAvailable
        Try
            ' The wording depends on whether a login form exists; either way the status circle on
            ' the main window is then drawn red.
            If Not IsNothing(mdlCommon.g_objfrmLogin) Then
                MsgBox("Server socket Not Available. Please check server is running, and you have entered correct information for connection.")
            Else
                MsgBox("Server socket Not Available. Please Reconnect the server using Reconnect.")
            End If

            g_objMDIMain.DrawFilledCircle(g_objMDIMain.picOnOff, Color.Red, g_sHAWKEYESERVER)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objclient_SocketConnected() Handles g_objclient.SocketConnected
        Try
            ' When the gblVar.PreLoginConnect flag is set, the connect event does nothing;
            ' otherwise it marks the link as up, sends the client version and then asks for login,
            ' in that order.
            If Not gblVar.PreLoginConnect Then
                g_objMDIMain.DrawFilledCircle(g_objMDIMain.picOnOff, Color.FromArgb(12, 173, 183), g_sHAWKEYESERVER)
                SendVersionNo()
                RequestLogin()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objclient_SocketDataArrival(ByVal BytesRecd() As Byte) Handles g_objclient.SocketDataArrival
        Try
            ' Parsing is driven by the current OS bit setting, which SetOSVersion fills in.
            ProcessDataPackets(BytesRecd, g_oCurrOSBit)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reassembles messages from a stream in which one chunk can hold part of a message, one
    ''' message or several. Each message is a compression header followed by MsgCompLen body bytes,
    ''' and the decoded body is a message header followed by MsgLen data bytes.
    ''' </summary>
    Private Sub ProcessDataPackets(ByVal BytesRecd() As Byte, ByVal oCurrOSBit As eOSBit)
        Dim objClntResp As clsServerResp
        Dim Bytes2Process() As Byte
        Dim bytData() As Byte
        Dim comprHdr As LimitStructure.mdlStructureServer.ComprMsgHdr
        Dim msgHdr As LimitStructure.mdlStructureServer.MSGHEADER
        Dim comprHdrLen, msgHdrLen As Integer
        Dim Bytes2Check() As Byte

        Try
            Bytes2Check = BytesRecd
            ' On the first call the carry buffer is still Nothing, so it is made empty before its
            ' length is read.
            If cfdBytes Is Nothing Then cfdBytes = New Byte() {}
            ' Leftover bytes go in front of the new chunk, and the buffer is cleared at once so
            ' the same bytes are never joined twice.
            If cfdBytes.Length > 0 Then
                BytesRecd = AddUp(cfdBytes, BytesRecd)
                cfdBytes = New Byte() {}
            End If
            ' The loop ends only when BytesRecd is empty or one of the checks below exits it.
            While BytesRecd.Length > 0
                'Check if data is enough to get compress header
                comprHdrLen = System.Runtime.InteropServices.Marshal.SizeOf(comprHdr)

                ' Example: say the compression header is 8 bytes and only 5 bytes are on hand; all
                ' 5 are kept in cfdBytes and parsing waits for the next chunk.
                If (BytesRecd.Length < comprHdrLen) Then
                    cfdBytes = BytesRecd
                    Exit While
                End If

                'Check if data is enough to get message header.
                msgHdrLen = System.Runtime.InteropServices.Marshal.SizeOf(msgHdr)

                ' The same carry-over applies when the bytes cannot yet hold both headers
                ' together.
                If (BytesRecd.Length < comprHdrLen + msgHdrLen) Then
                    cfdBytes = BytesRecd
                    Exit While
                End If

                'Get compress message header
                comprHdr = GetCompHdr(BytesRecd)

                'Check if all message is in Byte array
                If BytesRecd.Length < comprHdr.MsgCompLen + comprHdrLen Then
                    ' Example: with an 8-byte compression header and MsgCompLen of 100, fewer than
                    ' 108 bytes means the body is incomplete, so everything is kept for the next
                    ' chunk.
                    cfdBytes = BytesRecd
                    Exit While
                End If

                'Get 1 complete message and also removes from BytesRecd array
                Bytes2Process = GetBytes2Process(BytesRecd, comprHdr, oCurrOSBit)

                ' When no message can be taken out, parsing stops for this chunk.
                If Bytes2Process Is Nothing Then Exit While

                'Get Msg header
                msgHdr = GetMsgHdr(Bytes2Process)

                'Get Actual Data
                If msgHdr.MsgLen < 0 OrElse CLng(msgHdr.MsgLen) > CLng(Bytes2Process.Length) - CLng(msgHdrLen) Then Exit While
                ' The data array is sized from the message header's MsgLen; a MsgLen of 0 gives an
                ' empty array, which the handler still receives.
                ReDim bytData(msgHdr.MsgLen - 1)
                Array.Copy(Bytes2Process, msgHdrLen, bytData, 0, bytData.Length)

                objClntResp = New clsServerResp
                With objClntResp
                    .MsgCd = msgHdr.MsgCd
                    .bytData = bytData
                End With

                ' Each message is dispatched as soon as it is cut out, so handlers run in the
                ' order the messages came on the wire.
                ProcessData(msgHdr.MsgCd, bytData)
                objClntResp = Nothing
            End While
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The decoded ErrorMessage names the request that failed in MsgCode. The form waiting on that
    ''' request is told loading is done, and for grid reports its grid is cleared. A form is only
    ''' touched when it exists and is not disposed.
    ''' </summary>
    Public Sub ProcessErrorMsgResponse(ByVal Bytes2Process() As Byte)
        Dim msgResp As LimitStructure.mdlStructureServer.ErrorMessage
        Try
            msgResp = New LimitStructure.mdlStructureServer.ErrorMessage
            msgResp = Bytes2Struct(Bytes2Process, msgResp.GetType())
            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.BankDetails) Then
                If Not g_ofrmLimit Is Nothing AndAlso Not g_ofrmLimit.IsDisposed Then
                    g_ofrmLimit.SetCmbMode()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.LimitUpdationLog) Then
                If Not g_ofrmLimitUpdationLog Is Nothing AndAlso Not g_ofrmLimitUpdationLog.IsDisposed Then
                    g_ofrmLimitUpdationLog.UpdateTitlePopulateDone()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.ClientCodeManagerMismatch) Then
                If Not g_ofrmDuplicateMappedIPDetails Is Nothing AndAlso Not g_ofrmDuplicateMappedIPDetails.IsDisposed Then
                    g_ofrmDuplicateMappedIPDetails.UpdateTitlePopulateDone()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.GETMappedBrIPLIST) Then
                If Not g_ofrmMappedIPList Is Nothing AndAlso Not g_ofrmMappedIPList.IsDisposed Then
                    g_ofrmMappedIPList.UpdateTitlePopulateDone()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.BrokGridData OrElse msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.GetEntityIds OrElse msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.BrokGridExchWiseData) Then
                ' For these codes only one report form is updated: the sales MIS form when it is
                ' open, otherwise the exchange-wise form.
                If Not g_ofrmSalesMisReport Is Nothing AndAlso Not g_ofrmSalesMisReport.IsDisposed Then
                    g_ofrmSalesMisReport.UpdateTitlePopulateDone()
                    g_ofrmSalesMisReport.ClearGrid()
                ElseIf Not g_ofrmExchWiseBaseReport Is Nothing AndAlso Not g_ofrmExchWiseBaseReport.IsDisposed Then
                    g_ofrmExchWiseBaseReport.UpdateTitlePopulateDone()
                    g_ofrmExchWiseBaseReport.ClearGrid()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.BrokGridDataEntityWise OrElse msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.DesigNationMaster) Then
                If Not g_ofrmEntityWiseRevenueTracker Is Nothing AndAlso Not g_ofrmEntityWiseRevenueTracker.IsDisposed Then
                    g_ofrmEntityWiseRevenueTracker.UpdateTitlePopulateDone()
                    g_ofrmEntityWiseRevenueTracker.ClearGrid()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.BrokGridDataDateWise) Then
                If Not g_ofrmDateWiseRevenueTracker Is Nothing AndAlso Not g_ofrmDateWiseRevenueTracker.IsDisposed Then
                    g_ofrmDateWiseRevenueTracker.UpdateTitlePopulateDone()
                    g_ofrmDateWiseRevenueTracker.ClearGrid()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.RMPerf) Then
                If Not g_ofrmRMPerf Is Nothing AndAlso Not g_ofrmRMPerf.IsDisposed Then
                    g_ofrmRMPerf.UpdateTitlePopulateDone()
                    g_ofrmRMPerf.ClearGrid()
                End If
            End If

            If (msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.GetLimitHistoryDate OrElse msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.GetHisToricalData OrElse msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.GetLimitHistoryDateWiseCCode OrElse msgResp.MsgCode = LimitStructure.mdlStructureServer.MessageCodes.GetLimitHistoryDateWiseCCodeBP) Then
                ' Both limit-history forms are updated when open, since either may have made one
                ' of these four requests.
                If Not g_ofrmLimitHistory Is Nothing AndAlso Not g_ofrmLimitHistory.IsDisposed Then
                    g_ofrmLimitHistory.UpdateTitlePopulateDone()
                End If
                If Not g_ofrmLimitHistoryBP Is Nothing AndAlso Not g_ofrmLimitHistoryBP.IsDisposed Then
                    g_ofrmLimitHistoryBP.UpdateTitlePopulateDone()
                End If
            End If
            ' The error text is logged for every error message, whether or not any MsgCode check
            ' above matched.
            UpdateLog(msgResp.ErrorMessage, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes a stMessageAll structure and passes it to the main window for display.
    ''' </summary>
    Public Sub ShowHOMsg(ByVal Bytes2Process() As Byte)
        Dim msgResp As LimitStructure.mdlStructureServer.stMessageAll

        Try
            msgResp = New LimitStructure.mdlStructureServer.stMessageAll
            msgResp = Bytes2Struct(Bytes2Process, msgResp.GetType())
            g_objMDIMain.ShowHoMsg1(msgResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessUsrMenuResponse(ByVal bytes2Process() As Byte)
        Dim msgResp As LimitStructure.mdlStructureServer.UserMenuResponse
        Try
            msgResp = New LimitStructure.mdlStructureServer.UserMenuResponse
            msgResp = Bytes2Struct(bytes2Process, msgResp.GetType())
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Frames an outgoing message with a compression header. Example: a 1000-byte message that
    ''' compresses to 400 bytes gets MsgLen 1000, MsgCompLen 400 and the compressed body. If
    ''' compression gives 1000 bytes or more, both lengths are 1000 and the original bytes are sent.
    ''' On any exception the error is logged and Nothing is returned.
    ''' </summary>
    Public Function PrefixWithCompHdr(ByVal OrgBytes() As Byte, ByVal ComprBytes() As Byte) As Byte()
        Dim comprHdr As LimitStructure.mdlStructureServer.ComprMsgHdr
        Dim comprHdrBytes() As Byte
        Dim Bytes2Return() As Byte

        Try
            comprHdr = New LimitStructure.mdlStructureServer.ComprMsgHdr
            comprHdr.MsgLen = OrgBytes.Length
            If OrgBytes.Length > ComprBytes.Length Then
                comprHdr.MsgCompLen = ComprBytes.Length
                comprHdrBytes = Struct2Bytes(comprHdr)
                Bytes2Return = AddUp(comprHdrBytes, ComprBytes)
            Else
                comprHdr.MsgCompLen = comprHdr.MsgLen
                comprHdrBytes = Struct2Bytes(comprHdr)
                Bytes2Return = AddUp(comprHdrBytes, OrgBytes)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Bytes2Return = Nothing
        End Try

        Return Bytes2Return
    End Function

    Private Sub objclient_SocketDisconnected() Handles g_objclient.SocketDisconnected
        Try
            ' A disconnect is shown only when the client is not exiting and a login form exists.
            If Not g_Exit Then
                If Not IsNothing(mdlCommon.g_objfrmLogin) Then
                    MsgBox("Server Disconnected. Please reconnect.....")
                    g_objMDIMain.DrawFilledCircle(g_objMDIMain.picOnOff, Color.Red, g_sHAWKEYESERVER)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when GetBytes2Send gives Nothing or any step throws. True means only that the
    ''' bytes were passed to the client's Send.
    ''' </summary>
    Public Function SendData(ByVal oData2Send As Object, ByVal MsgCode As LimitStructure.mdlStructureServer.MessageCodes, ByVal oCurrOSBit As eOSBit) As Boolean
        Dim Bytes2Send() As Byte

        Try
            Bytes2Send = GetBytes2Send(oData2Send, MsgCode, oCurrOSBit)

            If IsNothing(Bytes2Send) Then Return False

            g_objclient.Send(Bytes2Send)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Routes one message body to its handler by message code; codes with no Case are dropped
    ''' without any notice. Any exception from a handler is logged here, so it does not reach the
    ''' socket event that called this method.
    ''' </summary>
    Public Sub ProcessData(ByVal iMsgCode As LimitStructure.mdlStructureServer.MessageCodes, _
                            ByVal Bytes2Process() As Byte)
        Try
            Select Case iMsgCode
                Case LimitStructure.mdlStructureServer.MessageCodes.Login
                    ProcessLoginResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.PwdChangeResponse
                    Dim msgResp As New LimitStructure.mdlStructureServer.ChangePasswordResponse
                    g_ofrmChangePassword.OnResponse(Bytes2Struct(Bytes2Process, msgResp.GetType()))

                Case LimitStructure.mdlStructureServer.MessageCodes.UserRights
                    ProcessUserMenuResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.XtbToEnable
                    ProccesXtbToEnableResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.PredefinedReasons
                    ProccesPredefinedReasons(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.LoginIDWiseLimitAmt
                    ProccesLoginIDWiseLimitAmt(Bytes2Process)

                Case &H36CD ' the limit-closed clients list (a free code between LoginIDWiseLimitAmt and LimitUpdationLog)
                    ProcessLimitClosedClientCodeList(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.LimitUpdationLog
                    ProcessLimitUpdationLog(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetLimitHistoryDate
                    ProcessGetHistoryDate(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetHisToricalData
                    ProcessGetHistoryData(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetHisToricalDataBP
                    ProcessGetHistoryDataBP(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetLimitHistoryDateWiseCCode
                    ProcessGetLimitHistoryDateWiseClientCode(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetLimitHistoryDateWiseCCodeBP
                    ProcessGetLimitHistoryDateWiseClientCodeBP(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetEntityIds
                    ProcessEntityIDs(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GetExchange
                    ProcessExchangeData(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.BrokGridData
                    ProcessBrokGridData(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.BrokGridExchWiseData
                    ProcessBrokGridExchWiseData(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.DesigNationMaster
                    ProcessDesigNationMaster(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.BrokGridDataEntityWise
                    ProcessBrokGridDataEntityWise(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.RMPerf
                    ProcessRMPerf(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.BrokGridDataDateWise
                    ProcessBrokGridDataDateWise(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.GETMAPPEDBRIPLIST
                    ProcessGETMappedBrIPLIST(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.ClientCodeManagerMismatch
                    ProcessClientCodeManagerMismatch(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.Column2Hide
                    ProccesColumn2HideResponse(Bytes2Process)


                Case LimitStructure.mdlStructureServer.MessageCodes.InitLimit
                    ProcessInitLimit(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.DayLimitReq
                    ProcessDayLimit(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.NewLimit
                    ' The second argument separates the direct reply (True) from the multicast
                    ' copy (False) of a new-limit message.
                    ProcessNewLimit(Bytes2Process, True)

                Case LimitStructure.mdlStructureServer.MessageCodes.NewLimitMCast
                    ProcessNewLimit(Bytes2Process, False)

                Case LimitStructure.mdlStructureServer.MessageCodes.BothReqApproveByHo
                    ' The two HO codes pass opposite flag pairs to the same handler.
                    ProcessNewLimitByHO(Bytes2Process, False, True)

                Case LimitStructure.mdlStructureServer.MessageCodes.NewLimitByHOMCast
                    ProcessNewLimitByHO(Bytes2Process, True, False)

                Case LimitStructure.mdlStructureServer.MessageCodes.BankDetails
                    ProcessGetBankName(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.HOLimitApproval
                    ' The direct and multicast HO approval codes share one handler with no flag to
                    ' tell them apart.
                    ProcessUpdateStatusByHoResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.HOLimitApprovalMCast
                    ProcessUpdateStatusByHoResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.ImageView
                    ProcessViewChqImageResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.CancelAddLimitReq
                    ProcessCancelAddLimiReq(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.StatusDetails
                    ProcessStatusDetailsResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.ErrorMsg
                    ProcessErrorMsgResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.Notification
                    ShowHOMsg(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.ClientVersionRes
                    ProcessClientVersionRes(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.AutoUpdateResp
                    ProcessAutoUpdateResp(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.PerformShutdown
                    ProcessPerformShutdownResponse(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.ServerConfig
                    ProcessServerConfig(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.LogoBig
                    ProcessLogoBig(Bytes2Process)

                Case LimitStructure.mdlStructureServer.MessageCodes.LogoSmall
                    ProcessLogoSmall(Bytes2Process)
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets g_oCurrOSBit to x64 when the OS name or the PROCESSOR_ARCHITECTURE variable contains
    ''' "64"; otherwise the field keeps its current value.
    ''' </summary>
    Public Sub SetOSVersion()
        Try
            If (My.Computer.Info.OSFullName.IndexOf("64") <> -1) Then
                g_oCurrOSBit = eOSBit.x64
            Else
                ' If the variable is missing, the lookup gives Nothing and ToString throws; the
                ' catch logs it and the field stays as it was.
                If Not System.Environment.GetEnvironmentVariables()("PROCESSOR_ARCHITECTURE").ToString.IndexOf("64") = -1 Then
                    g_oCurrOSBit = eOSBit.x64
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Module-wide storage for the report view type, so any form can read the value another one
    ''' set.
    ''' </summary>
    Public Property ReportView() As eViewReportType
        Get
            Return m_ReportType
        End Get
        Set(ByVal value As eViewReportType)
            m_ReportType = value
        End Set
    End Property

#Region "Color In the Form"

    ''' <summary>
    ''' Sets the form's own background first and then walks its controls.
    ''' </summary>
    Public Sub ColorForm(ByVal frm As Form)
        Try
            frm.BackColor = gblParam.FrmBkClr.Color
            SetControlColors(frm)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Branches are tried in order. A control with children is recursed into and not coloured
    ''' itself, so a GroupBox only gets GrpBkClr when it has no child controls.
    ''' </summary>
    Private Sub SetControlColors(ByVal pCtl As Control)
        Dim cntrl As Control

        Try
            For Each cntrl In pCtl.Controls
                If TypeOf cntrl Is ComboBox Then
                ElseIf cntrl.HasChildren() Then
                    SetControlColors(cntrl) 'Recursive call to Set inner controls color.
                ElseIf TypeOf cntrl Is xtb.xtb Then
                    SetXtbColors(cntrl)
                ElseIf TypeOf cntrl Is Button Then
                    cntrl.BackColor = gblParam.BtnBkClr.Color
                ElseIf TypeOf cntrl Is ComboBox Then
                    cntrl.BackColor = gblParam.CmbBkClr.Color
                ElseIf TypeOf cntrl Is GroupBox Then
                    cntrl.BackColor = gblParam.GrpBkClr.Color
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Color Setting for XTB controls"

    ''' <summary>
    ''' Copies the five xtb-specific colours from gblParam so every xtb takes the server-supplied
    ''' colour for each state it can be in.
    ''' </summary>
    Private Sub SetXtbColors(ByVal xtb As xtb.xtb)
        Try
            xtb.BackColor = gblParam.xtbBkClr.Color
            xtb.DisabledColor = gblParam.xtbDisClr.Color
            xtb.GotFocusColor = gblParam.xtbGFClr.Color
            xtb.LockedColor = gblParam.xtbLkdClr.Color
            xtb.MustFillColor = gblParam.xtbMFClr.Color
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

End Module
