' Shows limit requests in two C1FlexGrid grids: cfgViewAllLimit lists every request, and
' cfgSingleClient lists one client's requests after a double-click on the main grid. The initial
' fill runs when m_objGridViewAllLimits raises AfterFormLoad. That step adds the status row
' styles, writes the limit totals, loads all requests through PopulateParamGrid and then applies
' the status-checkbox filter. The public UpdateNewLimit, UpdateNewLimitByHo and UpdateLimit
' methods may be called from other threads; they marshal onto the form's thread and then append
' rows or update rows found by their ReqID (docket number). Ellipsis buttons in either grid show a
' cheque image from g_objLimitReqs, or send a view-image request to the server when no image bytes
' are held yet.
Imports C1.Win.C1FlexGrid
Imports ClassLibrary.mdlCommon
Imports LimitStructure.mdlStructureServer
Imports GridSettings
Public Class frmViewAllLimit
    Private m_ReportType As eViewReportType
    Private m_sTitle As String
    ''' <summary>
    ''' Signatures that let the public update methods re-invoke themselves on the form's thread
    ''' through Me.Invoke.
    ''' </summary>
    Private Delegate Sub dgUpdateLimit(ByVal stLimitReq As UpdateStatusHo)
    Private Delegate Sub dgUpdateNewLimit(ByVal stLimitReq As ReqLimitData)
    Private Delegate Sub dg_UpdateNewLimitByHo(ByVal stLimitReq As ReqLimitData)

    ''' <summary>
    ''' Grid settings for the main grid; its AfterFormLoad event, hooked in the constructor,
    ''' performs the first load of all requests.
    ''' </summary>
    Private m_objGridViewAllLimits As New clsGridSettings

    Private m_objGridSingleClient As New clsGridSettings
    Private m_objInfoGrid As New clsGridSettings
    Public Property ReportView() As eViewReportType
        Get
            Return m_ReportType
        End Get
        Set(ByVal value As eViewReportType)
            m_ReportType = value
        End Set
    End Property
    ''' <summary>
    ''' Setting the title also changes the form caption, so both always show the same text.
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

    ''' <summary>
    ''' The settings objects are wired after InitializeComponent because the grids and their Tag
    ''' values exist only after it runs; each grid's Tag must be set, since its ToString becomes the
    ''' settings GridName.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim objFormSettings As New clsFormSettings
        objFormSettings.ParentForm = Me
        objFormSettings.FormName = Me.Name
        objFormSettings.UserId = gblVar.UserID
        m_objGridViewAllLimits.ParentForm = Me
        m_objGridViewAllLimits.GridName = cfgViewAllLimit.Tag.ToString()
        m_objGridViewAllLimits.Grid = cfgViewAllLimit
        m_objGridViewAllLimits.UserId = gblVar.UserID
        m_objGridViewAllLimits.CloseOnEscapeKey = False
        ' Styles and data are loaded in this handler, not in the form's Load event, so the grid is
        ' filled only once its settings object signals it.
        AddHandler m_objGridViewAllLimits.AfterFormLoad, AddressOf AfterFormLoad
        m_objGridSingleClient.ParentForm = Me
        m_objGridSingleClient.GridName = cfgSingleClient.Tag.ToString()
        m_objGridSingleClient.Grid = cfgSingleClient
        m_objGridSingleClient.UserId = gblVar.UserID
        m_objGridSingleClient.CloseOnEscapeKey = False

    End Sub
    ''' <summary>
    ''' Shared handler for all four status checkboxes: any toggle re-evaluates every row's
    ''' visibility.
    ''' </summary>
    Private Sub chkPending_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPending.CheckedChanged, chkApproved.CheckedChanged, chkPartlyApproved.CheckedChanged, chkRejected.CheckedChanged
        Try
            ApplyFilter2Grid()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fires from the ellipsis button that PopulateParamGrid puts on main-grid rows.
    ''' </summary>
    Private Sub cfgViewAllLimit_CellButtonClick(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgViewAllLimit.CellButtonClick
        Dim dr As Row
        Try

            dr = cfgViewAllLimit.Rows(e.Row)
            ' The image is looked up by client code plus the client's own request ID, while the
            ' server request below is keyed by the docket number from the ReqID column.
            If g_objLimitReqs.IsChqImgAdded(CStr(dr.Item("ClientCode")), CInt(dr.Item("ClientReqID"))) = True Then
                Dim bytImage As Byte()

                bytImage = g_objLimitReqs.GetChqImage(CStr(dr.Item("ClientCode")), CInt(dr.Item("ClientReqID")))
                ' A null or empty byte array means the image is known to exist but is not held
                ' yet, so only a request is sent here; this handler does not display the reply.
                If bytImage Is Nothing OrElse bytImage.Length = 0 Then
                    'Request for Image
                    Dim objViewCHImageReq As ViewChqImageReq
                    objViewCHImageReq = New ViewChqImageReq
                    objViewCHImageReq.DocketNo = CInt(dr.Item("ReqID"))
                    g_objMDIMain.ShowActivity("Request For View Cheque Image")
                    If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objViewCHImageReq), MessageCodes.ImageView) = False Then
                        MsgBox("Error in sending View Cheque Image  Request")
                    End If
                Else
                    g_objMDIMain.DispChqImg(bytImage)
                    g_objMDIMain.ShowActivity("Cheque Image Displayed")
                End If

            Else
                MsgBox("Image Not Available")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Double-clicking the main grid loads every request of the selected row's client into
    ''' cfgSingleClient and shows that client's cash and FNO deposits in the labels.
    ''' </summary>
    Private Sub cfgViewAllLimit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgViewAllLimit.DoubleClick
        Try
            Dim oReqLimitDict As Hashtable
            Dim _oDayReqLMTimgCH As DayReqWithChqImage
            ' RowSel is the selected row, so the client shown is the one under the selection, not
            ' necessarily the clicked cell.
            oReqLimitDict = g_objLimitReqs.GetLimitReqs(cfgViewAllLimit.Rows(cfgViewAllLimit.RowSel).Item("ClientCode").ToString)
            tlpDepositCash.Text = "Deposit Cash :" & g_objLimitReqs.GetCashDepositAmt(cfgViewAllLimit.Rows(cfgViewAllLimit.RowSel).Item("ClientCode").ToString) & " "
            tlpDepositFNO.Text = "Deposit FNO :" & g_objLimitReqs.GetFnoDepositAmt(cfgViewAllLimit.Rows(cfgViewAllLimit.RowSel).Item("ClientCode").ToString) & " "
            If oReqLimitDict IsNot Nothing Then
                With cfgSingleClient
                    ' Shrinking to the fixed rows first drops the previous client's rows, so the
                    ' following resize adds only blank rows.
                    .Rows.Count = .Rows.Fixed
                    ' One row fewer than the entry count is reserved because the entry keyed 0 is
                    ' skipped below; for example, 4 entries including key 0 give 3 data rows. Row
                    ' order follows Hashtable enumeration, which is not key order.
                    .Rows.Count = .Rows.Fixed + oReqLimitDict.Count - 1
                    Dim iGridinx As Integer = .Rows.Fixed
                    For Each objCol As DictionaryEntry In oReqLimitDict
                        If CInt(objCol.Key) <> 0 Then
                            _oDayReqLMTimgCH = CType(objCol.Value, DayReqWithChqImage)
                            PopulateParamGrid(_oDayReqLMTimgCH.LimitReq, .Rows(iGridinx))
                            iGridinx += 1
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Re-enables the menu item that opens this form, so the view can be opened again once this
    ''' instance closes.
    ''' </summary>
    Private Sub frmViewAllLimit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_objMDIMain.mnuViewAllLimit.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the row styles, fills the limit summary labels, loads every request into the main
    ''' grid and applies the checkbox filter.
    ''' </summary>
    Private Sub AfterFormLoad()
        Try
            Dim sty As C1.Win.C1FlexGrid.CellStyle
            ' Each style is based on the grid's Normal style with only the colours changed; the
            ' style names must match the ones PopulateParamGrid and UpdateLimit look up.
            sty = cfgViewAllLimit.Styles.Add("Approved", cfgViewAllLimit.Styles("Normal"))
            sty.ForeColor = Color.Black
            sty.BackColor = Color.Yellow

            sty = cfgViewAllLimit.Styles.Add("PartlyApproved", cfgViewAllLimit.Styles("Normal"))
            sty.ForeColor = Color.Black
            sty.BackColor = Color.YellowGreen

            sty = cfgViewAllLimit.Styles.Add("Rejected", cfgViewAllLimit.Styles("Normal"))
            sty.ForeColor = Color.Black
            sty.BackColor = Color.Red

            ' The single-client grid gets styles with the same names, also based on the main
            ' grid's Normal style.
            sty = cfgSingleClient.Styles.Add("Approved", cfgViewAllLimit.Styles("Normal"))
            sty.ForeColor = Color.Black
            sty.BackColor = Color.Yellow

            sty = cfgSingleClient.Styles.Add("PartlyApproved", cfgViewAllLimit.Styles("Normal"))
            sty.ForeColor = Color.Black
            sty.BackColor = Color.YellowGreen

            sty = cfgSingleClient.Styles.Add("Rejected", cfgViewAllLimit.Styles("Normal"))
            sty.ForeColor = Color.Black
            sty.BackColor = Color.Red
            Dim dayappamt As Long
            Dim totallimit As Long
            ' A failure in the totals is logged here, so the grid below is still loaded.
            Try

                dayappamt = g_objLimitReqs.GetDayAppAmt()
                totallimit = GetLoginIDWiseLimitAmt()
                ' The total is appended to the label's existing text, which serves as its caption.
                tlpTotalLimit.Text = tlpTotalLimit.Text + (totallimit).ToString

                tlpLimitAvailed.Text = "Limit Availed : " + dayappamt.ToString
                ' Available is total minus the amount already availed today, e.g. 1000000 - 250000
                ' = 750000.
                tlpAvailableLimit.Text = "Limit Available :" + (((totallimit) - dayappamt).ToString)

            Catch ex As Exception
                ErrorLog(ex)
            End Try

            Dim lclLimitRequests As ArrayList
            lclLimitRequests = g_objLimitReqs.GetAllLimits()


            If IsNothing(lclLimitRequests) = False Then
                With cfgViewAllLimit
                    ' Resetting to the fixed rows and then resizing replaces any earlier rows with
                    ' exactly one blank row per request.
                    .Rows.Count = .Rows.Fixed
                    .Rows.Count = .Rows.Fixed + lclLimitRequests.Count
                    Dim iGridinx As Integer = .Rows.Fixed

                    For intNdx As Integer = 0 To lclLimitRequests.Count - 1
                        PopulateParamGrid(CType(lclLimitRequests(intNdx), ReqLimitData), .Rows(iGridinx))
                        iGridinx += 1
                    Next

                End With
                ' Run after the fill so rows of unchecked statuses start hidden; when GetAllLimits
                ' returns Nothing the grid is left untouched and no filter is applied.
                ApplyFilter2Grid()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a main-grid row only when its Status text matches a checked checkbox; rows with any
    ''' other status text are hidden.
    ''' </summary>
    Private Sub ApplyFilter2Grid()
        Try
            Dim blnPending As Boolean
            Dim blnApproved As Boolean
            Dim blnPartlyApproved As Boolean
            Dim blnRejected As Boolean
            Dim Row As Row

            Dim intNdx As Integer
            blnPending = chkPending.Checked
            blnApproved = chkApproved.Checked
            blnPartlyApproved = chkPartlyApproved.Checked
            blnRejected = chkRejected.Checked

            For intNdx = cfgViewAllLimit.Rows.Fixed To cfgViewAllLimit.Rows.Count - 1
                Row = cfgViewAllLimit.Rows(intNdx)
                ' Status cells hold the enum name written by PopulateParamGrid or UpdateLimit, so
                ' the comparison is against eStatus.ToString(). For example, with only Approved
                ' checked, a "Rejected" row is hidden.
                If (Row("Status").ToString() = eStatus.Pending.ToString() AndAlso blnPending = True) OrElse _
                (Row("Status").ToString() = eStatus.Approved.ToString() AndAlso blnApproved = True) OrElse _
                (Row("Status").ToString() = eStatus.PartlyApproved.ToString() AndAlso blnPartlyApproved = True) OrElse _
                (Row("Status").ToString() = eStatus.Rejected.ToString() AndAlso blnRejected = True) Then
                    Row.Visible = True
                Else
                    Row.Visible = False
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the main-grid row whose ReqID cell equals the docket number, or -1 when none
    ''' matches.
    ''' </summary>
    Public Function FindReqIDRow(ByVal ReqID As Integer) As Integer
        Try
            Dim ColNumberReqID As Short = CType(cfgViewAllLimit.Cols("ReqID").Index, Short)
            ' The search starts at row 0, is case-insensitive, needs a full-cell match and does
            ' not wrap.
            Return cfgViewAllLimit.FindRow(CStr(ReqID), 0, ColNumberReqID, False, True, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as FindReqIDRow, but in the single-client grid.
    ''' </summary>
    Public Function FindReqIDRow1(ByVal ReqID As Integer) As Integer
        Try
            Dim ColNumberReqID As Short = CType(cfgSingleClient.Cols("ReqID").Index, Short)
            Return cfgSingleClient.FindRow(CStr(ReqID), 0, ColNumberReqID, False, True, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes one request into the given row of either grid. The row style and the
    ''' segment-dependent amounts are chosen from the request, and the remaining columns are copied
    ''' or fetched per client from g_objLimitReqs.
    ''' </summary>
    Private Sub PopulateParamGrid(ByVal stReqLimit As ReqLimitData, ByVal gr As Row)
        Try
            ' Pending requests get no status style, so the row keeps the style it already has.
            If stReqLimit.Status = eStatus.Approved Then gr.Style = cfgViewAllLimit.Styles("Approved")
            If stReqLimit.Status = eStatus.PartlyApproved Then gr.Style = cfgViewAllLimit.Styles("PartlyApproved")
            If stReqLimit.Status = eStatus.Rejected Then gr.Style = cfgViewAllLimit.Styles("Rejected")
            ' Only segment codes C, E and O fill the segment, ReqAmount and AppM2M columns; any
            ' other code leaves them unset.
            If stReqLimit.Segment.Trim = "C" Then
                gr.Item("segment") = "Commodity"
                gr.Item("ReqAmount") = stReqLimit.ReqLimit.M2MlimitFno
                ' Approved M2M shown includes the deposit, e.g. approved 50000 + FNO deposit 20000
                ' = 70000. Commodity adds the FNO deposit, Equity the cash deposit and Options
                ' the options deposit.
                gr.Item("AppM2M") = stReqLimit.AppLimit.M2MlimitFno + CType(g_objLimitReqs.GetFnoDepositAmt(stReqLimit.ClientCode), Long)

            End If
            If stReqLimit.Segment.Trim = "E" Then
                gr.Item("segment") = "Equity"
                gr.Item("ReqAmount") = stReqLimit.ReqLimit.M2MLimitCash
                gr.Item("AppM2M") = stReqLimit.AppLimit.M2MLimitCash + CType(g_objLimitReqs.GetCashDepositAmt(stReqLimit.ClientCode), Long)

            End If
            If stReqLimit.Segment.Trim = "O" Then
                gr.Item("segment") = "Options"
                gr.Item("ReqAmount") = stReqLimit.ReqLimit.FNOOption
                gr.Item("AppM2M") = stReqLimit.AppLimit.FNOOption + CType(g_objLimitReqs.GetOptDepositAmt(stReqLimit.ClientCode), Long)

            End If
            ' Stored as the enum name so ApplyFilter2Grid can match it against the checkboxes.
            gr.Item("Status") = stReqLimit.Status.ToString()
            gr.Item("ReqID") = stReqLimit.DocketNo
            gr.Item("ClientCode") = stReqLimit.ClientCode
            gr.Item("ClientReqID") = stReqLimit.ClientReqID
            gr.Item("HORemarks") = stReqLimit.HORemarks
            gr.Item("RequestMode") = stReqLimit.RequestMode.ToString()
            gr.Item("ClientGroup") = g_objLimitReqs.GetClientGroup(stReqLimit.ClientCode.ToString)
            gr.Item("BranchRemarks") = stReqLimit.BranchRemarks
            gr.Item("CashBuy") = stReqLimit.ReqLimit.CashBuy
            gr.Item("CashSell") = stReqLimit.ReqLimit.CashSell
            gr.Item("FNOExposure") = stReqLimit.ReqLimit.FNOExposure
            gr.Item("FNOOption") = stReqLimit.ReqLimit.FNOOption
            gr.Item("AppMargin") = stReqLimit.AppLimit.MarginCash

            gr.Item("ApprovedLimit") = stReqLimit.ReqLimit.MarginValue

            gr.Item("MarginCash") = stReqLimit.ReqLimit.MarginCash

            gr.Item("F&OMargin") = stReqLimit.FNOLiVeMargin

            gr.Item("LEDGER") = g_objLimitReqs.GetLedger(stReqLimit.ClientCode.ToString)

            gr.Item("DPValue") = stReqLimit.GHVStock
            gr.Item("ProjRISK") = stReqLimit.ProjRisk
            gr.Item("ActualRisk") = stReqLimit.ActualRisk
            ' Only the time-of-day part of the converted request time is shown.
            gr.Item("RequestTime") = N2D(CUInt(stReqLimit.iReqDateTime)).TimeOfDay

            ' ComboList "..." gives the row's cells an ellipsis button whose clicks reach the
            ' CellButtonClick handlers; editing is enabled only for rows whose request has a
            ' cheque image.
            gr.AllowEditing = stReqLimit.isChqImageAdded
            gr.ComboList = "..."

            ' The approval time is written only when it is non-zero, so pending requests leave
            ' this column empty. The column key includes a trailing space, as in every other place
            ' it is used.
            If stReqLimit.iAppDateTime <> 0 Then gr.Item("LimitApproved ") = N2D(CUInt(stReqLimit.iAppDateTime))

            ' Runs for every populated row; it sizes all columns except the last with 3 pixels of
            ' extra space.
            cfgViewAllLimit.ShowButtons = ShowButtonsEnum.Always
            cfgViewAllLimit.AutoSizeCols(0, cfgViewAllLimit.Cols.Count - 2, 3)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Variant used for rows added through UpdateNewLimitByHo: it handles only segments C and E,
    ''' writes the requested M2M into M2MLimitCash, and shows the approved M2M without adding any
    ''' deposit. Unlike PopulateParamGrid, it also fills Holding and MarginValue.
    ''' </summary>
    Private Sub PopulateParamGrid1(ByVal stReqLimit As ReqLimitData, ByVal gr As Row)
        Try
            If stReqLimit.Status = eStatus.Approved Then gr.Style = cfgViewAllLimit.Styles("Approved")
            If stReqLimit.Status = eStatus.PartlyApproved Then gr.Style = cfgViewAllLimit.Styles("PartlyApproved")
            If stReqLimit.Status = eStatus.Rejected Then gr.Style = cfgViewAllLimit.Styles("Rejected")
            If stReqLimit.Segment.Trim = "C" Then
                gr.Item("segment") = "Commodity"
                gr.Item("M2MLimitCash") = stReqLimit.ReqLimit.M2MlimitFno
                gr.Item("AppM2M") = stReqLimit.AppLimit.M2MlimitFno
            End If
            If stReqLimit.Segment.Trim = "E" Then
                gr.Item("segment") = "Equity"
                gr.Item("M2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
                gr.Item("AppM2M") = stReqLimit.AppLimit.M2MLimitCash

            End If

            gr.Item("Status") = stReqLimit.Status.ToString()
            gr.Item("ReqID") = stReqLimit.DocketNo
            gr.Item("ClientCode") = stReqLimit.ClientCode
            gr.Item("ClientReqID") = stReqLimit.ClientReqID
            gr.Item("HORemarks") = stReqLimit.HORemarks
            gr.Item("BranchRemarks") = stReqLimit.BranchRemarks
            gr.Item("RequestMode") = stReqLimit.RequestMode.ToString()
            gr.Item("ClientGroup") = g_objLimitReqs.GetClientGroup(stReqLimit.ClientCode.ToString)
            gr.Item("CashBuy") = stReqLimit.ReqLimit.CashBuy
            gr.Item("CashSell") = stReqLimit.ReqLimit.CashSell
            gr.Item("FNOExposure") = stReqLimit.ReqLimit.FNOExposure
            gr.Item("FNOOption") = stReqLimit.ReqLimit.FNOOption
            gr.Item("LEDGER") = g_objLimitReqs.GetLedger(stReqLimit.ClientCode.ToString)
            gr.Item("Holding") = g_objLimitReqs.GetHolding(stReqLimit.ClientCode.ToString)
            gr.Item("F&OMargin") = stReqLimit.FNOLiVeMargin
            gr.Item("AppMargin") = stReqLimit.AppLimit.MarginCash
            gr.Item("MarginValue") = stReqLimit.ReqLimit.MarginValue
            gr.Item("MarginCash") = stReqLimit.ReqLimit.MarginCash
            gr.AllowEditing = stReqLimit.isChqImageAdded
            gr.ComboList = "..."
            If stReqLimit.iAppDateTime <> 0 Then gr.Item("LimitApproved ") = N2D(CUInt(stReqLimit.iAppDateTime))
            cfgViewAllLimit.ShowButtons = ShowButtonsEnum.Always
            cfgViewAllLimit.AutoSizeCols(0, cfgViewAllLimit.Cols.Count - 2, 3)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub cfgSingleClient_CellButtonClick(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSingleClient.CellButtonClick
        Try

            Dim dr As Row
            dr = cfgSingleClient.Rows(e.Row)
            If g_objLimitReqs.IsChqImgAdded(CStr(dr.Item("ClientCode")), CInt(dr.Item("ClientReqID"))) = True Then
                Dim bytImage As Byte()
                bytImage = g_objLimitReqs.GetChqImage(CStr(dr.Item("ClientCode")), CInt(dr.Item("ClientReqID")))
                If bytImage Is Nothing OrElse bytImage.Length = 0 Then

                    'Request for Image
                    Dim objViewCHImageReq As ViewChqImageReq
                    objViewCHImageReq = New ViewChqImageReq
                    objViewCHImageReq.DocketNo = CInt(dr.Item("ReqID"))
                    g_objMDIMain.ShowActivity("Request For View Cheque Image")
                    If SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objViewCHImageReq), MessageCodes.ImageView) = False Then
                        MsgBox("Error in sending View Cheque Image  Request")
                    End If
                Else
                    g_objMDIMain.DispChqImg(bytImage)
                    g_objMDIMain.ShowActivity("Cheque Image Displayed")
                End If
            Else
                MsgBox("Image Not Available")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a newly received request to the main grid; calls from another thread are re-routed
    ''' through Invoke, which runs this same method on the form's thread.
    ''' </summary>
    Public Sub UpdateNewLimit(ByVal stLimitReq As ReqLimitData)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgUpdateNewLimit(AddressOf UpdateNewLimit), stLimitReq)
            Else
                ' The new row goes at the end and the checkbox filter is not re-applied, so it
                ' stays visible whatever its status.
                PopulateParamGrid(stLimitReq, cfgViewAllLimit.Rows.Add())
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same marshalling as UpdateNewLimit, but the row is filled by PopulateParamGrid1.
    ''' </summary>
    Public Sub UpdateNewLimitByHo(ByVal stLimitReq As ReqLimitData)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dg_UpdateNewLimitByHo(AddressOf UpdateNewLimitByHo), stLimitReq)
            Else
                PopulateParamGrid1(stLimitReq, cfgViewAllLimit.Rows.Add())
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies a status change to the matching row in both grids, found by docket number, and then
    ''' re-filters the main grid.
    ''' </summary>
    Public Sub UpdateLimit(ByVal stLimitReq As UpdateStatusHo)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgUpdateLimit(AddressOf UpdateLimit), stLimitReq)
            Else
                Dim intFoundRow As Integer
                Dim intFoundRowSatus As Integer
                ' The request may be shown in the main grid, the single-client grid, both or
                ' neither; each grid is updated only when its lookup returns a row.
                intFoundRow = FindReqIDRow(stLimitReq.DocketNo)
                intFoundRowSatus = FindReqIDRow1(stLimitReq.DocketNo)
                If intFoundRow <> -1 Then
                    With cfgViewAllLimit
                        'if limit status is approved then cell backcolor is yellow
                        If stLimitReq.status = eStatus.Approved Then .Rows(intFoundRow).Style = .Styles("Approved")
                        If stLimitReq.status = eStatus.PartlyApproved Then .Rows(intFoundRow).Style = .Styles("PartlyApproved")
                        If stLimitReq.status = eStatus.Rejected Then .Rows(intFoundRow).Style = .Styles("Rejected")
                        ' Segment C takes the FNO M2M limit and every other segment the cash M2M
                        ' limit. The value written is the bare approved amount, with no deposit
                        ' added as PopulateParamGrid does.
                        If stLimitReq.Segment = "C" Then
                            .Rows(intFoundRow).Item("AppM2M") = stLimitReq.AppLimit.M2MlimitFno
                        Else
                            .Rows(intFoundRow).Item("AppM2M") = stLimitReq.AppLimit.M2MLimitCash
                        End If

                        .Rows(intFoundRow).Item("AppMargin") = stLimitReq.AppLimit.MarginCash
                        .Rows(intFoundRow).Item("MarginValue") = stLimitReq.AppLimit.MarginValue
                        .Rows(intFoundRow).Item("Status") = stLimitReq.status.ToString()
                        .Rows(intFoundRow).Item("HORemarks") = stLimitReq.HORemarks.ToString
                        ' Written unconditionally here, unlike PopulateParamGrid, which skips a
                        ' zero approval time.
                        .Rows(intFoundRow).Item("LimitApproved ") = N2D(CUInt(stLimitReq.iAppDateTime))
                    End With
                End If
                If intFoundRowSatus <> -1 Then
                    With cfgSingleClient
                        'if limit status is approved then cell backcolor is yellow
                        If stLimitReq.status = eStatus.Approved Then .Rows(intFoundRowSatus).Style = .Styles("Approved")
                        If stLimitReq.status = eStatus.PartlyApproved Then .Rows(intFoundRowSatus).Style = .Styles("PartlyApproved")
                        If stLimitReq.status = eStatus.Rejected Then .Rows(intFoundRowSatus).Style = .Styles("Rejected")
                        .Rows(intFoundRowSatus).Item("AppM2M") = If(stLimitReq.Segment = "C", stLimitReq.AppLimit.M2MlimitFno, stLimitReq.AppLimit.M2MLimitCash)
                        .Rows(intFoundRowSatus).Item("AppMargin") = stLimitReq.AppLimit.MarginCash
                        .Rows(intFoundRowSatus).Item("MarginValue") = stLimitReq.AppLimit.MarginValue
                        .Rows(intFoundRowSatus).Item("Status") = stLimitReq.status.ToString()
                        .Rows(intFoundRowSatus).Item("HORemarks") = stLimitReq.HORemarks.ToString
                        .Rows(intFoundRowSatus).Item("LimitApproved ") = N2D(CUInt(stLimitReq.iAppDateTime))

                    End With
                End If
                ' Only the main grid is filtered, so a status change can hide or reveal its row
                ' there, while the single-client grid shows all its rows.
                ApplyFilter2Grid()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub cmnuSaveToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
