' Shows a log of limit amount changes per login id and fills it from server replies. The
' constructor sets up form and grid setting helpers and subscribes to the grid helper's
' AfterFormLoad event. That event sends a request with an empty body and the LimitUpdationLog
' message code, and the caption switches to a requested state. Rows arrive through PopulateGrid.
' PopulateGrid and the caption helpers check InvokeRequired and re-run themselves on the UI thread
' through Invoke. The caption moves from requested to populating to the plain title, and closing
' the form re-enables the main window's menu item.
Imports C1.Win.C1FlexGrid
Imports LimitStructure.mdlStructureServer
Imports GridSettings
Imports ClassLibrary
Public Class frmLimitUpdationLog
    Private m_sTitle As String
    ''' <summary>
    ''' Setting Title also sets the caption. The status helpers append suffixes to this stored
    ''' value, so if it is unset the caption shows only the suffix.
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

    Public Sub New()
        MyBase.new()
        InitializeComponent()

        Dim objFormSetting As New clsFormSettings
        With objFormSetting
            .ParentForm = Me
            .FormName = Me.Name
            .UserId = gblVar.UserID
        End With

        Dim objGridSetting As New clsGridSettings
        With objGridSetting
            .ParentForm = Me
            ' The grid's Tag must be set, or ToString throws here and the form cannot be
            ' constructed.
            .GridName = cfgLimitUpdationLog.Tag.ToString
            .Grid = cfgLimitUpdationLog
            .UserId = gblVar.UserID
            ' Escape is handled by this form's KeyPress instead, so the menu item gets re-enabled.
            .CloseOnEscapeKey = False
        End With
        ' The server request is made only when the grid helper raises AfterFormLoad, not from the
        ' constructor.
        AddHandler objGridSetting.AfterFormLoad, AddressOf AfterFormLoad
    End Sub

    Private Sub frmLimitUpdationLog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' This runs on every close, including the Escape path, so CloseForm's identical line
            ' is repeated here.
            g_objMDIMain.mnuLimitUpdationLog.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub frmLimitUpdationLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Keys.Escape is 27, so this matches the Escape character.
            If e.KeyChar = Chr(Keys.Escape) Then
                CloseForm()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub AfterFormLoad()
        Try
            ' The empty byte array means the request carries only the message code. On a False
            ' return a message box is shown and the caption is left unchanged.
            If SendData2Server(New Byte() {}, MessageCodes.LimitUpdationLog) = False Then
                MsgBox("Error In Sending Request To Server")
            Else
                UpdateTitleStartRequest()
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

    Private Sub CloseForm()
        Try
            g_objMDIMain.mnuLimitUpdationLog.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region " FlexGrid Opearations "
    Private Delegate Sub dg_PopulateGrid(ByVal al As ArrayList)
    Public Sub PopulateGrid(ByVal al As ArrayList)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dg_PopulateGrid(AddressOf PopulateGrid), New Object() {al})
            Else
                UpdateTitlePopulatingData()

                Dim objLimitUpdationLog As LoginIdWiseLimitAmtLog

                ' Row 0 is the fixed header, so data starts at row 1. iNewRow advances only for
                ' added rows, so skipped entries leave no gaps. For example, two packets with 3
                ' and 2 non-empty ids fill rows 1 to 5.
                Dim iNewRow As Integer = 1
                cfgLimitUpdationLog.Rows.Fixed = 1
                For iI As Integer = 0 To al.Count - 1
                    objLimitUpdationLog = CType(al(iI), LoginIdWiseLimitAmtLog)
                    For iJ As Integer = 0 To objLimitUpdationLog.Data.GetUpperBound(0)
                        ' Slots with an empty LoginId are skipped.
                        If objLimitUpdationLog.Data(iJ).LoginId <> "" Then
                            Dim index As Integer = iJ
                            cfgLimitUpdationLog.Rows.Add()
                            cfgLimitUpdationLog.Rows(iNewRow).Item("LoginId") = objLimitUpdationLog.Data(index).LoginId.Trim
                            cfgLimitUpdationLog.Rows(iNewRow).Item("PrevLimitAmt") = objLimitUpdationLog.Data(index).PrevLimitAmt
                            cfgLimitUpdationLog.Rows(iNewRow).Item("UpdatedLimitAmt") = objLimitUpdationLog.Data(index).UpdatedLimitAmt
                            ' The time is converted through N2D and shown as day, abbreviated
                            ' month, four-digit year and 24-hour time.
                            cfgLimitUpdationLog.Rows(iNewRow).Item("UpdatationTime") = N2D(objLimitUpdationLog.Data(index).UpdatationTime).ToString("dd-MMM-yyyy HH:mm:ss")
                            iNewRow += 1
                        End If
                    Next
                Next
                ' Reached only without an exception. If an exception is thrown, the populating
                ' caption and wait cursor stay.
                UpdateTitlePopulateDone()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region " Update Title Bar Text "

    Private Delegate Sub dg_UpdateTitleStartRequest()
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest))
            Else
                Me.Text = Title + " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The cursor is reset on failure so the form is not left showing a wait cursor.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData))
            Else
                Me.Text = Title + " : Populating Data.... "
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
                Me.Invoke(New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone))
            Else
                Me.Text = Title
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Public Sub DisplayCounter(ByVal iPktcount As Integer)
        Try
            If Me.InvokeRequired Then
                Dim dg As New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(dg, New Object() {iPktcount})
            Else
                ' For example, a count of 3 gives the title followed by "::- Data Remaining :3
                ' Packets.", and a count of 0 restores the plain title.
                Me.Text = Title + "::- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then
                    Me.Text = Title
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
