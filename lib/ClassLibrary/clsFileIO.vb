Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' File helpers: text appended or overwritten, raw bytes, and an ArrayList kept as one
''' binary-serialised object.
''' </summary>
Public Class clsFileIO
    ''' <summary>Writes the text; bOverwrite False appends.</summary>
    Public Sub WriteToFile(ByVal sFile As String, ByVal sText As String, ByVal bOverwrite As Boolean)
        Try
            Using sw As New StreamWriter(sFile, Not bOverwrite)
                sw.Write(sText)
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>Writes the bytes; CreateNew False appends them to an existing file.</summary>
    Public Sub Write2Bin(ByVal sFile As String, ByVal Data() As Byte, Optional ByVal CreateNew As Boolean = False)
        Using fs As New FileStream(sFile, If(CreateNew, FileMode.Create, FileMode.Append))
            fs.Write(Data, 0, Data.Length)
        End Using
    End Sub

    Public Sub Serialize2File(ByVal alContent As ArrayList, ByVal sFile As String)
        Using fs As New FileStream(sFile, FileMode.Create)
            Dim oFormatter As New BinaryFormatter
            oFormatter.Serialize(fs, alContent)
        End Using
    End Sub

    ''' <summary>Fills alContent with the list Serialize2File wrote; False when there is none.</summary>
    Public Function ReadBinaryFile(ByVal sFile As String, ByRef alContent As ArrayList) As Boolean
        Try
            If Not File.Exists(sFile) Then Return False
            Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read)
                Dim oFormatter As New BinaryFormatter
                alContent = CType(oFormatter.Deserialize(fs), ArrayList)
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Public Sub ReadFile2ArrList(ByVal sFile As String, ByRef alContent As ArrayList)
        ReadBinaryFile(sFile, alContent)
    End Sub
End Class
