' Stand-in for SQL Server (not available on these machines): listens on 127.0.0.1 and answers the
' TDS exchanges of Mono's System.Data.SqlClient (PRELOGIN without TLS, LOGIN7, RPC calls of stored
' procedures, SQL batches). Each procedure is the SQL text in procs/<name>.sql, run on a SQLite
' database (Mono.Data.Sqlite) built fresh at start from schema.sql and seed.sql.
' Settings: SqlServer.cfg beside the program (PORT, DB, USER, PASSWORD); the command line
' "--port N --db file" overrides PORT and DB (port 0 takes a free port). Prints
' "listening on 127.0.0.1:<port>" once ready.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public Function Main(ByVal args() As String) As Integer
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim oCfg As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim sCfgFile As String = Path.Combine(sDir, "SqlServer.cfg")
        If File.Exists(sCfgFile) Then
            For Each sLine As String In File.ReadAllLines(sCfgFile)
                Dim iPos As Integer = sLine.IndexOf("="c)
                If iPos > 0 Then oCfg(sLine.Substring(0, iPos).Trim) = sLine.Substring(iPos + 1).Trim
            Next
        End If
        For i As Integer = 0 To args.Length - 2
            If args(i) = "--port" Then oCfg("PORT") = args(i + 1)
            If args(i) = "--db" Then oCfg("DB") = args(i + 1)
        Next
        Dim iPort As Integer = CInt(If(oCfg.ContainsKey("PORT"), oCfg("PORT"), "14330"))
        Dim sDb As String = If(oCfg.ContainsKey("DB"), oCfg("DB"), "Limit.db")
        If Not Path.IsPathRooted(sDb) Then sDb = Path.Combine(sDir, sDb)
        Dim sUser As String = If(oCfg.ContainsKey("USER"), oCfg("USER"), "")
        Dim sPwd As String = If(oCfg.ContainsKey("PASSWORD"), oCfg("PASSWORD"), "")

        Dim oEngine As New SqlEngine(sDir, sDb)
        Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
        oListener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & CType(oListener.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim oClient As TcpClient = oListener.AcceptTcpClient()
            Dim oSession As New TdsSession(oClient, oEngine, sUser, sPwd)
            Dim oThread As New Thread(AddressOf oSession.Run)
            oThread.IsBackground = True
            oThread.Start()
        Loop
    End Function
End Module
