' Turns a UDL connection file into a SqlClient connection string and tests it. CheckConnection
' calls GetConnectionString, which reads the file's third line and hands it to BuildConnStr.
' BuildConnStr pulls each needed key out with Extract. The result is cached in ConnectionString
' and, only when clsADO accepts it, returned inside a FuncResponse. Every failure is logged and
' becomes an empty string or a false status rather than an exception.
Imports System.Data.SqlClient
Imports ClassLibrary
Public Class clsDB
    Private _ConnectionString As String

    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns "" when the file is missing or reading fails, and in that case ConnectionString
    ''' keeps its old value.
    ''' </summary>
    Public Function GetConnectionString(ByVal sUDLFile As String) As String
        GetConnectionString = ""

        Try

            If My.Computer.FileSystem.FileExists(sUDLFile) Then
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(sUDLFile)
                Using fs
                    ' The first two lines are skipped, so the key=value text must be on the third
                    ' line.
                    fs.ReadLine()
                    fs.ReadLine()
                    GetConnectionString = BuildConnStr(fs.ReadLine())
                    fs.Close()
                    ConnectionString = GetConnectionString
                End Using
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Private Function BuildConnStr(ByVal sLine As String) As String
        Try
            Dim sConnStr As String = ""

            ' A terminating ";" lets Extract find the end of the last key's value.
            If sLine.EndsWith(";") = False Then sLine += ";"

            ' Maps the OLE DB key names to SqlClient names; a key that is absent yields an empty
            ' value, as in "uid=;".
            sConnStr = "server=" & Extract(sLine, "Data Source") & ";"
            sConnStr += "uid=" & Extract(sLine, "User ID") & ";"
            sConnStr += "pwd=" & Extract(sLine, "Password") & ";"
            sConnStr += "database=" & Extract(sLine, "Initial Catalog") & ";"
            sConnStr += "multipleactiveresultsets=True;max pool size=2000;"
            BuildConnStr = sConnStr
        Catch ex As Exception
            ErrorLog(ex)
            BuildConnStr = ""
        End Try
    End Function

    ''' <summary>
    ''' InStr is 1-based and matches case-insensitively. Adding the key length turns its result into
    ''' the 0-based index just after "=". Example: for "Password=abc;" InStr gives 1, iIndex becomes
    ''' 9, IndexOf(";", 9) is 12, so Substring(9, 3) is "abc".
    ''' </summary>
    Private Function Extract(ByVal sLine As String, ByVal sElement As String) As String
        Try
            Dim iIndex As Integer
            iIndex = InStr(sLine, sElement & "=", CompareMethod.Text)
            If iIndex > 0 Then
                iIndex += sElement.Length
                Dim iTill As Integer = sLine.IndexOf(";", iIndex)
                Return sLine.Substring(iIndex, iTill - iIndex)
            Else
                Return ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Extract = ""
        End Try
    End Function

    ''' <summary>
    ''' On success, bStatus is True and oRetObject holds the connection string. An empty string and
    ''' a refused connection produce different messages.
    ''' </summary>
    Public Function CheckConnection(ByVal sUDLFile As String) As FuncResponse
        Try
            Dim oFR As FuncResponse = New FuncResponse()
            oFR.bStatus = False
            Dim oADo As clsADO = New clsADO()
            Dim sConnStr As String = GetConnectionString(sUDLFile)
            If sConnStr <> "" Then
                If oADo.CheckConnection(sConnStr) = False Then
                    oFR.Msg = " There is some problem with Database Connection UDL, please check whether Connection UDL(" & sUDLFile & ") exists," & vbCrLf & " and proper details exists in UDL file."
                Else
                    oFR.bStatus = True
                    oFR.Msg = ""
                    oFR.oRetObject = sConnStr
                End If
            Else
                oFR.Msg = "There is some problem connecting database, please check UDL file, for database connectivity."
            End If
            Return oFR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Error Checking Database connection"}
        End Try
    End Function


End Class
