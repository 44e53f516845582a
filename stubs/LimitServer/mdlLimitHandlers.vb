' Stand-in for the Limit server: the limit-request jobs of the client xLimitStation, each
' answered through LimitDataLayer.clsBusLogic. BankDetails (bank list), NewLimit (store, echo to
' the sender, forward to HO clients), AddChequeImage (chunks stored at the last one), ImageView
' (image sent back in chunks), CancelAddLimitReq, UpdateStatusByHo (HO decision: store, post to
' MSMQ, relay to every client) and BothReqApproveByHo (HO's own request and approval, 14024).
' After a decision every client gets the login-wise limits again.
Imports LimitStructure.mdlStructureServer
Imports FuncResponse = ClassLibrary.mdlStructure.FuncResponse

Public Module mdlLimitHandlers

    Private m_bIPsLoaded As Boolean

    Public Sub Register()
        Handle(MessageCodes.BankDetails, AddressOf OnBankDetails)
        Handle(MessageCodes.NewLimit, AddressOf OnNewLimit)
        Handle(MessageCodes.AddChequeImage, AddressOf OnAddChequeImage)
        Handle(MessageCodes.ImageView, AddressOf OnImageView)
        Handle(MessageCodes.CancelAddLimitReq, AddressOf OnCancel)
        Handle(MessageCodes.UpdateStatusByHo, AddressOf OnUpdateStatus)
        Handle(MessageCodes.BothReqApproveByHo, AddressOf OnReqApproveByHo)
    End Sub

    Private Function Decode(Of T)(ByVal b() As Byte) As T
        Return CType(LimitStructure.mdlCommon.Bytes2Struct(b, GetType(T)), T)
    End Function

    ''' <summary>Proc_GetBankName's rows in ClientBankInfoRes packets; none (or a failure) is an ErrorMsg, on which the client puts the mode back.</summary>
    Private Sub OnBankDetails(ByVal s As clsSession, ByVal b() As Byte)
        Dim r As FuncResponse = NewBusLogic().GetBankDetails(Decode(Of ClientBankInfoReq)(b).ClientCode)
        If r.bStatus Then
            SendInPackets(s, MessageCodes.BankDetails, GetType(ClientBankInfoRes), Table(r))
        Else
            SendError(s, MessageCodes.BankDetails, r.Msg)
        End If
    End Sub

    ''' <summary>
    ''' Stores the request (AddNewLimit; a DirectUpdate request within the login's caps is stored
    ''' approved by its requester through AddNewLimitByHo and posted to MSMQ), echoes the stored row
    ''' to the sender (NewLimit: it then uploads the image) and forwards it to the HO clients.
    ''' </summary>
    Private Sub OnNewLimit(ByVal s As clsSession, ByVal b() As Byte)
        Dim req As ReqLimitData = Decode(Of ReqLimitData)(b)
        req.RequestedBy = s.UserID
        Dim bl As LimitDataLayer.clsBusLogic = NewBusLogic()
        Dim bDirect As Boolean = req.LimitReqType = eLimitReqType.DirectUpdate AndAlso bl.DirectUpdate(req)
        If bDirect Then
            req.Status = eStatus.Approved
            req.AppLimit = req.ReqLimit
        Else
            req.Status = eStatus.Pending
            req.LimitReqType = eLimitReqType.SendTOHo
        End If
        Dim r As FuncResponse = If(bDirect, bl.AddNewLimitByHo(req), bl.AddNewLimit(req))
        If Not r.bStatus Then
            SendError(s, MessageCodes.NewLimit, r.Msg)
            Return
        End If
        Dim resp As ReqLimitData = Stored(Table(r), req)
        Log(s, "new limit request " & resp.DocketNo & " for " & resp.ClientCode & If(bDirect, " (approved within the login's limit)", ""))
        s.Send(MessageCodes.NewLimit, resp)
        Broadcast(MessageCodes.NewLimitMCast, resp, Function(o) o IsNot s AndAlso o.LoggedIn AndAlso o.IsHO)
        If bDirect Then
            PushLimits(bl)
            PostToMSMQ(bl, ToUpdate(resp), resp.CustomerType)
        End If
    End Sub

    ''' <summary>The stored row as the client holds it; the image flag and the ad hoc type are the request's (the image comes after).</summary>
    Private Function Stored(ByVal oTable As DataTable, ByVal req As ReqLimitData) As ReqLimitData
        Dim resp As ReqLimitData = CType(Row2Struct(oTable.Rows(0), GetType(ReqLimitData)), ReqLimitData)
        resp.isChqImageAdded = req.isChqImageAdded
        resp.iAdHocLimit = req.iAdHocLimit
        If req.GroupID <> "" Then resp.GroupID = req.GroupID
        Return resp
    End Function

    ''' <summary>ChequeImage chunks of one docket gathered on the session; the last (SendComplete) stores the image with AddChqImg.</summary>
    Private Sub OnAddChequeImage(ByVal s As clsSession, ByVal b() As Byte)
        Dim c As ChequeImage = Decode(Of ChequeImage)(b)
        Dim sKey As String = "chq" & c.DocketNo
        Dim ms As IO.MemoryStream = TryCast(s.State(sKey), IO.MemoryStream)
        If ms Is Nothing Then
            ms = New IO.MemoryStream
            s.State(sKey) = ms
        End If
        ms.Write(c.ImageData, 0, Math.Max(0, Math.Min(CInt(c.Length), c.ImageData.Length)))
        If Not c.SendComplete Then Return
        s.State.Remove(sKey)
        Dim r As FuncResponse = NewBusLogic().AddChqImg(c.DocketNo, ms.ToArray)
        Log(s, "cheque image of " & c.DocketNo & " (" & ms.Length & " bytes): " & r.Msg)
        If Not r.bStatus Then SendError(s, MessageCodes.AddChequeImage, r.Msg)
    End Sub

    ''' <summary>The stored image in ChequeImage chunks of 15000 bytes (the last with SendComplete), as the client sends it.</summary>
    Private Sub OnImageView(ByVal s As clsSession, ByVal b() As Byte)
        Dim iDocket As Integer = Decode(Of ViewChqImageReq)(b).DocketNo
        Dim r As FuncResponse = NewBusLogic().GetImageDetails(iDocket)
        If Not r.bStatus Then
            SendError(s, MessageCodes.ImageView, "Image Not Available")
            Return
        End If
        Dim img() As Byte = CType(Table(r).Rows(0)("ImageData"), Byte())
        Dim n As Integer = ChequeImage.BytesToSend
        For i As Integer = 0 To img.Length \ n
            Dim c As New ChequeImage With {.DocketNo = iDocket, .ImageData = New Byte(n - 1) {}}
            c.Length = CShort(Math.Min(n, img.Length - i * n))
            Array.Copy(img, i * n, c.ImageData, 0, c.Length)
            c.SendComplete = (i = img.Length \ n)
            s.Send(MessageCodes.ImageView, c)
        Next
    End Sub

    Private Sub OnCancel(ByVal s As clsSession, ByVal b() As Byte)
        Dim req As ViewChqImageReq = Decode(Of ViewChqImageReq)(b)
        Dim r As FuncResponse = NewBusLogic().CancelNewLimitReq(req.DocketNo)
        If r.bStatus Then s.Send(MessageCodes.CancelAddLimitReq, req) Else SendError(s, MessageCodes.CancelAddLimitReq, r.Msg)
    End Sub

    ''' <summary>
    ''' HO's decision: UpdateStatus stores it (a request no longer pending is refused); an approval
    ''' is posted on with UpdateMSMQ (its failure is logged only); the decision goes back to the
    ''' sender (HOLimitApproval) and to every other client (HOLimitApprovalMCast).
    ''' </summary>
    Private Sub OnUpdateStatus(ByVal s As clsSession, ByVal b() As Byte)
        Dim st As UpdateStatusHo = Decode(Of UpdateStatusHo)(b)
        If Not s.IsHO Then
            SendError(s, MessageCodes.UpdateStatusByHo, "Only head office can approve limit requests")
            Return
        End If
        st.ApproveBy = s.UserID
        Dim bl As LimitDataLayer.clsBusLogic = NewBusLogic()
        Dim r As FuncResponse = bl.UpdateStatus(st)
        If Not r.bStatus Then
            SendError(s, MessageCodes.UpdateStatusByHo, r.Msg & " " & st.DocketNo)
            Return
        End If
        ' The approval forms send no segment: the stored request's, as MSMQ and the clients read it.
        Dim row As DataRow = Table(r).Rows(0)
        st.iAppDateTime = CLng(row("iAppDateTime"))
        If st.Segment = "" Then st.Segment = row("Segment").ToString
        If st.CustomerType = "" Then st.CustomerType = row("CustomerType").ToString
        Log(s, "request " & st.DocketNo & " " & st.status.ToString)
        s.Send(MessageCodes.HOLimitApproval, st)
        Broadcast(MessageCodes.HOLimitApprovalMCast, st, Function(o) o IsNot s AndAlso o.LoggedIn)
        PushLimits(bl)
        If st.status = eStatus.Approved OrElse st.status = eStatus.PartlyApproved Then PostToMSMQ(bl, st, row("CustomerType").ToString)
    End Sub

    ''' <summary>HO's own ad hoc ADD / UPDATE (14024): stored approved (AddNewLimitByHo), posted to MSMQ, echoed to the sender and relayed to every other client.</summary>
    Private Sub OnReqApproveByHo(ByVal s As clsSession, ByVal b() As Byte)
        Dim req As ReqLimitData = Decode(Of ReqLimitData)(b)
        If Not s.IsHO Then
            SendError(s, MessageCodes.BothReqApproveByHo, "Only head office can approve limit requests")
            Return
        End If
        req.RequestedBy = s.UserID
        req.Status = eStatus.Approved
        Dim bl As LimitDataLayer.clsBusLogic = NewBusLogic()
        Dim r As FuncResponse = bl.AddNewLimitByHo(req)
        If Not r.bStatus Then
            SendError(s, MessageCodes.BothReqApproveByHo, r.Msg)
            Return
        End If
        Dim resp As ReqLimitData = Stored(Table(r), req)
        Log(s, "ad hoc limit " & resp.DocketNo & " for " & resp.ClientCode)
        s.Send(MessageCodes.BothReqApproveByHo, resp)
        Broadcast(MessageCodes.NewLimitByHOMCast, resp, Function(o) o IsNot s AndAlso o.LoggedIn)
        PushLimits(bl)
        PostToMSMQ(bl, ToUpdate(resp), resp.CustomerType)
    End Sub

    Private Function ToUpdate(ByVal req As ReqLimitData) As UpdateStatusHo
        Return New UpdateStatusHo With {.DocketNo = req.DocketNo, .status = req.Status, .ReqIDClient = req.ClientReqID,
            .Segment = req.Segment, .ClientCode = req.ClientCode, .ApproveBy = req.ApprovedBy, .GroupID = req.GroupID,
            .HORemarks = req.HORemarks, .AppLimit = req.AppLimit, .CustomerType = req.CustomerType,
            .iAdHocLimit = req.iAdHocLimit, .RequestMode = req.RequestMode, .iAppDateTime = req.iAppDateTime}
    End Function

    ''' <summary>
    ''' clsBusLogic.UpdateMSMQ as the real server calls it, on the client's route (its CustomerType),
    ''' off the session's thread: a slow or failing queue is logged and holds up no reply.
    ''' </summary>
    Private Sub PostToMSMQ(ByVal bl As LimitDataLayer.clsBusLogic, ByVal st As UpdateStatusHo, ByVal sRoute As String)
        Threading.ThreadPool.QueueUserWorkItem(
            Sub(o)
                Try
                    If Not m_bIPsLoaded Then m_bIPsLoaded = bl.ReloadIpAddress()
                    Dim r As FuncResponse = bl.UpdateMSMQ(st, sRoute)
                    Log(Nothing, "MSMQ for " & st.ClientCode & ": " & If(r.bStatus, "posted", If(CStr(r.Msg) = "2", "client not mapped", "failed")))
                Catch ex As Exception
                    ClassLibrary.mdlCommon.ErrorLog(ex)
                    Log(Nothing, "MSMQ for " & st.ClientCode & " failed: " & ex.Message)
                End Try
            End Sub)
    End Sub

    ''' <summary>The login-wise limits again to every logged-in client, so their available amounts follow the decision.</summary>
    Private Sub PushLimits(ByVal bl As LimitDataLayer.clsBusLogic)
        Dim oTable As DataTable = Table(bl.GetLoginIDwiseLimitAmt())
        If oTable Is Nothing Then Return
        For Each o As clsSession In Sessions()
            If o.LoggedIn Then SendInPackets(o, MessageCodes.LoginIDWiseLimitAmt, GetType(LoginIdWiseLimitAmt), oTable)
        Next
    End Sub

End Module
