Imports System.IO
Imports System.Net.NetworkInformation

''' <summary>
''' Identifies the machine for the login request: the first network card's MAC address, the
''' machine id of the system (/etc/machine-id, else the machine name) and a disk serial.
''' </summary>
Public Class clsMachineID
    Public Function GetMACAddress() As String
        For Each oNic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
            If oNic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                Dim sMac As String = oNic.GetPhysicalAddress.ToString
                If sMac <> "" Then Return sMac
            End If
        Next
        Return ""
    End Function

    Public Function GetHDDSrNo() As String
        For Each sFile As String In {"/etc/machine-id", "/var/lib/dbus/machine-id"}
            If File.Exists(sFile) Then Return File.ReadAllText(sFile).Trim.Substring(0, 8).ToUpper
        Next
        Return Environment.MachineName
    End Function

    ''' <summary>MD5 of the machine name, disk serial and MAC address.</summary>
    Public Function GetMachineID() As String
        Return GetMD5Hash(Environment.MachineName & GetHDDSrNo() & GetMACAddress())
    End Function
End Class
