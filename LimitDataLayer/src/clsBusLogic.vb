Imports System.Windows.Forms
Imports ClassLibrary.mdlStructure
''' <summary>
''' One instance holds the connection string, the log writer and the queue-sending routines. The
''' database helpers return a FuncResponse with bStatus, Msg and the result table in oRetObject. The
''' client IP and entity maps it fills live in mdlCommon and are shared.
''' </summary>
Public Class clsBusLogic
    ''' <summary>
    ''' Built together with the instance and given no connection string at that point. The
    ''' ConnectionString setter and a successful CheckConnection(sUDLFile) are the two routes that
    ''' hand it the same string this class uses.
    ''' </summary>
    Public g_oClsUser As New clsUser

#Region "GlobalVariables"
    ''' <summary>
    ''' Public and writable, but GetMSMQIP declares a local of the same name, so no connect call in
    ''' this class reads this field. Here it appears only in the text of the connection-failure
    ''' message boxes.
    ''' </summary>
    Public g_MSMQIP As String = "127.0.0.1"
    ''' <summary>
    ''' Backing store for ConnectionString. Most procedure calls read this field directly and a few
    ''' read the property; both give the same value, because the getter returns this field
    ''' unchanged.
    ''' </summary>
    Private m_sConnStr As String
    ''' <summary>
    ''' Hand-off flag between UpdateMSMQReq and the Process subs. UpdateMSMQReq presets it, a sub
    ''' overwrites it only when its Send actually runs, and UpdateMSMQReq reads it back afterwards.
    ''' Because it is an instance field, two sends running at the same time on one instance would
    ''' share it.
    ''' </summary>
    Private m_bQueueSent As Boolean

    ''' <summary>
    ''' Setting this also passes the value to g_oClsUser, so both work against the same database.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ' Gives back the last value stored by the constructor, the setter or
            ' CheckConnection(sUDLFile). If the constructor's read failed and nothing was stored
            ' since, this is Nothing.
            ConnectionString = m_sConnStr
        End Get
        Set(ByVal Value As String)
            ' The field is assigned before g_oClsUser, so if the user object's setter throws, this
            ' instance already holds the new string.
            m_sConnStr = Value
            g_oClsUser.ConnectionString = Value
        End Set
    End Property

#End Region

#Region " Common Routines"

    Public g_GrossExp As Short = 1  'to pass gross limit to MSMQ file
    ''' <summary>
    ''' The file name takes the date once, when the instance is built. An instance kept running past
    ''' midnight keeps writing to the earlier day's file.
    ''' </summary>
    Public g_oClsLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\Logs\LimitReqLog_" & Now.ToString("yyyyMMdd") & ".log")
    ''' <summary>
    ''' The path is built once, at construction, from the executable's folder rather than from the
    ''' current working directory.
    ''' </summary>
    Private oCfg As New ClassLibrary.clsPersistValues(Application.StartupPath & "\MSMQconfig.cfg")

#Region " UserRights Related "

    ''' <summary>
    ''' Assigns the field directly, which skips the property setter. g_oClsUser does not get this
    ''' connection string until ConnectionString is set or CheckConnection(sUDLFile) succeeds. On
    ''' failure the error is logged and the field stays Nothing.
    ''' </summary>
    Sub New(ByVal sUDLFile As String)
        Try
            Dim oConnStr As New ClassLibrary.clsConnStr
            ' The helper object is local and used only for this one read. If it throws, the Catch
            ' logs the error and the instance is still created, with no connection string.
            m_sConnStr = oConnStr.GetConnectionString(sUDLFile)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the table directly, or Nothing on error, without a FuncResponse. The login code is
    ''' trimmed before it is sent.
    ''' </summary>
    Public Function GetRMClients(ByVal sUserID As String) As DataTable
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' The procedure name comes from a shared constant that this class does not declare. As
            ' in every stored-procedure call here, BuildNewSQLCommand runs before any parameter is
            ' added.
            Call oClsADO.BuildNewSQLCommand(g_sSP_Proc_GetCustOfEntity)
            ' Trim drops the spaces around the login code, so " u1 " and "u1" reach the procedure
            ' as the same value. A Nothing sUserID throws here, and the method then returns
            ' Nothing.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginCode", sUserID.Trim, ParameterDirection.Input)
            ' The empty table made here is replaced on the next line. So when GetDataTableFromSP
            ' returns Nothing, the caller receives Nothing and not an empty table.
            oDataTable = New DataTable
            ' Reads the property rather than the field. The getter returns m_sConnStr, so the
            ' string used is the same.
            oDataTable = oClsADO.GetDataTableFromSP(ConnectionString)

            ' There is no row-count check, so an empty table is handed back as it is. Callers must
            ' test for both Nothing and zero rows.
            Return oDataTable
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The function name serves as the result variable. Since FuncResponse is a value type, it
    ''' starts with bStatus False, and the Msg preset here is what the caller sees on any failure or
    ''' empty result.
    ''' </summary>
    Public Function GetClientCodes(ByVal sUserID As String) As FuncResponse
        ' Example: sUserID "u1" gives "Unable to get ClientCodes for UserID : u1". That text stays
        ' unless the table test further down succeeds.
        GetClientCodes.Msg = "Unable to get ClientCodes for UserID : " & sUserID

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            Call oClsADO.BuildNewSQLCommand(g_sSP_Proc_GetClientCodes)
            ' Unlike GetRMClients, the id is sent untrimmed, so any surrounding spaces reach the
            ' procedure as part of the value.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserId", sUserID, ParameterDirection.Input)

            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' AndAlso stops before Rows is read when the table is Nothing, so a Nothing result
            ' falls back to the preset failure instead of throwing.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetClientCodes.bStatus = True
                GetClientCodes.oRetObject = oDataTable
                ' Success leaves Msg empty. For this and the similar lookups, bStatus True
                ' together with an empty Msg means oRetObject holds a filled table.
                GetClientCodes.Msg = ""
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Shared by the parameterless procedures. Success needs at least one row.
    ''' </summary>
    Private Function ExecStorProc(ByVal sSPName As String, ByVal sFailMsg As String) As FuncResponse
        ' The caller's failure text is preset, so a Nothing table, an empty table and an exception
        ' all return it with bStatus False.
        ExecStorProc.Msg = sFailMsg

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' No parameters are added between naming the procedure and running it, so only
            ' procedures that take none can go through this helper.
            Call oClsADO.BuildNewSQLCommand(sSPName)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' One row is enough for success, and the whole table, with every row, is returned.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                ExecStorProc.bStatus = True
                ExecStorProc.oRetObject = oDataTable
                ExecStorProc.Msg = ""
            End If
        Catch ex As Exception
            ' After logging, the preset failure response is returned; the exception itself never
            ' reaches the caller.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    Public Function GetStatus() As FuncResponse
        ' Passes its procedure constant and failure text to ExecStorProc and returns that response
        ' unchanged. The failure text keeps its trailing space.
        Return ExecStorProc(g_sSP_PROC_GetStatus, "Unable to process Status Details ")
    End Function

    ''' <summary>
    ''' Unlike most lookups here, a table with zero rows still counts as success. Only a Nothing
    ''' table or an exception gives False.
    ''' </summary>
    Public Function GetInitLimit(ByVal sUserID As String) As FuncResponse
        ' Preset, so a Nothing table or an exception returns this text with the user id appended
        ' to it.
        GetInitLimit.Msg = "Unable to process Get Initial Limit Details for UserID : " & sUserID
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' Same order as the other lookups: name the procedure, add @UserId, then run it. The
            ' Call keyword is left out here, which changes nothing in Visual Basic.
            oClsADO.BuildNewSQLCommand(g_sSP_PROC_GetInitLimits)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserId", sUserID, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' Only Nothing is rejected, so callers must check Rows.Count themselves before they
            ' read Rows(0).
            If Not IsNothing(oDataTable) Then
                GetInitLimit.bStatus = True
                GetInitLimit.oRetObject = oDataTable
                GetInitLimit.Msg = ""
            End If
        Catch ex As Exception
            ' On an exception oRetObject stays Nothing and the preset Msg, with the user id, is
            ' returned.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function


    ''' <summary>
    ''' A table with zero rows counts as success here. Only a Nothing table or an exception gives
    ''' False.
    ''' </summary>
    Public Function GetDayLimitReqs(ByVal sUserID As String) As FuncResponse
        ' Preset failure text with the user id. It is returned unchanged if the table is Nothing
        ' or the call throws.
        GetDayLimitReqs.Msg = "Unable to process Day Limit Requests for UserID : " & sUserID
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            oClsADO.BuildNewSQLCommand(g_sSP_PROC_GetDayLimitReqs)
            ' The id goes untrimmed as @UserId, as it does in GetInitLimit.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserId", sUserID, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' An empty table still arrives with bStatus True, so callers reading the first row
            ' must check the row count first.
            If Not IsNothing(oDataTable) Then
                GetDayLimitReqs.bStatus = True
                GetDayLimitReqs.oRetObject = oDataTable
                GetDayLimitReqs.Msg = ""
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

#Region "ChequeImage"
    Public Function GetImageDetails(ByVal ReqId As Integer) As FuncResponse
        ' Preset, so every path except a table with rows returns this text.
        GetImageDetails.Msg = "Failed to read Cheque Image from database"
        Try
            ' The result structure already starts with bStatus False. This line only restates that
            ' before any database work runs.
            GetImageDetails.bStatus = False
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            oClsADO.BuildNewSQLCommand(g_sSP_PROC_GetChequeImage)
            ' The request id goes as an Int parameter, matching the Integer argument, so no
            ' conversion takes place.
            oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@ReqID", ReqId, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' Success needs at least one row. Which column holds the image is left to the caller
            ' reading oRetObject.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetImageDetails.bStatus = True
                GetImageDetails.oRetObject = oDataTable
                GetImageDetails.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function

#End Region
    ''' <summary>
    ''' Success requires the procedure to return at least one row.
    ''' </summary>
    Public Function CancelNewLimitReq(ByVal DocketNo As Integer) As FuncResponse
        ' Returned unchanged if the cancel call throws, returns Nothing or returns no rows.
        CancelNewLimitReq.Msg = "Unable to Cancel Limit Request"

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            Call oClsADO.BuildNewSQLCommand(g_sSP_PROC_CancelNewLimitReq)
            ' The docket number is the only value sent. What the procedure changes for that docket
            ' is decided on the database side.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@DocketNo", DocketNo, ParameterDirection.Input)

            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' The row or rows the procedure returns are handed back in oRetObject for the caller
            ' to inspect.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                CancelNewLimitReq.bStatus = True
                CancelNewLimitReq.oRetObject = oDataTable
                CancelNewLimitReq.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function


