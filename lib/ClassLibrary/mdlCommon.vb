Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Helpers shared by the server and the client: error log, hashing, the date numbers that travel
''' in the structures, and lenient conversions of grid and table values.
''' </summary>
Public Module mdlCommon
    Private ReadOnly m_dtBase As New Date(1980, 1, 1)

    ''' <summary>Appends the exception to ErrorLog.txt beside the program.</summary>
    Public Sub ErrorLog(ByVal ex As Exception)
        Try
            SyncLock m_dtBase.GetType
                File.AppendAllText(Path.Combine(Application.StartupPath, "ErrorLog.txt"), Now.ToString("dd-MMM-yyyy HH:mm:ss") & " " & ex.ToString & vbNewLine)
            End SyncLock
        Catch
        End Try
    End Sub

    ''' <summary>Hex MD5 of the text, as passwords travel and are stored.</summary>
    Public Function GetMD5Hash(ByVal sText As String) As String
        Using oMD5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create
            Dim sb As New Text.StringBuilder
            For Each b As Byte In oMD5.ComputeHash(Text.Encoding.ASCII.GetBytes(sText))
                sb.Append(b.ToString("x2"))
            Next
            Return sb.ToString
        End Using
    End Function

    ''' <summary>Seconds from 1 Jan 1980; negative for earlier dates.</summary>
    Public Function SecondsFrom1980(ByVal dt As Date) As Int32
        Return CInt((dt - m_dtBase).TotalSeconds)
    End Function

    Public Function SecondsFrom1980ToDt(ByVal iSecs As Int32) As Date
        Return m_dtBase.AddSeconds(iSecs)
    End Function

    ''' <summary>A date as the unsigned number of seconds from 1 Jan 1980.</summary>
    Public Function D2N(ByVal dt As Date) As UInteger
        Return CUInt(Math.Max(0, (dt - m_dtBase).TotalSeconds))
    End Function

    Public Function N2D(ByVal iNum As UInteger) As Date
        Return m_dtBase.AddSeconds(iNum)
    End Function

    Public Function N2D(ByVal iNum As Long) As Date
        Return m_dtBase.AddSeconds(iNum)
    End Function

    ''' <summary>The address as the 4 bytes in network order read as one number (IPAddress(Long) gives it back).</summary>
    Public Function GetIPAddress(ByVal sIP As String) As UInt32
        Dim oIP As Net.IPAddress = Nothing
        If Net.IPAddress.TryParse(sIP.Trim, oIP) Then Return BitConverter.ToUInt32(oIP.GetAddressBytes, 0)
        Return 0
    End Function

    Public Function Conv2Int(ByVal oValue As Object) As Integer
        If IsNumeric(oValue) Then Return CInt(oValue)
        Return 0
    End Function

    Public Function Conv2Sng(ByVal oValue As Object) As Single
        If IsNumeric(oValue) Then Return CSng(oValue)
        Return 0
    End Function

    Public Function Conv2Dbl(ByVal oValue As Object) As Double
        If IsNumeric(oValue) Then Return CDbl(oValue)
        Return 0
    End Function
End Module
