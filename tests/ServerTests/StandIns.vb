Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The SQL Server stand-in (fresh database) and the Limit server stand-in, started as processes on
''' free ports for a test class and killed after it. The Limit server's console output is kept.
''' </summary>
Public Class StandIns
    Implements IDisposable

    ''' <summary>
    ''' The Limit server's port is fixed when the fixture is built. The tests and the config file
    ''' written in the test constructor both read it.
    ''' </summary>
    Public ReadOnly LimitPort As Integer
    Private ReadOnly m_sql, m_srv As Process
    Private ReadOnly m_sDb, m_sUdl As String
    Private ReadOnly m_sbLog As New StringBuilder

    Public Sub New()
        ' The project root is five folders above the test output folder.
        Dim sRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
        ' A temporary file gives each fixture a fresh database path.
        m_sDb = Path.GetTempFileName()
        m_sql = Start(Path.Combine(sRoot, "stubs/SqlServer/bin/Debug/net48/SqlServer.exe"), "--port 0 --db """ & m_sDb & """")
        Dim sLine As String = m_sql.StandardOutput.ReadLine()
        ' "--port 0" lets the SQL process choose its own port, which it prints on its first output
        ' line. For example, a line ending ":51234" gives 51234.
        Dim iSqlPort As Integer = CInt(sLine.Substring(sLine.LastIndexOf(":"c) + 1))
        m_sUdl = Path.GetTempFileName()
        ' The UDL file points the Limit server's OLE DB connection at the SQL process's port.
        File.WriteAllText(m_sUdl, "[oledb]" & vbCrLf & "; Everything after this line is an OLE DB initstring" & vbCrLf &
            "Provider=SQLOLEDB.1;Password=limit123;Persist Security Info=True;User ID=limit;Initial Catalog=Limit;Data Source=127.0.0.1," & iSqlPort & vbCrLf)
        ' Listening on port 0 makes the OS choose a free port. The listener is stopped at once so
        ' the Limit server can bind that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        LimitPort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        m_srv = Start(Path.Combine(sRoot, "stubs/LimitServer/bin/Debug/net48/LimitServer.exe"), "PORT=" & LimitPort & " ""UDL=" & m_sUdl & """")
        ' Output lines arrive on another thread, so appends happen under the same lock that
        ' ServerLog reads under.
        AddHandler m_srv.OutputDataReceived, Sub(o, e)
                                                 SyncLock m_sbLog
                                                     m_sbLog.AppendLine(e.Data)
                                                 End SyncLock
                                             End Sub
        m_srv.BeginOutputReadLine()
        ' This polls the port up to 100 times, 100 ms apart, until the Limit server accepts a
        ' connection.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", LimitPort)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Private Shared Function Start(ByVal sExe As String, ByVal sArgs As String) As Process
        ' Both executables run under mono from their own folders. Standard input is redirected so
        ' that Type can write to the server's console.
        Dim psi As New ProcessStartInfo("mono", """" & sExe & """ " & sArgs) With {
            .WorkingDirectory = Path.GetDirectoryName(sExe), .UseShellExecute = False,
            .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Return Process.Start(psi)
    End Function

    ''' <summary>Types a line into the Limit server's console.</summary>
    Public Sub Type(ByVal sLine As String)
        m_srv.StandardInput.WriteLine(sLine)
        ' Flushing sends the line to the server immediately instead of leaving it in the buffer.
        m_srv.StandardInput.Flush()
    End Sub

    Public ReadOnly Property ServerLog As String
        Get
            SyncLock m_sbLog
                Return m_sbLog.ToString
            End SyncLock
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' The client is shut down first so it disconnects before the servers are killed. Any
            ' error is ignored so cleanup still runs.
            Ui.Shutdown()
        Catch ex As Exception
        End Try
        ' Each process is killed and given up to 5 s to exit. Failures are ignored so the
        ' temporary files are still deleted.
        For Each p As Process In {m_srv, m_sql}
            Try
                p.Kill()
                p.WaitForExit(5000)
            Catch ex As Exception
            End Try
        Next
        File.Delete(m_sDb)
        File.Delete(m_sUdl)
    End Sub
End Class
