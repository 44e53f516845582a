' Chooses the startup path when the splash form loads. If ColorDef.dat sits beside the executable,
' it takes credentials from the command line, reads server addresses from ServerConfLimit.cfg and
' opens the shared MDI client form. Otherwise it reads the same config, connects the shared client
' and asks the server for its configuration. The splash form then disposes itself, and any
' exception shows a message and ends the program.
Imports LimitStructure.mdlStructureServer
Imports ClassLibrary
Imports System.Net

Public Class frmSplashScreen
    ''' <summary>
    ''' Holds the IP, PIP and PORT keys read from ServerConfLimit.cfg in the startup folder.
    ''' </summary>
    Private objPVLogin As New clsPersistValues(Application.StartupPath.ToString + "\ServerConfLimit.cfg")
    Private Const cLANIP As String = "IP", cINTERNETIP As String = "PIP", cPORT As String = "PORT"

    Private Sub frmSplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim sCommand As String = Command()

            If IO.File.Exists(Application.StartupPath & "\ColorDef.dat") Then
                If Not (sCommand = "") Then
                    Dim sData() As String = Nothing
                    ' Needs at least four comma-separated fields: user ID, password, connection
                    ' type and menus, so "u,p,1,m" gives ConnType from "1". Fewer fields throw,
                    ' and the catch below ends the program.
                    sData = sCommand.Split(CType(",", Char))
                    gblVar.UserID = sData(0)
                    gblVar.Password = sData(1)
                    g_sHawkeyeMenus = sData(3)
                    ' A PORT value that is not numeric or lies outside 0–65535 fails the UInt16
                    ' conversion.
                    gblVar.ServerPublicIP = GetIP(objPVLogin.ReadValue(cINTERNETIP)) : gblVar.ServerLocalIP = GetIP(objPVLogin.ReadValue(cLANIP)) : gblVar.Port = CType(objPVLogin.ReadValue(cPORT), UInt16)
                    g_bRunningfromHawkeye = False
                    gblVar.ConnType = CType(sData(2), eConnType)
                End If

                SetDefGblParams()
                If IsNothing(g_objMDIMain) OrElse g_objMDIMain.IsDisposed Then g_objMDIMain = New frmMDIClient()
                g_objMDIMain.Show()
            Else
                If gblVar.LocalIP = "" Then gblVar.LocalIP = GetLocalIP()

                gblVar.ServerPublicIP = GetIP(objPVLogin.ReadValue(cINTERNETIP))
                gblVar.ServerLocalIP = GetIP(objPVLogin.ReadValue(cLANIP))
                gblVar.Port = CType(objPVLogin.ReadValue(cPORT), UInt16)

                ' Replaces the LocalIP set above with the client's own. PreLoginConnect makes
                ' ConnectServer connect even when already connected.
                gblVar.LocalIP = g_objclient.LocalIP : gblVar.PreLoginConnect = True

                Me.Cursor = Cursors.WaitCursor
                ' Forces a disconnect first unless the connection type is LAN, though Connect
                ' always uses ServerLocalIP.
                ConnectServer(Not (gblVar.ConnType = eConnType.LAN))
                Me.Cursor = Cursors.Default
            End If

            Me.Dispose()

        Catch ex As Exception
            MsgBox(ex.ToString, , Nothing)
            End
        End Try
    End Sub

    Private Function ConnectServer(Optional ByVal bForceReconnect As Boolean = False) As Boolean
        Try
            ' Only an unconnected client or a pre-login connect reaches Connect; otherwise a login
            ' is requested.
            If (g_objclient.IsConnected = False) OrElse gblVar.PreLoginConnect = True Then
                If bForceReconnect = True Then
                    g_objclient.Disconnect("Unknown Reason")
                End If

                g_objclient.PerformDnld = False

                If g_objclient.Connect(gblVar.ServerLocalIP, gblVar.Port, True, False, True, True) = False Then
                    MsgBox("Failed to connect to Limit Server")
                Else
                    ' An empty payload with the ServerConfig code asks the server for its
                    ' configuration.
                    SendData2Server(New Byte() {}, MessageCodes.ServerConfig)
                End If
            Else
                RequestLogin()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function

    ''<summary>
    ''function to check if atleast single file required for local working is missing or not
    ''</summary>
    ''<remarks></remarks>
    Private Function ChkForMissingFiles() As Boolean
        Try
            Dim iVal As Integer
            ' Returns True at the first missing file; if all exist, it falls through to the
            ' default False.
            For iVal = 0 To g_aFileNames.Length - 1
                If FileIO.FileSystem.FileExists(g_aFileNames(iVal)) = False Then
                    Return True
                End If
            Next iVal

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' This function extracts Ip address from given address
    ''' </summary>
    ''' <param name="domain">An DNS name IP address</param>
    ''' <returns>A IP address.</returns>
  Private Function GetIP(ByVal domain As String) As String
    Try
      Dim ipObj As IPAddress = Nothing

      ' A literal IP comes back unchanged, and a host name resolves to its first DNS address. A
      ' lookup failure is logged and returns "".
      If IPAddress.TryParse(domain, ipObj) = False Then
        Dim ipEntry As IPHostEntry = Dns.GetHostEntry(domain)
        Return ipEntry.AddressList(0).ToString
      Else
        Return domain
      End If

    Catch ex As Exception
      ClassLibrary.mdlCommon.ErrorLog(ex)
      Return ""
    End Try
  End Function
End Class
