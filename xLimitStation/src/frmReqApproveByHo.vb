' Lets a head-office user raise and approve a client limit request in one step. Picking a client
' or a segment loads that client's maximum limit, deposit and margin into three fields. The margin
' text box and the ADD/UPDATE list then combine those fields into the displayed total, and they
' also decide whether the approve button is enabled. Approve builds a ReqLimitData structure for
' the checked segment, marks it approved by the current user, serializes it with Struct2Bytes and
' sends it under MessageCodes.BothReqApproveByHo. Every handler catches its own exceptions and
' passes them to ErrorLog, so a failing lookup stops only that handler.
Imports ClassLibrary.mdlCommon
Imports LimitStructure.mdlCommon
Imports LimitStructure.mdlStructureServer

Public Class frmReqApproveByHo
    Private m_sTitle As String
    ''' <summary>
    ''' The maximum limit, deposit and margin of the selected client in the checked segment. The
    ''' client and segment handlers set them, and the margin and ADD/UPDATE handlers read them to
    ''' rebuild lblMarginAmt.
    ''' </summary>
    Private m_iMaxlimitAmt As Long
    Private m_iDeposit As Long
    Private m_Margin As Long
    ''' <summary>
    ''' Setting the title also sets the window caption, so the two always match.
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
    Private Sub btnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApprove.Click
        Try
            ' For the SHI client type, only UPDATE requests get past this point.
            If g_ClientType = "SHI" Then
                If cmbAddUpdate.Text = "ADD" Then
                    MsgBox("You Cant Add This Time..Just Select UPDATE Option...", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
            ' The button stays disabled after a send until xtbMargin loses focus or the ADD/UPDATE
            ' choice changes, so a second click cannot resend the same request.
            btnApprove.Enabled = False
            Dim objRef As ReqLimitData
            objRef = New ReqLimitData

            objRef.ClientCode = cmbClientCode.SelectedItem.ToString()
            objRef.DocketNo = -1
            objRef.ClientReqID = g_objLimitReqs.GetNewReqID(objRef.ClientCode)
            objRef.ReqLimit.CashSell = Conv2Sng(0)
            objRef.ReqLimit.FNOExposure = Conv2Sng(0)
            objRef.ReqLimit.FNOOption = Conv2Sng(0)
            ' Each segment fills its own limit fields: C uses the Fno fields, E uses the Cash
            ' fields, and O sets only FNOOption and no deposit. In all three, CashBuy is the typed
            ' margin, and ADD marks the request Addhoc while anything else marks it Normal.
            If radCommodity.Checked Then
                objRef.Segment = "C"
                objRef.ReqLimit.M2MlimitFno = Conv2Sng(lblMarginAmt.Text.Trim())
                objRef.ReqLimit.MarginValue = Conv2Sng(lblMarginAmt.Text.Trim())
                ' The deposit is turned into a string and then into a Single with CSng, unlike the
                ' Conv2Sng calls used for the label values.
                objRef.ReqLimit.DepositFno = CSng(g_objLimitReqs.GetFnoDepositAmt(cmbClientCode.Text).ToString())
                If cmbAddUpdate.Text = "ADD" Then
                    objRef.ReqLimit.CashBuy = Conv2Sng(xtbMargin.Text.Trim)
                    objRef.RequestMode = eRequestBasis.Addhoc
                Else
                    objRef.RequestMode = eRequestBasis.Normal
                    objRef.ReqLimit.CashBuy = Conv2Sng(xtbMargin.Text.Trim)
                End If
            ElseIf radEquity.Checked Then
                objRef.Segment = "E"
                objRef.ReqLimit.M2MLimitCash = Conv2Sng(lblMarginAmt.Text.Trim())
                objRef.ReqLimit.MarginValue = Conv2Sng(lblMarginAmt.Text.Trim())
                objRef.ReqLimit.DepositCash = CSng(g_objLimitReqs.GetCashDepositAmt(cmbClientCode.Text).ToString())
                If cmbAddUpdate.Text = "ADD" Then
                    objRef.ReqLimit.CashBuy = Conv2Sng(xtbMargin.Text.Trim)
                    objRef.RequestMode = eRequestBasis.Addhoc
                Else
                    objRef.RequestMode = eRequestBasis.Normal
                    objRef.ReqLimit.CashBuy = Conv2Sng(xtbMargin.Text.Trim)
                End If
            ElseIf radOptions.Checked Then
                objRef.Segment = "O"
                objRef.ReqLimit.FNOOption = Conv2Sng(lblMarginAmt.Text.Trim())
                If cmbAddUpdate.Text = "ADD" Then
                    objRef.ReqLimit.CashBuy = Conv2Sng(xtbMargin.Text.Trim)
                    objRef.RequestMode = eRequestBasis.Addhoc
                Else
                    objRef.RequestMode = eRequestBasis.Normal
                    objRef.ReqLimit.CashBuy = Conv2Sng(xtbMargin.Text.Trim)
                End If
            End If
            ' ADD sends Addition and anything else sends Reduce. The list is DropDownList, so SelectedItem
            ' matches Text.
            If cmbAddUpdate.SelectedItem.ToString.ToUpper = "ADD" Then
                objRef.iAdHocLimit = enAdHocType.Addition
            Else
                objRef.iAdHocLimit = enAdHocType.Reduce
            End If
            ' Request and approval come from the same HO user, so the status is set to Approved
            ' straight away and both user fields carry the same ID.
            objRef.BranchRemarks = "Both Request and Response By HO "
            objRef.Status = eStatus.Approved
            objRef.RequestedBy = gblVar.UserID.Trim
            objRef.ApprovedBy = gblVar.UserID.Trim
            ' A blank client type only raises a message. The request is still built and sent with
            ' an empty CustomerType.
            If g_ClientType.Trim = "" Then
                MsgBox("Client Type is Blank", MsgBoxStyle.OkOnly)
            End If
            objRef.CustomerType = g_ClientType.Trim
            objRef.GroupID = g_objLimitReqs.GetGroupID(cmbClientCode.SelectedItem.ToString.Trim())
            Dim b() As Byte = Struct2Bytes(objRef)
            Dim obj As New ReqLimitData
            obj = CType(Bytes2Struct(b, obj.GetType), ReqLimitData)
            ' The result of SendData2Server only chooses which message box appears. The button
            ' stays disabled either way.
            If SendData2Server(Struct2Bytes(objRef), MessageCodes.BothReqApproveByHo) Then
                MsgBox("Request sent to server")
            Else
                MsgBox("Error sending Request sent to server")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub cmbClientCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClientCode.SelectedIndexChanged
        Try
            ' Branch, client name and the closed-limit flag are looked up the same way for every
            ' segment. Only the limit, deposit and margin lookups depend on which segment button
            ' is checked.
            lblBranchName.Text = GetBranchName(cmbClientCode.Text.Trim())
            lblClientName.Text = g_objLimitReqs.GetClientName(cmbClientCode.Text).ToString()
            If radEquity.Checked Then
                m_iMaxlimitAmt = g_objLimitReqs.GetMaxM2MLimitCash(cmbClientCode.Text.Trim())
                m_iDeposit = g_objLimitReqs.GetCashDepositAmt(cmbClientCode.Text.Trim.ToString)
                m_Margin = CLng(g_objLimitReqs.GetAppMargin(cmbClientCode.Text.ToString.Trim()))
                ' The total is the typed margin plus the larger of the maximum limit and the
                ' deposit. For example, with a limit of 50000, a deposit of 80000 and 1000 typed,
                ' the label shows 81000.
                If m_iMaxlimitAmt < m_iDeposit Then
                    lblMarginAmt.Text = Conv2Sng(xtbMargin.Text) + m_iDeposit
                Else
                    lblMarginAmt.Text = Conv2Sng(xtbMargin.Text) + m_iMaxlimitAmt
                End If
            ElseIf radCommodity.Checked Then
                m_iMaxlimitAmt = g_objLimitReqs.GetMaxM2MlimitFno(cmbClientCode.Text.Trim())
                m_Margin = CLng(g_objLimitReqs.GetAppMarginFNO(cmbClientCode.Text.ToString.Trim()))
                m_iDeposit = g_objLimitReqs.GetFnoDepositAmt(cmbClientCode.Text).ToString()
                If m_iMaxlimitAmt < m_iDeposit Then
                    lblMarginAmt.Text = Conv2Sng(xtbMargin.Text) + m_iDeposit
                Else
                    lblMarginAmt.Text = Conv2Sng(xtbMargin.Text) + m_iMaxlimitAmt
                End If
            ElseIf radOptions.Checked Then
                m_iMaxlimitAmt = g_objLimitReqs.GetMaxFNOOption(cmbClientCode.Text.Trim())
                m_Margin = 0
                m_iDeposit = g_objLimitReqs.GetOptDepositAmt(cmbClientCode.Text).ToString()
                If m_iMaxlimitAmt < m_iDeposit Then
                    lblMarginAmt.Text = Conv2Sng(xtbMargin.Text) + m_iDeposit
                Else
                    lblMarginAmt.Text = Conv2Sng(xtbMargin.Text) + m_iMaxlimitAmt
                End If
            End If
            lblDepositAmt.Text = m_iDeposit
            ' The "Limit Closed" label is shown only when the lookup reports that this client's
            ' limit is closed.
            lblLimitClosed.Visible = g_objLimitReqs.IsClCdLimitClosed(cmbClientCode.Text.Trim())
            lblLimitClosed.Text = "Limit Closed"
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmReqApproveByHo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Turns the main-window menu item back on when this form closes.
            g_objMDIMain.mnuRequestAndApprove.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmReqApproveByHo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lblBranchName.Text = ""
            lblClientName.Text = ""
            ' Checking Equity here fires the segment handler while the client list is still empty,
            ' so its lookups run with a blank client code.
            radEquity.Checked = True
            Me.Show()
            cmbClientCode.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cmbClientCode.AutoCompleteSource = AutoCompleteSource.ListItems
            Dim arrClientCodes() As String = g_objLimitReqs.GetClientCodes()
            cmbClientCode.Items.AddRange(arrClientCodes)
            ' Selecting index 0 fires cmbAddUpdate_SelectedIndexChanged. No client is chosen yet,
            ' so xtbFilled returns False and the approve button starts disabled.
            cmbAddUpdate.SelectedIndex = 0
            If g_alxtb.Contains("F") Then
                radEquity.Visible = True
            End If
            If g_alxtb.Contains("C") Then
                radCommodity.Visible = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Re-checks the inputs whenever the user leaves the margin box, which is one of the two ways
    ''' the button becomes enabled again after a send.
    ''' </summary>
    Private Sub xtbMargin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbMargin.LostFocus
        Try
            btnApprove.Enabled = xtbFilled()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub xtbMargin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbMargin.TextChanged
        Try
            If cmbAddUpdate.Text.ToUpper = "ADD" Then
                ' ADD shows the new amount on top of the existing limit and margin. With a limit
                ' of 100000, a margin of 20000 and 5000 typed, ADD shows 125000, while UPDATE
                ' shows 25000.
                lblMarginAmt.Text = (m_iMaxlimitAmt + m_Margin) + Conv2Sng(xtbMargin.Text)
            Else
                lblMarginAmt.Text = m_Margin + Conv2Sng(xtbMargin.Text)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Function GetBranchName(ByVal sClientCode As String) As String
        Try
            Return g_objLimitReqs.GetBranchName(cmbClientCode.Text)
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the typed margin is positive and both lists have a selection. Every
    ''' other path, including a caught exception, falls through to the Boolean default of False.
    ''' </summary>
    Private Function xtbFilled() As Boolean
        Try
            If Conv2Sng(xtbMargin.Text) > 0 AndAlso cmbClientCode.SelectedIndex <> -1 AndAlso cmbAddUpdate.SelectedIndex <> -1 Then
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Private Sub cmbAddUpdate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAddUpdate.SelectedIndexChanged
        Try
            btnApprove.Enabled = xtbFilled()
            If cmbAddUpdate.Text.ToUpper = "ADD" Then
                ' Recomputes the total in the same way as xtbMargin_TextChanged, so switching
                ' between ADD and UPDATE updates the label without retyping the margin.
                lblMarginAmt.Text = (m_iMaxlimitAmt + m_Margin) + Conv2Sng(xtbMargin.Text)
            Else
                lblMarginAmt.Text = m_Margin + Conv2Sng(xtbMargin.Text)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Delegate Sub dg_ClearFields(ByVal bMcast As Boolean)
    ''' <summary>
    ''' Can be called from any thread, because Invoke re-runs it on the UI thread. When bMcast is
    ''' True it changes nothing.
    ''' </summary>
    Public Sub ClearFields(ByVal bMcast As Boolean)
        Try
            If InvokeRequired Then
                Invoke(New dg_ClearFields(AddressOf ClearFields), bMcast)
            Else
                If Not bMcast Then
                    ' Setting the margin to 0 fires xtbMargin_TextChanged, which recomputes the
                    ' label. The later assignment then forces that label back to 0.
                    xtbMargin.Text = 0
                    cmbClientCode.Text = ""
                    lblBranchName.Text = ""
                    lblClientName.Text = ""
                    lblDepositAmt.Text = 0
                    lblMarginAmt.Text = 0
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Delegate Sub dgBkgdProc(ByVal state As Object)
    Private Sub BkgdProc(ByVal state As Object)
        Try
            If InvokeRequired Then
                Invoke(New dgBkgdProc(AddressOf BkgdProc), state)
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This handles all three segment buttons, so it runs whenever the segment changes. The branch
    ''' reads whichever button is checked at that moment.
    ''' </summary>
    Private Sub radEquity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radEquity.CheckedChanged, radCommodity.CheckedChanged, radOptions.CheckedChanged
        Try
            If radEquity.Checked Then
                m_iMaxlimitAmt = g_objLimitReqs.GetMaxM2MLimitCash(cmbClientCode.Text.Trim())
                m_iDeposit = g_objLimitReqs.GetCashDepositAmt(cmbClientCode.Text.Trim.ToString)
                m_Margin = CLng(g_objLimitReqs.GetAppMargin(cmbClientCode.Text.ToString.Trim()))
            ElseIf radCommodity.Checked Then
                m_iMaxlimitAmt = g_objLimitReqs.GetMaxM2MlimitFno(cmbClientCode.Text.Trim())
                m_iDeposit = g_objLimitReqs.GetFnoDepositAmt(cmbClientCode.Text.Trim.ToString)
                m_Margin = CLng(g_objLimitReqs.GetAppMarginFNO(cmbClientCode.Text.ToString.Trim()))
            ElseIf radOptions.Checked Then
                m_iMaxlimitAmt = g_objLimitReqs.GetMaxFNOOption(cmbClientCode.Text.Trim())
                m_iDeposit = g_objLimitReqs.GetOptDepositAmt(cmbClientCode.Text.Trim.ToString)
                m_Margin = 0
            End If
            ' Changing the text fires xtbMargin_TextChanged first. The assignment two lines below
            ' then overwrites the label, so after a segment change it always shows margin plus
            ' maximum limit, whatever ADD/UPDATE says.
            xtbMargin.Text = m_iMaxlimitAmt.ToString()
            lblDepositAmt.Text = m_iDeposit
            lblMarginAmt.Text = m_Margin + Conv2Sng(xtbMargin.Text)
            ' The "Limit Closed" text is set only in the client handler. A segment change updates
            ' only this label's visibility.
            lblLimitClosed.Visible = g_objLimitReqs.IsClCdLimitClosed(cmbClientCode.Text.Trim())
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
