' Shows, in a colour-coded grid, the limit requests whose approver is the logged-in user, and adds
' rows as further approvals arrive. The constructor wires a grid settings object whose
' AfterFormLoad event runs AfterFormload, which creates the status styles, fetches the list and
' fills one row per request through PopulateParamGrid. UpdateNewLimitByHo and UpdateApprovalLimit
' may be called from another thread; they marshal to the UI thread with Invoke and the private
' delegates, keep only requests approved by this user, and append a row. The title methods add
' progress text to the stored Title and restore it when done.
Imports ClassLibrary.mdlCommon
Imports LimitStructure.mdlStructureServer
Public Class frmIndLimitReq
    ''' <summary>
    ''' Base caption kept apart from Me.Text, so progress suffixes can be added and removed without
    ''' piling up.
    ''' </summary>
    Private m_sTitle As String
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
            ' Setting Title also updates the visible caption straight away.
            Me.Text = Value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Data is not loaded in Load but in AfterFormload, which runs when the grid settings
        ' object raises AfterFormLoad.
        Dim Fsettings As New GridSettings.clsFormSettings

        Fsettings.ParentForm = Me
        Fsettings.FormName = Me.Name
        Fsettings.UserId = gblVar.UserID
        Dim objgridsettings As New GridSettings.clsGridSettings
        objgridsettings.ParentForm = Me
        ' The grid's Tag must be set; calling ToString on a missing Tag throws here.
        objgridsettings.GridName = Me.cfgIndLimitAppGrid.Tag.ToString
        objgridsettings.Grid = Me.cfgIndLimitAppGrid
        objgridsettings.UserId = gblVar.UserID
        ' Escape is handled by this form's KeyPress instead, which also re-enables the menu item.
        objgridsettings.CloseOnEscapeKey = False
        AddHandler objgridsettings.AfterFormLoad, AddressOf AfterFormload
    End Sub

    Private Sub frmIndLimitReq_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Re-enables the MDI menu entry for this form on every close path, including the
            ' Escape route through CloseForm.
            g_objMDIMain.mnuIndAppReq.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub frmIndLimitReq_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' The Escape character code is 27, the same value as Keys.Escape, so the comparison
            ' works on the key's character.
            If AscW(e.KeyChar) = Keys.Escape Then
                CloseForm()
            End If
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub
    Private Sub CloseForm()
        Try
            ' Close then raises FormClosing, which sets the same flag again.
            g_objMDIMain.mnuIndAppReq.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub frmIndLimitReq_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmnuSaveToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub AfterFormload()
        Try
            ' Row background colours for the three status styles; the text stays black.
            Dim clrRejected As Color = Color.FromArgb(230, 122, 92)
            Dim clrPartlyApproved As Color = Color.FromArgb(195, 212, 227)
            Dim clrApproved As Color = Color.FromArgb(185, 209, 97)
            With Me.cfgIndLimitAppGrid
                Dim csStyle As C1.Win.C1FlexGrid.CellStyle

                ' Each style is based on Normal, so it keeps the grid's font and alignment and
                ' overrides only the colours. These styles must exist before PopulateParamGrid
                ' looks them up by name.
                csStyle = .Styles.Add("Approved", .Styles("Normal"))
                csStyle.ForeColor = Color.Black
                csStyle.BackColor = clrApproved

                csStyle = .Styles.Add("PartlyApproved", .Styles("Normal"))
                csStyle.ForeColor = Color.Black
                csStyle.BackColor = clrPartlyApproved

                csStyle = .Styles.Add("Rejected", .Styles("Normal"))
                csStyle.ForeColor = Color.Black
                csStyle.BackColor = clrRejected

                Call UpdateTitlePopulatingData()

                Dim arrtemp As New ArrayList
                arrtemp = g_objLimitReqs.GetApprovedLimitReqsUSerIDWise(gblVar.UserID.Trim)


                If Not IsNothing(arrtemp) Then
                    ' Shrinking to the fixed rows first drops any earlier data rows; then the grid
                    ' grows by one row per request. With one fixed row and 5 requests, Rows.Count
                    ' becomes 6 and rows 1 to 5 are filled.
                    .Rows.Count = .Rows.Fixed
                    .Rows.Count = .Rows.Fixed + arrtemp.Count

                    Dim i As Integer = .Rows.Fixed
                    For j As Integer = 0 To arrtemp.Count - 1
                        Dim stData As New ReqLimitData
                        stData = arrtemp.Item(j)
                        Call PopulateParamGrid(stData, .Rows(i))
                        i = i + 1
                    Next j
                    ' The count subtracts one fixed row: 6 rows shows "Total Records :5". An empty
                    ' list gives 0 and no message.
                    tlpTotalRecords.Text = "Total Records :" & (Me.cfgIndLimitAppGrid.Rows.Count - 1).ToString
                Else
                    ' Only a Nothing result shows the message; the grid is then left as it was.
                    MsgBox("No Data Found")
                End If
                Call UpdateTitlePopulateDone()
            End With


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub PopulateParamGrid(ByVal stReqLimit As ReqLimitData, ByVal gr As C1.Win.C1FlexGrid.Row)
        Try
            With Me.cfgIndLimitAppGrid
                ' Status is compared by enum name. A status other than these three leaves the
                ' row's style unchanged.
                If stReqLimit.Status.ToString = eStatus.Approved.ToString() Then
                    gr.Style = .Styles("Approved")

                End If
                If stReqLimit.Status.ToString = eStatus.PartlyApproved.ToString() Then
                    gr.Style = .Styles("PartlyApproved")
                End If
                If stReqLimit.Status.ToString = eStatus.Rejected.ToString() Then
                    gr.Style = .Styles("Rejected")
                End If
            End With
            ' "E" rows show the cash limits. Any other segment is labelled Commodity and takes the
            ' Fno limits.
            If stReqLimit.Segment = "E" Then
                gr("M2MLimitCash") = stReqLimit.ReqLimit.M2MLimitCash
                gr("AppM2M") = stReqLimit.AppLimit.M2MLimitCash
                gr("Segment") = "Equity"
            Else
                gr("M2MLimitCash") = stReqLimit.ReqLimit.M2MlimitFno
                gr("AppM2M") = stReqLimit.AppLimit.M2MlimitFno
                gr("Segment") = "Commodity"
            End If

            ' Branch name and client group are looked up once for each row, so filling many rows
            ' makes many lookups.
            gr("BranchName") = g_objLimitReqs.GetBranchName(stReqLimit.ClientCode.ToString())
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
            ' Only rows with a cheque image attached can be edited; the "..." combo list gives
            ' those cells an ellipsis button, and ShowButtons Always keeps it visible.
            gr.AllowEditing = stReqLimit.isChqImageAdded
            gr.ComboList = "..."

            ' A zero timestamp leaves the cell empty. The column key includes a trailing space and
            ' must match the grid column name exactly.
            If Not stReqLimit.iAppDateTime = 0 Then gr("LimitApproved ") = N2D(CType(stReqLimit.iAppDateTime, UInteger))
            If Not stReqLimit.iReqDateTime = 0 Then gr("ReqTime") = N2D(CType(stReqLimit.iReqDateTime, UInteger))


            Me.cfgIndLimitAppGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always

            ' Sizes every column except the last, with 3 pixels of extra space.
            cfgIndLimitAppGrid.AutoSizeCols(0, Me.cfgIndLimitAppGrid.Cols.Count - 2, 3)
            ' Runs again for each row added, so the total stays right for rows appended after the
            ' first load.
            tlpTotalRecords.Text = "Total Records :" & (Me.cfgIndLimitAppGrid.Rows.Count - 1).ToString
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as PopulateParamGrid, but for a status update: the requested-limit column shows
    ''' the amount passed in, and the cheque flag, branch remarks, request mode and request time
    ''' come from separate lookups.
    ''' </summary>
    Private Sub PopulateParamGrid1(ByVal stReqLimit As UpdateStatusHo, ByVal gr As C1.Win.C1FlexGrid.Row, ByVal Prevamt As Long)  '' This sub adds partiall and fully approved limits
        Try

            With Me.cfgIndLimitAppGrid
                If stReqLimit.status.ToString = eStatus.Approved.ToString() Then
                    gr.Style = .Styles("Approved")

                End If
                If stReqLimit.status.ToString = eStatus.PartlyApproved.ToString() Then
                    gr.Style = .Styles("PartlyApproved")
                End If
                If stReqLimit.status.ToString = eStatus.Rejected.ToString() Then
                    gr.Style = .Styles("Rejected")
                End If
            End With

            If stReqLimit.Segment = "E" Then
                gr("M2MLimitCash") = Prevamt
                gr("AppM2M") = stReqLimit.AppLimit.M2MLimitCash
                gr("Segment") = "Equity"
            Else
                gr("M2MLimitCash") = Prevamt
                gr("AppM2M") = stReqLimit.AppLimit.M2MlimitFno
                gr("Segment") = "Commodity"
            End If
            gr("BranchName") = g_objLimitReqs.GetBranchName(stReqLimit.ClientCode.ToString())
            gr("Status") = stReqLimit.status.ToString
            gr("ReqID") = stReqLimit.DocketNo
            gr("ClientCode") = stReqLimit.ClientCode
            gr("ClientReqID") = stReqLimit.ReqIDClient
            gr("HORemarks") = stReqLimit.HORemarks
            gr("ClientGroup") = g_objLimitReqs.GetClientGroup(stReqLimit.ClientCode.ToString)
            gr.AllowEditing = g_objLimitReqs.IsChqImgAdded(stReqLimit.ClientCode.Trim, stReqLimit.ReqIDClient)
            gr.ComboList = "..."

            If Not stReqLimit.iAppDateTime = 0 Then gr("LimitApproved ") = N2D(CType(stReqLimit.iAppDateTime, UInteger))
            Try
                Dim arrTemp As New ArrayList
                ' The result is read by position: 0 is branch remarks, 1 is the request mode as an
                ' eRequestBasis value, 2 is the request time as a number. Its own Try means a
                ' failure here is logged while the buttons, sizing and total are still updated.
                arrTemp = g_objLimitReqs.GetBranchRemarkReqTimeAndMode(stReqLimit.ClientCode.Trim, stReqLimit.ReqIDClient)
                If Not IsNothing(arrTemp) Then
                    gr("BranchRemarks") = arrTemp(0).ToString
                    gr("RequestMode") = CType(arrTemp(1), eRequestBasis).ToString
                    If Not CType(arrTemp(2), Integer) = 0 Then gr("ReqTime") = N2D(CType(CType(arrTemp(2), Integer), UInteger))
                End If
            Catch ex As Exception
                ErrorLog(ex)
            End Try

            Me.cfgIndLimitAppGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
            cfgIndLimitAppGrid.AutoSizeCols(0, Me.cfgIndLimitAppGrid.Cols.Count - 2, 3)
            tlpTotalRecords.Text = "Total Records :" & (Me.cfgIndLimitAppGrid.Rows.Count - 1).ToString
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub UpdateNewLimitByHo(ByVal stLimitReq As ReqLimitData)
        Try

            ' When called off the UI thread, the method re-enters itself through Invoke with the
            ' same argument and runs the Else branch there.
            If Me.InvokeRequired Then
                Dim x As New dg_UpdateNewLimitByHo(AddressOf UpdateNewLimitByHo)
                Me.Invoke(x, New Object() {stLimitReq})
            Else
                ' Rows go in only when this user approved the request. Each call appends a new row
                ' and does not look for an existing row with the same docket number.
                If stLimitReq.ApprovedBy.Trim = gblVar.UserID.Trim Then
                    Call PopulateParamGrid(stLimitReq, Me.cfgIndLimitAppGrid.Rows.Add())
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub UpdateApprovalLimit(ByVal stLimitReq As UpdateStatusHo, ByVal prevamt As Long) 'This sub modifies grid with new updated fully and partially approved data
        Try
            ' Same marshalling as UpdateNewLimitByHo, passing both arguments through the object
            ' array in parameter order.
            If Me.InvokeRequired Then
                Dim x As New dgUpdateApprovalLimit(AddressOf UpdateApprovalLimit)
                Me.Invoke(x, New Object() {stLimitReq, prevamt})
            Else
                If stLimitReq.ApproveBy.Trim = gblVar.UserID.Trim Then
                    Call PopulateParamGrid1(stLimitReq, Me.cfgIndLimitAppGrid.Rows.Add(), prevamt)

                End If

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Dim x As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(x)
            Else
                ' Built from Title rather than Me.Text, so repeated calls do not stack suffixes.
                Me.Text = Title & " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Resets the cursor on failure so the form does not stay on the wait cursor.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Dim x As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(x)
            Else
                Me.Text = Title & " : Populating Data.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Ends the progress state by restoring the plain title and the default cursor.
    ''' </summary>
    Public Sub UpdateTitlePopulateDone()
        Try
            If Me.InvokeRequired Then
                Dim x As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(x)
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
                Dim x As New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(x, New Object() {iPktcount})
            Else
                ' For Title "X" and 3 packets the caption reads "X::- Data Remaining :3 Packets.";
                ' at 0 it goes back to "X".
                Me.Text = Title & "::- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then
                    Me.Text = Title
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Delegate signatures match their target methods exactly, as Invoke requires in order to call
    ''' them.
    ''' </summary>
    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Private Delegate Sub dgUpdateApprovalLimit(ByVal stLimitReq As UpdateStatusHo, ByVal prevamt As Long)
    Private Delegate Sub dg_UpdateNewLimitByHo(ByVal stLimitReq As ReqLimitData)
    Private Delegate Sub dg_UpdateTitleStartRequest()
    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Private Delegate Sub dg_UpdateTitlePopulateDone()

End Class
