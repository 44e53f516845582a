' Loads the day's requests from g_objLimitReqs into a DataTable and binds it to the ctbtest grid.
' A decision, made from the buttons over ticked rows or from F5, F6 or F7 on the current row,
' reads its values back from grid cell text by row index. It packs them into an UpdateStatusHo and
' sends them through Struct2Bytes and SendData2Server. The table itself changes only when
' UpdateNewLimit, UpdateApprovalLimit or UpdateApprovalLimit2 are called. Filters rebuild
' m_dt.DefaultView.RowFilter from the search combos and the status checkboxes, then rebind and
' restyle the grid. BeforeColEdit and AfterColUpdate share margin snapshot fields and must run in
' that order.
Imports ClassLibrary.mdlCommon
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlCommon
Imports System.Object
Imports System.Array
Imports System.Data.DataTable
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms


''' <summary>
''' Lists limit requests in m_dt and sends approve, partly-approve and reject decisions with
''' MessageCodes.UpdateStatusByHo. The public Update methods apply changes pushed in while the
''' form is open.
''' </summary>
Public Class FrmTBGrid
#Region "Varible Declartion"

    ''' <summary>
    ''' Backing table for the grid; every column is later addressed by its name string, both in the
    ''' table and in ctbtest, so renaming a column here breaks each lookup that uses the old name.
    ''' </summary>
    Dim m_dt As New DataTable
    ''' <summary>
    ''' Branch names offered by the BranchName search; only the keys are read, and each value equals
    ''' its key. Form1_Load replaces this instance with the one from GetAllDayReqBrForHO, and
    ''' UpdateNewLimit adds new names.
    ''' </summary>
    Dim m_htBr As New Hashtable
    ''' <summary>
    ''' Client codes offered by the ClientCode search, keyed and valued by the code. It is replaced
    ''' at load and extended by UpdateNewLimit in the same way as m_htBr.
    ''' </summary>
    Dim m_htCl As New Hashtable

    Dim m_cashsell As Single
    Dim m_CashBuy As Single
    Dim m_M2MLimit As Single
    Dim m_M2MlimitFNO As Single
    Dim m_Margin As Single
    Dim m_MarginFNO As Single
    Dim m_FNOExpo As Single
    Dim m_FNOOpt As Single

    ''' <summary>
    ''' MarginValue of the current row, captured by BeforeColEdit before an edit starts;
    ''' AfterColUpdate compares the edited value against it.
    ''' </summary>
    Dim m_MarginValB As Single
    ''' <summary>
    ''' MarginValue of the current row after the edit, read back in AfterColUpdate.
    ''' </summary>
    Dim m_MarginValA As Single

#End Region
    ''' <summary>
    ''' Names shown in cmbSearchOption; GetsearchQuery and cmbSearchOption_SelectedIndexChanged
    ''' match the combo text against ToString of these members, so renaming a member changes which
    ''' branch is taken.
    ''' </summary>
    Private Enum SearchBy
        BranchName
        ClientCode
        SegmentType
    End Enum
    ''' <summary>
    ''' Names offered as values for a SegmentType search; they are matched with LIKE against the
    ''' Segment column text.
    ''' </summary>
    Private Enum Segment
        EQUITY
        FNO
        Commodity
        Options
    End Enum

    ''' <summary>
    ''' Re-enables the approve-limit menu entry on the main window as the form closes; a failure is
    ''' only logged and closing goes on.
    ''' </summary>
    Private Sub FrmTBGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_objMDIMain.mnuApproveLimit.Enabled = True
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

#Region "Internal Function"

    ''' <summary>
    ''' Fills the search-option combo with the SearchBy names and lets the user type with
    ''' suggestions from that list.
    ''' </summary>
    Private Sub populatecmb()
        Try
            cmbSearchOption.Items.Add(SearchBy.BranchName.ToString)
            cmbSearchOption.Items.Add(SearchBy.ClientCode.ToString)
            cmbSearchOption.Items.Add(SearchBy.SegmentType.ToString)
            cmbSearchOption.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
            cmbSearchOption.AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

  
