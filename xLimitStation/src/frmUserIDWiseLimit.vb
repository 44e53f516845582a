' Shows each user ID's total and available limit amounts in a grid, taken from two shared tables:
' totals from g_htLoginIDWiseLimitAmtClone and available amounts from g_htLoginIDWiseLimitAmt. The
' constructor wires the grid settings helper, and the grid is filled in AfterFormload when that
' helper raises AfterFormLoad. The public update and caption methods can be called from other
' threads. Each one re-calls itself through Invoke on the UI thread and then looks up the user's
' row or rewrites the caption. Closing the form, whether by Escape or otherwise, re-enables the
' MDI menu item for this window.
Imports ClassLibrary.mdlCommon
Imports GridSettings
Public Class frmUserIDWiseLimit

    Private Delegate Sub dg_ReloadLimitAmt(ByVal sUserID As String, ByVal TotalAmt As Long, ByVal AvailableAmt As Long)
    Private Delegate Sub dg_UpdateUserAmt(ByVal sUserID As String)

#Region "Variables"
    Dim m_sTitle As String
#End Region

#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim frmSetting As New clsFormSettings
        frmSetting.ParentForm = Me
        frmSetting.FormName = Me.Name
        frmSetting.UserId = gblVar.UserID
        Dim GridSetting As New clsGridSettings
        GridSetting.ParentForm = Me
        ' The grid's Tag must be set, since it supplies the grid name; a null Tag throws here in
        ' the constructor.
        GridSetting.GridName = cfgUsersLimit.Tag.ToString()
        GridSetting.Grid = cfgUsersLimit
        GridSetting.UserId = gblVar.UserID
        GridSetting.CloseOnEscapeKey = False
        ' Grid population waits for this event rather than running from the constructor.
        AddHandler GridSetting.AfterFormLoad, AddressOf AfterFormload
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    Public Property Title() As String
        Get
            Title = m_sTitle
        End Get
        Set(ByVal value As String)
            m_sTitle = value
            ' Setting Title also sets the caption; the status methods below append text to Title,
            ' so it stays the base caption to restore.
            Me.Text = value
        End Set
    End Property

#Region "Events"

    Private Sub frmUserIDWiseLimit_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The menu item is re-enabled on every close path, including the Escape path through
            ' CloseForm.
            g_objMDIMain.mnuUserIDWiseLimit.Enabled = True
        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Private Sub frmUserIDWiseLimit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If e.KeyChar = Chr(Keys.Escape) Then
                CloseForm()
            End If
        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Private Sub cmnuSaveToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Private Sub AfterFormload()

        Dim iRowIndex As Integer
        Try
            UpdateTitlePopulatingData()
            With cfgUsersLimit
                If g_htLoginIDWiseLimitAmtClone.Count > 0 Then
                    ' Shrinking to the fixed rows first drops any old data rows, then the grid is
                    ' sized to one row per key.
                    .Rows.Count = .Rows.Fixed
                    .Rows.Count = .Rows.Fixed + g_htLoginIDWiseLimitAmtClone.Count
                    iRowIndex = .Rows.Fixed
                    ' The keys are copied into an array before the loop, and rows are filled in
                    ' the table's key enumeration order.
                    Dim sUserIds(g_htLoginIDWiseLimitAmtClone.Count - 1) As String
                    g_htLoginIDWiseLimitAmtClone.Keys.CopyTo(sUserIds, 0)
                    For Each sUserID As String In sUserIds
                        ' The total comes from the clone table and the available amount from the
                        ' live table, both looked up with the trimmed ID.
                        PopulateGrid(sUserID, g_htLoginIDWiseLimitAmtClone(sUserID.Trim), _
                                     g_htLoginIDWiseLimitAmt(sUserID.Trim), .Rows(iRowIndex))
                        iRowIndex = iRowIndex + 1

                    Next

                Else : MsgBox("No data Found")

                End If
                ' Runs after an empty-data message too, so the caption always returns to Title.
                UpdateTitlePopulateDone()
            End With

        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Private Sub PopulateGrid(ByVal USerid As String, ByVal TotalAmt As Long, ByVal Availableamt As Long, _
                             ByVal gr As C1.Win.C1FlexGrid.Row)
        Try
            gr.Item("UserId") = USerid.Trim
            gr.Item("TotalAmount") = TotalAmt
            gr.Item("AvailableLimit") = Availableamt

        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Public Function FindRow(ByVal sUserID As String) As Integer
        Dim iCol As Short
        Dim iRow As Integer
        Try
            iCol = cfgUsersLimit.Cols("UserId").Index
            ' The arguments are: search from row 0, case-insensitive, whole-cell match, no wrap.
            ' C1FlexGrid returns -1 when no row matches.
            iRow = cfgUsersLimit.FindRow(sUserID, 0, iCol, False, True, False)


        Catch excp As Exception
            ErrorLog(excp)

        End Try
        ' If the lookup throws, iRow is still 0 when returned.
        Return iRow
    End Function
