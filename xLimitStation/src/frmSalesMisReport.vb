' A form that shows a hierarchy of entities in a tree and, for a chosen entity, a brokerage report
' in the C1 flex grid cfgbrokearge, in the MisReport, ExchWiseMisReport or RMPerf mode passed to
' the constructor. After load it builds the tree from the shared g_htEntitysDetails and
' g_htParentChild tables. If those tables are still empty, it first asks the server for entity
' IDs. Double-clicking a node or a grid row sets m_SelectedNode and m_Eth and then clicks
' btnGetData, which sends a BrokGridDataReq with the message code for the mode. Results come back
' through the public Populate*, DisplayCounter and UpdateTitle* methods, which use Invoke to move
' onto the UI thread before touching controls. Each grid drill-down pushes the report being left
' onto m_alClickedNode, so Back can pop it and request it again.
Imports System
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Imports System.Drawing

Public Class frmSalesMisReport

    ''' <summary>
    ''' Delegate types for the public update methods below, so that a call from a non-UI thread can
    ''' re-invoke the same method through Me.Invoke.
    ''' </summary>
    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Private Delegate Sub dg_UpdateTitleStartRequest()
    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Private Delegate Sub dg_UpdateTitlePopulateDone()
    Private Delegate Sub dg_Populategrid(ByVal al As ArrayList)
    Private Delegate Sub dg_PopulateEntityID(ByVal alStkRes As ArrayList)
    Private Delegate Sub dg_PopulateExchCmb(ByVal alExchData As ArrayList)
    Private Delegate Sub dg_ClearGrid()
    Private Delegate Sub dg_PopulategridExchWise(ByVal al As ArrayList)

    ''' <summary>
    ''' The node that PopulateTree1 adds children under; BeforeExpand, PopulateTree and SearchInTree
    ''' set it before nodes are added or painted.
    ''' </summary>
    Private g_ParentNode As TreeNode
    Private objFormSettings As New GridSettings.clsFormSettings
    Private objGridSettings As New GridSettings.clsGridSettings


    ''' <summary>
    ''' Base caption; the UpdateTitle* methods and DisplayCounter append status text to it and later
    ''' restore it.
    ''' </summary>
    Private m_sTitle As String
    ''' <summary>
    ''' Text of the node to report on, normally "Name(ID)"; btnGetData_Click pulls the ID out of the
    ''' parentheses, or uses the whole trimmed text when there are none.
    ''' </summary>
    Private m_SelectedNode As String
    ''' <summary>
    ''' Sent as Eth in every request; 0 for a plain entity drill-down, otherwise the number taken
    ''' from a grid row whose EntityID is one of the listed codes.
    ''' </summary>
    Private m_Eth As Integer
    Private m_ReportType As eMisReportType
    ''' <summary>
    ''' Nodes currently painted blue and bold by PaintTree, so UnpaintTree can reset exactly those
    ''' nodes.
    ''' </summary>
    Private m_alTreeNodeSeach As New ArrayList
    ''' <summary>
    ''' Sorted copy of every entity ID key, filled once by GetallENtityIDMappedUnderHigherLevel; F3
    ''' search scans it for substring matches.
    ''' </summary>
    Private m_AllEntities() As String = Nothing
    ''' <summary>
    ''' Matches for the current F3 search text; m_iSearchStartFrom is the index of the next one to
    ''' jump to.
    ''' </summary>
    Private m_alFinalSearchkeys As New ArrayList

    Private m_dtFrom As Date
    Private m_dtTo As Date
    Private m_iCurrRow As Integer

    ''' <summary>
    ''' Which period option is active; it is passed to the date-wise revenue tracker so that form
    ''' uses the same period type.
    ''' </summary>
    Private m_ReqType As eReqType

    ''' <summary>
    ''' m_PrevSerachKey and m_NewSerachKey differ only after the search text has changed, which
    ''' tells F3 to rebuild the match list.
    ''' </summary>
    Private m_PrevSerachKey As String
    Private m_NewSerachKey As String

    ''' <summary>
    ''' Lineage and Eth of the last request sent; a grid double-click pushes them so Back can return
    ''' to that report.
    ''' </summary>
    Private m_PrevEntityID As String
    Private m_PrevEth As Integer
    Private m_Exch As String
    Private m_iSearchStartFrom As Integer = 0
    ''' <summary>
    ''' Stack of RTNodeClickInfo entries, one per grid drill-down; Back pops the last one and a tree
    ''' double-click empties it.
    ''' </summary>
    Private m_alClickedNode As New ArrayList

    Public Sub New(ByVal oReportView As eMisReportType)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The report type must be stored before the Tag is chosen, because the Tag becomes the
        ' GridName that the grid settings are saved under, giving each mode its own layout.
        m_ReportType = oReportView
        ' Add any initialization after the InitializeComponent() call.
        If m_ReportType = eMisReportType.MisReport Then
            cfgbrokearge.Tag = "MisReport"
        ElseIf m_ReportType = eMisReportType.ExchWiseMisReport Then
            cfgbrokearge.Tag = "ExchWiseMisReport"
        ElseIf m_ReportType = eMisReportType.RMPerf Then
            cfgbrokearge.Tag = "RMPerformence"
        End If

        ' setting for form
        objFormSettings.ParentForm = Me
        objFormSettings.FormName = Me.Name
        objFormSettings.UserId = gblVar.UserID
        'setting for grid
        objGridSettings.ParentForm = Me
        objGridSettings.GridName = cfgbrokearge.Tag.ToString()
        objGridSettings.Grid = cfgbrokearge
        objGridSettings.ContextMenuStrip = cmnuOthers
        objGridSettings.UserId = gblVar.UserID
        objGridSettings.CloseOnEscapeKey = False ' so that grid settings screen wont close when escape is pressed
        ' AfterFormLoad builds the tree and styles once the grid settings helper has loaded, so
        ' the form does no set-up of its own in Load.
        AddHandler objGridSettings.AfterFormLoad, AddressOf AfterFormLoad
    End Sub

    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal value As String)
            m_sTitle = value
            ' The caption also becomes the form text, and the status methods build their captions
            ' from it.
            Me.Text = value
        End Set
    End Property


    Private Sub xtbSearch_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xtbSearch.MouseHover
        Try
            ToolTip1.SetToolTip(xtbSearch, "Press F3 For Next Entity Search")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbSearch_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbSearch.MouseLeave
        Try
            ToolTip1.Hide(xtbSearch)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnBack_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.MouseHover
        Try
            ToolTip1.SetToolTip(btnBack, "Press <- Key ON Key Borad For Back")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnBack_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.MouseLeave
        Try
            ToolTip1.Hide(btnBack)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub xtbSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbSearch.TextChanged
        Try
            ' Shifting the old value into m_PrevSerachKey on every edit makes the two keys unequal
            ' after any change, which KeyDown uses to tell whether the match list is stale.
            m_PrevSerachKey = m_NewSerachKey
            m_NewSerachKey = xtbSearch.Text.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSalesMisReport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Select Case m_ReportType
                Case eMisReportType.MisReport
                    g_objMDIMain.mnuBaseReport.Enabled = True
                Case eMisReportType.RMPerf
                    g_objMDIMain.mnuRMPerformance.Enabled = True
                Case eMisReportType.ExchWiseMisReport
                    g_objMDIMain.mnuExchWiseBaseReport.Enabled = True
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSalesMisReport_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F3 steps through the entities whose ID contains the search text. With three matches,
            ' successive presses show matches 0, 1 and 2, then report "Search Complete" and wrap
            ' back to 0.
            If e.KeyCode = Keys.F3 Then
                ' The text is unchanged since the last rebuild, so the existing match list and
                ' position are kept.
                If (m_PrevSerachKey = m_NewSerachKey) Then
                Else
                    m_alFinalSearchkeys.Clear()
                    ' m_AllEntities is filled by PopulateTree, so this scan depends on the tree
                    ' having been built first.
                    For iterator As Integer = 0 To m_AllEntities.GetUpperBound(0)
                        If (m_AllEntities(iterator).Contains(xtbSearch.Text.Trim)) Then
                            m_alFinalSearchkeys.Add(m_AllEntities(iterator).Trim)
                        End If
                    Next
                    ' Equalising the keys marks the list as current until the text is edited
                    ' again.
                    m_PrevSerachKey = m_NewSerachKey
                    m_iSearchStartFrom = 0
                End If

                If (m_alFinalSearchkeys.Count > 0) Then
                    SearchInTree(m_alFinalSearchkeys(m_iSearchStartFrom).ToString)
                    m_iSearchStartFrom = m_iSearchStartFrom + 1
                    If (m_iSearchStartFrom = m_alFinalSearchkeys.Count) Then
                        MsgBox("Search Complete")
                        m_iSearchStartFrom = 0
                    End If
                Else
                    MsgBox("No Data Found")
                End If
            End If

            ' The Left arrow acts as the Back button.
            If (e.KeyCode = Keys.Left) Then
                btnBack.PerformClick()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSalesMisReport_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Chr(27) is Escape; the grid settings screen is set not to close on Escape, so this
            ' handler closes the form instead.
            If e.KeyChar = Chr(27) Then
                CloseForm()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            ' Unlike F3, this needs an exact entity ID that is a key in g_htEntitysDetails.
            SearchInTree(xtbSearch.Text.Trim)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub dtpTO_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTO.ValueChanged
        Try
            m_dtTo = dtpTO.Value
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        Try
            m_dtFrom = dtpFrom.Value
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the report request from m_SelectedNode, m_Eth and the period dates, and sends it with
    ''' the message code for m_ReportType. The tree double-click, the grid double-click and Back all
    ''' reach this handler through PerformClick, so the checks here apply to every request.
    ''' </summary>
    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetData.Click

        Try
            Dim objBrokGridDataReq As New LimitStructure.mdlStructureSalesMis.BrokGridDataReq
            If (radDateRange.Checked) Then
                ' For a custom range, both ends are cut to midnight so the time of day on the
                ' pickers does not leak into the request.
                m_dtTo = New Date(dtpTO.Value.Year, dtpTO.Value.Month, dtpTO.Value.Day, 0, 0, 0)
                m_dtFrom = New Date(dtpFrom.Value.Year, dtpFrom.Value.Month, dtpFrom.Value.Day, 0, 0, 0)

            End If
            ' The month-to-date and year-to-date options leave m_dtTo at the time the option was
            ' picked, not at midnight.
            objBrokGridDataReq.iTo = ClassLibrary.mdlCommon.D2N(m_dtTo)
            objBrokGridDataReq.iFrom = ClassLibrary.mdlCommon.D2N(m_dtFrom)
            objBrokGridDataReq.Eth = m_Eth
            If (Not (IsNothing(m_SelectedNode))) Then
                If (radDateRange.Checked OrElse radMtoD.Checked OrElse RadYtoD.Checked) Then
                    Dim sSplit() As String = Nothing
                    ' Node text "Name(ABC)" splits into "Name" and "ABC)", and removing ")" leaves
                    ' the lineage "ABC"; text with no parenthesis is sent as it is.
                    If (m_SelectedNode.Contains("(")) Then
                        sSplit = m_SelectedNode.Split("(")
                        objBrokGridDataReq.Lineage = sSplit(1).Replace(")", "")
                    Else
                        objBrokGridDataReq.Lineage = m_SelectedNode.Trim
                    End If
                    objBrokGridDataReq.UserID = gblVar.UserID.Trim
                    If (ISdateValid()) Then
                        Select Case m_ReportType
                            Case eMisReportType.MisReport
                                UpdateTitleStartRequest()
                                ' The lineage and Eth are recorded before sending, so a later grid
                                ' double-click can push this report for Back.
                                m_PrevEntityID = objBrokGridDataReq.Lineage.Trim
                                m_PrevEth = objBrokGridDataReq.Eth
                                If (Not SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objBrokGridDataReq), LimitStructure.mdlStructureServer.MessageCodes.BrokGridData)) Then
                                    MsgBox("Error In Sending Data")
                                    ' On a send failure the caption and cursor are reset here,
                                    ' because no reply will arrive to reset them.
                                    UpdateTitlePopulateDone()
                                End If
                            Case eMisReportType.RMPerf
                                UpdateTitleStartRequest()
                                m_PrevEntityID = objBrokGridDataReq.Lineage.Trim
                                m_PrevEth = objBrokGridDataReq.Eth
                                If (Not SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objBrokGridDataReq), LimitStructure.mdlStructureServer.MessageCodes.RMPerf)) Then
                                    MsgBox("Error In Sending Data")
                                    UpdateTitlePopulateDone()
                                End If

                            Case eMisReportType.ExchWiseMisReport
                                ' Convert.ToString turns a missing selection into an empty string,
                                ' so no exchange selected gives the prompt below instead of an
                                ' exception.
                                Dim sExch As String = Convert.ToString(cmbExch.SelectedItem).Trim
                                If (sExch <> "") Then


                                    m_PrevEntityID = objBrokGridDataReq.Lineage.Trim
                                    m_PrevEth = objBrokGridDataReq.Eth
                                    objBrokGridDataReq.Exch = cmbExch.SelectedItem.ToString.Trim
                                    If (Not SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objBrokGridDataReq), LimitStructure.mdlStructureServer.MessageCodes.BrokGridExchWiseData)) Then
                                        MsgBox("Error In Sending Data")
                                    End If
                                Else
                                    MsgBox("Please Select the Exchange")
                                    cmbExch.Focus()
                                End If

                        End Select
                    Else
                        MsgBox("Wrong Date Selection")
                    End If
                Else
                    MsgBox("Please Select AtLeast One Option")
                End If
            Else
                MsgBox("Please Select The Node First")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sends an empty BrokGridDataReq with the GetExchange code; the exchange list is filled by
    ''' PopulateExchCmb.
    ''' </summary>
    Private Sub getExchCmb()
        Try
            Dim objBrokGridDataReq As New LimitStructure.mdlStructureSalesMis.BrokGridDataReq

            If (Not (SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objBrokGridDataReq), LimitStructure.mdlStructureServer.MessageCodes.GetExchange))) Then
                MsgBox("Error In Sending Request To Server")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub TreeView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDoubleClick
        Try
            ' A tree double-click starts a new drill-down: Eth is reset to 0 and, after the
            ' request is sent, the Back stack is emptied.
            m_SelectedNode = TreeView1.SelectedNode.Text.Trim.ToString
            m_Eth = 0
            btnGetData.PerformClick()
            m_alClickedNode.Clear()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub TreeView1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        Try
            ' Only one node stays highlighted: the previous highlight is cleared before the newly
            ' selected node is painted.
            UnpaintTree()
            m_SelectedNode = e.Node.Text
            PaintTree(e.Node)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Try
            Dim nodCurrentNode As TreeNode = e.Node
            ' PopulateTree1 adds children under g_ParentNode, so it must point at the expanding
            ' node before the call.
            g_ParentNode = nodCurrentNode
            ' A node whose only child is the "dummy1" placeholder has not been loaded yet; once
            ' loaded, later expands skip this block.
            If (nodCurrentNode.Nodes(0).Text = "dummy1") Then
                nodCurrentNode.Nodes(0).Text = ""

                nodCurrentNode.Nodes.Clear()
                ' The lookup key is the node's key, its entity ID.
                PopulateTree1(e.Node.Name)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' One handler serves all three period options; it shows the date pickers only for a custom
    ''' range and sets m_dtFrom, m_dtTo and m_ReqType for whichever option is checked.
    ''' </summary>
    Private Sub radDateRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDateRange.CheckedChanged, _
                                          radMtoD.CheckedChanged, _
                                          RadYtoD.CheckedChanged

        Try
            lblFrom.Visible = radDateRange.Checked
            lblTO.Visible = radDateRange.Checked
            lblFrom.Visible = radDateRange.Checked
            dtpTO.Visible = radDateRange.Checked
            dtpFrom.Visible = (radDateRange.Checked)

            If (radDateRange.Checked) Then
                m_dtTo = dtpTO.Value
                m_dtFrom = dtpFrom.Value
                m_ReqType = eReqType.DateRange
            End If

            If (radMtoD.Checked) Then
                ' Month to date runs from midnight on the 1st of the current month until now; on
                ' the 15th that means the 1st to the 15th.
                Dim dtFrom As Date = New Date(Now.Year, Now.Month, 1, 0, 0, 0)
                m_dtTo = Now
                m_dtFrom = dtFrom
                m_ReqType = eReqType.MonthTODate
            End If

            If (RadYtoD.Checked) Then
                ' The year-to-date period starts on 1 April of the current financial year.
                Dim dtfrom As Date = New Date(If(Now.Month < 4, Now.Year - 1, Now.Year), 4, 1, 0, 0, 0)
                m_dtTo = Now
                m_dtFrom = dtfrom
                m_ReqType = eReqType.YearTodate
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgbrokearge_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgbrokearge.DoubleClick
        Try
            ' The EntityID cell of the selected row becomes the next node to drill into.
            m_SelectedNode = cfgbrokearge.Rows(cfgbrokearge.RowSel)("EntityID").ToString()
            ' When that cell holds one of these codes, it is used as the Eth number, and the
            ' entity stays the one currently shown.
            If (m_SelectedNode.Trim = "1" OrElse _
                m_SelectedNode.Trim = "2" OrElse m_SelectedNode.Trim = "3" OrElse _
                m_SelectedNode.Trim = "4" OrElse m_SelectedNode.Trim = "5" OrElse _
                m_SelectedNode.Trim = "6" OrElse m_SelectedNode.Trim = "7" OrElse _
                m_SelectedNode.Trim = "8" OrElse m_SelectedNode.Trim = "9" OrElse m_SelectedNode.Trim = "999") Then
                ' Implicit conversion of the code string to an Integer.
                m_Eth = m_SelectedNode
                m_SelectedNode = m_PrevEntityID
            Else
                m_Eth = 0
            End If
            ' The report on screen is pushed before the new request changes m_PrevEntityID, so
            ' Back returns to it.
            Dim objRTNodeClickInfo As New mdlCommon.RTNodeClickInfo
            objRTNodeClickInfo.EntityID = m_PrevEntityID.Trim
            objRTNodeClickInfo.Eth = m_PrevEth
            m_alClickedNode.Add(objRTNodeClickInfo)
            btnGetData.PerformClick()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgbrokearge_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgbrokearge.MouseDown
        Try
            ' The row under the mouse is recorded for the context menu, which reads the EntityID
            ' from it in cmnuDateWiseRT_Click.
            m_iCurrRow = cfgbrokearge.Row
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgbrokearge_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cfgbrokearge.MouseLeave
        Try
            ToolTip1.Hide(cfgbrokearge)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgbrokearge_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgbrokearge.MouseMove

        Try
            ' MouseRow is negative when the pointer is not over a row.
            If (cfgbrokearge.MouseRow >= 0) Then
                Dim objCellStyle As CellStyle = cfgbrokearge.Rows(cfgbrokearge.MouseRow).Style
                ' Shows "<EntityID> Is <style name>", where the style is "Entity" or "Client" as
                ' set by the Populate methods.
                Dim sTooltip As String = cfgbrokearge.Rows(cfgbrokearge.MouseRow)("EntityID").ToString() & " Is " & objCellStyle.Name.Trim.ToString()
                ' The tooltip is set again only when its text changes, so moving within one row
                ' does not reassign it.
                If (sTooltip <> ToolTip1.GetToolTip(cfgbrokearge)) Then
                    ToolTip1.SetToolTip(cfgbrokearge, sTooltip)
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        Try
            ' An empty stack means no drill-down has been made since the last tree double-click.
            If (m_alClickedNode.Count <> 0) Then
                Dim sEntityName As String = String.Empty
                Dim objnodeClickInfo As mdlCommon.RTNodeClickInfo = CType(m_alClickedNode.Item(m_alClickedNode.Count - 1), mdlCommon.RTNodeClickInfo)
                Dim sEntityID As String = objnodeClickInfo.EntityID.Trim
                Dim objEntityIDINfo As mdlCommon.EntityIDInfo = CType(mdlCommon.g_htEntitysDetails.Item(sEntityID.Trim), mdlCommon.EntityIDInfo)
                sEntityName = objEntityIDINfo.sEntityName.Trim.ToString
                ' The node text is rebuilt as "Name(ID)" so btnGetData_Click pulls the same ID
                ' back out; the entity must be a key in g_htEntitysDetails.
                m_SelectedNode = sEntityName & "(" & sEntityID.ToString.Trim & ")"
                m_Eth = CType(m_alClickedNode.Item(m_alClickedNode.Count - 1), mdlCommon.RTNodeClickInfo).Eth
                btnGetData.PerformClick()
                ' The entry is popped only after the request; btnGetData_Click then records the
                ' popped entity as m_PrevEntityID.
                m_alClickedNode.RemoveAt(m_alClickedNode.Count - 1)
            Else
                MsgBox("You are at root")
                Return
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub GetallENtityIDMappedUnderHigherLevel()
        Try

            ' The array is filled once; entities added to g_htEntitysDetails later are not picked
            ' up.
            If (IsNothing(m_AllEntities)) Then

                ReDim m_AllEntities(g_htEntitysDetails.Keys.Count - 1)

                ' The ID keys are copied and then sorted, so F3 visits the matches in ascending ID
                ' order.
                g_htEntitysDetails.Keys.CopyTo(m_AllEntities, 0)

                Array.Sort(m_AllEntities)

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs once the grid settings helper has loaded the form. It loads exchanges for the
    ''' exchange-wise mode and picks month to date by default. It then builds the tree, either
    ''' directly from the cached tables or after requesting the entity IDs.
    ''' </summary>
    Private Sub AfterFormLoad()
        Try
            Dim styEntity As CellStyle
            Dim styClient As CellStyle
            Select Case m_ReportType
                Case eMisReportType.ExchWiseMisReport
                    getExchCmb()

            End Select
            ' Checking the option fires its CheckedChanged handler, which sets the month-to-date
            ' dates and m_ReqType.
            radMtoD.Checked = True
            Dim objBrokGridDataReq As New LimitStructure.mdlStructureSalesMis.BrokGridDataReq
            objBrokGridDataReq.Lineage = gblVar.UserIDForRT.Trim
            ' With no cached hierarchy, the entity IDs are requested from the server under the
            ' root user's lineage, and the tree is built when they arrive.
            If g_htParentChild.Count = 0 Then
                UpdateTitleStartRequest()
                If (Not SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(objBrokGridDataReq), LimitStructure.mdlStructureServer.MessageCodes.GetEntityIds)) Then
                    MsgBox("Error In Sending Request To Server")
                    UpdateTitlePopulateDone()
                End If

            Else
                PopulateTree()

            End If
            ' Both styles copy "Normal" and change only the colours; "Client" marks rows named
            ' "OWN", and the tooltip shows the style name.
            styEntity = cfgbrokearge.Styles.Add("Entity", cfgbrokearge.Styles("Normal"))
            styEntity.ForeColor = Color.Black
            styEntity.BackColor = Color.LightYellow

            styClient = cfgbrokearge.Styles.Add("Client", cfgbrokearge.Styles("Normal"))
            styClient.ForeColor = Color.Black
            styClient.BackColor = Color.LightGray

            Select Case m_ReportType
                Case eMisReportType.MisReport, eMisReportType.RMPerf
                    cmbExch.Visible = False
                    lblExch.Visible = False
                Case eMisReportType.ExchWiseMisReport
                    Title = "BaseReportExchangeWise"
                    cmbExch.Visible = True
                    lblExch.Visible = True

            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Highlights the path to sEntity. The entity's lineage is split on "\", and each ancestor
    ''' below the root user is painted and expanded. Expanding loads its children, so the next level
    ''' can be found by key. With lineage "ROOT\A\B" and root user ROOT, the loop visits ROOT
    ''' (skipped) and A (painted and expanded), and at level 2 it finds and paints sEntity itself.
    ''' </summary>
    Private Sub SearchInTree(ByVal sEntity As String)
        Try
            UnpaintTree()
            Dim sLineageData As String = String.Empty
            Dim bRootEntityfound As Boolean = False
            Dim iLevel As Integer = 0
            ' Only IDs known in g_htEntitysDetails can be searched, and only when the root user's
            ' ID appears in their lineage.
            If (g_htEntitysDetails.Contains(sEntity.Trim)) Then
                Dim objEntityData As EntityIDInfo = CType(g_htEntitysDetails.Item(sEntity), EntityIDInfo)
                sLineageData = objEntityData.sLieange.Trim
                If sLineageData.Contains(gblVar.UserIDForRT.Trim) Then
                    Dim sUIDs() As String = sLineageData.Split("\")
                    For iIndex As Integer = 0 To sUIDs.GetUpperBound(0) - 1
                        iLevel = iLevel + 1
                        If (sUIDs(iIndex).Trim <> "") Then
                            If (sUIDs(iIndex).Trim = gblVar.UserIDForRT.Trim) Then
                                bRootEntityfound = True
                            End If
                            If (bRootEntityfound AndAlso sUIDs(iIndex).Trim <> gblVar.UserIDForRT.Trim) Then
                                ' Nodes.Find matches the node key, which PopulateTree and
                                ' PopulateTree1 set to the entity ID.
                                Dim ar As TreeNode() = TreeView1.Nodes.Find(sUIDs(iIndex).Trim, True)
                                If (ar.Length <> 0) Then
                                    g_ParentNode = ar(0)
                                    PaintTree(g_ParentNode)
                                    g_ParentNode.Expand()

                                End If
                            End If

                        End If
                        ' The last lineage segment is not looped over, so the target is found by
                        ' its own ID once the level reaches the array's upper bound.
                        If (iLevel = sUIDs.GetUpperBound(0)) Then
                            Dim ar As TreeNode() = TreeView1.Nodes.Find(sEntity.Trim, True)
                            If (ar.Length <> 0) Then
                                g_ParentNode = ar(0)
                                PaintTree(g_ParentNode)
                            End If
                        End If
                    Next
                Else
                    MsgBox("Entity ID Not Found Under This Hirerchy  ")
                End If
            Else
                MsgBox("Entity ID Not Found ")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from the cached tables. The root node shows "Name(ID)" for the upper-cased
    ''' root user. The root's direct children are added with the entity ID as key and "Name(ID)" as
    ''' text.
    ''' </summary>
    Private Sub PopulateTree()
        Try
            Me.TreeView1.Nodes.Clear()
            ' The root node is created with text only, so it has no key and Nodes.Find by ID never
            ' returns it.
            TreeView1.Nodes.Add(New TreeNode(CType(mdlCommon.g_htEntitysDetails.Item(gblVar.UserIDForRT.Trim.ToUpper), mdlCommon.EntityIDInfo).sEntityName.Trim.ToString + "(" & gblVar.UserIDForRT.Trim.ToUpper & ")"))
            Dim iParentNode As New TreeNode
            iParentNode = TreeView1.Nodes(0)
            g_ParentNode = iParentNode
            TreeView1.ExpandAll()

            Dim ht As Hashtable = Nothing
            ht = CType(mdlCommon.g_htParentChild.Item(gblVar.UserIDForRT.Trim.ToUpper), Hashtable)
            Dim idicht As IDictionaryEnumerator = ht.GetEnumerator()
            While idicht.MoveNext()
                Dim de As DictionaryEntry = idicht.Current
                Dim dht As Hashtable = Nothing
                dht = CType(mdlCommon.g_htParentChild.Item(de.Key.ToString), Hashtable)
                ' The child's key is its entity ID, which BeforeExpand passes to PopulateTree1 and
                ' which SearchInTree finds with Nodes.Find.
                Dim cNode As TreeNode = g_ParentNode.Nodes.Add(de.Key.ToString, de.Value.ToString())
                ' A child that is itself a parent in g_htParentChild gets a "dummy1" placeholder,
                ' so it shows an expand arrow and loads its children lazily.
                If Not (IsNothing(dht)) Then
                    Dim dummyNode As TreeNode = cNode.Nodes.Add("dummy1")
                End If
            End While
            iParentNode.Expand()

            GetallENtityIDMappedUnderHigherLevel()

            ' Sort orders siblings by their "Name(ID)" text.
            TreeView1.Sort()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Adds the children of sParentID under g_ParentNode, using the same key, text and placeholder
    ''' rules as PopulateTree.
    ''' </summary>
    Private Sub PopulateTree1(ByVal sParentID As String)
        Try
            Dim mHash As Hashtable = Nothing

            mHash = CType(mdlCommon.g_htParentChild.Item(sParentID.Trim), Hashtable)

            Dim myEnumerator As IDictionaryEnumerator = mHash.GetEnumerator()
            While myEnumerator.MoveNext()
                Dim de As DictionaryEntry = myEnumerator.Current
                Dim dHash As Hashtable = Nothing
                dHash = CType(mdlCommon.g_htParentChild.Item(de.Key.ToString), Hashtable)
                Dim cNode As TreeNode = g_ParentNode.Nodes.Add(de.Key.ToString, de.Value.ToString())
                If Not (IsNothing(dHash)) Then
                    Dim dummyNode As TreeNode = cNode.Nodes.Add("dummy1")
                End If
            End While

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub UnpaintTree()
        Try
            If Not (IsNothing(m_alTreeNodeSeach)) Then
                For iIterator As Integer = 0 To m_alTreeNodeSeach.Count - 1
                    Dim myNode As TreeNode = CType(m_alTreeNodeSeach.Item(iIterator), TreeNode)
                    myNode.ForeColor = Color.Black
                    ' A new regular font is built from the tree's own font to undo the bold that
                    ' PaintTree applied.
                    myNode.NodeFont = New Font(TreeView1.Font.Name, TreeView1.Font.Size, FontStyle.Regular)

                Next
                m_alTreeNodeSeach.Clear()
            End If

        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub

    Private Sub PaintTree(ByRef TvNode As TreeNode)
        Try
            TvNode.ForeColor = Color.Blue
            TvNode.NodeFont = New Font(TreeView1.Font.Name, TreeView1.Font.Size, FontStyle.Bold)
            ' EnsureVisible expands ancestors and scrolls as needed, so a search hit is on screen.
            TvNode.EnsureVisible()
            m_alTreeNodeSeach.Add(TvNode)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub


    Private Sub CloseForm()
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' For a custom range, the dates are formatted as "ddMMMyy" and parsed back, which drops the
    ''' time, so only the calendar days are compared. From the 5th to the 4th fails; the same day
    ''' passes. The period options always pass. If an exception is caught, the function returns the
    ''' default False.
    ''' </summary>
    Private Function ISdateValid() As Boolean
        Try
            If (radDateRange.Checked) Then
                If (ClassLibrary.mdlCommon.D2N(CDate(dtpFrom.Value.ToString("ddMMMyy"))) > ClassLibrary.mdlCommon.D2N(CDate(dtpTO.Value.ToString("ddMMMyy")))) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    Public Function validselect() As Boolean
        Try
            ' Row 0 is the header row; a failed check returns the default False.
            If (m_iCurrRow > 0) Then
                Return True
            Else
                MsgBox("Please select grid Data")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Sub cmnuDateWiseRT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDateWiseRT.Click
        Try

            Dim sClientID As String = String.Empty
            If (validselect()) Then
                sClientID = CType(cfgbrokearge.Rows(m_iCurrRow)("EntityID"), String).Trim

                ' The shared tracker form is created only when none exists, it was disposed or it
                ' is hidden; otherwise the open one is reused with the new entity.
                If (g_ofrmDateWiseRevenueTracker Is Nothing OrElse g_ofrmDateWiseRevenueTracker.IsDisposed OrElse Not g_ofrmDateWiseRevenueTracker.Visible) Then
                    If ((m_iCurrRow <> -1 Or m_iCurrRow <> 0) And sClientID.Trim <> "") Then
                        g_ofrmDateWiseRevenueTracker = New frmEntityWiseRevenueTracker(eReportType.RTDateWise)
                        g_ofrmDateWiseRevenueTracker.MdiParent = g_objMDIMain
                        g_objMDIMain.mnuDateWiseRT.Enabled = False
                        g_ofrmDateWiseRevenueTracker.Title = "Date Wise Revenue Tracker For " & sClientID.Trim
                        g_ofrmDateWiseRevenueTracker.xtbSearch.Text = sClientID
                        g_ofrmDateWiseRevenueTracker.Show()
                        ' The dates and period type are set before the tracker's btnGetData is
                        ' clicked, so its request uses this form's period.
                        g_ofrmDateWiseRevenueTracker.Todate = m_dtTo
                        g_ofrmDateWiseRevenueTracker.FromDate = m_dtFrom
                        g_ofrmDateWiseRevenueTracker.ReqType = m_ReqType
                        g_ofrmDateWiseRevenueTracker.BringToFront()
                        g_ofrmDateWiseRevenueTracker.btnGetData.PerformClick()

                    End If
                Else

                    g_ofrmDateWiseRevenueTracker.xtbSearch.Text = sClientID
                    g_ofrmDateWiseRevenueTracker.Title = "Date Wise Revenue Tracker For " & sClientID.Trim
                    g_ofrmDateWiseRevenueTracker.Show()
                    g_ofrmDateWiseRevenueTracker.Todate = m_dtTo
                    g_ofrmDateWiseRevenueTracker.FromDate = m_dtFrom
                    g_ofrmDateWiseRevenueTracker.ReqType = m_ReqType
                    g_ofrmDateWiseRevenueTracker.BringToFront()
                    g_ofrmDateWiseRevenueTracker.btnGetData.PerformClick()
                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Set title and start cursor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateTitleStartRequest()
        Try
            ' Called from a non-UI thread, the method re-enters itself on the UI thread through
            ' Invoke; on the UI thread it updates the caption and shows the wait cursor.
            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(d)
            Else
                Me.Text = Title + " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Set Title & cursor when data start populating
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(d)
            Else
                Me.Text = Title + " : Populating Data.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Set Title & Cursor after Populating Done
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateTitlePopulateDone()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(d)
            Else
                Me.Text = Title
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Public Sub DisplayCounter(ByVal iPktcount As Integer)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(d, New Object() {iPktcount})
            Else
                ' For example, 12 gives "Title::- Data Remaining :12 Packets."; at 0 the plain
                ' title is restored.
                Me.Text = Title + "::- Data Remaining :" + CStr(iPktcount) + " Packets."

                If (iPktcount = 0) Then
                    Me.Text = Title
                End If

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Merges hierarchy packets into the shared tables and then rebuilds the tree.
    ''' g_htEntitysDetails maps ID to name and lineage. g_htParentChild maps a parent ID to a
    ''' Hashtable of child ID to "Name(ID)". An ID that is already present is not added again, so
    ''' repeated packets do not duplicate entries.
    ''' </summary>
    Public Sub PopulateEntityID(ByVal alStkRes As ArrayList)
        Try
            If Me.InvokeRequired Then
                Dim ddpopulateGrid As New dg_PopulateEntityID(AddressOf PopulateEntityID)
                Me.Invoke(ddpopulateGrid, New Object() {alStkRes})
            Else
                UpdateTitlePopulatingData()
                Dim objData As New LimitStructure.mdlStructureSalesMis.HeirarchyDataRes
                For ialData As Integer = 0 To alStkRes.Count - 1
                    objData = CType(alStkRes(ialData), LimitStructure.mdlStructureSalesMis.HeirarchyDataRes)
                    For iRec As Integer = 0 To objData.Data.GetUpperBound(0)
                        ' Within a packet, the first record with an empty EntityID ends that
                        ' packet's records.
                        If (objData.Data(iRec).EntityID.Trim <> "") Then

                            Dim objEntityidInfo As mdlCommon.EntityIDInfo
                            If Not (g_htEntitysDetails.Contains(objData.Data(iRec).EntityID.Trim)) Then
                                objEntityidInfo = New mdlCommon.EntityIDInfo
                                objEntityidInfo.sEntityName = objData.Data(iRec).EntityName.Trim
                                objEntityidInfo.sLieange = objData.Data(iRec).Lineage.Trim
                                g_htEntitysDetails.Add(objData.Data(iRec).EntityID.Trim, objEntityidInfo)
                            End If

                            ' An existing parent gets the child added to its child table; a new
                            ' parent gets a new one-entry table.
                            If (g_htParentChild.Contains(objData.Data(iRec).ParentID.Trim)) Then
                                Dim htChildInfo As New Hashtable
                                htChildInfo = CType(g_htParentChild.Item(objData.Data(iRec).ParentID.Trim), Hashtable)
                                If Not (htChildInfo.Contains(objData.Data(iRec).EntityID.Trim)) Then

                                    htChildInfo.Add(objData.Data(iRec).EntityID.Trim, objData.Data(iRec).EntityName.Trim + "(" + objData.Data(iRec).EntityID.Trim + ")")
                                End If
                                g_htParentChild.Item(objData.Data(iRec).ParentID.Trim) = htChildInfo
                            Else
                                Dim htChildInfo As New Hashtable
                                htChildInfo.Add(objData.Data(iRec).EntityID.Trim, objData.Data(iRec).EntityName.Trim + "(" + objData.Data(iRec).EntityID.Trim + ")")
                                g_htParentChild.Add(objData.Data(iRec).ParentID.Trim, htChildInfo)
                            End If
                        Else
                            Exit For
                        End If
                    Next
                Next
                UpdateTitlePopulateDone()
                PopulateTree()

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub PopulateExchCmb(ByVal alExchData As ArrayList)
        Dim oExchData As LimitStructure.mdlStructureSalesMis.GetExchange
        Try
            If Me.InvokeRequired Then
                Dim dgPopulateExchCmb As New dg_PopulateExchCmb(AddressOf PopulateExchCmb)
                Me.Invoke(dgPopulateExchCmb, New Object() {alExchData})
            Else
                cmbExch.Items.Clear()
                For InterExch As Integer = 0 To alExchData.Count - 1
                    oExchData = New LimitStructure.mdlStructureSalesMis.GetExchange
                    oExchData = CType(alExchData.Item(InterExch), LimitStructure.mdlStructureSalesMis.GetExchange)
                    For iRec As Integer = 0 To oExchData.stGetExchData.GetUpperBound(0)
                        ' Entries whose first character is NUL are left out of the combo.
                        If (Not Asc(oExchData.stGetExchData(iRec).Exchange.ToString) = 0) Then
                            cmbExch.Items.Add(oExchData.stGetExchData(iRec).Exchange)
                        End If
                    Next

                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refills the grid from BrokGridData packets. Row 0 is the header and row 1 is the "Totals"
    ''' row, so data starts at row 2. Within each packet, reading stops at the first record with an
    ''' empty EntityID.
    ''' </summary>
    Public Sub Populategrid(ByVal al As ArrayList)
        Try
            If (Me.InvokeRequired) Then
                Dim ddpopulateGrid As New dg_Populategrid(AddressOf Populategrid)
                Me.Invoke(ddpopulateGrid, New Object() {al})
            Else
                UpdateTitlePopulatingData()
                Dim iOpRow As Integer
                ' Redraw stays off while rows are added and is turned back on before the totals
                ' and column sizing.
                cfgbrokearge.Redraw = False
                iOpRow = 2
                ' Setting the count to 2 drops the old data and keeps only the header and Totals
                ' rows.
                cfgbrokearge.Rows.Count = 2

                cfgbrokearge.Rows(1)("EntityID") = "Totals"

                Dim objBrokGridData As LimitStructure.mdlStructureSalesMis.BrokGridData = CType(al(0), LimitStructure.mdlStructureSalesMis.BrokGridData)
                ' The isFamily flag of the first packet's first record hides every refund and net
                ' column for the whole grid.
                If (objBrokGridData.Data(0).isFamily = 1) Then
                    cfgbrokearge.Cols("EquityRefund").Visible = False
                    cfgbrokearge.Cols("CommRefund").Visible = False
                    cfgbrokearge.Cols("CurrRefund").Visible = False
                    cfgbrokearge.Cols("GrossRefund").Visible = False

                    cfgbrokearge.Cols("EquityNet").Visible = False
                    cfgbrokearge.Cols("CommNet").Visible = False
                    cfgbrokearge.Cols("CurrNet").Visible = False
                    cfgbrokearge.Cols("GrossNet").Visible = False

                End If

                For ialData As Integer = 0 To al.Count - 1
                    objBrokGridData = CType(al(ialData), LimitStructure.mdlStructureSalesMis.BrokGridData)

                    For irec As Integer = 0 To objBrokGridData.Data.GetUpperBound(0)


                        If Not (objBrokGridData.Data(irec).EntityID = "") Then
                            Dim irow As Integer = irec
                            cfgbrokearge.Rows.Add()
                            cfgbrokearge.Rows(iOpRow)("EntityID") = objBrokGridData.Data(irow).EntityID.ToString
                            cfgbrokearge.Rows(iOpRow)("EntityName") = objBrokGridData.Data(irow).EntityName.ToString
                            cfgbrokearge.Rows(iOpRow)("EquityTurnOver") = objBrokGridData.Data(irow).TOVer
                            cfgbrokearge.Rows(iOpRow)("EquityBrokearge") = objBrokGridData.Data(irow).Brokerage
                            ' Optional columns are written only when the current grid layout
                            ' contains them; IndexOf returns -1 for a missing column.
                            If Not cfgbrokearge.Cols.IndexOf("Salary") = -1 Then
                                cfgbrokearge.Rows(iOpRow)("Salary") = objBrokGridData.Data(irow).Salary
                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Target") = -1 Then
                                cfgbrokearge.Rows(iOpRow)("Target") = objBrokGridData.Data(irow).Target
                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Variance") = -1 Then
                                cfgbrokearge.Rows(iOpRow)("Variance") = objBrokGridData.Data(irow).Variance
                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Heirarchy") = -1 Then

                                cfgbrokearge.Rows(iOpRow)("Heirarchy") = objBrokGridData.Data(irow).Lineage

                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Basic") = -1 Then

                                cfgbrokearge.Rows(iOpRow)("Basic") = objBrokGridData.Data(irow).Basic

                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Designation") = -1 Then

                                cfgbrokearge.Rows(iOpRow)("Designation") = objBrokGridData.Data(irow).Designation

                            End If
                            cfgbrokearge.Rows(iOpRow)("EquityRefund") = objBrokGridData.Data(irow).Refund
                            cfgbrokearge.Rows(iOpRow)("NoofAccounts") = objBrokGridData.Data(irow).NoofAccounts
                            cfgbrokearge.Rows(iOpRow)("TotNoofAccounts") = objBrokGridData.Data(irow).TotNoofAccounts
                            cfgbrokearge.Rows(iOpRow)("CommTurnover") = objBrokGridData.Data(irow).TOVerComm
                            cfgbrokearge.Rows(iOpRow)("CommBrokerage") = objBrokGridData.Data(irow).CommBrokerage
                            cfgbrokearge.Rows(iOpRow)("CurrTurnover") = objBrokGridData.Data(irow).TOVerCurr
                            cfgbrokearge.Rows(iOpRow)("CurrBrokerage") = objBrokGridData.Data(irow).CurrBrokerage

                            cfgbrokearge.Rows(iOpRow)("CommRefund") = objBrokGridData.Data(irow).CommRefund
                            cfgbrokearge.Rows(iOpRow)("CurrRefund") = objBrokGridData.Data(irow).CurrRefund
                            cfgbrokearge.Rows(iOpRow)("GrossRefund") = objBrokGridData.Data(irow).GrossRefund

                            cfgbrokearge.Rows(iOpRow)("EquityNet") = objBrokGridData.Data(irow).EquityNet
                            cfgbrokearge.Rows(iOpRow)("CommNet") = objBrokGridData.Data(irow).CommNet
                            cfgbrokearge.Rows(iOpRow)("CurrNet") = objBrokGridData.Data(irow).CurrNet
                            cfgbrokearge.Rows(iOpRow)("GrossNet") = objBrokGridData.Data(irow).GrossNet

                            cfgbrokearge.Rows(iOpRow)("GrossBrokerage") = objBrokGridData.Data(irow).GrossBrokerage

                            ' Rows named "OWN" get the grey "Client" style; all other rows get the
                            ' yellow "Entity" style.
                            If objBrokGridData.Data(irow).EntityName = "OWN" Then
                                cfgbrokearge.Rows(iOpRow).Style = cfgbrokearge.Styles("Client")
                            Else
                                cfgbrokearge.Rows(iOpRow).Style = cfgbrokearge.Styles("Entity")
                            End If
                            iOpRow = iOpRow + 1
                        Else
                            Exit For
                        End If
                    Next
                Next
                cfgbrokearge.Redraw = True
                objGridSettings.UpdateTotals(0)
                ' Auto-sizes every column except the last, with 3 pixels of extra space.
                cfgbrokearge.AutoSizeCols(0, cfgbrokearge.Cols.Count - 2, 3)
                UpdateTitlePopulateDone()
                ' The two leading rows are not counted: 5 data rows give Rows.Count 7 and "Total
                ' Records :5".
                tlpTotalRecords.Text = " Total Records :" + (cfgbrokearge.Rows.Count - 2).ToString

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same layout as Populategrid plus the Exch column, but the net columns are worked out here.
    ''' For example, brokerage 1000 minus refund 150 gives EquityNet 850. No column is hidden by
    ''' isFamily.
    ''' </summary>
    Public Sub PopulategridExchWise(ByVal al As ArrayList)
        Try
            If (Me.InvokeRequired) Then
                Dim ddpopulateGrid As New dg_PopulategridExchWise(AddressOf PopulategridExchWise)
                Me.Invoke(ddpopulateGrid, New Object() {al})
            Else
                UpdateTitlePopulatingData()
                Dim iOpRow As Integer
                cfgbrokearge.Redraw = False
                iOpRow = 2
                cfgbrokearge.Rows.Count = 2

                cfgbrokearge.Rows(1)("EntityID") = "Totals"
                Dim objBrokGridData As New LimitStructure.mdlStructureSalesMis.BrokGridData
                For ialData As Integer = 0 To al.Count - 1
                    objBrokGridData = CType(al(ialData), LimitStructure.mdlStructureSalesMis.BrokGridData)

                    For irec As Integer = 0 To objBrokGridData.Data.GetUpperBound(0)


                        If Not (objBrokGridData.Data(irec).EntityID = "") Then
                            Dim irow As Integer = irec
                            cfgbrokearge.Rows.Add()
                            cfgbrokearge.Rows(iOpRow)("EntityID") = objBrokGridData.Data(irow).EntityID.ToString
                            cfgbrokearge.Rows(iOpRow)("EntityName") = objBrokGridData.Data(irow).EntityName.ToString
                            cfgbrokearge.Rows(iOpRow)("Exch") = objBrokGridData.Data(irow).Exch.ToString
                            cfgbrokearge.Rows(iOpRow)("EquityTurnOver") = objBrokGridData.Data(irow).TOVer
                            cfgbrokearge.Rows(iOpRow)("EquityBrokearge") = objBrokGridData.Data(irow).Brokerage
                            cfgbrokearge.Rows(iOpRow)("CommTurnover") = objBrokGridData.Data(irow).TOVerComm
                            cfgbrokearge.Rows(iOpRow)("CommBrokerage") = objBrokGridData.Data(irow).CommBrokerage
                            cfgbrokearge.Rows(iOpRow)("CurrTurnover") = objBrokGridData.Data(irow).TOVerCurr
                            cfgbrokearge.Rows(iOpRow)("CurrBrokerage") = objBrokGridData.Data(irow).CurrBrokerage
                            If Not cfgbrokearge.Cols.IndexOf("Salary") = -1 Then
                                cfgbrokearge.Rows(iOpRow)("Salary") = objBrokGridData.Data(irow).Salary
                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Target") = -1 Then
                                cfgbrokearge.Rows(iOpRow)("Target") = objBrokGridData.Data(irow).Target
                            End If
                            If Not cfgbrokearge.Cols.IndexOf("Variance") = -1 Then
                                cfgbrokearge.Rows(iOpRow)("Variance") = objBrokGridData.Data(irow).Variance
                            End If

                            cfgbrokearge.Rows(iOpRow)("EquityRefund") = objBrokGridData.Data(irow).Refund
                            cfgbrokearge.Rows(iOpRow)("EquityNet") = objBrokGridData.Data(irow).Brokerage - objBrokGridData.Data(irow).Refund
                            cfgbrokearge.Rows(iOpRow)("NoofAccounts") = objBrokGridData.Data(irow).NoofAccounts
                            cfgbrokearge.Rows(iOpRow)("TotNoofAccounts") = objBrokGridData.Data(irow).TotNoofAccounts
                            cfgbrokearge.Rows(iOpRow)("CommRefund") = objBrokGridData.Data(irow).CommRefund
                            cfgbrokearge.Rows(iOpRow)("CurrRefund") = objBrokGridData.Data(irow).CurrRefund
                            cfgbrokearge.Rows(iOpRow)("CommNet") = objBrokGridData.Data(irow).CommBrokerage - objBrokGridData.Data(irow).CommRefund
                            cfgbrokearge.Rows(iOpRow)("CurrNet") = objBrokGridData.Data(irow).CurrBrokerage - objBrokGridData.Data(irow).CurrRefund
                            If objBrokGridData.Data(irow).EntityName = "OWN" Then
                                cfgbrokearge.Rows(iOpRow).Style = cfgbrokearge.Styles("Client")
                            Else
                                cfgbrokearge.Rows(iOpRow).Style = cfgbrokearge.Styles("Entity")
                            End If
                            iOpRow = iOpRow + 1
                        Else
                            Exit For
                        End If
                    Next
                Next
                cfgbrokearge.Redraw = True
                objGridSettings.UpdateTotals(0)
                cfgbrokearge.AutoSizeCols(0, cfgbrokearge.Cols.Count - 2, 3)
                UpdateTitlePopulateDone()
                tlpTotalRecords.Text = " Total Records :" + (cfgbrokearge.Rows.Count - 2).ToString

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ClearGrid()
        Try
            If (Me.InvokeRequired) Then
                Dim ddClearGrid As New dg_ClearGrid(AddressOf ClearGrid)
                Me.Invoke(ddClearGrid)
            Else
                ' Only the fixed rows remain. A single blank row is added while the totals are
                ' recomputed and then removed, leaving just the fixed rows.
                cfgbrokearge.Rows.Count = cfgbrokearge.Rows.Fixed
                cfgbrokearge.Rows.Count = cfgbrokearge.Rows.Fixed + 1
                objGridSettings.UpdateTotals(0)
                cfgbrokearge.Rows.Count = cfgbrokearge.Rows.Fixed

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub


End Class