#End Region

    ''' <summary>
    ''' Builds the whole view once. It takes every request from g_objLimitReqs, creates the m_dt
    ''' columns, styles and hides grid columns, and fills one row per request with values looked up
    ''' per client. Any exception is logged, and all setup after the failing step is skipped,
    ''' including the remaining rows, the cheque button, the view style and the status editor.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            populatecmb()

            ' Every request known to g_objLimitReqs, whatever its status; the status checkboxes
            ' and search filters narrow the view later.
            Dim alLimit As ArrayList = g_objLimitReqs.GetAllLimits()

            ' These two tables feed the search value combo in PopulateCmbSearchBy.
            m_htBr = g_objLimitReqs.GetAllDayReqBrForHO
            m_htCl = g_objLimitReqs.GetAllDayReqClForHO

            ' Items of the Status column editor; their text is the same eStatus name text written
            ' into the Status column, so status comparisons elsewhere are plain string equality.
            cmbStatus.Items.Add(eStatus.Pending.ToString())
            cmbStatus.Items.Add(eStatus.Approved.ToString())
            cmbStatus.Items.Add(eStatus.PartlyApproved.ToString())
            cmbStatus.Items.Add(eStatus.Rejected.ToString())
            Dim objActFamily As New FontFamily("Tahoma")
            Dim objActFont As New Font(objActFamily, 8, FontStyle.Bold)
            ctbtest.HeadingStyle.BackColor = Color.Azure
            ctbtest.HeadingStyle.ForeColor = Color.CadetBlue
            ctbtest.HeadingStyle.Font = objActFont
            Dim strg As String = String.Empty

            ' Column order here is the order the grid shows before any hiding. Tick is the Boolean
            ' selection box that the batch buttons read, and ReqID and ReqIDClient carry the
            ' docket and client request numbers sent back with each decision.
            m_dt.Columns.Add("Tick", GetType(Boolean))
            m_dt.Columns.Add("ClientCode", GetType(String))
            m_dt.Columns.Add("BranchName", GetType(String))
            m_dt.Columns.Add("ClientGroup", GetType(String))
            m_dt.Columns.Add("LimitAmount", GetType(Single))
            m_dt.Columns.Add("Limit", GetType(Single))
            m_dt.Columns.Add("MornM2MLimitALL", GetType(Single))
            m_dt.Columns.Add("ChequeImage", GetType(String))
            m_dt.Columns.Add("ApprovalTime", GetType(String))
            m_dt.Columns.Add("RequestTime", GetType(String))
            m_dt.Columns.Add("Status", GetType(String))
            m_dt.Columns.Add("BranchRemarks", GetType(String))
            m_dt.Columns.Add("HORemarks", GetType(String))
            m_dt.Columns.Add("FNOLiveMargin", GetType(Long))
            m_dt.Columns.Add("MarginALL", GetType(Single))
            m_dt.Columns.Add("MarginValue", GetType(Single))
            m_dt.Columns.Add("CashSell", GetType(Single))
            m_dt.Columns.Add("CashstockMargin", GetType(Single))
            m_dt.Columns.Add("FNOStock", GetType(Single))
            m_dt.Columns.Add("ClientDpStock", GetType(Single))
            m_dt.Columns.Add("CombineLedger", GetType(Single))
            m_dt.Columns.Add("Segment", GetType(String))
            m_dt.Columns.Add("MornMarginALL", GetType(Single))
            m_dt.Columns.Add("ReqID", GetType(Long))
            m_dt.Columns.Add("ReqIDClient", GetType(Long))
            m_dt.Columns.Add("M2MLimit", GetType(Single))
            m_dt.Columns.Add("FNOExpo", GetType(Single))
            m_dt.Columns.Add("FNOOpt", GetType(Single))
            m_dt.Columns.Add("Margin", GetType(Single))
            m_dt.Columns.Add("MornM2MLimit", GetType(Single))
            m_dt.Columns.Add("ExptAndViolation", GetType(String))
            m_dt.Columns.Add("ClientType", GetType(String))
            m_dt.Columns.Add("ClientCategory", GetType(String))
            m_dt.Columns.Add("Trading", GetType(String))
            m_dt.Columns.Add("FNOLedger", GetType(Single))
            m_dt.Columns.Add("UnclearChqcash", GetType(Single))
            m_dt.Columns.Add("UnclearChqFNO", GetType(Single))
            m_dt.Columns.Add("FNOMargin", GetType(Single))
            m_dt.Columns.Add("DPValue", GetType(Single))
            m_dt.Columns.Add("THVStock", GetType(Single))
            m_dt.Columns.Add("GHV%", GetType(Single))
            m_dt.Columns.Add("THV%", GetType(Single))
            m_dt.Columns.Add("ProjRISK", GetType(Single))
            m_dt.Columns.Add("ActualRISK", GetType(Single))
            m_dt.Columns.Add("RequestMode", GetType(Single))
            m_dt.Columns.Add("RequestedBy", GetType(String))
            m_dt.Columns.Add("RequestType", GetType(String))

            ' Binding must come before the Splits(0).DisplayColumns lookups below, because those
            ' columns exist only once the grid has a data source.
            ctbtest.DataSource = m_dt
            ctbtest.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
            Dim objRequest As ReqLimitData

            ' Turns on the per-row FetchRowStyle event, which colours rows by Status and
            ' ClientCategory.
            ctbtest.FetchRowStyles = True
            ctbtest.Splits(0).DisplayColumns("Status").FetchStyle = True
            ctbtest.Splits(0).DisplayColumns("ClientCategory").FetchStyle = True
            ' Hides each column named in the shared g_alColumn2Hide list; a name not present in
            ' the grid makes the lookup fail and lands in the Catch.
            For iCol As Integer = 0 To g_alColumn2Hide.Count - 1
                Dim strHideCol As String = CStr(g_alColumn2Hide.Item(iCol))
                ctbtest.Splits(0).DisplayColumns(strHideCol).Visible = False
            Next
            ' ClientCategory stays in the table because FetchRowStyle reads it for colouring, but
            ' it is not shown.
            ctbtest.Splits(0).DisplayColumns("ClientCategory").Visible = False
            ctbtest.Splits(0).DisplayColumns("Tick").Width = 20
            ctbtest.Splits(0).DisplayColumns("ClientCode").Width = 80
            ctbtest.Splits(0).DisplayColumns("BranchName").Width = 200
            ctbtest.Splits(0).DisplayColumns("MarginALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Width = 100
            ctbtest.Splits(0).DisplayColumns("Limit").Width = 100
            ctbtest.Splits(0).DisplayColumns("CashSell").Width = 10
            ctbtest.Splits(0).DisplayColumns("CashstockMargin").Width = 10
            ctbtest.Splits(0).DisplayColumns("FNOStock").Width = 10
            ctbtest.Splits(0).DisplayColumns("ClientDpStock").Width = 100
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Width = 10
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Width = 10
            ctbtest.Splits(0).DisplayColumns("ChequeImage").Width = 20
            ctbtest.Splits(0).DisplayColumns("RequestTime").Width = 70
            ctbtest.Splits(0).DisplayColumns("ApprovalTime").Width = 70
            ctbtest.Splits(0).DisplayColumns("Status").Width = 80
            ctbtest.Splits(0).DisplayColumns("CombineLedger").Width = 10
            ctbtest.Splits(0).DisplayColumns("BranchRemarks").Width = 100
            ctbtest.Splits(0).DisplayColumns("HORemarks").Width = 100
            ctbtest.Splits(0).DisplayColumns("DPValue").Width = 100
            ctbtest.Splits(0).DisplayColumns("THVStock").Width = 0
            ctbtest.Splits(0).DisplayColumns("GHV%").Width = 0
            ctbtest.Splits(0).DisplayColumns("THV%").Width = 0
            ctbtest.Splits(0).DisplayColumns("ProjRISK").Width = 100
            ctbtest.Splits(0).DisplayColumns("ActualRISK").Width = 100
            ctbtest.Splits(0).DisplayColumns("RequestMode").Width = 0
            ctbtest.Splits(0).DisplayColumns("RequestedBy").Width = 100
            ctbtest.Splits(0).DisplayColumns("RequestType").Width = 100
            ctbtest.Columns("Horemarks").DataWidth = 100

            Dim objBoldFamily As New FontFamily("Tahoma")
            Dim objboldFont As New Font(objBoldFamily, 10, FontStyle.Bold)

            ctbtest.Splits(0).DisplayColumns("ClientCode").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("BranchName").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MarginALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MarginValue").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("Segment").Style.Font = objboldFont

            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.BackColor = Color.Gray
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.BackColor = Color.Gray
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.BackColor = Color.Gray

            ctbtest.Splits(0).DisplayColumns("Limit").Style.BackColor = Color.Gray
            ' Shows Tick as a checkbox so the batch buttons and chkSelectAll can read and set it
            ' as a Boolean through CellText.
            ctbtest.Columns("Tick").ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox

            ' With no requests the loop is skipped, leaving an empty table and a count of zero.
            If alLimit.Count >= 1 Then
                For iCnt As Integer = 0 To alLimit.Count - 1
                    Dim myRow As DataRow = m_dt.NewRow
                    objRequest = alLimit.Item(iCnt)
                    myRow("Tick") = False
                    myRow("ClientCode") = objRequest.ClientCode.ToString
                    ' Branch, group and category come from per-client lookups in g_objLimitReqs,
                    ' not from the request itself, so each row costs several lookups.
                    myRow("BranchName") = g_objLimitReqs.GetBranchName(objRequest.ClientCode.ToString)
                    myRow("BranchRemarks") = objRequest.BranchRemarks.ToString
                    myRow("HORemarks") = objRequest.HORemarks.ToString
                    myRow("ReqID") = objRequest.DocketNo
                    myRow("ReqIDClient") = objRequest.ClientReqID
                    ' Limit holds the requested cash-buy amount; the decision handlers send it
                    ' back as CashBuy.
                    myRow("Limit") = objRequest.ReqLimit.CashBuy
                    myRow("CashSell") = objRequest.ReqLimit.CashSell
                    myRow("M2MLimit") = objRequest.ReqLimit.M2MLimitCash
                    myRow("FNOLiveMargin") = objRequest.FNOLiVeMargin
                    myRow("ClientGroup") = g_objLimitReqs.GetClientGroup(objRequest.ClientCode.ToString)
                    myRow("MarginValue") = objRequest.ReqLimit.MarginValue
                    myRow("FNOExpo") = objRequest.ReqLimit.FNOExposure
                    myRow("FNOOpt") = objRequest.ReqLimit.FNOOption
                    myRow("Status") = objRequest.Status.ToString
                    myRow("Margin") = objRequest.ReqLimit.MarginCash
                    myRow("DPValue") = objRequest.GHVStock
                    myRow("THVStock") = objRequest.THVStock
                    myRow("GHV%") = objRequest.GHVPerc
                    myRow("THV%") = objRequest.THVPerc
                    myRow("ProjRISK") = objRequest.ProjRisk
                    myRow("ActualRISK") = objRequest.ActualRisk
                    myRow("RequestMode") = objRequest.RequestMode
                    myRow("RequestedBy") = objRequest.RequestedBy
                    myRow("RequestType") = objRequest.RequestMode

                    ' The category letter drives the colouring of Pending rows in FetchRowStyle.
                    myRow("ClientCategory") = g_objLimitReqs.GetClientCategory(objRequest.ClientCode.ToString)
                    ' A zero timestamp means none is recorded, and the cell stays empty; otherwise
                    ' only the time-of-day part is stored, so rows from different days show only
                    ' the clock time.
                    If objRequest.iAppDateTime <> 0 Then
                        myRow("ApprovalTime") = N2D(CType(objRequest.iAppDateTime, UInt32)).TimeOfDay
                    End If
                    If objRequest.iReqDateTime <> 0 Then
                        myRow("RequestTime") = N2D(CType(objRequest.iReqDateTime, UInt32)).TimeOfDay
                    End If
                    ' The text Image marks rows with a stored cheque image; ctbtest_ButtonClick
                    ' checks again before showing one.
                    If g_objLimitReqs.IsChqImgAdded(objRequest.ClientCode.ToString, objRequest.ClientReqID) Then
                        myRow("ChequeImage") = "Image"
                    End If
                    ' Segment codes E, C and O decide which requested amount and which morning
                    ' values the row shows; each segment uses its own deposit.
                    ' A request with any other code gets no Segment text and empty LimitAmount and
                    ' morning cells.
                    If objRequest.Segment.Trim = "E" Then
                        myRow("Segment") = "EQUITY"
                        myRow("LimitAmount") = objRequest.ReqLimit.M2MLimitCash
                        myRow("MornM2MLimitALL") = g_objLimitReqs.GetMaxM2MLimitCash(objRequest.ClientCode.Trim)
                        myRow("MornM2MLimit") = CSng(g_objLimitReqs.GetCashDepositAmt(objRequest.ClientCode.Trim).ToString)
                    ElseIf objRequest.Segment.Trim = "C" Then
                        myRow("Segment") = "COMMODITY"
                        myRow("LimitAmount") = objRequest.ReqLimit.M2MlimitFno
                        myRow("MornM2MLimitALL") = g_objLimitReqs.GetMaxM2MlimitFno(objRequest.ClientCode.Trim)
                        myRow("MornM2MLimit") = CSng(g_objLimitReqs.GetFnoDepositAmt(objRequest.ClientCode.Trim).ToString)
                    ElseIf objRequest.Segment.Trim = "O" Then
                        myRow("Segment") = "OPTIONS"
                        myRow("LimitAmount") = objRequest.ReqLimit.FNOOption
                        myRow("MornM2MLimitALL") = g_objLimitReqs.GetMaxFNOOption(objRequest.ClientCode.Trim)
                        myRow("MornM2MLimit") = CSng(g_objLimitReqs.GetOptDepositAmt(objRequest.ClientCode.Trim).ToString)
                    End If

                    ' Only the entry with key 0 is read below; if there is none, the ledger, stock
                    ' and MornMarginALL cells stay empty.
                    Dim ht As Hashtable = g_objLimitReqs.GetLimitReqs(objRequest.ClientCode.ToString)
                    For Each de As DictionaryEntry In ht
                        ' Keys are cast to Int32, so a key of any other type makes the cast throw
                        ' and ends the load in the Catch.
                        If CType(de.Key, Int32) = 0 Then
                            Dim stLimit As InitLimitData = CType(de.Value, InitLimitData)
                            myRow("MornMarginALL") = g_objLimitReqs.GetMaxMarginCash(stLimit.ClientCode)
                            myRow("CombineLedger") = stLimit.CashLedger
                            myRow("FNOLedger") = stLimit.FNOLedger
                            myRow("UnclearChqcash") = stLimit.UnclearChqcash
                            myRow("UnclearChqFNO") = stLimit.UnclearChqFNO
                            myRow("ClientType") = stLimit.ClientType
                            myRow("Trading") = stLimit.Trading
                            myRow("CashstockMargin") = stLimit.CashstockMargin
                            myRow("ClientDpStock") = stLimit.ClientDpStock
                            myRow("FNOStock") = stLimit.FNOStock
                            myRow("FNOMargin") = stLimit.FNOMargin
                            myRow("ExptAndViolation") = stLimit.ExptAndViolation.ToString()
                        End If
                    Next
                    ' The row is added only after every cell is filled, so a partly filled row
                    ' never reaches the grid.
                    m_dt.Rows.Add(myRow)
                Next
            End If
            ctbtest.Refresh()
            ' Counts every row of m_dt; no filter is active yet, so this matches what the grid
            ' shows.
            tlpTotalRecords.Text = "Total Records ->" & m_dt.Rows.Count.ToString()
            ' Turns the ChequeImage cells into buttons; a click is handled by ctbtest_ButtonClick
            ' for the current row.
            ctbtest.Splits(0).DisplayColumns("ChequeImage").Button = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonAlways = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonText = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonFooter = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonHeader = True
            ' Sets the same numeric view value that SetViewStyle uses for OptMulti; SetViewStyle
            ' then replaces it whenever one of the three view options is checked.
            ctbtest.DataView = CType(6, C1.Win.C1TrueDBGrid.DataViewEnum)
            SetViewStyle()
            ' Status edits go through cmbStatus, but BeforeColEdit cancels edits on rows already
            ' decided.
            ctbtest.Columns("Status").Editor = cmbStatus

            Dim objStyle As New C1.Win.C1TrueDBGrid.Style
            Dim objNewItem As Font
            objNewItem = New Font(objStyle.Font, FontStyle.Bold)
            objStyle.Font = objNewItem
            objStyle.BackColor = Color.ForestGreen
            ' Adds a bold ForestGreen cell style to normal cells whose text matches the Pending
            ' name as a regular expression, on top of the row colours from FetchRowStyle.
            ctbtest.AddRegexCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.NormalCell, objStyle, eStatus.Pending.ToString)

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sends an approval for every ticked row. CanApprove is applied first to every ticked row.
    ''' </summary>
    Private Sub btnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApprove.Click

        Dim ctr As Int32
        Dim iRowNo As Int32
        Dim GroupID As String
        Dim Segment As String
        Dim stUpdate As UpdateStatusHo
        Try

            ' The limit check reads each ticked row's LimitAmount and MornM2MLimit before anything
            ' is sent, so one row above the limit stops the whole approval.
            For i As Int32 = 0 To ctbtest.Splits(0).Rows.Count - 1
                ' Rows are read by display index i through CellText, so with a filter active only
                ' the rows visible in the grid are checked and later sent.
                If CBool(ctbtest.Columns("Tick").CellText(i)) AndAlso Not CanApprove(g_iLimitExposure, Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i)), Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))) Then
                    MsgBox("Oops You Can't Approve this...This is Above Your Limit!!!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Next

            ' One confirmation covers the whole batch; it comes after the limit check and before
            ' it is known whether anything is ticked, and No sends nothing.
            If MsgBox("Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Approve Limit Request") = MsgBoxResult.Yes Then

            Else
                Exit Sub
            End If

            ' ctr counts unticked rows; if it reaches the visible row count, nothing was ticked
            ' and the reminder below is shown, including when the grid has no rows at all.
            ctr = 0

            For i As Int32 = 0 To ctbtest.Splits(0).Rows.Count - 1

                If CBool(ctbtest.Columns("Tick").CellText(i)) = False Then
                    ctr = ctr + 1
                Else

                    iRowNo = i
                    ' The group is looked up from the trimmed client code for each ticked row and
                    ' sent with the decision.
                    GroupID = g_objLimitReqs.GetGroupID(ctbtest.Columns("ClientCode").CellText(i).ToString.Trim)
                    stUpdate = New UpdateStatusHo
                    Segment = ctbtest.Columns("Segment").CellText(i).ToString().Trim()
                    ' Every decision sent from this form, reject included, is marked as an
                    ' Addition.
                    stUpdate.iAdHocLimit = enAdHocType.Addition
                    ' Maps the grid segment text back to the one-letter code used at load and
                    ' picks the segment's own fields. For example, an EQUITY row with LimitAmount
                    ' 50000, MornM2MLimitALL 20000 and MornM2MLimit 10000 sends M2MLimitCash
                    ' 50000, MarginCash 20000 and DepositCash 10000. A row with any other Segment
                    ' text sends no segment code and none of these four values.
                    If Segment = "EQUITY" Then
                        stUpdate.Segment = "E"
                        stUpdate.AppLimit.M2MLimitCash = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i))
                        stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(i))
                        stUpdate.AppLimit.DepositCash = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))
                        stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(i))

                    ElseIf Segment = "COMMODITY" Then
                        stUpdate.Segment = "C"
                        stUpdate.AppLimit.M2MlimitFno = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i))
                        stUpdate.AppLimit.MarginFno = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(i))
                        stUpdate.AppLimit.DepositFno = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))
                        stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(i))
                    ElseIf Segment = "OPTIONS" Then
                        stUpdate.Segment = "O"
                        stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i))
                        stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(i))
                        stUpdate.AppLimit.DepositOpt = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))
                        stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(i))
                    End If

                    ' These fields are the same for every segment; numeric cells are read as text
                    ' and converted, so what is sent is what the grid currently shows, including
                    ' any edit from AfterColUpdate.
                    stUpdate.AppLimit.CashBuy = Conv2Sng(ctbtest.Columns("Limit").CellText(i))
                    stUpdate.AppLimit.FNOExposure = Conv2Sng(ctbtest.Columns("FNOExpo").CellText(i))
                    stUpdate.ClientCode = ctbtest.Columns("ClientCode").CellText(i).ToString()
                    stUpdate.HORemarks = ctbtest.Columns("HoRemarks").CellText(i).ToString()
                    stUpdate.ReqIDClient = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(i))
                    stUpdate.DocketNo = Conv2Int(ctbtest.Columns("ReqID").CellText(i))
                    stUpdate.ApproveBy = gblVar.UserID.ToString()
                    stUpdate.status = eStatus.Approved
                    stUpdate.GroupID = GroupID
                    stUpdate.CustomerType = g_ClientType
                    ' CInt on the cell text throws if the RequestMode cell is empty; the Catch
                    ' then logs it, and no later ticked row is sent.
                    stUpdate.RequestMode = CInt(ctbtest.Columns("RequestMode").CellText(i))
                    ' One message per ticked row. Success only returns focus; the row's Status in
                    ' m_dt changes later, when UpdateApprovalLimit is called with the same docket
                    ' number. On failure the grid's current row, ctbtest.Row, and the status
                    ' editor are set back to Pending.
                    If SendData2Server(Struct2Bytes(stUpdate), MessageCodes.UpdateStatusByHo) Then
                        ctbtest.Focus()
                    Else
                        ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                        cmbStatus.SelectedItem = eStatus.Pending.ToString
                    End If
                End If
            Next

            ' Equality means every visible row was unticked, so no request was sent.
            If ctr = ctbtest.Splits(0).Rows.Count Then
                MsgBox("Please Select The Check Boxes For which you want to approve limitRequest ")
            End If

        Catch Ex As Exception
            ErrorLog(Ex)

        End Try

    End Sub

    ''' <summary>
    ''' Sends a partly-approved decision for every ticked visible row, in the same way as
    ''' btnApprove_Click but without the CanApprove check. The Tick, ctr and failure handling are
    ''' the same.
    ''' </summary>
    Private Sub btnPartlyApproved_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartlyApproved.Click

        Dim ctr As Int32
        Dim iRowNo As Int32
        Dim GroupID As String
        Dim Segment As String
        Dim stUpdate As UpdateStatusHo
        ' The confirmation comes first; No leaves every row untouched.
        If MsgBox("Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Partly Approve Limit Request") = MsgBoxResult.Yes Then
            ctr = 0
            For i As Int32 = 0 To ctbtest.Splits(0).Rows.Count - 1

                If CBool(ctbtest.Columns("Tick").CellText(i)) = False Then
                    ctr = ctr + 1
                Else
                    iRowNo = i
                    GroupID = g_objLimitReqs.GetGroupID(ctbtest.Columns("ClientCode").CellText(i).ToString.Trim)
                    stUpdate = New UpdateStatusHo
                    Segment = ctbtest.Columns("Segment").CellText(i).ToString().Trim()
                    stUpdate.iAdHocLimit = enAdHocType.Addition
                    If Segment = "EQUITY" Then
                        stUpdate.Segment = "E"
                        stUpdate.AppLimit.M2MLimitCash = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i))
                        stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(i))
                        stUpdate.AppLimit.DepositCash = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))
                    ElseIf Segment = "COMMODITY" Then
                        stUpdate.Segment = "C"
                        stUpdate.AppLimit.M2MlimitFno = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i))
                        stUpdate.AppLimit.MarginFno = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(i))
                        stUpdate.AppLimit.DepositFno = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))
                    ElseIf Segment = "OPTIONS" Then
                        stUpdate.Segment = "O"
                        stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(i))
                        stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(i))
                        stUpdate.AppLimit.DepositOpt = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(i))
                    End If
                    ' MarginValue is sent for every ticked row, including rows whose segment text
                    ' matched none of the three cases.
                    stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(i))
                    stUpdate.AppLimit.CashBuy = Conv2Sng(ctbtest.Columns("Limit").CellText(i))
                    stUpdate.ClientCode = ctbtest.Columns("ClientCode").CellText(i).ToString()
                    stUpdate.HORemarks = ctbtest.Columns("HoRemarks").CellText(i).ToString()
                    stUpdate.ReqIDClient = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(i))
                    stUpdate.DocketNo = Conv2Int(ctbtest.Columns("ReqID").CellText(i))
                    stUpdate.RequestMode = CInt(ctbtest.Columns("RequestMode").CellText(i))
                    stUpdate.AppLimit.FNOExposure = Conv2Sng(ctbtest.Columns("FNOExpo").CellText(i))
                    stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("FNOOpt").CellText(i))
                    stUpdate.ApproveBy = gblVar.UserID.ToString()
                    stUpdate.status = eStatus.PartlyApproved
                    stUpdate.GroupID = GroupID
                    stUpdate.CustomerType = g_ClientType
                    ' As in btnApprove_Click, success leaves the table as it is until
                    ' UpdateApprovalLimit arrives for the docket.
                    If SendData2Server(Struct2Bytes(stUpdate), MessageCodes.UpdateStatusByHo) Then
                        ctbtest.Focus()
                    Else
                        ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                        cmbStatus.SelectedItem = eStatus.Pending.ToString
                    End If
                End If
            Next
            If ctr = ctbtest.Splits(0).Rows.Count Then
                MsgBox("Please Select The Check Boxes For which you want to Partly approve limitRequest ")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends a rejection for every ticked visible row. Amounts are sent as zero, so only the
    ''' identifying fields, remarks, group and approver come from the grid.
    ''' </summary>
    Private Sub btnReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReject.Click
        Dim ctr As Int32
        Dim iRowNo As Int32
        Dim GroupID As String
        Dim Segment As String
        Dim stUpdate As UpdateStatusHo
        If MsgBox("Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Reject  Limit Request") = MsgBoxResult.Yes Then
            ctr = 0
            For i As Int32 = 0 To ctbtest.Splits(0).Rows.Count - 1

                If CBool(ctbtest.Columns("Tick").CellText(i)) = False Then
                    ctr = ctr + 1
                Else
                    iRowNo = i
                    GroupID = g_objLimitReqs.GetGroupID(ctbtest.Columns("ClientCode").CellText(i).ToString.Trim)
                    stUpdate = New UpdateStatusHo
                    Segment = ctbtest.Columns("Segment").CellText(i).ToString().Trim()
                    stUpdate.iAdHocLimit = enAdHocType.Addition
                    ' Only the segment's own limit field is zeroed here; the shared amounts are
                    ' zeroed after the If.
                    If Segment = "EQUITY" Then
                        stUpdate.Segment = "E"
                        stUpdate.AppLimit.M2MLimitCash = Conv2Sng(0)
                    ElseIf Segment = "COMMODITY" Then
                        stUpdate.Segment = "C"
                        stUpdate.AppLimit.M2MlimitFno = Conv2Sng(0)

                    ElseIf Segment = "OPTIONS" Then
                        stUpdate.Segment = "O"
                        stUpdate.AppLimit.FNOOption = Conv2Sng(0)

                    End If
                    stUpdate.ClientCode = ctbtest.Columns("ClientCode").CellText(i).ToString()
                    stUpdate.HORemarks = ctbtest.Columns("HoRemarks").CellText(i).ToString()
                    stUpdate.ReqIDClient = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(i))
                    stUpdate.DocketNo = Conv2Int(ctbtest.Columns("ReqID").CellText(i))
                    ' CashBuy, CashSell, FNOExposure and FNOOption go out as zero for every
                    ' segment; MarginValue and the deposit fields are not set in this handler.
                    stUpdate.AppLimit.CashBuy = Conv2Sng(0)
                    stUpdate.status = eStatus.Rejected
                    stUpdate.AppLimit.CashSell = Conv2Sng(0)
                    stUpdate.AppLimit.FNOExposure = Conv2Sng(0)
                    stUpdate.AppLimit.FNOOption = Conv2Sng(0)
                    stUpdate.ApproveBy = gblVar.UserID.ToString()
                    stUpdate.status = eStatus.Rejected
                    stUpdate.GroupID = GroupID
                    stUpdate.CustomerType = g_ClientType
                    ' A failed send resets the current row and editor to Pending, as in the other
                    ' batch handlers.
                    If SendData2Server(Struct2Bytes(stUpdate), MessageCodes.UpdateStatusByHo) Then
                        ctbtest.Focus()
                    Else
                        ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                        cmbStatus.SelectedItem = eStatus.Pending.ToString
                    End If
                End If
            Next
            If ctr = ctbtest.Splits(0).Rows.Count Then
                MsgBox("Please Select The Check Boxes For which you want to Reject limitRequest ")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the combined search and status filter to m_dt.DefaultView, rebinds the grid to that
    ''' view and restyles it.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            ' Both the search option and a search value must be picked from the lists; a
            ' status-only filter is applied by chkApproved_CheckedChanged instead.
            If ChkCmbFilled() = True Then
                m_dt.DefaultView.RowFilter = GetsearchQuery()
                ctbtest.DataSource = m_dt.DefaultView
                ctbtest.Refresh()
                SetGridParameter()
            Else
                MsgBox("Please Fill All the Details For Search ")
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the four status checkboxes. Each change rebuilds the whole filter, so a branch,
    ''' client or segment search that is still selected stays in force alongside the status filter.
    ''' </summary>
    Private Sub chkApproved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPartlyApproved.CheckedChanged, chkApproved.CheckedChanged, chkRejected.CheckedChanged, chkPending.CheckedChanged
        Try
            ' Setting RowFilter on the default view changes what any grid bound to that view shows
            ' at once; an empty filter shows every row.
            m_dt.DefaultView.RowFilter = GetsearchQuery()
            ' The count is read from the grid before SetGridParameter1 rebinds it to the view.
            tlpTotalRecords.Text = "Total Records ->" & ctbtest.Splits(0).Rows.Count.ToString()
            SetGridParameter1(m_dt.DefaultView)
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub ctbtest_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ctbtest.AfterColEdit
        Try
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a MarginValue edit, lowers LimitAmount by the amount the margin fell. It relies on
    ''' BeforeColEdit having stored m_MarginValB for the same row first.
    ''' </summary>
    Private Sub ctbtest_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ctbtest.AfterColUpdate
        Try
            If e.Column.Name.ToUpper = "MARGINVALUE" Then
                ' CLng rounds the cell text to a whole number, so decimals are lost before the
                ' comparison.
                m_MarginValA = CLng(ctbtest.Columns("MarginValue").CellText(ctbtest.Row))

                ' A higher or unchanged margin leaves LimitAmount as it is; only a drop is
                ' subtracted.
                If m_MarginValA > m_MarginValB Then
                Else

                    ' For example, with a margin of 1000 before the edit, 600 after it, and
                    ' LimitAmount 5000, the new LimitAmount is 5000 - (1000 - 600) = 4600.
                    ' m_M2MlimitFNO only carries that result into the cell here.
                    m_M2MlimitFNO = CLng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row)) - (m_MarginValB - m_MarginValA)
                    ctbtest(ctbtest.Row, "LimitAmount") = m_M2MlimitFNO
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before any cell edit on the current row. It blocks edits on decided rows and snapshots
    ''' the row's amounts into the form fields.
    ''' </summary>
    Private Sub ctbtest_BeforeColEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles ctbtest.BeforeColEdit
        Try
            Dim iFlag As Int32
            Dim strStatus As String = ctbtest.Columns("Status").CellText(ctbtest.Row).ToString

            ' Approved, Rejected and PartlyApproved rows are locked, so only rows with other
            ' status text, such as Pending, can be edited, and their Tick boxes too.
            If strStatus.ToString = eStatus.Approved.ToString Or strStatus.ToString = eStatus.Rejected.ToString Then
                iFlag = 1
            ElseIf strStatus.ToString = eStatus.PartlyApproved.ToString Then
                iFlag = 1
            Else
                iFlag = 0
            End If

            ' Cancelling does not stop the snapshot below, which is taken for locked rows as well.
            If iFlag Then : e.Cancel = True : End If
            ' Captured for AfterColUpdate. An empty MarginValue cell makes CLng throw, the Catch
            ' logs it, and the snapshot keeps its previous value.
            m_MarginValB = CLng(ctbtest.Columns("MarginValue").CellText(ctbtest.Row))
            m_cashsell = CLng(ctbtest.Columns("CashSell").CellText(ctbtest.Row))
            m_CashBuy = CLng(ctbtest.Columns("Limit").CellText(ctbtest.Row))
            m_M2MLimit = CLng(ctbtest.Columns("M2MLimit").CellText(ctbtest.Row))
            m_M2MlimitFNO = CLng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
            m_Margin = CLng(ctbtest.Columns("Margin").CellText(ctbtest.Row))
            m_MarginFNO = CLng(ctbtest.Columns("MarginALL").CellText(ctbtest.Row))
            m_FNOExpo = CLng(ctbtest.Columns("FNOExpo").CellText(ctbtest.Row))

            m_FNOOpt = CLng(ctbtest.Columns("FNOOpt").CellText(ctbtest.Row))

        Catch Ex As Exception
            ErrorLog(Ex)

        End Try

    End Sub

    ''' <summary>
    ''' Handles the ChequeImage button of the current row. It shows a cached image if there is one,
    ''' and otherwise asks the server for it by docket number.
    ''' </summary>
    Private Sub ctbtest_ButtonClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ctbtest.ButtonClick
        Try
            Dim strclientcode As String
            strclientcode = ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString
            Dim iClientReqID As Single
            Dim iReqID As Single
            iClientReqID = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(ctbtest.Row))
            iReqID = Conv2Int(ctbtest.Columns("ReqID").CellText(ctbtest.Row))

            ' The check uses the client code and client request id, so a row marked Image by
            ' UpdateNewLimit with no stored image still ends with Image Not Available.
            If g_objLimitReqs.IsChqImgAdded(strclientcode, iClientReqID) Then
                Dim imageData() As Byte = g_objLimitReqs.GetChqImage(strclientcode, iClientReqID)

                ' An empty or missing cached image leads to a server request; the picture is not
                ' shown here.
                If imageData Is Nothing OrElse imageData.Length = 0 Then
                    Dim stReq As New ViewChqImageReq()
                    stReq.DocketNo = iReqID
                    g_objMDIMain.ShowActivity("Request For View Cheque Image")
                    If Not SendData2Server(Struct2Bytes(stReq), MessageCodes.ImageView) Then
                        MsgBox("Error in sending View Cheque Image  Request")
                    End If
                Else
                    ' The main window displays the bytes; this form keeps no copy.
                    g_objMDIMain.DispChqImg(imageData)
                    g_objMDIMain.ShowActivity("Cheque Image Displayed")
                End If
            Else
                MsgBox("Image Not Available")
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows, in the status strip, the cash and FNO deposits of the client on the current row, the
    ''' unfiltered total row count and the exposure figure used by CanApprove.
    ''' </summary>
    Private Sub ctbtest_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctbtest.DoubleClick
        Try
            tlpDepositCash.Text = "Deposit Cash :" & CStr(g_objLimitReqs.GetCashDepositAmt(ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString)) & " "
            tlpDepositFNO.Text = "Deposit FNO :" & CStr(g_objLimitReqs.GetFnoDepositAmt(ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString)) & " "
            tlpTotalRecords.Text = "Total Records ->" & m_dt.Rows.Count.ToString()
            ' This is the same g_iLimitExposure that CanApprove multiplies against the morning
            ' amount.
            tlpExposureLimit.Text = "Exposure :" & g_iLimitExposure
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives each row its background colour. It is raised per row because FetchRowStyles is set at
    ''' load.
    ''' </summary>
    Private Sub ctbtest_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles ctbtest.FetchRowStyle

        Try

            Dim strStatus As String = ctbtest.Columns("Status").CellText(e.Row).ToString
            Dim Category As String = ctbtest.Columns("ClientCategory").CellText(e.Row).ToString
            Dim colorRejected As Color = Color.FromArgb(230, 122, 92)
            Dim colorPartlyApproved As Color = Color.FromArgb(195, 212, 227)
            Dim colorApproved As Color = Color.FromArgb(185, 209, 97)
            ' Pending rows are coloured by the hidden ClientCategory: S red, A yellow and F green.
            ' A Pending row with any other category keeps the default colour.
            If strStatus.ToString = eStatus.Pending.ToString AndAlso Category = "S" Then
                e.CellStyle.BackColor = Color.Red
            End If
            If strStatus.ToString = eStatus.Pending.ToString AndAlso Category = "A" Then
                e.CellStyle.BackColor = Color.Yellow
            End If
            If strStatus.ToString = eStatus.Pending.ToString AndAlso Category = "F" Then
                e.CellStyle.BackColor = Color.Green
            End If
            ' Decided rows take a fixed colour per status, whatever their category.
            If strStatus.ToString = eStatus.Approved.ToString Then
                e.CellStyle.BackColor = colorApproved

            End If
            If strStatus.ToString = eStatus.PartlyApproved.ToString Then
                e.CellStyle.BackColor = colorPartlyApproved
            End If
            If strStatus.ToString = eStatus.Rejected.ToString Then
                e.CellStyle.BackColor = colorRejected
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Keyboard shortcuts for the current row: Ctrl+R opens the predefined reasons form, F5
    ''' approves, F6 partly approves and F7 rejects. Each of these acts only on a Pending row and
    ''' ignores the Tick column.
    ''' </summary>
    Private Sub ctbtest_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctbtest.KeyDown
        ' These run on every key press, before the key is checked, and outside the Try block.
        Dim GroupID As String = g_objLimitReqs.GetGroupID(ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString.Trim)
        Dim stUpdate As New UpdateStatusHo
        Try
            ' The reasons form is opened without blocking; UpdateHoRemark writes its text into
            ' whichever row is current when it is called.
            If e.Control And e.KeyCode = Keys.R Then

                Dim ofrmpre As New frmPredefinedReasons
                If ctbtest.Columns("Status").CellText(ctbtest.Row) = eStatus.Pending.ToString Then
                    ofrmpre.Show()
                End If
            End If
            ' The limit check runs before the status check, so a row already decided can still
            ' show the limit message instead of Can't Modify.
            If e.KeyCode = Keys.F5 Then
                If Not CanApprove(g_iLimitExposure, Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row)), Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))) Then
                    MsgBox("Oops You Can't Approve this...This is Above Your Limit!!!", MsgBoxStyle.Information)
                    Exit Sub
                End If
                ' Only Pending rows can be approved from the keyboard.
                If ctbtest.Columns("Status").CellText(ctbtest.Row).ToString = eStatus.Pending.ToString Then

                    If MsgBox("Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Approve Limit Request") = MsgBoxResult.Yes Then

                        stUpdate.iAdHocLimit = enAdHocType.Addition
                        Dim Segment As String = ctbtest.Columns("Segment").CellText(ctbtest.Row).ToString().Trim()
                        If Segment = "EQUITY" Then
                            stUpdate.Segment = "E"
                            stUpdate.AppLimit.M2MLimitCash = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                            stUpdate.AppLimit.DepositCash = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))
                            stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(ctbtest.Row))
                        ElseIf Segment = "COMMODITY" Then
                            stUpdate.Segment = "C"
                            stUpdate.AppLimit.M2MlimitFno = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                            stUpdate.AppLimit.DepositFno = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))
                            stUpdate.AppLimit.MarginFno = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(ctbtest.Row))


                        ElseIf Segment = "OPTIONS" Then
                            stUpdate.Segment = "O"
                            stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                            stUpdate.AppLimit.DepositOpt = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))
                            stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MornM2MLimitALL").CellText(ctbtest.Row))
                        End If
                        stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(ctbtest.Row))
                        stUpdate.ClientCode = ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString()
                        stUpdate.HORemarks = ctbtest.Columns("HoRemarks").CellText(ctbtest.Row).ToString()
                        stUpdate.ReqIDClient = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(ctbtest.Row))
                        stUpdate.DocketNo = Conv2Int(ctbtest.Columns("ReqID").CellText(ctbtest.Row))
                        stUpdate.AppLimit.CashBuy = Conv2Sng(ctbtest.Columns("Limit").CellText(ctbtest.Row))
                        stUpdate.AppLimit.FNOExposure = Conv2Sng(ctbtest.Columns("FNOExpo").CellText(ctbtest.Row))
                        stUpdate.RequestMode = CInt(ctbtest.Columns("RequestMode").CellText(ctbtest.Row))
                        stUpdate.ApproveBy = gblVar.UserID.ToString()
                        stUpdate.status = eStatus.Approved
                        stUpdate.GroupID = GroupID
                        stUpdate.CustomerType = g_ClientType
                        If SendData2Server(Struct2Bytes(stUpdate), MessageCodes.UpdateStatusByHo) Then
                            ctbtest.Focus()
                        Else
                            ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                            cmbStatus.SelectedItem = eStatus.Pending.ToString
                        End If
                    Else
                        ' Answering No puts the row and the editor back to Pending, undoing any
                        ' change made through the status editor.
                        ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                        cmbStatus.SelectedItem = eStatus.Pending.ToString
                    End If
                Else
                    MsgBox("Can't Modify LimitRequest")
                End If

            End If
            ' Unlike F5, there is no CanApprove check for a partly-approved decision.
            If e.KeyCode = Keys.F6 Then
                If ctbtest.Columns("Status").CellText(ctbtest.Row).ToString = eStatus.Pending.ToString Then
                    If MsgBox("Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PartlyApproved Limit Request") = MsgBoxResult.Yes Then

                        stUpdate.iAdHocLimit = enAdHocType.Addition
                        Dim Segment As String = ctbtest.Columns("Segment").CellText(ctbtest.Row).ToString().Trim()
                        If Segment = "EQUITY" Then
                            stUpdate.Segment = "E"
                            stUpdate.AppLimit.M2MLimitCash = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                            stUpdate.AppLimit.DepositCash = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))
                            ' Margin comes from MarginALL here, while F5 and the Approve button
                            ' take it from MornM2MLimitALL.
                            stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MarginALL").CellText(ctbtest.Row))
                        ElseIf Segment = "COMMODITY" Then
                            stUpdate.Segment = "C"
                            stUpdate.AppLimit.M2MlimitFno = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                            stUpdate.AppLimit.DepositFno = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))
                            stUpdate.AppLimit.MarginFno = Conv2Sng(ctbtest.Columns("MarginALL").CellText(ctbtest.Row))
                        ElseIf Segment = "OPTIONS" Then
                            stUpdate.Segment = "O"
                            stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                            stUpdate.AppLimit.MarginCash = Conv2Sng(ctbtest.Columns("MarginALL").CellText(ctbtest.Row))
                            stUpdate.AppLimit.DepositOpt = Conv2Sng(ctbtest.Columns("MornM2MLimit").CellText(ctbtest.Row))
                        End If
                        stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(ctbtest.Row))
                        stUpdate.ClientCode = ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString()
                        stUpdate.HORemarks = ctbtest.Columns("HoRemarks").CellText(ctbtest.Row).ToString()
                        stUpdate.ReqIDClient = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(ctbtest.Row))
                        stUpdate.DocketNo = Conv2Int(ctbtest.Columns("ReqID").CellText(ctbtest.Row))
                        stUpdate.AppLimit.CashBuy = Conv2Sng(ctbtest.Columns("Limit").CellText(ctbtest.Row))
                        ' CashSell is sent only by this shortcut; the batch partly-approve button
                        ' does not set it.
                        stUpdate.AppLimit.CashSell = Conv2Sng(ctbtest.Columns("CashSell").CellText(ctbtest.Row))
                        stUpdate.AppLimit.FNOExposure = Conv2Sng(ctbtest.Columns("FNOExpo").CellText(ctbtest.Row))
                        stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("FNOOpt").CellText(ctbtest.Row))
                        stUpdate.ApproveBy = gblVar.UserID.ToString()
                        stUpdate.status = eStatus.PartlyApproved
                        stUpdate.GroupID = GroupID
                        stUpdate.CustomerType = g_ClientType
                        If SendData2Server(Struct2Bytes(stUpdate), MessageCodes.UpdateStatusByHo) Then
                            ctbtest.Focus()
                        Else
                            ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                            cmbStatus.SelectedItem = eStatus.Pending.ToString
                        End If
                    Else
                        ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                        cmbStatus.SelectedItem = eStatus.Pending.ToString
                    End If
                Else
                    MsgBox("Can't Modify LimitRequest")
                End If
            End If
            ' Rejects the current Pending row; amounts go out as zero, except MarginValue, which
            ' keeps the cell value.
            If e.KeyCode = Keys.F7 Then
                If ctbtest.Columns("Status").CellText(ctbtest.Row).ToString = eStatus.Pending.ToString Then
                    If MsgBox("Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Reject Limit Request") = MsgBoxResult.Yes Then


                        ' The segment code is still sent, so the server can tell which segment the
                        ' rejection refers to.
                        stUpdate.iAdHocLimit = enAdHocType.Addition
                        Dim Segment As String = ctbtest.Columns("Segment").CellText(ctbtest.Row).ToString().Trim()
                        If Segment = "EQUITY" Then
                            stUpdate.Segment = "E"
                            stUpdate.AppLimit.M2MLimitCash = Conv2Sng(0)
                        ElseIf Segment = "COMMODITY" Then
                            stUpdate.Segment = "C"
                            stUpdate.AppLimit.M2MlimitFno = Conv2Sng(0)
                        ElseIf Segment = "OPTIONS" Then
                            stUpdate.Segment = "O"
                            stUpdate.AppLimit.FNOOption = Conv2Sng(ctbtest.Columns("LimitAmount").CellText(ctbtest.Row))
                        End If

                        ' MarginValue is taken from the cell even on rejection, while MarginCash
                        ' and M2MLimitCash below are zeroed for every segment.
                        stUpdate.AppLimit.MarginValue = Conv2Sng(ctbtest.Columns("MarginValue").CellText(ctbtest.Row))
                        stUpdate.AppLimit.MarginCash = Conv2Sng(0)
                        stUpdate.AppLimit.M2MLimitCash = Conv2Sng(0)
                        stUpdate.ClientCode = ctbtest.Columns("ClientCode").CellText(ctbtest.Row).ToString()
                        stUpdate.HORemarks = ctbtest.Columns("HoRemarks").CellText(ctbtest.Row).ToString()
                        stUpdate.ReqIDClient = Conv2Int(ctbtest.Columns("ReqIDClient").CellText(ctbtest.Row))
                        stUpdate.DocketNo = Conv2Int(ctbtest.Columns("ReqID").CellText(ctbtest.Row))
                        stUpdate.AppLimit.CashBuy = Conv2Sng(0)
                        stUpdate.status = eStatus.Rejected
                        stUpdate.AppLimit.CashSell = Conv2Sng(0)
                        stUpdate.AppLimit.FNOExposure = Conv2Sng(0)
                        stUpdate.AppLimit.FNOOption = Conv2Sng(0)
                        stUpdate.ApproveBy = gblVar.UserID.ToString()
                        stUpdate.status = eStatus.Rejected
                        stUpdate.GroupID = GroupID
                        stUpdate.CustomerType = g_ClientType
                        If SendData2Server(Struct2Bytes(stUpdate), MessageCodes.UpdateStatusByHo) Then
                            ctbtest.Focus()
                        Else
                            ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                            cmbStatus.SelectedItem = eStatus.Pending.ToString
                        End If
                    Else
                        ctbtest(ctbtest.Row, "Status") = eStatus.Pending.ToString
                        cmbStatus.SelectedItem = eStatus.Pending.ToString
                    End If
                Else
                    MsgBox("Can't Modify LimitRequest")
                End If
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try


    End Sub


    ''' <summary>
    ''' Sets or clears Tick on visible Pending rows only. Because BeforeColEdit blocks edits on
    ''' decided rows, the ticks the batch buttons see are on Pending rows.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            For iCntr As Int32 = 0 To ctbtest.Splits(0).Rows.Count - 1
                ' Rows are addressed by display index, so only rows passing the current filter are
                ' touched.
                If ctbtest.Columns("Status").CellText(iCntr).ToString = eStatus.Pending.ToString Then
                    ctbtest(iCntr, "Tick") = chkSelectAll.Checked
                End If
            Next
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public entry for exporting the grid as currently shown to the given file. An error is logged
    ''' and not raised, so the caller gets no sign of failure.
    ''' </summary>
    Public Sub Savetoxl(ByVal sfilename As String)
        Try
            ctbtest.ExportToExcel(sfilename)
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    
    ''' <summary>
    ''' Builds a raw status fragment with one piece per checked box, in the order Pending, Approved,
    ''' PartlyApproved, Rejected. GetsearchQuery turns it into a valid filter by removing the
    ''' repeated prefixes and adding the closing bracket.
    ''' </summary>
    Private Function GetQueryString() As String
        Try
            Dim strQuery As String = ""
            Dim pending As String = ""
            Dim approved As String = ""
            Dim PartlyApp As String = ""
            Dim rejected As String = ""
            ' Each piece has the form Status In('Name', with its own prefix and a trailing comma.
            If chkPending.Checked Then
                pending = "Status In('" & eStatus.Pending.ToString & "',"
            End If
            If chkApproved.Checked Then
                approved = "Status In('" & eStatus.Approved.ToString & "',"
            End If
            If chkPartlyApproved.Checked Then
                PartlyApp = "Status In('" & eStatus.PartlyApproved.ToString & "',"
            End If
            If chkRejected.Checked Then
                rejected = "Status In('" & eStatus.Rejected.ToString & "',"
            End If

            ' For example, Pending and Rejected checked gives Status In('Pending',Status
            ' In('Rejected', and the step below drops the last comma. GetsearchQuery then replaces
            ' ,Status In( with a comma and appends ), giving Status In('Pending','Rejected').
            strQuery = strQuery & pending & approved & PartlyApp & rejected
            If chkApproved.Checked Or chkPending.Checked Or chkPartlyApproved.Checked Or chkRejected.Checked Then
                ' Drops only the final comma. With no box checked the string stays empty, and
                ' callers read an empty result as no status filter.
                strQuery = Mid(strQuery, 1, Len(strQuery) - 1)
            End If
            Return strQuery
        Catch Ex As Exception
            ErrorLog(Ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Restyles the grid after btnSearch_Click rebinds it to the filtered view, so the headings,
    ''' widths, hidden columns, buttons, editor and status styles from the load are present again.
    ''' Several widths differ from the load values, and the view style is not reapplied here.
    ''' </summary>
    Private Sub SetGridParameter()
        Try
            Dim objActFamily As New FontFamily("Tahoma")
            Dim objActFont As New Font(objActFamily, 8, FontStyle.Bold)
            ctbtest.HeadingStyle.BackColor = Color.Azure
            ctbtest.HeadingStyle.ForeColor = Color.CadetBlue
            ctbtest.HeadingStyle.Font = objActFont
            ctbtest.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
            ctbtest.Splits(0).DisplayColumns("Tick").Width = 20

            ctbtest.Splits(0).DisplayColumns("ClientCode").Width = 100
            ctbtest.Splits(0).DisplayColumns("BranchName").Width = 225
            ctbtest.Splits(0).DisplayColumns("MarginALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Width = 100
            ctbtest.Splits(0).DisplayColumns("Limit").Width = 100
            ctbtest.Splits(0).DisplayColumns("CashSell").Width = 100
            ctbtest.Splits(0).DisplayColumns("CashstockMargin").Width = 100
            ctbtest.Splits(0).DisplayColumns("FNOStock").Width = 100
            ctbtest.Splits(0).DisplayColumns("ClientDpStock").Width = 100
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("ChequeImage").Width = 20
            ctbtest.Splits(0).DisplayColumns("RequestTime").Width = 70
            ctbtest.Splits(0).DisplayColumns("ApprovalTime").Width = 70
            ctbtest.Splits(0).DisplayColumns("Status").Width = 100
            ctbtest.Splits(0).DisplayColumns("CombineLedger").Width = 100
            ctbtest.Splits(0).DisplayColumns("BranchRemarks").Width = 100
            ctbtest.Splits(0).DisplayColumns("HORemarks").Width = 100
            'Hide columns from GRid

            For iCol As Integer = 0 To g_alColumn2Hide.Count - 1
                ' Same hiding rule as at load; a listed name missing from the grid ends the
                ' restyling in the Catch.
                Dim strHideCol As String = CStr(g_alColumn2Hide.Item(iCol))
                ctbtest.Splits(0).DisplayColumns(strHideCol).Visible = False
            Next

            ' Row colouring has to be turned on again for the rebound grid.
            ctbtest.FetchRowStyles = True
            ctbtest.Splits(0).DisplayColumns("Status").FetchStyle = True
            ctbtest.Columns("Status").Editor = cmbStatus
            ctbtest.Columns("Horemarks").DataWidth = 100
            ctbtest.Splits(0).DisplayColumns("ChequeImage").Button = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonAlways = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonText = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonFooter = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonHeader = True


            Dim objBoldFamily As New FontFamily("Tahoma")
            Dim objboldFont As New Font(objBoldFamily, 10, FontStyle.Bold)

            ctbtest.Splits(0).DisplayColumns("ClientCode").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("BranchName").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MarginValue").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("Segment").Style.Font = objboldFont

            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MarginALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.BackColor = Color.Gray
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.BackColor = Color.Gray
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.BackColor = Color.Gray

            ctbtest.Columns("Tick").ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox

            Dim objStyle As New C1.Win.C1TrueDBGrid.Style
            Dim objNewItem As Font
            objNewItem = New Font(objStyle.Font, FontStyle.Bold)
            objStyle.Font = objNewItem
            objStyle.BackColor = Color.ForestGreen

            ctbtest.AddRegexCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.NormalCell, objStyle, eStatus.Pending.ToString)

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the grid to the given view and then restyles it. It follows the same steps as
    ''' SetGridParameter, but also refreshes and reapplies the view style chosen by the radio
    ''' options.
    ''' </summary>
    Private Sub SetGridParameter1(ByVal data As DataView)
        Try

            ' Binding comes first, so the column lookups below address columns of the new source.
            ctbtest.DataSource = data

            Dim objActFamily As New FontFamily("Tahoma")
            Dim objActFont As New Font(objActFamily, 8, FontStyle.Bold)
            ctbtest.HeadingStyle.BackColor = Color.Azure
            ctbtest.HeadingStyle.ForeColor = Color.CadetBlue
            ctbtest.HeadingStyle.Font = objActFont
            ctbtest.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
            ctbtest.Splits(0).DisplayColumns("Tick").Width = 20

            ctbtest.Splits(0).DisplayColumns("ClientCode").Width = 100
            ctbtest.Splits(0).DisplayColumns("BranchName").Width = 225
            ctbtest.Splits(0).DisplayColumns("MarginALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Width = 100
            ctbtest.Splits(0).DisplayColumns("Limit").Width = 100
            ctbtest.Splits(0).DisplayColumns("CashSell").Width = 100
            ctbtest.Splits(0).DisplayColumns("CashstockMargin").Width = 100
            ctbtest.Splits(0).DisplayColumns("FNOStock").Width = 100
            ctbtest.Splits(0).DisplayColumns("ClientDpStock").Width = 100
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Width = 100
            ctbtest.Splits(0).DisplayColumns("ChequeImage").Width = 20
            ctbtest.Splits(0).DisplayColumns("RequestTime").Width = 70
            ctbtest.Splits(0).DisplayColumns("ApprovalTime").Width = 70
            ctbtest.Splits(0).DisplayColumns("Status").Width = 100
            ctbtest.Splits(0).DisplayColumns("CombineLedger").Width = 100
            ctbtest.Splits(0).DisplayColumns("BranchRemarks").Width = 100
            ctbtest.Splits(0).DisplayColumns("HORemarks").Width = 100
            'Hide columns from GRid

            For iCol As Integer = 0 To g_alColumn2Hide.Count - 1
                Dim strHideCol As String = CStr(g_alColumn2Hide.Item(iCol))
                ctbtest.Splits(0).DisplayColumns(strHideCol).Visible = False
            Next

            ctbtest.FetchRowStyles = True
            ctbtest.Splits(0).DisplayColumns("Status").FetchStyle = True
            ctbtest.Columns("Status").Editor = cmbStatus
            ctbtest.Columns("Horemarks").DataWidth = 100
            ctbtest.Splits(0).DisplayColumns("ChequeImage").Button = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonAlways = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonText = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonFooter = True
            ctbtest.Splits(0).DisplayColumns("ChequeImage").ButtonHeader = True


            Dim objBoldFamily As New FontFamily("Tahoma")
            Dim objboldFont As New Font(objBoldFamily, 10, FontStyle.Bold)

            ctbtest.Splits(0).DisplayColumns("ClientCode").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("BranchName").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("MarginValue").Style.Font = objboldFont
            ctbtest.Splits(0).DisplayColumns("Segment").Style.Font = objboldFont

            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MarginALL").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("LimitAmount").Style.ForeColor = Color.Blue
            ctbtest.Splits(0).DisplayColumns("MornM2MLimit").Style.BackColor = Color.Gray
            ctbtest.Splits(0).DisplayColumns("MornM2MLimitALL").Style.BackColor = Color.Gray
            ctbtest.Splits(0).DisplayColumns("MornMarginALL").Style.BackColor = Color.Gray

            ctbtest.Refresh()
            ctbtest.Columns("Tick").ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
            ' Restores the view chosen by OptSingle, OptMulti or OptV.
            SetViewStyle()

            Dim objStyle As New C1.Win.C1TrueDBGrid.Style
            Dim objNewItem As Font
            objNewItem = New Font(objStyle.Font, FontStyle.Bold)
            objStyle.Font = objNewItem
            objStyle.BackColor = Color.ForestGreen

            ctbtest.AddRegexCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.NormalCell, objStyle, eStatus.Pending.ToString)

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether an approval is within the user's exposure. Only a client type of BPT is
    ''' limited; for it, approval is allowed when the exposure times one more than the morning
    ''' amount exceeds the requested amount. Single arguments are converted to Long on the way in.
    ''' </summary>
    Private Function CanApprove(ByVal iLimit As Long, ByVal AppLimit As Long, ByVal MornLimit As Long) As Boolean
        Try
            ' Every other client type passes without a check.
            If g_ClientType = "BPT" Then
                ' For example, with exposure 5 and morning amount 1000, the bound is 5 × 1001 =
                ' 5005. A request of 4000 passes and one of 6000 fails. The comparison is strict,
                ' so a request of exactly 5005 also fails.
                If iLimit * (MornLimit + 1) > AppLimit Then Return True Else Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' An exception counts as not allowed, so the caller shows the limit message and sends
            ' nothing.
            Return False
        End Try
    End Function

