' Shows the history of limit requests in a grid, loaded in three steps: dates fill the date combo,
' a chosen date fetches that day's client codes, and Search fetches the history rows. Dates come
' from the cached g_alHistoryDate list, or from a server request when that list is empty. Server
' replies reach the public fill methods, which may run on another thread and re-enter themselves
' on the UI thread through Invoke. The UpdateTitle methods rebuild the caption from Title and set
' the wait cursor while a request is pending or data is loading, then restore both. RepType picks
' the message codes sent and the menu item re-enabled on close.
Imports ClassLibrary.mdlCommon
Imports GridSettings.clsFormSettings
Imports GridSettings.clsGridSettings
Imports LimitStructure.mdlStructureServer
Imports C1.Win.C1FlexGrid

Public Class frmLimitHistory

    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Private Delegate Sub dgBkgdProc()

#Region " Delegates "
    ''' <summary>
    ''' Each delegate's signature matches the method it wraps, so Me.Invoke can re-call that method
    ''' on the UI thread.
    ''' </summary>
    Private Delegate Sub dg_UpdateTitleStartRequest()
    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Private Delegate Sub dg_UpdateTitlePopulateDone()

    Private Delegate Sub dg_AddDatesToCmb(ByVal al As ArrayList)
    Private Delegate Sub dg_AddClientCodeToCmb(ByVal al As ArrayList)
    Private Delegate Sub dg_Populategrid(ByVal al As ArrayList)
#End Region

#Region " Declarations "

    ''' <summary>
    ''' Base caption; the status methods append to it and never overwrite it.
    ''' </summary>
    Private m_sTitle As String
    ''' <summary>
    ''' Chooses between the History and HistoryBP message codes and menu items.
    ''' </summary>
    Private m_RepType As eRepTypeHistory

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting Title also updates the caption at once, so the status methods always start from the
    ''' latest base text.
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
    ''' Only the field changes here; requests sent and the form closed after a change use the new
    ''' type.
    ''' </summary>
    Public Property RepType() As eRepTypeHistory
        Get
            Return m_RepType
        End Get
        Set(ByVal value As eRepTypeHistory)
            m_RepType = value
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal oRepType As eRepTypeHistory)
        InitializeComponent()

        ' Stored before the settings objects are built, so the grid name below already reflects
        ' the report type.
        m_RepType = oRepType
        Dim fset As New GridSettings.clsFormSettings
        fset.ParentForm = Me
        fset.FormName = Me.Name
        fset.UserId = gblVar.UserID
        Dim gset As New GridSettings.clsGridSettings
        gset.ParentForm = Me
        gset.UserId = gblVar.UserID
        gset.Grid = cfgLimitHistory
        ' Each report type supplies its own grid name.
        gset.GridName = oRepType.ToString
        ' Escape is handled by this form's KeyPress handler instead.
        gset.CloseOnEscapeKey = False

        ' AfterFormload starts the date loading once gset raises AfterFormLoad.
        AddHandler gset.AfterFormLoad, AddressOf AfterFormload
    End Sub

#End Region

