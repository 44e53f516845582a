Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports ClassLibrary

''' <summary>
''' class for persistent application level and user level form settings.
''' Setting are serialized into a binary file, one file per user id.
''' </summary>
''' <remarks></remarks>
Partial Public Class clsFormSettings
    Inherits GridSettings.clsSettings

    ''' <summary>
    ''' Positions inside each form's saved ArrayList; they must match the order of the Add calls in
    ''' WriteSettings.
    ''' </summary>
    Public Const cFORMNAME As Integer = 0 'index for form name
    Public Const cUSERNAME As Integer = 1
    Public Const cLTWH As Integer = 2
    Public Const cWS As Integer = 3

    Private m_sFormName As String
    Private m_LTWH As Rectangle
    Private m_WS As System.Windows.Forms.FormWindowState

    Private m_bFromCode As Boolean
    Private m_bSizeIsEmpty As Boolean = True

    ''' <summary>
    ''' the name of the form, passed in the constructor.
    ''' this name must be unique.
    ''' in order for the settings passed to overwrite the current settings 
    ''' then the form name must be the same when a user is admin.
    ''' </summary>
    ''' <value></value>
    ''' <returns>the form name</returns>
    ''' <remarks></remarks>
    Public Property FormName() As String
        Get
            Return m_sFormName
        End Get
        Set(ByVal value As String)
            m_sFormName = value
        End Set
    End Property
    ''' <summary>
    ''' the forms bound rectangle, location and size
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LTWH() As Rectangle
        Get
            Return m_LTWH
        End Get
        Set(ByVal value As Rectangle)
            m_LTWH = value
            ' Only this setter updates the flag; setting Size, Width or Height does not, so a size
            ' given that way is still overwritten by ReadSettings.
            m_bSizeIsEmpty = value.Size.IsEmpty
        End Set
    End Property
    ''' <summary>
    ''' the location of the form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Location() As Point
        Get
            Dim tempLocation As New Point(m_LTWH.X, m_LTWH.Y)
            Return tempLocation
        End Get
        Set(ByVal Value As Point)
            m_LTWH.Location = Value
        End Set
    End Property
    ''' <summary>
    ''' the size of the form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Size() As Size
        Get
            Dim tempSize As New Size(m_LTWH.Width, m_LTWH.Height)
            Return tempSize
        End Get
        Set(ByVal Value As Size)
            m_LTWH.Size = Value
        End Set
    End Property
    ''' <summary>
    ''' get or set the left part of the form 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Left() As Integer
        Get
            Return m_LTWH.X
        End Get
        Set(ByVal Value As Integer)
            m_LTWH.X = Value
        End Set
    End Property
    ''' <summary>
    ''' get or set the top part of the form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Top() As Integer
        Get
            Return m_LTWH.Y
        End Get
        Set(ByVal Value As Integer)
            m_LTWH.Y = Value
        End Set
    End Property

    ''' <summary>
    ''' get or set the width of the form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Width() As Integer
        Get
            Return m_LTWH.Width
        End Get
        Set(ByVal Value As Integer)
            m_LTWH.Width = Value
        End Set
    End Property
    ''' <summary>
    ''' the height of the form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Height() As Integer
        Get
            Return m_LTWH.Height
        End Get
        Set(ByVal Value As Integer)
            m_LTWH.Height = Value
        End Set
    End Property
    ''' <summary>
    ''' get or set window state of form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            Return m_WS
        End Get
        Set(ByVal Value As System.Windows.Forms.FormWindowState)
            m_WS = Value
        End Set
    End Property

    ''' <summary>
    ''' caputure events
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            MyBase.OnResize(sender, e)
            ' The size is recorded only in the Normal state, so a maximized or minimized size is
            ' never stored as the window bounds.
            If ParentForm.WindowState = FormWindowState.Normal Then
                Me.Size = ParentForm.Size
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' capture events
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnMove(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If m_bFromCode Then
                m_bFromCode = False
            Else
                MyBase.OnMove(sender, e)
                If ParentForm.WindowState = FormWindowState.Normal Then
                    Me.Location = ParentForm.Location
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Public Overrides Sub OnPaint(sender As Object, e As PaintEventArgs)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' public function, read setting for current form 
    ''' </summary>
    ''' <param name="sSettingsFileName">if blank then default settingsfile will be used</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.ReadSettings(sSettingsFileName)
        Dim sFileName As String
        Dim ar As ArrayList
        Dim ht As Hashtable
        Dim arrList As ArrayList

        Try
            sFileName = sSettingsFileName
            If sFileName = "" Then sFileName = GetSettingsFileName()
            If File.Exists(sFileName) Then
                ar = ReadBinaryFile(sFileName)
                If Not ar Is Nothing Then
                    ' Element 0 of the file's list is a Hashtable keyed by form name, and each
                    ' value is an ArrayList indexed by the c constants.
                    ht = ar(0)
                    ' Hashtable.Contains throws on a Nothing key, so the name is checked first.
                    If (Not m_sFormName Is Nothing) AndAlso ht.Contains(m_sFormName) Then
                        arrList = ht(m_sFormName)
                        m_bFromCode = True
                        ' Saved bounds are loaded only when no non-empty rectangle was assigned
                        ' through LTWH; the window state is always taken from the file.
                        If m_bSizeIsEmpty Then m_LTWH = arrList(cLTWH)
                        m_WS = arrList(cWS)
                        HasData = True
                        m_bFromCode = False
                        Return True
                    End If
                End If
            End If
            ' Reached when the file is missing, cannot be read, or has no entry for this form.
            HasData = False
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' public function, write setting for current form
    ''' </summary>
    ''' <param name="sSettingsFileName">if blank then default settingsfile will be used</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteSettings(Optional sSettingsFileName As String = "") As Boolean
        MyBase.WriteSettings(sSettingsFileName)
        Try
            Dim arrSettingsList As New ArrayList() 'list of settings
            GetSettingsFromUI()
            '---gather all the data---
            Dim arrInstanceData As New ArrayList()
            arrInstanceData.Add(m_sFormName)
            ' Stored with the entry, but ReadSettings reads only cLTWH and cWS back.
            arrInstanceData.Add(UserId)
            arrInstanceData.Add(m_LTWH)
            arrInstanceData.Add(m_WS)
            Dim sFileName As String
            sFileName = sSettingsFileName
            If sFileName = "" Then sFileName = GetSettingsFileName()
            If File.Exists(sFileName) Then 'if file exists
                arrSettingsList = ReadBinaryFile(sFileName)
                If Not arrSettingsList Is Nothing Then 'if read ok
                    Dim ht As Hashtable = arrSettingsList(0)
                    ' Only this form's entry is replaced or added; entries of other forms in the
                    ' same file are kept.
                    If ht.Contains(m_sFormName) Then 'if file contains key
                        ht(m_sFormName) = arrInstanceData
                    Else
                        ht.Add(m_sFormName, arrInstanceData)
                    End If
                    arrSettingsList(0) = ht
                Else
                    arrSettingsList = New ArrayList()
                    Dim htTemp As New Hashtable()
                    htTemp.Add(m_sFormName, arrInstanceData)
                    arrSettingsList.Add(htTemp)
                End If
            Else
                'first check if the directory exists, create it if it doesn't
                Dim myDirectory As String
                myDirectory = sFileName.Substring(0, sFileName.LastIndexOf("\"))
                If Not Directory.Exists(myDirectory) Then
                    Directory.CreateDirectory(myDirectory)
                End If
                Dim ht As New Hashtable()
                ht.Add(m_sFormName, arrInstanceData)
                arrSettingsList.Add(ht)
            End If
            Dim fio As New clsFileIO()
            ' The whole list is written back, including the other forms' entries.
            fio.Serialize2File(arrSettingsList, sFileName)
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' public function, delete settings
    ''' </summary>
    ''' <param name="sSettingsFileName">name of binary file, if empty then default is used</param>
    ''' <returns>true if setings were deleted</returns>
    ''' <remarks></remarks>
    Public Overrides Function RemoveSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.RemoveSettings(sSettingsFileName)
        Dim sFileName As String
        Dim ar As ArrayList
        Dim ht As Hashtable
        Try
            sFileName = sSettingsFileName
            If sFileName = "" Then sFileName = GetSettingsFileName()
            If File.Exists(sFileName) Then
                ar = ReadBinaryFile(sFileName)
                If Not ar Is Nothing Then
                    ht = ar(0)
                    ' The file is rewritten only when an entry was removed, and True is returned
                    ' only then.
                    If ht.Contains(m_sFormName) Then
                        ht.Remove(m_sFormName)
                        Dim fio As New clsFileIO()
                        fio.Serialize2File(ar, sFileName)
                        Return True
                    End If
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try

    End Function

    ''' <summary>
    ''' public sub, apply settings to current form
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ApplySettings()
        MyBase.ApplySettings()
        Try
            ' Set before the window is changed so that OnMove skips the next move event and clears
            ' the flag.
            m_bFromCode = True
            ParentForm.WindowState = m_WS
            ' Location and size are applied only in the Normal state, so a maximized or minimized
            ' window keeps its own restore bounds.
            If ParentForm.WindowState = FormWindowState.Normal Then
                ParentForm.Location = New Point(m_LTWH.X, m_LTWH.Y)
                ParentForm.Size = New Size(m_LTWH.Width, m_LTWH.Height)
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub
End Class