#Region "VALIDATE LOGIN"


    ''' <summary>
    ''' This method check login validation and fetches clients list for LOGIN USER
    ''' </summary>
    Public Function ValidateLogin(ByVal stReq As LimitStructure.mdlStructureServer.LoginRequest, ByVal slClients As SortedList) As FuncResponse
        ' The preset text starts with a space. It is returned when the user query fails or throws.
        ValidateLogin.Msg = " Unable to Validate Login"

        Try
            ' Cleared first, so a refused or failed login never carries a table back.
            ValidateLogin.oRetObject = Nothing
            ' A user already in the session list is refused before the database is queried, which
            ' keeps each user ID to one login at a time.
            If IsClientLoggedIn(stReq.UserID, slClients) = False Then ' Check whether requested user id is already logged in
                ' ValidateUser catches its own errors and returns Nothing, so a database failure
                ' lands in the Nothing test below rather than in the Catch here.
                Dim oRetTable As DataTable = ValidateUser(stReq)

                ' When the table is Nothing, bStatus stays False and the preset Msg is returned.
                If oRetTable IsNot Nothing Then
                    ' The procedure signals success with status 0 and supplies the Msg text either
                    ' way. If it returns a table with no rows, Rows(0) throws, the error is
                    ' logged, and the preset Msg comes back with bStatus False.
                    ValidateLogin.bStatus = CType(oRetTable.Rows(0).Item("status"), Integer) = 0
                    ValidateLogin.Msg = oRetTable.Rows(0).Item("msg").ToString
                    ' The table is returned even when status is not 0, so callers must check
                    ' bStatus before treating it as a successful login.
                    ValidateLogin.oRetObject = oRetTable
                End If
            Else
                ' The session list is only read here. This method does not add the user to it
                ' after a successful login.
                ValidateLogin.Msg = "Client Already Logged in"
            End If
        Catch ex As Exception
            ' If the status column reads but reading the msg column throws, bStatus has already
            ' been set. A True can then come back with the preset Msg and no table.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "Menu"
    Public Function GetUsrMenu(ByVal sClientCode As String) As FuncResponse
        ' Declared without New. As a structure it starts with bStatus False and both Msg and
        ' oRetObject set to Nothing.
        Dim oRetResponse As FuncResponse

        Try
            ' Single quotes in the login code are doubled so that an apostrophe stays part of the
            ' string literal.
            Dim sSQL As String = "SELECT GrossExposure,EntityType,Rights,AppName,ClientType FROM EntityTypeMaster,msmqdetails,Details WITH(NOLOCK) WHERE EntityTypeId IN  " & _
                                 "( SELECT userright FROM loginmaster WITH(NOLOCK) WHERE loginId='" & Replace(sClientCode, "'", "''") & "')"

            Dim oDataTable As DataTable
            ' Replaced by the table GetDataTable returns, so this empty table never reaches the
            ' caller.
            oDataTable = New DataTable

            Dim oADO As New ClassLibrary.clsADO
            ' Runs the text query through GetDataTable, not a stored procedure, with the
            ' connection string taken from the property.
            oDataTable = oADO.GetDataTable(sSQL, ConnectionString)

            ' Set explicitly, so both failure branches below return False.
            oRetResponse.bStatus = False
            If Not IsNothing(oDataTable) Then
                ' Example: a login whose userright matches no EntityTypeId gives zero rows and the
                ' "Unable to process User Menus " text.
                If oDataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = oDataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process User Menus "
                End If
            Else
                oRetResponse.Msg = "Unable to process User Menus "
            End If

            ' On success Msg is empty and oRetObject holds every row the query returned.
            Return oRetResponse
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Built fresh, so the caller gets no table and the same text as in the empty-result
            ' case.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process User Menus "}
        End Try

    End Function
#End Region


#Region "Xtb"
    Public Function GetXtb() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try

            ' SELECT * returns whatever columns the table has at run time, so callers reading
            ' columns by name or position depend on its current definition.
            Dim sSQL As String = "SELECT * FROM  xtbtoenable WITH(NOLOCK)"
            Dim oDataTable As DataTable
            oDataTable = New DataTable
            Dim oADO As New ClassLibrary.clsADO
            ' A text query through GetDataTable, using the property's connection string.
            oDataTable = oADO.GetDataTable(sSQL, ConnectionString)


            oRetResponse.bStatus = False
            If Not IsNothing(oDataTable) Then
                ' Any row at all counts as success, and every row is returned.
                If oDataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = oDataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process Xtb Values "
                End If
            Else
                ' The two failure texts differ only by one trailing space. A caller comparing Msg
                ' exactly sees different strings for a Nothing table and an empty one.
                oRetResponse.Msg = "Unable to process Xtb Values  "
            End If

            Return oRetResponse
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' An exception returns the empty-table text, with its single trailing space.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Xtb Values "}
        End Try

    End Function
#End Region

#Region "Predefined Reason in CLL Authorization Form"
    Public Function GetPredefinedReasons() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            ' Rows come back sorted by Reason. This query has no NOLOCK hint, so it reads with
            ' default locking.
            Dim sSQL As String = "SELECT * FROM  predefinedreason Order by Reason"
            Dim oDataTable As DataTable
            oDataTable = New DataTable
            Dim oADO As New ClassLibrary.clsADO
            oDataTable = oADO.GetDataTable(sSQL, ConnectionString)


            oRetResponse.bStatus = False
            If Not IsNothing(oDataTable) Then
                ' An empty reason table is reported as a failure, not as an empty list.
                If oDataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = oDataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process Predefined Reasons Data "
                End If
            Else
                oRetResponse.Msg = "Unable to process Predefined Reasons Data "
            End If

            Return oRetResponse
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Same text as the empty and Nothing cases, so the caller cannot tell the three apart
            ' from Msg.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Predefined Reasons Data "}
        End Try
    End Function

#End Region

#Region "User Wise Approved Limit Amt"
    Public Function GetLoginIDwiseLimitAmt() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            ' This empty table is replaced by the procedure result two lines further on.
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            ' The procedure name is written inline rather than taken from a shared constant, and
            ' no parameters are sent.
            oClsADO.BuildNewSQLCommand("Proc_GetAPPAmtLoginIDWISE")
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            ' Resets the structure to its default values before the result is filled in.
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                ' Success needs at least one row, and all rows are returned.
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process LoginIDwise Limit Amt"
                End If
            Else
                oRetResponse.Msg = "Unable to process LoginIDwise Limit Amt"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The exception text matches this method's other failure text.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process LoginIDwise Limit Amt"}
        End Try
    End Function

#End Region

#Region "Limit Closed Client List for Today"
    Public Function GetClCdListOfLimitCloSedClients() As FuncResponse
        Dim oRetResponse As FuncResponse
        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            ' Runs a parameterless procedure named inline. On success its result is returned
            ' whole.
            oClsADO.BuildNewSQLCommand("ProC_GEtLimitClosedClientsList")
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            ' The same reset as in GetLoginIDwiseLimitAmt, clearing the structure before its
            ' fields are filled.
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    ' This failure text has two spaces between "Limit" and "Closed", the same in
                    ' all three failure paths.
                    oRetResponse.Msg = "Unable to process Limit  Closed Clients "
                End If
            Else
                oRetResponse.Msg = "Unable to process Limit  Closed Clients "
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Limit  Closed Clients "}
        End Try
    End Function

#End Region

#Region "Column Hide "
    Public Function GetColumnNames() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try

            ' Returns only the ColumnName column, and only for rows with Status 0; rows with any
            ' other status are left out.
            Dim sSQL As String = "select ColumnName from columntohide where Status=0"
            Dim oDataTable As DataTable
            oDataTable = New DataTable
            Dim oADO As New ClassLibrary.clsADO
            oDataTable = oADO.GetDataTable(sSQL, ConnectionString)

            oRetResponse.bStatus = False
            If Not IsNothing(oDataTable) Then
                ' Zero matching rows is reported as a failure, so "no columns to hide" and a
                ' failed query both come back with bStatus False.
                If oDataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = oDataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process Column to Be Hidden Names "
                End If
            Else
                ' The Nothing and exception texts lack the trailing space that the empty-result
                ' text has.
                oRetResponse.Msg = "Unable to process Column to Be Hidden Names"
            End If

            Return oRetResponse
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Column to Be Hidden Names"}
        End Try

    End Function

#End Region

#Region "Bank Details"
    Public Function GetBankDetails(ByVal sClientCode As String) As FuncResponse
        ' Returned unchanged for a Nothing table, an empty table or an exception.
        GetBankDetails.Msg = "Unable to Get Client Bank Details"

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            Call oClsADO.BuildNewSQLCommand(g_sSP_Proc_GetBankName)
            ' The client code is sent untrimmed as @ClientCode.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode, ParameterDirection.Input)

            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' At least one row is required, and every row is returned.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetBankDetails.bStatus = True
                GetBankDetails.oRetObject = oDataTable
                GetBankDetails.Msg = ""
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region
#Region "Login ID wise Limit Amt Updation Log"
    Public Function GetLoginIDwiseLimitAmtUpdationLog() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            ' A parameterless procedure named inline.
            oClsADO.BuildNewSQLCommand("PROC_GETLimitAmtUpdationLOG")
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                ' An empty log table is treated as a failure.
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process GETLimitAmtUpdationLOG"
                End If
            Else
                oRetResponse.Msg = "Unable to process GETLimitAmtUpdationLOG"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The exception text is "Unable to GETLimitAmtUpdationLOG", without "process", so it
            ' differs from the text given for an empty or Nothing result.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to GETLimitAmtUpdationLOG"}
        End Try
    End Function

#End Region

#Region "Limit History Date Wise"
    Public Function GEtHistodyDates() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            ' A parameterless procedure named inline; its rows are returned in the order they
            ' arrive.
            oClsADO.BuildNewSQLCommand("Proc_GetLimitsHistoryDate")
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process GEtHistodyDates"
                End If
            Else
                oRetResponse.Msg = "Unable to process GEtHistodyDates"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' As with the updation log, the exception text leaves out "process" and so differs
            ' from the empty-result text.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to GEtHistodyDates"}
        End Try
    End Function
    ''' <summary>
    ''' iHistorydate is a Long sent as BigInt. How a date is encoded in it is a matter between the
    ''' caller and the procedure.
    ''' </summary>
    Public Function GEtHistoryData(ByVal sclientcode As String, ByVal iHistorydate As Long) As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            oClsADO.BuildNewSQLCommand("Proc_ShowHistoryLimitRequest")
            ' Both parameters are sent; the client code is not trimmed.
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DataDt", iHistorydate, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sclientcode, ParameterDirection.Input)
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                ' Zero rows for the given date and client is reported as a failure.
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process GEtHistodyData"
                End If
            Else
                oRetResponse.Msg = "Unable to process GEtHistodyData"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The exception text again leaves out "process".
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to GEtHistodyData"}
        End Try
    End Function
    Public Function GetLimitHistoryDateWiseClientCode(ByVal iHistorydate As Long) As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            oClsADO.BuildNewSQLCommand("Proc_ShowHistoryLimitRequestClient")
            ' Only the date is sent. GEtHistoryData sends the same @DataDt together with a
            ' @ClientCode.
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DataDt", iHistorydate, ParameterDirection.Input)
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process GetLimitHistoryDateWiseClientCode"
                End If
            Else
                oRetResponse.Msg = "Unable to process GetLimitHistoryDateWiseClientCode"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The exception text leaves out "process", as in the other history calls.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to GetLimitHistoryDateWiseClientCode"}
        End Try
    End Function

#End Region
#Region "Get Mapped Branch wise country IP List List"
    Public Function GetMappedBrIPLIST() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            ' Runs a parameterless procedure. Its rows go to the caller only and are not loaded
            ' into the shared map that StoreIpaddress fills.
            oClsADO.BuildNewSQLCommand("PROC_GETIPADDRESSWITHBRANCH")
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process GetGETMappedBrIPLIST"
                End If
            Else
                oRetResponse.Msg = "Unable to process GetGETMappedBrIPLIST"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The exception text differs from the empty-result text.
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to GetGETMappedBrIPLIST"}
        End Try
    End Function

#End Region
#Region "GetClientCodeManagerMismatch"

    Public Function GetClientCodeManagerMismatch() As FuncResponse
        Dim oRetResponse As FuncResponse

        Try
            Dim odataTable As New DataTable
            Dim oClsADO As New ClassLibrary.clsADO
            ' A parameterless procedure named inline; the result table is returned whole.
            oClsADO.BuildNewSQLCommand("PROC_ClientCodeManagerMismatch")
            odataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oRetResponse = Nothing
            oRetResponse.bStatus = False
            If Not IsNothing(odataTable) Then
                ' Zero rows is reported as a failure, so an empty result and a failed call look
                ' alike except for the exception text.
                If odataTable.Rows.Count >= 1 Then
                    oRetResponse.bStatus = True
                    oRetResponse.oRetObject = odataTable
                    oRetResponse.Msg = ""
                Else
                    oRetResponse.Msg = "Unable to process GetClientCodeManagerMismatch"
                End If
            Else
                oRetResponse.Msg = "Unable to process GetClientCodeManagerMismatch"
            End If
            Return oRetResponse
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to GetClientCodeManagerMismatch"}
        End Try
    End Function
#End Region


#Region "Get Loginwise Day Limit"

    ''' <summary>
    ''' Private. DirectUpdate is its only caller here, and it reads only oRetObject, never Msg or
    ''' bStatus.
    ''' </summary>
    Private Function GetUserwiseDayLimit(ByVal sLoginID As String) As FuncResponse

        ' Preset failure text, which DirectUpdate never reads.
        GetUserwiseDayLimit.Msg = "Unable to Cancel Updated Limit Request"

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            oClsADO.BuildNewSQLCommand("proc_GetUserWiseAmt")
            ' The login id is sent untrimmed as @Loginid.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", sLoginID, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' With no row, oRetObject stays Nothing.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetUserwiseDayLimit.bStatus = True
                GetUserwiseDayLimit.oRetObject = oDataTable
                GetUserwiseDayLimit.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Check  Available Loginwise Limit Amt is Available"

    ''' <summary>
    ''' Private and called only from DirectUpdate, which takes the caps from fixed columns of the
    ''' first row of this result.
    ''' </summary>
    Private Function GetUserwiseApprovedAmt(ByVal sLoginID As String) As FuncResponse

        ' Preset text, not read by DirectUpdate.
        GetUserwiseApprovedAmt.Msg = "Unable to Cancel Updated Limit Request"


        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            ' Uses a different procedure from GetUserwiseDayLimit but the same @Loginid parameter.
            oClsADO.BuildNewSQLCommand("PROC_GETUserwiseDayLimit")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", sLoginID, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' DirectUpdate reads only the first row, so any extra rows are ignored.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetUserwiseApprovedAmt.bStatus = True
                GetUserwiseApprovedAmt.oRetObject = oDataTable
                GetUserwiseApprovedAmt.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

#End Region


#Region "Check Limit For Direct Update/Approve by HO"
    ''' <summary>
    ''' Returns True only when the request keeps both the login's margin total and its day-limit
    ''' total within the caps read from the database. Any segment other than "F" or "C" falls past
    ''' both branches and returns the Boolean default, False.
    ''' </summary>
    Public Function DirectUpdate(ByVal stReq As LimitStructure.mdlStructureServer.ReqLimitData) As Boolean

        Try
            Dim odatatable_LimitAmt, odatatable_DayLimit As DataTable
            Dim oAppLimitAmt, oApprovedDayLimitAmt As FuncResponse
            ' GetUserwiseApprovedAmt supplies the caps (available amount and day limit) and
            ' GetUserwiseDayLimit supplies what is already taken. Both are keyed on the requesting
            ' login, not on the client.
            oAppLimitAmt = GetUserwiseApprovedAmt(stReq.RequestedBy.ToString())
            oApprovedDayLimitAmt = GetUserwiseDayLimit(stReq.RequestedBy.ToString())
            ' If either lookup found no rows, its oRetObject is Nothing. The row access below then
            ' throws, the error is logged and the function returns False, so a missing row blocks
            ' direct update.
            odatatable_LimitAmt = oAppLimitAmt.oRetObject
            odatatable_DayLimit = oApprovedDayLimitAmt.oRetObject
            ' These are Long, so fractional amounts from the tables and the request are rounded to
            ' whole units before they are compared.
            Dim oAvailableAmount, oAppliedAMT, oDayLimitAMT, oDayLimitApprovedAmt As Long
            ' The four totals start at 0, but each branch overwrites them before they are
            ' compared.
            oAvailableAmount = 0
            oDayLimitAMT = 0
            oAppliedAMT = 0
            oDayLimitApprovedAmt = 0
            ' Column positions are fixed by index. For "F" the caps are columns 2 and 4 and the
            ' running totals are columns 1 and 3. For "C" they are columns 1 and 3 and columns 0
            ' and 2. Reordering the columns in either procedure changes which amounts are
            ' compared.
            If stReq.Segment = "F" Then
                ' The cell is an Object assigned to a Long by implicit conversion. A DBNull cell
                ' throws, the error is logged and the result is False.
                oAvailableAmount = odatatable_LimitAmt.Rows(0).Item(2)
                oDayLimitAMT = odatatable_LimitAmt.Rows(0).Item(4)
                ' Worked example: available 500000, already applied 320000 and MarginFno 150000
                ' give 470000, which passes. MarginFno 200000 gives 520000, which fails.
                oAppliedAMT = CLng(odatatable_DayLimit.Rows(0).Item(1)) + stReq.ReqLimit.MarginFno
                ' Example: a day cap of 100000, a day total of 60000 and an M2MlimitFno of 40000
                ' give 100000, which equals the cap and passes; 40001 would fail.
                oDayLimitApprovedAmt = CLng(odatatable_DayLimit.Rows(0).Item(3)) + stReq.ReqLimit.M2MlimitFno
                ' Both limits must hold, and exceeding either one refuses the request. A total
                ' exactly equal to its cap still passes, because the test is strictly greater
                ' than.
                If oDayLimitApprovedAmt > oDayLimitAMT Or oAppliedAMT > oAvailableAmount Then
                    Return False
                Else
                    Return True

                End If
            ElseIf stReq.Segment = "C" Then
                ' Example for "C": available 200000, already applied 150000 and MarginCash 60000
                ' give 210000. That exceeds the cap, so the request is refused even when the
                ' day-limit total is within its own cap.
                oAvailableAmount = odatatable_LimitAmt.Rows(0).Item(1)
                oDayLimitAMT = odatatable_LimitAmt.Rows(0).Item(3)
                oAppliedAMT = CLng(odatatable_DayLimit.Rows(0).Item(0)) + stReq.ReqLimit.MarginCash
                oDayLimitApprovedAmt = CLng(odatatable_DayLimit.Rows(0).Item(2)) + stReq.ReqLimit.M2MLimitCash
                If oDayLimitApprovedAmt > oDayLimitAMT Or oAppliedAMT > oAvailableAmount Then
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            ' An exception also leads to False, so a caller cannot tell a refused request from a
            ' failed lookup.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try


    End Function

