Imports System.Windows.Forms
Imports ClassLibrary

''' <summary>
''' Base of the per-user settings classes (clsFormSettings, clsGridSettings). Setting ParentForm
''' hooks the form, so a form may keep its settings object only as a local: on Load the settings
''' are read and, when found, applied; Resize, Move and Paint go to the overridable handlers; on
''' FormClosing the settings are written. Settings live in one binary file per user id.
''' </summary>
Public MustInherit Class clsSettings
    Private m_ParentForm As Form
    Private m_sUserId As String = ""
    Private m_bHasData As Boolean

    ''' <summary>The form whose events drive reading, applying and writing the settings.</summary>
    Public Property ParentForm() As Form
        Get
            Return m_ParentForm
        End Get
        Set(ByVal value As Form)
            If m_ParentForm IsNot Nothing Then HookForm(m_ParentForm, False)
            m_ParentForm = value
            If value IsNot Nothing Then HookForm(value, True)
        End Set
    End Property

    ''' <summary>The user the settings belong to; it names the settings file.</summary>
    Public Property UserId() As String
        Get
            Return m_sUserId
        End Get
        Set(ByVal value As String)
            m_sUserId = If(value, "")
        End Set
    End Property

    ''' <summary>True when the last ReadSettings found settings to apply.</summary>
    Public Property HasData() As Boolean
        Get
            Return m_bHasData
        End Get
        Set(ByVal value As Boolean)
            m_bHasData = value
        End Set
    End Property

    Protected Overridable Sub HookForm(ByVal frm As Form, ByVal bAdd As Boolean)
        If bAdd Then
            AddHandler frm.Load, AddressOf Form_Load
            AddHandler frm.Resize, AddressOf OnResize
            AddHandler frm.Move, AddressOf OnMove
            AddHandler frm.Paint, AddressOf OnPaint
            AddHandler frm.FormClosing, AddressOf Form_Closing
        Else
            RemoveHandler frm.Load, AddressOf Form_Load
            RemoveHandler frm.Resize, AddressOf OnResize
            RemoveHandler frm.Move, AddressOf OnMove
            RemoveHandler frm.Paint, AddressOf OnPaint
            RemoveHandler frm.FormClosing, AddressOf Form_Closing
        End If
    End Sub

    ''' <summary>Reads the settings and applies them when there are any.</summary>
    Protected Overridable Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ReadSettings()
            If HasData Then ApplySettings()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Try
            WriteSettings()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Overridable Sub OnResize(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Public Overridable Sub OnMove(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Public Overridable Sub OnPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
    End Sub

    Public Overridable Function ReadSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        Return False
    End Function

    Public Overridable Function WriteSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        Return False
    End Function

    Public Overridable Function RemoveSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        Return False
    End Function

    Public Overridable Sub ApplySettings()
    End Sub

    ''' <summary>Takes the current state from the screen before it is written: the form's size and place.</summary>
    Public Overridable Sub GetSettingsFromUI()
        If m_ParentForm IsNot Nothing AndAlso Not m_ParentForm.IsDisposed Then
            OnResize(m_ParentForm, EventArgs.Empty)
            OnMove(m_ParentForm, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>The user's settings file: UserSettings\&lt;UserId&gt;.dat beside the program.</summary>
    Public Function GetSettingsFileName() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c) & "\UserSettings\" & m_sUserId & ".dat"
    End Function

    ''' <summary>The list saved in sFile; Nothing when it is missing or unreadable.</summary>
    Public Function ReadBinaryFile(ByVal sFile As String) As ArrayList
        Dim ar As ArrayList = Nothing
        If New clsFileIO().ReadBinaryFile(sFile, ar) Then Return ar
        Return Nothing
    End Function
End Class
