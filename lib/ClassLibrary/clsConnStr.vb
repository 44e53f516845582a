Imports System.IO

''' <summary>
''' Builds a SqlClient connection string from the OLE DB line (the third) of a .udl file.
''' </summary>
Public Class clsConnStr
    Public Function GetConnectionString(ByVal sUDLFile As String) As String
        Try
            If Not File.Exists(sUDLFile) Then Return ""
            Dim sLines() As String = File.ReadAllLines(sUDLFile)
            If sLines.Length < 3 Then Return ""
            Dim htParts As New Hashtable(StringComparer.OrdinalIgnoreCase)
            ' Only the third line is parsed; it is split on ';' and the keys are matched
            ' case-insensitively.
            For Each sPart As String In sLines(2).Split(";"c)
                Dim iPos As Integer = sPart.IndexOf("="c)
                ' Splits at the first '=' only, so "Password=a=b" gives "a=b". Parts with no '=',
                ' or that start with one, are skipped, and values are kept untrimmed.
                If iPos > 0 Then htParts(sPart.Substring(0, iPos).Trim) = sPart.Substring(iPos + 1)
            Next
            ' A key missing from the line reads as Nothing and joins the string as empty.
            Return "server=" & htParts("Data Source") & ";uid=" & htParts("User ID") & ";pwd=" & htParts("Password") & _
                   ";database=" & htParts("Initial Catalog") & ";multipleactiveresultsets=True;max pool size=2000;"
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function
End Class