#End Region

#Region "NewLimitRequest"

    Public Function AddNewLimit(ByVal stReq As LimitStructure.mdlStructureServer.ReqLimitData) As FuncResponse
        ' Preset. A returned row replaces it with a success text, and an exception replaces it
        ' with a different error text.
        AddNewLimit.Msg = "Failed to Register Limit Request"
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTableResults As DataTable

            ' The procedure name comes from a shared constant. AddNewLimitByHo sends the same
            ' parameter list to another constant.
            Call oClsADO.BuildNewSQLCommand(g_sSP_PROC_NewLimitReq)

            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientReqID", stReq.ClientReqID, ParameterDirection.Input)
            ' Each amount from ReqLimit is sent as a Money parameter.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@CashBuy", stReq.ReqLimit.CashBuy, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@CashSell", stReq.ReqLimit.CashSell, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@M2MLimitCash", stReq.ReqLimit.M2MLimitCash, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@M2MLimitFNO", stReq.ReqLimit.M2MlimitFno, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@FNOExpo", stReq.ReqLimit.FNOExposure, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@FNOOpt", stReq.ReqLimit.FNOOption, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@MarginCash", stReq.ReqLimit.MarginCash, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@MarginFNO", stReq.ReqLimit.MarginFno, ParameterDirection.Input)
            ' RequestMode, and Status further down, go as Int parameters.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@RequestMode", stReq.RequestMode, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ChqRefNo", stReq.ChequeNo, ParameterDirection.Input)
            ' @ChqDate is always 0, typed VarChar, whatever the request holds.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ChqDate", 0, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BankCode", stReq.BankCode, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchRemark", stReq.BranchRemarks, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RequestedBy", stReq.RequestedBy, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Status", stReq.Status, ParameterDirection.Input)
            ' Segment goes as a Char parameter.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Char, "@SegMentType", stReq.Segment, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@MarginValue", stReq.ReqLimit.MarginValue, ParameterDirection.Input)
            oDataTableResults = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' At least one returned row marks the request as registered, and that row is handed
            ' back for the caller to read.
            If Not IsNothing(oDataTableResults) AndAlso oDataTableResults.Rows.Count >= 1 Then
                AddNewLimit.bStatus = True
                AddNewLimit.oRetObject = oDataTableResults
                ' Unlike the lookups, success sets a non-empty Msg, so an empty Msg cannot serve
                ' as the success test here.
                AddNewLimit.Msg = "Limit Request Registered successfully"
            End If
        Catch ex As Exception
            ' The Catch replaces the preset text, so an exception ("Error In ...") can be told
            ' apart from a call that returned no rows ("Failed to ...").
            AddNewLimit.Msg = "Error In Registering Limit request"
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
    Public Function AddNewLimitByHo(ByVal stReq As LimitStructure.mdlStructureServer.ReqLimitData) As FuncResponse
        ' Same three outcomes and the same texts as AddNewLimit.
        AddNewLimitByHo.Msg = "Failed to Register Limit Request"
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTableResults As DataTable
            ' Only the procedure differs from AddNewLimit. The parameters and their order are
            ' identical, so a change to one list needs the same change in the other for the two to
            ' stay alike.
            Call oClsADO.BuildNewSQLCommand(g_sSP_PROC_NewLimitReqByHO)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientReqID", stReq.ClientReqID, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@CashBuy", stReq.ReqLimit.CashBuy, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@CashSell", stReq.ReqLimit.CashSell, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@M2MLimitCash", stReq.ReqLimit.M2MLimitCash, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@M2MLimitFNO", stReq.ReqLimit.M2MlimitFno, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@FNOExpo", stReq.ReqLimit.FNOExposure, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@FNOOpt", stReq.ReqLimit.FNOOption, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@MarginCash", stReq.ReqLimit.MarginCash, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@MarginFNO", stReq.ReqLimit.MarginFno, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@RequestMode", stReq.RequestMode, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ChqRefNo", stReq.ChequeNo, ParameterDirection.Input)
            ' As in AddNewLimit, @ChqDate is always 0.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ChqDate", 0, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BankCode", stReq.BankCode, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchRemark", stReq.BranchRemarks, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RequestedBy", stReq.RequestedBy, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Status", stReq.Status, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Char, "@SegMentType", stReq.Segment, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@MarginValue", stReq.ReqLimit.MarginValue, ParameterDirection.Input)
            oDataTableResults = oClsADO.GetDataTableFromSP(m_sConnStr)

            If Not IsNothing(oDataTableResults) AndAlso oDataTableResults.Rows.Count >= 1 Then
                AddNewLimitByHo.bStatus = True
                AddNewLimitByHo.oRetObject = oDataTableResults
                AddNewLimitByHo.Msg = "Limit Request Registered successfully"
            End If
        Catch ex As Exception
            ' The same exception text as AddNewLimit.
            AddNewLimitByHo.Msg = "Error In Registering Limit request"
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
#End Region

