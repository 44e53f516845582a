' Decodes server response packets with Bytes2Struct into mdlStructureServer or
' mdlStructureSalesMis structures, then routes them to the shared stores and forms held in
' mdlCommon. Most handlers receive batches. Each keeps a Static list that survives between calls,
' appends every packet to it, and hands the whole list to a form only when a packet arrives with
' PktCount 0, which marks the last packet of the batch. Limit handlers write to g_objLimitReqs and
' then refresh each limit window that exists and is not disposed. Cheque images travel in
' fixed-size chunks: SendChqImage splits them, and ProcessViewChqImageResponse rebuilds them per
' docket number in m_htChqImage. Each handler wraps its body in Try and logs any exception through
' ErrorLog instead of passing it to the caller.
Imports LimitStructure
Imports ClassLibrary

Public Module mdlResponse
    ''' <summary>
    ''' Holds the partial cheque images still being received, keyed by docket number, until the
    ''' chunk with SendComplete set arrives. Entries are added, extended and removed only inside
    ''' SyncLock on this table, so each check-then-change runs as one step against other callers.
    ''' </summary>
    Dim m_htChqImage As New Hashtable

    ''' <summary>
    ''' The decoded login result goes to the existing login form when one is alive. If there is none
    ''' and the client runs from Hawkeye, a new frmClientLogin is created and stored in
    ''' g_objfrmLogin, so later responses find it. If neither holds, the response is decoded and
    ''' then dropped.
    ''' </summary>
    Public Sub ProcessLoginResponse(ByVal Bytes2Process() As Byte)
        Dim LoginResponse As mdlStructureServer.LoginResponse
        Try
            'Converts Bytes2Process to strLoginResponse
            LoginResponse = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, LoginResponse.GetType())
            If mdlCommon.g_objfrmLogin IsNot Nothing AndAlso Not mdlCommon.g_objfrmLogin.IsDisposed Then
                mdlCommon.g_objfrmLogin.OnLoginResponse(LoginResponse)
            Else
                If g_bRunningfromHawkeye Then
                    g_objfrmLogin = New frmClientLogin
                    mdlCommon.g_objfrmLogin.OnLoginResponse(LoginResponse)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' EnableDisableMenu takes a list, so the single menu record is wrapped in a one-item
    ''' ArrayList. Under Hawkeye the received menu string is replaced with g_sHawkeyeMenus before
    ''' the record is added, so the locally held menus are the ones applied.
    ''' </summary>
    Public Sub ProcessUserMenuResponse(ByVal bytes2Process() As Byte)
        Try
            Dim alUserMenu As New ArrayList
            Dim UserMenuCounter As New mdlStructureServer.UserMenuResponse
            UserMenuCounter = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, UserMenuCounter.GetType())

            If g_bRunningfromHawkeye = True Then
                UserMenuCounter.UserMenu = g_sHawkeyeMenus
            End If

            alUserMenu.Add(UserMenuCounter)
            ' The main window is created on demand, so the menu can still be applied when this
            ' response arrives before the MDI form exists.
            If IsNothing(g_objMDIMain) = True Then
                g_objMDIMain = New frmMDIClient
            End If
            mdlCommon.g_objMDIMain.EnableDisableMenu(alUserMenu)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Buffers column-to-hide records across calls and passes the accumulated list to AddColumName
    ''' when the last packet arrives. Example: packets with PktCount 2, 1 and 0 give a three-item
    ''' list and one AddColumName call.
    ''' </summary>
    Public Sub ProccesColumn2HideResponse(ByVal Bytes2Process() As Byte)
        Try
            ' Static gives this method one list for the life of the process, shared by every call,
            ' which is what lets the packets of a batch accumulate between calls.
            Static alColumnName As New ArrayList

            Dim tmpColumn2Hide As New mdlStructureServer.ColumnToHIDE
            tmpColumn2Hide = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpColumn2Hide.GetType)

            alColumnName.Add(tmpColumn2Hide)
            mdlCommon.g_objMDIMain.ShowActivity("Loading Parameter Data 1 ....")
            If tmpColumn2Hide.PktCount = 0 Then
                mdlCommon.g_objMDIMain.AddColumName(alColumnName)
                mdlCommon.g_objMDIMain.ShowActivity("Parameter Data 1  Loaded")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same batching as the column handler: each XtbForEnable packet is appended, and the
    ''' complete list goes to Addxtb only on the packet with PktCount 0.
    ''' </summary>
    Public Sub ProccesXtbToEnableResponse(ByVal Bytes2Process() As Byte)
        Try
            Static alGetXTBtoEnb As New ArrayList

            Dim tmpXTbToEnable As New mdlStructureServer.XtbForEnable
            tmpXTbToEnable = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpXTbToEnable.GetType)

            alGetXTBtoEnb.Add(tmpXTbToEnable)
            mdlCommon.g_objMDIMain.ShowActivity("Loading Parameter Data ....")
            If tmpXTbToEnable.PktCount = 0 Then
                mdlCommon.g_objMDIMain.Addxtb(alGetXTBtoEnb)
                mdlCommon.g_objMDIMain.ShowActivity("Parameter Data Loaded ")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects predefined reasons and empties the buffer right after AddReason, so a later request
    ''' for the same data builds a new list instead of adding to the delivered one.
    ''' </summary>
    Public Sub ProccesPredefinedReasons(ByVal Bytes2Process() As Byte)
        Try
            Static alPreDefinedReasons As New ArrayList

            Dim tmpPreDedinedReason As New mdlStructureServer.PreDefinedReason
            tmpPreDedinedReason = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpPreDedinedReason.GetType)

            alPreDefinedReasons.Add(tmpPreDedinedReason)
            mdlCommon.g_objMDIMain.ShowActivity("Loading Parameter Data 2....")
            If tmpPreDedinedReason.PktCount = 0 Then
                mdlCommon.g_objMDIMain.AddReason(alPreDefinedReasons)
                mdlCommon.g_objMDIMain.ShowActivity("Parameter Data Loaded 2 ")
                alPreDefinedReasons.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Login-wise limit amounts are batched the same way. The list is handed to the main window's
    ''' LoginIDWiseLimit on the last packet and then cleared.
    ''' </summary>
    Public Sub ProccesLoginIDWiseLimitAmt(ByVal Bytes2Process() As Byte)
        Try
            Static alLoginWiseLimits As New ArrayList

            Dim tmploginid As New mdlStructureServer.LoginIdWiseLimitAmt
            tmploginid = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmploginid.GetType)

            alLoginWiseLimits.Add(tmploginid)
            mdlCommon.g_objMDIMain.ShowActivity("Loading Parameter Data 3....")
            If tmploginid.PktCount = 0 Then
                mdlCommon.g_objMDIMain.LoginIDWiseLimit(alLoginWiseLimits)
                mdlCommon.g_objMDIMain.ShowActivity("Parameter Data Loaded 3 ")
                alLoginWiseLimits.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each packet is decoded with the LoginIdWiseLimitAmt layout. The finished batch goes to
    ''' LimitClosedClientsList on the main window, after which the buffer is emptied.
    ''' </summary>
    Public Sub ProcessLimitClosedClientCodeList(ByVal Bytes2Process() As Byte)
        Try
            Static alLimitClosedClientCodeList As New ArrayList

            Dim tmploginid As New mdlStructureServer.LoginIdWiseLimitAmt
            tmploginid = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmploginid.GetType)

            alLimitClosedClientCodeList.Add(tmploginid)
            mdlCommon.g_objMDIMain.ShowActivity("Loading Parameter Data 4....")
            If tmploginid.PktCount = 0 Then
                mdlCommon.g_objMDIMain.LimitClosedClientsList(alLimitClosedClientCodeList)
                mdlCommon.g_objMDIMain.ShowActivity("Parameter Data Loaded 4 ")
                alLimitClosedClientCodeList.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each initial-limit packet refreshes the on-screen counter with its PktCount. On the last
    ''' packet the whole batch goes to g_objLimitReqs.AddInitialLimit, the shared limit store,
    ''' rather than to a form.
    ''' </summary>
    Public Sub ProcessInitLimit(ByVal Bytes2Process() As Byte)
        Try
            Static alInitialLimit As New ArrayList

            Dim tmpReq As New mdlStructureServer.InitLimits
            tmpReq = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpReq.GetType)

            alInitialLimit.Add(tmpReq)
            mdlCommon.g_objMDIMain.DisplayCounter(tmpReq.PktCount, " Initial Limit Data ")

            If tmpReq.PktCount = 0 Then
                mdlCommon.g_objMDIMain.DisplayCounter(tmpReq.PktCount, " Initial Limit Last Data ")
                mdlCommon.g_objLimitReqs.AddInitialLimit(alInitialLimit)
                mdlCommon.g_objMDIMain.ShowActivity("Initial Limit Data DATA Loaded ")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Day limits reach the same store through AddLimitReq as a whole list. The single-request
    ''' handlers below pass one ReqLimitData to that same method.
    ''' </summary>
    Public Sub ProcessDayLimit(ByVal Bytes2Process() As Byte)
        Try
            Static alAllDayLimits As New ArrayList

            Dim tmpReq As New mdlStructureServer.RequestedLimits
            tmpReq = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpReq.GetType)

            alAllDayLimits.Add(tmpReq)
            mdlCommon.g_objMDIMain.DisplayCounter(tmpReq.PktCount, " All Day Limit Data ")

            If tmpReq.PktCount = 0 Then
                mdlCommon.g_objMDIMain.DisplayCounter(tmpReq.PktCount, " All Day Limit Last Data ")
                mdlCommon.g_objLimitReqs.AddLimitReq(alAllDayLimits)
                mdlCommon.g_objMDIMain.ShowActivity("All Day Limit DATA Loaded ")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles one new limit request. It is stored in g_objLimitReqs, its cheque image is uploaded
    ''' if asked for, and then it is pushed to each limit window that is open.
    ''' </summary>
    Public Sub ProcessNewLimit(ByVal Bytes2Process() As Byte, Optional ByVal bSendChqImage As Boolean = False)
        Try
            Dim ReqLimitData As New mdlStructureServer.ReqLimitData
            ReqLimitData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, ReqLimitData.GetType)

            mdlCommon.g_objLimitReqs.AddLimitReq(ReqLimitData)

            ' The image is uploaded only when the caller asks and the request says an image was
            ' attached. It is read back from g_objLimitReqs by client code and client request id,
            ' then sent under the request's docket number.
            If bSendChqImage AndAlso ReqLimitData.isChqImageAdded Then
                SendChqImage(ReqLimitData.DocketNo, mdlCommon.g_objLimitReqs.GetChqImage(ReqLimitData.ClientCode, ReqLimitData.ClientReqID))
            End If

            ' Each window is called only if its global is set and the form is not disposed,
            ' because a closed form may still be referenced by its global.
            If mdlCommon.g_ofrmLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimit.IsDisposed Then
                mdlCommon.g_ofrmLimit.UpdateNewLimit(ReqLimitData)
            End If

            If mdlCommon.g_ofrmViewAllLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmViewAllLimit.IsDisposed Then
                mdlCommon.g_ofrmViewAllLimit.UpdateNewLimit(ReqLimitData)
            End If

            If mdlCommon.g_ofrmLimitHO IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimitHO.IsDisposed Then
                mdlCommon.g_ofrmLimitHO.UpdateNewLimit(ReqLimitData)
            End If

            If mdlCommon.g_ofrmTBGrid IsNot Nothing AndAlso Not mdlCommon.g_ofrmTBGrid.IsDisposed Then
                mdlCommon.g_ofrmTBGrid.UpdateNewLimit(ReqLimitData)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a head-office limit to the approved figures before storing it. For Addition, the
    ''' approved amount is the client's current maximum for the segment plus the requested amount;
    ''' for Reduce, it is the requested amount alone. Example for segment E: maximum 50000 and
    ''' request 20000 give AppLimit.M2MLimitCash 70000 under Addition and 20000 under Reduce.
    ''' </summary>
    Public Sub ProcessNewLimitByHO(ByVal Bytes2Process() As Byte, Optional ByVal bMcast As Boolean = False, Optional ByVal bSendChqImage As Boolean = False)
        Try
            Dim ReqLimitData As New mdlStructureServer.ReqLimitData
            ReqLimitData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, ReqLimitData.GetType)

            ' The segment code picks the field: E uses M2MLimitCash, C uses M2MlimitFno, and O
            ' uses FNOExposure and FNOOption. Any other code leaves AppLimit as received.
            If ReqLimitData.Segment = "E" Then
                If ReqLimitData.iAdHocLimit = enAdHocType.Addition Then
                    ReqLimitData.AppLimit.M2MLimitCash = CLng(mdlCommon.g_objLimitReqs.GetMaxM2MLimitCash(ReqLimitData.ClientCode)) + ReqLimitData.ReqLimit.M2MLimitCash
                ElseIf ReqLimitData.iAdHocLimit = enAdHocType.Reduce Then
                    ReqLimitData.AppLimit.M2MLimitCash = ReqLimitData.ReqLimit.M2MLimitCash

                End If

            ElseIf ReqLimitData.Segment = "C" Then

                If ReqLimitData.iAdHocLimit = enAdHocType.Addition Then
                    ReqLimitData.AppLimit.M2MlimitFno = CLng(mdlCommon.g_objLimitReqs.GetMaxM2MlimitFno(ReqLimitData.ClientCode)) + ReqLimitData.ReqLimit.M2MlimitFno
                ElseIf ReqLimitData.iAdHocLimit = enAdHocType.Reduce Then
                    ReqLimitData.AppLimit.M2MlimitFno = ReqLimitData.ReqLimit.M2MlimitFno

                End If
            Else
                If ReqLimitData.Segment = "O" Then


                    ' For O, Addition raises both exposure and option, each from its own maximum.
                    ' Reduce sets only FNOOption, so FNOExposure keeps the value from the packet.
                    If ReqLimitData.iAdHocLimit = enAdHocType.Addition Then
                        ReqLimitData.AppLimit.FNOExposure = CLng(mdlCommon.g_objLimitReqs.GetMaxFNOExposure(ReqLimitData.ClientCode)) + ReqLimitData.ReqLimit.FNOExposure
                    End If

                    If ReqLimitData.iAdHocLimit = enAdHocType.Addition Then
                        ReqLimitData.AppLimit.FNOOption = CLng(mdlCommon.g_objLimitReqs.GetMaxFNOOption(ReqLimitData.ClientCode)) + ReqLimitData.ReqLimit.FNOOption
                    ElseIf ReqLimitData.iAdHocLimit = enAdHocType.Reduce Then
                        ReqLimitData.AppLimit.FNOOption = ReqLimitData.ReqLimit.FNOOption

                    End If

                End If
            End If

            ' Stored after the adjustment above, so g_objLimitReqs holds the computed approval
            ' rather than the value as it arrived.
            mdlCommon.g_objLimitReqs.AddLimitReq(ReqLimitData)

            If bSendChqImage AndAlso ReqLimitData.isChqImageAdded Then
                SendChqImage(ReqLimitData.DocketNo, mdlCommon.g_objLimitReqs.GetChqImage(ReqLimitData.ClientCode, ReqLimitData.ClientReqID))
            End If

            ' A request approved directly by the admin clears the HO approval form, passing bMcast
            ' through. Requests without that flag instead change the requesting login's limit
            ' amount in the block below.
            If ReqLimitData.isDirectAppByadmin Then
                If mdlCommon.g_ofrmReqApproveByHo IsNot Nothing AndAlso Not mdlCommon.g_ofrmReqApproveByHo.IsDisposed Then
                    mdlCommon.g_ofrmReqApproveByHo.ClearFields(bMcast)
                End If
            End If

            ' The requesting login's amount changes by the requested, not the approved, figure of
            ' the matching segment: M2MLimitCash for E, M2MlimitFno for C, FNOOption for O.
            ' RequestedBy is trimmed before use.
            If Not ReqLimitData.isDirectAppByadmin Then
                ' This inner Try keeps a failure in the login-amount update from skipping the
                ' window refreshes that follow.
                Try
                    If ReqLimitData.Segment = "E" Then
                        mdlCommon.ChangeInLoginIdWiseLimitAmt(CLng(ReqLimitData.ReqLimit.M2MLimitCash), ReqLimitData.RequestedBy.Trim)
                    ElseIf ReqLimitData.Segment = "C" Then
                        mdlCommon.ChangeInLoginIdWiseLimitAmt(CLng(ReqLimitData.ReqLimit.M2MlimitFno), ReqLimitData.RequestedBy.Trim)
                    ElseIf ReqLimitData.Segment = "O" Then
                        mdlCommon.ChangeInLoginIdWiseLimitAmt(CLng(ReqLimitData.ReqLimit.FNOOption), ReqLimitData.RequestedBy.Trim)
                    End If
                    If mdlCommon.g_ofrmUserIDWiseLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmUserIDWiseLimit.IsDisposed = True Then
                        mdlCommon.g_ofrmUserIDWiseLimit.UpdateUserAmt(ReqLimitData.RequestedBy.Trim)
                    End If
                Catch ex As Exception
                    ErrorLog(ex)
                End Try
            End If
            ' The admin, view-all and individual-request windows use UpdateNewLimitByHo here,
            ' while the grid form keeps the plain UpdateNewLimit path.
            If mdlCommon.g_ofrmLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimit.IsDisposed Then
                mdlCommon.g_ofrmLimit.UpdateNewLimitByHo(ReqLimitData)

            End If

            If mdlCommon.g_ofrmViewAllLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmViewAllLimit.IsDisposed Then
                mdlCommon.g_ofrmViewAllLimit.UpdateNewLimitByHo(ReqLimitData)
            End If

            ' The grid form receives the request through both UpdateNewLimit and
            ' UpdateApprovalLimit2, in that order, each behind its own open-and-not-disposed
            ' check.
            If mdlCommon.g_ofrmTBGrid IsNot Nothing AndAlso Not mdlCommon.g_ofrmTBGrid.IsDisposed Then
                mdlCommon.g_ofrmTBGrid.UpdateNewLimit(ReqLimitData)
            End If


            If mdlCommon.g_ofrmTBGrid IsNot Nothing AndAlso Not mdlCommon.g_ofrmTBGrid.IsDisposed Then
                mdlCommon.g_ofrmTBGrid.UpdateApprovalLimit2(ReqLimitData)
            End If

            If mdlCommon.g_ofrmIndLimitReq IsNot Nothing AndAlso Not mdlCommon.g_ofrmIndLimitReq.IsDisposed Then
                mdlCommon.g_ofrmIndLimitReq.UpdateNewLimitByHo(ReqLimitData)
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Splits an image into ChequeImage packets of BytesToSend bytes and sends them in order with
    ''' message code AddChequeImage. The loop runs iTotalpkt + 1 times: full chunks first, then a
    ''' final packet holding the remainder with SendComplete True, which tells the receiver to
    ''' finish reassembly. Example with a chunk size of 1000 and a 2500-byte image: iTotalpkt is 2,
    ''' and the packets carry 1000, 1000 and 500 bytes. For an exact multiple, the last packet has
    ''' Length 0 and only signals completion. Returns True after sending; an empty image or an
    ''' exception leaves the Boolean default, False.
    ''' </summary>
    Private Function SendChqImage(ByVal iDocketNo As Integer, ByVal ChqBytes() As Byte) As Boolean
        Try
            If ChqBytes.Length > 0 Then
                Dim objChqImg As New mdlStructureServer.ChequeImage
                Dim iTotalpkt As Integer = ChqBytes.Length \ mdlStructureServer.ChequeImage.BytesToSend
                For iCount As Integer = 0 To iTotalpkt
                    objChqImg.DocketNo = iDocketNo
                    ' Each packet gets a new buffer of BytesToSend bytes, even the short last one.
                    ' ImageData is therefore always the same size, and Length tells the receiver
                    ' how many of its bytes are real.
                    ReDim objChqImg.ImageData(mdlStructureServer.ChequeImage.BytesToSend - 1)
                    If iCount < iTotalpkt Then
                        Array.Copy(ChqBytes, iCount * mdlStructureServer.ChequeImage.BytesToSend, objChqImg.ImageData, 0, mdlStructureServer.ChequeImage.BytesToSend)
                        objChqImg.Length = mdlStructureServer.ChequeImage.BytesToSend
                        objChqImg.SendComplete = False
                    Else
                        ' Mod gives the bytes left after the full chunks, and only that many are
                        ' copied from offset iCount × BytesToSend.
                        objChqImg.Length = ChqBytes.Length Mod mdlStructureServer.ChequeImage.BytesToSend
                        Array.Copy(ChqBytes, iCount * mdlStructureServer.ChequeImage.BytesToSend, objChqImg.ImageData, 0, objChqImg.Length)
                        objChqImg.SendComplete = True
                    End If
                    SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objChqImg), mdlStructureServer.MessageCodes.AddChequeImage)
                Next
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Bank-info packets accumulate until PktCount 0. The list then goes to the limit form's combo
    ''' and the buffer is cleared. The status text takes the client code from the first Data entry
    ''' of the packet.
    ''' </summary>
    Public Sub ProcessGetBankName(ByVal Bytes2Process() As Byte)
        Try
            Static alClientBankInfos As New ArrayList

            Dim ClientBankInfoRes As New mdlStructureServer.ClientBankInfoRes
            ClientBankInfoRes = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, ClientBankInfoRes.GetType)

            alClientBankInfos.Add(ClientBankInfoRes)
            mdlCommon.g_objMDIMain.ShowActivity("Loading Bank Data For" & ClientBankInfoRes.Data(0).ClientCode.ToString)
            If ClientBankInfoRes.PktCount = 0 Then
                g_ofrmLimit.AddBankToCmb(alClientBankInfos)
                alClientBankInfos.Clear()
                mdlCommon.g_objMDIMain.ShowActivity("Bank Data Loaded " & ClientBankInfoRes.Data(0).ClientCode.ToString)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies an approval status update. The approved amount for the packet's segment is first
    ''' copied to CurrentLimit. For Addition, the stored approval is then raised by the client's
    ''' current maximum from g_objLimitReqs. Example for segment C: a packet approval of 10000 and a
    ''' maximum of 40000 store 50000, while CurrentLimit stays 10000.
    ''' </summary>
    Public Sub ProcessUpdateStatusByHoResponse(ByVal bytes2Process() As Byte)
        Try
            Dim UpdateStatus As New mdlStructureServer.UpdateStatusHo
            UpdateStatus = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, UpdateStatus.GetType)

            ' CurrentLimit keeps the amount as received. The grid and individual-request windows
            ' get it next to the adjusted total. It stays 0 for a segment other than E, C or O.
            Dim CurrentLimit As Int64
            Dim iTotalHoLimit As Int64
            If UpdateStatus.Segment = "E" Then
                CurrentLimit = CLng(UpdateStatus.AppLimit.M2MLimitCash)
                If UpdateStatus.iAdHocLimit = enAdHocType.Addition Then
                    iTotalHoLimit = CLng(mdlCommon.g_objLimitReqs.GetMaxM2MLimitCash(UpdateStatus.ClientCode))
                    UpdateStatus.AppLimit.M2MLimitCash = iTotalHoLimit + UpdateStatus.AppLimit.M2MLimitCash
                ElseIf UpdateStatus.iAdHocLimit = enAdHocType.Reduce Then
                    UpdateStatus.AppLimit.M2MLimitCash = UpdateStatus.AppLimit.M2MLimitCash

                End If
            ElseIf UpdateStatus.Segment = "C" Then
                CurrentLimit = CLng(UpdateStatus.AppLimit.M2MlimitFno)
                If UpdateStatus.iAdHocLimit = enAdHocType.Addition Then
                    iTotalHoLimit = CLng(mdlCommon.g_objLimitReqs.GetMaxM2MlimitFno(UpdateStatus.ClientCode))
                    UpdateStatus.AppLimit.M2MlimitFno = iTotalHoLimit + UpdateStatus.AppLimit.M2MlimitFno
                ElseIf UpdateStatus.iAdHocLimit = enAdHocType.Reduce Then
                    UpdateStatus.AppLimit.M2MlimitFno = UpdateStatus.AppLimit.M2MlimitFno

                End If
            Else
                ' For O, only FNOOption is raised on Addition, using the FNOOption maximum.
                If UpdateStatus.Segment = "O" Then
                    CurrentLimit = CLng(UpdateStatus.AppLimit.FNOOption)
                    If UpdateStatus.iAdHocLimit = enAdHocType.Addition Then
                        Dim iMaxExposure As Int64 = CLng(mdlCommon.g_objLimitReqs.GetMaxFNOOption(UpdateStatus.ClientCode))
                        UpdateStatus.AppLimit.FNOOption = iMaxExposure + UpdateStatus.AppLimit.FNOOption
                    ElseIf UpdateStatus.iAdHocLimit = enAdHocType.Reduce Then
                        UpdateStatus.AppLimit.FNOOption = UpdateStatus.AppLimit.FNOOption
                        UpdateStatus.AppLimit.FNOExposure = UpdateStatus.AppLimit.FNOExposure
                    End If
                End If

            End If

            ' The adjusted status goes to the store and then to each open window. The admin and
            ' view-all windows use UpdateLimit, the HO form uses UpdateApprovalLimit, and the grid
            ' and individual windows also receive CurrentLimit.
            mdlCommon.g_objLimitReqs.UpdateApprovedReq(UpdateStatus)
            'updating admin window
            If mdlCommon.g_ofrmLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimit.IsDisposed Then
                mdlCommon.g_ofrmLimit.UpdateLimit(UpdateStatus)

            End If

            'updating view all limit request window
            If mdlCommon.g_ofrmViewAllLimit IsNot Nothing AndAlso Not mdlCommon.g_ofrmViewAllLimit.IsDisposed Then
                mdlCommon.g_ofrmViewAllLimit.UpdateLimit(UpdateStatus)
            End If
            If mdlCommon.g_ofrmLimitHO IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimitHO.IsDisposed Then
                mdlCommon.g_ofrmLimitHO.UpdateApprovalLimit(UpdateStatus)
            End If

            If mdlCommon.g_ofrmTBGrid IsNot Nothing AndAlso Not mdlCommon.g_ofrmTBGrid.IsDisposed Then
                mdlCommon.g_ofrmTBGrid.UpdateApprovalLimit(UpdateStatus, CurrentLimit)
            End If

            'updating individual limit request window
            If mdlCommon.g_ofrmIndLimitReq IsNot Nothing AndAlso Not mdlCommon.g_ofrmIndLimitReq.IsDisposed Then
                mdlCommon.g_ofrmIndLimitReq.UpdateApprovalLimit(UpdateStatus, CurrentLimit)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a cheque image from its chunks. Chunks without SendComplete are appended to the
    ''' entry for their docket number. The chunk with SendComplete is joined to that entry, the
    ''' result is cut to the stored length plus the final chunk's Length, and the entry is removed.
    ''' The image is then stored in g_objLimitReqs and shown. Example: 2000 bytes stored and a final
    ''' Length of 500 give a 2500-byte image.
    ''' </summary>
    Public Sub ProcessViewChqImageResponse(ByVal bytes2Process() As Byte)
        Try
            Dim objChqImg As New mdlStructureServer.ChequeImage
            objChqImg = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, objChqImg.GetType())

            If objChqImg.SendComplete = True Then
                Dim arrChqImg() As Byte
                'check if cheque already there
                SyncLock (m_htChqImage)
                    If m_htChqImage.Contains(objChqImg.DocketNo) Then
                        arrChqImg = LimitStructure.mdlCommon.AddUp(m_htChqImage(objChqImg.DocketNo), objChqImg.ImageData)
                        ' ReDim Preserve drops the unused tail of the fixed-size final ImageData.
                        ' The stored length is read from the table, which at this point still
                        ' holds the array from before the join.
                        ReDim Preserve arrChqImg(CType(m_htChqImage(objChqImg.DocketNo), Byte()).Length + objChqImg.Length - 1)
                        ' Removing the entry lets a later transfer for the same docket number
                        ' start from nothing.
                        m_htChqImage.Remove(objChqImg.DocketNo)
                    Else
                        arrChqImg = objChqImg.ImageData
                    End If
                End SyncLock

                'add cheque image into collection with respective docket number

                g_objLimitReqs.AddChequeImage(objChqImg.DocketNo, arrChqImg)

                'fill respective chq image into chqimage control

                mdlCommon.g_objMDIMain.DispChqImg(arrChqImg)
                mdlCommon.g_objMDIMain.ShowActivity("Cheque Image Displayed")
            Else
                SyncLock (m_htChqImage)
                    If m_htChqImage.Contains(objChqImg.DocketNo) Then
                        ' A middle chunk is appended to the bytes already held for its docket. The
                        ' first chunk for a docket creates the entry.
                        m_htChqImage(objChqImg.DocketNo) = LimitStructure.mdlCommon.AddUp(m_htChqImage(objChqImg.DocketNo), objChqImg.ImageData)
                    Else
                        m_htChqImage.Add(objChqImg.DocketNo, objChqImg.ImageData)
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only DocketNo is read from the packet, which is decoded with the ViewChqImageReq layout. The
    ''' limit form then cancels the pending request with that docket number.
    ''' </summary>
    Public Sub ProcessCancelAddLimiReq(ByVal bytes2Process() As Byte)
        Try
            Dim ViewChqImgReq As New mdlStructureServer.ViewChqImageReq
            ViewChqImgReq = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, ViewChqImgReq.GetType)
            mdlCommon.g_ofrmLimit.CancelNewLimitReq(ViewChqImgReq.DocketNo)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessStatusDetailsResponse(ByVal bytes2Process() As Byte)
        Try
            Static alStatusDetails As New ArrayList
            Dim LimitStatus As New mdlStructureServer.LimitApprovalStatus
            LimitStatus = LimitStructure.mdlCommon.Bytes2Struct(bytes2Process, LimitStatus.GetType)
            alStatusDetails.Add(LimitStatus)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The server's message text, trimmed, is passed to the main window's PerformShutDown.
    ''' </summary>
    Public Sub ProcessPerformShutdownResponse(ByVal bytesRecd() As Byte)
        Try
            Dim stMsg As New mdlStructureServer.stMessageAll
            stMsg = LimitStructure.mdlCommon.Bytes2Struct(bytesRecd, stMsg.GetType)
            mdlCommon.g_objMDIMain.PerformShutDown(stMsg.Msg.Trim)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the server's names, colours, file names with checksums, and allowed segments into
    ''' gblParam, then writes gblParam to disk.
    ''' </summary>
    Public Sub ProcessServerConfig(ByVal BytesRecd() As Byte)
        Try
            Dim ServerConfig As New mdlStructureServer.ServerConfig
            ServerConfig = LimitStructure.mdlCommon.Bytes2Struct(BytesRecd, ServerConfig.GetType)

            mdlClientCommon.gblParam.Name = ServerConfig.Name
            mdlClientCommon.gblParam.ShortName = ServerConfig.ShortName
            mdlClientCommon.gblParam.MB = ServerConfig.MB
            mdlClientCommon.gblParam.IB = ServerConfig.IB

            mdlClientCommon.gblParam.MW_TBBkClr = ServerConfig.MW_TBBkClr

            mdlClientCommon.gblParam.MW_EdColClr = ServerConfig.MW_EdColClr

            mdlClientCommon.gblParam.LBFileName = ServerConfig.LBFileName
            mdlClientCommon.gblParam.LBChkSum = ServerConfig.LBChkSum

            mdlClientCommon.gblParam.LSFileName = ServerConfig.LSFileName
            mdlClientCommon.gblParam.LSChkSum = ServerConfig.LSChkSum

            mdlClientCommon.gblParam.SegAllwd = ServerConfig.SegAllwd

            mdlClientCommon.gblParam.xtbBkClr = ServerConfig.xtbBkClr
            mdlClientCommon.gblParam.xtbDisClr = ServerConfig.xtbDisClr
            mdlClientCommon.gblParam.xtbGFClr = ServerConfig.xtbGFClr
            mdlClientCommon.gblParam.xtbLkdClr = ServerConfig.xtbLkdClr
            mdlClientCommon.gblParam.xtbMFClr = ServerConfig.xtbMFClr

            mdlClientCommon.gblParam.MDIBkClr = ServerConfig.MDIBkClr
            mdlClientCommon.gblParam.FrmBkClr = ServerConfig.FrmBkClr
            mdlClientCommon.gblParam.BtnBkClr = ServerConfig.BtnBkClr
            mdlClientCommon.gblParam.CmbBkClr = ServerConfig.CmbBkClr
            mdlClientCommon.gblParam.GrpBkClr = ServerConfig.GrpBkClr

            ' gblParam is wrapped in a one-item list and serialized to ColorDef.dat in the
            ' application's startup folder.
            Dim alInput As New ArrayList
            alInput.Add(mdlClientCommon.gblParam)

            Dim objFile As New ClassLibrary.clsFileIO
            objFile.Serialize2File(alInput, Application.StartupPath & "\ColorDef.dat")

            ' When this response came over a pre-login connection, the flag is cleared first and
            ' the client disconnects and reruns AppStartup. Because the flag is now False, a later
            ' config response does not repeat the restart.
            If gblVar.PreLoginConnect Then
                gblVar.PreLoginConnect = False
                g_objclient.Disconnect("Unknown Reason")
                AppStartup()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the large logo from numbered chunks, then stores it in gblParam.LogoBig and writes
    ''' it to BrokerLogo.jpg in the startup folder.
    ''' </summary>
    Public Sub ProcessLogoBig(ByVal BytesRecd() As Byte)
        Try
            Dim TMPLogoFile As New mdlStructureServer.LogoFile
            TMPLogoFile = LimitStructure.mdlCommon.Bytes2Struct(BytesRecd, TMPLogoFile.GetType)

            ' A SortedList keyed by SeqNo keeps the chunks in sequence order whatever order they
            ' arrive in. A repeated SeqNo makes Add throw, and that packet is only logged.
            Static alLogoBig As New SortedList
            alLogoBig.Add(TMPLogoFile.SeqNo, TMPLogoFile.Bytes)

            If TMPLogoFile.SendComp = True Then
                ' The target array is sized from FileSize. Math.Min stops the last chunk from
                ' copying past the end. Example: FileSize 2500 with 1000-byte chunks copies 1000,
                ' 1000 and then min(1000, 500) = 500 bytes.
                Dim bytes(TMPLogoFile.FileSize - 1) As Byte
                Dim ibytecounter As Integer = 0
                For Each dct As DictionaryEntry In alLogoBig
                    Dim AllDayLimitByte() As Byte = CType(dct.Value, Byte())
                    Array.Copy(AllDayLimitByte, 0, bytes, ibytecounter, Math.Min(AllDayLimitByte.Length, TMPLogoFile.FileSize - ibytecounter))
                    ibytecounter = ibytecounter + AllDayLimitByte.Length
                Next

                mdlClientCommon.gblParam.LogoBig = bytes
                Dim objclsFileIO As New ClassLibrary.clsFileIO()
                objclsFileIO.Write2Bin(Application.StartupPath & "\BrokerLogo.jpg", bytes, True)
                objclsFileIO = Nothing
                ' Clearing the list lets the next logo transfer start with no old chunks.
                alLogoBig.Clear()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the small logo the same way as the large one, writing BrokerLogoSmall.jpg and
    ''' gblParam.LogoSmall.
    ''' </summary>
    Public Sub ProcessLogoSmall(ByVal BytesRecd() As Byte)
        Try
            Dim TMPLogoFile As New mdlStructureServer.LogoFile
            TMPLogoFile = LimitStructure.mdlCommon.Bytes2Struct(BytesRecd, TMPLogoFile.GetType)

            Static alLogoSmall As New SortedList
            alLogoSmall.Add(TMPLogoFile.SeqNo, TMPLogoFile.Bytes)

            If TMPLogoFile.SendComp = True Then
                Dim bytes(TMPLogoFile.FileSize - 1) As Byte
                Dim ibytecounter As Integer = 0
                For Each dct As DictionaryEntry In alLogoSmall
                    Dim AllDayLimitByte() As Byte = CType(dct.Value, Byte())
                    Array.Copy(AllDayLimitByte, 0, bytes, ibytecounter, Math.Min(AllDayLimitByte.Length, TMPLogoFile.FileSize - ibytecounter))
                    ibytecounter = ibytecounter + AllDayLimitByte.Length
                Next

                mdlClientCommon.gblParam.LogoSmall = bytes
                Dim objclsFileIO As New ClassLibrary.clsFileIO()
                objclsFileIO.Write2Bin(Application.StartupPath & "\BrokerLogoSmall.jpg", bytes, True)
                objclsFileIO = Nothing
                alLogoSmall.Clear()

                ' The main window is told to refresh only after both gblParam.LogoSmall and the
                ' file hold the new image.
                g_objMDIMain.UpdLogoSmall()
            End If
            'Calling MDIMain to update Member variable 

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Limit-update log records are shown as a running counter on the log form. The grid is filled
    ''' once the packet with PktCount 0 arrives, and the buffer is then cleared.
    ''' </summary>
    Public Sub ProcessLimitUpdationLog(ByVal Bytes2Process() As Byte)
        Try
            Static alLimitUpdationLog As New ArrayList

            Dim tmpLoginIDWiseLimitAmtLog As New mdlStructureServer.LoginIdWiseLimitAmtLog
            tmpLoginIDWiseLimitAmtLog = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpLoginIDWiseLimitAmtLog.GetType)

            alLimitUpdationLog.Add(tmpLoginIDWiseLimitAmtLog)
            mdlCommon.g_ofrmLimitUpdationLog.DisplayCounter(tmpLoginIDWiseLimitAmtLog.PktCount)
            If tmpLoginIDWiseLimitAmtLog.PktCount = 0 Then
                mdlCommon.g_ofrmLimitUpdationLog.DisplayCounter(tmpLoginIDWiseLimitAmtLog.PktCount)
                mdlCommon.g_ofrmLimitUpdationLog.PopulateGrid(alLimitUpdationLog)
                mdlCommon.g_objMDIMain.ShowActivity("Limit Amount Updation Log Loaded")
                alLimitUpdationLog.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mapped branch IP records are batched for the mapped-IP form, with the counter updated on
    ''' every packet and the grid filled on the last one.
    ''' </summary>
    Public Sub ProcessGETMappedBrIPLIST(ByVal Bytes2Process() As Byte)
        Try
            Static alMappedIplist As New ArrayList

            Dim tmpMappedIPLIST As New mdlStructureServer.MappedBrIPLIST

            tmpMappedIPLIST = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpMappedIPLIST.GetType)

            alMappedIplist.Add(tmpMappedIPLIST)
            mdlCommon.g_ofrmMappedIPList.DisplayCounter(tmpMappedIPLIST.PktCount)
            If tmpMappedIPLIST.PktCount = 0 Then
                mdlCommon.g_ofrmMappedIPList.DisplayCounter(tmpMappedIPLIST.PktCount)
                mdlCommon.g_ofrmMappedIPList.PopulateGrid(alMappedIplist)
                mdlCommon.g_objMDIMain.ShowActivity("Mapped IP Addresses Details Loaded ")
                alMappedIplist.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each packet is decoded with the MappedBrIPLIST layout, and the finished batch fills the grid
    ''' of the duplicate-mapping details form.
    ''' </summary>
    Public Sub ProcessClientCodeManagerMismatch(ByVal Bytes2Process() As Byte)
        Try
            Static alClientCodeManagerMismatch As New ArrayList

            Dim tmpMappedIPLIST As New mdlStructureServer.MappedBrIPLIST
            tmpMappedIPLIST = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpMappedIPLIST.GetType)

            alClientCodeManagerMismatch.Add(tmpMappedIPLIST)
            mdlCommon.g_ofrmDuplicateMappedIPDetails.DisplayCounter(tmpMappedIPLIST.PktCount)
            If tmpMappedIPLIST.PktCount = 0 Then
                mdlCommon.g_ofrmDuplicateMappedIPDetails.DisplayCounter(tmpMappedIPLIST.PktCount)
                mdlCommon.g_ofrmDuplicateMappedIPDetails.PopulateGrid(alClientCodeManagerMismatch)
                mdlCommon.g_objMDIMain.ShowActivity("ClientCode Manager Mismatch Data")
                alClientCodeManagerMismatch.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' History dates go into g_alHistoryDate, a list held outside this module, rather than a Static
    ''' local. Both history forms, the plain one and the BP one, receive the counter and, on the
    ''' last packet, the same list of dates.
    ''' </summary>
    Public Sub ProcessGetHistoryDate(ByVal Bytes2Process() As Byte)
        Try

            Dim HistoryDate As New mdlStructureServer.LoginIdWiseLimitAmtLog
            HistoryDate = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, HistoryDate.GetType)
            g_alHistoryDate.Add(HistoryDate)

            If mdlCommon.g_ofrmLimitHistory IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimitHistory.IsDisposed Then
                mdlCommon.g_ofrmLimitHistory.DisplayCounter(HistoryDate.PktCount)
            End If
            If mdlCommon.g_ofrmLimitHistoryBP IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimitHistoryBP.IsDisposed Then
                mdlCommon.g_ofrmLimitHistoryBP.DisplayCounter(HistoryDate.PktCount)
            End If

            If HistoryDate.PktCount = 0 Then
                'populate date in history window's datediff
                If mdlCommon.g_ofrmLimitHistory IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimitHistory.IsDisposed Then
                    mdlCommon.g_ofrmLimitHistory.AddDatesToCmb(g_alHistoryDate)
                End If

                If mdlCommon.g_ofrmLimitHistoryBP IsNot Nothing AndAlso Not mdlCommon.g_ofrmLimitHistoryBP.IsDisposed Then
                    mdlCommon.g_ofrmLimitHistoryBP.AddDatesToCmb(g_alHistoryDate)
                End If

                mdlCommon.g_objMDIMain.ShowActivity("Limit History Dates Loaded")

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' History rows for the plain history form are batched and handed to its Populategrid on the
    ''' last packet.
    ''' </summary>
    Public Sub ProcessGetHistoryData(ByVal Bytes2Process() As Byte)
        Try
            Static alHistoryData As New ArrayList

            Dim tmpHistory As New mdlStructureServer.HistoryLimit
            tmpHistory = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpHistory.GetType)

            alHistoryData.Add(tmpHistory)
            mdlCommon.g_ofrmLimitHistory.DisplayCounter(tmpHistory.PktCount)
            If tmpHistory.PktCount = 0 Then
                mdlCommon.g_ofrmLimitHistory.DisplayCounter(tmpHistory.PktCount)
                mdlCommon.g_ofrmLimitHistory.Populategrid(alHistoryData)
                mdlCommon.g_objMDIMain.ShowActivity("Limit History Data Loaded")
                alHistoryData.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like ProcessGetHistoryData but for the BP history form, with its own Static buffer, so
    ''' the two batches never mix.
    ''' </summary>
    Public Sub ProcessGetHistoryDataBP(ByVal Bytes2Process() As Byte)
        Try
            Static alHistoryDataBP As New ArrayList

            Dim tmpHistory As New mdlStructureServer.HistoryLimit
            tmpHistory = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpHistory.GetType)

            alHistoryDataBP.Add(tmpHistory)
            mdlCommon.g_ofrmLimitHistoryBP.DisplayCounter(tmpHistory.PktCount)
            If tmpHistory.PktCount = 0 Then
                mdlCommon.g_ofrmLimitHistoryBP.Populategrid(alHistoryDataBP)
                mdlCommon.g_objMDIMain.ShowActivity("Limit History Data Loaded")
                alHistoryDataBP.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Client codes for a chosen history date fill the plain history form's client combo once the
    ''' batch completes.
    ''' </summary>
    Public Sub ProcessGetLimitHistoryDateWiseClientCode(ByVal Bytes2Process() As Byte)
        Try
            Static alLimitHistoryDateWiseClientCode As New ArrayList

            Dim HistoryLimit As New mdlStructureServer.HistoryLimit
            HistoryLimit = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, HistoryLimit.GetType)

            alLimitHistoryDateWiseClientCode.Add(HistoryLimit)
            mdlCommon.g_ofrmLimitHistory.DisplayCounter(HistoryLimit.PktCount)

            If HistoryLimit.PktCount = 0 Then
                mdlCommon.g_ofrmLimitHistory.AddClientCodeToCmb(alLimitHistoryDateWiseClientCode)
                mdlCommon.g_objMDIMain.ShowActivity("Limit History Client Codes Data Loaded")
                alLimitHistoryDateWiseClientCode.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the handler above but for the BP history form, keeping a separate buffer.
    ''' </summary>
    Public Sub ProcessGetLimitHistoryDateWiseClientCodeBP(ByVal Bytes2Process() As Byte)
        Try
            Static alLimitHistoryDateWiseClientCodeBP As New ArrayList

            Dim HistoryLimit As New mdlStructureServer.HistoryLimit
            HistoryLimit = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, HistoryLimit.GetType)

            alLimitHistoryDateWiseClientCodeBP.Add(HistoryLimit)
            mdlCommon.g_ofrmLimitHistoryBP.DisplayCounter(HistoryLimit.PktCount)

            If HistoryLimit.PktCount = 0 Then
                mdlCommon.g_ofrmLimitHistoryBP.AddClientCodeToCmb(alLimitHistoryDateWiseClientCodeBP)
                mdlCommon.g_objMDIMain.ShowActivity("Limit History Client Codes Data Loaded")
                alLimitHistoryDateWiseClientCodeBP.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hierarchy entity packets go to the first report form that is set, checked in this order:
    ''' Sales MIS, exchange-wise, then RM performance. Only that form gets the counter and the final
    ''' list. If none is set, packets are still buffered and then cleared.
    ''' </summary>
    Public Sub ProcessEntityIDs(ByVal Bytes2Process() As Byte)
        Try
            Static arlHeirarchyDatas As New ArrayList

            Dim tmpHeirarchyData As New mdlStructureSalesMis.HeirarchyDataRes
            tmpHeirarchyData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpHeirarchyData.GetType)

            arlHeirarchyDatas.Add(tmpHeirarchyData)
            If Not mdlCommon.g_ofrmSalesMisReport Is Nothing Then
                mdlCommon.g_ofrmSalesMisReport.DisplayCounter(tmpHeirarchyData.PktCount)
                If tmpHeirarchyData.PktCount = 0 Then
                    mdlCommon.g_ofrmSalesMisReport.DisplayCounter(tmpHeirarchyData.PktCount)
                    If mdlCommon.g_ofrmSalesMisReport IsNot Nothing AndAlso Not mdlCommon.g_ofrmSalesMisReport.IsDisposed Then
                        mdlCommon.g_ofrmSalesMisReport.PopulateEntityID(arlHeirarchyDatas)
                    End If
                End If
            Else
                If Not mdlCommon.g_ofrmExchWiseBaseReport Is Nothing Then
                    mdlCommon.g_ofrmExchWiseBaseReport.DisplayCounter(tmpHeirarchyData.PktCount)
                    If tmpHeirarchyData.PktCount = 0 Then
                        mdlCommon.g_ofrmExchWiseBaseReport.DisplayCounter(tmpHeirarchyData.PktCount)
                        If mdlCommon.g_ofrmExchWiseBaseReport IsNot Nothing AndAlso Not mdlCommon.g_ofrmExchWiseBaseReport.IsDisposed Then
                            mdlCommon.g_ofrmExchWiseBaseReport.PopulateEntityID(arlHeirarchyDatas)
                        End If
                    End If
                Else
                    If Not mdlCommon.g_ofrmRMPerf Is Nothing Then
                        mdlCommon.g_ofrmRMPerf.DisplayCounter(tmpHeirarchyData.PktCount)
                        If tmpHeirarchyData.PktCount = 0 Then
                            mdlCommon.g_ofrmRMPerf.DisplayCounter(tmpHeirarchyData.PktCount)
                            If mdlCommon.g_ofrmRMPerf IsNot Nothing AndAlso Not mdlCommon.g_ofrmRMPerf.IsDisposed Then
                                mdlCommon.g_ofrmRMPerf.PopulateEntityID(arlHeirarchyDatas)
                            End If
                        End If

                    End If
                End If
            End If
            ' The batch is cleared at its last packet, so the next request starts with an empty list.
            If tmpHeirarchyData.PktCount = 0 Then arlHeirarchyDatas.Clear()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exchange packets show no counter. The final list fills the exchange-wise report's exchange
    ''' combo only if that form is open, and the buffer is cleared either way.
    ''' </summary>
    Public Sub ProcessExchangeData(ByVal Bytes2Process() As Byte)
        Try
            Static alGetExchangeData As New ArrayList
            Dim tmpGetExchange As New mdlStructureSalesMis.GetExchange
            tmpGetExchange = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpGetExchange.GetType)

            alGetExchangeData.Add(tmpGetExchange)
            If tmpGetExchange.PktCount = 0 Then
                If mdlCommon.g_ofrmExchWiseBaseReport IsNot Nothing AndAlso Not mdlCommon.g_ofrmExchWiseBaseReport.IsDisposed Then
                    mdlCommon.g_ofrmExchWiseBaseReport.PopulateExchCmb(alGetExchangeData)
                End If
                alGetExchangeData.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Brokerage grid rows for the Sales MIS report are batched, and its grid is filled on the last
    ''' packet if the form is open.
    ''' </summary>
    Public Sub ProcessBrokGridData(ByVal Bytes2Process() As Byte)
        Try
            Static alBrokerGrid As New ArrayList
            Dim tmpBrokerageData As New mdlStructureSalesMis.BrokGridData
            tmpBrokerageData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpBrokerageData.GetType)

            alBrokerGrid.Add(tmpBrokerageData)
            mdlCommon.g_ofrmSalesMisReport.DisplayCounter(tmpBrokerageData.PktCount)
            If tmpBrokerageData.PktCount = 0 Then
                mdlCommon.g_ofrmSalesMisReport.DisplayCounter(tmpBrokerageData.PktCount)
                If mdlCommon.g_ofrmSalesMisReport IsNot Nothing AndAlso Not mdlCommon.g_ofrmSalesMisReport.IsDisposed Then
                    mdlCommon.g_ofrmSalesMisReport.Populategrid(alBrokerGrid)
                End If

                alBrokerGrid.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The exchange-wise report receives its rows through PopulategridExchWise, from a buffer
    ''' separate from the Sales MIS one.
    ''' </summary>
    Public Sub ProcessBrokGridExchWiseData(ByVal Bytes2Process() As Byte)
        Try
            Static alBrokerExchWiseGrid As New ArrayList
            Dim tmpBrokerageData As New mdlStructureSalesMis.BrokGridData
            tmpBrokerageData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpBrokerageData.GetType)

            alBrokerExchWiseGrid.Add(tmpBrokerageData)
            mdlCommon.g_ofrmExchWiseBaseReport.DisplayCounter(tmpBrokerageData.PktCount)
            If tmpBrokerageData.PktCount = 0 Then
                mdlCommon.g_ofrmExchWiseBaseReport.DisplayCounter(tmpBrokerageData.PktCount)
                If mdlCommon.g_ofrmExchWiseBaseReport IsNot Nothing AndAlso Not mdlCommon.g_ofrmExchWiseBaseReport.IsDisposed Then
                    mdlCommon.g_ofrmExchWiseBaseReport.PopulategridExchWise(alBrokerExchWiseGrid)
                End If
                alBrokerExchWiseGrid.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Designation master entries fill the entity-wise revenue tracker's combo once the batch ends.
    ''' </summary>
    Public Sub ProcessDesigNationMaster(ByVal Bytes2Process() As Byte)
        Try
            Static alDegignationMaster As New ArrayList
            Dim tmpGetDesig As New mdlStructureSalesMis.DesigNationMaster
            tmpGetDesig = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpGetDesig.GetType)

            alDegignationMaster.Add(tmpGetDesig)
            mdlCommon.g_ofrmEntityWiseRevenueTracker.DisplayCounter(tmpGetDesig.PktCount)
            If tmpGetDesig.PktCount = 0 Then
                mdlCommon.g_ofrmEntityWiseRevenueTracker.DisplayCounter(tmpGetDesig.PktCount)
                If mdlCommon.g_ofrmEntityWiseRevenueTracker IsNot Nothing AndAlso Not mdlCommon.g_ofrmEntityWiseRevenueTracker.IsDisposed Then
                    mdlCommon.g_ofrmEntityWiseRevenueTracker.PopulateCmb(alDegignationMaster)
                End If

                alDegignationMaster.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Entity-wise brokerage rows fill the entity-wise revenue tracker's grid, separate from the
    ''' designation combo above.
    ''' </summary>
    Public Sub ProcessBrokGridDataEntityWise(ByVal Bytes2Process() As Byte)
        Try
            Static alBrokerWiseGrid As New ArrayList
            Dim tmpBrokerageData As New mdlStructureSalesMis.BrokGridData
            tmpBrokerageData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpBrokerageData.GetType)
            alBrokerWiseGrid.Add(tmpBrokerageData)
            mdlCommon.g_ofrmEntityWiseRevenueTracker.DisplayCounter(tmpBrokerageData.PktCount)
            If tmpBrokerageData.PktCount = 0 Then
                mdlCommon.g_ofrmEntityWiseRevenueTracker.DisplayCounter(tmpBrokerageData.PktCount)
                If mdlCommon.g_ofrmEntityWiseRevenueTracker IsNot Nothing AndAlso Not mdlCommon.g_ofrmEntityWiseRevenueTracker.IsDisposed Then
                    mdlCommon.g_ofrmEntityWiseRevenueTracker.Populategrid(alBrokerWiseGrid)
                End If

                alBrokerWiseGrid.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RM performance rows share the BrokGridData layout and fill the RM performance form's grid.
    ''' </summary>
    Public Sub ProcessRMPerf(ByVal Bytes2Process() As Byte)
        Try
            Static alRMPerfGrid As New ArrayList
            Dim tmpRMPerfData As New mdlStructureSalesMis.BrokGridData
            tmpRMPerfData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpRMPerfData.GetType)

            alRMPerfGrid.Add(tmpRMPerfData)
            mdlCommon.g_ofrmRMPerf.DisplayCounter(tmpRMPerfData.PktCount)
            If tmpRMPerfData.PktCount = 0 Then
                mdlCommon.g_ofrmRMPerf.DisplayCounter(tmpRMPerfData.PktCount)
                If mdlCommon.g_ofrmRMPerf IsNot Nothing AndAlso Not mdlCommon.g_ofrmRMPerf.IsDisposed Then
                    mdlCommon.g_ofrmRMPerf.Populategrid(alRMPerfGrid)
                End If

                alRMPerfGrid.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Date-wise brokerage rows fill the date-wise revenue tracker through PopulategridDateWise,
    ''' and the buffer is cleared for the next request.
    ''' </summary>
    Public Sub ProcessBrokGridDataDateWise(ByVal Bytes2Process() As Byte)
        Try
            Static alBrokerDateWiseGrid As New ArrayList
            Dim tmpBrokerageData As New mdlStructureSalesMis.BrokGridData
            tmpBrokerageData = LimitStructure.mdlCommon.Bytes2Struct(Bytes2Process, tmpBrokerageData.GetType)

            alBrokerDateWiseGrid.Add(tmpBrokerageData)
            mdlCommon.g_ofrmDateWiseRevenueTracker.DisplayCounter(tmpBrokerageData.PktCount)
            If tmpBrokerageData.PktCount = 0 Then
                mdlCommon.g_ofrmDateWiseRevenueTracker.DisplayCounter(tmpBrokerageData.PktCount)
                If mdlCommon.g_ofrmDateWiseRevenueTracker IsNot Nothing AndAlso Not mdlCommon.g_ofrmDateWiseRevenueTracker.IsDisposed Then
                    mdlCommon.g_ofrmDateWiseRevenueTracker.PopulategridDateWise(alBrokerDateWiseGrid)
                End If

                alBrokerDateWiseGrid.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
