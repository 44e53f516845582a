' Implements an MDI child form that requests revenue figures from the server and shows them in the
' cfgbrokearge grid, in one of two modes fixed at construction: entity-wise, filtered by a
' designation, or date-wise, for one entity ID. The radio buttons and date pickers keep m_dtFrom,
' m_Dtto and m_Reqtype current, and btnGetData packs them into a BrokGridDataReq and sends it.
' Replies arrive through the public delegate-backed methods, which marshal to the UI thread, fill
' the grid or the designation list, and reset the title and cursor. From the entity-wise grid's
' context menu, a selected row can open or reuse the shared date-wise form for that entity.
Imports ClassLibrary.mdlCommon
Imports LimitStructure.mdlStructureSalesMis
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlCommon

Public Class frmEntityWiseRevenueTracker

    ''' <summary>
    ''' Backs Title; the setter also copies the value to the window caption, and the status methods
    ''' below append progress text to it.
    ''' </summary>
    Private m_sTitle As String
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal value As String)
            m_sTitle = value
            Me.Text = value
        End Set
    End Property
    Private m_ReportType As eReportType
    Public Property Reportype() As eReportType
        Get
            Reportype = m_ReportType
        End Get
        Set(ByVal value As eReportType)
            m_ReportType = value
        End Set
    End Property
    ''' <summary>
    ''' Period end sent with each request. It is written by the pickers, the radio handler and
    ''' btnGetData, and read when it is passed to the date-wise form.
    ''' </summary>
    Private m_Dtto As Date
    Public WriteOnly Property Todate() As Date
        Set(ByVal value As Date)
            m_Dtto = value
        End Set
    End Property
    Private m_dtFrom As Date
    Public WriteOnly Property FromDate() As Date
        Set(ByVal value As Date)
            m_dtFrom = value
        End Set
    End Property
    ''' <summary>
    ''' Which period radio is active. The setter can also check a radio, which raises
    ''' radDateRange_CheckedChanged.
    ''' </summary>
    Private m_Reqtype As eReqType
    Public Property ReqType() As eReqType

        Get
            ReqType = m_Reqtype
        End Get
        Set(ByVal value As eReqType)
            ' Todate and FromDate must be assigned before this setter, because in DateRange mode
            ' it copies m_dtFrom and m_Dtto into the pickers. Checking radMtoD or RadYtoD fires
            ' the radio handler, which replaces both dates with the computed period, but only if
            ' that radio was not already checked.
            m_Reqtype = value
            If m_Reqtype = eReqType.DateRange Then
                radDateRange.Checked = True
                dtpFrom.Value = m_dtFrom
                dtpTO.Value = m_Dtto
            End If
            If m_Reqtype = eReqType.MonthTODate Then
                radMtoD.Checked = True
            End If
            If m_Reqtype = eReqType.YearTodate Then
                RadYtoD.Checked = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Grid row under the last mouse press; validselect and the date-wise context menu rely on it.
    ''' </summary>
    Private m_iCurrRow As Int32
    Dim objGridSettings As New GridSettings.clsGridSettings
    Dim objFormSettings As New GridSettings.clsFormSettings

#Region ":: Constructor & Destructor"

    Public Sub New(ByVal oReportView As eReportType)
        InitializeComponent()
        ' The report type decides the grid tag, and the grid settings object uses that tag as its
        ' GridName, so the entity-wise and date-wise layouts are kept under separate names.
        Me.m_ReportType = oReportView
        If Me.m_ReportType = eReportType.RTEntityWise Then
            Me.cfgbrokearge.Tag = "MisReportEntityWise"
        Else
            Me.cfgbrokearge.Tag = "MisReportDateWise"
        End If
        With objFormSettings
            .ParentForm = Me
            .FormName = Me.Name
            .UserId = gblVar.UserID
        End With
        With objGridSettings
            .ParentForm = Me
            .GridName = cfgbrokearge.Tag.ToString
            .Grid = cfgbrokearge
            .UserId = gblVar.UserID
            ' Escape is handled by this form's own KeyPress handler, which re-enables the menu
            ' item before closing.
            .CloseOnEscapeKey = False '- will not call Form Close from Grid Settings
            .ContextMenuStrip = cmnuOthers
            ' AfterFormload runs when the settings object raises AfterFormLoad, not from the
            ' constructor.
            AddHandler .AfterFormLoad, AddressOf AfterFormload
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Re-enables the main-menu item matching this form's mode, which cmnuDateWiseRT_Click (and
    ''' presumably the menu itself) disables while the form is open.
    ''' </summary>
    Private Sub frmEntityWiseRevenueTracker_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If m_ReportType = eReportType.RTEntityWise Then
                g_objMDIMain.mnuEntityWiseRT.Enabled = True
            End If
            If m_ReportType = eReportType.RTDateWise Then
                g_objMDIMain.mnuDateWiseRT.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmEntityWiseRevenueTracker_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If e.KeyChar = Chr(Keys.Escape) Then
                CloseForm()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles all three radios, so a switch runs it twice, once for the radio being unchecked and
    ''' once for the one being checked. Each run acts on whichever radio is checked at that moment.
    ''' </summary>
    Private Sub radDateRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radMtoD.CheckedChanged, radDateRange.CheckedChanged, RadYtoD.CheckedChanged
        Try
            lblFrom.Visible = radDateRange.Checked
            lblTO.Visible = radDateRange.Checked
            lblFrom.Visible = radDateRange.Checked
            dtpTO.Visible = radDateRange.Checked
            dtpFrom.Visible = radDateRange.Checked
            If radDateRange.Checked Then
                m_Reqtype = eReqType.DateRange
            End If
            If radMtoD.Checked Then
                ' The local shadows the field, so the field is assigned explicitly through Me. For
                ' example, in the middle of a month the range runs from the 1st at 00:00 to the
                ' current instant.
                Dim m_dtFrom As Date = New Date(Now.Year, Now.Month, 1, 0, 0, 0)
                m_Dtto = Now
                Me.m_dtFrom = m_dtFrom
                m_Reqtype = eReqType.MonthTODate
            End If
            If RadYtoD.Checked Then
                ' The year-to-date period starts on 1 April of the current financial year and ends now.
                Dim m_dtFrom As Date = New Date(If(Now.Month < 4, Now.Year - 1, Now.Year), 4, 1, 0, 0, 0)
                m_Dtto = Now
                Me.m_dtFrom = m_dtFrom
                m_Reqtype = eReqType.YearTodate
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub btnGetData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetData.Click
        Try
            ' Date range mode truncates both picker values to midnight. Month-to-date and
            ' year-to-date keep the time of day that the radio handler stored with Now.
            Dim oReq As New BrokGridDataReq
            If radDateRange.Checked Then
                m_Dtto = New Date(dtpTO.Value.Year, dtpTO.Value.Month, dtpTO.Value.Day, 0, 0, 0)
                m_dtFrom = New Date(dtpFrom.Value.Year, dtpFrom.Value.Month, dtpFrom.Value.Day, 0, 0, 0)
            End If
            oReq.iTo = D2N(m_Dtto)
            oReq.iFrom = D2N(m_dtFrom)
            ' Lineage is taken from UserIDForRT, trimmed, while UserID is the plain login ID.
            oReq.Lineage = gblVar.UserIDForRT.Trim
            oReq.UserID = gblVar.UserID
            If m_ReportType = eReportType.RTEntityWise Then
                ' Entity-wise requests need a designation; its code comes from the clsValDescPair
                ' that PopulateCmb stored.
                If cmbDesignation.SelectedIndex <> -1 Then
                    oReq.DesignationCode = CInt(CType(cmbDesignation.SelectedItem, ClassLibrary.clsValDescPair).Value)
                    If ISdateValid() Then
                        ' The caption stays at "Data Requested" with a wait cursor until a
                        ' populate method or DisplayCounter(0) resets it. On a failed send it is
                        ' reset here instead.
                        UpdateTitleStartRequest()
                        If Not SendData2Server(Struct2Bytes(oReq), MessageCodes.BrokGridDataEntityWise) Then
                            MsgBox("Error In Sending Data")
                            UpdateTitlePopulateDone()
                        End If
                    Else
                        MsgBox("Wrong Date Selection")
                    End If
                Else
                    MsgBox("Please Select AtLeast One Designation")
                End If
            Else
                ' Date-wise requests carry the typed entity ID and are sent under a different
                ' message code from entity-wise requests.
                If xtbSearch.Text <> "" Then
                    oReq.EntityID = xtbSearch.Text.Trim
                    If ISdateValid() Then
                        Title = "Date Wise Revenue Tracker For " & xtbSearch.Text.Trim
                        UpdateTitleStartRequest()
                        If Not SendData2Server(Struct2Bytes(oReq), MessageCodes.BrokGridDataDateWise) Then
                            MsgBox("Error In Sending Data")
                            UpdateTitlePopulateDone()
                        End If
                    Else
                        MsgBox("Wrong Date Selection")
                    End If
                Else
                    MsgBox("Please Enter Entity Id For Search")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub dtpTO_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTO.ValueChanged
        Try
            ' Keeps the field in step with the picker, including its time of day; btnGetData
            ' strips the time again before sending.
            m_Dtto = dtpTO.Value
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

    Private Sub xtbSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xtbSearch.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Enter triggers Get Data once an entity ID is typed.
                If xtbSearch.Text.Trim.Length >= 1 Then
                    ' PerformClick runs the same validation and send path as a mouse click.
                    btnGetData.PerformClick()
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgbrokearge_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgbrokearge.MouseDown
        Try
            ' Row is the grid's current row after the press; 0 is the header row.
            m_iCurrRow = cfgbrokearge.Row
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmnuDateWiseRT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDateWiseRT.Click
        Try
            ' Opens the date-wise breakdown for the entity in the selected row, carrying over this
            ' form's period and mode.
            Dim lEntityID As String = String.Empty
            If validselect() Then
                lEntityID = CStr(cfgbrokearge.Rows(m_iCurrRow)("EntityID")).Trim
                ' Only one date-wise form is shared through g_ofrmDateWiseRevenueTracker. A new
                ' one is built if none exists or the old one is disposed or hidden; otherwise the
                ' visible one is reused and refreshed.
                If (g_ofrmDateWiseRevenueTracker Is Nothing OrElse g_ofrmDateWiseRevenueTracker.IsDisposed) OrElse g_ofrmDateWiseRevenueTracker.Visible = False Then
                    If ((m_iCurrRow <> -1) Or (m_iCurrRow <> 0)) And lEntityID.Trim <> "" Then
                        g_ofrmDateWiseRevenueTracker = New frmEntityWiseRevenueTracker(eReportType.RTDateWise)
                        g_ofrmDateWiseRevenueTracker.MdiParent = g_objMDIMain
                        ' Disabled while the date-wise form exists; that form's FormClosing or
                        ' CloseForm turns it back on.
                        g_objMDIMain.mnuDateWiseRT.Enabled = False
                        g_ofrmDateWiseRevenueTracker.Title = "Date Wise Revenue Tracker For " & lEntityID.Trim
                        g_ofrmDateWiseRevenueTracker.xtbSearch.Text = lEntityID
                        g_ofrmDateWiseRevenueTracker.Show()
                        ' The form is shown before these values are set. Todate and FromDate come
                        ' before ReqType because the ReqType setter reads them, and the click then
                        ' sends the request with the new entity ID.
                        g_ofrmDateWiseRevenueTracker.Todate = m_Dtto
                        g_ofrmDateWiseRevenueTracker.FromDate = m_dtFrom
                        g_ofrmDateWiseRevenueTracker.ReqType = m_Reqtype
                        g_ofrmDateWiseRevenueTracker.BringToFront()
                        g_ofrmDateWiseRevenueTracker.btnGetData.PerformClick()
                    End If
                Else
                    g_ofrmDateWiseRevenueTracker.xtbSearch.Text = lEntityID
                    g_ofrmDateWiseRevenueTracker.Title = "Date Wise Revenue Tracker For " & lEntityID.Trim
                    g_ofrmDateWiseRevenueTracker.Show()
                    g_ofrmDateWiseRevenueTracker.Todate = m_Dtto
                    g_ofrmDateWiseRevenueTracker.FromDate = m_dtFrom
                    g_ofrmDateWiseRevenueTracker.ReqType = m_Reqtype
                    g_ofrmDateWiseRevenueTracker.BringToFront()
                    g_ofrmDateWiseRevenueTracker.btnGetData.PerformClick()
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgbrokearge_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgbrokearge.MouseLeave
        Try
            ToolTip1.Hide(cfgbrokearge)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tooltip text is the row's EntityID, then " Is ", then the name of its row style ("Entity" or
    ''' "Client" from AfterFormload). It is reassigned only when the text changes, so a stream of
    ''' mouse moves over one row does not keep resetting the tooltip.
    ''' </summary>
    Private Sub cfgbrokearge_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgbrokearge.MouseMove
        Try
            Dim sLmTtp As String
            Dim csTemp As C1.Win.C1FlexGrid.CellStyle
            If cfgbrokearge.MouseRow <> 0 Then
                csTemp = cfgbrokearge.Rows(cfgbrokearge.MouseRow).Style
                sLmTtp = cfgbrokearge.Rows(cfgbrokearge.MouseRow).Item("EntityID").ToString & " Is " & csTemp.Name.Trim.ToString
                If sLmTtp <> ToolTip1.GetToolTip(cfgbrokearge) Then
                    ToolTip1.SetToolTip(cfgbrokearge, sLmTtp)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub AfterFormload()
        Try
            ' Starts in month-to-date mode; the radio handler fills m_dtFrom and m_Dtto.
            radMtoD.Checked = True
            setFormControls()
            If m_ReportType = eReportType.RTEntityWise Then
                ' Designations are cached in g_DesignationMaster for all forms. They are requested
                ' from the server only while the cache is empty, and the reply is expected through
                ' PopulateCmb(ArrayList).
                If g_DesignationMaster.Count = 0 Then
                    If Not SendData2Server(Struct2Bytes(New ClientReq() With {.UserID = gblVar.UserID}), MessageCodes.DesignationMaster) Then
                        MsgBox("Error In Sending Request To Server")
                    Else
                        UpdateTitleStartRequest()
                    End If
                Else
                    PopulateCmb()
                End If
            End If
            Dim csTemp As C1.Win.C1FlexGrid.CellStyle
            ' Both styles copy the grid's Normal style and change only the colours. Populategrid
            ' and PopulategridDateWise pick one by name from each record's Custype.
            csTemp = cfgbrokearge.Styles.Add("Entity", cfgbrokearge.Styles("Normal"))
            csTemp.ForeColor = Color.Black
            csTemp.BackColor = Color.LightYellow
            csTemp = cfgbrokearge.Styles.Add("Client", cfgbrokearge.Styles("Normal"))
            csTemp.ForeColor = Color.Black
            csTemp.BackColor = Color.LightGray
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region ":: Procedures"

    Private Sub CloseForm()
        Try
            ' Re-enables the menu item before closing; FormClosing does the same thing again,
            ' which has no further effect.
            If m_ReportType = eReportType.RTEntityWise Then
                g_objMDIMain.mnuEntityWiseRT.Enabled = True
            End If
            If m_ReportType = eReportType.RTDateWise Then
                g_objMDIMain.mnuDateWiseRT.Enabled = True
            End If
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub PopulateCmb()
        Try
            ' Adds every cached designation as a code/name pair, so btnGetData can read the code
            ' back from the selected item.
            For Each de As DictionaryEntry In g_DesignationMaster
                cmbDesignation.Items.Add(New ClassLibrary.clsValDescPair(de.Key, CStr(de.Value)))
            Next
            ' If the cache is empty, index 0 is out of range; the exception is caught and logged
            ' and the combo stays empty.
            cmbDesignation.SelectedIndex = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only date range mode is checked; month-to-date and year-to-date always pass. If an exception
    ''' occurs, the function ends without a Return and so yields False.
    ''' </summary>
    Private Function ISdateValid() As Boolean
        Try
            If radDateRange.Checked Then
                ' The from date must not be later than the to date; 1 Apr to 1 Apr is one day.
                If dtpFrom.Value.Date <= dtpTO.Value.Date Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Private Sub setFormControls()
        Try
            ' Entity-wise mode shows only the designation picker, date-wise only the entity ID
            ' box; btnGetData reads whichever one matches m_ReportType.
            If m_ReportType = eReportType.RTEntityWise Then
                lbDesignation.Visible = True
                lblEntityID.Visible = False
                cmbDesignation.Visible = True
                xtbSearch.Visible = False
                grpSearch.Text = "DesigNation"
            Else
                lbDesignation.Visible = False
                lblEntityID.Visible = True
                cmbDesignation.Visible = False
                xtbSearch.Visible = True
                grpSearch.Text = "EntityID"
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts any row below the header. On failure it warns the user and leaves by Exit Function,
    ''' so the result is the Boolean default, False.
    ''' </summary>
    Public Function validselect() As Boolean
        Try
            If m_iCurrRow > 0 Then
                Return True
            Else
                MsgBox("Please select grid Data")
                Exit Function
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
#End Region

