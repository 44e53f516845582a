' Asks the server for client-code manager mismatch data with an empty request, then fills a grid
' from the reply and highlights rows whose branch code has already been seen with a different
' manager. The constructor wires up the settings helpers and hooks AfterFormload, which creates
' the "MisMatch" style and sends the request. PopulateGrid, DisplayCounter and the title methods
' check InvokeRequired and re-run themselves on the UI thread. The mismatch tables are fields, so
' detection carries across every PopulateGrid call on the same form. Both the Escape key and the
' FormClosing handler re-enable the main window's mismatch menu item.
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports GridSettings
Imports ClassLibrary.mdlCommon
Imports LimitStructure.mdlStructureServer

Public Class frmDuplicateMappedIPDetails
    ''' <summary>
    ''' Maps each trimmed branch code to a Hashtable keyed by the first manager seen for it. Later
    ''' managers are never added, so a third row with a second manager is also flagged.
    ''' </summary>
    Private m_htbrcode As New Hashtable
    Private m_htmanager As New Hashtable
    ''' <summary>
    ''' Trimmed BranchName values of rows whose manager differed from the one recorded for their
    ''' branch code. The same name can appear more than once.
    ''' </summary>
    Private m_al As New ArrayList

    Private m_sTitle As String
    ''' <summary>
    ''' Base caption for the form. The status methods append suffixes to it and restore it when
    ''' done.
    ''' </summary>
    Public Property Title() As String
        Get
            Title = m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
            Me.Text = Value
        End Set
    End Property

    Public Sub New()
        ' Required for Windows Form Designer support.
        InitializeComponent()

        '/////////////Start Form Setting code/////////////////
        Dim m_clsFormSettings As New clsFormSettings
        With m_clsFormSettings
            .ParentForm = Me
            .FormName = Me.Name
            .UserId = gblVar.UserID
        End With
        '//Grid Setting Class
        Dim m_clsGridSettings As New clsGridSettings
        With m_clsGridSettings
            .ParentForm = Me
            ' The grid's Tag must be set before construction, otherwise ToString on it throws
            ' here.
            .GridName = cfgMisMatchClIPList.Tag.ToString 'specify the grid name
            .Grid = cfgMisMatchClIPList
            .UserId = gblVar.UserID
            ' Escape is handled by the form's KeyPress handler instead, so the menu item is
            ' re-enabled on the way out.
            .CloseOnEscapeKey = False
            ' The server request is sent only once the settings helper raises this event.
            AddHandler .AfterFormLoad, AddressOf AfterFormload
        End With
        '////////////////////End Form Setting code///////////////////////////////
    End Sub

    Private Sub frmDuplicateMappedIPDetails_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Also runs after CloseForm, which sets the same flag first, so the repeat has no
            ' further effect.
            g_objMDIMain.mnuClientCodeManagerMismatch.Enabled = True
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
    Private Sub frmDuplicateMappedIPDetails_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            If e.KeyChar = Chr(Keys.Escape) Then
                Me.CloseForm()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub AfterFormload()
        Try
            ' New style copied from "Normal"; PopulateGrid looks it up by this exact name.
            Dim csMismatch As CellStyle = cfgMisMatchClIPList.Styles.Add("MisMatch", cfgMisMatchClIPList.Styles("Normal"))
            csMismatch.ForeColor = Color.Black
            csMismatch.BackColor = System.Drawing.Color.Yellow


            ' The request carries an empty payload. The title and wait cursor are set only when
            ' it went out.
            If Not SendData2Server(New Byte() {}, LimitStructure.mdlStructureServer.MessageCodes.ClientCodeManagerMismatch) Then
                MsgBox("Error In Sending Request To Server")
            Else
                UpdateTitleStartRequest()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Searches the ClientCode column, which PopulateGrid fills with BranchName values, so the
    ''' lookup is by branch name. Only the first full match is returned, and a negative value means
    ''' no match.
    ''' </summary>
    Public Function FindRow(ByVal sClientcode As String) As Integer
        Try
            ' find string starting from row 0 and not from current row, ignore case
            Dim col As Short
            col = CShort(cfgMisMatchClIPList.Cols("ClientCode").Index)
            Return cfgMisMatchClIPList.FindRow(sClientcode, 0, col, False, True, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Sub CloseForm()
        Try

            g_objMDIMain.mnuClientCodeManagerMismatch.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Signatures match the methods they wrap, so each method can pass itself to Me.Invoke.
    ''' </summary>
    Private Delegate Sub dgDisplayCounter(ByVal iPktcount As Integer)
    Private Delegate Sub dg_PopulateGrid(ByVal al As ArrayList)
    Private Delegate Sub dg_UpdateTitleStartRequest()
    Private Delegate Sub dg_UpdateTitlePopulatingData()
    Private Delegate Sub dg_UpdateTitlePopulateDone()

    Public Sub PopulateGrid(ByVal al As ArrayList)
        Try

            If Me.InvokeRequired() Then
                Dim dg As New dg_PopulateGrid(AddressOf PopulateGrid)
                ' Invoke blocks the calling thread until the UI thread has filled the grid.
                Me.Invoke(dg, New Object() {al})
            Else
                UpdateTitlePopulatingData()
                Dim objMappedBrIPLIST As MappedBrIPLIST
                Dim icount As Integer = 1
                ' fix selecting the headers as data
                cfgMisMatchClIPList.Rows.Fixed = 1
                For j As Integer = 0 To al.Count - 1
                    Dim obj As Object = al(j)
                    objMappedBrIPLIST = CType(obj, MappedBrIPLIST)
                    For i As Integer = 0 To objMappedBrIPLIST.Data.GetUpperBound(0)
                        ' Entries with an empty BranchCode are neither checked nor shown. The test
                        ' is made before trimming, so a code of only spaces passes.
                        If objMappedBrIPLIST.Data(i).BranchCode <> "" Then

                            Dim iPtr As Integer = i
                            Try
                                ' Example: (B1,M1,N1), then (B1,M2,N2), then (B1,M1,N3). The first
                                ' row creates B1 with M1 as its manager, the second adds N2 to
                                ' m_al, and the third matches M1 and changes nothing.
                                If m_htbrcode.Contains(objMappedBrIPLIST.Data(iPtr).BranchCode.Trim()) Then
                                    ' Exists 
                                    Dim m_hashManager = CType(m_htbrcode(objMappedBrIPLIST.Data(iPtr).BranchCode.Trim()), Hashtable)
                                    If m_hashManager.Contains(objMappedBrIPLIST.Data(iPtr).Manager.Trim) Then
                                        'Nothing
                                    Else
                                        m_al.Add(objMappedBrIPLIST.Data(iPtr).BranchName.Trim()) 'Mismatch
                                    End If
                                Else
                                    ' Add It 
                                    Dim m_tempht As New Hashtable
                                    m_tempht.Add(objMappedBrIPLIST.Data(iPtr).Manager.Trim(), objMappedBrIPLIST.Data(iPtr).BranchName.Trim())
                                    m_htbrcode.Add(objMappedBrIPLIST.Data(iPtr).BranchCode.Trim(), m_tempht)
                                End If
                            Catch ex As Exception
                                ' A bookkeeping failure is only logged, and the row is still added
                                ' to the grid below.
                                ErrorLog(ex)
                            End Try

                            ' The appended row is at index icount as long as the rows stay in step
                            ' with the counter.
                            cfgMisMatchClIPList.Rows.Add()
                            cfgMisMatchClIPList.Rows(icount)("BranchCode") = objMappedBrIPLIST.Data(iPtr).BranchCode.Trim()
                            cfgMisMatchClIPList.Rows(icount)("ClientCode") = objMappedBrIPLIST.Data(iPtr).BranchName.Trim()
                            cfgMisMatchClIPList.Rows(icount)("Manager") = objMappedBrIPLIST.Data(iPtr).Manager.Trim()
                            icount = icount + 1

                        End If
                    Next
                Next
                ' Highlighting runs after all rows of this batch are in place, so FindRow can see
                ' them. Only the first row with each flagged name is styled.
                For iPtr As Integer = 0 To (m_al.Count - 1)
                    Dim iRow As Integer = FindRow(m_al(iPtr).ToString)
                    If iRow >= 0 Then
                        cfgMisMatchClIPList.Rows(iRow).Style = cfgMisMatchClIPList.Styles.Item("MisMatch")
                    End If
                Next
                UpdateTitlePopulateDone()
                ' Subtracts the fixed header row, so the count covers data rows only.
                tlpTotalRecords.Text = "Total Records : " & (cfgMisMatchClIPList.Rows.Count - cfgMisMatchClIPList.Rows.Fixed).ToString()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub UpdateTitleStartRequest()
        Try
            If Me.InvokeRequired() Then
                Dim dg As New dg_UpdateTitleStartRequest(AddressOf UpdateTitleStartRequest)
                Me.Invoke(dg)
            Else
                Me.Text = Me.Title & " : Data Requested.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Resets the cursor so a failed update does not leave the wait cursor showing.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub UpdateTitlePopulatingData()
        Try
            If Me.InvokeRequired() Then
                Dim dg As New dg_UpdateTitlePopulatingData(AddressOf UpdateTitlePopulatingData)
                Me.Invoke(dg)
            Else
                Me.Text = Me.Title & " : Populating Data.... "
                Me.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Public Sub UpdateTitlePopulateDone()
        Try
            If Me.InvokeRequired() Then
                Dim dg As New dg_UpdateTitlePopulateDone(AddressOf UpdateTitlePopulateDone)
                Me.Invoke(dg)
            Else
                Me.Text = Me.Title
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows how many packets are still to come. At zero the plain title comes back, but the cursor
    ''' is left as it was.
    ''' </summary>
    Public Sub DisplayCounter(ByVal iPktcount As Integer)
        Try
            If Me.InvokeRequired Then
                Dim dg As New dgDisplayCounter(AddressOf DisplayCounter)
                Me.Invoke(dg, New Object() {iPktcount})
            Else
                Me.Text = Title & "::- Data Remaining :" & iPktcount & " Packets."
                If iPktcount = 0 Then Me.Text = Title
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
