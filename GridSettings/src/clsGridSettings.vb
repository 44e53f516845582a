Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports ClassLibrary

''' <summary>
''' Per-user layout of one grid, keyed by GridName. The layout names the grid's columns (the
''' designers leave them unnamed) and gives its fixed rows, column widths and header colour.
''' On the form's Load the user's saved layout is read, or on a first run the default layout of
''' that grid from Settings.dat beside the program; it is applied and AfterFormLoad is raised.
''' On FormClosing the layout is written to the user's settings file.
''' </summary>
Public Class clsGridSettings
    Inherits GridSettings.clsSettings

    ''' <summary>Plain-text default layouts: "GridName|FixedRows|Col1,Col2,...".</summary>
    Public Const cDEFAULTFILE As String = "Settings.dat"
    Private Const cKEYPREFIX As String = "Grid|"
    ' Positions inside a saved layout's ArrayList.
    Private Const cGRIDNAME As Integer = 0
    Private Const cUSERNAME As Integer = 1
    Private Const cFIXEDROWS As Integer = 2
    Private Const cCOLNAMES As Integer = 3
    Private Const cCOLWIDTHS As Integer = 4
    Private Const cHEADERCOLOR As Integer = 5

    ''' <summary>Raised on the form's Load once the layout is in place.</summary>
    Public Event AfterFormLoad()

    Private m_Grid As C1FlexGrid
    Private m_sGridName As String = ""
    Private m_bCloseOnEscapeKey As Boolean = True
    Private m_Menu As ContextMenuStrip
    Private ReadOnly m_Header As CellStyle = New CellStyleCollection("Header{}").Item("Header")
    Private m_iFixedRows As Integer
    Private m_sColNames() As String
    Private m_iColWidths() As Integer

    Public Sub New()
        m_Header.ForeColor = SystemColors.ControlText
    End Sub

    ''' <summary>The grid laid out; when not given, the form's grid whose Tag is GridName.</summary>
    Public Property Grid() As C1FlexGrid
        Get
            Return m_Grid
        End Get
        Set(ByVal value As C1FlexGrid)
            If m_Grid IsNot Nothing Then RemoveHandler m_Grid.KeyDown, AddressOf Escape_KeyDown
            m_Grid = value
            If m_Grid IsNot Nothing Then
                AddHandler m_Grid.KeyDown, AddressOf Escape_KeyDown
                If m_Menu IsNot Nothing Then m_Grid.ContextMenuStrip = m_Menu
            End If
        End Set
    End Property

    ''' <summary>The layout's key (the grid's Tag).</summary>
    Public Property GridName() As String
        Get
            Return m_sGridName
        End Get
        Set(ByVal value As String)
            m_sGridName = If(value, "")
        End Set
    End Property

    ''' <summary>When True, Escape on the form or the grid closes the form.</summary>
    Public Property CloseOnEscapeKey() As Boolean
        Get
            Return m_bCloseOnEscapeKey
        End Get
        Set(ByVal value As Boolean)
            m_bCloseOnEscapeKey = value
        End Set
    End Property

    ''' <summary>The menu shown on a right click in the grid.</summary>
    Public Property ContextMenuStrip() As ContextMenuStrip
        Get
            Return m_Menu
        End Get
        Set(ByVal value As ContextMenuStrip)
            m_Menu = value
            If m_Grid IsNot Nothing Then m_Grid.ContextMenuStrip = value
        End Set
    End Property

    ''' <summary>The look of the grid's headings (fixed cells) kept with the layout.</summary>
    Public ReadOnly Property Header() As CellStyle
        Get
            Return m_Header
        End Get
    End Property

    Protected Overrides Sub HookForm(ByVal frm As Form, ByVal bAdd As Boolean)
        MyBase.HookForm(frm, bAdd)
        If bAdd Then AddHandler frm.KeyDown, AddressOf Escape_KeyDown Else RemoveHandler frm.KeyDown, AddressOf Escape_KeyDown
    End Sub

    Protected Overrides Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs)
        If m_Grid Is Nothing Then Grid = FindGrid(ParentForm)
        MyBase.Form_Load(sender, e)
        RaiseEvent AfterFormLoad()
    End Sub

    Private Function FindGrid(ByVal parent As Control) As C1FlexGrid
        For Each c As Control In parent.Controls
            If TypeOf c Is C1FlexGrid AndAlso c.Tag IsNot Nothing AndAlso c.Tag.ToString().Trim() = m_sGridName Then Return DirectCast(c, C1FlexGrid)
            Dim found As C1FlexGrid = FindGrid(c)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Sub Escape_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape AndAlso m_bCloseOnEscapeKey AndAlso ParentForm IsNot Nothing AndAlso Not ParentForm.IsDisposed Then
            e.Handled = True
            ParentForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads this user's saved layout of GridName, or else the default layout from Settings.dat.
    ''' HasData tells whether either was found.
    ''' </summary>
    Public Overrides Function ReadSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.ReadSettings(sSettingsFileName)
        HasData = False
        Try
            Dim sFileName As String = If(sSettingsFileName = "", GetSettingsFileName(), sSettingsFileName)
            Dim ar As ArrayList = If(File.Exists(sFileName), ReadBinaryFile(sFileName), Nothing)
            If ar IsNot Nothing AndAlso ar.Count > 0 AndAlso TypeOf ar(0) Is Hashtable AndAlso CType(ar(0), Hashtable).Contains(cKEYPREFIX & m_sGridName) Then
                Dim entry As ArrayList = CType(ar(0), Hashtable)(cKEYPREFIX & m_sGridName)
                m_iFixedRows = CInt(entry(cFIXEDROWS))
                m_sColNames = CType(entry(cCOLNAMES), String())
                m_iColWidths = CType(entry(cCOLWIDTHS), Integer())
                m_Header.ForeColor = Color.FromArgb(CInt(entry(cHEADERCOLOR)))
                HasData = True
            Else
                HasData = ReadDefaultLayout()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return HasData
    End Function

    ''' <summary>Finds "GridName|FixedRows|Col1,Col2,..." in Settings.dat; lines starting with # are notes.</summary>
    Private Function ReadDefaultLayout() As Boolean
        Dim sFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, cDEFAULTFILE)
        If Not File.Exists(sFile) Then Return False
        For Each sLine As String In File.ReadAllLines(sFile)
            Dim parts() As String = sLine.Split("|"c)
            If parts.Length = 3 AndAlso Not sLine.StartsWith("#") AndAlso parts(0).Trim() = m_sGridName Then
                m_iFixedRows = CInt(parts(1))
                m_sColNames = parts(2).Split(","c)
                m_iColWidths = Nothing
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Gives the grid the layout read: fixed rows, named and captioned columns, widths.</summary>
    Public Overrides Sub ApplySettings()
        MyBase.ApplySettings()
        Try
            If m_Grid Is Nothing OrElse m_sColNames Is Nothing Then Return
            m_Grid.Rows.Fixed = m_iFixedRows
            m_Grid.Cols.Count = m_sColNames.Length
            For i As Integer = 0 To m_sColNames.Length - 1
                m_Grid.Cols(i).Name = m_sColNames(i)
                m_Grid.Cols(i).Caption = m_sColNames(i).Trim()
                If m_iColWidths IsNot Nothing AndAlso i < m_iColWidths.Length AndAlso m_iColWidths(i) > 0 Then m_Grid.Cols(i).Width = m_iColWidths(i)
            Next
            m_Grid.Styles.Fixed.ForeColor = m_Header.ForeColor
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>Takes the layout from the grid as it is now.</summary>
    Public Overrides Sub GetSettingsFromUI()
        MyBase.GetSettingsFromUI()
        If m_Grid Is Nothing Then Return
        m_iFixedRows = m_Grid.Rows.Fixed
        ReDim m_sColNames(m_Grid.Cols.Count - 1)
        ReDim m_iColWidths(m_Grid.Cols.Count - 1)
        For i As Integer = 0 To m_Grid.Cols.Count - 1
            m_sColNames(i) = m_Grid.Cols(i).Name
            m_iColWidths(i) = m_Grid.Cols(i).Width
        Next
        If Not m_Grid.Styles.Fixed.ForeColor.IsEmpty Then m_Header.ForeColor = m_Grid.Styles.Fixed.ForeColor
    End Sub

    ''' <summary>Writes the grid's layout into the user's settings file, keeping the other entries.</summary>
    Public Overrides Function WriteSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.WriteSettings(sSettingsFileName)
        Try
            If m_Grid Is Nothing OrElse m_sGridName = "" Then Return False
            GetSettingsFromUI()
            Dim entry As New ArrayList()
            entry.Add(m_sGridName)
            entry.Add(UserId)
            entry.Add(m_iFixedRows)
            entry.Add(m_sColNames)
            entry.Add(m_iColWidths)
            entry.Add(m_Header.ForeColor.ToArgb())
            Dim sFileName As String = If(sSettingsFileName = "", GetSettingsFileName(), sSettingsFileName)
            Dim ar As ArrayList = If(File.Exists(sFileName), ReadBinaryFile(sFileName), Nothing)
            If ar Is Nothing OrElse ar.Count = 0 OrElse Not TypeOf ar(0) Is Hashtable Then
                ar = New ArrayList()
                ar.Add(New Hashtable())
                If sFileName.Contains("\") Then Directory.CreateDirectory(sFileName.Substring(0, sFileName.LastIndexOf("\")))
            End If
            CType(ar(0), Hashtable)(cKEYPREFIX & m_sGridName) = entry
            Dim fio As New clsFileIO()
            fio.Serialize2File(ar, sFileName)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>Drops this grid's saved layout; True when there was one.</summary>
    Public Overrides Function RemoveSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.RemoveSettings(sSettingsFileName)
        Try
            Dim sFileName As String = If(sSettingsFileName = "", GetSettingsFileName(), sSettingsFileName)
            Dim ar As ArrayList = If(File.Exists(sFileName), ReadBinaryFile(sFileName), Nothing)
            If ar IsNot Nothing AndAlso ar.Count > 0 AndAlso TypeOf ar(0) Is Hashtable AndAlso CType(ar(0), Hashtable).Contains(cKEYPREFIX & m_sGridName) Then
                CType(ar(0), Hashtable).Remove(cKEYPREFIX & m_sGridName)
                Dim fio As New clsFileIO()
                fio.Serialize2File(ar, sFileName)
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fills the totals row: the row whose cell in column iLabelCol reads "Totals", or else the
    ''' last fixed row when there are two or more (then labelled "Totals"). Each other column gets
    ''' the sum of the numbers in the rows below it; a column without numbers is left blank.
    ''' </summary>
    Public Sub UpdateTotals(ByVal iLabelCol As Integer)
        Try
            If m_Grid Is Nothing Then Return
            Dim iTotalsRow As Integer = -1
            For r As Integer = 0 To m_Grid.Rows.Count - 1
                If Convert.ToString(m_Grid.Rows(r)(iLabelCol)).Trim() = "Totals" Then
                    iTotalsRow = r
                    Exit For
                End If
            Next
            If iTotalsRow < 0 AndAlso m_Grid.Rows.Fixed >= 2 AndAlso m_Grid.Rows.Count >= m_Grid.Rows.Fixed Then
                iTotalsRow = m_Grid.Rows.Fixed - 1
                m_Grid.Rows(iTotalsRow)(iLabelCol) = "Totals"
            End If
            If iTotalsRow < 0 Then Return
            For c As Integer = 0 To m_Grid.Cols.Count - 1
                If c = iLabelCol Then Continue For
                Dim dSum As Double = 0
                Dim bAny As Boolean = False
                For r As Integer = iTotalsRow + 1 To m_Grid.Rows.Count - 1
                    Dim v As Object = m_Grid.Rows(r)(c)
                    If IsNumber(v) Then
                        dSum += Convert.ToDouble(v)
                        bAny = True
                    End If
                Next
                m_Grid.Rows(iTotalsRow)(c) = If(bAny, CObj(dSum), Nothing)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Shared Function IsNumber(ByVal v As Object) As Boolean
        If v Is Nothing Then Return False
        Select Case Type.GetTypeCode(v.GetType())
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return Not TypeOf v Is [Enum]
        End Select
        Return False
    End Function
End Class
