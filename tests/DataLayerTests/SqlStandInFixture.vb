Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Starts the SQL Server stand-in (SqlServer.exe beside the tests) on a free port with a fresh
''' database, writes a .udl pointing at it, and stops it when the tests are done.
''' </summary>
Public Class SqlStandInFixture
    Implements IDisposable

    Private ReadOnly m_oProcess As Process
    Private ReadOnly m_sDir As String
    Public ReadOnly UdlFile As String
    Public ReadOnly DbFile As String

    Public Sub New()
        m_sDir = Path.Combine(Path.GetTempPath, "DataLayerTests_" & Guid.NewGuid.ToString("N"))
        Dim sDir As String = m_sDir
        Directory.CreateDirectory(sDir)
        Dim sExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe")
        DbFile = Path.Combine(sDir, "Limit.db")
        Dim oInfo As New ProcessStartInfo("mono", """" & sExe & """ --port 0 --db """ & DbFile & """")
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        m_oProcess = Process.Start(oInfo)
        Dim sLine As String = m_oProcess.StandardOutput.ReadLine()
        Dim sPort As String = sLine.Substring(sLine.LastIndexOf(":"c) + 1)
        UdlFile = Path.Combine(sDir, "Limit.udl")
        File.WriteAllText(UdlFile, "[oledb]" & vbCrLf & "; Everything after this line is an OLE DB initstring" & vbCrLf & _
            "Provider=SQLOLEDB.1;Password=limit123;Persist Security Info=True;User ID=limit;Initial Catalog=Limit;Data Source=127.0.0.1," & sPort & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_oProcess.HasExited Then m_oProcess.Kill()
        m_oProcess.WaitForExit()
        m_oProcess.Dispose()
        Directory.Delete(m_sDir, True)
    End Sub
End Class