#Region "ChequeImage"
    ''' <summary>
    ''' Success works the other way round from the other calls: the procedure must return a table
    ''' with no rows, and any returned row counts as failure.
    ''' </summary>
    Public Function AddChqImg(ByVal iDocketNo As Integer, ByVal ChqImg As Byte()) As FuncResponse
        ' The preset text is the same as AddNewLimit's, so a failure here reads as a failure to
        ' register a limit request.
        AddChqImg.Msg = "Failed to Register Limit Request"
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTableResults As DataTable

            oClsADO.BuildNewSQLCommand(g_sSP_PROC_AddChqImg)

            ' The bytes are passed as an Image parameter, followed by the docket number.
            oClsADO.AddParameterToSQLCommand(SqlDbType.Image, "@ChqImage", ChqImg, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@DocketNo", iDocketNo, ParameterDirection.Input)
            oDataTableResults = oClsADO.GetDataTableFromSP(m_sConnStr)

            If Not IsNothing(oDataTableResults) AndAlso oDataTableResults.Rows.Count = 0 Then
                AddChqImg.bStatus = True
                AddChqImg.oRetObject = oDataTableResults
                ' oRetObject holds the empty table that came back.
                AddChqImg.Msg = "Image Added successfully"
            End If
        Catch ex As Exception
            ' The Catch sets a different text, so an exception can be told apart from a call that
            ' returned rows.
            AddChqImg.Msg = "Error In Saving Cheque Image"
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
#End Region


#Region "UpdateMSMQFinalApprovedLimit"
    ''' <summary>
    ''' Sends the client's approved limits to the client's mapped queue, one message for each limit
    ''' kind that is above zero. Msg 2 means the client has no mapped address and nothing was sent.
    ''' Msg 1 means sending was attempted; bStatus is True only when every attempted message
    ''' reported success.
    ''' </summary>
    Public Function UpdateMSMQ(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal g_ClientType As String) As FuncResponse
        ' A new structure with bStatus False. It is filled only on the mapped path or the unmapped
        ' branch.
        Dim oRetResponse As New FuncResponse
        ' Collects whatever each UpdateMSMQReq call returns in oRetObject, one line per attempted
        ' message, and is passed to WriteMSMQLog at the end.
        Dim sb As New Text.StringBuilder
        Try
            ' The IP map is filled by StoreIpaddress or ReloadIpAddress. Until one of them has
            ' run, every client counts as unmapped and gets Msg 2.
            Dim b As Boolean = IsIPmapped(oUpdateStatus.ClientCode.Trim.ToString())
            If b = True Then
                Dim iLimit As Short = oUpdateStatus.status
                Dim iTotMSMQReqsent As Integer = 0
                Dim iTotMsmqCount As Integer = 0
                ' One clsADO serves the single totals lookup that follows.
                Dim oClsADO As New ClassLibrary.clsADO
                Dim odatatable As DataTable
                ' When the procedure returns a row, its values replace the AppLimit fields the
                ' caller passed in. The queue therefore gets the amounts from the database, not
                ' the ones in the request.
                Call oClsADO.BuildNewSQLCommand(g_sSP_Proc_GetTotAppAmt)
                ' The code is trimmed, matching the trimmed key used for the IP-map check above.
                Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", oUpdateStatus.ClientCode.Trim, ParameterDirection.Input)
                ' If this returns Nothing, the Rows access next throws and the method returns
                ' Nothing through the Catch, before any message is sent.
                odatatable = oClsADO.GetDataTableFromSP(m_sConnStr)
                Dim sCompleteMSMQSent As String = ""

                ' With no row, the caller's AppLimit values are kept and the sends below use them
                ' as passed.
                If odatatable.Rows.Count >= 1 Then
                    ' Each CSng conversion throws on a DBNull cell, which ends the method through
                    ' the Catch before any message is sent.
                    oUpdateStatus.AppLimit.CashBuy = CSng(odatatable.Rows(0).Item("AppAppCashBuy"))
                    oUpdateStatus.AppLimit.CashSell = CSng(odatatable.Rows(0).Item("AppCashSell"))
                    ' Which deposit and margin fields are loaded depends on Segment. The exposure,
                    ' option and single-trade fields below are loaded for every segment.
                    If oUpdateStatus.Segment = "E" Then
                        oUpdateStatus.AppLimit.M2MLimitCash = CSng(odatatable.Rows(0).Item("AppM2MLimit"))
                        oUpdateStatus.AppLimit.MarginCash = CSng(odatatable.Rows(0).Item("AppMargin"))
                        oUpdateStatus.AppLimit.DepositCash = CSng(odatatable.Rows(0).Item("Deposit"))
                    End If
                    ' For "C", the FNO columns are loaded into the cash fields M2MLimitCash and
                    ' MarginCash, and DepositFno is set; M2MlimitFno and MarginFno keep the
                    ' caller's values.
                    If oUpdateStatus.Segment = "C" Then
                        oUpdateStatus.AppLimit.M2MLimitCash = CSng(odatatable.Rows(0).Item("AppM2MLimitFNO"))
                        oUpdateStatus.AppLimit.MarginCash = CSng(odatatable.Rows(0).Item("AppMarginFNO"))
                        oUpdateStatus.AppLimit.DepositFno = CSng(odatatable.Rows(0).Item("DepositFNO"))
                    End If
                    If oUpdateStatus.Segment = "O" Then
                        oUpdateStatus.AppLimit.FNOOption = CSng(odatatable.Rows(0).Item("AppFNOOpt"))
                    End If
                    oUpdateStatus.AppLimit.FNOExposure = CSng(odatatable.Rows(0).Item("AppFNOExpo"))
                    ' FNOOption is loaded from AppFNOOpt for every segment, so after this line it
                    ' holds the same value whether or not the "O" branch ran.
                    oUpdateStatus.AppLimit.FNOOption = CSng(odatatable.Rows(0).Item("AppFNOOpt"))
                    oUpdateStatus.MaxSingleTraQuant = CSng(odatatable.Rows(0).Item("MaxSingleTraQuant"))
                    ' CLng rounds to the nearest whole number and sends halves to the even one, so
                    ' 2500.5 becomes 2500 and 2501.5 becomes 2502.
                    oUpdateStatus.MaxSingleTransValue = CLng(odatatable.Rows(0).Item("MaxSingleTraLimit"))
                End If
                ' Each block sends one message type. The two counters compare attempted sends with
                ' successful ones, so a partial failure shows as bStatus False with Msg 1.
                If oUpdateStatus.AppLimit.CashBuy > 0 Or oUpdateStatus.AppLimit.CashSell > 0 Or oUpdateStatus.AppLimit.M2MLimitCash > 0 Then
                    iTotMSMQReqsent = iTotMSMQReqsent + 1
                    Dim oRetResponse1 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 1, g_ClientType)
                    If oRetResponse1.bStatus Then
                        iTotMsmqCount += 1
                    End If
                    sb.AppendLine(CType(oRetResponse1.oRetObject, String))
                End If
                ' DepositFno is tested with <> 0, so a negative deposit also triggers a type 2
                ' message, while the two limits must be above zero.
                If oUpdateStatus.AppLimit.M2MlimitFno > 0 Or oUpdateStatus.AppLimit.MarginFno > 0 Or oUpdateStatus.AppLimit.DepositFno <> 0 Then
                    iTotMSMQReqsent = iTotMSMQReqsent + 1
                    Dim oRetResponse2 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 2, g_ClientType)
                    If oRetResponse2.bStatus Then
                        iTotMsmqCount += 1
                    End If
                    sb.AppendLine(CType(oRetResponse2.oRetObject, String))
                End If
                ' A zero or negative option limit sends neither type 3 nor type 4.
                If oUpdateStatus.AppLimit.FNOOption > 0 Then
                    iTotMSMQReqsent = iTotMSMQReqsent + 1
                    Dim oRetResponse3 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 3, g_ClientType)
                    If oRetResponse3.bStatus Then
                        iTotMsmqCount += 1
                    End If
                    sb.AppendLine(CType(oRetResponse3.oRetObject, String))
                End If
                ' Type 4 goes out under the same condition as type 3, so a positive option limit
                ' produces two messages and is counted twice.
                If oUpdateStatus.AppLimit.FNOOption > 0 Then
                    iTotMSMQReqsent = iTotMSMQReqsent + 1
                    Dim oRetResponse3 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 4, g_ClientType)
                    If oRetResponse3.bStatus Then
                        iTotMsmqCount += 1
                    End If
                    sb.AppendLine(CType(oRetResponse3.oRetObject, String))
                End If
                ' UpdateMSMQReq does not fill oRetObject, so the builder holds only line breaks.
                ' The full value dump below is therefore logged on every call that reaches this
                ' point.
                If sb.ToString.Trim = "" Then
                    ' The dump is a comma-separated list of the values used for sending.
                    ' M2MLimitCash and MarginCash each appear twice in it.
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.CashBuy:" & oUpdateStatus.AppLimit.CashBuy
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.CashSell:" & oUpdateStatus.AppLimit.CashSell
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.M2MLimitCash:" & oUpdateStatus.AppLimit.M2MLimitCash
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.MarginCash:" & oUpdateStatus.AppLimit.MarginCash
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.DepositCash:" & oUpdateStatus.AppLimit.DepositCash
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.M2MLimitCash:" & oUpdateStatus.AppLimit.M2MLimitCash
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.MarginCash:" & oUpdateStatus.AppLimit.MarginCash
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.DepositFno:" & oUpdateStatus.AppLimit.DepositFno
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.FNOExposure:" & oUpdateStatus.AppLimit.FNOExposure
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.AppLimit.FNOOption:" & oUpdateStatus.AppLimit.FNOOption
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.MaxSingleTraQuant:" & oUpdateStatus.MaxSingleTraQuant
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.MaxSingleTransValue:" & oUpdateStatus.MaxSingleTransValue
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.Segment:" & oUpdateStatus.Segment
                    sCompleteMSMQSent = sCompleteMSMQSent & " ,oUpdateStatus.ClientCode:" & oUpdateStatus.ClientCode
                    ' Written to the day log whose file name was fixed when the instance was
                    ' built.
                    g_oClsLog.Add(sCompleteMSMQSent)
                End If
                ' Runs even when no message type qualified and nothing was sent.
                mdlCommon.WriteMSMQLog(sb)
                ' Example: positive cash and option limits give three attempts (types 1, 3 and 4).
                ' If type 4 fails, 3 attempted against 2 successful gives bStatus False. With
                ' nothing qualifying, 0 equals 0 and bStatus is True.
                If iTotMSMQReqsent = iTotMsmqCount Then
                    oRetResponse.bStatus = True
                    oRetResponse.Msg = 1
                Else
                    oRetResponse.bStatus = False
                    ' Msg stays 1 on a partial failure, so only bStatus shows it.
                    oRetResponse.Msg = 1
                End If
            Else
                oRetResponse.bStatus = False
                ' The unmapped case sends nothing and writes neither the value dump nor the
                ' WriteMSMQLog entry.
                oRetResponse.Msg = 2
            End If

        Catch ex As Exception
            ' FuncResponse is a value type, because its fields are set on the function's own
            ' result without New elsewhere in this class. Return Nothing therefore gives a default
            ' with bStatus False and no Msg.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
        ' Reached from both the mapped and unmapped paths; the Catch has already returned on an
        ' error.
        Return oRetResponse
    End Function

    ''' <summary>
    ''' Follows the same sending rules as UpdateMSMQ, but uses the AppLimit values as passed, skips
    ''' the IP-map check and sends no type 4. Here type 2 also fires on a positive FNOExposure. The
    ''' StringBuilder is returned in oRetObject and Msg is left unset.
    ''' </summary>
    Public Function UpdateMornLimitToMSMQ(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal g_ClientType As String) As FuncResponse
        ' Starts with bStatus False. The Catch returns this same object after forcing False again.
        Dim oRetResponse As New FuncResponse
        Dim sb As New Text.StringBuilder
        Try
            Dim iLimit As Short = oUpdateStatus.status
            Dim iTotMSMQReqsent As Integer = 0
            Dim iTotMsmqCount As Integer = 0
            ' The same type 1 condition as in UpdateMSMQ.
            If oUpdateStatus.AppLimit.CashBuy > 0 Or oUpdateStatus.AppLimit.CashSell > 0 Or oUpdateStatus.AppLimit.M2MLimitCash > 0 Then
                iTotMSMQReqsent = iTotMSMQReqsent + 1
                Dim oRetResponse1 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 1, g_ClientType)
                If oRetResponse1.bStatus Then
                    iTotMsmqCount += 1
                End If
                sb.AppendLine(CType(oRetResponse1.oRetObject, String))
            End If
            ' Example: FNOExposure 10000 with every other FNO field at 0 sends type 2 here, while
            ' UpdateMSMQ would skip type 2 for the same values.
            If oUpdateStatus.AppLimit.FNOExposure > 0 Or oUpdateStatus.AppLimit.M2MlimitFno > 0 Or oUpdateStatus.AppLimit.MarginFno > 0 Or oUpdateStatus.AppLimit.DepositFno <> 0 Then
                iTotMSMQReqsent = iTotMSMQReqsent + 1
                Dim oRetResponse2 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 2, g_ClientType)
                If oRetResponse2.bStatus Then
                    iTotMsmqCount += 1
                End If
                sb.AppendLine(CType(oRetResponse2.oRetObject, String))
            End If
            ' Type 3 only; no type 4 follows in this method.
            If oUpdateStatus.AppLimit.FNOOption > 0 Then
                iTotMSMQReqsent = iTotMSMQReqsent + 1
                Dim oRetResponse3 As FuncResponse = UpdateMSMQReq(oUpdateStatus, 3, g_ClientType)
                If oRetResponse3.bStatus Then
                    iTotMsmqCount += 1
                End If
                sb.AppendLine(CType(oRetResponse3.oRetObject, String))
            End If

            ' Example: with no qualifying limit nothing is attempted, 0 equals 0, and the caller
            ' gets bStatus True with an empty builder.
            oRetResponse.oRetObject = sb
            If iTotMSMQReqsent = iTotMsmqCount Then
                oRetResponse.bStatus = True
            Else
                oRetResponse.bStatus = False
            End If

            ' Msg is never set on this path, so callers of this method must rely on bStatus alone.
            Return oRetResponse
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            oRetResponse.bStatus = False
            ' On the exception path, oRetObject is left unset.
            Return oRetResponse
        End Try
    End Function
#End Region


#Region "CheckBox Authorize"
    ''' <summary>
    ''' Writes the status and approved amounts for one docket to the database only. Nothing is sent
    ''' to a queue here.
    ''' </summary>
    Public Function UpdateStatus(ByVal oUpdateStatusByHo As LimitStructure.mdlStructureServer.UpdateStatusHo) As FuncResponse
        ' Returned unchanged unless the update returns at least one row.
        UpdateStatus.Msg = "Unable to Update Limit Request"
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            ' status is copied into a Short and then sent as an Int parameter.
            Dim lUpdatedStatus As Short = oUpdateStatusByHo.status
            Call oClsADO.BuildNewSQLCommand(g_sSP_PROC_UpdateStatusByHO)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@DocketNo", oUpdateStatusByHo.DocketNo, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@UpdatedStatus", lUpdatedStatus, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppCashBuy ", oUpdateStatusByHo.AppLimit.CashBuy, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppCashSell", oUpdateStatusByHo.AppLimit.CashSell, ParameterDirection.Input)
            ' Each approved amount goes as a Money parameter, taken from AppLimit exactly as the
            ' caller passes it, with no lookup.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppM2MCash", oUpdateStatusByHo.AppLimit.M2MLimitCash, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppM2MLimitFNO", oUpdateStatusByHo.AppLimit.M2MlimitFno, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppFNOExposure", oUpdateStatusByHo.AppLimit.FNOExposure, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppFNOOption", oUpdateStatusByHo.AppLimit.FNOOption, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppMarginCash", oUpdateStatusByHo.AppLimit.MarginCash, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppMarginFNO", oUpdateStatusByHo.AppLimit.MarginFno, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Money, "@AppMarginValue", oUpdateStatusByHo.AppLimit.MarginValue, ParameterDirection.Input)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@HoRemarks", oUpdateStatusByHo.HORemarks, ParameterDirection.Input)
            ' ApproveBy goes through ToString, so whatever its type, it is sent as text.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@AppBy", oUpdateStatusByHo.ApproveBy.ToString, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' A returned row marks success and is handed back whole.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                UpdateStatus.bStatus = True
                UpdateStatus.oRetObject = oDataTable
                UpdateStatus.Msg = ""
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region


#Region "Cancel Updated Limit by HO"
    Public Function CancelUpdateInDataBase(ByVal DocketNo As Integer) As FuncResponse
        ' Returned unchanged for no rows, a Nothing table or an exception.
        CancelUpdateInDataBase.Msg = "Unable to Cancel Updated Limit Request"

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            Call oClsADO.BuildNewSQLCommand(g_sSP_proc_CancelUpdateByHo)
            ' The docket number is the only parameter.
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@DocketNo", DocketNo, ParameterDirection.Input)

            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' Success needs a returned row.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                CancelUpdateInDataBase.bStatus = True
                CancelUpdateInDataBase.oRetObject = oDataTable
                CancelUpdateInDataBase.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region
#Region "Delete Request From Hold by HO"
    Public Function DeleteReqInDataBase(ByVal DocketNo As Integer) As FuncResponse
        ' The failure text is the only difference from CancelUpdateInDataBase. Both run the
        ' procedure named by g_sSP_proc_CancelUpdateByHo with the same @DocketNo parameter.
        DeleteReqInDataBase.Msg = "Unable to Delete Limit Request"
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            Call oClsADO.BuildNewSQLCommand(g_sSP_proc_CancelUpdateByHo)
            Call oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@DocketNo", DocketNo, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)
            ' The same success rule as CancelUpdateInDataBase: at least one row.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                DeleteReqInDataBase.bStatus = True
                DeleteReqInDataBase.oRetObject = oDataTable
                DeleteReqInDataBase.Msg = ""
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region
#Region "UpdateMSMQReq"
    ''' <summary>
    ''' Routes on the client type, compared in upper case. Where a message goes out, bStatus True
    ''' means the queue accepted it; otherwise it means only that a branch ran. The Process subs catch and log their own errors and
    ''' return nothing.
    ''' </summary>
    Public Function UpdateMSMQReq(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal iMSMQType As Short, ByVal sClientType As String) As FuncResponse
        ' A new structure starts with bStatus False, and that is what the "EMK" branch returns.
        Dim oRetResponse As New FuncResponse
        Try
            ' "EMK" sends nothing and leaves bStatus False, so UpdateMSMQ counts it as a failed
            ' send. A Nothing client type throws on ToString and also ends with False.
            If (sClientType.ToString.ToUpper = "EMK") Then
            ElseIf (sClientType.ToString.ToUpper = "BPT") Then
                ' Preset, so that a failed connect or an exception inside the sub, neither of
                ' which reaches Send, reads back as False.
                m_bQueueSent = False
                ProcessMSMQVer91XBPT(oUpdateStatus, iMSMQType)
                ' Reads the flag the sub left, which is True only if Send returned True.
                oRetResponse.bStatus = m_bQueueSent
            ElseIf (sClientType.ToString.ToUpper = "NIR") Then
                ' For "NIR" only type 2 produces a message. Types 1, 3 and 4 report success
                ' without sending anything.
                m_bQueueSent = (iMSMQType <> 2)
                If iMSMQType = 2 Then
                    ' Segment is trimmed before the test, so "E " still goes to ProcessMSMQVer91X.
                    ' A Nothing Segment throws and ends in the Catch with False.
                    If oUpdateStatus.Segment.Trim = "E" Then
                        ProcessMSMQVer91X(oUpdateStatus, iMSMQType)
                    Else
                        ' Every segment other than "E" goes to ProcessMSMQVer91XC, including "C"
                        ' and any unknown code.
                        ProcessMSMQVer91XC(oUpdateStatus, iMSMQType)
                    End If

                End If
                ' For type 2 this is Send's result; for the other types it is the True preset
                ' above.
                oRetResponse.bStatus = m_bQueueSent
            ElseIf (sClientType.ToString.ToUpper = "ENR") Then
                ' UpdatexNeutrino ignores the type. Every message type routed here repeats the
                ' same database update, up to four times in one UpdateMSMQ call.
                UpdatexNeutrino(oUpdateStatus, iMSMQType)  ''Update xNeutrino DB 
                ' Set True whatever UpdatexNeutrino returns, so a refused database update still
                ' counts as sent.
                oRetResponse.bStatus = True
            Else
                ' Any other client type sends nothing and reports False.
                oRetResponse.bStatus = False
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            oRetResponse.bStatus = False
            ' Returns the same object with bStatus forced to False.
            Return oRetResponse
        End Try
        Return oRetResponse
    End Function

