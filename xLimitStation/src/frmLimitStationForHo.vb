' Shows limit requests for head-office approval in a FlexGrid, lets the user set a request's
' status, and sends that decision to the server. When the grid settings object raises
' AfterFormLoad, every request from g_objLimitReqs is loaded. Each request row gets a fresh
' integer in UserData, and that integer maps to the request's status in m_HtGridUserdatainfo. The
' client's initial-limit rows added under a request reuse the same integer, so filtering, status
' updates and hiding act on the whole block. The status check boxes drive ApplyFilter2Grid, and
' F5/F6/F7 set a status that F4 or the Submit cell button sends through SumbitRequest.
' UpdateNewLimit and UpdateApprovalLimit take server pushes and marshal them onto the UI thread
' before changing the grid.
Option Strict On
Option Explicit On

Imports ClassLibrary.mdlCommon
Imports LimitStructure
Imports LimitStructure.mdlStructureServer.eStatus
Imports LimitStructure.mdlStructureServer.MessageCodes
Imports GridSettings
Public Class frmLimitStationForHo
    Dim m_buttons As New Collection
    Dim albtnrow As New ArrayList
    ''' <summary>
    ''' Maps each UserData integer handed out by the populate methods to that request's status text.
    ''' ApplyFilter2Grid reads it through GetRequestStatus to place initial-limit rows, which carry
    ''' no status of their own. UpdateApprovalLimit rewrites an entry when the server reports a new
    ''' status.
    ''' </summary>
    Dim m_HtGridUserdatainfo As New Hashtable
    Dim m_objGridViewAllLimits As New clsGridSettings
    Dim m_objGridSingleClient As New clsGridSettings
    Dim m_objInfoGrid As New clsGridSettings
    ''' <summary>
    ''' Source of the UserData integers. It is incremented before each use, so the first request
    ''' gets 1, and it only grows, which keeps the Hashtable.Add calls from meeting a duplicate key.
    ''' </summary>
    Dim m_iUserDataCount As Integer = 0
    Private m_ReportType As eViewReportType
    Private m_sTitle As String

    ''' <summary>
    ''' Column keys used to address cells in cfgViewAllLimit by name; each must match a column key
    ''' defined on the grid.
    ''' </summary>
    Private Const cSTATUS As String = "Status"
    Private Const cREQID As String = "ReqID"
    Private Const cAPPCASHBUY As String = "AppCashBuy"
    Private Const cAPPCASHSELL As String = "AppCashSell"
    Private Const cAPPM2MLIMIT As String = "AppM2MLimit"
    Private Const cAPPFNOEXPOSURE As String = "AppFNOExposure"
    Private Const cAPPFNOOPTION As String = "AppFNOOption"
    Private Const cHOREMARKS As String = "HORemarks"
    Private Const cBRANCHREMARKS As String = "BranchRemarks"
    Private Const cCASHBUY As String = "CashBuy"
    Private Const cCASHSELL As String = "CashSell"
    Private Const cM2MLIMIT As String = "M2MLimit"
    Private Const cFNOEXPOSURE As String = "FNOExposure"
    Private Const cFNOOPTION As String = "FNOOption"
    Private Const cCHEQUEIMAGE As String = "ChequeImage"
    Private Const cCLIENTREQID As String = "ClientReqID"
    Private Const cLIMITCREATED As String = "LimitCreated"
    Private Const cLIMITAPPROVED As String = "LimitApproved"
    Private Const cCLIENTCODE As String = "ClientCode"
    Private Const cSUBMIT As String = "Submit"
    Private Const cCASHLEDGER As String = "CashLedger"
    Private Const cFNOLEDGER As String = "FNOLedger"
    Private Const cUNCLEARCHQCASH As String = "UnclearChqCash"
    Private Const cUNCLEARCHQFNO As String = "UnclearChqFNO"
    Private Const cCLIENTTYPE As String = "ClientType"
    Private Const cTRADING As String = "Trading"
    ''' <summary>
    ''' Stored and returned only; nothing in this form reads it.
    ''' </summary>
    Public Property ReportView() As eViewReportType
        Get
            Return m_ReportType
        End Get
        Set(ByVal _ReportType As eViewReportType)
            m_ReportType = _ReportType
        End Set
    End Property
    ''' <summary>
    ''' Setting the title also changes the window caption, so the caption and the stored value
    ''' always agree.
    ''' </summary>
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal _Title As String)
            m_sTitle = _Title
            Me.Text = _Title
        End Set
    End Property

    ''' <summary>
    ''' The grid settings object must be set up here, before the form loads, because the grid's rows
    ''' are only filled when it raises AfterFormLoad.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim opform As New clsFormSettings
        With opform
            .ParentForm = Me
            .FormName = Me.Name
            .UserId = gblVar.UserID
        End With

        With m_objGridViewAllLimits
            .ParentForm = Me
            ' The grid's Tag must hold a value at this point or ToString throws and construction
            ' fails.
            .GridName = Me.cfgViewAllLimit.Tag.ToString()
            .UserId = gblVar.UserID
            .CloseOnEscapeKey = False
        End With
        ' AfterFormLoad loads the styles and data; without this handler the grid stays empty.
        AddHandler m_objGridViewAllLimits.AfterFormLoad, AddressOf AfterFormLoad

    End Sub


    ''' <summary>
    ''' Each status check box re-runs the visibility filter straight away, so the visible rows
    ''' always match the boxes that are ticked.
    ''' </summary>
    Private Sub chkApproved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApproved.CheckedChanged
        Try
            ApplyFilter2Grid()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub chkPartlyApproved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPartlyApproved.CheckedChanged
        Try
            ApplyFilter2Grid()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub chkRejected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRejected.CheckedChanged
        Try
            ApplyFilter2Grid()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub chkPending_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPending.CheckedChanged
        Try
            ApplyFilter2Grid()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub cmbstatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Both the cheque-image and Submit cells show an ellipsis button because PopulateParamGrid
    ''' sets ComboList to "..." on those columns; this handler routes the click by column index.
    ''' </summary>
    Private Sub cfgViewAllLimit_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgViewAllLimit.CellButtonClick
        Try
            If e.Col = Me.cfgViewAllLimit.Cols(cCHEQUEIMAGE).Index Then
                Try

                    Dim row As C1.Win.C1FlexGrid.Row = Me.cfgViewAllLimit.Rows(e.Row)

                    ' The image lookup is keyed by client code and client request id, not by the
                    ' docket number held in the ReqID column.
                    If g_objLimitReqs.IsChqImgAdded(CStr(row(cCLIENTCODE)), CInt(row(cCLIENTREQID))) Then
                        Dim chqImageByte() As Byte = g_objLimitReqs.GetChqImage(CStr(row(cCLIENTCODE)), CInt(row(cCLIENTREQID)))
                        ' If the image is marked as added but no bytes are held locally, the
                        ' handler sends an ImageView request with the docket number instead of
                        ' showing anything. The image is not displayed from this method in that
                        ' case.
                        If chqImageByte Is Nothing OrElse chqImageByte.Length = 0 Then
                            Dim stViewChqreq As New mdlStructureServer.ViewChqImageReq
                            stViewChqreq.DocketNo = CInt(row(cREQID))
                            g_objMDIMain.ShowActivity("Request For View Cheque Image")
                            ' If the send fails, the user is told and the handler returns without
                            ' any further change.
                            If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(stViewChqreq), MessageCodes.ImageView) = False Then
                                MsgBox("Error in sending View Cheque Image  Request")
                                Exit Sub
                            End If
                        Else
                            g_objMDIMain.DispChqImg(chqImageByte)
                            g_objMDIMain.ShowActivity("Cheque Image Displayed")
                        End If
                    Else
                        MsgBox("Image Not Available")
                    End If
                Catch ex As Exception
                    ErrorLog(ex)
                End Try
            ElseIf e.Col = Me.cfgViewAllLimit.Cols(cSUBMIT).Index Then

                ' Submit acts on the selected row (RowSel), not on e.Row.
                SumbitRequest()


            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Double-click shows the selected client's cash and FNO deposit amounts in the two status
    ''' labels.
    ''' </summary>
    Private Sub cfgViewAllLimit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgViewAllLimit.DoubleClick

        Try
            Dim strStatus As String = (CType(Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel).Item(cSTATUS), Object)).ToString


            ' Initial-limit rows have status "Created" or an empty status and no client code, so
            ' they are skipped and the labels keep their last values.
            If ((strStatus = "") OrElse (strStatus = eStatus.Created.ToString)) Then

            Else

                Me.tlpDepositCash.Text = "Deposit Cash :" & CStr(g_objLimitReqs.GetCashDepositAmt((CType(Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel).Item(cCLIENTCODE), Object)).ToString)) & " "
                Me.tlpDepositFNO.Text = "Deposit FNO :" & CStr(g_objLimitReqs.GetFnoDepositAmt((CType(Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel).Item(cCLIENTCODE), Object)).ToString)) & " "
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' F5, F6 and F7 write Approved, PartlyApproved and Rejected into the selected row's status
    ''' cell, and F4 submits. Setting a status only changes the grid; nothing reaches the server
    ''' until a submit.
    ''' </summary>
    Private Sub cfgViewAllLimit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgViewAllLimit.KeyDown

        Try

            If e.KeyCode = Keys.F5 Then
                ' The cell receives the enum value, not its text. Later comparisons call ToString,
                ' which yields the member name, so "Approved" is matched either way.
                Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel).Item(cSTATUS) = eStatus.Approved

            End If

            ''For Partly Approve
            If e.KeyCode = Keys.F6 Then
                Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel).Item(cSTATUS) = eStatus.PartlyApproved

            End If

            If e.KeyCode = Keys.F7 Then
                Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel).Item(cSTATUS) = eStatus.Rejected
            End If
            ' F4 is the keyboard version of the Submit cell button.
            If e.KeyCode = Keys.F4 Then

                SumbitRequest()

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmLimitStationForHo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub

    ''' <summary>
    ''' The combo becomes the Status column's editor in AfterFormLoad. Its items are enum values, so
    ''' a pick from it stores the enum, just as the function keys do.
    ''' </summary>
    Private Sub frmLimitStationForHo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.cmbStatus.Items.Add(eStatus.Pending)
            Me.cmbStatus.Items.Add(eStatus.Approved)
            Me.cmbStatus.Items.Add(eStatus.PartlyApproved)
            Me.cmbStatus.Items.Add(eStatus.Rejected)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once the grid settings object signals that the form has loaded. It builds the status
    ''' styles, fills the grid from g_objLimitReqs.GetAllLimits, then applies the filter.
    ''' </summary>
    Private Sub AfterFormLoad()
        Try

            ' Ticking Pending fires its CheckedChanged handler, so ApplyFilter2Grid already runs
            ' here over whatever rows exist. The call after the fill is what applies the filter to
            ' the loaded data.
            Me.chkPending.Checked = True
            ' The three named styles copy "Normal" and change only the back colour. The populate
            ' methods and UpdateApprovalLimit look them up by name, so they must exist before any
            ' row is filled.
            Dim csApproved As C1.Win.C1FlexGrid.CellStyle = cfgViewAllLimit.Styles.Add("Approved", cfgViewAllLimit.Styles("Normal"))
            csApproved.ForeColor = System.Drawing.Color.Black
            csApproved.BackColor = System.Drawing.Color.Yellow

            Dim csPartlyApproved As C1.Win.C1FlexGrid.CellStyle = cfgViewAllLimit.Styles.Add("PartlyApproved", cfgViewAllLimit.Styles("Normal"))
            csPartlyApproved.ForeColor = System.Drawing.Color.Black
            csPartlyApproved.BackColor = System.Drawing.Color.YellowGreen

            Dim csRejected As C1.Win.C1FlexGrid.CellStyle = cfgViewAllLimit.Styles.Add("Rejected", cfgViewAllLimit.Styles("Normal"))
            csRejected.ForeColor = System.Drawing.Color.Black
            csRejected.BackColor = System.Drawing.Color.Red

            Dim olist = g_objLimitReqs.GetAllLimits

            If Not IsNothing(olist) Then
                With Me.cfgViewAllLimit
                    .Cols(cSTATUS).Editor = Me.cmbStatus

                    ' Cutting Rows.Count down to the fixed rows removes any earlier data rows, so
                    ' a repeated load rebuilds the list instead of adding to it.
                    .Rows.Count = .Rows.Fixed
                    Dim iFixedRows As Integer = .Rows.Fixed
                    For i As Integer = 0 To olist.Count - 1
                        Dim objstReqLimit As mdlStructureServer.ReqLimitData = CType(olist(i), mdlStructureServer.ReqLimitData)

                        .Rows.Add()

                        ' Each request is written into the newly added last row.
                        ' PopulateParamGridAll may then add initial-limit rows after it, so the
                        ' next request always starts at the new end of the grid.
                        PopulateParamGridAll(objstReqLimit, .Rows(.Rows.Count - 1))

                    Next
                    ' The filter runs last so that both request rows and their initial-limit rows
                    ' get a visibility that matches the ticked boxes.
                    ApplyFilter2Grid()
                End With
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills one request row from server data, registers its status under a new UserData integer,
    ''' and appends the client's initial-limit rows beneath it. UpdateNewLimit calls it for requests
    ''' pushed while the form is open.
    ''' </summary>
    Private Sub PopulateParamGrid(ByVal stReqLimit As mdlStructureServer.ReqLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)

        Try
            If stReqLimit.Status.ToString() = eStatus.Approved.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("Approved")

            End If
            If stReqLimit.Status.ToString() = eStatus.PartlyApproved.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("PartlyApproved")

            End If

            If stReqLimit.Status.ToString() = eStatus.Rejected.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("Rejected")

            End If


            ' Both the App* columns and the requested columns start from the same ReqLimit values,
            ' so the approver edits the App* copy while the requested figures stay visible for
            ' comparison.
            gr.Item(cSTATUS) = stReqLimit.Status.ToString
            gr.Item(cREQID) = stReqLimit.DocketNo
            gr.Item(cCLIENTREQID) = stReqLimit.ClientReqID
            gr.Item(cAPPCASHBUY) = stReqLimit.ReqLimit.CashBuy
            gr.Item(cAPPCASHSELL) = stReqLimit.ReqLimit.CashSell

            gr.Item("AppM2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
            gr.Item("AppM2MLimitFNO") = stReqLimit.ReqLimit.M2MlimitFno
            gr.Item("AppCashMargin") = stReqLimit.ReqLimit.MarginCash
            gr.Item("AppMarginFNO") = stReqLimit.ReqLimit.MarginFno

            gr.Item(cAPPFNOEXPOSURE) = stReqLimit.ReqLimit.FNOExposure
            gr.Item(cAPPFNOOPTION) = stReqLimit.ReqLimit.FNOOption
            gr.Item(cHOREMARKS) = stReqLimit.HORemarks
            gr.Item(cBRANCHREMARKS) = stReqLimit.BranchRemarks

            gr.Item(cCASHBUY) = stReqLimit.ReqLimit.CashBuy
            gr.Item(cCASHSELL) = stReqLimit.ReqLimit.CashSell

            gr.Item("M2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
            gr.Item("M2MLimitFNO") = stReqLimit.ReqLimit.M2MlimitFno

            gr.Item(cFNOEXPOSURE) = stReqLimit.ReqLimit.FNOExposure
            gr.Item(cFNOOPTION) = stReqLimit.ReqLimit.FNOOption

            gr.Item(cCLIENTCODE) = stReqLimit.ClientCode.ToString()
            gr.Item("MarginCash") = stReqLimit.ReqLimit.MarginCash
            gr.Item("MarginFNO") = stReqLimit.ReqLimit.MarginFno

            ' Only Pending requests can be edited; a request that already has a decision is locked
            ' in the grid.
            gr.AllowEditing = (stReqLimit.Status = eStatus.Pending)

            ' A zero approval time means no approval yet, and the LimitApproved cell is then left
            ' unset.
            If (stReqLimit.iAppDateTime <> 0) Then
                gr.Item(cLIMITAPPROVED) = N2D(CUInt(stReqLimit.iAppDateTime))

            End If


            Dim col As C1.Win.C1FlexGrid.Column = Me.cfgViewAllLimit.Cols(cSUBMIT)
            col.ComboList = "..."

            Dim col1 As C1.Win.C1FlexGrid.Column = Me.cfgViewAllLimit.Cols(cCHEQUEIMAGE)
            col1.ComboList = "..."

            Me.cfgViewAllLimit.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
            Me.cfgViewAllLimit.AutoSizeCols(1, Me.cfgViewAllLimit.Cols.Count - 1, 3)
            ' UserData ties this row to its status entry. For example, if the counter was 4, this
            ' row gets 5, the Hashtable gains 5 mapped to "Pending", and the initial-limit rows
            ' added below also carry 5.
            m_iUserDataCount += 1
            gr.UserData = m_iUserDataCount


            m_HtGridUserdatainfo.Add(m_iUserDataCount, stReqLimit.Status.ToString)

            ' Only entries under key 0 in the client's request table are treated as InitLimitData,
            ' and each becomes a block of three rows under the request.
            Dim lstReqLimits As Hashtable = g_objLimitReqs.GetLimitReqs(stReqLimit.ClientCode.ToString.Trim)

            For Each dEntry As DictionaryEntry In lstReqLimits
                If (CInt(dEntry.Key) = 0) Then
                    Dim stInitLimit As mdlStructureServer.InitLimitData = CType(dEntry.Value, mdlStructureServer.InitLimitData)
                    Me.cfgViewAllLimit.Rows.Add()
                    PopulateParamGrid(stInitLimit, Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.Rows.Count - 1), False, m_iUserDataCount)

                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets each non-fixed row's visibility from the four status check boxes. Request rows are
    ''' tested on their own Status cell. Rows whose status is "Created" or empty take the status of
    ''' the request they belong to, found through UserData.
    ''' </summary>
    Private Sub ApplyFilter2Grid()

        Try


            Dim blnPending As Boolean = chkPending.Checked
            Dim blnApproved As Boolean = chkApproved.Checked
            Dim blnPartlyApproved As Boolean = chkPartlyApproved.Checked
            Dim blnRejected As Boolean = chkRejected.Checked

            For i As Integer = cfgViewAllLimit.Rows.Fixed To cfgViewAllLimit.Rows.Count - 1
                Dim gr As C1.Win.C1FlexGrid.Row = cfgViewAllLimit.Rows(i)

                ' A row is shown only if its status text matches a ticked box. For example, a
                ' "Rejected" row with only Pending ticked becomes hidden.
                gr.Visible = (CType(gr.Item(cSTATUS), Object).ToString = eStatus.Pending.ToString AndAlso blnPending) _
                    OrElse (CType(gr.Item(cSTATUS), Object).ToString = eStatus.Approved.ToString AndAlso blnApproved) _
                    OrElse (CType(gr.Item(cSTATUS), Object).ToString = eStatus.PartlyApproved.ToString AndAlso blnPartlyApproved) _
                    OrElse (CType(gr.Item(cSTATUS), Object).ToString = eStatus.Rejected.ToString AndAlso blnRejected)

                ' Initial-limit rows never match a box by their own status, so the line above
                ' hides them. This block turns them back on when the owning request's status, read
                ' from the map, has its box ticked. It only ever sets Visible to True.
                If CType(gr.Item(cSTATUS), Object).ToString = eStatus.Created.ToString OrElse CType(gr.Item(cSTATUS), Object).ToString = "" Then
                    Dim strStatus As String = GetRequestStatus(CInt(gr.UserData))
                    If strStatus = eStatus.Pending.ToString AndAlso blnPending Then
                        gr.Visible = True
                    ElseIf strStatus = eStatus.Approved.ToString AndAlso blnApproved Then
                        gr.Visible = True
                    ElseIf strStatus = eStatus.PartlyApproved.ToString AndAlso blnPartlyApproved Then
                        gr.Visible = True
                    ElseIf strStatus = eStatus.Rejected.ToString AndAlso blnRejected Then
                        gr.Visible = True
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the status text stored for a UserData integer. It gives an empty string when the key
    ''' is absent or the lookup throws, and an empty string matches none of the filter statuses.
    ''' </summary>
    Private Function GetRequestStatus(ByVal iUserdata As Integer) As String

        Dim strStatus As String = String.Empty
        Try
            If m_HtGridUserdatainfo.Contains(iUserdata) Then
                strStatus = (m_HtGridUserdatainfo(iUserdata)).ToString
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
        Return strStatus

    End Function
    ''' <summary>
    ''' Appends a three-row block for one client's initial limit: a row of initial limit values, a
    ''' row of labelled ledger and stock figures, and a blank row. The caller must already have
    ''' added the first row and pass it as gr, because this method adds the other two itself.
    ''' </summary>
    Private Sub PopulateParamGrid(ByVal stInitLimit As mdlStructureServer.InitLimitData, ByVal gr As C1.Win.C1FlexGrid.Row, ByVal EditableStatus As Boolean, ByVal iCount As Integer)

        Try
            gr.AllowEditing = EditableStatus
            ' "Created" marks the row as an initial-limit row, which lets ApplyFilter2Grid and the
            ' double-click handler tell it from a request row.
            gr.Item(cSTATUS) = eStatus.Created.ToString

            gr.Item(cAPPCASHBUY) = stInitLimit.InitLimit.CashBuy
            gr.Item(cAPPCASHSELL) = stInitLimit.InitLimit.CashSell
            gr.Item("AppM2MLimitCash") = stInitLimit.InitLimit.M2MLimitCash
            gr.Item("AppM2MLimitFNO") = stInitLimit.InitLimit.M2MlimitFno
            gr.Item("AppCashMargin") = stInitLimit.InitLimit.MarginCash
            gr.Item("AppMarginFNO") = stInitLimit.InitLimit.MarginFno

            gr.Item(cAPPFNOEXPOSURE) = stInitLimit.InitLimit.FNOExposure
            gr.Item(cAPPFNOOPTION) = stInitLimit.InitLimit.FNOOption

            ' All three rows take the owning request's integer, so filtering and
            ' UpdateApprovalLimit's hiding loop treat the block as one unit.
            gr.UserData = iCount


            ' gr is reassigned to the new last row, so everything after this writes to the second
            ' row of the block.
            Me.cfgViewAllLimit.Rows.Add()
            gr = cfgViewAllLimit.Rows(Me.cfgViewAllLimit.Rows.Count - 1)


            gr.AllowEditing = EditableStatus
            ' These cells are addressed by position 0 to 12, not by column key. Reordering or
            ' removing grid columns changes which headings these labelled values appear under.
            gr.Item(0) = ""
            gr.Item(1) = ""
            gr.Item(2) = "CASH LED=" + stInitLimit.CashLedger.ToString
            gr.Item(3) = "FNO LED= " + stInitLimit.FNOLedger.ToString
            gr.Item(4) = "UNCLEAR CHQCASH=" & stInitLimit.UnclearChqcash.ToString
            gr.Item(5) = "UNCLEARCHQFNO=" & stInitLimit.UnclearChqFNO.ToString
            gr.Item(6) = "CLIENTTYPE=" & stInitLimit.ClientType.ToString
            gr.Item(7) = "TRADING=" & stInitLimit.Trading.ToString
            gr.Item(8) = "CashStockMargin=" & stInitLimit.CashstockMargin.ToString
            gr.Item(9) = "ClientDpStock=" & stInitLimit.ClientDpStock.ToString
            gr.Item(10) = "FNOStock=" & stInitLimit.FNOStock.ToString
            gr.Item(11) = "FNOMargin=" & stInitLimit.FNOMargin.ToString
            gr.Item(12) = "EnceptionandViolataion=" & stInitLimit.ExptAndViolation.ToString

            gr.UserData = iCount

            ' The third row only blanks its first two cells and carries the shared UserData and
            ' the editable flag.
            Me.cfgViewAllLimit.Rows.Add()
            gr = cfgViewAllLimit.Rows(Me.cfgViewAllLimit.Rows.Count - 1)
            gr.Item(0) = ""
            gr.Item(1) = ""
            gr.UserData = iCount

            gr.AllowEditing = EditableStatus


        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Fills a request row much like PopulateParamGrid, but it assigns no UserData, records nothing
    ''' in the status map and adds no initial-limit rows.
    ''' </summary>
    Private Sub PopulateParamGrid1(ByVal stReqLimit As mdlStructureServer.ReqLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)

        Try
            If stReqLimit.Status.ToString() = eStatus.Approved.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("Approved")

            End If
            If stReqLimit.Status.ToString() = eStatus.PartlyApproved.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("PartlyApproved")

            End If

            If stReqLimit.Status.ToString() = eStatus.Rejected.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("Rejected")

            End If


            gr.Item(cSTATUS) = stReqLimit.Status.ToString
            gr.Item(cREQID) = stReqLimit.DocketNo
            gr.Item(cCLIENTREQID) = stReqLimit.ClientReqID

            gr.Item(cCLIENTCODE) = stReqLimit.ClientCode.ToString()
            gr.Item(cAPPCASHBUY) = stReqLimit.ReqLimit.CashBuy
            gr.Item(cAPPCASHSELL) = stReqLimit.ReqLimit.CashSell
            gr.Item("AppM2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
            gr.Item("AppM2MLimitFNO") = stReqLimit.ReqLimit.M2MlimitFno
            gr.Item("AppCashMargin") = stReqLimit.ReqLimit.MarginCash
            gr.Item("AppMarginFNO") = stReqLimit.ReqLimit.MarginFno
            gr.Item(cAPPFNOEXPOSURE) = stReqLimit.ReqLimit.FNOExposure
            gr.Item(cAPPFNOOPTION) = stReqLimit.ReqLimit.FNOOption
            gr.Item(cHOREMARKS) = stReqLimit.HORemarks
            gr.Item(cBRANCHREMARKS) = stReqLimit.BranchRemarks

            gr.Item(cCASHBUY) = stReqLimit.ReqLimit.CashBuy
            gr.Item(cCASHSELL) = stReqLimit.ReqLimit.CashSell
            gr.Item("M2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
            gr.Item("M2MLimitFNO") = stReqLimit.ReqLimit.M2MlimitFno
            gr.Item(cFNOEXPOSURE) = stReqLimit.ReqLimit.FNOExposure
            gr.Item(cFNOOPTION) = stReqLimit.ReqLimit.FNOOption
            gr.Item("MarginCash") = stReqLimit.ReqLimit.MarginCash
            gr.Item("MarginFNO") = stReqLimit.ReqLimit.MarginFno


            ' Here editability follows whether a cheque image has been added, not whether the
            ' request is pending.
            gr.AllowEditing = stReqLimit.isChqImageAdded
            ' The approval time is written only when both the created and approval values are
            ' non-zero, and only its time of day is kept.
            If (stReqLimit.iLimitcreated <> 0 AndAlso stReqLimit.iAppDateTime <> 0) Then
                gr.Item(cLIMITAPPROVED) = N2D(CUInt(stReqLimit.iAppDateTime)).TimeOfDay
            End If


            ' ComboList is set on the whole row here rather than on the Submit and ChequeImage
            ' columns.
            Dim col As C1.Win.C1FlexGrid.Row = gr
            col.ComboList = "..."


        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Used by AfterFormLoad for the initial fill. It matches PopulateParamGrid, but it also writes
    ''' the row's client deposit amounts to the status labels and skips the initial-limit rows when
    ''' the client has no request table.
    ''' </summary>
    Public Sub PopulateParamGridAll(ByVal stReqLimit As mdlStructureServer.ReqLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)

        Try
            If stReqLimit.Status.ToString() = eStatus.Approved.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("Approved")

            End If
            If stReqLimit.Status.ToString() = eStatus.PartlyApproved.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("PartlyApproved")

            End If

            If stReqLimit.Status.ToString() = eStatus.Rejected.ToString() Then
                gr.Style = Me.cfgViewAllLimit.Styles("Rejected")

            End If


            gr.Item(cSTATUS) = stReqLimit.Status.ToString
            gr.Item(cREQID) = stReqLimit.DocketNo
            gr.Item(cCLIENTREQID) = stReqLimit.ClientReqID
            gr.Item(cAPPCASHBUY) = stReqLimit.ReqLimit.CashBuy
            gr.Item(cAPPCASHSELL) = stReqLimit.ReqLimit.CashSell
            gr.Item("AppM2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
            gr.Item("AppM2MLimitFNO") = stReqLimit.ReqLimit.M2MlimitFno
            gr.Item("AppCashMargin") = stReqLimit.ReqLimit.MarginCash
            gr.Item("AppMarginFNO") = stReqLimit.ReqLimit.MarginFno
            gr.Item(cAPPFNOEXPOSURE) = stReqLimit.ReqLimit.FNOExposure
            gr.Item(cAPPFNOOPTION) = stReqLimit.ReqLimit.FNOOption
            gr.Item(cHOREMARKS) = stReqLimit.HORemarks
            gr.Item(cBRANCHREMARKS) = stReqLimit.BranchRemarks

            'Keeps the request info for the double click on the parent form.
            m_iUserDataCount = m_iUserDataCount + 1
            ' The counter is advanced and stored before the map entry is added, so the row and its
            ' map key always hold the same integer.
            gr.UserData = m_iUserDataCount
            m_HtGridUserdatainfo.Add(m_iUserDataCount, stReqLimit.Status.ToString)
            gr.Item(cCLIENTCODE) = stReqLimit.ClientCode.ToString()
            gr.AllowEditing = (stReqLimit.Status = eStatus.Pending)

            If (stReqLimit.iAppDateTime <> 0) Then
                gr.Item(cLIMITAPPROVED) = N2D(CUInt(stReqLimit.iAppDateTime))

            End If


            Dim lstReqLimits As Hashtable = g_objLimitReqs.GetLimitReqs(stReqLimit.ClientCode.ToString.Trim)
            ' The labels are overwritten for every row loaded, so after the fill they show the
            ' deposits of the last client loaded.
            Me.tlpDepositCash.Text = "Deposit Cash :" & CStr(g_objLimitReqs.GetCashDepositAmt((CType(gr.Item(cCLIENTCODE), Object)).ToString)) & " "
            Me.tlpDepositFNO.Text = "Deposit FNO :" & CStr(g_objLimitReqs.GetFnoDepositAmt((CType(gr.Item(cCLIENTCODE), Object)).ToString)) & " "
            ' GetLimitReqs may return Nothing for a client, and then no initial-limit block is
            ' added.
            If Not lstReqLimits Is Nothing Then
                With Me.cfgViewAllLimit
                    Dim i As Integer = .Rows.Count - 1

                    For Each dEntry As DictionaryEntry In lstReqLimits
                        If (CInt(dEntry.Key) = 0) Then
                            Dim stInitLimit As mdlStructureServer.InitLimitData = CType(dEntry.Value, mdlStructureServer.InitLimitData)
                            .Rows.Add()
                            PopulateParamGrid(stInitLimit, .Rows(.Rows.Count - 1), False, m_iUserDataCount)
                        End If
                    Next
                End With

            End If

            Dim col As C1.Win.C1FlexGrid.Column = Me.cfgViewAllLimit.Cols(cSUBMIT)
            col.ComboList = "..."

            Dim col1 As C1.Win.C1FlexGrid.Column = Me.cfgViewAllLimit.Cols(cCHEQUEIMAGE)
            col1.ComboList = "..."


            Me.cfgViewAllLimit.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always


            Me.cfgViewAllLimit.AutoSizeCols(1, Me.cfgViewAllLimit.Cols.Count - 1, 3)


        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the grid row whose ReqID cell equals the docket number, searching from row 0 with a
    ''' full, case-insensitive match and no wrap. FlexGrid's FindRow gives -1 when there is no
    ''' match, and UpdateApprovalLimit checks for that.
    ''' </summary>
    Public Function FindReqIDRow(ByVal ReqID As Integer) As Integer

        Try
            Dim iColReqIDIndex As Short = CShort(Me.cfgViewAllLimit.Cols(cREQID).Index)
            Return Me.cfgViewAllLimit.FindRow(CStr(ReqID), 0, CInt(iColReqIDIndex), False, True, False)

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function
    Public Function FindReqIDRow1(ByVal ReqID As Integer) As Integer

        Try
            Dim iColReqIDIndex As Short = CShort(Me.cfgViewAllLimit.Cols(cREQID).Index)

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Sends the selected row's decision to the server as an UpdateStatusHo message. Approved and
    ''' PartlyApproved send the App* figures; Rejected sends zeros. Any other status is refused with
    ''' a message and the filter is re-applied.
    ''' </summary>
    Private Sub SumbitRequest()
        Try

            Dim row As C1.Win.C1FlexGrid.Row = Me.cfgViewAllLimit.Rows(Me.cfgViewAllLimit.RowSel)

            Dim stUpdateStatus As New mdlStructureServer.UpdateStatusHo
            Dim blnRejectCheck As Boolean = False
            Dim strGroupID As String
            ' The client's group id is looked up once and attached to any message this submit
            ' sends.
            strGroupID = g_objLimitReqs.GetGroupID(CStr(row.Item(cCLIENTCODE)))
            Dim fTotalLimit As Single = Conv2Sng(row.Item(cAPPCASHBUY)) + Conv2Sng(row.Item(cAPPCASHSELL)) + Conv2Sng(row.Item("AppM2MLimitCash")) + Conv2Sng(row.Item(cAPPFNOEXPOSURE)) + Conv2Sng(row.Item(cAPPFNOOPTION)) + Conv2Sng(row.Item("AppM2MLimitFNO")) + Conv2Sng(row.Item("AppCashMargin")) + Conv2Sng(row.Item("AppMarginFNO"))
            ' The status cell may hold an enum value or text, so it is read through ToString and
            ' converted back with GetStatus.
            stUpdateStatus.status = GetStatus(row.Item(cSTATUS).ToString)
            stUpdateStatus.ClientCode = CStr(row.Item(cCLIENTCODE))
            stUpdateStatus.ReqIDClient = Conv2Int(row.Item(cCLIENTREQID))
            ' All eight approved amounts must be zero or more before anything is sent. In this
            ' branch a negative amount only shows the message and leaves the status cell as the
            ' user set it.
            If stUpdateStatus.status = eStatus.Approved Then

                If ((Conv2Sng(row.Item(cAPPCASHBUY)) >= 0) AndAlso (Conv2Sng(row.Item(cAPPCASHSELL)) >= 0)) Then
                    If (Conv2Sng(row.Item("AppM2MLimitCash")) >= 0) Then
                        If (Conv2Sng(row.Item(cAPPFNOEXPOSURE)) >= 0) Then

                            If (Conv2Sng(row.Item(cAPPFNOOPTION)) >= 0 AndAlso Conv2Sng(row.Item("AppM2MLimitFNO")) >= 0 AndAlso Conv2Sng(row.Item("AppCashMargin")) >= 0 AndAlso Conv2Sng(row.Item("AppMarginFNO")) >= 0) Then


                                stUpdateStatus.DocketNo = Conv2Int(row.Item(cREQID))
                                stUpdateStatus.AppLimit.CashBuy = Conv2Sng(row.Item(cAPPCASHBUY))
                                stUpdateStatus.AppLimit.CashSell = Conv2Sng(row.Item(cAPPCASHSELL))
                                stUpdateStatus.AppLimit.M2MLimitCash = Conv2Sng(row.Item("AppM2MLimitCash"))
                                stUpdateStatus.AppLimit.M2MlimitFno = Conv2Sng(row.Item("AppM2MLimitFNO"))

                                stUpdateStatus.AppLimit.MarginCash = Conv2Sng(row.Item("AppCashMargin"))
                                stUpdateStatus.AppLimit.MarginFno = Conv2Sng(row.Item("AppMarginFNO"))

                                stUpdateStatus.AppLimit.FNOExposure = Conv2Sng(row.Item(cAPPFNOEXPOSURE))
                                stUpdateStatus.AppLimit.FNOOption = Conv2Sng(row.Item(cAPPFNOOPTION))
                                stUpdateStatus.ApproveBy = gblVar.UserID.ToString()
                                stUpdateStatus.GroupID = strGroupID
                                ' On a successful send, the row is editable only if its status
                                ' still reads Pending, so an approved or rejected row is locked
                                ' after it is sent.
                                If SendData2Server(Struct2Bytes(stUpdateStatus), MessageCodes.UpdateStatusByHo) Then
                                    row.AllowEditing = (row.Item(cSTATUS).ToString = eStatus.Pending.ToString)
                                Else
                                    ' If the send fails, the status goes back to Pending, which
                                    ' makes the user choose again before the next submit.
                                    row.Item(cSTATUS) = eStatus.Pending.ToString
                                End If
                            Else
                                MsgBox("Amont Can not be Negative.Enter Amount Again")

                            End If
                        Else
                            MsgBox("Amont Can not be Negative.Enter Amount Again")

                        End If
                    Else
                        MsgBox("Amont Can not be Negative.Enter Amount Again")

                    End If
                Else
                    MsgBox("Amont Can not be Negative.Enter Amount Again")

                End If
            ElseIf stUpdateStatus.status = eStatus.PartlyApproved Then

                ' Same checks as Approve, but a negative amount here also resets the status cell
                ' to Pending.
                If ((Conv2Sng(row.Item(cAPPCASHBUY)) >= 0) AndAlso (Conv2Sng(row.Item(cAPPCASHSELL)) >= 0)) Then
                    If (Conv2Sng(row.Item("AppM2MLimitCash")) >= 0) Then

                        If (Conv2Sng(row.Item(cAPPFNOEXPOSURE)) >= 0) Then


                            If (Conv2Sng(row.Item(cAPPFNOOPTION)) >= 0 AndAlso Conv2Sng(row.Item("AppM2MLimitFNO")) >= 0 AndAlso Conv2Sng(row.Item("AppCashMargin")) >= 0 AndAlso Conv2Sng(row.Item("AppMarginFNO")) >= 0) Then


                                stUpdateStatus.DocketNo = Conv2Int(row.Item(cREQID))
                                stUpdateStatus.AppLimit.CashBuy = Conv2Sng(row.Item(cAPPCASHBUY))
                                stUpdateStatus.AppLimit.CashSell = Conv2Sng(row.Item(cAPPCASHSELL))
                                stUpdateStatus.AppLimit.M2MLimitCash = Conv2Sng(row.Item("AppM2MLimitCash"))
                                stUpdateStatus.AppLimit.M2MlimitFno = Conv2Sng(row.Item("AppM2MLimitFNO"))

                                stUpdateStatus.AppLimit.MarginCash = Conv2Sng(row.Item("AppCashMargin"))
                                stUpdateStatus.AppLimit.MarginFno = Conv2Sng(row.Item("AppMarginFNO"))

                                stUpdateStatus.AppLimit.FNOExposure = Conv2Sng(row.Item(cAPPFNOEXPOSURE))
                                stUpdateStatus.AppLimit.FNOOption = Conv2Sng(row.Item(cAPPFNOOPTION))
                                stUpdateStatus.ApproveBy = gblVar.UserID.ToString()
                                stUpdateStatus.GroupID = strGroupID
                                If SendData2Server(Struct2Bytes(stUpdateStatus), MessageCodes.UpdateStatusByHo) Then
                                    row.AllowEditing = (row.Item(cSTATUS).ToString = eStatus.Pending.ToString)
                                Else
                                    row.Item(cSTATUS) = eStatus.Pending.ToString
                                End If
                            Else
                                MsgBox("Amou0nt Can not be Negative.Enter Amount Again")
                                row.Item(cSTATUS) = eStatus.Pending.ToString
                            End If
                        Else
                            MsgBox("Amou0nt Can not be Negative.Enter Amount Again")
                            row.Item(cSTATUS) = eStatus.Pending.ToString
                        End If
                    Else
                        MsgBox("Amou0nt Can not be Negative.Enter Amount Again")
                        row.Item(cSTATUS) = eStatus.Pending.ToString
                    End If
                Else
                    MsgBox("Amou0nt Can not be Negative.Enter Amount Again")
                    row.Item(cSTATUS) = eStatus.Pending.ToString
                End If

            ElseIf stUpdateStatus.status = eStatus.Rejected Then
                ' Rejection still requires non-negative amounts in the grid, even though the
                ' figures it sends are all zero.
                If ((Conv2Sng(row.Item(cAPPCASHBUY)) >= 0) AndAlso (Conv2Sng(row.Item(cAPPCASHSELL)) >= 0)) Then
                    If (Conv2Sng(row.Item("AppM2MLimitCash")) >= 0) Then
                        If (Conv2Sng(row.Item(cAPPFNOEXPOSURE)) >= 0) Then

                            If (Conv2Sng(row.Item(cAPPFNOOPTION)) >= 0 AndAlso Conv2Sng(row.Item("AppM2MLimitFNO")) >= 0 AndAlso Conv2Sng(row.Item("AppCashMargin")) >= 0 AndAlso Conv2Sng(row.Item("AppMarginFNO")) >= 0) Then


                                stUpdateStatus.DocketNo = Conv2Int(row.Item(cREQID))
                                ' Every approved amount is sent as 0 for a rejection, whatever the
                                ' grid cells hold.
                                stUpdateStatus.AppLimit.CashBuy = 0
                                stUpdateStatus.AppLimit.CashSell = 0
                                stUpdateStatus.AppLimit.M2MLimitCash = 0
                                stUpdateStatus.AppLimit.M2MlimitFno = 0

                                stUpdateStatus.AppLimit.MarginCash = 0
                                stUpdateStatus.AppLimit.MarginFno = 0


                                stUpdateStatus.AppLimit.FNOExposure = 0
                                stUpdateStatus.AppLimit.FNOOption = 0
                                stUpdateStatus.ApproveBy = gblVar.UserID.ToString()
                                stUpdateStatus.GroupID = strGroupID

                                If SendData2Server(Struct2Bytes(stUpdateStatus), MessageCodes.UpdateStatusByHo) Then
                                    row.AllowEditing = (row.Item(cSTATUS).ToString = eStatus.Pending.ToString)
                                Else
                                    row.Item(cSTATUS) = eStatus.Pending.ToString
                                End If
                            Else
                                MsgBox("Amount Can not be Negative.Enter Amount Again")
                                row.Item(cSTATUS) = eStatus.Pending.ToString
                            End If
                        Else


                            MsgBox("Amount Can not be Negative.Enter Amount Again")
                            row.Item(cSTATUS) = eStatus.Pending.ToString


                        End If
                    Else
                        MsgBox("Amount Can not be Negative.Enter Amount Again")
                        row.Item(cSTATUS) = eStatus.Pending.ToString
                    End If
                Else
                    MsgBox("Amount Can not be Negative.Enter Amount Again")
                    row.Item(cSTATUS) = eStatus.Pending.ToString
                End If
            Else
                ' Pending, Created or any status other than the three decisions cannot be sent.
                ' Re-filtering refreshes the view after the refusal.
                MsgBox("Request is still pending. Cannot send")
                Me.ApplyFilter2Grid()
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Delegate used to re-enter UpdateNewLimit on the UI thread.
    ''' </summary>
    Private Delegate Sub dgUpdateNewLimit(ByVal stLimitReq As mdlStructureServer.ReqLimitData)
    ''' <summary>
    ''' Adds a request row for a new limit pushed by the server. The row's visibility is not
    ''' recalculated here, so it follows the next ApplyFilter2Grid call.
    ''' </summary>
    Public Sub UpdateNewLimit(ByVal stLimitReq As mdlStructureServer.ReqLimitData)
        Try

            ' Server callbacks can arrive off the UI thread. Invoke runs this same method again on
            ' the form's thread, and that second pass takes the Else branch.
            If (Me.InvokeRequired()) Then
                Me.Invoke(New dgUpdateNewLimit(AddressOf UpdateNewLimit), New Object() {stLimitReq})
            Else
                ' Rows.Add returns the new row, which is handed straight to PopulateParamGrid, and
                ' the initial-limit rows then follow it.
                PopulateParamGrid(stLimitReq, Me.cfgViewAllLimit.Rows.Add())
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgUpdateApprovalLimit(ByVal stLimitReq As mdlStructureServer.UpdateStatusHo)
    ''' <summary>
    ''' Applies a status decision pushed by the server to the matching request row: style, status,
    ''' editability, approval time and approved amounts. It then hides that request's block if the
    ''' new status is not among the ticked filters.
    ''' </summary>
    Public Sub UpdateApprovalLimit(ByVal stLimitReq As mdlStructureServer.UpdateStatusHo)
        Dim idex As Integer
        Dim i As Integer
        Try

            If (Me.InvokeRequired()) Then
                Me.Invoke(New dgUpdateApprovalLimit(AddressOf UpdateApprovalLimit), New Object() {stLimitReq})
            Else

                ' Rows are matched on the docket number in the ReqID column. When no row matches,
                ' nothing is updated and idex keeps its default of 0.
                Dim iRowTobeModified As Integer = FindReqIDRow(stLimitReq.DocketNo)
                If (iRowTobeModified <> -1) Then


                    If stLimitReq.status.ToString() = eStatus.Approved.ToString() Then
                        Me.cfgViewAllLimit.Rows(iRowTobeModified).Style = Me.cfgViewAllLimit.Styles("Approved")

                    End If
                    If stLimitReq.status.ToString() = eStatus.PartlyApproved.ToString() Then
                        Me.cfgViewAllLimit.Rows(iRowTobeModified).Style = Me.cfgViewAllLimit.Styles("PartlyApproved")

                    End If

                    If stLimitReq.status.ToString() = eStatus.Rejected.ToString() Then
                        Me.cfgViewAllLimit.Rows(iRowTobeModified).Style = Me.cfgViewAllLimit.Styles("Rejected")
                    End If

                    ' The row's UserData is read first, so the status map and the hiding loop
                    ' below can address the whole block, initial-limit rows included.
                    idex = CInt(Me.cfgViewAllLimit.Rows(iRowTobeModified).UserData)
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item(cSTATUS) = stLimitReq.status.ToString
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).AllowEditing = (stLimitReq.status.ToString() = eStatus.Pending.ToString())


                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item(cLIMITAPPROVED) = N2D(CUInt(stLimitReq.iAppDateTime))
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item(cAPPCASHBUY) = stLimitReq.AppLimit.CashBuy
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item(cAPPCASHSELL) = stLimitReq.AppLimit.CashSell
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item(cAPPFNOEXPOSURE) = stLimitReq.AppLimit.FNOExposure
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item(cAPPFNOOPTION) = stLimitReq.AppLimit.FNOOption
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item("AppM2MLimitCash") = stLimitReq.AppLimit.M2MLimitCash
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item("AppM2MLimitFNO") = stLimitReq.AppLimit.M2MlimitFno
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item("AppCashMargin") = stLimitReq.AppLimit.MarginCash
                    Me.cfgViewAllLimit.Rows(iRowTobeModified).Item("AppMarginFNO") = stLimitReq.AppLimit.MarginFno
                    ' Updating the map keeps the initial-limit rows in step with their request the
                    ' next time ApplyFilter2Grid runs.
                    If m_HtGridUserdatainfo.Contains(idex) Then
                        m_HtGridUserdatainfo(idex) = CStr(stLimitReq.status.ToString)
                    End If

                End If

                ' Only currently visible rows are checked. Rows already hidden stay hidden, and
                ' rows of other requests keep their visibility.
                Dim iRowToBeHidden As Integer = 0
                For i = cfgViewAllLimit.Rows.Fixed To cfgViewAllLimit.Rows.Count - 1
                    iRowToBeHidden = 0
                    Dim gr As C1.Win.C1FlexGrid.Row = cfgViewAllLimit.Rows(i)
                    If gr.Visible = True Then


                        iRowToBeHidden = CInt(gr.UserData)
                        ' The empty branches mean the new status has its box ticked, so nothing is
                        ' hidden.
                        If CType(stLimitReq.status.ToString(), Object).ToString() = eStatus.Pending.ToString() AndAlso chkPending.Checked Then
                        ElseIf CType(stLimitReq.status.ToString(), Object).ToString() = eStatus.Approved.ToString() AndAlso chkApproved.Checked Then
                        ElseIf CType(stLimitReq.status.ToString(), Object).ToString() = eStatus.PartlyApproved.ToString() AndAlso chkPartlyApproved.Checked Then
                        ElseIf CType(stLimitReq.status.ToString(), Object).ToString() = eStatus.Rejected.ToString() AndAlso chkRejected.Checked Then
                        Else
                            ' Hides every row that shares the updated request's UserData. For
                            ' example, with only Pending ticked and a docket now Approved whose
                            ' request carries 7, the request row and its three initial-limit rows
                            ' (all 7) are hidden.
                            gr.Visible = iRowToBeHidden <> idex

                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub



End Class
