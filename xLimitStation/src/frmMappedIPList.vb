' Requests the list of mapped branch IP addresses from the server once the grid settings have
' loaded, and then fills a FlexGrid with one row per branch code, name, manager and IP address.
' The constructor wires the grid settings, and its AfterFormLoad event runs AfterFormload, which
' sends the request and marks the caption as waiting. PopulateGrid, the UpdateTitle methods and
' DisplayCounter can be called from any thread, and each re-invokes itself on the UI thread before
' touching controls. The caption and wait cursor move through requested, populating and done
' states, and closing the form re-enables the main window's menu entry.
Imports ClassLibrary
Imports LimitStructure.mdlStructureServer
Public Class frmMappedIPList
    ''' <summary>
    ''' Base caption that every progress message is appended to, so it should be set through Title
    ''' before any progress method runs.
    ''' </summary>
    Dim m_sTitle As String
    Dim m_objGS As New GridSettings.clsGridSettings

    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
            Me.Text = Value
        End Set
    End Property
    ''/============================================================================
    ''/   Function Name:    New
    ''/                     
    ''/   Input Params:     
    ''/   Output Params:    
    ''/   Function Purpose: to set up the form and grid settings.
    ''/============================================================================
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Dim m_objFS As New GridSettings.clsFormSettings

        With m_objFS
            .ParentForm = Me
            .FormName = Me.Name
            .UserId = gblVar.UserID
        End With

        ''/--- Bind the Grid ---------------------------
        With m_objGS
            .ParentForm = Me
            ' The grid's Tag must be set in the designer, because ToString on a missing Tag throws
            ' here, inside the constructor and outside any Try.
            .GridName = Me.cfgMappedIpAddresses.Tag.ToString
            .Grid = Me.cfgMappedIpAddresses
            .UserId = gblVar.UserID
            ' Escape is left to the form's own KeyPress handler, which also re-enables the menu
            ' entry before closing.
            .CloseOnEscapeKey = False
        End With

        ''/--- Update The grid with Data bound to it ---
        AddHandler m_objGS.AfterFormLoad, AddressOf Me.AfterFormload

    End Sub
    Private Sub frmMappedIPList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Runs on every close path, so the menu entry is restored however the form was closed;
            ' an error is only logged and does not cancel the close.
            g_objMDIMain.mnuMappedIPAddress.Enabled = True
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmMappedIPList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Escape is compared by character code, so AscW of the key character must equal the
            ' Keys.Escape value of 27.
            If AscW(e.KeyChar) = Keys.Escape Then
                CloseForm()
            End If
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
            ' The request sends only the message code with an empty payload and returns without
            ' waiting; on failure the caption stays unchanged and no wait cursor is shown.
            If Not SendData2Server(New Byte() {}, MessageCodes.GETMappedBrIPLIST) Then

                MsgBox("Error In Sending Request To Server")
            Else
                ''/---  Now Update The Grid Title Text = Form's Title Text + Start Request --
                UpdateTitleStartRequest()
            End If
            ''/--- Re-Set the ForeColor of the Header ----------------------------------
            cfgMappedIpAddresses.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).ForeColor = m_objGS.Header.ForeColor
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub CloseForm()
        Try
            g_objMDIMain.mnuMappedIPAddress.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each delegate matches a public method's signature, so that method can pass itself to Invoke
    ''' when called off the UI thread.
    ''' </summary>
    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Private Delegate Sub dg_PopulateGrid(ByVal al As ArrayList)

    Private Delegate Sub dg_UpdateTitleStartRequest()
    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Private Delegate Sub dg_UpdateTitlePopulateDone()

    ''/============================================================================
    ''/   Function Name:    PopulateGrid
    ''/                     
    ''/   Input Params:     String arraylist
    ''/   Output Params:    
    ''/   Function Purpose: Copying of the received mapped IP address data to Grid.
    ''/============================================================================
    Public Sub PopulateGrid(ByVal al As ArrayList)
        Try
            Dim objBranchMsgInfo As MappedBrIPLIST
            Dim intCount As Integer 'record number
            Dim intArrCount As Integer, intSubArrCount As Integer

            If Me.InvokeRequired Then
                Dim d As New dg_PopulateGrid(AddressOf PopulateGrid)
                ' Invoke is synchronous, so the calling thread blocks until the whole grid has
                ' been filled.
                Me.Invoke(d, New Object() {al})
            Else
                ''/--- Update the Title Text to Indicate that Data Populating is started ---
                UpdateTitlePopulatingData()

                Dim icount As Integer

                objBranchMsgInfo = New MappedBrIPLIST
                ' Data rows start at index 1 because row 0 is the single fixed header row.
                intCount = 1
                cfgMappedIpAddresses.Rows.Fixed = 1

                For intArrCount = 0 To al.Count - 1
                    ' An item that is not a MappedBrIPLIST makes CType throw, which leaves a
                    ' partly filled grid and the "Populating" caption and wait cursor in place.
                    objBranchMsgInfo = CType(al.Item(intArrCount), MappedBrIPLIST)
                    For intSubArrCount = 0 To objBranchMsgInfo.Data.GetUpperBound(0)
                        ' Blank slots are skipped, and intCount advances only for kept entries, so
                        ' rows stay contiguous; if Data holds 3 entries and the middle one is
                        ' blank, only grid rows 1 and 2 are filled.
                        If objBranchMsgInfo.Data(intSubArrCount).BranchCode <> "" Then
                            'Add a new row for storing the data
                            icount = intSubArrCount

                            'Fill the data
                            cfgMappedIpAddresses.Rows.Add()
                            cfgMappedIpAddresses.Rows(intCount).Item("BranchCode") = objBranchMsgInfo.Data(icount).BranchCode.Trim
                            cfgMappedIpAddresses.Rows(intCount).Item("BranchName") = objBranchMsgInfo.Data(icount).BranchName.Trim
                            cfgMappedIpAddresses.Rows(intCount).Item("Manager") = objBranchMsgInfo.Data(icount).Manager.Trim
                            cfgMappedIpAddresses.Rows(intCount).Item("IPAddress") = objBranchMsgInfo.Data(icount).IpAddress.Trim
                            intCount = intCount + 1
                        End If
                    Next
                Next
                ' The header row is left out of the count; for example, 5 grid rows including the
                ' header show "Total Records : 4".
                tlpTotalRecords.Text = "Total Records : " & (cfgMappedIpAddresses.Rows.Count - cfgMappedIpAddresses.Rows.Fixed).ToString

                ''/--- Update Titlebar Revert back to Original Title -----------------------
                UpdateTitlePopulateDone()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(d)
            Else
                ' The wait cursor stays until UpdateTitlePopulateDone or an error resets it.
                Me.Text = Title & " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(d)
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
                ' With Title "Mapped IP" and 3 packets, the caption reads "Mapped IP::- Data
                ' Remaining :3 Packets.", and it reverts to the plain title at 0; the cursor is
                ' never changed here.
                Me.Text = Title & "::- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then Me.Text = Title
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
