' Lets a branch user raise limit requests for one client in one segment (equity "E", commodity "C"
' or options "O") and shows that client's existing requests in the cfgParams grid. A Calculate
' routine chosen by g_ClientType fills several fields from g_objLimitReqs: m_iMaxlimitAmt,
' m_iDeposit, m_iMaxFNOExpo and, for BPT, m_Margin. It also fills the margin and deposit labels.
' The matching btnSave routine reads those fields and labels, decides between direct update and
' SendTOHo, and stores the request in g_objLimitReqs before posting it to the server. Any chosen
' cheque image waits as bytes in xtbFilePath.Tag until save. Public methods that may be called off
' the UI thread re-enter themselves through Invoke before touching the grid or controls.
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlCommon

Imports ClassLibrary.mdlCommon
Imports GridSettings
Imports C1.Win.C1FlexGrid

Partial Public Class frmLimitStation

#Region "user Defined variable"
    ''' <summary>
    ''' Only the values 3 and 7 are matched, by GetXtbNames, which stores each as its member name;
    ''' no other member is read in this form.
    ''' </summary>
    Private Enum extb As Short
        xtbCashBuy = 1
        xtbCashSell = 2
        xtbM2M = 3
        xtbFnoExposure = 4
        xtbFnoOption = 5
        xtbMargin = 6
        xtbLimitAmount = 7

    End Enum
#End Region

#Region "User Defined Variable"
    Private m_ReportType As mdlCommon.eViewReportType
    Private m_sTitle As String
    Private iTotalFields As Integer
    Private iFlag As Integer
    Private iCurrCol As Integer
    Private m_reqtype As Integer
    Private m_totalLimit As Int64
    ''' <summary>
    ''' Each variable in this Dim gets its own New ArrayList, so all three start empty and separate.
    ''' frmLimitStation_Load replaces them from the g_alxtb entries "F", "C" and "O", and
    ''' AfterFormload shows radio buttons according to their counts.
    ''' </summary>
    Private m_alstrCash, m_alstrfno, m_alstrOpt As New ArrayList
    ''' <summary>
    ''' Rounded existing maximum limit for the selected client and segment, written by the Calculate
    ''' routines. The save routines add it to the typed amount, and after a successful send it is
    ''' compared with m_iDeposit.
    ''' </summary>
    Private m_iMaxlimitAmt As Int64
    ''' <summary>
    ''' Assigned only in Display, for the "E" and "O" segments. Every save routine sends it as
    ''' MarginCash for an options request, so it holds whatever the last Display call left.
    ''' </summary>
    Private m_Margin As Int64
    ''' <summary>
    ''' Rounded deposit for the selected client and segment. It is shown as the morning limit, and
    ''' after a successful send it may be copied into lblMarginAmt.
    ''' </summary>
    Private m_iDeposit As Int64
    ''' <summary>
    ''' Rounded maximum F&amp;O exposure, refreshed for equity and options. For BPT it is added into
    ''' the equity margin total and passed to Display.
    ''' </summary>
    Private m_iMaxFNOExpo As Int64
    Private m_iMaxCashBuy As Int64
    Private m_iMarginFNO As Int64

#End Region