#Region " Form Events "

    Private Sub frmLimitHistory_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' ChrW(27) is the Escape character.
            If e.KeyChar = ChrW(27) Then
                CloseForm()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmLimitHistory_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only the menu item matching the current RepType is re-enabled; any other value
            ' enables nothing.
            If m_RepType = eRepTypeHistory.History Then g_objMDIMain.mnuLimitRequestHistory.Enabled = True
            If m_RepType = eRepTypeHistory.HistoryBP Then g_objMDIMain.mnuLimitRequestHistoryNew.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            ' A structure, so its fields can be set without New; fields left unset are sent as
            ' their defaults.
            Dim olData As HistoryDataReq
            ' With nothing selected, the request carries an empty client code. Text typed without
            ' picking an item also counts as nothing selected.
            If cmbClientCode.SelectedIndex = -1 Then
                olData.ClientCode = ""
            Else
                olData.ClientCode = cmbClientCode.Text.Trim
            End If
            If cmbHistoryDates.SelectedIndex = -1 Then
                olData.iHisToryDate = 0
            Else
                ' The combo holds text formatted as dd-MMM-yyyy, so CDate parses it back before
                ' D2N turns it into the number the request carries.
                olData.iHisToryDate = D2N(CDate(cmbHistoryDates.Text))
            End If
            Dim bData() As Byte
            Dim oReqNo As MessageCodes = MessageCodes.GetHisToricalData
            If m_RepType = eRepTypeHistory.HistoryBP Then oReqNo = MessageCodes.GetHisToricalDataBP
            bData = LimitStructure.mdlCommon.Struct2Bytes(olData)
            ' The title changes to "requested" only when the send succeeds.
            If SendData2Server(bData, oReqNo) = False Then
                MsgBox("Error In Sending Request To Server")
            Else
                UpdateTitleStartRequest()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex = 0 in AddDatesToCmb also raises this event, so loading dates asks for
    ''' the first date's client codes automatically.
    ''' </summary>
    Private Sub cmbHistoryDates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHistoryDates.SelectedIndexChanged
        Try
            Dim olData As HistoryDataReq
            If cmbHistoryDates.SelectedIndex = -1 Then
                MsgBox("Please select a Date ")
                Exit Sub
            End If
            Dim oReqNo As MessageCodes = MessageCodes.GetLimitHistoryDateWiseCCode
            If m_RepType = eRepTypeHistory.HistoryBP Then oReqNo = MessageCodes.GetLimitHistoryDateWiseCCodeBP
            olData.iHisToryDate = D2N(CDate(cmbHistoryDates.Text))
            Dim bData() As Byte = LimitStructure.mdlCommon.Struct2Bytes(olData)
            If SendData2Server(bData, oReqNo) = False Then
                MsgBox("Error In Sending Request To Server")
            End If
            ' The old client codes are cleared and the title set whatever the send result, so
            ' codes from the previous date never remain.
            cmbClientCode.Text = ""
            cmbClientCode.Items.Clear()
            UpdateTitleStartRequest()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " Functions "

    Private Sub AfterFormload()
        Try
            ' An empty cache means the dates must be fetched; the request carries an empty payload
            ' because no parameters are needed.
            If g_alHistoryDate.Count = 0 Then
                Dim oReqNo As MessageCodes = MessageCodes.GetLimitHistoryDate
                If SendData2Server(New Byte() {}, oReqNo) = False Then
                    MsgBox("Error In Sending Request To Server")
                Else
                    UpdateTitleStartRequest()
                End If
            Else
                ' A filled cache is shown directly, with no server round trip.
                AddDatesToCmb(g_alHistoryDate)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub CloseForm()
        Try
            ' Me.Close raises FormClosing, which re-enables the menu item that matches RepType.
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each list item holds a Data array. A zero UpdatationTime ends that item's entries; Exit For
    ''' leaves only the inner loop, so later items are still read. For example, times [t1, t2, 0,
    ''' t4] add t1 and t2 and skip t4.
    ''' </summary>
    Public Sub AddDatesToCmb(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then

                ' The call re-enters itself on the UI thread with the same list, then takes the
                ' Else branch.
                Me.Invoke(New dg_AddDatesToCmb(AddressOf AddDatesToCmb), al)
            Else
                UpdateTitlePopulatingData()
                Dim oDatesSt As New LoginIdWiseLimitAmtLog
                cmbHistoryDates.Items.Clear()
                For i As Integer = 0 To al.Count - 1
                    oDatesSt = al(i)
                    For j As Integer = 0 To oDatesSt.Data.GetUpperBound(0)
                        If Not oDatesSt.Data(j).UpdatationTime = 0 Then
                            cmbHistoryDates.Items.Add(N2D(CUInt(oDatesSt.Data(j).UpdatationTime)).ToString("dd-MMM-yyyy"))
                        Else
                            Exit For
                        End If
                    Next

                Next
                ' Selecting the first date fires SelectedIndexChanged, which chains into the
                ' client-code request.
                If cmbHistoryDates.Items.Count > 0 Then cmbHistoryDates.SelectedIndex = 0
                UpdateTitlePopulateDone()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call. Rows from every list item are appended in
    ''' order, and an empty ClientCode ends an item's Data array.
    ''' </summary>
    Public Sub Populategrid(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dg_Populategrid(AddressOf Populategrid), al)
            Else
                UpdateTitlePopulatingData()
                ' i is the next grid row index. It starts at 1 because row 0 is the header and
                ' rises only when a row is added, so numbering carries on across list items.
                Dim i As Integer = 1
                ' Count = 1 drops all earlier data rows but keeps the fixed header row.
                cfgLimitHistory.Rows.Fixed = 1
                cfgLimitHistory.Rows.Count = 1
                Dim oHistoryLimit As New HistoryLimit

                For k As Integer = 0 To al.Count - 1
                    oHistoryLimit = al(k)


                    For m = 0 To oHistoryLimit.Data.GetUpperBound(0)
                        If oHistoryLimit.Data(m).ClientCode <> "" Then
                            cfgLimitHistory.Rows.Add()
                            cfgLimitHistory.Rows(i)("Status") = oHistoryLimit.Data(m).Status.ToString
                            cfgLimitHistory.Rows(i)("ClientCode") = oHistoryLimit.Data(m).ClientCode.ToString
                            cfgLimitHistory.Rows(i)("ClientName") = oHistoryLimit.Data(m).ClientName.ToString
                            cfgLimitHistory.Rows(i)("BranchName") = oHistoryLimit.Data(m).BranchName.ToString
                            ' The M2MLimit column takes ReqLimit.M2MLimitCash and APPM2MLimit
                            ' takes ReqLimit.M2MlimitFno.
                            cfgLimitHistory.Rows(i)("M2MLimit") = oHistoryLimit.Data(m).ReqLimit.M2MLimitCash
                            cfgLimitHistory.Rows(i)("APPM2MLimit") = oHistoryLimit.Data(m).ReqLimit.M2MlimitFno
                            cfgLimitHistory.Rows(i)("ReqDateTime") = N2D(CUInt(oHistoryLimit.Data(m).iReqDateTime)).ToString("dd-MMM-yy HH:mm:ss")
                            cfgLimitHistory.Rows(i)("AppDateTime") = N2D(CUInt(oHistoryLimit.Data(m).iAppDateTime)).ToString("dd-MMM-yy HH:mm:ss")
                            cfgLimitHistory.Rows(i)("TimeDiff") = N2D(CUInt((oHistoryLimit.Data(m).iAppDateTime - oHistoryLimit.Data(m).iReqDateTime)))
                            cfgLimitHistory.Rows(i)("BranchRemark") = oHistoryLimit.Data(m).BranchRemarks.ToString
                            cfgLimitHistory.Rows(i)("HoRemark") = oHistoryLimit.Data(m).HORemarks.ToString
                            cfgLimitHistory.Rows(i)("RequestMode") = oHistoryLimit.Data(m).RequestMode.ToString
                            cfgLimitHistory.Rows(i)("RequestedBy") = oHistoryLimit.Data(m).RequestedBy.ToString
                            cfgLimitHistory.Rows(i)("ApprovedBy") = oHistoryLimit.Data(m).ApprovedBy.ToString

                            ' These columns may be missing from the current grid layout. IndexOf
                            ' returns -1 for a missing column, and writing to it by name would
                            ' throw and stop the loop.
                            If Not cfgLimitHistory.Cols.IndexOf("DPStock") = -1 Then cfgLimitHistory.Rows(i)("DPStock") = oHistoryLimit.Data(m).DPStock.ToString
                            If Not cfgLimitHistory.Cols.IndexOf("ProjRisk") = -1 Then cfgLimitHistory.Rows(i)("ProjRisk") = oHistoryLimit.Data(m).ProjRisk.ToString
                            If Not cfgLimitHistory.Cols.IndexOf("ActualRisk") = -1 Then cfgLimitHistory.Rows(i)("ActualRisk") = oHistoryLimit.Data(m).ActualRisk.ToString
                            If Not cfgLimitHistory.Cols.IndexOf("FNOMargin") = -1 Then cfgLimitHistory.Rows(i)("FNOMargin") = oHistoryLimit.Data(m).ReqLimit.MarginFno.ToString
                            If Not cfgLimitHistory.Cols.IndexOf("FinalLimit") = -1 Then cfgLimitHistory.Rows(i)("FinalLimit") = oHistoryLimit.Data(m).FinalLimit.ToString
                            If Not cfgLimitHistory.Cols.IndexOf("OpBal") = -1 Then cfgLimitHistory.Rows(i)("OpBal") = oHistoryLimit.Data(m).OpBal.ToString
                            If Not cfgLimitHistory.Cols.IndexOf("Segment") = -1 Then cfgLimitHistory.Rows(i)("Segment") = GetSegmentName(oHistoryLimit.Data(m).Segment.ToString)


                            i += 1
                        Else
                            Exit For
                        End If
                    Next
                Next

                UpdateTitlePopulateDone()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Expands the one-letter codes C, E and O. Any other value comes back unchanged, e.g. "X"
    ''' stays "X", and a failure returns an empty string.
    ''' </summary>
    Private Function GetSegmentName(ByVal sSegment As String) As String
        Try
            If sSegment = "C" Then
                sSegment = "COMMODITY"
            ElseIf sSegment = "E" Then
                sSegment = "EQUITY"
            ElseIf sSegment = "O" Then
                sSegment = "OPTIONS"
            End If
            Return sSegment
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Follows the same end-of-data rule as AddDatesToCmb. Codes are added in received order, with
    ''' duplicates kept and the combo text left alone.
    ''' </summary>
    Public Sub AddClientCodeToCmb(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dg_AddClientCodeToCmb(AddressOf AddClientCodeToCmb), al)
            Else
                UpdateTitlePopulatingData()
                Dim oHistoryLimit As New HistoryLimit


                cmbClientCode.Items.Clear()
                For i As Integer = 0 To al.Count - 1
                    oHistoryLimit = al(i)
                    For m = 0 To oHistoryLimit.Data.GetUpperBound(0)
                        If oHistoryLimit.Data(m).ClientCode <> "" Then
                            cmbClientCode.Items.Add(oHistoryLimit.Data(m).ClientCode.ToString)
                        Else
                            Exit For
                        End If
                    Next

                Next
                UpdateTitlePopulateDone()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With Title "Limit History", the caption becomes "Limit History : Data Requested.... " with a
    ''' wait cursor until UpdateTitlePopulateDone runs.
    ''' </summary>
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Dim dgHandler As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(dgHandler)
            Else
                Me.Text = Title & " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The cursor is reset on failure so the form is not left showing the wait cursor.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Called at the start of each fill method; the fill method's final UpdateTitlePopulateDone
    ''' undoes it.
    ''' </summary>
    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Dim dgHandler As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(dgHandler)
            Else
                Me.Text = Title & " : Populating Data.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub UpdateTitlePopulateDone()
        Try
            If Me.InvokeRequired Then
                Dim dgHandler As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(dgHandler)
            Else
                ' Restores the bare base caption and the default cursor, ending the busy state set
                ' by either earlier status method.
                Me.Text = Title
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' A count of 3 shows "Title::- Data Remaining :3 Packets."; 0 restores the plain Title. The
    ''' cursor is left unchanged.
    ''' </summary>
    Public Sub DisplayCounter(ByVal iPktcount As Integer)
        Try
            If Me.InvokeRequired Then
                Dim dgHandler As New dgDisplayCounter(AddressOf DisplayCounter)
                ' The count is passed as the Invoke argument, so the UI-thread call receives the
                ' same value.
                Me.Invoke(dgHandler, (iPktcount))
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

#End Region

#Region " Data Handling Functions "

    Private Sub BkgdProc()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgBkgdProc(AddressOf BkgdProc))
            Else
                cmbClientCode.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cmbClientCode.AutoCompleteSource = AutoCompleteSource.ListItems
                Dim sClientArray As String() = g_objLimitReqs.GetClientCodes
                cmbClientCode.Items.AddRange(sClientArray)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

End Class
