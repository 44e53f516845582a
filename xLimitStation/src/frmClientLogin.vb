' Runs the client's login screen: it restores saved defaults from a config file, collects the
' credentials and the LAN or Internet choice, fills the shared gblVar state, and connects to the
' server through g_objclient. A click on Login first checks whether the connection type changed,
' then calls SetGlobalVariables, then ConnectServer, which either opens a new connection or, if
' one is already open, requests the login at once. Server replies come in through the public
' methods, which marshal onto the UI thread with Invoke. On success, OnLoginSuccess either starts
' a version download or hands control to g_objMDIMain and closes the form, which saves the
' defaults again.
Imports ClassLibrary

Partial Public Class frmClientLogin
    ''' <summary>
    ''' These delegates let the public callbacks call themselves again through Invoke when a non-UI
    ''' thread calls them.
    ''' </summary>
    Private Delegate Sub dgOnLoginResponse(ByVal stLoginResponse As LimitStructure.mdlStructureServer.LoginResponse)
    Private Delegate Sub dgOnLoginSuccess(ByVal stLoginResp As LimitStructure.mdlStructureServer.LoginResponse)
    Private Delegate Sub dg_ServerNotAvailable()

    'Constants for saving user settings with system
    Private Const cFROMCONFIG As String = "FROMCONFIG"
    Private Const cLOGINID As String = "LoginID"
    Private Const cISLANCHECKED As String = "LAN"
    Private Const cISINTERNETCHECKED As String = "Internet"
    Private Const cISVSATCHECKED As String = "VSAT"
    Private Const cISPROXYCHECKED As String = "Proxy"
    Private Const cPROXYIP As String = "ProxyIP"
    'NOTE CAREFULLY: before you modify your definations, pls do update DB + Server code first
    'look at server key for ConvertToPrefference()
    'Constants for saving user settings with server
    Private Const cLANIP As String = "IP"
    Private Const cINTERNETIP As String = "PIP"
    Private Const cPORT As String = "PORT"
    Private Const cConnectionType = "CONNECTIONTYPE"
    Private Const cAmtDivideFactor = "AMTDIVIDEFACTOR"

    ''' <summary>
    ''' One persisted store serves both purposes: RestoreDefData and SaveDefData read and write the
    ''' user settings, and SetGlobalVariables reads the server address and port from it.
    ''' </summary>
    Private objPVLogin As New ClassLibrary.clsPersistValues("ServerConfLimit.cfg")

    ''' <summary>
    ''' This is true only while the mouse is over Close. It lets xtbValidating undo a cancelled
    ''' validation so that clicking Close still works when a field holds invalid data.
    ''' </summary>
    Private bSkipValidation As Boolean = False

    Private Const MF_BYPOSITION As Integer = 1024
    Private Const MF_REMOVE As Integer = 4096
    Private Const WM_CLOSE As Integer = 16

    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' WM_CLOSE is the standard window-close message. Turning off validation on the focused
            ' control stops its Validating handler from cancelling the close, for example when the
            ' title bar close button is used.
            If m.Msg = WM_CLOSE Then
                Me.ActiveControl.CausesValidation = False
            End If
            MyBase.WndProc(m)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            'to prevent Escape key from being processed
            If keyData = Keys.Escape Then
                ' Escape closes the form the same way the Close button does. Returning True marks
                ' the key as handled, so the base class never processes it.
                Me.ActiveControl.CausesValidation = False

                Call btnClose_Click(Me, New System.EventArgs())
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    Private Sub btnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseEnter
        Try
            bSkipValidation = True
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
        Try
            bSkipValidation = False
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

    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try

            'when connection type is same it will not disconnect client connection, hence making connection before storing new value
            Me.Cursor = Cursors.WaitCursor
            ' This must be computed before SetGlobalVariables overwrites gblVar.ConnType. For
            ' example, if the last connection was LAN and Internet is now selected, the result is
            ' True, so ConnectServer drops the old link and connects again.
            Dim bForceReConnect As Boolean = Not (gblVar.ConnType = GetConnType)

            Call SetGlobalVariables()
            gblVar.PreLoginConnect = False

            Call ConnectServer(bForceReConnect) 'pass force reconnect as parameter


            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Unable to Login")
            Call ErrorLog(ex)
        End Try
        ' This runs on success and on failure alike, so focus always returns to the password box.
        xtbPassword.Focus()
    End Sub

    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The settings are saved on every close, including the close after a successful login.
            Call SaveDefData()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Call RestoreDefData()

            ' When a login ID was restored, it is marked valid up front and the cursor starts in
            ' the password box.
            If xtbLogin.Text = "" Then
                xtbLogin.Select()
            Else
                xtbLogin.ValidData = True
                xtbPassword.Select()
            End If
            xtbPassword.CaseType = xtb.xtb.eCaseType.Content
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbLogin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
              Handles xtbLogin.TextChanged, xtbPassword.TextChanged
        Try
            ' Password changes also fire xtbPassword_TextChanged. Both handlers set
            ' btnLogin.Enabled, so whichever runs last decides the state.
            btnLogin.Enabled = If(xtbLogin.Text = "" OrElse xtbPassword.Text = "", False, True)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbPassword.TextChanged
        Try
            ' Unlike the handler above, this one requires ValidData on the login box and a checked
            ' connection option.
            btnLogin.Enabled = If(xtbLogin.ValidData AndAlso xtbPassword.Text.Length > 0 AndAlso (optLAN.Checked OrElse optInternet.Checked), True, False)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xtbLogin.Validating, xtbPassword.Validating
        Try
            ' The cancel is undone only while the mouse is over Close. In every other case
            ' validation stands and the Login button state is recalculated.
            If bSkipValidation AndAlso e.Cancel = True Then
                e.Cancel = False
                Call btnClose_Click(Me, New System.EventArgs())
            Else
                Call EnableLoginButton()
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