#End Region


#Region "Publish MSMQ For Bright"
    ''' <summary>
    ''' Builds a pipe-delimited text record and wraps it in a binary message. The fields are
    ''' positional: adding or removing a pipe shifts every later field the receiver reads, so edit
    ''' placeholders in place.
    ''' </summary>
    Private Sub ProcessMSMQVer91XBPT(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal iMSMQType As Short)
        Try
            ' A new queue object is made on every call, and each call connects afresh through
            ' Connectnetz_in.
            Dim oMSMQ As New clsMSMQ
            Dim dealerID As String = ""
            Dim dDeposit As Double

            Dim stLimitUpdate As LimitStructure.mdlStructureServer.MSMQUploadComm
            Dim stLimitUpdate2 As LimitStructure.mdlStructureServer.MSMQUpload
            ' The client code is trimmed twice, and the resulting key must match the map exactly,
            ' including case.
            If oMSMQ.Connectnetz_in(GetMSMQIP(CType(oUpdateStatus.ClientCode.Trim.ToString.Trim, String))) Then
                ' Each placeholder occurs once, and String.Replace swaps every occurrence, so each
                ' Replace fills exactly one field. A placeholder that no branch replaces is sent
                ' as its literal text.
                Dim sLimitMsg As String = "2|<DealerID>|<GroupCode>|<Deposit>|||||<Periodicity>|||||<GrExpMult>|-1|<NetExposureMult>|<NetExposure>|-1|-1|-1|-1|-1|-1|0|-1|0.75|<MTMLimit>|<CombLimit>|<InitMgnLimit>|-1|<MaxSingleTrLimit>|<MaxSingleTrQty>|<MinOrderValue>|<MinOrderQty>|<RetainMult>|0|0|<GrossChk>|0|"

                ' Reset to 0, so a type outside 1 to 4 writes 0 into the Deposit field.
                dDeposit = 0
                Dim sPeriodicity As String = String.Empty
                ' Worked example for type 1: client "AB12", group "G1" and M2MLimitCash 5000 give
                ' a record starting "2|AB12|G1|5000|||||35|".
                If iMSMQType = 1 Then
                    ' Evaluates to "35"; type 3 uses the same value.
                    sPeriodicity = CType(33 + 2, String)
                    ' dDeposit is the amount written into the <Deposit> field. Type 4 takes
                    ' FNOOption, the same amount as type 3.
                    dDeposit = oUpdateStatus.AppLimit.M2MLimitCash
                    ' An empty replacement leaves two pipes side by side, so the field is present
                    ' but blank.
                    sLimitMsg = sLimitMsg.Replace("<InitMgnLimit>", "")
                    ' Types 1 to 3 fill these fields with the same values. They differ only in
                    ' periodicity, the deposit source and InitMgnLimit.
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrLimit>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderValue>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposureMult>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposure>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<RetainMult>", "0")
                    sLimitMsg = sLimitMsg.Replace("<CombLimit>", "1")
                ElseIf iMSMQType = 2 Then

                    ' Evaluates to "16".
                    sPeriodicity = CType(12 + 4, String)
                    ' Type 2 takes M2MlimitFno as the Deposit amount.
                    dDeposit = oUpdateStatus.AppLimit.M2MlimitFno

                    sLimitMsg = sLimitMsg.Replace("<InitMgnLimit>", "")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrLimit>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderValue>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposureMult>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposure>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<RetainMult>", "0")
                    sLimitMsg = sLimitMsg.Replace("<CombLimit>", "1")

                ElseIf iMSMQType = 3 Then    ' FnoOptions

                    sPeriodicity = CType(33 + 2, String)
                    dDeposit = oUpdateStatus.AppLimit.FNOOption
                    ' Type 3 writes the option limit twice, into Deposit and into InitMgnLimit.
                    ' CDbl widens it before ToString, so it is formatted with the same culture
                    ' rules as Deposit.
                    sLimitMsg = sLimitMsg.Replace("<InitMgnLimit>", CDbl(oUpdateStatus.AppLimit.FNOOption).ToString())
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrLimit>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderValue>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposureMult>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposure>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<RetainMult>", "0")
                    sLimitMsg = sLimitMsg.Replace("<CombLimit>", "1")
                ElseIf iMSMQType = 4 Then    ' ExposureLimit
                    ' Evaluates to "3".
                    sPeriodicity = CType(1 + 2, String)
                    dDeposit = oUpdateStatus.AppLimit.FNOOption
                    ' Type 4 fills InitMgnLimit with -1 instead of an amount.
                    sLimitMsg = sLimitMsg.Replace("<InitMgnLimit>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrLimit>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderValue>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposureMult>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposure>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<RetainMult>", "0")
                    ' CombLimit is -1 for type 4 and for any other type, against 1 for types 1 to
                    ' 3.
                    sLimitMsg = sLimitMsg.Replace("<CombLimit>", "-1")
                Else
                    ' Types outside 1 to 4 take periodicity 9, leave dDeposit at 0 and leave
                    ' InitMgnLimit unreplaced.
                    sPeriodicity = CType(9, String)
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrLimit>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MaxSingleTrQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderValue>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MinOrderQty>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposureMult>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<NetExposure>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<RetainMult>", CInt(0).ToString())
                    sLimitMsg = sLimitMsg.Replace("<CombLimit>", "-1")
                End If
                ' The dealer field takes the trimmed client code.
                sLimitMsg = sLimitMsg.Replace("<DealerID>", oUpdateStatus.ClientCode.Trim)
                ' GroupID is trimmed. A Nothing GroupID throws here, and the message is not sent.
                sLimitMsg = sLimitMsg.Replace("<GroupCode>", oUpdateStatus.GroupID.Trim)
                ' Double.ToString follows the current culture. Under a culture that uses a comma
                ' as the decimal separator, 2500.5 is written as "2500,5" inside this pipe record.
                sLimitMsg = sLimitMsg.Replace("<Deposit>", dDeposit.ToString)
                ' sPeriodicity is already a String, so ToString returns it unchanged.
                sLimitMsg = sLimitMsg.Replace("<Periodicity>", sPeriodicity.ToString)

                ' GrExpMult is -1 for every type.
                sLimitMsg = sLimitMsg.Replace("<GrExpMult>", "-1")
                sLimitMsg = sLimitMsg.Replace("<GrExpLimit>", (dDeposit * 1).ToString)

                ' Types 1, 2 and 3 all write -1 for GrossChk and leave MTMLimit blank.
                If iMSMQType = 1 Then
                    sLimitMsg = sLimitMsg.Replace("<GrossChk>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MTMLimit>", "")
                ElseIf iMSMQType = 3 Then
                    sLimitMsg = sLimitMsg.Replace("<GrossChk>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MTMLimit>", "")
                ElseIf iMSMQType = 2 Then
                    sLimitMsg = sLimitMsg.Replace("<GrossChk>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MTMLimit>", "")
                ElseIf iMSMQType = 6 Then
                    sLimitMsg = sLimitMsg.Replace("<GrossChk>", "0")
                    sLimitMsg = sLimitMsg.Replace("<MTMLimit>", "-1")
                Else
                    sLimitMsg = sLimitMsg.Replace("<GrossChk>", "-1")
                    sLimitMsg = sLimitMsg.Replace("<MTMLimit>", "-1")
                End If

                ' Types 1 to 3 use MSMQUploadComm and every other type uses MSMQUpload. Both get
                ' the same header values.
                If (iMSMQType = 1 Or iMSMQType = 2 Or iMSMQType = 3) Then
                    stLimitUpdate = New LimitStructure.mdlStructureServer.MSMQUploadComm()
                    ' TimeStamp takes the local clock time at the moment the message is built.
                    stLimitUpdate.MsgHdr.TimeStamp = Now
                    ' All three text-record senders in this class use this same message code.
                    stLimitUpdate.MsgHdr.MsgCode = 30235
                    ' Marshal.SizeOf measures the structure's unmanaged layout, so MsgLength
                    ' follows the declared field sizes, not the length of the text in UploadData.
                    ' The Short conversion throws if that size exceeds 32767.
                    stLimitUpdate.MsgHdr.MsgLength = CType(System.Runtime.InteropServices.Marshal.SizeOf(stLimitUpdate), Short)

                    ' UploadType 2 matches ProcessMSMQVer91XC; ProcessMSMQVer91X uses 4.
                    stLimitUpdate.UploadType = 2
                    stLimitUpdate.MsgIdentifier = 0
                    stLimitUpdate.UploadData = sLimitMsg
                    ' The structure is converted to bytes before the log line is written, so the
                    ' log shows the same header values that are sent.
                    Dim b() As Byte = LimitStructure.mdlCommon.Struct2Bytes(stLimitUpdate)
                    ' dealerID stays empty, so the label passed on is the client code followed by
                    ' a bare "|". The log line is written before Send, so it appears even when the
                    ' send fails.
                    CreateMsMQFile(stLimitUpdate, CType(oUpdateStatus.ClientCode.Trim.ToString(), String) & "|" & dealerID.Trim, CType(oUpdateStatus.GroupID.ToString, String))
                    ' Send's Boolean is the only result handed back to UpdateMSMQReq.
                    m_bQueueSent = oMSMQ.Send(b, "LimitUpdate")
                Else
                    ' Type 4 and any other type outside 1 to 3 take this branch and use the
                    ' MSMQUpload structure.
                    stLimitUpdate2 = New LimitStructure.mdlStructureServer.MSMQUpload()
                    stLimitUpdate2.MsgHdr.TimeStamp = Now
                    stLimitUpdate2.MsgHdr.MsgCode = 30235
                    stLimitUpdate2.MsgHdr.MsgLength = CType(System.Runtime.InteropServices.Marshal.SizeOf(stLimitUpdate2), Short)
                    stLimitUpdate2.UploadType = 2
                    stLimitUpdate2.MsgIdentifier = 0
                    stLimitUpdate2.UploadData = sLimitMsg
                    Dim b() As Byte = LimitStructure.mdlCommon.Struct2Bytes(stLimitUpdate2)
                    CreateMsMQFile(stLimitUpdate2, CType(oUpdateStatus.ClientCode.Trim.ToString(), String) & "|" & dealerID.Trim, CType(oUpdateStatus.GroupID.ToString, String))
                    ' As in the other branch, the flag is set only when Send runs.
                    m_bQueueSent = oMSMQ.Send(b, "LimitUpdate")
                End If
            Else
                ' MsgBox blocks the calling thread until it is dismissed. The text shows the class
                ' field g_MSMQIP, which GetMSMQIP does not change, rather than the address the
                ' connect call used.
                MsgBox("Failed to connect to MSMQ on " & g_MSMQIP, MsgBoxStyle.Information, "Contoso Limit Desk")
            End If
        Catch ex As Exception
            ' After an error the flag keeps whatever UpdateMSMQReq preset.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the fixed binary LIMITUPDATE1 layout instead of a text record. Amounts are multiplied
    ''' by 100 before sending, so 1234.50 goes out as 123450.
    ''' </summary>
    Public Function UpdateMSMQ91(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal iMSMQType As Short) As FuncResponse
        ' Struct2Bytes turns this fixed-layout structure into the bytes that are sent.
        Dim LimitUpdates As LimitStructure.mdlStructureLimit.LIMITUPDATE1
        ' Starts with bStatus False and oRetObject Nothing.
        Dim oRetResponse As New FuncResponse
        ' Created before the Try so that the Catch can still log whatever fields were set before
        ' the error.
        LimitUpdates = New LimitStructure.mdlStructureLimit.LIMITUPDATE1
        Try
            Dim oMSMQ As New clsMSMQ
            ' Uses ConnectOrderResponse rather than the Connectnetz_in call the text-record
            ' senders use. The address comes from the same IP map.
            Dim b As Boolean = oMSMQ.ConnectOrderResponse(GetMSMQIP(oUpdateStatus.ClientCode.Trim.ToString()))
            Dim filename As String = ""
            If b Then

                ' The header code is fixed for every type.
                LimitUpdates.MsgHdr.MsgCode = 26001

                LimitUpdates.MsgHdr.MsgLength = CType(System.Runtime.InteropServices.Marshal.SizeOf(LimitUpdates), Short)


                ' Token, AdHocDeposit and the -1 limits below are the same for every type.
                LimitUpdates.Token = -9
                LimitUpdates.AdHocDeposit = 0.00
                LimitUpdates.NetPositionLimit = -1.0
                LimitUpdates.TurnoverLimit = -1.0
                LimitUpdates.PendingOrdersLimit = -1.0
                LimitUpdates.MaxSingleTransValue = -1.0
                ' NetQuantityLimit gets the integer -1, while the other limits get -1.0.
                LimitUpdates.NetQuantityLimit = -1
                ' Chr(0) ends the dealer and group text as null-terminated strings inside the
                ' structure.
                LimitUpdates.DealerId = oUpdateStatus.ClientCode.Trim + Chr(0)
                LimitUpdates.GroupId = oUpdateStatus.GroupID.Trim + Chr(0)
                ' Example: DepositCash 2000 gives Deposit 200000, and M2MLimitCash 750.25 gives
                ' MTMLossLimit 75025.
                If iMSMQType = 1 Then
                    LimitUpdates.Periodicity = 19
                    LimitUpdates.NetExposureLimit = oUpdateStatus.AppLimit.CashBuy * 100.0
                    LimitUpdates.NetSaleExposureLimit = oUpdateStatus.AppLimit.CashSell * 100.0
                    LimitUpdates.Deposit = oUpdateStatus.AppLimit.DepositCash * 100.0
                    LimitUpdates.MTMLossLimit = oUpdateStatus.AppLimit.M2MLimitCash * 100.0
                    LimitUpdates.IMLimit = -1.0
                    LimitUpdates.RetainMultiplier = 0

                ElseIf iMSMQType = 2 Then
                    ' Type 2 takes the margin, deposit and MTM amounts from the FNO fields.
                    LimitUpdates.Periodicity = 4095
                    LimitUpdates.NetExposureLimit = -1.0
                    LimitUpdates.IMLimit = oUpdateStatus.AppLimit.MarginFno * 100.0
                    If (oUpdateStatus.AppLimit.FNOExposure <> -1.0) Then
                        LimitUpdates.NetSaleExposureLimit = -1.0
                    Else
                        LimitUpdates.NetSaleExposureLimit = -1.0
                    End If
                    LimitUpdates.Deposit = oUpdateStatus.AppLimit.DepositFno * 100.0
                    ' A value of exactly -1 is passed through unscaled and anything else is
                    ' multiplied by 100, so -1 stays -1 and 500 becomes 50000.
                    If (oUpdateStatus.AppLimit.M2MlimitFno <> -1.0) Then
                        LimitUpdates.MTMLossLimit = oUpdateStatus.AppLimit.M2MlimitFno * 100.0
                    Else
                        LimitUpdates.MTMLossLimit = -1.0
                    End If
                    LimitUpdates.RetainMultiplier = 0
                ElseIf iMSMQType = 3 Then
                    ' Type 3 sends the option limit, scaled by 100, as NetExposureLimit and fixes
                    ' IMLimit at 1.
                    LimitUpdates.Periodicity = 9
                    LimitUpdates.NetExposureLimit = oUpdateStatus.AppLimit.FNOOption * 100.0
                    LimitUpdates.NetSaleExposureLimit = -1.0
                    LimitUpdates.Deposit = 0
                    LimitUpdates.MTMLossLimit = 0
                    LimitUpdates.IMLimit = 1
                    LimitUpdates.RetainMultiplier = 0
                End If
                ' Only type 1 sets GrossCheck to 1, and every type sets GrossExposureLimit to -1.
                If iMSMQType = 1 Then
                    LimitUpdates.GrossCheck = 1
                    LimitUpdates.GrossExposureLimit = -1.0
                Else
                    LimitUpdates.GrossCheck = 0
                    LimitUpdates.GrossExposureLimit = -1.0
                End If


                ' This overload only formats a text line and returns it. That text is what
                ' oRetObject carries back to the caller.
                filename = CreateMsMQFile(LimitUpdates, "MsMqCorrect.txt", oUpdateStatus.DocketNo, oUpdateStatus.ClientCode.ToString)
                oRetResponse.oRetObject = filename

                ' The structure is converted only after every field above is set.
                Dim b1 As Boolean = oMSMQ.Send(LimitStructure.mdlCommon.Struct2Bytes(LimitUpdates), "LimitUpdate")

                ' If the connection fails, bStatus stays False and oRetObject stays Nothing.
                If b1 Then
                    ' oRetObject holds the description text whether the send succeeds or fails.
                    oRetResponse.bStatus = True
                Else
                    oRetResponse.bStatus = False

                End If

            Else
                ' This message box blocks the calling thread until it is dismissed, and bStatus
                ' stays False.
                MsgBox("Failed to connect. g_MSMQIP is " & g_MSMQIP)
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            CreateMsMQFile(LimitUpdates, "MsMqwrong.txt", oUpdateStatus.DocketNo, oUpdateStatus.ClientCode.ToString)
            ' After a failure the caller gets bStatus False, with oRetObject set only if the
            ' description text had already been built.
            oRetResponse.bStatus = False
        End Try
        Return oRetResponse
    End Function

    ''' <summary>
    ''' Sends one fixed record shape whatever iMSMQType holds, because the type is not read here.
    ''' The deposit and MTM fields both take DepositFno, and the initial-margin field takes
    ''' M2MLimitCash.
    ''' </summary>
    Private Sub ProcessMSMQVer91XC(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal iMSMQType As Short)
        Try
            Dim oMSMQ As New clsMSMQ
            Dim dDeposit As Double
            ' The connection uses the trimmed client code as the key into the map.
            If oMSMQ.Connectnetz_in(GetMSMQIP(oUpdateStatus.ClientCode.Trim.ToString)) Then     'FOR LIMIT REQ MSMQ 
                ' This template has field positions of its own, different from the BPT record, and
                ' only the lines below fill its placeholders.
                Dim sLimitMsg As String = "2|<DealerID>|<GroupCode>|<Deposit>|||||<Periodicity>|||||<GrExpMult>|-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|<MTMLimit>|-1|<InitMgnLimit>|-1|-1|-1|-1|-1|<RetainMult>|0|0|<GrossChk>|"

                ' The Deposit field takes DepositFno, whatever the segment.
                dDeposit = oUpdateStatus.AppLimit.DepositFno

                sLimitMsg = sLimitMsg.Replace("<DealerID>", oUpdateStatus.ClientCode.Trim)
                sLimitMsg = sLimitMsg.Replace("<GroupCode>", oUpdateStatus.GroupID.Trim)
                sLimitMsg = sLimitMsg.Replace("<Deposit>", dDeposit.ToString)
                ' Periodicity is always "16" here.
                sLimitMsg = sLimitMsg.Replace("<Periodicity>", CType(16, String))

                ' RetainMult is 1 here, against 0 in the BPT record.
                sLimitMsg = sLimitMsg.Replace("<RetainMult>", CInt(1).ToString())

                sLimitMsg = sLimitMsg.Replace("<GrExpMult>", "-1")
                sLimitMsg = sLimitMsg.Replace("<GrExpLimit>", (dDeposit * 1).ToString)
                ' GrossChk is always 0 here.
                sLimitMsg = sLimitMsg.Replace("<GrossChk>", "0")
                sLimitMsg = sLimitMsg.Replace("<MTMLimit>", dDeposit.ToString)
                sLimitMsg = sLimitMsg.Replace("<InitMgnLimit>", CDbl(oUpdateStatus.AppLimit.M2MLimitCash).ToString())

                ' Only the MSMQUpload structure is used in this sender.
                Dim stLimitUpdate2 As LimitStructure.mdlStructureServer.MSMQUpload = New LimitStructure.mdlStructureServer.MSMQUpload()
                stLimitUpdate2.MsgHdr.TimeStamp = Now
                stLimitUpdate2.MsgHdr.MsgCode = 30235
                ' As in the BPT sender, MsgLength comes from the structure's declared size.
                stLimitUpdate2.MsgHdr.MsgLength = CType(System.Runtime.InteropServices.Marshal.SizeOf(stLimitUpdate2), Short)
                stLimitUpdate2.UploadType = 2
                stLimitUpdate2.MsgIdentifier = 0
                stLimitUpdate2.UploadData = sLimitMsg
                Dim b() As Byte = LimitStructure.mdlCommon.Struct2Bytes(stLimitUpdate2)
                ' The "--C" suffix sets these lines apart from the E-segment records written to
                ' the same daily file.
                CreateMsMQFileForEvlaLia(stLimitUpdate2, CType(oUpdateStatus.ClientCode.Trim.ToString() & "--C", String), CType(oUpdateStatus.GroupID.ToString, String))
                ' Sets the shared flag from Send, and UpdateMSMQReq reads it straight after.
                m_bQueueSent = oMSMQ.Send(b, "LimitUpdate")

            Else
                ' Blocks until dismissed, and the flag keeps its preset False.
                MsgBox("Failed to connect to MSMQ on " & g_MSMQIP, MsgBoxStyle.Information, "Contoso Limit Desk")
            End If


        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a five-field record (op code, dealer, group, periodicity and amount) and sends it
    ''' with UploadType 4 instead of 2. The amount is M2MLimitCash.
    ''' </summary>
    Private Sub ProcessMSMQVer91X(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal iMSMQType As Short)
        Try
            Dim oMSMQ As New clsMSMQ
            ' A failed connection is silent here: there is no message box and no log entry.
            If oMSMQ.Connectnetz_in(GetMSMQIP(oUpdateStatus.ClientCode.Trim.ToString)) Then     'FOR LIMIT REQ MSMQ 
                ' Five positional fields in this order. Changing the order shifts every field the
                ' receiver reads.
                Dim sLimitMsg As String = "<OpCode>|<DealerID>|<GroupCode>|<Periodicity>|<Deposit>"
                Dim sPeriodicity As String = String.Empty
                Dim dDeposit As Double
                dDeposit = oUpdateStatus.AppLimit.M2MLimitCash
                ' CInt rounds halves to the nearest even number, so an iAdHocLimit of 2.5 becomes
                ' op code 2 and 3.5 becomes 4.
                sLimitMsg = sLimitMsg.Replace("<OpCode>", CStr(CInt(oUpdateStatus.iAdHocLimit)).Trim)
                ' The dealer field is the trimmed client code.
                sLimitMsg = sLimitMsg.Replace("<DealerID>", oUpdateStatus.ClientCode.Trim)
                sLimitMsg = sLimitMsg.Replace("<GroupCode>", oUpdateStatus.GroupID.Trim)
                ' The amount is formatted with the current culture, as in the other senders.
                sLimitMsg = sLimitMsg.Replace("<Deposit>", dDeposit.ToString)
                ' If Segment is neither "E" nor "C", the periodicity field is left empty.
                ' UpdateMSMQReq calls this only when Segment is "E".
                If (oUpdateStatus.Segment.Trim = "E") Then
                    sPeriodicity = "35"
                End If
                If (oUpdateStatus.Segment.Trim = "C") Then
                    sPeriodicity = "16"
                End If
                ' An empty sPeriodicity leaves the fourth field blank.
                sLimitMsg = sLimitMsg.Replace("<Periodicity>", sPeriodicity)
                Dim stLimitUpdate2 As LimitStructure.mdlStructureServer.MSMQUpload = New LimitStructure.mdlStructureServer.MSMQUpload()
                ' The header is built the same way as in the other senders.
                stLimitUpdate2.MsgHdr.TimeStamp = Now
                stLimitUpdate2.MsgHdr.MsgCode = 30235
                stLimitUpdate2.MsgHdr.MsgLength = CType(System.Runtime.InteropServices.Marshal.SizeOf(stLimitUpdate2), Short)
                stLimitUpdate2.UploadType = 4
                stLimitUpdate2.MsgIdentifier = 0
                stLimitUpdate2.UploadData = sLimitMsg
                Dim b() As Byte = LimitStructure.mdlCommon.Struct2Bytes(stLimitUpdate2)
                ' There is no "--C" suffix, so these lines are the E-segment entries in the daily
                ' file.
                CreateMsMQFileForEvlaLia(stLimitUpdate2, CType(oUpdateStatus.ClientCode.Trim.ToString(), String), CType(oUpdateStatus.GroupID.ToString, String))
                ' The flag is set only when Send runs.
                m_bQueueSent = oMSMQ.Send(b, "LimitUpdate")

            Else

            End If


        Catch ex As Exception
            ' After an error the flag keeps its preset value.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " ChangePassword "
    ''' <summary>
    ''' bStatus True only means the procedure returned a row. Whether the password actually changed
    ''' is reported in the text of its "Msg" column.
    ''' </summary>
    Public Function ChangePassword(ByVal sUserID As String, ByVal sOldPwd As String, ByVal sNewPwd As String) As FuncResponse
        Try
            ' Starts with bStatus False.
            Dim oFuncResp As New FuncResponse
            Dim oClsADO As New ClassLibrary.clsADO

            With oClsADO
                .BuildNewSQLCommand("Proc_ChangePassword")
                ' Only the login id is trimmed. Both passwords are sent exactly as given, spaces
                ' included.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sUserID.Trim, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@OldPwd", sOldPwd, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@NewPwd", sNewPwd, ParameterDirection.Input)

                Dim odt As DataTable = .GetDataTableFromSP(ConnectionString)
                oFuncResp.bStatus = False
                If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    ' The Msg cell is assigned by implicit conversion. A DBNull there throws, and
                    ' the Catch returns the failure text.
                    oFuncResp.Msg = odt.Rows(0).Item("Msg")
                Else
                    ' With no row, the text carries a leading and a trailing space.
                    oFuncResp.Msg = " Unable to Change password "
                End If

            End With
            ' The local result is copied into the function result on both the success path and the
            ' no-row path.
            ChangePassword = oFuncResp
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' An exception returns the same text as the no-row case.
            Return New FuncResponse With {.bStatus = False, .Msg = " Unable to Change password "}
        End Try
    End Function

