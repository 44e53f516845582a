Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid
Imports LimitStructure.mdlStructureServer

Module mdlRequests

    ''' <summary>
    ''' Builds a version message from Application.ProductVersion and sends it under
    ''' MessageCodes.VerNo. Any failure is logged and not raised to the caller.
    ''' </summary>
    Public Sub SendVersionNo()
        Try
            Dim pObjVerNo As New LimitStructure.mdlStructureServer.ClientEXEVerNo
            pObjVerNo.VerNo = Application.ProductVersion
            SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(pObjVerNo), MessageCodes.VerNo)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Public Sub RequestLogin()
        Try

            Dim pObjLoginReq As New LoginRequest
            pObjLoginReq.UserID = gblVar.UserID
            ' The login message carries the MD5 hash of gblVar.Password, not the stored value
            ' itself.
            pObjLoginReq.Password = ClassLibrary.mdlCommon.GetMD5Hash(gblVar.Password)
            pObjLoginReq.ConnectionType = gblVar.ConnType
            pObjLoginReq.LocalIP = gblVar.LocalIP
            pObjLoginReq.HDSerialNumber = gblVar.HDDSrNo
            pObjLoginReq.MACAddress = gblVar.MACAddress
            ' MachineID is copied only when it is set; otherwise the request keeps that field's
            ' default.
            If IsNothing(gblVar.MachineID) = False Then pObjLoginReq.MachineID = gblVar.MachineID
            pObjLoginReq.LastLoginDt = gblVar.LastLoginDt

            SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(pObjLoginReq), MessageCodes.Login)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Public Sub RequestLogOff()
        Try
            Dim pObjLogOff As New ClientCode
            ' Log-off identifies the client by putting gblVar.UserID into the ClientCode field.
            pObjLogOff.ClientCode = gblVar.UserID
            SendData2Server(LimitStructure.mdlCommon.Struct2Bytes(pObjLogOff), MessageCodes.LogOff)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True whether or not the client was connected. On an exception it logs and falls off
    ''' the end, so it returns the Boolean default, False.
    ''' </summary>
    Public Function SendData2Server(ByVal DataPayLoad As Byte(), _
                                    ByVal MsgCd As MessageCodes) As Boolean
        Try

            Dim objHeader As New MSGHEADER
            objHeader.MsgCd = MsgCd
            ' MsgLen counts header plus payload: a 100-byte payload with an 8-byte header gives
            ' 108. A total above 65535 makes CUShort throw, which the Catch logs.
            objHeader.MsgLen = CUShort(DataPayLoad.Length + Marshal.SizeOf(objHeader))

            If mdlClientCommon.g_oCurrOSBit = ClientServer.eOSBit.x64 Then mdlClientCommon.SetOSVersion()

            Dim bytSendData() As Byte
            ' AddUp is given the header bytes first and the payload second.
            bytSendData = LimitStructure.mdlCommon.AddUp(LimitStructure.mdlCommon.Struct2Bytes(objHeader), DataPayLoad)
            If mdlClientCommon.g_objclient.IsConnected Then
                mdlClientCommon.g_objclient.Send(bytSendData)
                UpdateLogFile(MsgCd.ToString & "- Data sent to Server. " & bytSendData.Length & " bytes sent.")
            End If

            Return True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

End Module
