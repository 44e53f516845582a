' Builds a read-only grid of every client code from g_objLimitReqs, showing equity and commodity
' deposits, morning margins and live margins. On load the form shows itself, creates the seven
' columns in SetUpGrid, lets pending paint messages run and then fills rows in PopulateGrid. The
' Refresh menu refills the grid and Save to Excel passes it to SaveExcel. Cells are written by
' column name, so SetUpGrid must name the columns before PopulateGrid runs. Title and cursor
' helpers re-run themselves on the UI thread through Invoke, and every way of closing re-enables
' the MDI menu item for this form.
Option Strict Off
Option Explicit On

Public Class frmAllClientMarginLedger
    Inherits System.Windows.Forms.Form

    Private m_sTitle As String
    ''' <summary>
    ''' Each format shows positive values, then negative values in parentheses. SetUpGrid
    ''' right-aligns only columns whose Format equals cNUMFORMAT, and no column here is given that
    ''' format.
    ''' </summary>
    Public Const cNUMFORMAT As String = "#0 ;(#0)"
    Public Const cAMTFORMAT As String = "##,##0.00 ;(##,##0.00)"
    Public Const cPERFORMAT As String = "#0% ;(#0.00%)"

    ''' <summary>
    ''' These names serve as both column keys and captions. PopulateGrid writes cells and SetUpGrid
    ''' colours columns through the same constants, so a key stays consistent as long as the
    ''' constant is used everywhere.
    ''' </summary>
    Public Const cClientCode As String = "ClientCode"

    Public Const cEqDeposit As String = "Equity Deposit"
    Public Const cCommdeposit As String = "Commodity Deposit"

    Public Const cEqMargin As String = "Equity Morn Margin"
    ''' <summary>
    ''' The trailing space is part of the column key and caption. Lookups stay consistent because
    ''' both sides read this constant.
    ''' </summary>
    Public Const cCommMornMargin As String = "Commodity Morn Margin "

    Public Const cEqLiveMargin As String = "Equity Live Margin"
    Public Const cCommLiveMargin As String = "Commodity Live Margin"


    ''' <summary>
    ''' Title holds the base caption that the status helpers below append to and later restore, so
    ''' setting it also updates Text right away.
    ''' </summary>
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
            Me.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs for every close path, including CloseForm and the window's close button, so the menu
    ''' item is always enabled again.
    ''' </summary>
    Private Sub frmAllClientMarginLedger_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            g_objMDIMain.mnuAllClientMarginLedger.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuSaveToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveToExcel.Click
        Try
            SaveExcel(cfgAllClientMargin)
        Catch ex As Exception

            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            PopulateGrid()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmAllClientMarginLedger_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Escape) Then
                CloseForm()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The form is shown and DoEvents is pumped so the empty, styled grid paints before the long
    ''' PopulateGrid loop blocks the UI thread.
    ''' </summary>
    Private Sub frmAllClientMarginLedger_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Show()
            SetUpGrid()
            System.Windows.Forms.Application.DoEvents()
            PopulateGrid()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub PopulateGrid()

        Try

            Dim Count, lngindex As Integer
            UpdateTitlePopulatingData()
            Dim Cnt As Integer = 0

            ' Keeping only the fixed header row clears earlier data, so Refresh rebuilds the rows
            ' instead of appending duplicates.
            cfgAllClientMargin.Rows.Count = 1

            ' Painting is suspended while many rows are added, and switched back on after the
            ' loop.
            cfgAllClientMargin.Redraw = False


            Dim symbols() As String = g_objLimitReqs.GetClientCodes()

            ' Count is the number of 1000-row packets shown in the title. For example, 2500 codes
            ' give an upper bound of 2499, and 2499 \ 1000 = 2. The counter drops to 1 after row
            ' 1000 and to 0 after row 2000, which restores the plain title. An empty array has
            ' upper bound -1, so Count is 0 and the loop does not run.
            Count = symbols.GetUpperBound(0) \ 1000

            Call DisplayCounter(Count)

            For lngindex = 0 To symbols.GetUpperBound(0)
                With cfgAllClientMargin
                    Cnt += 1
                    .Rows.Add()
                    ' Data row i sits at grid row i + 1 because row 0 is the fixed header.
                    ' Rows.Add keeps the row count in step with that index.
                    .Rows(lngindex + 1)(cClientCode) = symbols(lngindex)
                    ' The stored client code is untrimmed, but every lookup gets the trimmed code.
                    .Rows(lngindex + 1)(cEqDeposit) = g_objLimitReqs.GetCashDepositAmt(symbols(lngindex).Trim)
                    .Rows(lngindex + 1)(cCommdeposit) = g_objLimitReqs.GetFnoDepositAmt(symbols(lngindex).Trim)
                    .Rows(lngindex + 1)(cEqMargin) = g_objLimitReqs.GetAppMargin(symbols(lngindex).Trim)
                    .Rows(lngindex + 1)(cCommMornMargin) = g_objLimitReqs.GetAppMarginFNO(symbols(lngindex).Trim)
                    ' Live margin is the maximum M2M limit plus the morning margin. The
                    ' morning-margin getter is called again here rather than read back from the
                    ' cell.
                    .Rows(lngindex + 1)(cEqLiveMargin) = g_objLimitReqs.GetMaxM2MLimitCash(symbols(lngindex).Trim) + g_objLimitReqs.GetAppMargin(symbols(lngindex).Trim)
                    .Rows(lngindex + 1)(cCommLiveMargin) = g_objLimitReqs.GetMaxM2MlimitFno(symbols(lngindex).Trim) + g_objLimitReqs.GetAppMarginFNO(symbols(lngindex).Trim)
                End With
                ' Every 1000 rows the packet counter is reduced and redisplayed.
                If Cnt = 1000 Then
                    Cnt = 0
                    Count -= 1
                    Call DisplayCounter(Count)
                End If
            Next

            ' Fixed rows are subtracted so the header is not counted. With 2500 codes the grid
            ' holds 2501 rows and shows 2500.
            tlpTotalRecords.Text = "Total Records  : " & (cfgAllClientMargin.Rows.Count - cfgAllClientMargin.Rows.Fixed).ToString
            cfgAllClientMargin.Redraw = True
            UpdateTitlePopulateDone()

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub SetUpGrid()

        Try

            ' Each row of this 7 x 7 table describes one grid column. Index 0 is the name and
            ' caption, 1 the data type, 2 the ordinal, 3 the width, 4 editability, 5 visibility
            ' and 6 the format. The loop below does not read index 2, because column position
            ' comes from the row order.
            Dim symbols(,) As Object = New Object(6, 6) {}


            symbols(0, 0) = cClientCode
            symbols(0, 1) = GetType(String)
            symbols(0, 2) = 0
            symbols(0, 3) = 70
            symbols(0, 4) = False
            symbols(0, 5) = True
            symbols(0, 6) = ""

            symbols(1, 0) = cEqDeposit
            symbols(1, 1) = GetType(Double)
            symbols(1, 2) = 1
            symbols(1, 3) = 125
            symbols(1, 4) = False
            symbols(1, 5) = True
            symbols(1, 6) = cAMTFORMAT

            symbols(2, 0) = cCommdeposit
            symbols(2, 1) = GetType(Double)
            symbols(2, 2) = 2
            symbols(2, 3) = 140
            symbols(2, 4) = False
            symbols(2, 5) = True
            symbols(2, 6) = cAMTFORMAT


            symbols(3, 0) = cEqMargin
            symbols(3, 1) = GetType(Double)
            symbols(3, 2) = 3
            symbols(3, 3) = 125
            symbols(3, 4) = False
            symbols(3, 5) = True
            symbols(3, 6) = cAMTFORMAT

            symbols(4, 0) = cCommMornMargin
            symbols(4, 1) = GetType(Double)
            symbols(4, 2) = 4
            symbols(4, 3) = 140
            symbols(4, 4) = False
            symbols(4, 5) = True
            symbols(4, 6) = cAMTFORMAT

            symbols(5, 0) = cEqLiveMargin
            symbols(5, 1) = GetType(Double)
            symbols(5, 2) = 5
            symbols(5, 3) = 125
            symbols(5, 4) = False
            symbols(5, 5) = True
            symbols(5, 6) = cAMTFORMAT

            symbols(6, 0) = cCommLiveMargin
            symbols(6, 1) = GetType(Double)
            symbols(6, 2) = 6
            symbols(6, 3) = 140
            symbols(6, 4) = False
            symbols(6, 5) = True
            symbols(6, 6) = cAMTFORMAT



            Dim Count As Integer




            Dim indexCount As Integer


            ' The upper bound is 6, so the grid gets 7 columns, one per table row.
            cfgAllClientMargin.Cols.Count = symbols.GetUpperBound(0) + 1

            For Count = 0 To symbols.GetUpperBound(0)
                With cfgAllClientMargin.Cols(Count)
                    .Name = symbols(Count, 0)
                    .Caption = symbols(Count, 0)
                    .DataType = symbols(Count, 1)
                    .Width = symbols(Count, 3)
                    .AllowEditing = symbols(Count, 4)
                    .Visible = symbols(Count, 5)
                    .Format = symbols(Count, 6)
                End With
            Next

            ' Because no column uses cNUMFORMAT, every column gets LeftCenter here.
            For indexCount = 0 To cfgAllClientMargin.Cols.Count - 1
                If cfgAllClientMargin.Cols(indexCount).Format = cNUMFORMAT Then
                    cfgAllClientMargin.Cols(indexCount).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                Else
                    cfgAllClientMargin.Cols(indexCount).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End If
            Next

            With cfgAllClientMargin
                .BackColor = Color.MintCream

                ' The colours group columns by segment: client code Beige, equity GhostWhite,
                ' commodity Azure.
                .Cols(cClientCode).Style.BackColor = Color.Beige

                .Cols(cEqDeposit).Style.BackColor = Color.GhostWhite
                .Cols(cEqMargin).Style.BackColor = Color.GhostWhite
                .Cols(cEqLiveMargin).Style.BackColor = Color.GhostWhite

                .Cols(cCommMornMargin).Style.BackColor = Color.Azure
                .Cols(cCommdeposit).Style.BackColor = Color.Azure
                .Cols(cCommLiveMargin).Style.BackColor = Color.Azure

                ' The Fixed style covers the header row, giving it a green background and a bold
                ' Tahoma font.
                .Styles.Fixed.BackColor = Color.DarkSeaGreen


                Dim objNewFont As Font
                objNewFont = New Font("Tahoma", 8, FontStyle.Bold)
                .Styles.Fixed.Font = objNewFont

            End With

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Used by the Escape key. FormClosing re-enables the same menu item again when Close runs.
    ''' </summary>
    Private Sub CloseForm()
        Try
            g_objMDIMain.mnuAllClientMarginLedger.Enabled = True
            Me.Close()
        Catch ex As Exception

            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
#Region "Procedure For Updating Title Bar"
    Private Delegate Sub dg_UpdateTitleStartRequest()

    ''' <summary>
    ''' When called from a worker thread, the method marshals itself to the UI thread with Invoke
    ''' and repeats there. On the UI thread it sets the status suffix and the wait cursor. On error,
    ''' the cursor is reset to default.
    ''' </summary>
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(d)
            Else

                Me.Text = Title & " : Data Requested.... "
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulatingData()

    ''' <summary>
    ''' PopulateGrid calls this before loading rows. Its pattern matches UpdateTitleStartRequest.
    ''' </summary>
    Public Sub UpdateTitlePopulatingData()
        Try

            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(d)
            Else

                Me.Text = Title & " : Populating Data.... "
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dg_UpdateTitlePopulateDone()

    ''' <summary>
    ''' Restores the plain title and default cursor once PopulateGrid finishes.
    ''' </summary>
    Public Sub UpdateTitlePopulateDone()
        Try

            If Me.InvokeRequired Then
                Dim d As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(d)
            Else

                Me.Text = Title
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)

    ''' <summary>
    ''' The packet count is passed to Invoke as an object array so the marshalled call gets its
    ''' argument.
    ''' </summary>
    Public Sub DisplayCounter(ByVal iPktcount As Integer)

        Try
            If Me.InvokeRequired Then
                Dim d As New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(d, New Object() {iPktcount})
            Else

                Me.Text = Title & "::- Data Remaining :" & iPktcount & " Packets."

                ' A count of zero means no packets remain, so the status text set just above is
                ' replaced by the plain title.
                If iPktcount = 0 Then
                    Me.Text = Title
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

#End Region


End Class