#End Region

#Region "UpdatexNeutrino"
    ''' <summary>
    ''' Sends M2MLimitCash as the ad hoc limit. iMSMQType is not read.
    ''' </summary>
    Public Function UpdatexNeutrino(ByVal oUpdateStatus As LimitStructure.mdlStructureServer.UpdateStatusHo, ByVal iMSMQType As Short) As FuncResponse
        ' Reset, so the Catch has a defined response to mark False.
        UpdatexNeutrino = New FuncResponse
        Try
            ' The whole response from UpdateNeutrinoDB becomes this method's result, Msg included.
            UpdatexNeutrino = UpdateNeutrinoDB(oUpdateStatus.ClientCode.Trim, oUpdateStatus.AppLimit.M2MLimitCash)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            UpdatexNeutrino.bStatus = False
            ' Reached only when something throws before UpdateNeutrinoDB returns, such as Trim on
            ' a Nothing ClientCode, since UpdateNeutrinoDB catches its own errors.
            Return UpdatexNeutrino
        End Try
    End Function
    ''' <summary>
    ''' As with ChangePassword, bStatus True means a row came back, and the outcome text is in Msg.
    ''' </summary>
    Public Function UpdateNeutrinoDB(ByVal sClientCode As String, ByVal iAdHocLmt As Double) As FuncResponse
        Try
            ' Starts with bStatus False.
            Dim oRetResponse As New FuncResponse
            Dim oClsADO As New ClassLibrary.clsADO
            With oClsADO
                .BuildNewSQLCommand("Proc_UpdateAdHocLmt")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
                ' The Double goes as a Money parameter, and the client code is trimmed before it
                ' is sent.
                .AddParameterToSQLCommand(SqlDbType.Money, "@iAdHocLmt", iAdHocLmt, ParameterDirection.Input)
                Dim odt As DataTable = .GetDataTableFromSP(ConnectionString)
                oRetResponse.bStatus = False
                If Not IsNothing(odt) Then
                    If odt.Rows.Count >= 1 Then
                        oRetResponse.bStatus = True
                        ' The procedure's Msg cell becomes the message. A DBNull there throws, and
                        ' the Catch returns a failure.
                        oRetResponse.Msg = odt.Rows(0).Item("Msg")
                    Else
                        ' An empty result and a Nothing result give different texts, and only the
                        ' empty case says "Unable".
                        oRetResponse.Msg = " Unable to Update xNeutrino DataBase"
                    End If
                Else
                    oRetResponse.Msg = " Update xNeutrino DataBase "
                End If

            End With
            UpdateNeutrinoDB = oRetResponse
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The exception text matches the Nothing-table text.
            Return New FuncResponse With {.bStatus = False, .Msg = " Update xNeutrino DataBase "}
        End Try
    End Function
