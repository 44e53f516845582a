Imports System.IO

''' <summary>Appends time-stamped lines to one log file, creating its folder.</summary>
Public Class clsWriteLog
    Private ReadOnly m_sFile As String

    Public Sub New(ByVal sFile As String)
        m_sFile = sFile
    End Sub

    Public Sub Add(ByVal sMsg As String)
        Try
            ' Locking the instance makes writers that share this object take turns. Any failure,
            ' including creating the folder, goes to ErrorLog instead of being thrown.
            SyncLock Me
                Directory.CreateDirectory(Path.GetDirectoryName(m_sFile))
                ' Each line is stamped with the time of day only, with no date.
                File.AppendAllText(m_sFile, Now.ToString("HH:mm:ss") & " " & sMsg & vbNewLine)
            End SyncLock
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