#Region "Private Methods-Non-UI"

    ''' <summary>
    ''' If neither option is checked, or an exception is logged, the function returns the enum's
    ''' default value. RestoreDefData makes sure one option is checked at load.
    ''' </summary>
    Private Function GetConnType() As LimitStructure.mdlStructureServer.eConnType
        Try
            If optLAN.Checked Then
                Return LimitStructure.mdlStructureServer.eConnType.LAN
            ElseIf optInternet.Checked Then
                Return LimitStructure.mdlStructureServer.eConnType.INTERNET
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    Private Sub SetGlobalVariables()
        Try
            ' Trailing spaces are trimmed from both the user ID and the password before they are
            ' stored globally.
            gblVar.UserID = xtbLogin.Text.Trim
            gblVar.Password = xtbPassword.Text.Trim

            'GET MACHID
            Dim objMachid As New ClassLibrary.clsMachineID
            'localIP
            If gblVar.LocalIP = "" Then gblVar.LocalIP = mdlCommon.GetLocalIP

            'TAKE FROM SERVER CONFIG
            gblVar.ServerPublicIP = GetIP(objPVLogin.ReadValue(cINTERNETIP))
            ' Host names from the config file are resolved again on every login through GetIP. An
            ' address that cannot be resolved becomes an empty string.
            gblVar.ServerLocalIP = GetIP(objPVLogin.ReadValue(cLANIP))
            gblVar.ConnType = GetConnType()

            ' Whatever was assigned to gblVar.LocalIP above, the value kept is the client object's
            ' LocalIP.
            gblVar.LocalIP = g_objclient.LocalIP
            ' The disk serial is fetched once and reused on later login attempts.
            If gblVar.HDDSrNo = "" OrElse gblVar.HDDSrNo Is Nothing Then gblVar.HDDSrNo = objMachid.GetHDDSrNo
            gblVar.MACAddress = objMachid.GetMACAddress
            gblVar.VersionNo = My.Application.Info.Version.ToString

            'Loading last login
            gblVar.LastLoginDt = getLastLoginDt(gblVar.UserID)
            ' The port is kept as the string stored in the config file. After this, the method
            ' busy-waits with no sleep until gblVar.ObtainingMachID turns False, which blocks the
            ' UI thread until then.
            gblVar.Port = objPVLogin.ReadValue(cPORT)

            'wait until the machine id has been obtained
            Do While gblVar.ObtainingMachID
            Loop
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The selected option decides which resolved server address is used. LAN is used whenever
    ''' Internet is not checked.
    ''' </summary>
    Private Function GetServerIP() As String
        If optInternet.Checked Then Return gblVar.ServerPublicIP
        Return gblVar.ServerLocalIP
    End Function

    Private Function ConnectServer(Optional ByVal bForceReconnect As Boolean = False) As Boolean
        Try
            ' With an open connection and no forced reconnect, the login request goes out right
            ' away. Otherwise a new connection is opened first.
            If Not g_objclient.IsConnected OrElse bForceReconnect Then
                If bForceReconnect Then
                    ' Disconnecting first makes the following Connect use the address for the
                    ' newly selected connection type.
                    g_objclient.Disconnect("Unknown Reason")
                End If

                g_objclient.PerformDnld = False

                ' A failed Connect only shows a message. The form stays as it is so the user can
                ' try again.
                If Not g_objclient.Connect(GetServerIP, gblVar.Port, True, False, True, True) Then
                    MsgBox("Failed to connect to Limit Server")
                End If
            Else
                RequestLogin()
            End If

        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    Private Sub AssignGlobalVars(ByVal stLoginResp As LimitStructure.mdlStructureServer.LoginResponse)
        Try
            ' The global stopwatch restarts at each successful login.
            g_StopWatch = Stopwatch.StartNew
            gblVar.AppLoginStatus = True
            gblVar.Password = xtbPassword.Text.Trim
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