#End Region

#Region " Check DB Connection "
    ''' <summary>
    ''' On success the setter stores the string returned by clsDB, so g_oClsUser is updated as well.
    ''' </summary>
    Public Function CheckConnection(ByVal sUDLFile As String) As FuncResponse
        Try
            Dim oDB As New clsDB
            ' clsDB performs the test, and its response is returned unchanged.
            Dim oRetFunc As FuncResponse = oDB.CheckConnection(sUDLFile)
            ' Only a True status replaces the stored string. A failed check leaves the previous
            ' connection string in place.
            If oRetFunc.bStatus = True Then
                ConnectionString = oRetFunc.oRetObject
            End If
            Return oRetFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' An exception leaves the stored string as it was.
            Return New FuncResponse With {.bStatus = False, .Msg = "Error Checking Database connection"}
        End Try
    End Function

    ''' <summary>
    ''' Checks database connection and tests 
    ''' </summary>
    ''' <returns> True if successful </returns>
    Public Function CheckConnection() As Boolean
        ' On an exception the result is the Boolean default, False.
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            ' Tests the field as it stands, which is whatever the constructor, the setter or the
            ' UDL check last stored.
            CheckConnection = oClsADO.CheckConnection(m_sConnStr)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "Login Routine"
#Region "Validate Login"


    ''' <summary>
    ''' Matches against the list's values, not its keys, scanning them one by one. A Nothing list
    ''' returns the Boolean default False, so with no session list nobody counts as logged in.
    ''' </summary>
    Private Function IsClientLoggedIn(ByVal ClientCode As String, ByVal g_alClients As SortedList) As Boolean
        Try
            ' Individual user can login only once 
            If Not IsNothing(g_alClients) Then
                ' IndexOfValue compares with Equals, so string matching is exact and
                ' case-sensitive. A stored "USER1" does not match a request for "user1".
                Return (g_alClients.IndexOfValue(ClientCode) > -1)
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Any error during the scan also reports the user as not logged in.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the procedure's result table, or Nothing on error. ValidateLogin reads its "status"
    ''' and "msg" columns. The local IP is sent as both ITs_IP and ClientIP.
    ''' </summary>
    Public Function ValidateUser(ByVal stReq As LimitStructure.mdlStructureServer.LoginRequest) As DataTable
        Try
            Dim bValidUser As Boolean = False
            Dim oClsADO As New ClassLibrary.clsADO

            With oClsADO
                .BuildNewSQLCommand(g_sSP_Proc_CheckLogin)
                ' These parameter names have no "@", unlike the other calls in this class, and are
                ' passed to clsADO as written.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "LoginID", stReq.UserID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "Password", stReq.Password, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MachineID", stReq.MachineID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ITs_IP", stReq.LocalIP, ParameterDirection.Input)
                ' PublicIP is sent as ServerIP.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ServerIP", stReq.PublicIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ClientIP", stReq.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MACADD", stReq.MACAddress, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "HDNo", stReq.HDSerialNumber, ParameterDirection.Input)

                ' The table is returned as is, with no row check; ValidateLogin reads Rows(0) from
                ' it.
                ValidateUser = .GetDataTableFromSP(m_sConnStr)

            End With
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function

#End Region

#Region "StoringIp addresses to verify"
    ''' <summary>
    ''' Storing all the Ip addresses in Hash table with key as client code
    ''' </summary>
    Public Sub StoreIpaddress()
        ' Clears the map before loading. During the load, and after a failed load, the map is
        ' empty and every client is treated as unmapped. Column 0 is the key and column 1 the
        ' address. When a client code repeats, the first row's address is kept.
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim odatatable As DataTable
            ' The map lives in mdlCommon, so clearing it here affects every reader of it, not just
            ' this instance.
            mdlCommon.g_htClientMapeedIpDetails.Clear()
            oClsADO.BuildNewSQLCommand("Proc_GetIpAddress")
            odatatable = oClsADO.GetDataTableFromSP(m_sConnStr)
            ' If the procedure returns Nothing, Rows throws, the error is logged and the map stays
            ' empty.
            If (odatatable.Rows.Count > 0) Then
                For i As Integer = 0 To odatatable.Rows.Count - 1
                    If Not (mdlCommon.g_htClientMapeedIpDetails.Contains(odatatable.Rows(i)(0).ToString())) Then
                        ' A DBNull address is stored as the empty string, because DBNull.ToString
                        ' returns "". That client then counts as mapped but yields an empty
                        ' address.
                        mdlCommon.g_htClientMapeedIpDetails.Add(odatatable.Rows(i)(0).ToString(), odatatable.Rows(i)(1).ToString())
                    End If
                Next
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Stores Login And Entity ids"

    ''' <summary>
    ''' Uses the same clear-then-load steps for login-to-entity ids. When a login repeats, the first
    ''' row is kept.
    ''' </summary>
    Public Sub StoreLoginEntityIds()
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim odatatable As DataTable
            ' Cleared first, as with the IP map, so the entity map is empty until the load
            ' finishes.
            mdlCommon.g_htClientMappedEntityDetails.Clear()
            oClsADO.BuildNewSQLCommand("Proc_getLoginEntityIds")
            odatatable = oClsADO.GetDataTableFromSP(m_sConnStr)
            ' No rows leaves the map empty and logs no error.
            If (odatatable.Rows.Count > 0) Then
                For i As Integer = 0 To odatatable.Rows.Count - 1
                    If Not (mdlCommon.g_htClientMappedEntityDetails.Contains(odatatable.Rows(i)(0).ToString())) Then
                        ' Column 0 is the key and column 1 the value, both converted to text.
                        mdlCommon.g_htClientMappedEntityDetails.Add(odatatable.Rows(i)(0).ToString(), odatatable.Rows(i)(1).ToString())
                    End If
                Next
            End If
        Catch ex As Exception
            ' A failure leaves the map cleared, or partly filled if the error comes in the middle
            ' of the loop.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Hashtable compares string keys with ordinal equality, so lookups are exact and
    ''' case-sensitive. Callers trim the code first.
    ''' </summary>
    Private Function IsIPmapped(ByVal sClientCode As String) As Boolean
        Try
            ' A Nothing key makes Hashtable.Contains throw. The error is logged and the function
            ' returns False.
            If (mdlCommon.g_htClientMapeedIpDetails.Contains(sClientCode)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Falls out with the Boolean default, False.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    Private Function GetMSMQIP(ByVal sClientCode As String) As String
        ' This local hides the public field of the same name. An unmapped client gives an empty
        ' string, and that is what the connect call then receives.
        Dim g_MSMQIP As String = String.Empty
        Try
            If (mdlCommon.g_htClientMapeedIpDetails.Contains(sClientCode)) Then
                ' The loaders store the value as text, so this conversion returns it unchanged.
                g_MSMQIP = CType(mdlCommon.g_htClientMapeedIpDetails.Item(sClientCode), String)
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        ' The address is returned untrimmed, exactly as it was loaded.
        Return g_MSMQIP
    End Function

    ''' <summary>
    ''' Performs the same load as StoreIpaddress and reports the result. It returns True only when
    ''' at least one row was loaded; an empty result returns False and leaves the map empty.
    ''' </summary>
    Public Function ReloadIpAddress() As Boolean
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim odatatable As DataTable
            ' Clears the shared map, so other readers see an empty map until the loop finishes.
            mdlCommon.g_htClientMapeedIpDetails.Clear()
            oClsADO.BuildNewSQLCommand("Proc_GetIpAddress")
            odatatable = oClsADO.GetDataTableFromSP(m_sConnStr)
            If (odatatable.Rows.Count > 0) Then
                For i As Integer = 0 To odatatable.Rows.Count - 1
                    ' The first row for a client code wins, and later duplicates are skipped.
                    If Not (mdlCommon.g_htClientMapeedIpDetails.Contains(odatatable.Rows(i)(0).ToString())) Then
                        mdlCommon.g_htClientMapeedIpDetails.Add(odatatable.Rows(i)(0).ToString(), odatatable.Rows(i)(1).ToString())
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' After an error the map may be empty or partly loaded.
            Return False
        End Try
    End Function
#End Region
#End Region
#Region "buildtree"

#Region "MisReportsSalesMis"

    Public Function PopulateMISData(ByVal sParentID As String) As FuncResponse
        ' Returned unchanged unless a table with rows comes back.
        PopulateMISData.Msg = "Unable to Process SalesMisBaseReport Tree Data "

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            oClsADO.BuildNewSQLCommand("Proc_SalesMisBaseReport")
            ' The parent id is sent untrimmed.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ParentID", sParentID, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' Zero rows counts as a failure.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                PopulateMISData.bStatus = True
                PopulateMISData.oRetObject = oDataTable
                PopulateMISData.Msg = ""
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
#End Region

#Region "GetAllEntityIds"

    Public Function GetEntityIds() As FuncResponse
        GetEntityIds.Msg = "Unable to Process GetEntityIds "
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' Parameterless. On success the table is returned whole.
            oClsADO.BuildNewSQLCommand("Proc_GetEntityMaster")
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' At least one row is required.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetEntityIds.bStatus = True
                GetEntityIds.oRetObject = oDataTable
                GetEntityIds.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
#End Region

    Public Function GetExch() As FuncResponse
        GetExch.Msg = "Unable to Process Get Exchanges "

        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' A parameterless procedure named inline.
            oClsADO.BuildNewSQLCommand("proc_GetExch")
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            ' Zero rows counts as a failure, and the preset text is returned.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetExch.bStatus = True
                GetExch.oRetObject = oDataTable
                GetExch.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function

#End Region

#Region "Brokerage"
    Public Function GetDesignationMasterData() As FuncResponse
        GetDesignationMasterData.Msg = "Unable to Process GetDesignationMasterData "
        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' Parameterless, and an empty result counts as a failure.
            oClsADO.BuildNewSQLCommand("Proc_GetDesigNation")
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetDesignationMasterData.bStatus = True
                GetDesignationMasterData.oRetObject = oDataTable
                GetDesignationMasterData.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' iTo and iFrom are Longs sent as BigInt; their encoding is a matter between the caller and
    ''' the procedure.
    ''' </summary>
    Public Function GetBrokData(ByVal sLineage As String, ByVal iTo As Long, ByVal iFrom As Long, ByVal Eth As Integer, ByVal sUserid As String) As FuncResponse
        GetBrokData.Msg = "Unable to Process GetBrokData "

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            oClsADO.BuildNewSQLCommand("Proc_MISSummary1")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", sLineage, ParameterDirection.Input)
            ' @To is added before @From.
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@To", iTo, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            ' The user id is sent untrimmed.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserID", sUserid, ParameterDirection.Input)
            ' @ETH is added only when Eth is not zero, so a 0 leaves that parameter out of the
            ' call entirely.
            If Eth = 0 Then
            Else
                oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@ETH", Eth, ParameterDirection.Input)
            End If
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)
            ' Zero rows counts as a failure.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetBrokData.bStatus = True
                GetBrokData.oRetObject = oDataTable
                GetBrokData.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Public Function GetRMPerfData(ByVal sLineage As String, ByVal iTo As Long, ByVal iFrom As Long, ByVal Eth As Integer, ByVal sUserID As String) As FuncResponse
        GetRMPerfData.Msg = "Unable to Process GetRMPerf "

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            ' The same parameters as GetBrokData, sent to a different procedure.
            oClsADO.BuildNewSQLCommand("Proc_MISSummary2")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", sLineage, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@To", iTo, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserID", sUserID, ParameterDirection.Input)

            ' As in GetBrokData, a zero Eth leaves @ETH out of the call.
            If Eth = 0 Then
            Else
                oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@ETH", Eth, ParameterDirection.Input)
            End If
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)
            ' Zero rows counts as a failure.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetRMPerfData.bStatus = True
                GetRMPerfData.oRetObject = oDataTable
                GetRMPerfData.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#Region "EntityDatewise"
    Public Function GetBrokDataEntityWise(ByVal oBrokGridDataReq As LimitStructure.mdlStructureSalesMis.BrokGridDataReq) As FuncResponse
        GetBrokDataEntityWise.Msg = "Unable to Process GetBrokDataEntityWise "
        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable

            ' Every value comes from the request structure, and there is no @ETH parameter here.
            oClsADO.BuildNewSQLCommand("Proc_MISSummaryExchWise")
            ' Designation is sent as @DesignationCode.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@DesignationCode", oBrokGridDataReq.Designation, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@To", oBrokGridDataReq.iTo, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", oBrokGridDataReq.iFrom, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", oBrokGridDataReq.Lineage, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserID", oBrokGridDataReq.UserID, ParameterDirection.Input)

            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)

            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetBrokDataEntityWise.bStatus = True
                GetBrokDataEntityWise.oRetObject = oDataTable
                GetBrokDataEntityWise.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
