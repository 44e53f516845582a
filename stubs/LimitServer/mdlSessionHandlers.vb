' Stand-in for the Limit server: the session requests of the client xLimitStation.
' ServerConfig (first run: logos then colours), VerNo, Login (+ the data pushed after a good login),
' PwdChangeRequest and LogOff, each answered through LimitDataLayer.clsBusLogic.
Imports LimitStructure.mdlStructureServer

Public Module mdlSessionHandlers

    Public Sub Register()
        Handle(MessageCodes.ServerConfig, AddressOf OnServerConfig, True)
        Handle(MessageCodes.VerNo, AddressOf OnVersionNo, True)
        Handle(MessageCodes.Login, AddressOf OnLogin, True)
        Handle(MessageCodes.PwdChangeRequest, AddressOf OnChangePassword)
        Handle(MessageCodes.LogOff, AddressOf OnLogOff)
    End Sub

    ''' <summary>
    ''' The logos go first: on ServerConfig the client writes ColorDef.dat, disconnects and opens its
    ''' main window, so anything after it would be lost.
    ''' </summary>
    Private Sub OnServerConfig(ByVal s As clsSession, ByVal bytData() As Byte)
        Dim big() As Byte = File.ReadAllBytes(CfgPath("LOGOBIG"))
        Dim small() As Byte = File.ReadAllBytes(CfgPath("LOGOSMALL"))
        SendLogo(s, MessageCodes.LogoBig, big)
        SendLogo(s, MessageCodes.LogoSmall, small)
        Dim c As New ServerConfig With {.Name = g_Cfg.ReadValue("NAME"), .ShortName = g_Cfg.ReadValue("SHORTNAME"),
            .LBFileName = Path.GetFileName(CfgPath("LOGOBIG")), .LBChkSum = big.Sum(Function(b) CLng(b)),
            .LSFileName = Path.GetFileName(CfgPath("LOGOSMALL")), .LSChkSum = small.Sum(Function(b) CLng(b)), .SegAllwd = 3}
        c.MB = Bar(Color.FromArgb(214, 228, 245), Color.FromArgb(120, 150, 200))
        c.IB = Bar(Color.FromArgb(230, 238, 248), Color.FromArgb(160, 185, 220))
        c.MW_TBBkClr = Clr(Color.FromArgb(214, 228, 245))
        c.MW_EdColClr = Clr(Color.FromArgb(255, 250, 205))
        c.xtbBkClr = Clr(Color.White)
        c.xtbDisClr = Clr(Color.FromArgb(221, 221, 221))
        c.xtbGFClr = Clr(Color.FromArgb(255, 250, 205))
        c.xtbLkdClr = Clr(Color.FromArgb(235, 235, 235))
        c.xtbMFClr = Clr(Color.FromArgb(255, 228, 225))
        c.MDIBkClr = Clr(Color.FromArgb(68, 75, 95))
        c.FrmBkClr = Clr(Color.FromArgb(236, 241, 248))
        c.BtnBkClr = Clr(Color.FromArgb(214, 228, 245))
        c.CmbBkClr = Clr(Color.White)
        c.GrpBkClr = Clr(Color.FromArgb(236, 241, 248))
        s.Send(MessageCodes.ServerConfig, c)
    End Sub

    Private Function Clr(ByVal c As Color) As stColor
        Return New stColor With {._Color = c.ToArgb}
    End Function

    Private Function Bar(ByVal c1 As Color, ByVal c2 As Color) As BarColors
        Dim b As New BarColors With {.SelClr = Clr(Color.DarkGray), .TextClr = Clr(Color.Black), .TBClr = Clr(c1)}
        b.BkClr = New ColorSetting With {._Color1 = c1.ToArgb, ._Color2 = c2.ToArgb, .Shading = Drawing2D.LinearGradientMode.Vertical}
        b.HoverClr = New ColorSetting With {._Color1 = Color.FromArgb(241, 248, 251).ToArgb, ._Color2 = Color.Orange.ToArgb, .Shading = Drawing2D.LinearGradientMode.Vertical}
        Return b
    End Function

    ''' <summary>The file in LogoFile chunks of 4096 bytes, SeqNo from 1, SendComp on the last.</summary>
    Private Sub SendLogo(ByVal s As clsSession, ByVal code As MessageCodes, ByVal bytes() As Byte)
        Dim iChunks As Integer = Math.Max(1, (bytes.Length + 4095) \ 4096)
        For i As Integer = 0 To iChunks - 1
            Dim chunk(4095) As Byte
            Dim n As Integer = Math.Min(4096, bytes.Length - i * 4096)
            Array.Copy(bytes, i * 4096, chunk, 0, n)
            s.Send(code, New LogoFile With {.SeqNo = CUShort(i + 1), .FileSize = bytes.Length, .NoOfBytes = CUShort(n), .Bytes = chunk, .SendComp = (i = iChunks - 1)})
        Next
    End Sub

    Private Sub OnVersionNo(ByVal s As clsSession, ByVal bytData() As Byte)
        s.VerNo = CType(LimitStructure.mdlCommon.Bytes2Struct(bytData, GetType(ClientEXEVerNo)), ClientEXEVerNo).VerNo.Replace(vbNullChar, "").Trim
        Log(s, "client version " & s.VerNo)
    End Sub

    ''' <summary>
    ''' Validates through clsBusLogic.ValidateLogin against the IDs logged in on other sessions and
    ''' answers LoginResponse; on success pushes rights, xtb rights, columns to hide, reasons,
    ''' login-wise limits, limit-closed clients, initial limits, day requests and status details.
    ''' </summary>
    Private Sub OnLogin(ByVal s As clsSession, ByVal bytData() As Byte)
        Dim req As LoginRequest = CType(LimitStructure.mdlCommon.Bytes2Struct(bytData, GetType(LoginRequest)), LoginRequest)
        Dim sUserID As String = req.UserID.Trim
        Dim bl As LimitDataLayer.clsBusLogic = NewBusLogic()
        Dim resp As ClassLibrary.mdlStructure.FuncResponse
        SyncLock g_slLoggedIn
            g_slLoggedIn.Remove(s.Id)
            For Each other As clsSession In Sessions()
                If other IsNot s AndAlso g_slLoggedIn.Contains(other.Id) AndAlso other.IsGone Then g_slLoggedIn.Remove(other.Id)
            Next
            resp = bl.ValidateLogin(req, g_slLoggedIn)
            If resp.bStatus Then g_slLoggedIn.Add(s.Id, sUserID)
        End SyncLock
        Dim lr As LoginResponse
        Dim oTable As DataTable = TryCast(resp.oRetObject, DataTable)
        If resp.bStatus AndAlso oTable IsNot Nothing Then
            lr = CType(Row2Struct(oTable.Rows(0), GetType(LoginResponse)), LoginResponse)
        Else
            lr = New LoginResponse
        End If
        lr.Success = resp.bStatus
        lr.Message = If(resp.Msg, "")
        lr.NewVersion = resp.bStatus AndAlso g_IsNewVersion(s)
        lr.isIDBound = False
        s.Send(MessageCodes.Login, lr)
        Log(s, "login " & sUserID & ": " & If(resp.bStatus, "accepted", "refused (" & lr.Message & ")"))
        If Not resp.bStatus Then Return

        s.UserID = sUserID
        s.IsHO = (lr.IsHoLogin = 1)
        s.LoggedIn = True
        PushAfterLogin(s, bl)
    End Sub

    Private Sub PushAfterLogin(ByVal s As clsSession, ByVal bl As LimitDataLayer.clsBusLogic)
        Dim menu As New UserMenuResponse With {.UserMenu = "", .ClientName = "", .ClientType = ""}
        Dim r As ClassLibrary.mdlStructure.FuncResponse = bl.GetUsrMenu(s.UserID)
        If r.bStatus Then
            Dim row As DataRow = CType(r.oRetObject, DataTable).Rows(0)
            menu.UserMenu = row("Rights").ToString.Trim
            menu.ClientName = row("AppName").ToString.Trim
            menu.ClientType = row("ClientType").ToString.Trim
            menu.iGrosExposure = ClassLibrary.mdlCommon.Conv2Int(row("GrossExposure"))
            menu.UserType = If(s.IsHO, eUserLevels.HO, eUserLevels.Branch)
        End If
        s.Send(MessageCodes.UserRights, menu)

        SendInPackets(s, MessageCodes.XtbToEnable, GetType(XtbForEnable), Table(bl.GetXtb()))
        SendInPackets(s, MessageCodes.Column2Hide, GetType(ColumnToHIDE), Table(bl.GetColumnNames()))
        SendInPackets(s, MessageCodes.PredefinedReasons, GetType(PreDefinedReason), Table(bl.GetPredefinedReasons()),
                      Function(row) New PreDefinedReasonData With {.Reasons = row("Reason").ToString})
        SendInPackets(s, MessageCodes.LoginIDWiseLimitAmt, GetType(LoginIdWiseLimitAmt), Table(bl.GetLoginIDwiseLimitAmt()))
        SendInPackets(s, LimitClosedClients, GetType(LoginIdWiseLimitAmt), Table(bl.GetClCdListOfLimitCloSedClients()),
                      Function(row) New LoginIdWiseLimitAmtData With {.LoginId = row("ClientCode").ToString})
        SendInPackets(s, MessageCodes.InitLimit, GetType(InitLimits), Table(bl.GetInitLimit(s.UserID)))
        SendInPackets(s, MessageCodes.DayLimitReq, GetType(RequestedLimits), Table(bl.GetDayLimitReqs(s.UserID)))
        SendInPackets(s, MessageCodes.StatusDetails, GetType(LimitApprovalStatus), Table(bl.GetStatus()))
    End Sub

    ''' <summary>The result table of a clsBusLogic call, Nothing when it failed.</summary>
    Public Function Table(ByVal r As ClassLibrary.mdlStructure.FuncResponse) As DataTable
        Return If(r.bStatus, TryCast(r.oRetObject, DataTable), Nothing)
    End Function

    ''' <summary>clsBusLogic.ChangePassword with the MD5 hashes the client sent; its message goes back in PwdChangeResponse.</summary>
    Private Sub OnChangePassword(ByVal s As clsSession, ByVal bytData() As Byte)
        Dim req As ChangePasswordRequest = CType(LimitStructure.mdlCommon.Bytes2Struct(bytData, GetType(ChangePasswordRequest)), ChangePasswordRequest)
        Dim sLogin As String = req.LoginID.Replace(vbNullChar, "").Trim
        Dim r As ClassLibrary.mdlStructure.FuncResponse
        If Not sLogin.Equals(s.UserID, StringComparison.OrdinalIgnoreCase) Then
            r = New ClassLibrary.mdlStructure.FuncResponse With {.Msg = "Password can be changed only for the logged in ID"}
        Else
            r = NewBusLogic().ChangePassword(sLogin, req.OldPassword.Replace(vbNullChar, "").Trim, req.NewPassword.Replace(vbNullChar, "").Trim)
        End If
        s.Send(MessageCodes.PwdChangeResponse, New ChangePasswordResponse With {.Message = If(r.Msg, ""), .ReturnStatus = If(r.bStatus, CByte(1), CByte(0))})
        Log(s, "change password: " & r.Msg)
    End Sub

    ''' <summary>Drops the session, so the ID may log in again.</summary>
    Private Sub OnLogOff(ByVal s As clsSession, ByVal bytData() As Byte)
        Log(s, "log off")
        SyncLock g_slLoggedIn
            g_slLoggedIn.Remove(s.Id)
        End SyncLock
        s.LoggedIn = False
        s.Close()
    End Sub

End Module