#Region "Persist Values"

    Private Sub RestoreDefData()
        Try
            With objPVLogin
                xtbLogin.Text = .ReadValue(cLOGINID)
                optLAN.Checked = GetBooleanValue(.ReadValue(cISLANCHECKED))
                optInternet.Checked = GetBooleanValue(.ReadValue(cISINTERNETCHECKED))
                ' If neither stored flag reads as checked, for example when the config file is new
                ' or empty, Internet becomes the default.
                If optLAN.Checked = False And optInternet.Checked = False Then optInternet.Checked = True
            End With
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The function returns True only when the write and save both finish. After an exception it
    ''' returns False, the Boolean default.
    ''' </summary>
    Private Function SaveDefData() As Boolean
        Try
            With objPVLogin
                .WriteValue(cLOGINID, xtbLogin.Text)
                .WriteValue(cISLANCHECKED, optLAN.Checked.ToString)
                .WriteValue(cISINTERNETCHECKED, optInternet.Checked.ToString)
                .SaveToFile(False)
                Return True
            End With
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function
    Private Sub EnableLoginButton()
        Try
            ' This version requires both text boxes to report ValidData, not just non-empty text.
            btnLogin.Enabled = If(xtbLogin.ValidData AndAlso xtbPassword.ValidData AndAlso (optLAN.Checked OrElse optInternet.Checked), True, False)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
#End Region

    Private Sub ChangeControlsState(ByVal bControlState As Boolean)
        Try
            btnLogin.Enabled = bControlState
            btnClose.Enabled = bControlState
            xtbLogin.Enabled = bControlState
            xtbPassword.Enabled = bControlState
            ' Whatever bControlState is, the two connection options are always left enabled. Only
            ' the buttons and text boxes follow the argument.
            optInternet.Enabled = True
            optLAN.Enabled = True
            If bControlState Then Me.Cursor = Cursors.Default Else Me.Cursor = Cursors.WaitCursor
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Function GetIP(ByVal domain As String) As String
        Try

            Dim bIsIP As Boolean
            Dim ip As System.Net.IPAddress = Nothing
            bIsIP = System.Net.IPAddress.TryParse(domain, ip)
            If Not bIsIP Then
                'If Host Name is given
                Dim ipHostInfo As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(domain)
                Dim ipAddress As System.Net.IPAddress() = ipHostInfo.AddressList
                Return ipAddress(0).ToString
            Else
                Return domain
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            Return ""
        End Try
    End Function


