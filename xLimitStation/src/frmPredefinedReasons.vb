' Lets the user pick one reason from the global list g_alReasons and passes it back as a remark.
' The constructor sets up form and grid settings objects and hooks the grid settings'
' AfterFormLoad event. That event sets the MDI parent and fills the grid. OK sends the selected
' row's text to g_ofrmTBGrid, and every handler logs exceptions through ErrorLog.
Imports ClassLibrary
Imports GridSettings

Public Class frmPredefinedReasons

    Private Const cReasons As String = "Reasons"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim ofrmFormSettings As New clsFormSettings
        ofrmFormSettings.ParentForm = Me
        ofrmFormSettings.FormName = Me.Name
        ofrmFormSettings.UserId = gblVar.UserID

        Dim ofrmGridSettings As New clsGridSettings
        ofrmGridSettings.ParentForm = Me
        ' The grid's Tag must be set, because a missing Tag makes ToString throw here, outside any
        ' Try.
        ofrmGridSettings.GridName = cfgReasons.Tag.ToString
        ofrmGridSettings.Grid = cfgReasons
        ofrmGridSettings.UserId = gblVar.UserID
        ofrmGridSettings.CloseOnEscapeKey = True
        ' The grid is filled from this handler, not from the form's own Load event.
        AddHandler ofrmGridSettings.AfterFormLoad, AddressOf afterFormLoad
    End Sub

    Private Sub frmPredefinedReasonsvb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub afterFormLoad()
        Try
            Me.MdiParent = g_objMDIMain
            Call PopulateReasonsGrid()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    Private Sub SetGridPredefineReason()
        Try

        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub PopulateReasonsGrid()
        Try
            With Me.cfgReasons
                ' Keeping only the fixed header row clears earlier rows so reasons are not
                ' appended twice; with three reasons, rows 1 to 3 hold them in column 1.
                .Rows.Count = 1
                Dim intCount As Integer
                For intCount = 0 To g_alReasons.Count - 1
                    .Rows.Add()
                    .Rows(intCount + 1).Item(1) = CStr(g_alReasons(intCount))
                Next
                .AutoSizeCols(0, cfgReasons.Cols.Count - 1, 3)
            End With
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' If UpdateHoRemark throws, Close is skipped, the error is logged and the form stays
            ' open.
            g_ofrmTBGrid.UpdateHoRemark(Me.cfgReasons.Rows.Item(Me.cfgReasons.RowSel).Item(1).ToString)
            Me.Close()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

End Class
