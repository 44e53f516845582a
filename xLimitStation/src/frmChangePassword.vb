Imports ClassLibrary
Imports LimitStructure

Public Class frmChangePassword
    ' Password license related members
    Dim m_iMinCharLength As Integer = 8, m_iMaxCharLength As Integer = 12
    Dim m_iNoOfDigit As Integer = 1, m_iNoOfAlpha As Integer = 1
    Dim m_bSpaceAllowed As Boolean = False, m_bSpecialCharAllowed As Boolean = False
    Dim m_bSpecialCharAtStarting As Boolean = False

    ''' <summary>
    ''' Backing value for Title, kept apart from Text so UpdateTitlePopulateDone can put the caption
    ''' back to the last title that was set.
    ''' </summary>
    Private m_sTitle As String
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal value As String)
            m_sTitle = value

            ' Set text with given value
            Text = value
        End Set
    End Property

    ''' <summary>
    ''' Closing by any route runs the FormClosing handler, which re-enables the change-password menu
    ''' item.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Nothing is sent unless IsPasswordValid passes. The form stays open after sending, and the
    ''' server's reply arrives later through OnResponse or ShowErrMsg.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Try
            ' Both passwords are trimmed and then MD5-hashed before they are sent, so the same
            ' trimmed text IsPasswordValid checked is what gets hashed.
            If IsPasswordValid() = True Then
                ' Send Request To the server
                mdlRequests.SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(New LimitStructure.mdlStructureServer.ChangePasswordRequest With {.LoginID = mdlCommon.gblVar.UserID.Trim(), .OldPassword = ClassLibrary.mdlCommon.GetMD5Hash(xtbOldPwd.Text.Trim()), .NewPassword = ClassLibrary.mdlCommon.GetMD5Hash(xtbNewPwd.Text.Trim())}), LimitStructure.mdlStructureServer.MessageCodes.PwdChangeRequest)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    Private Sub frmChangePassword_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Runs on every close, whether from Cancel, Escape or the window's own close box, so
            ' the menu item on the main MDI form is enabled again each time.
            mdlCommon.g_objMDIMain.mnuChangePassword.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    Private Sub frmChangePassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then Me.Close()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    Private Sub frmChangePassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The hint text is built from the same fields IsPasswordValid uses, so it matches the
            ' rules, for example "between 8 to 12 characters long".
            Label11.Text = "● is between " & m_iMinCharLength & " to " & m_iMaxCharLength & " characters long"
            ' Capping MaxLength at the maximum means over-long input is stopped while typing. The
            ' length check in IsPasswordValid still covers the minimum.
            Me.xtbOldPwd.MaxLength = m_iMaxCharLength
            Me.xtbNewPwd.MaxLength = m_iMaxCharLength
            Me.xtbConfirmPwd.MaxLength = m_iMaxCharLength
            ' All three boxes use the same case setting, so the old, new and confirm values are
            ' compared in the same case.
            Me.xtbOldPwd.CaseType = xtb.xtb.eCaseType.Lower
            Me.xtbNewPwd.CaseType = xtb.xtb.eCaseType.Lower
            Me.xtbConfirmPwd.CaseType = xtb.xtb.eCaseType.Lower
            Me.xtbOldPwd.Focus()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, showing one message and returning
    ''' False: empty fields, mismatch, length, same as old, then character makeup. Any exception is
    ''' logged and also counts as invalid.
    ''' </summary>
    Private Function IsPasswordValid() As Boolean
        Dim iDigitCount As Integer = 0, iAlphaCount As Integer = 0
        Dim iSpaceCount As Integer = 0, iSpecialCharCount As Integer = 0
        Dim bSplCharAtStarting As Boolean = False

        Try
            Dim sOldPassword As String = Trim(xtbOldPwd.Text)
            Dim sNewPassword As String = Trim(xtbNewPwd.Text)
            Dim sConfirmPassword As String = Trim(xtbConfirmPwd.Text)

            If sOldPassword = "" Then
                MsgBox("Old password cannot be blank", MsgBoxStyle.Information, "Message")
                xtbOldPwd.Focus()
                Return False
            End If

            If sNewPassword = "" Then
                MsgBox("New password cannot be blank", MsgBoxStyle.Information, "Message")
                xtbNewPwd.Focus()
                Return False
            End If

            If sConfirmPassword = "" Then
                MsgBox("Confirm password cannot be blank", MsgBoxStyle.Information, "Message")
                xtbConfirmPwd.Focus()
                Return False
            End If

            ' This check does not move focus; only the empty-field checks focus a box.
            If sNewPassword <> sConfirmPassword Then
                MsgBox("New password and confirm password should be same", MsgBoxStyle.Information, "Message")
                Return False
            End If

            ' Length is measured after trimming. With the defaults, "abc1234" (7) and
            ' "abcd12345678x" (13) both fail, and "abcd1234" (8) passes.
            If (sNewPassword.Length < m_iMinCharLength) Or (sNewPassword.Length > m_iMaxCharLength) Then
                MsgBox("Password should be minimum " & m_iMinCharLength & " and maximum " & m_iMaxCharLength & " character long", MsgBoxStyle.Information, "Message")
                Return False
            End If

            ' Compared as trimmed text, before hashing.
            If sNewPassword = sOldPassword Then
                MsgBox("Your new password and old password cannot be the same", MsgBoxStyle.Exclamation, "Message")
                Return False
            End If

            ' Each character goes into exactly one bucket: digit, letter (A-Z or a-z), a character
            ' that trims to empty, or everything else as special.
            For i As Integer = 0 To sNewPassword.Length - 1
                If IsNumeric(sNewPassword.Substring(i, 1)) = True Then
                    iDigitCount += 1
                ElseIf sNewPassword.Substring(i, 1) >= "A" And sNewPassword.Substring(i, 1) <= "Z" Then
                    iAlphaCount += 1
                ElseIf sNewPassword.Substring(i, 1) >= "a" And sNewPassword.Substring(i, 1) <= "z" Then
                    iAlphaCount += 1
                ElseIf Trim(sNewPassword.Substring(i, 1)) = "" Then
                    iSpaceCount += 1
                Else
                    iSpecialCharCount += 1
                    ' Only a special character at index 0 sets the flag. For example, "#abc1234"
                    ' sets it, while "abc#1234" only adds to the special count.
                    If bSplCharAtStarting = False And i = 0 Then bSplCharAtStarting = True
                End If

            Next

            ' With the defaults of one digit and one letter, "abcdefgh" fails because it has no
            ' digit, and "abc12345" passes with 5 digits and 3 letters.
            If iDigitCount < m_iNoOfDigit Or iAlphaCount < m_iNoOfAlpha Then
                MsgBox("Password should have at least " & m_iNoOfDigit & " digit and " & m_iNoOfAlpha & " character", MsgBoxStyle.Exclamation, "Message")
                Return False
            End If

            If iSpaceCount > 0 And m_bSpaceAllowed = False Then
                MsgBox("Spaces are not allowed", MsgBoxStyle.Exclamation, "Message")
                Return False
            End If

            ' The special-character count is gathered but only the leading-position flag is
            ' checked, so a special character later in the password passes here.
            If bSplCharAtStarting = True And m_bSpecialCharAtStarting = False Then
                MsgBox("First character should not be special character", MsgBoxStyle.Exclamation, "Message")
                Return False
            End If

            ' Quote characters are rejected explicitly, even though the earlier checks have
            ' already passed.
            If sNewPassword.IndexOf("'") >= 0 Then
                MsgBox("Special character (') is not allowed")
                Return False
            End If

            If sNewPassword.IndexOf(""""c) >= 0 Then
                MsgBox("Special character (" & Chr(34) & ") is not allowed")
                Return False
            End If


            Return True

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' This function will call called when response received from server
    ''' </summary>
    ''' <param name="stRes"></param>
    ''' <remarks></remarks>
    Public Sub OnResponse(ByVal stRes As mdlStructureServer.ChangePasswordResponse)
        Try
            ' When called off the UI thread, the method re-invokes itself on the UI thread through
            ' the delegate. That second call takes the Else branch.
            If Me.InvokeRequired Then
                Dim cb As New cbOnResponse(AddressOf OnResponse)
                Me.Invoke(cb, New Object() {stRes})
            Else
                ' The server's message is shown as sent, whether or not it reports success. The
                ' three boxes are then cleared in either case.
                MsgBox(stRes.Message.Trim())

                xtbOldPwd.Clear()
                xtbNewPwd.Clear()
                xtbConfirmPwd.Clear()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ' Callback delegate
    Private Delegate Sub cbOnResponse(ByVal stRes As mdlStructureServer.ChangePasswordResponse)

    ''' <summary>
    ''' Displays an error message
    ''' </summary>
    ''' <param name="sErrMsg">Message to be displayed</param>
    ''' <remarks></remarks>
    Public Sub ShowErrMsg(ByVal sErrMsg As String)
        Try
            ' Uses the same marshalling pattern as OnResponse, with its own delegate because the
            ' parameter type differs.
            If Me.InvokeRequired Then
                Dim cb As New dg_ShowErrMsg(AddressOf ShowErrMsg)
                Me.Invoke(cb, New Object() {sErrMsg})
            Else
                ' Restores the caption before showing the message.
                UpdateTitlePopulateDone()

                ' Pass message
                MsgBox(sErrMsg.Trim())
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates title of a form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateTitlePopulateDone()
        Try
            ' Resets the caption to the value last assigned through Title. If Title was never set,
            ' Text is set to Nothing.
            Text = Title
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ' Callback delegate
    Public Delegate Sub dg_ShowErrMsg(ByVal sErrMsg As String)
End Class
