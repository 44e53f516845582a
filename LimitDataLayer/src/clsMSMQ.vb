' Points one shared MessageQueue at a private queue on a given server over direct TCP and sends
' byte-array messages through it. Either connect method repoints the same queue object, so Send
' goes to whichever queue was connected last. Each connect sets StopReceiving1 to True and stores
' the queue's CanRead result, which IsWorking then reports.
Imports System.Messaging
Imports System.IO
Imports ClassLibrary
Public Class clsMSMQ
    Public StopReceiving1 As Boolean = False
    Dim mqOrdersRMSConf As New Messaging.MessageQueue
    Public ReadOnly Property IsWorking() As Boolean
        Get
            Return m_IsWorking
        End Get
    End Property
    Dim m_IsWorking As Boolean
    Dim sMyIP As String
    ''' <summary>
    ''' Reading this property re-queries the queue, so it also refreshes IsWorking.
    ''' </summary>
    Public ReadOnly Property CanRead() As Boolean
        Get
            m_IsWorking = mqOrdersRMSConf.CanRead
            Return m_IsWorking
        End Get
    End Property

    ''' <summary>
    ''' Waits 200 ms after setting StopReceiving1. It returns False, not an exception, when DNS
    ''' lookup or path setup fails or the queue cannot be read.
    ''' </summary>
    Public Function ConnectOrderResponse(ByVal MSMQServerIP As String) As Boolean
        StopReceiving1 = True
        System.Threading.Thread.Sleep(200)

        Try
            Dim localIP As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            ' Keeps only the first address the local host name resolves to.
            sMyIP = localIP.AddressList.GetValue(0).ToString
            mqOrdersRMSConf.Path = "FormatName:DIRECT=TCP:" & MSMQServerIP & "\private$\OrderResponse"
            m_IsWorking = mqOrdersRMSConf.CanRead
            If m_IsWorking Then Return True

        Catch ex As Exception
            m_IsWorking = False
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Same as ConnectOrderResponse but targets netz_in and does not pause.
    ''' </summary>
    Public Function Connectnetz_in(ByVal MSMQServerIP As String) As Boolean
        StopReceiving1 = True
        Try

            Dim localIP As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            sMyIP = localIP.AddressList.GetValue(0).ToString
            mqOrdersRMSConf.Path = "FormatName:DIRECT=TCP:" & MSMQServerIP & "\private$\netz_in"
            m_IsWorking = mqOrdersRMSConf.CanRead
            If m_IsWorking Then Return True

        Catch ex As Exception
            m_IsWorking = False
        End Try
        Return False

    End Function
    ''' <summary>
    ''' The body is serialized with the ActiveX formatter and tagged AppSpecific = 1. Any failure,
    ''' queue-specific or not, is swallowed and returns False.
    ''' </summary>
    Public Function Send(ByVal DataToSend() As Byte, ByVal sStrLabel As String) As Boolean
        Try
            Dim msg As New Messaging.Message
            msg.Body = DataToSend
            msg.Formatter = New Messaging.ActiveXMessageFormatter
            msg.Label = sStrLabel
            msg.AppSpecific = 1
            mqOrdersRMSConf.Send(msg)
            Return True
        Catch ex As MessageQueueException
        Catch ex As Exception
        End Try
        Return False
    End Function


    Private Shared _SyncObj As New ArrayList

    Sub New()

    End Sub

End Class