#Region "Update Data"

    ''' <summary>
    ''' Lets UpdateNewLimit re-call itself on the form's thread with the same argument.
    ''' </summary>
    Private Delegate Sub dgUpdateNewLimit(ByVal stLimitReq As ReqLimitData)
    ''' <summary>
    ''' Public entry for a new request pushed in while the form is open. It adds one row built like
    ''' the load rows and registers the request's branch and client for the search lists.
    ''' </summary>
    Public Sub UpdateNewLimit(ByVal stLimitReq As ReqLimitData)
        Try
            ' Called from another thread, the call is marshalled to the UI thread with Invoke and
            ' waits until the row is added; m_dt is only changed on the thread that owns the grid.
            If Me.InvokeRequired Then
                Dim objNewLimit As New dgUpdateNewLimit(AddressOf UpdateNewLimit)
                Me.Invoke(objNewLimit, New Object() {stLimitReq})
            Else
                ' g_objLimitReqs is updated with the request before the lookups below read from
                ' it.
                g_objLimitReqs.UpdateMorningLimit(stLimitReq)

                Dim myRow As DataRow = m_dt.NewRow
                myRow("Tick") = False
                myRow("ClientCode") = stLimitReq.ClientCode.ToString
                myRow("BranchName") = g_objLimitReqs.GetBranchName(stLimitReq.ClientCode.ToString)
                myRow("BranchRemarks") = stLimitReq.BranchRemarks.ToString
                myRow("HoRemarks") = stLimitReq.HORemarks.ToString
                myRow("ReqID") = stLimitReq.DocketNo
                myRow("ReqIDClient") = stLimitReq.ClientReqID
                myRow("Limit") = stLimitReq.ReqLimit.CashBuy
                myRow("CashSell") = stLimitReq.ReqLimit.CashSell
                myRow("M2MLimit") = stLimitReq.ReqLimit.M2MLimitCash
                myRow("FNOExpo") = stLimitReq.ReqLimit.FNOExposure
                myRow("FNOOpt") = stLimitReq.ReqLimit.FNOOption
                myRow("Status") = stLimitReq.Status.ToString
                myRow("Margin") = stLimitReq.ReqLimit.MarginCash
                myRow("FNOLiveMargin") = stLimitReq.FNOLiVeMargin
                myRow("RequestMode") = stLimitReq.RequestMode
                myRow("DPValue") = stLimitReq.GHVStock
                myRow("THVStock") = stLimitReq.THVStock
                myRow("GHV%") = stLimitReq.GHVPerc
                myRow("THV%") = stLimitReq.THVPerc
                myRow("ProjRISK") = stLimitReq.ProjRisk
                myRow("ActualRisk") = stLimitReq.ActualRisk

                myRow("ClientGroup") = g_objLimitReqs.GetClientGroup(stLimitReq.ClientCode.ToString)
                myRow("ClientCategory") = g_objLimitReqs.GetClientCategory(stLimitReq.ClientCode.ToString)
                myRow("MarginALL") = stLimitReq.ReqLimit.MarginCash
                myRow("MornMarginALL") = g_objLimitReqs.GetMaxMarginCash(stLimitReq.ClientCode)
                myRow("RequestMode") = stLimitReq.RequestMode
                myRow("RequestedBy") = stLimitReq.RequestedBy

                If stLimitReq.Segment.Trim = "E" Then
                    myRow("Segment") = "EQUITY"
                    myRow("LimitAmount") = stLimitReq.ReqLimit.M2MLimitCash
                    myRow("MornM2MLimitALL") = g_objLimitReqs.GetMaxM2MLimitCash(stLimitReq.ClientCode.Trim.ToString)
                    myRow("MornM2MLimit") = CSng(g_objLimitReqs.GetCashDepositAmt(stLimitReq.ClientCode.Trim).ToString)
                ElseIf stLimitReq.Segment.Trim = "C" Then
                    myRow("Segment") = "COMMODITY"
                    myRow("LimitAmount") = stLimitReq.ReqLimit.M2MlimitFno
                    myRow("MornM2MLimitALL") = g_objLimitReqs.GetMaxM2MlimitFno(stLimitReq.ClientCode.Trim.ToString)
                    myRow("MornM2MLimit") = CSng(g_objLimitReqs.GetFnoDepositAmt(stLimitReq.ClientCode.Trim).ToString)
                ElseIf stLimitReq.Segment.Trim = "O" Then
                    myRow("Segment") = "OPTIONS"
                    myRow("LimitAmount") = stLimitReq.ReqLimit.FNOOption
                    myRow("MornM2MLimitALL") = g_objLimitReqs.GetMaxFNOOption(stLimitReq.ClientCode.Trim.ToString)
                    myRow("MornM2MLimit") = CSng(g_objLimitReqs.GetOptDepositAmt(stLimitReq.ClientCode.Trim).ToString)
                End If
                myRow("MarginValue") = stLimitReq.ReqLimit.MarginValue
                ' Every pushed request is marked Image without the IsChqImgAdded check used at
                ' load; ctbtest_ButtonClick still checks before showing anything.
                myRow("ChequeImage") = "Image"

                If stLimitReq.iReqDateTime <> 0 Then
                    myRow("RequestTime") = N2D(CType(stLimitReq.iReqDateTime, UInt32)).TimeOfDay
                End If

                ' As at load, only the entry with key 0 fills the ledger and stock columns;
                ' MornMarginALL is already set above from GetMaxMarginCash.
                Dim ht As Hashtable = g_objLimitReqs.GetLimitReqs(stLimitReq.ClientCode.ToString)
                For Each de As DictionaryEntry In ht
                    If CType(de.Key, Int32) = 0 Then
                        Dim stLimit As InitLimitData = CType(de.Value, InitLimitData)
                        myRow("CombineLedger") = stLimit.CashLedger
                        myRow("FNOLedger") = stLimit.FNOLedger
                        myRow("UnclearChqcash") = stLimit.UnclearChqcash
                        myRow("UnclearChqFNO") = stLimit.UnclearChqFNO
                        myRow("ClientType") = stLimit.ClientType
                        myRow("Trading") = stLimit.Trading
                        myRow("CashstockMargin") = stLimit.CashstockMargin
                        myRow("ClientDpStock") = stLimit.ClientDpStock
                        myRow("FNOStock") = stLimit.FNOStock
                        myRow("FNOMargin") = stLimit.FNOMargin
                        myRow("ExptAndViolation") = stLimit.ExptAndViolation.ToString()
                    End If
                Next

                ' No ApprovalTime is set, so a new row shows that cell empty until
                ' UpdateApprovalLimit fills it.
                m_dt.Rows.Add(myRow)
                ctbtest.Refresh()

                ' The Contains checks keep Hashtable.Add from throwing on a branch or client that
                ' is already listed.
                If Not (m_htBr.Contains(g_objLimitReqs.GetBranchName(stLimitReq.ClientCode.ToString))) Then
                    m_htBr.Add(g_objLimitReqs.GetBranchName(stLimitReq.ClientCode.ToString), g_objLimitReqs.GetBranchName(stLimitReq.ClientCode.ToString))
                End If
                If Not (m_htCl.Contains(stLimitReq.ClientCode.ToString)) Then
                    m_htCl.Add(stLimitReq.ClientCode.ToString, stLimitReq.ClientCode.ToString)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgUpdateApprovalLimit(ByVal stLimitReq As UpdateStatusHo, ByVal prevamt As Int64)
    ''' <summary>
    ''' Public entry for a decision coming back for a docket. It writes the approved amounts and
    ''' status into every row with that ReqID, then refreshes the morning columns of all rows of the
    ''' same client and segment, and accepts the changes.
    ''' </summary>
    Public Sub UpdateApprovalLimit(ByVal stLimitReq As UpdateStatusHo, ByVal prevamt As Int64)
        Try
            If Me.InvokeRequired Then
                Dim ApprovalLimit As New dgUpdateApprovalLimit(AddressOf UpdateApprovalLimit)
                Me.Invoke(ApprovalLimit, New Object() {stLimitReq, prevamt})
            Else
               
                Dim m_reqid As Integer = stLimitReq.DocketNo
                ' The filter has the form ReqID=1234; with no matching row the array is empty,
                ' GetUpperBound(0) is -1, and the loop does nothing.
                Dim seltmpRowsReqID() As DataRow = m_dt.Select("ReqID=" & m_reqid)

                For iCntr As Int32 = 0 To seltmpRowsReqID.GetUpperBound(0)
                    seltmpRowsReqID(iCntr)("Tick") = False
                    seltmpRowsReqID(iCntr)("Status") = stLimitReq.status.ToString
                    seltmpRowsReqID(iCntr)("CashSell") = stLimitReq.AppLimit.CashSell
                    seltmpRowsReqID(iCntr)("Limit") = stLimitReq.AppLimit.CashBuy
                    seltmpRowsReqID(iCntr)("M2MLimit") = stLimitReq.AppLimit.M2MLimitCash
                    seltmpRowsReqID(iCntr)("Margin") = stLimitReq.AppLimit.MarginCash
                    seltmpRowsReqID(iCntr)("FNOExpo") = stLimitReq.AppLimit.FNOExposure
                    seltmpRowsReqID(iCntr)("FNOOpt") = stLimitReq.AppLimit.FNOOption
                    seltmpRowsReqID(iCntr)("HoRemarks") = stLimitReq.HORemarks.ToString
                    seltmpRowsReqID(iCntr)("ApprovalTime") = N2D(CType(stLimitReq.iAppDateTime, UInt32)).TimeOfDay
                    seltmpRowsReqID(iCntr)("MarginValue") = stLimitReq.AppLimit.MarginValue
                    ' LimitAmount takes the caller's prevamt, not an amount from stLimitReq.
                    seltmpRowsReqID(iCntr)("LimitAmount") = prevamt
                    seltmpRowsReqID(iCntr)("MarginALL") = stLimitReq.AppLimit.MarginCash
                Next

                Dim Segment As String = String.Empty
                ' Maps the one-letter code back to the grid text; any other code leaves Segment
                ' empty for the second filter.
                If stLimitReq.Segment = "C" Then
                    Segment = "COMMODITY"
                ElseIf stLimitReq.Segment = "E" Then
                    Segment = "EQUITY"
                ElseIf stLimitReq.Segment = "O" Then
                    Segment = "OPTIONS"
                End If

                ' Matches every request row of this client in this segment, not only the decided
                ' docket, so the morning columns stay equal across that client's requests.
                Dim seltmpRows() As DataRow = m_dt.Select("ClientCode='" & stLimitReq.ClientCode.ToString & "' AND Segment='" & Segment.Trim & "'")
                For iCnt As Int32 = 0 To seltmpRows.GetUpperBound(0)
                    ' A zero or negative amount leaves the morning cell untouched.
                    If stLimitReq.AppLimit.MarginCash > 0 Then
                        seltmpRows(iCnt)("MornMarginALL") = stLimitReq.AppLimit.MarginCash
                    End If
                    If stLimitReq.AppLimit.M2MLimitCash > 0 Then
                        ' For example, GetAppMargin returning 2000 and an approved M2MLimitCash of
                        ' 500 give MornM2MLimitALL 2500. If the FNO amount is also positive, the
                        ' next step overwrites it.
                        seltmpRows(iCnt)("MornM2MLimitALL") = g_objLimitReqs.GetAppMargin(stLimitReq.ClientCode.Trim) + stLimitReq.AppLimit.M2MLimitCash
                    End If
                    If stLimitReq.AppLimit.M2MlimitFno > 0 Then
                        seltmpRows(iCnt)("MornM2MLimitALL") = g_objLimitReqs.GetAppMarginFNO(stLimitReq.ClientCode.Trim) + stLimitReq.AppLimit.M2MlimitFno
                    End If

                Next iCnt
                ' Marks all pending row changes in m_dt as accepted before the grid is redrawn.
                Me.m_dt.AcceptChanges()
                ctbtest.Refresh()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgUpdateApprovalLimit2(ByVal stLimitReq As ReqLimitData)
    ''' <summary>
    ''' Public entry that refreshes only the morning columns for a client and segment from a
    ''' ReqLimitData; no row status or request amount is changed. It runs on the UI thread through
    ''' Invoke when needed.
    ''' </summary>
    Public Sub UpdateApprovalLimit2(ByVal stLimitReq As ReqLimitData)
        Try
            If Me.InvokeRequired Then
                Dim ApprovalLimit2 As New dgUpdateApprovalLimit2(AddressOf UpdateApprovalLimit2)
                Me.Invoke(ApprovalLimit2, New Object() {stLimitReq})
            Else

                Dim Segment As String = String.Empty
                If stLimitReq.Segment = "C" Then
                    Segment = "COMMODITY"
                ElseIf stLimitReq.Segment = "E" Then
                    Segment = "EQUITY"
                ElseIf stLimitReq.Segment = "O" Then
                    Segment = "OPTIONS"
                End If
                ' Same client and segment match as in UpdateApprovalLimit.
                Dim seltmpRows() As DataRow = m_dt.Select("ClientCode='" & stLimitReq.ClientCode.ToString & "' AND Segment='" & Segment.Trim & "'")


                For iCnt As Int32 = 0 To seltmpRows.GetUpperBound(0)
                    If stLimitReq.ReqLimit.MarginCash > 0 Then
                        seltmpRows(iCnt)("MornMarginALL") = stLimitReq.AppLimit.MarginCash
                    End If
                    If stLimitReq.ReqLimit.M2MLimitCash > 0 Then
                        ' For example, MarginValue 300 and GetAppMargin 2000 give 2300. The
                        ' conditions test ReqLimit amounts, while MornMarginALL above is taken
                        ' from AppLimit.
                        seltmpRows(iCnt)("MornM2MLimitALL") = stLimitReq.ReqLimit.MarginValue + g_objLimitReqs.GetAppMargin(stLimitReq.ClientCode.Trim)
                    End If
                    If stLimitReq.ReqLimit.M2MlimitFno > 0 Then
                        seltmpRows(iCnt)("MornM2MLimitALL") = stLimitReq.ReqLimit.MarginValue + g_objLimitReqs.GetAppMarginFNO(stLimitReq.ClientCode.Trim)
                    End If

                Next iCnt
                Me.m_dt.AcceptChanges()
                ctbtest.Refresh()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Delegate Sub dgUpdateHoRemark(ByVal sRemark As String)
    ''' <summary>
    ''' Public entry that writes a remark into the HORemarks cell; it is marshalled to the UI thread
    ''' when needed.
    ''' </summary>
    Public Sub UpdateHoRemark(ByVal sRemark As String)
        Try
            If Me.InvokeRequired Then
                Dim HORemark As New dgUpdateHoRemark(AddressOf UpdateHoRemark)
                Me.Invoke(HORemark, New Object() {sRemark})
            Else
                ' The target is the grid's current row at the moment of the call, so changing rows
                ' while the reasons form is open changes which request gets the remark.
                ctbtest(ctbtest.Row, "HORemarks") = sRemark
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Refills the search value combo to match the chosen option. The comparison is against the
    ''' SearchBy names added in populatecmb, and an empty selection makes ToString throw, which is
    ''' logged.
    ''' </summary>
    Private Sub cmbSearchOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSearchOption.SelectedIndexChanged
        Try
            If cmbSearchOption.SelectedItem.ToString() = SearchBy.BranchName.ToString Then
                PopulateCmbSearchBy(SearchBy.BranchName)
            End If
            If cmbSearchOption.SelectedItem.ToString() = SearchBy.ClientCode.ToString Then
                PopulateCmbSearchBy(SearchBy.ClientCode)
            End If
            If cmbSearchOption.SelectedItem.ToString() = SearchBy.SegmentType.ToString Then
                PopulateCmbSearchBy(SearchBy.SegmentType)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the search value text and items, then lists branch names or client codes from the
    ''' hashtables, or the four Segment names.
    ''' </summary>
    Private Sub PopulateCmbSearchBy(ByVal eSearchBy As SearchBy)
        Try
            ' Clearing first keeps values from the previous option out of the list.
            cmbSearchBy.Refresh()
            cmbSearchBy.Text = ""
            cmbSearchBy.Items.Clear()
            Select Case eSearchBy
                Case SearchBy.BranchName
                    ' The array is sized to the key count; with no keys it is empty and nothing is
                    ' added. Hashtable key order is not defined, so the list is unsorted.
                    Dim aBanchName(m_htBr.Count - 1) As String
                    m_htBr.Keys.CopyTo(aBanchName, 0)
                    With cmbSearchBy
                        .Items.AddRange(aBanchName)
                        .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        .AutoCompleteSource = AutoCompleteSource.ListItems
                    End With
                Case SearchBy.ClientCode
                    Dim aClient(m_htCl.Count - 1) As String
                    m_htCl.Keys.CopyTo(aClient, 0)
                    With cmbSearchBy
                        .Items.AddRange(aClient)
                        .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        .AutoCompleteSource = AutoCompleteSource.ListItems
                    End With
                ' Values are matched with LIKE against the Segment column. DataTable string
                ' comparison ignores case unless CaseSensitive is set, so Commodity matches
                ' COMMODITY.
                Case SearchBy.SegmentType
                    With cmbSearchBy
                        .Items.Add(Segment.EQUITY.ToString)
                        .Items.Add(Segment.FNO.ToString)
                        .Items.Add(Segment.Commodity.ToString)
                        .Items.Add(Segment.Options.ToString)
                        .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        .AutoCompleteSource = AutoCompleteSource.ListItems
                    End With
            End Select
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Combines a LIKE match on the chosen search column with the status filter from
    ''' GetQueryString. An empty result means no filter, and every row is shown.
    ''' </summary>
    Private Function GetsearchQuery() As String
        Dim strsearch As String = String.Empty
        Try
            ' With no search option picked, only the status boxes count.
            If cmbSearchOption.SelectedIndex <> -1 Then
                Select Case cmbSearchOption.SelectedItem.ToString
                    Case SearchBy.BranchName.ToString
                        ' With no status box checked, the filter is the search match alone, for
                        ' example BranchName like '%North%'.
                        If GetQueryString() = "" Then
                            strsearch = "BranchName like '%" & cmbSearchBy.SelectedItem.ToString.Trim & "%'"
                        ElseIf cmbSearchBy.SelectedIndex <> -1 Then
                            ' With both present, the result is, for example, BranchName like
                            ' '%North%' AND Status In('Pending','Rejected').
                            strsearch = "BranchName like '%" & cmbSearchBy.SelectedItem.ToString.Trim & "%' AND " & GetQueryString.Replace(",Status In(", ",") & ")"
                        Else
                            If GetQueryString() = "" Then
                                strsearch = ""
                            Else
                                strsearch = GetQueryString.Replace(",Status In(", ",") & ")"
                            End If
                        End If
                    Case SearchBy.ClientCode.ToString
                        If GetQueryString() = "" Then
                            strsearch = "ClientCode like '%" & cmbSearchBy.SelectedItem.ToString.Trim & "%'"
                        ElseIf cmbSearchBy.SelectedIndex <> -1 Then
                            strsearch = "ClientCode like '%" & cmbSearchBy.SelectedItem.ToString.Trim & "%'AND " & GetQueryString.Replace(",Status In(", ",") & ")"
                        Else
                            If GetQueryString() = "" Then
                                strsearch = ""
                            Else
                                strsearch = GetQueryString.Replace(",Status In(", ",") & ")"
                            End If
                        End If
                    Case SearchBy.SegmentType.ToString
                        If GetQueryString() = "" Then
                            strsearch = "Segment like '%" & cmbSearchBy.SelectedItem.ToString.Trim & "%'"
                        ElseIf cmbSearchBy.SelectedIndex <> -1 Then
                            strsearch = "Segment like '%" & cmbSearchBy.SelectedItem.ToString.Trim & "%'AND " & GetQueryString.Replace(",Status In(", ",") & ")"
                        Else
                            If GetQueryString() = "" Then
                                strsearch = ""
                            Else
                                strsearch = GetQueryString.Replace(",Status In(", ",") & ")"
                            End If
                        End If
                    ' Covers option text outside the three SearchBy names; only the status filter
                    ' applies.
                    Case Else
                        If GetQueryString() = "" Then
                            strsearch = ""
                        Else
                            strsearch = GetQueryString.Replace(",Status In(", ",") & ")"
                        End If

                End Select
            Else
                ' No search option: the status filter alone, or an empty string that clears the
                ' filter.
                If GetQueryString() = "" Then
                    strsearch = ""
                Else
                    strsearch = GetQueryString.Replace(",Status In(", ",") & ")"
                End If
            End If
        Catch ex As Exception
            ' Any error, such as reading a search value when none is selected, is logged, and the
            ' empty result removes the filter.
            ErrorLog(ex)
            Return String.Empty
        End Try
        Return strsearch
    End Function

    ''' <summary>
    ''' True only when both combos have a list item selected; typed text that matches no item leaves
    ''' SelectedIndex at -1 and fails the check.
    ''' </summary>
    Private Function ChkCmbFilled() As Boolean
        Try
            If cmbSearchBy.SelectedIndex <> -1 AndAlso cmbSearchOption.SelectedIndex <> -1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Private Sub unChkChkbox()
        Try
            If chkApproved.Checked Then
                chkApproved.Checked = False
            End If
            If chkPartlyApproved.Checked Then
                chkPartlyApproved.Checked = False
            End If
            If chkPending.Checked Then
                chkPending.Checked = False
            End If
            If chkRejected.Checked Then
                chkRejected.Checked = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmnuXL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuXL.Click


    End Sub

    
    ''' <summary>
    ''' Shared by the three view-style radio buttons; each change reapplies the chosen view to the
    ''' grid.
    ''' </summary>
    Private Sub OptSingle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptSingle.CheckedChanged, OptMulti.CheckedChanged, OptV.CheckedChanged
        Try
            SetViewStyle()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the grid's data view from the radio buttons; when none is checked, the current view is
    ''' kept.
    ''' </summary>
    Private Sub SetViewStyle()
        Try
            If OptSingle.Checked Then
                ctbtest.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
            ElseIf OptMulti.Checked Then
                ctbtest.DataView = CType(6, C1.Win.C1TrueDBGrid.DataViewEnum)
            ElseIf OptV.Checked Then
                ctbtest.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

   
End Class