#Region ":: Delegates"

    ''' <summary>
    ''' Each status and populate method below follows the same pattern: if called off the UI thread,
    ''' it re-invokes itself synchronously through Invoke with its own delegate; otherwise it
    ''' updates the controls directly.
    ''' </summary>
    Private Delegate Sub dg_UpdateTitleStartRequest()
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(odg)
            Else
                Me.Text = Title & " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(odg)
            Else
                Me.Text = Title & " : Populating Data.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulateDone()
    Public Sub UpdateTitlePopulateDone()
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(odg)
            Else
                Me.Text = Title
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Int32)
    ''' <summary>
    ''' For example, a count of 3 sets the caption to the title followed by "::- Data Remaining :3
    ''' Packets."; a count of 0 restores the bare title.
    ''' </summary>
    Public Sub DisplayCounter(ByVal iPktcount As Int32)
        Try
            If Me.InvokeRequired Then
                Dim oS As dgDisplayCounter = New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(oS, New Object() {iPktcount})
            Else
                Me.Text = Title & "::- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then
                    Me.Text = Title
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dg_Populatecmb(ByVal al As ArrayList)
    ''' <summary>
    ''' Each ArrayList element is a DesigNationMaster packet whose Data array is read only up to the
    ''' first entry with DesignationCode 0. Entries before that are added to the shared cache before
    ''' the combo is refilled from it.
    ''' </summary>
    Public Sub PopulateCmb(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_Populatecmb(AddressOf PopulateCmb)
                Me.Invoke(odg, New Object() {al})
            Else
                UpdateTitlePopulatingData()
                Dim oDesignationMaster As New DesigNationMaster
                ' The instance created in the Dim is only a placeholder; For Each replaces it with
                ' each packet in turn.
                For Each oDesignationMaster In al
                    For i As Int32 = 0 To oDesignationMaster.Data.GetUpperBound(0)
                        If Not oDesignationMaster.Data(i).DesignationCode = 0 Then
                            Dim intI As Int32 = i
                            g_DesignationMaster.Add(oDesignationMaster.Data(intI).DesignationCode, oDesignationMaster.Data(intI).DesigNationName)
                        Else
                            Exit For
                        End If
                    Next
                Next
                PopulateCmb()
                UpdateTitlePopulateDone()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dg_Populategrid(ByVal al As ArrayList)
    ''' <summary>
    ''' Rebuilds the entity-wise grid. Row 0 is the header, row 1 is labelled "Totals", and records
    ''' start at row 2, so setting Rows.Count to 2 discards the previous results.
    ''' </summary>
    Public Sub Populategrid(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_Populategrid(AddressOf Populategrid)
                Me.Invoke(odg, New Object() {al})
            Else
                UpdateTitlePopulatingData()
                cfgbrokearge.Redraw = False
                Dim intRow As Int32 = 2
                cfgbrokearge.Rows.Count = 2
                cfgbrokearge.Rows(1).Item("EntityID") = "Totals"

                Dim oBrokLandingData As New BrokGridData
                ' Within each packet, reading stops at the first record with an empty EntityID;
                ' later entries in that Data array are skipped.
                For Each oBrokLandingData In al
                    For i As Int32 = 0 To oBrokLandingData.Data.GetUpperBound(0)
                        If Not oBrokLandingData.Data(i).EntityID = "" Then
                            Dim intI As Int32 = i
                            cfgbrokearge.Rows.Add()
                            cfgbrokearge.Rows(intRow).Item("EntityID") = oBrokLandingData.Data(intI).EntityID.ToString
                            cfgbrokearge.Rows(intRow).Item("EntityName") = oBrokLandingData.Data(intI).EntityName.ToString
                            cfgbrokearge.Rows(intRow).Item("TurnOver") = oBrokLandingData.Data(intI).TOVer
                            cfgbrokearge.Rows(intRow).Item("Brokearge") = oBrokLandingData.Data(intI).Brokerage
                            cfgbrokearge.Rows(intRow).Item("Salary") = oBrokLandingData.Data(intI).Salary
                            cfgbrokearge.Rows(intRow).Item("Target") = oBrokLandingData.Data(intI).Target
                            cfgbrokearge.Rows(intRow).Item("Variance") = oBrokLandingData.Data(intI).Variance
                            cfgbrokearge.Rows(intRow).Item("Refund") = oBrokLandingData.Data(intI).Refund
                            ' Custype 1 rows get the "Entity" colours; every other value gets
                            ' "Client".
                            If oBrokLandingData.Data(intI).Custype = 1 Then
                                cfgbrokearge.Rows(intRow).Style = cfgbrokearge.Styles.Item("Entity")
                            Else
                                cfgbrokearge.Rows(intRow).Style = cfgbrokearge.Styles.Item("Client")
                            End If
                            intRow += 1
                        Else
                            Exit For
                        End If
                    Next
                Next
                ' Redraw was off during the fill so the grid is painted once. Totals are then
                ' refreshed through the grid settings object and every column except the last is
                ' auto-sized with 3 extra pixels.
                cfgbrokearge.Redraw = True
                objGridSettings.UpdateTotals(0)
                cfgbrokearge.AutoSizeCols(0, cfgbrokearge.Cols.Count - 2, 3)
                UpdateTitlePopulateDone()
                ' The two non-record rows are excluded; for example, 5 records give Rows.Count 7
                ' and " Total Records :5".
                Me.tlpTotalRecords.Text = " Total Records :" & (cfgbrokearge.Rows.Count - 2).ToString
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dg_PopulategridDateWise(ByVal al As ArrayList)
    ''' <summary>
    ''' Same layout and style rules as Populategrid, but it fills transaction-date rows plus Basic
    ''' and Net, and does not write the "Totals" label into row 1.
    ''' </summary>
    Public Sub PopulategridDateWise(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_PopulategridDateWise(AddressOf PopulategridDateWise)
                Me.Invoke(odg, New Object() {al})
            Else
                UpdateTitlePopulatingData()
                cfgbrokearge.Redraw = False
                Dim intRow As Int32 = 2
                cfgbrokearge.Rows.Count = 2

                Dim oBrokLandingData As New BrokGridData
                For Each oBrokLandingData In al
                    For i As Integer = 0 To oBrokLandingData.Data.GetUpperBound(0)
                        ' A zero TransActionDt marks where the packet's records end. The stored
                        ' number is converted with N2D, the counterpart of the D2N used for the
                        ' request dates.
                        If Not oBrokLandingData.Data(i).TransActionDt = 0 Then
                            Dim intI As Int32 = i
                            cfgbrokearge.Rows.Add()
                            cfgbrokearge.Rows(intRow).Item("TransactionDate") = N2D(CUInt(oBrokLandingData.Data(intI).TransActionDt))
                            cfgbrokearge.Rows(intRow).Item("EntityName") = oBrokLandingData.Data(intI).EntityName.ToString
                            cfgbrokearge.Rows(intRow).Item("TurnOver") = oBrokLandingData.Data(intI).TOVer
                            cfgbrokearge.Rows(intRow).Item("Brokearge") = oBrokLandingData.Data(intI).Brokerage
                            cfgbrokearge.Rows(intRow).Item("Salary") = oBrokLandingData.Data(intI).Salary
                            cfgbrokearge.Rows(intRow).Item("Target") = oBrokLandingData.Data(intI).Target
                            cfgbrokearge.Rows(intRow).Item("Variance") = oBrokLandingData.Data(intI).Variance
                            cfgbrokearge.Rows(intRow).Item("Basic") = oBrokLandingData.Data(intI).Basic
                            cfgbrokearge.Rows(intRow).Item("Net") = oBrokLandingData.Data(intI).EquityNet
                            cfgbrokearge.Rows(intRow).Item("Refund") = oBrokLandingData.Data(intI).Refund
                            If oBrokLandingData.Data(intI).Custype = 1 Then
                                cfgbrokearge.Rows(intRow).Style = cfgbrokearge.Styles.Item("Entity")
                            Else
                                cfgbrokearge.Rows(intRow).Style = cfgbrokearge.Styles.Item("Client")
                            End If
                            intRow += 1
                        Else
                            Exit For
                        End If
                    Next
                Next
                cfgbrokearge.Redraw = True
                objGridSettings.UpdateTotals(0)
                cfgbrokearge.AutoSizeCols(0, cfgbrokearge.Cols.Count - 2, 3)
                UpdateTitlePopulateDone()
                Me.tlpTotalRecords.Text = " Total Records :" & (cfgbrokearge.Rows.Count - 2).ToString
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dg_ClearGrid()
    Public Sub ClearGrid()
        Try
            If Me.InvokeRequired Then
                Dim odg As New dg_ClearGrid(AddressOf ClearGrid)
                Me.Invoke(odg)
            Else
                ' Drops every data row, briefly adds one empty row so UpdateTotals(0) runs over a
                ' blank grid, then removes it, leaving only the fixed rows.
                cfgbrokearge.Rows.Count = cfgbrokearge.Rows.Fixed
                cfgbrokearge.Rows.Count = cfgbrokearge.Rows.Fixed + 1
                objGridSettings.UpdateTotals(0)
                cfgbrokearge.Rows.Count = cfgbrokearge.Rows.Fixed
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
