Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Data-entry TextBox used by the client's forms (xtb.xtb). Besides the TextBox it offers:
''' CaseType (Upper/xUpper and Lower rewrite the text; Normal, xNormal and Content keep it as typed),
''' key filtering (xNUMERIC takes digits, one '.' when DecimalPlaces > 0 with at most that many
''' decimals, and a leading '-' when AllowNegative; other types refuse a space unless AllowSpaces and
''' any character that is not a letter, digit or space unless AllowSplChars), ValidData (kept up to
''' date on every text change and on Validating, which is cancelled when the data is not valid),
''' Required, Editable (ReadOnly), TabOnReturnKey and focus colours.
''' The remaining designer properties (AssocCtl, DateMask, FieldName, Persist, ...) are only kept.
''' </summary>
Public Class xtb
    Inherits TextBox

    Public Enum eCaseType
        Normal = 0
        Upper = 1
        Lower = 2
        Content = 3
        xNormal = 0
        xUpper = 1
    End Enum

    Public Enum eDataType
        Text = 0
        [Char] = 1
        AlphaNumeric = 2
        xString = 4
        xNUMERIC = 5
    End Enum

    Public Enum xAlign
        Left = 0
        Right = 1
        Center = 2
    End Enum

    Private m_CaseType As eCaseType
    Private m_Valid As Boolean = True
    Private m_Editable As Boolean = True

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

#Region "Designer properties"
    ' Alignment, Appearance and BorderStyle1 are Integer: the designers assign them 0/1,
    ' HorizontalAlignment, xAlign, Appearance and TextBoxAppearanceConstant values alike.
    Public Property Alignment As Integer
    Public Property Appearance As Integer
    Public Property AllowNegative As Boolean
    Public Property AllowSpaces As Boolean = True
    Public Property AllowSplChars As Boolean = True
    Public Property AssocCtl As String = ""
    Public Property DataType As eDataType
    Public Property DateMask As String = ""
    Public Property DecimalPlaces As Short
    Public Property DefaultText As String = ""
    Public Property DisabledColor As Color
    Public Property GotFocusColor As Color
    Public Property LockedColor As Color
    Public Property LockedForeColor As Color
    Public Property LostFocusColor As Color
    Public Property MustFillColor As Color
    Public Property FieldName As String = ""
    Public Property MaintainState As Boolean
    Public Property Persist As Boolean
    Public Property SaveData As Boolean
    Public Property RangeMax As Double
    Public Property RangeMin As Double
    Public Property Required As Boolean
    Public Property TabOnReturnKey As Boolean
    Public Property ValidKeys As String = ""
    Public Property ValidKeysData As Object

    Public Property BorderStyle1 As Integer
        Get
            Return CInt(BorderStyle)
        End Get
        Set(ByVal value As Integer)
            BorderStyle = CType(value, BorderStyle)
        End Set
    End Property

    Public Property CaseType As eCaseType
        Get
            Return m_CaseType
        End Get
        Set(ByVal value As eCaseType)
            m_CaseType = value
            Dim s As String = ApplyCase(Text)
            If s <> Text Then Text = s
        End Set
    End Property

    ''' <summary>Not Editable makes the box read-only and paints it with LockedColor.</summary>
    Public Property Editable As Boolean
        Get
            Return m_Editable
        End Get
        Set(ByVal value As Boolean)
            m_Editable = value
            [ReadOnly] = Not value
            If Not value AndAlso Not LockedColor.IsEmpty Then BackColor = LockedColor
        End Set
    End Property

    ''' <summary>Whether the text satisfies Required, DataType and RangeMin/RangeMax; settable.</summary>
    Public Property ValidData As Boolean
        Get
            Return m_Valid
        End Get
        Set(ByVal value As Boolean)
            m_Valid = value
        End Set
    End Property
#End Region

    Private Function ApplyCase(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return s
        Select Case m_CaseType
            Case eCaseType.Upper : Return s.ToUpper()
            Case eCaseType.Lower : Return s.ToLower()
            Case Else : Return s
        End Select
    End Function

    Private Function CheckValid() As Boolean
        Dim s As String = Text.Trim()
        If s = "" Then Return Not Required
        If DataType = eDataType.xNUMERIC Then
            Dim d As Double
            If Not Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return False
            If RangeMax > RangeMin AndAlso (d < RangeMin OrElse d > RangeMax) Then Return False
        End If
        Return True
    End Function

    ''' <summary>True when the key may go into the box at the caret (replacing the selection).</summary>
    Private Function KeyAllowed(ByVal c As Char) As Boolean
        If Char.IsControl(c) Then Return True
        If DataType = eDataType.xNUMERIC Then
            Dim s As String = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, c.ToString())
            Dim pattern As String = If(AllowNegative, "^-?", "^") & "\d*" &
                If(DecimalPlaces > 0, "(\.\d{0," & DecimalPlaces & "})?", "") & "$"
            Return Regex.IsMatch(s, pattern)
        End If
        If c = " "c Then Return AllowSpaces
        If Not Char.IsLetterOrDigit(c) AndAlso Not Char.IsWhiteSpace(c) Then Return AllowSplChars
        Return True
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not KeyAllowed(e.KeyChar) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' The form's own KeyDown handlers see Enter first; if none handled it, it moves on.
        If TabOnReturnKey AndAlso Not e.Handled AndAlso e.KeyCode = Keys.Return AndAlso e.Modifiers = Keys.None Then
            e.Handled = True
            e.SuppressKeyPress = True
            Dim host As Control = TryCast(GetContainerControl(), Control)
            If host Is Nothing Then host = Parent
            If host IsNot Nothing Then host.SelectNextControl(Me, True, True, True, True)
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Dim s As String = ApplyCase(Text)
        If s <> Text Then
            ' Setting Text raises TextChanged again, with the converted text.
            Dim pos As Integer = SelectionStart
            Text = s
            SelectionStart = Math.Min(pos, s.Length)
            Return
        End If
        m_Valid = CheckValid()
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        m_Valid = CheckValid()
        If Not m_Valid Then e.Cancel = True
        MyBase.OnValidating(e)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        If m_Editable AndAlso Not GotFocusColor.IsEmpty Then BackColor = GotFocusColor
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        If m_Editable Then
            If Required AndAlso Text.Trim() = "" AndAlso Not MustFillColor.IsEmpty Then
                BackColor = MustFillColor
            ElseIf Not LostFocusColor.IsEmpty Then
                BackColor = LostFocusColor
            End If
        End If
        MyBase.OnLeave(e)
    End Sub

End Class