#Region "User Defined Property"
    Public Property ReportView() As mdlCommon.eViewReportType
        Get
            Return m_ReportType
        End Get
        Set(ByVal value As mdlCommon.eViewReportType)
            m_ReportType = value
        End Set
    End Property

    ''' <summary>
    ''' The setter also writes Me.Text, so the window caption always follows Title.
    ''' </summary>
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal value As String)
            m_sTitle = value
            Me.Text = value
        End Set
    End Property
#End Region

#Region " Form Event "

    ''' <summary>
    ''' Hands the form and grid to clsFormSettings and clsGridSettings for the current user. The
    ''' rest of the setup (combos, grid styles, tooltips) waits for the grid settings object to
    ''' raise AfterFormLoad.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim objFormSettings As New clsFormSettings
        objFormSettings.ParentForm = Me
        objFormSettings.FormName = Me.Name
        objFormSettings.UserId = gblVar.UserID

        Dim objGridSettings As New clsGridSettings
        objGridSettings.ParentForm = Me
        objGridSettings.Grid = cfgParams
        ' cfgParams.Tag must be set at design time; with a Nothing Tag the ToString call throws
        ' here, inside the constructor.
        objGridSettings.GridName = cfgParams.Tag.ToString.Trim
        objGridSettings.UserId = gblVar.UserID
        objGridSettings.CloseOnEscapeKey = False
        ' AfterFormload fills cmbMode and cmbClientCode, so those combos stay empty until this
        ' event is raised.
        AddHandler objGridSettings.AfterFormLoad, AddressOf AfterFormload
    End Sub

    ''' <summary>
    ''' Lets the user pick a cheque image of at most 50 KB, reads its bytes into xtbFilePath.Tag,
    ''' and shows a tick picture. iFlag records that an image is attached.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Dim fd As New OpenFileDialog
            Dim info As New ToolTip
            fd.Title = "Upload Cheque Image, Size not more than 50kb"
            fd.Filter = "Bitmap (*.bmp)|*.bmp|Gif (*.gif)|*.gif|JPEG (*.jpg)|*.jpg"
            fd.RestoreDirectory = True
            If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim fi As New System.IO.FileInfo(fd.FileName)
                ' The size is divided as a floating value. A file of 51200 bytes gives exactly 50
                ' and is accepted; 51201 bytes gives about 50.001 and is refused, which leaves the
                ' earlier path in place.
                If fi.Length / 1024 > 50 Then
                    MsgBox("File size of image should be less than 50kb")
                    Exit Sub
                Else
                    Me.xtbFilePath.Text = fd.FileName
                End If
            End If
            ' This also runs when the dialog is cancelled, and then converts whatever path is
            ' already in xtbFilePath. An empty path makes ConvertImageFiletoBytes throw, and the
            ' Catch below logs it.
            If IsNothing(ConvertImageFiletoBytes(Me.xtbFilePath.Text.ToString)) = False Then
                Me.picImageUploaded.Image = New Bitmap(IO.Path.Combine(Application.StartupPath, "tick.png"))
                info.SetToolTip(Me.picImageUploaded, "Click on Image to Remove Cheque Image")
                ' Setting iFlag to 1 arms picImageUploaded_Click, which removes the image only
                ' while iFlag is 1.
                iFlag = 1
            End If

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Save is routed by g_ClientType. Any value other than BPT, JMF or SHI makes the click do
    ''' nothing.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If g_ClientType = "BPT" Then
                btnSaveBPT()
            ElseIf g_ClientType = "JMF" Then
                btnSaveJMF()
            ElseIf g_ClientType = "SHI" Then
                btnSaveSHI()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a ReqLimitData from the form for the checked segment, then chooses DirectUpdate or
    ''' SendTOHo. It stores the request with any image bytes in g_objLimitReqs and posts the
    ''' serialised structure with MessageCodes.NewLimit. The field and label values it reads come
    ''' from the last CalculateBPT run.
    ''' </summary>
    Private Sub btnSaveBPT()
        Try
            Dim stLimt As New ReqLimitData
            Dim stLimtData As DayReqWithChqImage
            Dim loginIDwiseExistinglimit As Int64
            ' Save is disabled before anything else. It becomes enabled again only when a handler
            ' that calls CheckValidation runs.
            Me.btnSave.Enabled = False

            stLimt.ClientCode = Me.cmbClientCode.SelectedItem.ToString()
            stLimt.DocketNo = -1
            ' The client-side request ID comes from g_objLimitReqs for this client code. DocketNo
            ' starts at -1 and is later shown in the grid's ReqID column.
            stLimt.ClientReqID = g_objLimitReqs.GetNewReqID(stLimt.ClientCode)
            ' The combo index is cast straight to eRequestBasis. This relies on CreateCmbMode
            ' adding the items in the enum's order.
            stLimt.RequestMode = CType(Me.cmbMode.SelectedIndex, eRequestBasis)
            stLimt.CustomerType = g_ClientType
            If Me.cmbMode.SelectedIndex = CInt(eRequestBasis.Basis_of_Bank_Cheque) Then
                stLimt.BankCode = If(TryCast(cmbBankName.SelectedItem, clsValDescPair)?.Value, "").ToString
                stLimt.ChequeNo = xtbChequeNo.Text.Trim
                stLimt.ChqDate = dtpForBankCheque.Value
                ' A path of " ", which picImageUploaded_Click leaves after removing an image,
                ' trims to empty, so the flag is False in that case.
                stLimt.isChqImageAdded = Me.xtbFilePath.Text.Trim.Length > 0
            End If
            If Me.radCommodity.Checked = True Then
                stLimt.Segment = "C"
                ' lblMorningLimit holds the segment deposit written by Display, so the deposit is
                ' read back from the label text.
                stLimt.ReqLimit.DepositFno = Conv2Sng(lblMorningLimit.Text.Trim)
                ' The requested limit is the typed amount plus the existing maximum. For example,
                ' typing 10000 with m_iMaxlimitAmt 40000 sends 50000.
                stLimt.ReqLimit.M2MlimitFno = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.MarginFno = Conv2Sng(Me.xtbEquity.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                If stLimt.RequestMode = eRequestBasis.Basis_of_Bank_Cheque Then
                    stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
                End If
            ElseIf Me.radEquity.Checked = True Then
                stLimt.Segment = "E"
                stLimt.ReqLimit.DepositCash = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.M2MLimitCash = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.FNOExposure = Conv2Sng(Me.XtbExpo.Text.Trim)
                stLimt.ReqLimit.MarginCash = Conv2Sng(Me.xtbEquity.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                If stLimt.RequestMode = eRequestBasis.Basis_of_Bank_Cheque Then
                    stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
                End If
            ElseIf Me.radOptions.Checked = True Then
                stLimt.Segment = "O"
                stLimt.ReqLimit.DepositOpt = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.FNOOption = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                ' Options requests carry m_Margin as MarginCash. For BPT, Display sets it to the
                ' client's rounded maximum cash M2M limit.
                stLimt.ReqLimit.MarginCash = m_Margin
                ' For options, the exposure sent is the typed amount plus the exposure shown in
                ' XtbExpo; for example, 10000 + 25000 = 35000.
                stLimt.ReqLimit.FNOExposure = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + Conv2Sng(Me.XtbExpo.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                If stLimt.RequestMode = eRequestBasis.Basis_of_Bank_Cheque Then
                    stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
                End If
            End If


            stLimt.BranchRemarks = xtbBranchRemarks.Text.Trim
            stLimt.Status = eStatus.Pending
            stLimt.RequestedBy = gblVar.UserID
            stLimt.GroupID = g_objLimitReqs.GetGroupID(stLimt.ClientCode)

            'write code for defining ap automatic ABove limit approved  and send to client
            If g_objLimitReqs.IsClCdLimitClosed(Me.cmbClientCode.Text.Trim) = True Then
                ' A client whose limit is closed always goes to SendTOHo, whatever the amounts
                ' are.
                stLimt.LimitReqType = eLimitReqType.SendTOHo
            Else
                loginIDwiseExistinglimit = GetLoginIDWiseLimitUpdatedAmt()

                ' A value of -1 from GetLoginIDWiseLimitUpdatedAmt makes the request a direct
                ' update approved by the current user.
                If loginIDwiseExistinglimit = -1 Then
                    stLimt.LimitReqType = eLimitReqType.DirectUpdate
                    stLimt.ApprovedBy = gblVar.UserID.Trim
                Else

                    Dim Act As Integer
                    ' Example with an existing amount of 50000. An equity request of 60000 M2M
                    ' gives Act = 1 (SendTOHo). An equity request of 50000 fails both tests, and
                    ' with FNOOption at 0 gives Act = 0 (direct). An options request of 70000
                    ' reaches the Else branch and gives Act = 1.
                    If loginIDwiseExistinglimit < stLimt.ReqLimit.M2MLimitCash OrElse loginIDwiseExistinglimit < stLimt.ReqLimit.M2MlimitFno Then
                        Act = 1
                    ElseIf loginIDwiseExistinglimit >= stLimt.ReqLimit.FNOOption Then
                        Act = 0
                    Else
                        Act = 1
                    End If

                    ' Act is an Integer, and If converts any non-zero value to True.
                    If Act Then
                        stLimt.LimitReqType = eLimitReqType.SendTOHo
                    Else
                        stLimt.LimitReqType = eLimitReqType.DirectUpdate
                        stLimt.ApprovedBy = gblVar.UserID.Trim
                    End If
                End If
            End If
            'upto here

            stLimtData = New DayReqWithChqImage
            stLimtData.LimitReq = stLimt
            ' The bytes stored by ConvertImageFiletoBytes. This is Nothing when no image was
            ' chosen or the image was removed.
            stLimtData.ImageData = DirectCast(CObj(Me.xtbFilePath.Tag), Byte())
            ' The request and image are added to g_objLimitReqs before the send. The local copy
            ' therefore exists even when SendData2Server reports a failure.
            g_objLimitReqs.AddLimitReq(stLimt.ClientCode, stLimt.ClientReqID, stLimtData)

            ' Only stLimt is serialised and sent; the image bytes stay in the local
            ' DayReqWithChqImage.
            If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(stLimt), MessageCodes.NewLimit) Then

                ' The label shows the larger of the existing maximum and the deposit. For example,
                ' max 40000 and deposit 15000 shows 40000; when they are equal, the maximum is
                ' shown.
                If m_iMaxlimitAmt < m_iDeposit Then
                    Me.lblMarginAmt.Text = m_iDeposit
                Else : Me.lblMarginAmt.Text = m_iMaxlimitAmt
                End If

                MsgBox("Request sent to server")
            Else
                MsgBox("Error sending Request sent to server")
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request the same way as btnSaveBPT, except that CashBuy always receives the typed
    ''' amount. Routing then compares the login-wise amount with that CashBuy instead of the segment
    ''' limits.
    ''' </summary>
    Private Sub btnSaveJMF()
        Try
            Dim stLimt As New ReqLimitData
            Dim stLimtData As DayReqWithChqImage
            Dim loginIDwiseExistinglimit As Int64
            Me.btnSave.Enabled = False

            stLimt.ClientCode = Me.cmbClientCode.SelectedItem.ToString()
            stLimt.DocketNo = -1
            stLimt.ClientReqID = g_objLimitReqs.GetNewReqID(stLimt.ClientCode)
            stLimt.RequestMode = CType(Me.cmbMode.SelectedIndex, eRequestBasis)
            stLimt.CustomerType = g_ClientType
            If Me.cmbMode.SelectedIndex = CInt(eRequestBasis.Basis_of_Bank_Cheque) Then
                stLimt.BankCode = If(TryCast(cmbBankName.SelectedItem, clsValDescPair)?.Value, "").ToString
                stLimt.ChequeNo = xtbChequeNo.Text.Trim
                stLimt.ChqDate = dtpForBankCheque.Value
                stLimt.isChqImageAdded = Me.xtbFilePath.Text.Trim.Length > 0
            End If

            If Me.radCommodity.Checked = True Then
                stLimt.Segment = "C"
                stLimt.ReqLimit.DepositFno = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.M2MlimitFno = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.MarginFno = Conv2Sng(Me.xtbEquity.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                ' Unlike BPT, CashBuy is filled for every request mode, because the routing test
                ' below depends on it.
                stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
            ElseIf Me.radEquity.Checked = True Then
                stLimt.Segment = "E"
                stLimt.ReqLimit.DepositCash = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.M2MLimitCash = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.FNOExposure = Conv2Sng(Me.XtbExpo.Text.Trim)
                stLimt.ReqLimit.MarginCash = Conv2Sng(Me.xtbEquity.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
            ElseIf Me.radOptions.Checked = True Then
                stLimt.Segment = "O"
                stLimt.ReqLimit.DepositOpt = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.FNOOption = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.MarginCash = m_Margin
                stLimt.ReqLimit.FNOExposure = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + Conv2Sng(Me.XtbExpo.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
            End If
            stLimt.BranchRemarks = xtbBranchRemarks.Text.Trim
            stLimt.Status = eStatus.Pending
            stLimt.RequestedBy = gblVar.UserID
            stLimt.GroupID = g_objLimitReqs.GetGroupID(stLimt.ClientCode)

            'write code for defining ap automatic ABove limit approved  and send to client
            If g_objLimitReqs.IsClCdLimitClosed(Me.cmbClientCode.Text.Trim) = True Then
                stLimt.LimitReqType = eLimitReqType.SendTOHo
            Else
                loginIDwiseExistinglimit = GetLoginIDWiseLimitUpdatedAmt()

                If loginIDwiseExistinglimit = -1 Then
                    stLimt.LimitReqType = eLimitReqType.DirectUpdate
                    stLimt.ApprovedBy = gblVar.UserID.Trim
                ElseIf loginIDwiseExistinglimit < stLimt.ReqLimit.CashBuy Then
                    stLimt.LimitReqType = eLimitReqType.SendTOHo
                Else
                    stLimt.LimitReqType = eLimitReqType.DirectUpdate
                    stLimt.ApprovedBy = gblVar.UserID.Trim
                End If
            End If
            'upto here

            stLimtData = New DayReqWithChqImage
            stLimtData.LimitReq = stLimt
            stLimtData.ImageData = DirectCast(CObj(Me.xtbFilePath.Tag), Byte())
            g_objLimitReqs.AddLimitReq(stLimt.ClientCode, stLimt.ClientReqID, stLimtData)

            If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(stLimt), MessageCodes.NewLimit) Then

                If m_iMaxlimitAmt < m_iDeposit Then
                    Me.lblMarginAmt.Text = m_iDeposit
                Else : Me.lblMarginAmt.Text = m_iMaxlimitAmt
                End If

                MsgBox("Request sent to server")
            Else
                MsgBox("Error sending Request sent to server")
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Builds, routes, stores and sends the request exactly as btnSaveJMF does, with CashBuy set to
    ''' the typed amount for every segment.
    ''' </summary>
    Private Sub btnSaveSHI()
        Try
            Dim stLimt As New ReqLimitData
            Dim stLimtData As DayReqWithChqImage
            Dim loginIDwiseExistinglimit As Int64
            Me.btnSave.Enabled = False

            stLimt.ClientCode = Me.cmbClientCode.SelectedItem.ToString()
            stLimt.DocketNo = -1
            stLimt.ClientReqID = g_objLimitReqs.GetNewReqID(stLimt.ClientCode)
            stLimt.RequestMode = CType(Me.cmbMode.SelectedIndex, eRequestBasis)
            stLimt.CustomerType = g_ClientType
            If Me.cmbMode.SelectedIndex = CInt(eRequestBasis.Basis_of_Bank_Cheque) Then
                stLimt.BankCode = If(TryCast(cmbBankName.SelectedItem, clsValDescPair)?.Value, "").ToString
                stLimt.ChequeNo = xtbChequeNo.Text.Trim
                stLimt.ChqDate = dtpForBankCheque.Value
                stLimt.isChqImageAdded = Me.xtbFilePath.Text.Trim.Length > 0
            End If

            If Me.radCommodity.Checked = True Then
                stLimt.Segment = "C"
                stLimt.ReqLimit.DepositFno = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.M2MlimitFno = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.MarginFno = Conv2Sng(Me.xtbEquity.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
            ElseIf Me.radEquity.Checked = True Then
                stLimt.Segment = "E"
                stLimt.ReqLimit.DepositCash = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.M2MLimitCash = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.FNOExposure = Conv2Sng(Me.XtbExpo.Text.Trim)
                stLimt.ReqLimit.MarginCash = Conv2Sng(Me.xtbEquity.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
            ElseIf Me.radOptions.Checked = True Then
                stLimt.Segment = "O"
                stLimt.ReqLimit.DepositOpt = Conv2Sng(lblMorningLimit.Text.Trim)
                stLimt.ReqLimit.FNOOption = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + m_iMaxlimitAmt
                stLimt.ReqLimit.MarginCash = m_Margin
                stLimt.ReqLimit.FNOExposure = Conv2Sng(Me.xtbLimitAmount.Text.Trim) + Conv2Sng(Me.XtbExpo.Text.Trim)
                stLimt.ReqLimit.MarginValue = Conv2Sng(Me.lblMarginAmt.Text.Trim)
                stLimt.ReqLimit.CashBuy = Conv2Sng(Me.xtbLimitAmount.Text.Trim)
            End If
            stLimt.BranchRemarks = xtbBranchRemarks.Text.Trim
            stLimt.Status = eStatus.Pending
            stLimt.RequestedBy = gblVar.UserID
            stLimt.GroupID = g_objLimitReqs.GetGroupID(stLimt.ClientCode)

            'write code for defining ap automatic ABove limit approved  and send to client
            If g_objLimitReqs.IsClCdLimitClosed(Me.cmbClientCode.Text.Trim) = True Then
                stLimt.LimitReqType = eLimitReqType.SendTOHo
            Else
                loginIDwiseExistinglimit = GetLoginIDWiseLimitUpdatedAmt()

                If loginIDwiseExistinglimit = -1 Then
                    stLimt.LimitReqType = eLimitReqType.DirectUpdate
                    stLimt.ApprovedBy = gblVar.UserID.Trim
                ElseIf loginIDwiseExistinglimit < stLimt.ReqLimit.CashBuy Then
                    stLimt.LimitReqType = eLimitReqType.SendTOHo
                Else
                    stLimt.LimitReqType = eLimitReqType.DirectUpdate
                    stLimt.ApprovedBy = gblVar.UserID.Trim
                End If
            End If
            'upto here

            stLimtData = New DayReqWithChqImage
            stLimtData.LimitReq = stLimt
            stLimtData.ImageData = DirectCast(CObj(Me.xtbFilePath.Tag), Byte())
            g_objLimitReqs.AddLimitReq(stLimt.ClientCode, stLimt.ClientReqID, stLimtData)

            If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(stLimt), MessageCodes.NewLimit) Then

                If m_iMaxlimitAmt < m_iDeposit Then
                    Me.lblMarginAmt.Text = m_iDeposit
                Else : Me.lblMarginAmt.Text = m_iMaxlimitAmt
                End If

                MsgBox("Request sent to server")
            Else
                MsgBox("Error sending Request sent to server")
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the Save tooltip in step with the button's state, however Enabled was changed.
    ''' </summary>
    Private Sub btnSave_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.EnabledChanged
        Try
            Dim info As New ToolTip
            If Me.btnSave.Enabled = True Then
                info.SetToolTip(Me.btnSave, "Click On Save To Forward Limit Request")
            Else
                info.SetToolTip(Me.btnSave, "Please Fill Correct Data In All the Desired Fields")
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to both KeyDown and KeyUp, so the branch label follows the text while the user types a
    ''' client code.
    ''' </summary>
    Private Sub cmbClientCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbClientCode.KeyDown, cmbClientCode.KeyUp
        Try
            Me.lblBranch.Text = GetBranchName(Me.cmbClientCode.Text)
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form for a newly chosen client: it clears inputs, reloads the grid, shows the
    ''' name and closed flag, and reruns the calculation for the client type. The order matters,
    ''' because ClearFields resets the limit amount before the calculation reads it.
    ''' </summary>
    Private Sub cmbClientCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientCode.SelectedIndexChanged
        Try
            Dim sClientCode As String

            Me.cmbBankName.Enabled = True
            Me.cmbBankName.Items.Clear()
            ClearFields()
            Me.cmbBankName.Refresh()
            sClientCode = cmbClientCode.Text
            Me.lblBranch.Text = GetBranchName(sClientCode)
            ' The grid is rebuilt from the client's stored requests; a Nothing table leaves the
            ' grid untouched.
            PopulateParamGrid(g_objLimitReqs.GetLimitReqs(Me.cmbClientCode.Text))
            Me.lblclientname.Text = g_objLimitReqs.GetClientName(Me.cmbClientCode.Text).ToString()
            ' Index 1 is Delivery, given CreateCmbMode's order. If this changes the index,
            ' cmbMode_SelectedIndexChanged runs and disables the cheque controls. The bank combo
            ' is then disabled again just below.
            Me.cmbMode.SelectedIndex = 1
            Me.cmbBankName.Text = ""
            Me.cmbBankName.Enabled = False

            ' Only the visibility depends on the client; the text is always "Limit Closed".
            Me.lblLimitClosed.Visible = g_objLimitReqs.IsClCdLimitClosed(cmbClientCode.Text.Trim)
            Me.lblLimitClosed.Text = "Limit Closed"

            If g_ClientType = "BPT" Then
                CalculateBPT()
            ElseIf g_ClientType = "JMF" Then
                CalculateJMF()
            ElseIf g_ClientType = "SHI" Then
                CalculateSHI()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Cheque fields are enabled only for the bank-cheque mode. Leaving that mode clears the
    ''' picture and path, and entering it asks the server for the client's banks. AddBankToCmb is
    ''' the method that fills cmbBankName from such data.
    ''' </summary>
    Private Sub cmbMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMode.SelectedIndexChanged
        Try
            ' SelectedIndex is compared with the enum value directly, so the item order set in
            ' CreateCmbMode must match eRequestBasis.
            Dim Val As Boolean = (Me.cmbMode.SelectedIndex = eRequestBasis.Basis_of_Bank_Cheque)
            Me.lblBankName.Enabled = Val
            Me.lblChequeNo.Enabled = Val
            Me.dtpForBankCheque.Enabled = Val
            Me.xtbChequeNo.Enabled = Val
            Me.cmbBankName.Enabled = Val
            Me.lblChequeDate.Enabled = Val
            Me.btnBrowse.Enabled = Val
            Me.lblUploadChequeImage.Enabled = Val
            Me.picImageUploaded.Enabled = Val
            Me.btnBrowse.Enabled = Val
            If Val = False Then
                Me.picImageUploaded.Image = Nothing
                Me.xtbFilePath.Text = ""
            Else
                GetBankName()
            End If
            ' Re-checks validation after the mode change, because the cheque rules apply only in
            ' bank-cheque mode.
            Me.btnSave.Enabled = CheckValidation()

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when any of the three combos loses focus: it re-validates, clears text that matches no
    ''' client item, and recalculates. Only BPT and JMF figures are recalculated here.
    ''' </summary>
    Private Sub cmb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMode.LostFocus, cmbClientCode.LostFocus, cmbBankName.LostFocus
        Try
            Me.btnSave.Enabled = CheckValidation()
            ' With SuggestAppend, the user can type text that matches no item. Clearing it keeps
            ' the text and the selection consistent.
            If Me.cmbClientCode.SelectedIndex = -1 Then
                Me.cmbClientCode.Text = ""
            End If

            If g_ClientType = "BPT" Then
                CalculateBPT()
            ElseIf g_ClientType = "JMF" Then
                CalculateJMF()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server to cancel the request in the selected grid row, identified by its ReqID,
    ''' which holds the DocketNo.
    ''' </summary>
    Private Sub cmnuCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuCancel.Click
        Try
            Dim rw As Integer
            Dim ReqID As Integer
            rw = cfgParams.RowSel
            ReqID = CType(Me.cfgParams.Rows(rw)("ReqID"), Integer)

            ' A ViewChqImageReq carries the docket number for this message as well. Only the
            ' message code, CancelAddLimitReq, marks it as a cancel.
            Dim stViewChqImg As New ViewChqImageReq

            stViewChqImg.DocketNo = ReqID
            g_objMDIMain.ShowActivity("Request for Limit Cancel Request")
            If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(stViewChqImg), MessageCodes.CancelAddLimitReq) = False Then
                MsgBox("Error in sending Limit Cancel Request")
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a row's cell button. Cheque image bytes already held in g_objLimitReqs are shown at
    ''' once; otherwise the image is requested from the server by docket number.
    ''' </summary>
    Private Sub cfgParams_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgParams.CellButtonClick
        Try
            Dim r As C1.Win.C1FlexGrid.Row = cfgParams.Rows(e.Row)
            Dim stViewChqImg As ViewChqImageReq
            If g_objLimitReqs.IsChqImgAdded(CStr(r("ClientCode")), CInt(r("ClientReqID"))) Then
                Dim ImgData() As Byte = g_objLimitReqs.GetChqImage(CStr(r("ClientCode")), CInt(r("ClientReqID")))
                ' An image flagged as added but with no bytes held locally is fetched from the
                ' server instead of being displayed.
                If ImgData Is Nothing OrElse ImgData.Length = 0 Then
                    stViewChqImg = New ViewChqImageReq
                    stViewChqImg.DocketNo = CInt(r("ReqID"))
                    g_objMDIMain.ShowActivity("Request For View Cheque Image")
                    If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(stViewChqImg), MessageCodes.ImageView) = False Then
                        MsgBox("Error in sending View Cheque Image  Request")
                    End If
                Else
                    g_objMDIMain.DispChqImg(ImgData)
                    g_objMDIMain.ShowActivity("Cheque Image Displayed")
                End If
            Else
                MsgBox("Image Not Available")
                Exit Sub
            End If

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
    ''' <summary>
    ''' Re-enables the main window's New Limit menu item when this form closes.
    ''' </summary>
    Private Sub frmLimitStation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_objMDIMain.mnuLimit_New.Enabled = True
        Catch exp As Exception
            ErrorLog(exp)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the total, used and remaining day limits. It loads the per-segment permission lists
    ''' from g_alxtb and adjusts which controls each client type sees.
    ''' </summary>
    Private Sub frmLimitStation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Val As Int64
        Dim DayVal As Int64
        Dim LH As String
        Try
            DayVal = g_objLimitReqs.GetDayAppAmt
            Val = GetLoginIDWiseLimitAmt
            Me.tlpTotalLimit.Text = Me.tlpTotalLimit.Text + Val.ToString
            Me.tlpLimitAvailed.Text = "Limit Availed : " + DayVal.ToString
            ' The available limit is the login-wise total minus the amount already approved today;
            ' for example, 100000 - 30000 shows 70000.
            Me.tlpAvailableLimit.Text = "Limit Available :" + (Val - DayVal).ToString
            LH = String.Empty
            ' Each key in g_alxtb holds a "|"-separated list that GetXtbNames turns into member
            ' names. A missing key leaves the empty list created at declaration.
            If g_alxtb.Contains("F") Then
                LH = CStr(g_alxtb.Item("F"))
                m_alstrfno = GetXtbNames(LH.Trim())
            End If

            LH = String.Empty
            If g_alxtb.Contains("C") Then
                LH = CStr(g_alxtb.Item("C"))
                m_alstrCash = GetXtbNames(LH.Trim())
            End If

            LH = String.Empty
            If g_alxtb.Contains("O") Then
                LH = CStr(g_alxtb.Item("O"))
                m_alstrOpt = GetXtbNames(LH.Trim())
            End If

            ' BPT keeps the margin and exposure boxes visible. JMF and SHI hide them, although
            ' their Calculate routines still fill them and the save routines still read them.
            If g_ClientType = "BPT" Then
                Me.radOptions.Text = "Options"
                Me.lblMargin.Visible = True
                Me.xtbEquity.Visible = True
                Me.XtbExpo.Visible = True
            ElseIf g_ClientType = "JMF" Then
                Me.radOptions.Text = "Options"
                Me.lblNoOfTimes.Visible = False
                Me.lblNoOfTimesOpt.Visible = False
                Me.xtbEquity.Visible = False
                Me.XtbExpo.Visible = False
            ElseIf g_ClientType = "SHI" Then
                Me.radOptions.Visible = False
                Me.lblNoOfTimes.Visible = False
                Me.lblNoOfTimesOpt.Visible = False
                Me.xtbEquity.Visible = False
                Me.XtbExpo.Visible = False
            End If

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the attached image only while iFlag is 1. It shows the remove picture, clears the
    ''' stored bytes in Tag, and sets iFlag to 2, so further clicks do nothing until Browse attaches
    ''' another image.
    ''' </summary>
    Private Sub picImageUploaded_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImageUploaded.Click
        Dim info As New ToolTip
        If iFlag = 1 Then
            Me.picImageUploaded.Image = New Bitmap(IO.Path.Combine(Application.StartupPath, "remove.png"))
            ' A single space rather than an empty string is left as the path. Save trims it, so
            ' isChqImageAdded becomes False.
            Me.xtbFilePath.Text = " "
            Me.xtbFilePath.Tag = Nothing
            info.SetToolTip(Me.picImageUploaded, "Image Removed. Click on Browse button to Select Cheque Image")
            iFlag = 2
        End If

    End Sub

    ''' <summary>
    ''' Re-validates when the remarks or cheque number box loses focus.
    ''' </summary>
    Private Sub xtb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbBranchRemarks.LostFocus, xtbChequeNo.LostFocus
        Try
            Me.btnSave.Enabled = CheckValidation()
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the grid settings' AfterFormLoad event. It fills the combos, selects equity,
    ''' disables Save until validation passes, and registers the row styles the grid routines look
    ''' up by name.
    ''' </summary>
    Private Sub AfterFormload()
        Try
            CreateCmbMode()
            PopCmbClCd()
            ' Checking equity raises the CheckedChanged handler, so the figures for the first
            ' client are calculated here.
            Me.radEquity.Checked = True
            Me.btnSave.Enabled = False
            SetToolTip()
            Dim newStyle As CellStyle

            ' The style names "Approved", "PartlyApproved", "Rejected" and "MorningLimit" must
            ' match the lookups in PopulateParamGrid, PopulateParamGrid1 and UpdateLimit.
            newStyle = Me.cfgParams.Styles.Add("Approved", Me.cfgParams.Styles("Normal"))
            newStyle.ForeColor = Color.Black
            newStyle.BackColor = Color.Yellow

            newStyle = Me.cfgParams.Styles.Add("PartlyApproved", Me.cfgParams.Styles("Normal"))
            newStyle.ForeColor = Color.Black
            newStyle.BackColor = Color.YellowGreen

            newStyle = Me.cfgParams.Styles.Add("Rejected", Me.cfgParams.Styles("Normal"))
            newStyle.ForeColor = Color.Black
            newStyle.BackColor = Color.Red
            newStyle = Me.cfgParams.Styles.Add("MorningLimit", Me.cfgParams.Styles("Normal"))
            newStyle.ForeColor = Color.Black
            newStyle.BackColor = Color.DarkViolet

            ' The "F" list controls the equity button and the "C" list controls the commodity
            ' button, as read from g_alxtb in frmLimitStation_Load.
            If m_alstrfno.Count > 0 Then
                radEquity.Visible = True
            End If
            If m_alstrCash.Count > 0 Then
                radCommodity.Visible = True
            End If
            If m_alstrOpt.Count > 0 Then
                radOptions.Visible = True
            End If

        Catch exp As Exception
            ErrorLog(exp)
        End Try

    End Sub

    Private Sub SetToolTip()
        Dim info As New ToolTip
        info.SetToolTip(Me.xtbChequeNo, "Enter Cheque Number or Internet Transfer ID. Max 20 chars")
        info.SetToolTip(Me.xtbBranchRemarks, "Enter Remarks. Max 200 Chars")
        info.SetToolTip(Me.xtbFilePath, "Path of the Seleted Cheque File")
        info.SetToolTip(Me.cmbBankName, "Name of the Bank on which Cheque is issued")
        info.SetToolTip(Me.cmbClientCode, "Select Client Code ")
        info.SetToolTip(Me.cmbMode, "Basis for Limit Request")
        info.SetToolTip(Me.btnSave, "Please fill Correct Data in all the required Fields")
    End Sub
#End Region

#Region "User Defined Function"
    ''' <summary>
    ''' Clears the request inputs after a client change or a server reply. Setting the limit amount
    ''' to "0" raises its TextChanged handler, which recalculates, and makes CheckValidation fail
    ''' until a positive amount is typed.
    ''' </summary>
    Public Sub ClearFields()
        Try
            Me.xtbBranchRemarks.Text = ""
            Me.xtbLimitAmount.Text = "0"
            Me.xtbChequeNo.Text = ""
            Me.xtbFilePath.Text = ""
            ' The image bytes are dropped together with the path, so the next save sends no image.
            Me.xtbFilePath.Tag = Nothing
            Me.picImageUploaded.Image = Nothing
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Posts a BankDetails request for the selected client. Nothing is added to cmbBankName here.
    ''' </summary>
    Public Sub GetBankName()
        Try
            If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(New ClientBankInfoReq With {.ClientCode = Me.cmbClientCode.SelectedItem.ToString()}), MessageCodes.BankDetails) = False Then
                MsgBox("Error in sending Get Bank Details Request")
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every client code from g_objLimitReqs and selects the first one. This raises
    ''' cmbClientCode_SelectedIndexChanged; an empty list makes the index assignment throw, and the
    ''' Catch logs it.
    ''' </summary>
    Public Sub PopCmbClCd()
        Try
            Me.cmbClientCode.Items.AddRange(g_objLimitReqs.GetClientCodes)
            cmbClientCode.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cmbClientCode.AutoCompleteSource = AutoCompleteSource.ListItems
            Me.cmbClientCode.SelectedIndex = 0
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' The lookup uses the combo's current text.
    ''' </summary>
    Private Function GetBranchName(ByVal sClientCode As String) As String
        Try
            Return g_objLimitReqs.GetBranchName(Me.cmbClientCode.Text)
        Catch exp As Exception
            ErrorLog(exp)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Items are added in eRequestBasis order (Intraday, Delivery, bank cheque). Other code casts
    ''' SelectedIndex to that enum and compares the two directly, so the order must stay aligned
    ''' with the enum values.
    ''' </summary>
    Private Sub CreateCmbMode()
        Try
            Me.cmbMode.Items.Add(eRequestBasis.Intraday.ToString)
            Me.cmbMode.Items.Add(eRequestBasis.Delivery.ToString)
            ' Underscores are replaced only for display; SetCmbMode selects Delivery by its exact
            ' text, which has none.
            Me.cmbMode.Items.Add(eRequestBasis.Basis_of_Bank_Cheque.ToString.Replace("_", " "))
            Me.cmbMode.SelectedIndex = 0
        Catch exp As Exception
            ErrorLog(exp)
        End Try

    End Sub

    ''' <summary>
    ''' Turns a "|"-separated list of numbers into member names of extb, keeping only 3 and 7. For
    ''' example, "3|5|7" gives "xtbM2M" and "xtbLimitAmount". A part that CInt cannot convert sends
    ''' control to the Catch, which returns Nothing.
    ''' </summary>
    Private Function GetXtbNames(ByVal xtbrights As String) As ArrayList
        Dim FnoXtbs As New ArrayList
        Try
            Dim str() As String
            str = xtbrights.Split("|"c)
            Dim i As Integer
            For i = 0 To str.GetUpperBound(0)
                If CInt(str(i)) = 3 Then
                    FnoXtbs.Add(extb.xtbM2M.ToString)
                End If
                If CInt(str(i)) = 7 Then
                    FnoXtbs.Add(extb.xtbLimitAmount.ToString)
                End If
            Next
            Return FnoXtbs
        Catch exp As Exception
            ErrorLog(exp)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Save is allowed only with a selected client and a positive limit amount. In bank-cheque mode
    ''' it also needs a cheque number and a cheque date that is not in the future and is less than
    ''' six calendar months old.
    ''' </summary>
    Private Function CheckValidation() As Boolean
        Try
            If Me.cmbClientCode.SelectedIndex = -1 Then
                Return False
            End If
            Dim i As Double = Conv2Dbl(Me.xtbLimitAmount.Text)
            If i <= 0 Then
                Return False
            End If


            If Me.cmbMode.SelectedIndex = eRequestBasis.Basis_of_Bank_Cheque Then
                If Me.cmbMode.SelectedIndex <> -1 Then
                    If Me.xtbChequeNo.Text.Trim.Length > 0 Then
                        ' DateDiff counts month boundaries crossed, not elapsed days. A cheque
                        ' dated 31 January gives 6 on 1 July and is refused, while one dated 1
                        ' February still gives 5 on 31 July and passes.
                        If DateAndTime.DateDiff(DateInterval.Month, dtpForBankCheque.Value, Now) < 6 Then
                            If CDate(Me.dtpForBankCheque.Value).Date <= Now.Date Then
                                Return True
                            End If
                        End If
                    End If
                End If
                Return False
            End If
            Return True
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file into a byte array and also stores it in xtbFilePath.Tag, where the save
    ''' routines pick it up. Any read error returns Nothing and leaves Tag unchanged.
    ''' </summary>
    Public Function ConvertImageFiletoBytes(ByVal ImageFilePath As String) As Byte()
        Dim imageBytes As Byte() = Nothing
        ' This check is outside the Try, so an empty path raises to the caller instead of
        ' returning Nothing.
        If String.IsNullOrEmpty(ImageFilePath) Then Throw New ArgumentNullException("Image File Name Cannot be Null or Empty", "ImageFilePath")
        Try

            Dim fs As System.IO.FileInfo
            fs = New System.IO.FileInfo(ImageFilePath)
            Dim numBytes As Long = fs.Length
            Dim FS1 As System.IO.FileStream
            FS1 = New System.IO.FileStream(ImageFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim BR As System.IO.BinaryReader
            BR = New System.IO.BinaryReader(FS1)

            ' The length is converted to Int32 to fit ReadBytes. btnBrowse_Click has already
            ' limited accepted files to 50 KB.
            imageBytes = BR.ReadBytes(Convert.ToInt32(numBytes))
            fs = Nothing
            numBytes = Nothing
            FS1.Close()
            FS1.Dispose()

            BR.Close()
            Me.xtbFilePath.Tag = imageBytes
            Return imageBytes
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the grid row whose ReqID column text equals the given number, searching from row 0
    ''' without case sensitivity, with full match and without wrapping. C1FlexGrid returns -1 when
    ''' no row matches, and UpdateLimit checks for that.
    ''' </summary>
    Public Function FindReqIDRow(ByVal ReqID As Integer) As Integer
        Try
            Dim c As Short = cfgParams.Cols("ReqID").Index
            Return cfgParams.FindRow(CStr(ReqID), 0, c, False, True, False)
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Function

    ''' <summary>
    ''' Sets the Status text of every row whose ReqID matches, starting at row 1, so a single fixed
    ''' header row is assumed.
    ''' </summary>
    Public Sub UpdateStatusInGrid(ByVal Status As String, ByVal ReqId As Integer)
        Try
            Dim iRow, iRowCount As Integer
            iRowCount = cfgParams.Rows.Count()
            For iRow = 1 To iRowCount - 1 Step 1
                If CType(cfgParams.Rows(iRow)("ReqID"), Integer) = ReqId Then
                    cfgParams.Rows(iRow)("Status") = Status
                End If
            Next
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a client's request table. Key 0 holds the morning limit as
    ''' InitLimitData; every other key holds a DayReqWithChqImage whose LimitReq is shown.
    ''' </summary>
    Private Sub PopulateParamGrid(ByVal ht As Hashtable)
        Try
            If Not ht Is Nothing Then
                With cfgParams
                    ' Cutting the count back to the fixed rows first discards old data rows, so
                    ' each entry lands in a fresh row.
                    .Rows.Count = .Rows.Fixed
                    .Rows.Count = .Rows.Fixed + ht.Count

                    Dim lRowNum As Integer = .Rows.Fixed
                    Dim en As IDictionaryEnumerator = ht.GetEnumerator
                    Dim objHashEn As DictionaryEntry
                    ' Hashtable enumeration order is unspecified, so the rows are not guaranteed
                    ' to follow key order.
                    While en.MoveNext()
                        objHashEn = CType(en.Current, DictionaryEntry)
                        If CInt(objHashEn.Key) = 0 Then
                            Dim stInitLimit As InitLimitData = CType(objHashEn.Value, InitLimitData)
                            PopulateParamGrid(stInitLimit, .Rows(lRowNum))
                        Else
                            Dim stDayLimit As DayReqWithChqImage = CType(objHashEn.Value, DayReqWithChqImage)
                            Dim reqLimit As ReqLimitData = stDayLimit.LimitReq
                            PopulateParamGrid(reqLimit, .Rows(lRowNum))
                        End If
                        lRowNum += 1
                    End While

                End With
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Fills one grid row with the morning limit values and marks it with the MorningLimit style
    ''' and status.
    ''' </summary>
    Private Sub PopulateParamGrid(ByVal stInitLimit As InitLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)

        Try
            gr.Style = Me.cfgParams.Styles("MorningLimit")
            gr("Status") = eStatus.MorningLimit.ToString
            gr("CashBuy") = stInitLimit.InitLimit.CashBuy
            gr("CashSell") = stInitLimit.InitLimit.CashSell
            gr("ReqAmount") = stInitLimit.InitLimit.M2MLimitCash
            gr("M2MLimitFNO") = stInitLimit.InitLimit.M2MlimitFno
            gr("MarginFNO") = stInitLimit.InitLimit.MarginFno
            gr("MarginCash") = stInitLimit.InitLimit.MarginCash
            gr("FNOExposure") = stInitLimit.InitLimit.FNOExposure
            gr("FNOOption") = stInitLimit.InitLimit.FNOOption
            gr("LEDGER") = stInitLimit.Ledger
            gr("DPValue") = stInitLimit.Holding
            gr("ClientGroup") = stInitLimit.ClientGRP
            If stInitLimit.iAppDateTime <> 0 Then
                ' The column key "LimitApproved " ends with a space and must match the grid column
                ' exactly. A zero approval time leaves the cell empty.
                gr("LimitApproved ") = N2D(stInitLimit.iAppDateTime)
            End If
            ' Widens the columns from 1 to the second-to-last, with 3 pixels of extra space.
            Me.cfgParams.AutoSizeCols(1, Me.cfgParams.Cols.Count - 2, 3)

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Fills one grid row from a request. Approved, partly approved and rejected requests get their
    ''' colour style; other statuses keep the row's existing style.
    ''' </summary>
    Private Sub PopulateParamGrid(ByVal stReqLimit As ReqLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)

        Try
            ' Statuses are compared by their enum names.
            If stReqLimit.Status.ToString = eStatus.Approved.ToString Then
                gr.Style = Me.cfgParams.Styles("Approved")
            End If
            If stReqLimit.Status.ToString = eStatus.PartlyApproved.ToString Then
                gr.Style = Me.cfgParams.Styles("PartlyApproved")
            End If
            If stReqLimit.Status.ToString = eStatus.Rejected.ToString Then
                gr.Style = Me.cfgParams.Styles("Rejected")
            End If


            If stReqLimit.Segment.Trim = "C" Then
                gr("segment") = "Commodity"
                gr("ReqAmount") = stReqLimit.ReqLimit.M2MlimitFno
                ' The approved M2M shown is the approved limit plus the client's deposit for that
                ' segment. For example, 40000 approved with a 10000 deposit shows 50000.
                gr("AppM2M") = stReqLimit.AppLimit.M2MlimitFno + CLng(g_objLimitReqs.GetFnoDepositAmt(stReqLimit.ClientCode))
            End If
            If stReqLimit.Segment.Trim = "E" Then
                gr("segment") = "Equity"
                gr("ReqAmount") = stReqLimit.ReqLimit.M2MLimitCash
                gr("AppM2M") = stReqLimit.AppLimit.M2MLimitCash + CLng(g_objLimitReqs.GetCashDepositAmt(stReqLimit.ClientCode))
            End If
            If stReqLimit.Segment.Trim = "O" Then
                gr("segment") = "Options"
                gr("ReqAmount") = stReqLimit.ReqLimit.FNOOption
                gr("AppM2M") = stReqLimit.AppLimit.FNOOption + CLng(g_objLimitReqs.GetOptDepositAmt(stReqLimit.ClientCode))
            End If
            gr("Status") = stReqLimit.Status.ToString
            gr("ReqID") = stReqLimit.DocketNo
            gr("ClientCode") = stReqLimit.ClientCode
            gr("ClientReqID") = stReqLimit.ClientReqID
            gr("HORemarks") = stReqLimit.HORemarks
            gr("BranchRemarks") = stReqLimit.BranchRemarks
            gr("FNOExposure") = stReqLimit.ReqLimit.FNOExposure
            gr("FNOOption") = stReqLimit.ReqLimit.FNOOption
            gr("RequestMode") = stReqLimit.RequestMode.ToString
            gr("ClientGroup") = g_objLimitReqs.GetClientGroup(stReqLimit.ClientCode.ToString)
            ' Editing, and with it the "..." cell button that raises cfgParams_CellButtonClick,
            ' follows whether the request has a cheque image.
            gr.AllowEditing = stReqLimit.isChqImageAdded
            gr.ComboList = "..."
            If stReqLimit.iAppDateTime <> 0 Then
                gr("LimitApproved ") = N2D(stReqLimit.iAppDateTime)
            End If
            gr("ApprovedLimit") = stReqLimit.ReqLimit.MarginValue
            gr("MarginCash") = stReqLimit.ReqLimit.MarginCash
            gr("AppMargin") = stReqLimit.AppLimit.MarginCash
            gr("CashBuy") = stReqLimit.ReqLimit.CashBuy
            gr("CashSell") = stReqLimit.ReqLimit.CashSell
            gr("F&OMargin") = stReqLimit.FNOLiVeMargin
            gr("ProjRISK") = stReqLimit.ProjRisk
            gr("ActualRisk") = stReqLimit.ActualRisk
            gr("DPValue") = stReqLimit.GHVStock
            ' Only the time of day of the request is shown.
            gr("RequestTime") = N2D(stReqLimit.iReqDateTime).TimeOfDay
            Me.cfgParams.ShowButtons = CType(2, ShowButtonsEnum)
            Me.cfgParams.AutoSizeCols(0, Me.cfgParams.Cols.Count - 2, 3)

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Row filler used for updates from UpdateNewLimitByHo. Unlike PopulateParamGrid, it adds the
    ''' deposit to the requested amount and builds AppM2M from the approved margin plus the approved
    ''' limit. It also reads ledger and holding values from g_objLimitReqs.
    ''' </summary>
    Private Sub PopulateParamGrid1(ByVal stReqLimit As ReqLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)

        Try
            If stReqLimit.Status.ToString = eStatus.Approved.ToString Then
                gr.Style = Me.cfgParams.Styles("Approved")
            End If
            If stReqLimit.Status.ToString = eStatus.PartlyApproved.ToString Then
                gr.Style = Me.cfgParams.Styles("PartlyApproved")
            End If
            If stReqLimit.Status.ToString = eStatus.Rejected.ToString Then
                gr.Style = Me.cfgParams.Styles("Rejected")
            End If


            If stReqLimit.Segment.Trim = "C" Then
                gr("segment") = "Commodity"
                ' For commodity the deposit is added to the requested amount; for example, 50000
                ' requested with a 10000 deposit shows 60000.
                gr("ReqAmount") = stReqLimit.ReqLimit.M2MlimitFno + CLng(g_objLimitReqs.GetFnoDepositAmt(stReqLimit.ClientCode))
                gr("AppM2M") = g_objLimitReqs.GetAppMarginFNO(stReqLimit.ClientCode.Trim) + stReqLimit.AppLimit.M2MlimitFno

            End If
            If stReqLimit.Segment.Trim = "E" Then
                gr("segment") = "Equity"
                gr("ReqAmount") = stReqLimit.ReqLimit.M2MLimitCash + CLng(g_objLimitReqs.GetCashDepositAmt(stReqLimit.ClientCode))
                gr("AppM2M") = g_objLimitReqs.GetAppMargin(stReqLimit.ClientCode.Trim) + stReqLimit.AppLimit.M2MLimitCash
            End If
            If stReqLimit.Segment.Trim = "O" Then
                gr("segment") = "Options"
                gr("ReqAmount") = stReqLimit.ReqLimit.FNOOption + CLng(g_objLimitReqs.GetOptDepositAmt(stReqLimit.ClientCode))
                ' Options rows get an approved M2M of 0 here.
                gr("AppM2M") = 0
            End If
            gr("Status") = stReqLimit.Status.ToString
            gr("ReqID") = stReqLimit.DocketNo
            gr("ClientCode") = stReqLimit.ClientCode
            gr("ClientReqID") = stReqLimit.ClientReqID
            gr("HORemarks") = stReqLimit.HORemarks
            gr("BranchRemarks") = stReqLimit.BranchRemarks
            gr("ClientGroup") = g_objLimitReqs.GetClientGroup(stReqLimit.ClientCode.ToString)
            gr("RequestMode") = stReqLimit.RequestMode.ToString
            gr.AllowEditing = stReqLimit.isChqImageAdded
            gr.ComboList = "..."

            If stReqLimit.iAppDateTime <> 0 Then
                gr("LimitApproved ") = N2D(stReqLimit.iAppDateTime)
            End If


            gr("MarginCash") = stReqLimit.ReqLimit.MarginCash
            ' AppMargin is filled from the requested MarginCash, not from the approved limit.
            gr("AppMargin") = stReqLimit.ReqLimit.MarginCash
            gr("ApprovedLimit") = stReqLimit.ReqLimit.MarginValue
            gr("CashBuy") = stReqLimit.ReqLimit.CashBuy
            gr("CashSell") = stReqLimit.ReqLimit.CashSell
            gr("FNOExposure") = stReqLimit.ReqLimit.FNOExposure
            gr("FNOOption") = stReqLimit.ReqLimit.FNOOption
            gr("LEDGER") = g_objLimitReqs.GetLedger(stReqLimit.ClientCode.ToString)
            gr("DPValue") = g_objLimitReqs.GetHolding(stReqLimit.ClientCode.ToString)
            gr("F&OMargin") = stReqLimit.FNOLiVeMargin
            Me.cfgParams.ShowButtons = CType(2, ShowButtonsEnum)
            Me.cfgParams.AutoSizeCols(0, Me.cfgParams.Cols.Count - 2, 3)

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' After a limit response, clears the inputs on the UI thread.
    ''' </summary>
    Public Sub OnLimitResponse()
        Try
            ' When called from another thread, the method re-enters itself through Invoke and
            ' waits, so ClearFields always runs on the form's thread.
            If Me.InvokeRequired = True Then
                Me.Invoke(New dgOnLimitResponse(AddressOf OnLimitResponse))
            Else
                ClearFields()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the given cheque image bytes in a modal frmUploadCheque, marshalled to the UI thread
    ''' first. Invoke blocks the calling thread until the dialog closes.
    ''' </summary>
    Public Sub ShowImage(ByVal arChqImg As Byte(), ByVal sFilename As String)
        Try
            If Me.InvokeRequired Then
                Dim ob As New dg_ShowImage(AddressOf ShowImage)
                Me.Invoke(ob, New Object() {arChqImg, sFilename})
            Else
                Dim objfrmUploadCheque As New frmUploadCheque(arChqImg, sFilename)
                objfrmUploadCheque.ShowDialog()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    Public Sub CancelNewLimitReq(ByVal idock As Integer)
        Try
            If Me.InvokeRequired Then
                Dim ob As New dg_CancelNewLimitReq(AddressOf CancelNewLimitReq)
                Me.Invoke(ob, New Object() {idock})
            Else
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a row for a new request only when it belongs to the client currently selected. It
    ''' then clears the inputs.
    ''' </summary>
    Public Sub UpdateNewLimit(ByVal stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData)
        Try
            If Me.InvokeRequired Then
                Dim ob As New dgUpdateNewLimit(AddressOf UpdateNewLimit)
                Me.Invoke(ob, New Object() {stLimitReq})
            Else
                ' The selected item's text is used to decide whether the update concerns the
                ' client on screen.
                Dim sCurrClRow As String = Me.cmbClientCode.Items(Me.cmbClientCode.SelectedIndex).ToString
                If String.Equals(stLimitReq.ClientCode, sCurrClRow) Then
                    Dim rMorningLimit As C1.Win.C1FlexGrid.Row
                    ' A new row is always appended; an existing row with the same ReqID is not
                    ' replaced.
                    rMorningLimit = cfgParams.Rows.Add

                    PopulateParamGrid(stLimitReq, rMorningLimit)
                    ClearFields()
                End If
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Like UpdateNewLimit, but the row is filled by PopulateParamGrid1.
    ''' </summary>
    Public Sub UpdateNewLimitByHo(ByVal stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData)
        Try
            If Me.InvokeRequired Then
                Dim ob As New dg_UpdateNewLimitByHo(AddressOf UpdateNewLimitByHo)
                Me.Invoke(ob, New Object() {stLimitReq})
            Else
                Dim sCurrClRow As String = Me.cmbClientCode.Items(Me.cmbClientCode.SelectedIndex).ToString
                If String.Equals(stLimitReq.ClientCode, sCurrClRow) Then
                    Dim rMorningLimit As C1.Win.C1FlexGrid.Row
                    rMorningLimit = cfgParams.Rows.Add

                    PopulateParamGrid1(stLimitReq, rMorningLimit)
                    ' The inputs are kept when the request was approved directly by an
                    ' administrator, and cleared otherwise.
                    If stLimitReq.isDirectAppByadmin = False Then
                        ClearFields()
                    End If

                End If
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Selects Delivery by its item text on the UI thread. If this changes the index,
    ''' cmbMode_SelectedIndexChanged runs.
    ''' </summary>
    Public Sub SetCmbMode()
        Try
            If Me.InvokeRequired = True Then
                Me.Invoke(New dgSetCmbMode(AddressOf SetCmbMode))
            Else
                Me.cmbMode.SelectedItem = eRequestBasis.Delivery.ToString
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Adds every usable bank from each ClientBankInfoRes in the list to cmbBankName, as
    ''' value/description pairs that the save routines read back through clsValDescPair.Value.
    ''' </summary>
    Public Sub AddBankToCmb(ByVal stbankData As ArrayList)
        Try
            If Me.InvokeRequired Then
                Dim ob As New dgAddBankToCmb(AddressOf AddBankToCmb)
                Me.Invoke(ob, New Object() {stbankData})
            Else
                Dim x As Integer = 0
                Dim Y As Integer = stbankData.Count - 1
                Dim i As ClientBankInfoRes
                For x = 0 To Y
                    i = stbankData.Item(x)
                    For j As Integer = 0 To i.Data.GetUpperBound(0)
                        ' A bank is skipped when its trimmed name is empty or starts with
                        ' character code 0.
                        If i.Data(j).BankName.Trim() <> "" AndAlso Asc(i.Data(j).BankName.Trim()) <> 0 Then
                            With cmbBankName
                                .Items.Add(New clsValDescPair(i.Data(j).BankCode, i.Data(j).BankName))
                            End With
                        End If
                    Next
                Next
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a status change to the grid row with the matching docket number. This happens only
    ''' when that row exists and the update is for the selected client. The segment decides which
    ''' approved amount goes into AppM2M and lblMarginAmt.
    ''' </summary>
    Public Sub UpdateLimit(ByVal stLimitReq As UpdateStatusHo)
        Try
            If Me.InvokeRequired = True Then
                Me.Invoke(New dgUpdateLimit(AddressOf UpdateLimit), New Object() {stLimitReq})
            Else
                Dim sReq As String
                Dim sCurrClassRow As String
                ' FindReqIDRow returns -1 when no row shows this docket number, and the update is
                ' then skipped.
                Dim ReqRow As Integer = FindReqIDRow(stLimitReq.DocketNo)

                sCurrClassRow = cmbClientCode.SelectedItem.ToString
                sReq = stLimitReq.ClientCode.ToString

                If ReqRow <> -1 AndAlso sCurrClassRow = sReq Then
                    ' The status is compared by enum name, as in PopulateParamGrid, so the same
                    ' three styles are applied.
                    If CType(stLimitReq.status, LimitStructure.mdlStructureServer.eStatus).ToString = LimitStructure.mdlStructureServer.eStatus.Approved.ToString Then
                        Me.cfgParams.Rows(ReqRow).Style = Me.cfgParams.Styles("Approved")
                    End If
                    If CType(stLimitReq.status, LimitStructure.mdlStructureServer.eStatus).ToString = LimitStructure.mdlStructureServer.eStatus.PartlyApproved.ToString Then
                        Me.cfgParams.Rows(ReqRow).Style = Me.cfgParams.Styles("PartlyApproved")
                    End If
                    If CType(stLimitReq.status, LimitStructure.mdlStructureServer.eStatus).ToString = LimitStructure.mdlStructureServer.eStatus.Rejected.ToString Then
                        Me.cfgParams.Rows(ReqRow).Style = Me.cfgParams.Styles("Rejected")
                    End If

                    ' lblMarginAmt is overwritten with the approved amount for the segment,
                    ' replacing the figure the Calculate routine last showed.
                    If stLimitReq.Segment = "C" Then
                        Me.cfgParams.Rows(ReqRow).Item("AppM2M") = stLimitReq.AppLimit.M2MlimitFno
                        Me.lblMarginAmt.Text = stLimitReq.AppLimit.M2MlimitFno
                    ElseIf stLimitReq.Segment = "E" Then
                        Me.cfgParams.Rows(ReqRow).Item("AppM2M") = stLimitReq.AppLimit.M2MLimitCash
                        Me.lblMarginAmt.Text = stLimitReq.AppLimit.M2MLimitCash
                    ElseIf stLimitReq.Segment = "O" Then
                        Me.cfgParams.Rows(ReqRow).Item("AppM2M") = stLimitReq.AppLimit.FNOOption
                        Me.lblMarginAmt.Text = stLimitReq.AppLimit.FNOOption
                    End If

                    Me.cfgParams.Rows(ReqRow).Item("AppMargin") = stLimitReq.AppLimit.MarginCash
                    Me.cfgParams.Rows(ReqRow).Item("ApprovedLimit") = stLimitReq.AppLimit.MarginValue

                    Me.cfgParams.Rows(ReqRow).Item("Status") = CType(stLimitReq.status, LimitStructure.mdlStructureServer.eStatus).ToString
                    Me.cfgParams.Rows(ReqRow).Item("HORemarks") = stLimitReq.HORemarks.ToString
                    ' The approval time cell is written even when iAppDateTime is 0, unlike the
                    ' row fillers, which skip 0.
                    Me.cfgParams.Rows(ReqRow).Item("LimitApproved ") = N2D(stLimitReq.iAppDateTime)
                End If
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
#End Region

#Region "BPT"
    ''' <summary>
    ''' One handler serves all three buttons. A segment switch raises it for both the old and the
    ''' new button, so the calculation runs twice.
    ''' </summary>
    Private Sub radEquity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radEquity.CheckedChanged, radCommodity.CheckedChanged, radOptions.CheckedChanged
        Try
            If g_ClientType = "BPT" Then
                CalculateBPT()
            ElseIf g_ClientType = "JMF" Then
                CalculateJMF()
            ElseIf g_ClientType = "SHI" Then
                CalculateSHI()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the BPT figures for the checked segment from the typed amount and the client's
    ''' stored limits. It writes m_iMaxlimitAmt, m_iMaxFNOExpo and m_iDeposit for btnSaveBPT, and
    ''' hands the total to Display.
    ''' </summary>
    Private Sub CalculateBPT()
        Try
            Dim a As Double
            Dim b As Double
            b = 0
            a = Conv2Dbl(Me.xtbLimitAmount.Text)
            ' The label is zeroed first, so a segment with no checked button leaves it at 0.
            Me.lblMarginAmt.Text = 0
            If Me.radEquity.Checked = True Then
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MLimitCash(Me.cmbClientCode.Text.Trim))
                m_iMaxFNOExpo = Math.Round(g_objLimitReqs.GetMaxFNOExposure(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text.Trim))
                ' The equity total adds the typed amount, maximum cash M2M, maximum exposure and
                ' cash deposit. For example, 1000 + 5000 + 2000 + 3000 = 11000.
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iMaxFNOExpo + m_iDeposit
                ' The total is read back from the label text, so Display divides the value as
                ' displayed.
                Display(m_iDeposit, CDbl(Me.lblMarginAmt.Text), "E", m_iMaxlimitAmt, m_iMaxFNOExpo)
                ' For equity, CalculateEquityMargin reloads the same three values and also sets
                ' m_iMarginFNO.
                CalculateEquityMargin()
            ElseIf Me.radCommodity.Checked = True Then
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MlimitFno(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetFnoDepositAmt(Me.cmbClientCode.Text.Trim))
                ' Commodity leaves exposure out; for example, 2000 + 8000 + 4000 = 14000.
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
                Display(m_iDeposit, CDbl(Me.lblMarginAmt.Text), "C", m_iMaxlimitAmt, 0)

            ElseIf Me.radOptions.Checked = True Then
                ' This runs first, so its cash values are then overwritten by the options values
                ' below; only m_iMarginFNO keeps the cash-based total.
                CalculateEquityMargin()
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxFNOOption(Me.cmbClientCode.Text.Trim))
                m_iMaxFNOExpo = Math.Round(g_objLimitReqs.GetMaxFNOExposure(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetOptDepositAmt(Me.cmbClientCode.Text.Trim))
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
                ' Passing 0 as the maximum limit makes Display put 0 in xtbEquity for options.
                ' XtbExpo shows the maximum exposure that btnSaveBPT adds to the typed amount.
                Display(m_iDeposit, CDbl(Me.lblMarginAmt.Text), "O", 0, m_iMaxFNOExpo)

            End If

        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
#End Region

#Region "JMF"
    ''' <summary>
    ''' Fills the deposit and margin labels and the hidden margin and exposure boxes for JMF, then
    ''' sets lblMarginAmt to typed amount + maximum + deposit. Display is not called, so m_Margin
    ''' and the No Of Times labels keep their earlier values.
    ''' </summary>
    Private Sub CalculateJMF()
        Try
            Dim a As Double
            Dim b As Double
            b = 0
            a = Conv2Dbl(Me.xtbLimitAmount.Text)
            If Me.radEquity.Checked = True Then
                tlpDepositCash.Text = "Deposit Cash :" + g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text).ToString + " "
                tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMargin(Me.cmbClientCode.Text).ToString + " "
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MLimitCash(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text.Trim))
                ' For equity and commodity, xtbEquity receives the maximum limit, and btnSaveJMF
                ' sends it as MarginCash or MarginFno; XtbExpo is 0.
                Me.xtbEquity.Text = m_iMaxlimitAmt
                Me.XtbExpo.Text = 0
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
            ElseIf Me.radCommodity.Checked = True Then
                tlpDepositCash.Text = "Deposit Commodity :" + g_objLimitReqs.GetFnoDepositAmt(Me.cmbClientCode.Text).ToString + " "
                tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMarginFNO(Me.cmbClientCode.Text).ToString + " "
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MlimitFno(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetFnoDepositAmt(Me.cmbClientCode.Text.Trim))
                Me.xtbEquity.Text = m_iMaxlimitAmt
                Me.XtbExpo.Text = 0
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
            ElseIf Me.radOptions.Checked = True Then
                tlpDepositCash.Text = "Deposit Option :" + g_objLimitReqs.GetOptDepositAmt(Me.cmbClientCode.Text).ToString + " "
                tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMargin(Me.cmbClientCode.Text).ToString + " "
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxFNOOption(Me.cmbClientCode.Text.Trim))
                m_iMaxFNOExpo = Math.Round(g_objLimitReqs.GetMaxFNOExposure(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetOptDepositAmt(Me.cmbClientCode.Text.Trim))
                Me.xtbEquity.Text = 0
                ' For options, XtbExpo receives the maximum exposure, which btnSaveJMF adds to the
                ' typed amount as FNOExposure.
                Me.XtbExpo.Text = m_iMaxFNOExpo
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
            End If
            ' The segment deposit goes into lblMorningLimit, from which the save routine reads the
            ' deposit field.
            Me.lblMorningLimit.Text = m_iDeposit
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
#End Region

#Region "SHI"
    ''' <summary>
    ''' Same calculation as CalculateJMF, kept separate for SHI: labels, boxes and lblMarginAmt are
    ''' filled the same way, and lblMorningLimit gets the segment deposit.
    ''' </summary>
    Private Sub CalculateSHI()
        Try
            Dim a As Double
            Dim b As Double
            b = 0
            a = Conv2Dbl(Me.xtbLimitAmount.Text)
            If Me.radEquity.Checked = True Then
                tlpDepositCash.Text = "Deposit Cash :" + g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text).ToString + " "
                tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMargin(Me.cmbClientCode.Text).ToString + " "
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MLimitCash(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text.Trim))
                Me.xtbEquity.Text = m_iMaxlimitAmt
                Me.XtbExpo.Text = 0
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
            ElseIf Me.radCommodity.Checked = True Then
                tlpDepositCash.Text = "Deposit Commodity :" + g_objLimitReqs.GetFnoDepositAmt(Me.cmbClientCode.Text).ToString + " "
                tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMarginFNO(Me.cmbClientCode.Text).ToString + " "
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MlimitFno(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetFnoDepositAmt(Me.cmbClientCode.Text.Trim))
                Me.xtbEquity.Text = m_iMaxlimitAmt
                Me.XtbExpo.Text = 0
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
            ElseIf Me.radOptions.Checked = True Then
                tlpDepositCash.Text = "Deposit Option :" + g_objLimitReqs.GetOptDepositAmt(Me.cmbClientCode.Text).ToString + " "
                tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMargin(Me.cmbClientCode.Text).ToString + " "
                m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxFNOOption(Me.cmbClientCode.Text.Trim))
                m_iMaxFNOExpo = Math.Round(g_objLimitReqs.GetMaxFNOExposure(Me.cmbClientCode.Text.Trim))
                m_iDeposit = Math.Round(g_objLimitReqs.GetOptDepositAmt(Me.cmbClientCode.Text.Trim))
                Me.xtbEquity.Text = 0
                Me.XtbExpo.Text = m_iMaxFNOExpo
                ' For example, typing 5000 with maximum 20000 and deposit 10000 shows 35000.
                Me.lblMarginAmt.Text = a + m_iMaxlimitAmt + m_iDeposit
            End If
            Me.lblMorningLimit.Text = m_iDeposit
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
#End Region

#Region " User Defined Function "
    ''' <summary>
    ''' Shows the BPT deposit and its multiple, fills the deposit, margin and limit boxes for the
    ''' segment, and sets m_Margin for equity and options. Its last two parameters share names with
    ''' the fields, so inside this method those names refer to the parameters.
    ''' </summary>
    Private Sub Display(ByVal iDeposit As Double, ByVal CurrentMargin As Double, ByVal Segment As String, ByVal m_iMaxlimitAmt As Double, ByVal m_iMaxFNOExpo As Double)

        Try
            Dim NoOfTimes As Double = 0
            Me.lblMorningLimit.Text = iDeposit
            If iDeposit <> 0 Then
                ' The multiple is the current total divided by the deposit; for example, 11000 /
                ' 3000 is about 3.67. A zero deposit leaves it at 0 and avoids division by zero.
                NoOfTimes = CurrentMargin / iDeposit
            End If
            If Segment = "O" Then
                ' The format shows positives with a trailing space and two decimals, such as "3.67
                ' ", and negatives in brackets, such as "(3.67)".
                Me.lblNoOfTimesOpt.Text = "No Of Times Opt:- " + Format(NoOfTimes, "##,##0.00 ;(##,##0.00)")
                Me.tlpDepositCash.Text = "Deposit Option :" + g_objLimitReqs.GetOptDepositAmt(Me.cmbClientCode.Text).ToString + " "
                Me.tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMargin(Me.cmbClientCode.Text).ToString + " "
                Me.xtbEquity.Text = m_iMaxlimitAmt
                Me.XtbExpo.Text = m_iMaxFNOExpo
                ' For options, m_Margin is the client's rounded maximum cash M2M limit. It is not
                ' the options maximum passed in, which is 0 from CalculateBPT.
                m_Margin = Math.Round(g_objLimitReqs.GetMaxM2MLimitCash(Me.cmbClientCode.Text.Trim))
            ElseIf Segment = "E" Then
                Me.lblNoOfTimes.Text = "No Of Times Equity :- " + Format(NoOfTimes, "##,##0.00 ;(##,##0.00)")
                Me.tlpDepositCash.Text = "Deposit Cash :" + g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text).ToString + " "
                Me.tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMargin(Me.cmbClientCode.Text).ToString + " "
                ' This uses the parameter, which CalculateBPT fills with the cash maximum for
                ' equity.
                m_Margin = Math.Round(m_iMaxlimitAmt)
                Me.xtbEquity.Text = m_iMaxlimitAmt
                Me.XtbExpo.Text = m_iMaxFNOExpo
            ElseIf Segment = "C" Then
                Me.lblNoOfTimes.Text = "No Of Times Comm:- " + Format(NoOfTimes, "##,##0.00 ;(##,##0.00)")
                Me.tlpDepositCash.Text = "Deposit Commodity :" + g_objLimitReqs.GetFnoDepositAmt(Me.cmbClientCode.Text).ToString + " "
                Me.tlpDepositFNO.Text = "Margin :" + g_objLimitReqs.GetAppMarginFNO(Me.cmbClientCode.Text).ToString + " "
                ' Commodity neither changes m_Margin nor writes XtbExpo.
                Me.xtbEquity.Text = m_iMaxlimitAmt
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the cash M2M maximum, exposure and cash deposit into the shared fields and totals
    ''' them with the typed amount into m_iMarginFNO. Callers that need other segment values must
    ''' set them after this call.
    ''' </summary>
    Private Sub CalculateEquityMargin()
        Try
            Dim a As Double
            a = Conv2Dbl(Me.xtbLimitAmount.Text)
            m_iMaxlimitAmt = Math.Round(g_objLimitReqs.GetMaxM2MLimitCash(Me.cmbClientCode.Text.Trim))
            m_iMaxFNOExpo = Math.Round(g_objLimitReqs.GetMaxFNOExposure(Me.cmbClientCode.Text.Trim))
            m_iDeposit = Math.Round(g_objLimitReqs.GetCashDepositAmt(Me.cmbClientCode.Text.Trim))
            ' For example, 1000 + 5000 + 2000 + 3000 = 11000.
            m_iMarginFNO = Math.Round(a + m_iMaxlimitAmt + m_iMaxFNOExpo + m_iDeposit)
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub

    ''' <summary>
    ''' This runs on every keystroke and again on leaving the box. SHI figures also refresh when
    ''' the segment or the client changes.
    ''' </summary>
    Private Sub xtbLimitAmount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbLimitAmount.LostFocus, xtbLimitAmount.TextChanged
        Try
            If g_ClientType = "BPT" Then
                CalculateBPT()
            ElseIf g_ClientType = "JMF" Then
                CalculateJMF()
            ElseIf g_ClientType = "SHI" Then
                CalculateSHI()
            End If
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
#End Region

#Region " delegate method for thread access"
    ''' <summary>
    ''' Each delegate matches the method that re-enters itself through Invoke when called off the UI
    ''' thread, so its signature must stay in step with that method.
    ''' </summary>
    Private Delegate Sub dgSetCmbMode()
    Private Delegate Sub dgOnLimitResponse()
    Private Delegate Sub dg_CancelNewLimitReq(ByVal idock As Integer)
    Private Delegate Sub dgUpdateNewLimit(ByVal stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData)
    Private Delegate Sub dg_UpdateNewLimitByHo(ByVal stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData)
    Private Delegate Sub dg_ShowImage(ByVal arChqImg() As Byte, ByVal sFilename As String)
    Private Delegate Sub dgAddBankToCmb(ByVal stbankData As ArrayList)
    Private Delegate Sub dgUpdateLimit(ByVal stLimitReq As UpdateStatusHo)
#End Region

End Class
