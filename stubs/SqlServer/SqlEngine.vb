' Stand-in for SQL Server: the data side. One SQLite database (Mono.Data.Sqlite) built fresh from
' schema.sql and seed.sql; a stored procedure is the SQL text of procs/<name>.sql (name matched
' without regard to case), its @names bound from the RPC's parameters (names compared without "@",
' spaces or case; a name the call leaves out is NULL). Plain SQL runs as sent, less table hints.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>One result set: column names and rows of values.</summary>
Public Class SqlResult
    Public Names As New List(Of String)
    Public DeclTypes As New List(Of String)
    Public Rows As New List(Of Object())
End Class

''' <summary>An error to send to the client as a TDS ERROR token.</summary>
Public Class SqlStandInException
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(ByVal iNumber As Integer, ByVal sMsg As String)
        MyBase.New(sMsg)
        Number = iNumber
    End Sub
End Class

Public Class SqlEngine
    Private ReadOnly m_oConn As SqliteConnection
    Private ReadOnly m_htProcs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sDir As String, ByVal sDbFile As String)
        If File.Exists(sDbFile) Then File.Delete(sDbFile)
        m_oConn = New SqliteConnection("Data Source=" & sDbFile & ";Version=3")
        m_oConn.Open()
        For Each sFile As String In {"schema.sql", "seed.sql"}
            Using oCmd As New SqliteCommand(File.ReadAllText(Path.Combine(sDir, sFile)), m_oConn)
                oCmd.ExecuteNonQuery()
            End Using
        Next
        For Each sFile As String In Directory.GetFiles(Path.Combine(sDir, "procs"), "*.sql")
            m_htProcs(Path.GetFileNameWithoutExtension(sFile)) = File.ReadAllText(sFile)
        Next
    End Sub

    Public Function RunProc(ByVal sName As String, ByVal htParams As Dictionary(Of String, Object)) As List(Of SqlResult)
        Dim sKey As String = sName.Trim.Trim("["c, "]"c)
        If sKey.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then sKey = sKey.Substring(4)
        If Not m_htProcs.ContainsKey(sKey) Then Throw New SqlStandInException(2812, "Could not find stored procedure '" & sName & "'.")
        Return Run(m_htProcs(sKey), htParams)
    End Function

    Public Function RunBatch(ByVal sSQL As String) As List(Of SqlResult)
        Return Run(Regex.Replace(sSQL, "WITH\s*\(\s*NOLOCK\s*\)", " ", RegexOptions.IgnoreCase), New Dictionary(Of String, Object))
    End Function

    ''' <summary>Strips "@" and spaces and lower-cases, so "@AppCashBuy ", "LoginID" and "@loginid" meet.</summary>
    Public Shared Function ParamKey(ByVal sName As String) As String
        Return sName.Replace("@", "").Trim.ToLowerInvariant
    End Function

    Private Function Run(ByVal sSQL As String, ByVal htParams As Dictionary(Of String, Object)) As List(Of SqlResult)
        Dim alResults As New List(Of SqlResult)
        SyncLock m_oConn
            Using oTran As SqliteTransaction = m_oConn.BeginTransaction()
                Using oCmd As New SqliteCommand(sSQL, m_oConn, oTran)
                    Dim htSeen As New HashSet(Of String)
                    For Each oMatch As Match In Regex.Matches(sSQL, "@[A-Za-z_][A-Za-z0-9_]*")
                        If htSeen.Add(oMatch.Value) Then
                            Dim oValue As Object = Nothing
                            htParams.TryGetValue(ParamKey(oMatch.Value), oValue)
                            If TypeOf oValue Is Decimal Then oValue = CDbl(oValue)
                            oCmd.Parameters.Add(New SqliteParameter(oMatch.Value, If(oValue, DBNull.Value)))
                        End If
                    Next
                    Try
                        Using oReader As SqliteDataReader = oCmd.ExecuteReader()
                            Do
                                If oReader.FieldCount > 0 Then
                                    Dim oResult As New SqlResult
                                    For i As Integer = 0 To oReader.FieldCount - 1
                                        oResult.Names.Add(oReader.GetName(i))
                                        oResult.DeclTypes.Add(If(oReader.GetDataTypeName(i), "").ToUpperInvariant)
                                    Next
                                    While oReader.Read()
                                        Dim oRow(oReader.FieldCount - 1) As Object
                                        oReader.GetValues(oRow)
                                        oResult.Rows.Add(oRow)
                                    End While
                                    alResults.Add(oResult)
                                End If
                            Loop While oReader.NextResult()
                        End Using
                        oTran.Commit()
                    Catch ex As SqliteException
                        Throw New SqlStandInException(50000, ex.Message)
                    End Try
                End Using
            End Using
        End SyncLock
        Return alResults
    End Function
End Class