#Region "Login Date file create"
    ''' <summary>
    ''' This reads "&lt;StartupPath&gt;\&lt;sClientCode&gt;.bin" as an integer. It returns 0, the
    ''' Integer default, when the file is missing or reading fails.
    ''' </summary>
    Private Function getLastLoginDt(ByVal sClientCode As String) As Integer
        Try
            Dim sPath As String = System.Windows.Forms.Application.StartupPath & _
                                  "\" & sClientCode & ".bin"
            If System.IO.File.Exists(sPath) Then
                Return Conv2Int(System.IO.File.ReadAllText(sPath))
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' This writes the file that getLastLoginDt reads, storing D2N(Now) as text for this user.
    ''' </summary>
    Private Sub SaveLastLoginDt(ByVal sClientCode As String)
        Try
            Dim objFile As New ClassLibrary.clsFileIO
            objFile.WriteToFile(System.Windows.Forms.Application.StartupPath & _
                                  "\" & sClientCode & ".bin", _
                                  CStr(D2N(Now)), True)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
#End Region


#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The server side can call this from a worker thread. Invoke runs it again on the UI thread,
    ''' where it reports the failure and re-enables Login.
    ''' </summary>
    Public Sub ServerNotAvailable()
        Try
            If InvokeRequired Then
                Dim d As New dg_ServerNotAvailable(AddressOf ServerNotAvailable)
                Invoke(d, New Object() {})
            Else
                MsgBox("Server is not ready")
                btnLogin.Enabled = True
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Public Sub OnLoginResponse(ByVal stLoginResponse As LimitStructure.mdlStructureServer.LoginResponse)
        Try
            If InvokeRequired Then
                Dim d As New dgOnLoginResponse(AddressOf OnLoginResponse)
                ' Invoke blocks the calling thread until the UI thread has handled the response.
                Invoke(d, New Object() {stLoginResponse})
            Else
                If stLoginResponse.Success Then

                    OnLoginSuccess(stLoginResponse)
                    ' The MDI main form gets the response as well, after OnLoginSuccess has
                    ' finished its work.
                    g_objMDIMain.OnLoginResponse(stLoginResponse)

                Else
                    'Tasks after login failed
                    MsgBox(stLoginResponse.Message, MsgBoxStyle.Exclamation, "Login failed")
                    ' After a failed login, the controls are enabled again and the cursor returns
                    ' to normal.
                    ChangeControlsState(True)
                    xtbLogin.Focus()
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub OnLoginSuccess(ByVal stLoginResp As LimitStructure.mdlStructureServer.LoginResponse)
        Try
            If InvokeRequired Then
                Dim d As New dgOnLoginSuccess(AddressOf OnLoginSuccess)
                Invoke(d, New Object() {stLoginResp})
            Else
                Call AssignGlobalVars(stLoginResp)

                ' When IsHoLogin equals 1, "HO" becomes the user ID used for RT. In every other
                ' case the user's own trimmed ID is used.
                If stLoginResp.IsHoLogin = 1 Then
                    gblVar.UserIDForRT = "HO"
                Else
                    gblVar.UserIDForRT = gblVar.UserID.Trim
                End If

                ' The login date is saved before the version check, so it is recorded even if the
                ' application then ends.
                SaveLastLoginDt(gblVar.UserID)
                If stLoginResp.NewVersion = True Then
                    If MsgBox("New version released." & _
                      "Do you want to download new version.", _
                         MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' An existing download form is reused unless it was never created or has
                        ' been disposed.
                        If IsNothing(g_objfrmDownLoad) OrElse g_objfrmDownLoad.IsDisposed Then g_objfrmDownLoad = New frmDownLoad
                        g_objfrmDownLoad.Show()
                        ' The version request is sent with an empty payload. The login form stays
                        ' open while the download runs.
                        If Not SendData2Server(New Byte() {}, LimitStructure.mdlStructureServer.MessageCodes.ClientVersionReq) Then
                            MsgBox("Failed to send request to server")
                        End If
                    Else
                        ' Declining the update shows this message and then ends the whole process
                        ' at once through End.
                        MsgBox("Cannot Continue with old version.application with close now")
                        End
                    End If
                Else
                    g_objMDIMain.OnLoginSuccess(stLoginResp)
                    ' Closing the form here triggers FormClosing, which saves the current login
                    ' defaults.
                    Me.Close()
                End If

            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region
End Class
