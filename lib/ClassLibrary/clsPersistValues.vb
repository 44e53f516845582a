Imports System.IO

''' <summary>
''' Settings kept as key=value lines in a text file, read when created and written by SaveToFile.
''' </summary>
Public Class clsPersistValues
    Private ReadOnly m_sFile As String
    Private ReadOnly m_htValues As New Hashtable(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sFile As String)
        m_sFile = sFile
        If File.Exists(sFile) Then
            For Each sLine As String In File.ReadAllLines(sFile)
                Dim iPos As Integer = sLine.IndexOf("="c)
                If iPos > 0 Then m_htValues(sLine.Substring(0, iPos).Trim) = sLine.Substring(iPos + 1).Trim
            Next
        End If
    End Sub

    ''' <summary>The value, or "" when the key is absent.</summary>
    Public Function ReadValue(ByVal sKey As String) As String
        Return If(CStr(m_htValues(sKey)), "")
    End Function

    Public Sub WriteValue(ByVal sKey As String, ByVal sValue As String)
        m_htValues(sKey) = sValue
    End Sub

    Public Sub SaveToFile(Optional ByVal bOverwrite As Boolean = True)
        Dim sb As New Text.StringBuilder
        For Each oEntry As DictionaryEntry In m_htValues
            sb.Append(oEntry.Key).Append("=").Append(oEntry.Value).AppendLine()
        Next
        File.WriteAllText(m_sFile, sb.ToString)
    End Sub
End Class