#End Region

#Region "Sub"

    Private Sub CloseForm()
        Try
            g_objMDIMain.mnuUserIDWiseLimit.Enabled = True
            Me.Close()
        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Public Sub UpdateUserAmt(ByVal sUserID As String)
        Dim iRow As Integer
        Try
            If Me.InvokeRequired Then
                Dim dgUpdateUserAmt As New dg_UpdateUserAmt(AddressOf UpdateUserAmt)

                ' Invoke blocks the calling thread until the UI thread has run this same method
                ' with the same ID.
                Me.Invoke(dgUpdateUserAmt, sUserID)
                Return
            Else
                iRow = FindRow(sUserID.Trim)
                With cfgUsersLimit
                    ' Only the available amount is refreshed, read from the live table rather than
                    ' passed in. A -1 row from FindRow throws here, and the exception is logged.
                    .Rows(iRow).Item("AvailableLimit") = g_htLoginIDWiseLimitAmt(sUserID.Trim)
                End With
            End If

        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Public Sub ReloadLimitAmt(ByVal sUserID As String, ByVal TotalAmt As Long, ByVal AvailableAmt As Long)
        Dim iRow As Integer
        Try
            If Me.InvokeRequired Then
                Dim dgReloadLimitAmt As New dg_ReloadLimitAmt(AddressOf ReloadLimitAmt)

                Me.Invoke(dgReloadLimitAmt, sUserID, TotalAmt, AvailableAmt)
                Return
            Else
                iRow = FindRow(sUserID.Trim)
                With cfgUsersLimit
                    ' On the UI thread, both values are reread from the shared tables. The
                    ' TotalAmt and AvailableAmt arguments are only carried through Invoke and are
                    ' not written to the grid.
                    .Rows(iRow).Item("TotalAmount") = g_htLoginIDWiseLimitAmtClone(sUserID.Trim)
                    .Rows(iRow).Item("AvailableLimit") = g_htLoginIDWiseLimitAmt(sUserID.Trim)
                End With
            End If

        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitleStartRequest()
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Dim dg As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(dg)
                Return
            End If
            Me.Text = Title & " : Data Requested.... "
            ' The wait cursor stays until UpdateTitlePopulateDone, or until an exception here
            ' resets it.
            Me.Cursor = Cursors.WaitCursor
        Catch excp As Exception
            ErrorLog(excp)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Dim dg As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(dg)
                Return
            End If
            Me.Text = Title & " : Populating Data.... "
            Me.Cursor = Cursors.WaitCursor
        Catch excp As Exception
            ErrorLog(excp)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulateDone()
    Public Sub UpdateTitlePopulateDone()
        Try
            If Me.InvokeRequired Then
                Dim dg As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(dg)
                Return
            End If
            Me.Text = Title
            Me.Cursor = Cursors.Default
        Catch excp As Exception
            ErrorLog(excp)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Public Sub DisplayCounter(ByVal iPktcount As Integer)
        Dim dg As dgDisplayCounter
        Try
            If Me.InvokeRequired Then
                dg = AddressOf DisplayCounter
                Me.Invoke(dg, iPktcount)
                Return
            Else
                ' For example, with Title "Limits" and 5 packets, the caption becomes "Limits::-
                ' Data Remaining :5 Packets."; at 0, it reverts to plain Title.
                Me.Text = Title & "::- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then
                    Me.Text = Title
                End If
            End If

        Catch excp As Exception
            ErrorLog(excp)

        End Try
    End Sub

#End Region

End Class