#End Region

    Public Function GetBrokDataExchWise(ByVal sLineage As String, ByVal iTo As Long, ByVal iFrom As Long, ByVal Eth As Integer, ByVal Exch As String) As FuncResponse
        ' The preset text names GetBrokDataDateWise, so on failure a caller sees the same text as
        ' that method gives.
        GetBrokDataExchWise.Msg = "Unable to Process GetBrokDataDateWise "

        Try

            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            oClsADO.BuildNewSQLCommand("Proc_MISSummary1Exch")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", sLineage, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@To", iTo, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            ' Adds @Exch and sends no @UserID, unlike GetBrokData.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", Exch, ParameterDirection.Input)
            ' As in GetBrokData, a zero Eth leaves @ETH out of the call.
            If Eth = 0 Then
            Else
                oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@ETH", Eth, ParameterDirection.Input)
            End If
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetBrokDataExchWise.bStatus = True
                GetBrokDataExchWise.oRetObject = oDataTable
                GetBrokDataExchWise.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

#Region "DateWise"
    Public Function GetBrokDataDateWise(ByVal oBrokGridDataReq As LimitStructure.mdlStructureSalesMis.BrokGridDataReq) As FuncResponse
        GetBrokDataDateWise.Msg = "Unable to Process GetBrokDataDateWise "

        Try
            Dim oClsADO As New ClassLibrary.clsADO
            Dim oDataTable As DataTable
            oClsADO.BuildNewSQLCommand("Proc_MISSummaryDateWise")
            ' EntityID goes as a VarChar @EntityID.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@EntityID", oBrokGridDataReq.EntityID, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@To", oBrokGridDataReq.iTo, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", oBrokGridDataReq.iFrom, ParameterDirection.Input)
            ' The user parameter is written "@USERID" here, as given.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@USERID", oBrokGridDataReq.UserID, ParameterDirection.Input)
            oDataTable = oClsADO.GetDataTableFromSP(m_sConnStr)
            ' Zero rows counts as a failure.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                GetBrokDataDateWise.bStatus = True
                GetBrokDataDateWise.oRetObject = oDataTable
                GetBrokDataDateWise.Msg = ""
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function
#End Region

#End Region

#Region "Intarnal Routines"

    ''' <summary>
    ''' Writes one text line per message to MSMQNewFile.txt in the startup folder, with null
    ''' characters removed from UploadData. Errors are logged and do not stop the send that follows.
    ''' </summary>
    Private Sub CreateMsMQFile(ByVal stLimit As LimitStructure.mdlStructureServer.MSMQUploadComm, ByVal sClientCode As String, ByVal sGroupid As String)
        ' Created before the Try, so only the formatting and the write are guarded.
        Dim oHWSerial As New ClassLibrary.clsFileIO
        Dim sDup As String = String.Empty
        Try

            ' One line holds the address, the header fields, the group and the payload. Null
            ' characters are stripped from the payload so they do not reach the file.
            sDup = "IP : " & GetMSMQIP(sClientCode) & "  TimeStamp  : " & stLimit.MsgHdr.TimeStamp.ToString & "  MsgCode  :" & stLimit.MsgHdr.MsgCode.ToString & _
                     "  MsgLength  :" & stLimit.MsgHdr.MsgLength.ToString & "  UploadType :" & stLimit.UploadType.ToString & "  MsgIdentifier " & stLimit.MsgIdentifier.ToString & _
                     "  Group ID  : " & sGroupid & "  UploadData :" & stLimit.UploadData.Replace(Chr(0), "") & vbCrLf

            ' Every call writes to the same MSMQNewFile.txt, which has no date in its name.
            oHWSerial.WriteToFile(Application.StartupPath & "\MSMQNewFile.txt", CType(sDup.ToString, String), False)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The same text format for the MSMQUpload structure; the two overloads differ only in the
    ''' parameter type.
    ''' </summary>
    Private Sub CreateMsMQFile(ByVal stLimit As LimitStructure.mdlStructureServer.MSMQUpload, ByVal sClientCode As String, ByVal sGroupid As String)
        Dim oHWSerial As New ClassLibrary.clsFileIO
        Dim sDup As String = String.Empty
        Try

            sDup = "IP : " & GetMSMQIP(sClientCode) & "  TimeStamp  : " & stLimit.MsgHdr.TimeStamp.ToString & "  MsgCode  :" & stLimit.MsgHdr.MsgCode.ToString & _
                    "  MsgLength  :" & stLimit.MsgHdr.MsgLength.ToString & "  UploadType :" & stLimit.UploadType.ToString & "  MsgIdentifier " & stLimit.MsgIdentifier.ToString & _
                    "  Group ID  : " & sGroupid & "  UploadData :" & stLimit.UploadData.Replace(Chr(0), "") & vbCrLf

            ' The same file as the other overload, so lines for both structures end up
            ' interleaved.
            oHWSerial.WriteToFile(Application.StartupPath & "\MSMQNewFile.txt", CType(sDup.ToString, String), False)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the same kind of line to a per-day file. Trim removes white space only, so null
    ''' characters in UploadData remain in this line.
    ''' </summary>
    Private Sub CreateMsMQFileForEvlaLia(ByVal stLimit As LimitStructure.mdlStructureServer.MSMQUpload, ByVal sClientCode As String, ByVal sGroupid As String)
        Dim sDup As String = String.Empty
        Try
            ' The group id and the payload are trimmed, and the address comes from GetMSMQIP on
            ' the trimmed code.
            sDup = "IP : " & GetMSMQIP(sClientCode.Trim.ToString) & "  TimeStamp  : " & stLimit.MsgHdr.TimeStamp.ToString & "  MsgCode  :" & stLimit.MsgHdr.MsgCode.ToString & _
                   "  MsgLength  :" & stLimit.MsgHdr.MsgLength.ToString & "  UploadType :" & stLimit.UploadType.ToString & "  MsgIdentifier " & stLimit.MsgIdentifier.ToString & _
                   "  Group ID  : " & sGroupid.Trim.ToString & "  UploadData :" & stLimit.UploadData.Trim.ToString & vbCrLf
            Dim oHWSerial As New ClassLibrary.clsFileIO
            ' The date is read at each call, so lines written after midnight go to the new day's
            ' file, unlike the log file name fixed at construction.
            oHWSerial.WriteToFile(Application.StartupPath & "\MSMQBang" & Now.ToString("yyyyMMdd") & ".txt", CType(sDup.ToString, String), False)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the description text and returns it. On an exception it returns the empty string.
    ''' </summary>
    Private Function CreateMsMQFile(ByVal LimitReq As LimitStructure.mdlStructureLimit.LIMITUPDATE1, ByVal filename As String, ByVal docket As Integer, ByVal sClientCode As String) As String
        ' Starts empty, and that is what the caller gets if formatting throws.
        Dim sDup As String = String.Empty

        Try
            ' Example: DealerId "AB12" plus Chr(0) is trimmed, but Trim does not remove the null,
            ' so the text still carries it after "AB12".
            sDup = "IP : " & GetMSMQIP(sClientCode.Trim.ToString) & " Docket No :" & docket.ToString & ",Token :" & LimitReq.Token.ToString & ",Periodicity :" & LimitReq.Periodicity.ToString & ",Deposit : " & LimitReq.Deposit.ToString & _
                    ",AdHocDeposit :" & LimitReq.AdHocDeposit.ToString & ",DealerId :" & LimitReq.DealerId.Trim.ToString & ", GroupId :" & LimitReq.GroupId.Trim.ToString & _
                    ",RetainMultiplier : " & LimitReq.RetainMultiplier.ToString & ",GrossCheck :" & LimitReq.GrossCheck.ToString & ",GrossExposureLimit : " & _
                    LimitReq.GrossExposureLimit.ToString & ",NetExposureLimit :" & LimitReq.NetExposureLimit.ToString & ",NetSaleExposureLimit : " & LimitReq.NetSaleExposureLimit.ToString & _
                    ",NetPositionLimit :" & LimitReq.NetPositionLimit.ToString & ",TurnoverLimit : " & LimitReq.TurnoverLimit.ToString & ",PendingOrdersLimit :" & LimitReq.PendingOrdersLimit.ToString & _
                    ",MTMLossLimit : " & LimitReq.MTMLossLimit.ToString & ",MaxSingleTransValue :" & LimitReq.MaxSingleTransValue.ToString & ",MaxSingleTransQty : " & LimitReq.MaxSingleTransQty.ToString & _
                    ",IMLimit :" & LimitReq.IMLimit.ToString & ",NetQuantityLimit : " & LimitReq.NetQuantityLimit.ToString

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        ' Returns the text without writing it anywhere; UpdateMSMQ91 places it in oRetObject.
        Return sDup
    End Function
#End Region

#End Region

#End Region

End Class
