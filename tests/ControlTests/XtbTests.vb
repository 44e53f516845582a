Imports System.ComponentModel

''' <summary>
''' Tests drive xtb.xtb through its protected On* methods from a subclass instead of real key
''' messages, then read Text, ValidData and the form's ActiveControl.
''' </summary>
Public Class XtbTests

    ' Feeds keys the way the TextBox gets them: KeyDown, then KeyPress, and the character goes in
    ' at the caret unless a handler refused it.
    Private Class TypedXtb
        Inherits xtb.xtb
        Public Sub Type(ByVal s As String)
            For Each c As Char In s
                Dim e As New KeyPressEventArgs(c)
                OnKeyPress(e)
                ' Handled set by the box's KeyPress handling means the key is refused. Otherwise
                ' SelectedText replaces the selection at the caret, as a typed key would.
                If Not e.Handled Then SelectedText = c.ToString()
            Next
        End Sub
        Public Sub PressKey(ByVal k As Keys)
            OnKeyDown(New KeyEventArgs(k))
        End Sub
        ''' <summary>
        ''' Raises Validating with a fresh CancelEventArgs and reports True unless a handler
        ''' cancelled it.
        ''' </summary>
        Public Function Validate() As Boolean
            Dim e As New CancelEventArgs
            OnValidating(e)
            Return Not e.Cancel
        End Function
    End Class

    ''' <summary>
    ''' The box is parented and the form shown so the controls have handles, which the focus test
    ''' needs.
    ''' </summary>
    Private Shared Function NewBox(ByVal frm As Form) As TypedXtb
        Dim box As New TypedXtb
        frm.Controls.Add(box)
        frm.Show()
        Return box
    End Function

    <Fact>
    Public Sub CaseTypeUpperAndLowerRewriteTypedText()
        Using frm As New Form
            Dim box As TypedXtb = NewBox(frm)
            box.CaseType = xtb.xtb.eCaseType.Upper
            ' Under Upper only letters change, and the digit 1 goes in unchanged.
            box.Type("ab1c")
            Assert.Equal("AB1C", box.Text)
            box.Text = ""
            box.CaseType = xtb.xtb.eCaseType.Lower
            box.Type("PwD9")
            Assert.Equal("pwd9", box.Text)
            box.Text = ""
            box.CaseType = xtb.xtb.eCaseType.Content
            box.Type("PwD9")
            Assert.Equal("PwD9", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NumericTypeTakesDigitsAndDecimalPlacesOnly()
        Using frm As New Form
            Dim box As TypedXtb = NewBox(frm)
            box.DataType = CType(5, xtb.xtb.eDataType)      ' as the amount boxes' designers set it
            box.DecimalPlaces = 2
            ' Traced: '-' and 'a' are refused, "12.5" is kept, the second '.' and 'x' are refused,
            ' '6' fills the second decimal place, and '7' would be a third, so it is refused.
            box.Type("-1a2.5.x67")
            Assert.Equal("12.56", box.Text)
            box.Text = ""
            box.DecimalPlaces = 0
            ' With no decimal places the '.' itself is refused, so "3.4" becomes "34".
            box.Type("3.4")
            Assert.Equal("34", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AllowSplCharsAndAllowSpacesFilterKeys()
        Using frm As New Form
            Dim box As TypedXtb = NewBox(frm)
            box.DataType = xtb.xtb.eDataType.Char
            box.AllowSplChars = False
            box.AllowSpaces = False
            ' With both flags False, '@' and the space are dropped from "a@b c".
            box.Type("a@b c")
            Assert.Equal("abc", box.Text)
            box.AllowSplChars = True
            box.Type("@")
            Assert.Equal("abc@", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RequiredEmptyBoxIsNotValidAndCancelsValidating()
        Using frm As New Form
            Dim box As TypedXtb = NewBox(frm)
            box.Required = True
            ' An empty Required box both cancels Validating and reports ValidData False, and one
            ' typed character clears both.
            Assert.False(box.Validate())
            Assert.False(box.ValidData)
            box.Type("x")
            Assert.True(box.ValidData)
            Assert.True(box.Validate())
        End Using
    End Sub

    <Fact>
    Public Sub ReturnKeyMovesToNextControlWhenTabOnReturnKey()
        Using frm As New Form
            Dim box As TypedXtb = NewBox(frm)
            Dim nextBox As New TextBox With {.Top = 40}
            frm.Controls.Add(nextBox)
            box.TabIndex = 0 : nextBox.TabIndex = 1
            box.Select()
            ' Without TabOnReturnKey, Return leaves focus where it is.
            box.PressKey(Keys.Return)
            Assert.Same(box, frm.ActiveControl)
            box.TabOnReturnKey = True
            box.PressKey(Keys.Return)
            Assert.Same(nextBox, frm.ActiveControl)
        End Using
    End Sub

End Class
