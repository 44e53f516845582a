Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Runs a stored procedure (built with BuildNewSQLCommand and AddParameterToSQLCommand) or plain
''' SQL and returns the first result as a DataTable; Nothing when the call fails.
''' </summary>
Public Class clsADO
    ''' <summary>
    ''' The command is set up by BuildNewSQLCommand, extended by AddParameterToSQLCommand and run by
    ''' GetDataTableFromSP. Build it first, because adding a parameter before that dereferences
    ''' Nothing.
    ''' </summary>
    Private m_oCommand As SqlCommand

    Public Sub BuildNewSQLCommand(ByVal sSPName As String)
        m_oCommand = New SqlCommand(sSPName)
        m_oCommand.CommandType = CommandType.StoredProcedure
    End Sub

    Public Sub AddParameterToSQLCommand(ByVal eType As SqlDbType, ByVal sName As String, ByVal oValue As Object, ByVal eDirection As ParameterDirection)
        ' The name is trimmed and given an @ when it lacks one: " UserID " becomes "@UserID".
        sName = sName.Trim
        If Not sName.StartsWith("@") Then sName = "@" & sName
        Dim oParam As SqlParameter = m_oCommand.Parameters.Add(sName, eType)
        ' A Nothing value is sent as DBNull, so the parameter still reaches the server as SQL
        ' NULL.
        oParam.Value = If(oValue, DBNull.Value)
        oParam.Direction = eDirection
    End Sub

    Public Function GetDataTableFromSP(ByVal sConnStr As String) As DataTable
        Return Fill(m_oCommand, sConnStr)
    End Function

    Public Function GetDataTable(ByVal sSQL As String, ByVal sConnStr As String) As DataTable
        ' A new SqlCommand defaults to CommandType.Text, so sSQL runs as a plain batch and
        ' m_oCommand is left untouched.
        Return Fill(New SqlCommand(sSQL), sConnStr)
    End Function

    Public Function CheckConnection(ByVal sConnStr As String) As Boolean
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                Return True
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Private Function Fill(ByVal oCommand As SqlCommand, ByVal sConnStr As String) As DataTable
        Try
            Using oConn As New SqlConnection(sConnStr)
                oCommand.Connection = oConn
                Dim oTable As New DataTable
                Using oAdapter As New SqlDataAdapter(oCommand)
                    ' The adapter opens the closed connection for the fill and closes it again.
                    ' Fill(DataTable) loads only the first result set.
                    oAdapter.Fill(oTable)
                End Using
                Return oTable
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
