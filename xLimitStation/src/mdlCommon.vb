' Holds the client's shared state as module globals: the login session record, the per-login limit
' tables, single instances of the main forms, report-mode enums and number formats. It also
' provides helpers used across the forms for logging, finding the local and public IP, and
' exporting a grid to Excel. The limit figures come from two hashtables:
' g_htLoginIDWiseLimitAmtClone keeps each login's total, and g_htLoginIDWiseLimitAmt keeps the
' remaining amount, which ChangeInLoginIdWiseLimitAmt reduces. ChangeInLoginIdWiseLimitAmt and
' SetUserIDWiseLimitAmt work out the availed amount as total minus remaining and write the totals
' into whichever limit forms are open and not disposed. Startup runs AppStartup, which sets the
' colour parameters through SetDefGblParams before it creates and shows the MDI main window.
Imports System
Imports System.Collections
Imports System.IO
Imports System.Data
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Imports C1.Win.C1FlexGrid


Public Module mdlCommon
    ''' <summary>
    ''' Log files go in a Logs folder under the executable's directory.
    ''' </summary>
    Private sLogFolder As String = Application.StartupPath & "\Logs"
    ''' <summary>
    ''' The date stamp is fixed when the module initializes, so a session that runs past midnight
    ''' keeps writing to the file named for its first day.
    ''' </summary>
    Private sErrLogFileName As String = sLogFolder & "\ServerLog" & Format$(Now, "yyyyMMdd") & ".txt"
    Public g_alxtb As New Hashtable
    Public g_ProductName As String = "xLimitStation" & Application.ProductName.Trim
    Public g_ProductVersion As String = Application.ProductVersion.Trim
    Public g_alReasons As New ArrayList
    ''' <summary>
    ''' Maps a trimmed login ID to its remaining limit; ChangeInLoginIdWiseLimitAmt lowers this
    ''' value as amounts are used.
    ''' </summary>
    Public g_htLoginIDWiseLimitAmt As New Hashtable
    ''' <summary>
    ''' Maps a trimmed login ID to its total limit; the code in this module only reads it, and uses
    ''' it as the base for availed-amount figures.
    ''' </summary>
    Public g_htLoginIDWiseLimitAmtClone As New Hashtable
    Public g_iGrossExposure As Integer
    Public g_iLimitExposure As Integer
    ''' <summary>
    ''' Each format string has a positive section and a negative section separated by a semicolon,
    ''' so negative values are shown in parentheses, for example -5 shows as (5).
    ''' </summary>
    Public Const cNUMFORMAT As String = "#0 ;(#0)"
    Public Const cAMTFORMAT As String = "##,##0.00 ;(##,##0.00)"
    ''' <summary>
    ''' Positive values show as whole percentages and negatives with two decimals, for example 0.25
    ''' gives 25% and -0.125 gives (12.50%).
    ''' </summary>
    Public Const cPERFORMAT As String = "#0% ;(#0.00%)"
    Public Const cDECFORMAT As String = "##,##0.000000 ;(##,##0.000000)"
    ''' <summary>
    ''' GlobalVars is a Structure, so assigning gblVar to another variable copies it; changes must
    ''' be made through gblVar itself to be seen elsewhere.
    ''' </summary>
    Public gblVar As GlobalVars
    Public g_sHAWKEYESERVER As String = "S"
    Public g_ClientName As String
    Public g_alHistoryDate As New ArrayList
    Public g_ClientType As String
    Public g_aFileNames() As String = {"ClassLibrary.dll", "C1.Common.dll", "C1.Win.C1FlexGrid.dll", "zlib.dll", "ClientServer.dll", "Settings.dat", "xtb.dll"}
    Public g_bRunningfromHawkeye As Boolean = False
    Public Enum eViewReportType
        NewLimitRequest = 0
        HoApproval = 1
    End Enum

    Public Enum eRepTypeHistory
        History = 0
        HistoryBP = 1
    End Enum

    Public Enum eMisReportType
        MisReport = 0
        ExchWiseMisReport = 1
        RMPerf = 2
    End Enum

    Public Enum eReportType
        RTEntityWise = 0
        RTDateWise = 1
    End Enum

    Public Enum TradeOrAZType
        TradeFile = 1
        AZCat = 2
    End Enum

    Public g_objLimitReqs As New clsLimitReqs
    Public g_objBranchMast As New clsBranchMast
    Public g_DesignationMaster As New SortedList
    Public g_htParentChild As New Hashtable
    Public g_htEntitysDetails As New Hashtable

    ''' <summary>
    ''' Pairs an entity's lineage string with its display name.
    ''' </summary>
    Public Structure EntityIDInfo
        Public sLieange As String
        Public sEntityName As String
    End Structure

    Public Enum eReqType
        YearTodate = 0
        MonthTODate = 1
        DateRange = 2
    End Enum

    Public Structure RTNodeClickInfo
        Public EntityID As String
        Public Eth As Integer
    End Structure

    ''' <summary>
    ''' Bundles one limit request with the raw bytes and file name of its attached image.
    ''' </summary>
    Public Structure DayReqWithChqImage
        Public LimitReq As LimitStructure.mdlStructureServer.ReqLimitData
        Public ImageData As Byte()
        Public ImageFileName As String
    End Structure

    'Declare Global Forms variable
    Public WithEvents g_objMDIMain As frmMDIClient
    Public WithEvents g_objfrmLogin As frmClientLogin
    Public WithEvents g_ofrmLimit As frmLimitStation
    Public WithEvents g_ofrmReqApproveByHo As frmReqApproveByHo
    Public WithEvents g_ofrmViewAllLimit As frmViewAllLimit
    Public WithEvents g_ofrmLimitHO As frmLimitStationForHo
    Public WithEvents g_ofrmIndLimitReq As frmIndLimitReq
    Public WithEvents g_ofrmUserIDWiseLimit As frmUserIDWiseLimit
    Public WithEvents g_ofrmLimitUpdationLog As frmLimitUpdationLog
    Public WithEvents g_ofrmMappedIPList As frmMappedIPList
    Public WithEvents g_ofrmDuplicateMappedIPDetails As frmDuplicateMappedIPDetails
    Public WithEvents g_ofrmLimitHistory As frmLimitHistory
    ''' <summary>
    ''' This shares its form class with g_ofrmLimitHistory, so the two variables can hold separate
    ''' windows of the same form; likewise the three frmSalesMisReport variables and the two
    ''' frmEntityWiseRevenueTracker variables.
    ''' </summary>
    Public WithEvents g_ofrmLimitHistoryBP As frmLimitHistory
    Public WithEvents g_ofrmAllClientMarginLedger As frmAllClientMarginLedger
    Public WithEvents g_ofrmSalesMisReport As frmSalesMisReport
    Public WithEvents g_ofrmExchWiseBaseReport As frmSalesMisReport
    Public WithEvents g_ofrmRMPerf As frmSalesMisReport
    Public WithEvents g_ofrmEntityWiseRevenueTracker As frmEntityWiseRevenueTracker
    Public WithEvents g_ofrmDateWiseRevenueTracker As frmEntityWiseRevenueTracker
    Public WithEvents g_ofrmChangePassword As frmChangePassword
    Public WithEvents g_ofrmTBGrid As FrmTBGrid
    Public WithEvents g_ofrmPredefinedReasons As frmPredefinedReasons
    Public g_sHawkeyeMenus As String
    Public g_StopWatch As Stopwatch
    ''' <summary>
    ''' Builds a timestamped message, and shows the plain message in a message box only when
    ''' DisplayMsg is True; any exception goes to ErrorLog.
    ''' </summary>
    Public Sub UpdateLog(ByVal Message As String, Optional ByVal DisplayMsg As Boolean = False)
        Try
            Dim sPrefix As String
            sPrefix = Format$(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")
            Dim msg As String
            msg = sPrefix & ":" & Message
            If (DisplayMsg = True) Then
                MsgBox(Message)
            End If
        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub
    ''' <summary>
    ''' The message box call after the If runs whatever DisplayMsg is, so the message is always
    ''' shown.
    ''' </summary>
    Public Sub UpdateLogForm(ByVal Message As String, Optional ByVal DisplayMsg As Boolean = False)
        Try
            Dim msg As String
            msg = Message
            If (DisplayMsg = True) Then
                MsgBox(msg)
            End If
            MsgBox(Message)
        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the Logs folder if it is missing and then writes the message with a trailing CRLF to
    ''' the dated log file.
    ''' </summary>
    Public Sub UpdateLogFile(ByVal Message As String)
        Try
            Dim objFileIO As New clsFileIO
            If Not Directory.Exists(sLogFolder) Then Directory.CreateDirectory(sLogFolder)
            objFileIO.WriteToFile(sErrLogFileName, Message & vbCrLf, False)
        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves this machine's host name and returns the first address in the resolver's list; it
    ''' returns an empty string if the lookup fails.
    ''' </summary>
    Public Function GetLocalIP() As String
        Try
            Return System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList(0).ToString
        Catch err As Exception
            ErrorLog(err)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Downloads a public IP lookup page into a temporary IP.txt in the startup folder, reads it,
    ''' and pulls out the address text. The result stays empty unless the marker text is found.
    ''' </summary>
    Public Function GetPublicIP() As String
        Dim oClient As New System.Net.WebClient
        GetPublicIP = String.Empty
        Dim sPath As String = Application.StartupPath & "\IP.txt"
        Dim FS As FileStream = Nothing
        Dim r As StreamReader = Nothing
        Try
            oClient.DownloadFile("http://www.whatismyip.com/", sPath)
            FS = New FileStream(sPath, FileMode.Open)
            r = New StreamReader(FS)
            Dim str As String = r.ReadToEnd
            Dim ipStartIndex As Integer = 0
            ' The marker is 19 characters long, so the address starts at ipStartIndex + 19 and
            ' runs up to the next "</h1>". For example, a marker at index 100 and "</h1>" at 131
            ' give the 12 characters from 119 to 130.
            ipStartIndex = str.IndexOf("Your IP Address Is ")
            If ipStartIndex <> -1 Then
                Dim ipEndIndex As Integer = str.IndexOf("</h1>", ipStartIndex)
                ' If "</h1>" is missing, ipEndIndex is -1 and the length is negative, so Substring
                ' throws; the Catch logs this and the function returns an empty string.
                Dim sLoginIP As String = str.Substring(ipStartIndex + 19, ipEndIndex - (ipStartIndex + 19))
                GetPublicIP = sLoginIP
            End If
        Catch err As Exception
            ErrorLog(err)
        Finally
            ' Closes the reader before its stream, then deletes the temporary file whether or not
            ' the read succeeded.
            If Not r Is Nothing Then r.Close()
            If Not FS Is Nothing Then FS.Close()
            If File.Exists(sPath) Then Kill(sPath)
        End Try
    End Function

    ''' <summary>
    ''' Compares with "true" ignoring case, so "TRUE" and "True" give True, while Nothing, "yes" or
    ''' "1" give False.
    ''' </summary>
    Public Function GetBooleanValue(ByVal pValue As String) As Boolean
        If pValue Is Nothing Then
            Return False
        End If
        Return String.Compare(pValue, "true", True) = 0
    End Function

    Public Function GetBooleanValue(ByVal pValue As Boolean) As Boolean
        Return pValue
    End Function
    ''' <summary>
    ''' Takes Amt away from the login's remaining limit, for example 100000 - 25000 leaves 75000,
    ''' and then updates the labels on the open limit forms. Nothing happens for a login ID that is
    ''' not in the table.
    ''' </summary>
    Public Sub ChangeInLoginIdWiseLimitAmt(ByVal Amt As Long, ByVal sLoginid As String)
        Try
            Dim lAvailLmt As Long
            Dim lBackUpLoginIDWiseLimitAmt As Long
            Dim lLimitAvailed As Long

            If g_htLoginIDWiseLimitAmt.Contains(sLoginid.Trim) = True Then
                lBackUpLoginIDWiseLimitAmt = g_htLoginIDWiseLimitAmt(sLoginid.Trim)
                lAvailLmt = lBackUpLoginIDWiseLimitAmt - Amt
                g_htLoginIDWiseLimitAmt(sLoginid.Trim) = lAvailLmt
                If Not g_ofrmLimit Is Nothing AndAlso Not g_ofrmLimit.IsDisposed = True Then
                    g_ofrmLimit.tlpAvailableLimit.Text = "Available Limit :" & lAvailLmt.ToString
                    ' The availed amount is the current user's total from the clone table minus
                    ' the new remaining value; for a total of 100000 this shows 25000.
                    lLimitAvailed = (GetLoginIDWiseLimitAmt() - lAvailLmt)
                    g_ofrmLimit.tlpLimitAvailed.Text = "Limit Availed :" & lLimitAvailed.ToString
                End If
                If Not g_ofrmViewAllLimit Is Nothing AndAlso Not g_ofrmViewAllLimit.IsDisposed = True Then
                    g_ofrmViewAllLimit.tlpAvailableLimit.Text = "Available Limit" & lAvailLmt.ToString
                    lLimitAvailed = (GetLoginIDWiseLimitAmt() - lAvailLmt)
                    g_ofrmViewAllLimit.tlpLimitAvailed.Text = "Limit Availed :" & lLimitAvailed.ToString
                End If
            End If
        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the total limit for the logged-in user (gblVar.UserID) and returns 0 if that user
    ''' is not in the table or the lookup throws.
    ''' </summary>
    Public Function GetLoginIDWiseLimitAmt() As Long
        Try
            If g_htLoginIDWiseLimitAmtClone.Contains(gblVar.UserID.Trim) Then
                Return g_htLoginIDWiseLimitAmtClone(gblVar.UserID.Trim)
            End If
            Return 0
        Catch err As Exception
            ErrorLog(err)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same as GetLoginIDWiseLimitAmt but reads the remaining-limit table instead of the totals
    ''' table.
    ''' </summary>
    Public Function GetLoginIDWiseLimitUpdatedAmt() As Long
        Try
            If g_htLoginIDWiseLimitAmt.Contains(gblVar.UserID.Trim) Then
                Return g_htLoginIDWiseLimitAmt(gblVar.UserID.Trim)
            End If
            Return 0
        Catch err As Exception
            ErrorLog(err)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Walks every login in the totals table. It updates the current user's labels on the two limit
    ''' forms and passes each login's figures to the user-ID-wise form.
    ''' </summary>
    Public Sub SetUserIDWiseLimitAmt()
        Try
            Dim lLimitDisplayed As Long
            Dim lAvailedLimit As Long
            Dim sLoginIds() As String
            ' The keys are copied into an array before the loop, so the loop does not enumerate
            ' the hashtable directly. An empty table gives a zero-length array and the loop does
            ' nothing.
            ReDim sLoginIds(g_htLoginIDWiseLimitAmtClone.Count - 1)
            g_htLoginIDWiseLimitAmtClone.Keys.CopyTo(sLoginIds, 0)
            For Each sLoginID As String In sLoginIds
                ' Availed is total minus remaining, for example 500000 - 320000 = 180000;
                ' available is then shown as total minus availed, which is 320000.
                lAvailedLimit = GetLoginIDWiseLimitAmt(sLoginID.Trim()) - GetLoginIDWiseLimitAmtOFTheDay(sLoginID.Trim)
                lLimitDisplayed = GetLoginIDWiseLimitAmt(sLoginID.Trim())
                If Not g_ofrmLimit Is Nothing AndAlso Not g_ofrmLimit.IsDisposed = True Then
                    If gblVar.UserID.Trim() = sLoginID.Trim() Then
                        g_ofrmLimit.tlpTotalLimit.Text = "Total Limit :" & GetLoginIDWiseLimitAmt(sLoginID).ToString
                        g_ofrmLimit.tlpAvailableLimit.Text = "Available Limit :" & (lLimitDisplayed - lAvailedLimit).ToString
                        g_ofrmLimit.tlpLimitAvailed.Text = "Limit Availed :" & lAvailedLimit.ToString
                    End If
                End If
                If Not g_ofrmViewAllLimit Is Nothing AndAlso Not g_ofrmViewAllLimit.IsDisposed = True Then
                    If gblVar.UserID.Trim() = sLoginID.Trim() Then
                        g_ofrmViewAllLimit.tlpTotalLimit.Text = "Total Limit :" & GetLoginIDWiseLimitAmt(sLoginID).ToString
                        g_ofrmViewAllLimit.tlpAvailableLimit.Text = "Available Limit" & (lLimitDisplayed - lAvailedLimit).ToString
                        g_ofrmViewAllLimit.tlpLimitAvailed.Text = "Limit Availed :" & lAvailedLimit.ToString
                    End If
                End If
                If Not g_ofrmUserIDWiseLimit Is Nothing AndAlso Not g_ofrmUserIDWiseLimit.IsDisposed = True Then
                    ' Passes the same total twice, once from the direct lookup and once as
                    ' lLimitDisplayed.
                    g_ofrmUserIDWiseLimit.ReloadLimitAmt(sLoginID.Trim, GetLoginIDWiseLimitAmt(sLoginID), lLimitDisplayed)
                End If
            Next
        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for a file name, then selects rows of the grid in blocks of 65535 and saves each block
    ''' as its own sheet, which fits the row limit of the .xls format.
    ''' </summary>
    Public Sub SaveExcel(ByVal Grid As C1FlexGrid)
        Try
            Dim cellRange As C1.Win.C1FlexGrid.CellRange
            Dim iExcelRows As Integer
            Dim MyExcel As C1FlexGrid
            Dim sExcelFileName, sExcelFileExt As String
            Dim i As Integer
            Dim dlgSaveExcel As New SaveFileDialog
            Dim sSavePath As String = Application.StartupPath & "\FileData"

            dlgSaveExcel.InitialDirectory = sSavePath
            If Directory.Exists(sSavePath) = False Then
                Directory.CreateDirectory(sSavePath)
            End If

            dlgSaveExcel.DefaultExt = ".xls"
            dlgSaveExcel.Title = "Save As Excel"
            dlgSaveExcel.Filter = "Excel files (*.xls)|*.xls"
            If dlgSaveExcel.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                cellRange = New C1.Win.C1FlexGrid.CellRange
                sExcelFileName = ""
                sExcelFileExt = ""
                ' Integer division gives the number of full 65535-row blocks; for example, 70000
                ' rows gives 1 and 40000 rows gives 0.
                iExcelRows = Grid.Rows.Count \ 65535
                If (iExcelRows = 0) Then
                    ' InStrRev is 1-based, so the name is everything before the last dot and the
                    ' extension starts at that dot. Joining them gives back the chosen path. A
                    ' path with no dot makes Substring throw, and ErrorLog catches it.
                    sExcelFileName = dlgSaveExcel.FileName.Substring(0, InStrRev(dlgSaveExcel.FileName, ".") - 1).ToString()
                    sExcelFileExt = dlgSaveExcel.FileName.Substring(InStrRev(dlgSaveExcel.FileName, ".") - 1)
                    ' With fewer than 65535 rows this selects row 1 through the last row and all
                    ' columns, then saves the selection together with the fixed cells as Sheet1.
                    cellRange = Grid.GetCellRange((iExcelRows * 65535) + 1, 0, Math.Min(((iExcelRows + 1) * 65535) - 1, Grid.Rows.Count - 1), Grid.Cols.Count - 1)
                    Grid.Select(cellRange, False)
                    Grid.SaveExcel(sExcelFileName & sExcelFileExt, "Sheet1", FileFlags.IncludeFixedCells Or FileFlags.SelectedRowsOnly)
                Else
                    ' With 70000 rows, pass 0 selects rows 1 to 65535 as Sheet1, and pass 1
                    ' selects rows 65536 to 69999 as Sheet2.
                    For i = 0 To iExcelRows
                        sExcelFileName = dlgSaveExcel.FileName.Substring(0, InStrRev(dlgSaveExcel.FileName, ".") - 1)
                        sExcelFileExt = dlgSaveExcel.FileName.Substring(InStrRev(dlgSaveExcel.FileName, ".") - 1)
                        cellRange = Grid.GetCellRange((i * 65535) + 1, 0, Math.Min((i + 1) * 65535, Grid.Rows.Count - 1), Grid.Cols.Count - 1)
                        Grid.Select(cellRange, False)
                        Grid.SaveExcel(sExcelFileName & sExcelFileExt, "Sheet" & (i + 1).ToString, FileFlags.IncludeFixedCells Or FileFlags.SelectedRowsOnly)
                    Next
                End If
            End If
        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub
    ''' <summary>
    ''' Overload that looks up any given login's total limit after trimming it, and returns 0 if the
    ''' login is absent or the lookup fails.
    ''' </summary>
    Public Function GetLoginIDWiseLimitAmt(ByVal sLoginId As String) As Long
        Try
            If g_htLoginIDWiseLimitAmtClone.Contains(sLoginId.Trim) Then
                Return g_htLoginIDWiseLimitAmtClone(sLoginId.Trim)
            End If
            Return 0
        Catch err As Exception
            ErrorLog(err)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Checks the key against the totals table and returns the value from the remaining-limit
    ''' table; SetUserIDWiseLimitAmt uses it as the remaining amount.
    ''' </summary>
    Public Function GetLoginIDWiseLimitAmtOFTheDay(ByVal sLoginId As String) As Long
        Try
            If g_htLoginIDWiseLimitAmtClone.Contains(sLoginId.Trim) Then
                Return g_htLoginIDWiseLimitAmt(sLoginId.Trim)
            End If
            Return 0
        Catch err As Exception
            ErrorLog(err)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Loads the colour and branding settings from ColorDef.dat when the file exists and has at
    ''' least one entry, and uses the first entry and returns. Otherwise it fills in the built-in
    ''' defaults below.
    ''' </summary>
    Public Sub SetDefGblParams()
        Try
            Dim sFIleName As String = Application.StartupPath & "\ColorDef.dat"
            Dim bFileExists As Boolean = File.Exists(sFIleName)
            If bFileExists = True Then
                Dim objFIleIO As New clsFileIO
                Dim alColorSettings As New ArrayList
                objFIleIO.ReadFile2ArrList(sFIleName, alColorSettings)
                ' A file that exists but reads back empty falls through to the defaults rather
                ' than leaving gblParam unset.
                If Not alColorSettings Is Nothing AndAlso alColorSettings.Count > 0 Then
                    gblParam = alColorSettings(0)
                    Exit Sub
                End If
            End If

            ' Built-in defaults: menu-bar and item-bar gradient, hover, selection and text
            ' colours, then the background colours for grids, the MDI window, forms, buttons,
            ' combos and group boxes.
            gblParam.Name = "Lorsadex Technologies Pvt Ltd"
            gblParam.ShortName = "Lorsadex"

            gblParam.MB.BkClr.Color1 = Color.FromArgb(249, 240, 149)
            gblParam.MB.BkClr.Color2 = Color.FromArgb(124, 94, 40)

            gblParam.MB.HoverClr.Color1 = Color.FromArgb(241, 248, 251)
            gblParam.MB.HoverClr.Color2 = Color.Orange

            gblParam.MB.SelClr.Color = Color.DarkGray
            gblParam.MB.TextClr.Color = Color.Black

            gblParam.IB.BkClr.Color1 = Color.FromArgb(249, 240, 149)
            gblParam.IB.BkClr.Color2 = Color.FromArgb(124, 94, 40)

            gblParam.IB.HoverClr.Color1 = Color.FromArgb(241, 248, 251)
            gblParam.IB.HoverClr.Color2 = Color.Orange

            gblParam.IB.SelClr.Color = Color.DarkGray
            gblParam.IB.TextClr.Color = Color.Black

            gblParam.MW_TBBkClr.Color = Color.FromArgb(249, 240, 149)
            gblParam.MW_EdColClr.Color = Color.FromArgb(251, 229, 127)
            gblParam.xtbBkClr.Color = Color.FromArgb(246, 217, 141)

            gblParam.xtbDisClr.Color = Color.FromArgb(221, 221, 221)
            gblParam.xtbGFClr.Color = Color.FromArgb(251, 229, 127)
            gblParam.xtbLkdClr.Color = Color.FromArgb(246, 217, 141)
            gblParam.xtbMFClr.Color = Color.FromArgb(246, 217, 141)

            gblParam.MDIBkClr.Color = Color.FromArgb(205, 180, 98)
            gblParam.FrmBkClr.Color = Color.FromArgb(246, 217, 141)
            gblParam.BtnBkClr.Color = Color.FromArgb(249, 240, 149)
            gblParam.CmbBkClr.Color = Color.FromArgb(232, 195, 91)
            gblParam.GrpBkClr.Color = Color.FromArgb(203, 165, 94)

        Catch err As Exception
            ErrorLog(err)
        End Try
    End Sub

    ''' <summary>
    ''' Sets gblParam before creating the main window, so the settings are in place when
    ''' frmMDIClient is constructed.
    ''' </summary>
    Public Sub AppStartup()
        Try
            SetDefGblParams()
            ' An existing, undisposed main window is reused and just shown again.
            If IsNothing(g_objMDIMain) OrElse g_objMDIMain.IsDisposed = True Then g_objMDIMain = New frmMDIClient
            g_objMDIMain.Show()
        Catch err As Exception
            ' Startup failures are shown to the user with the full exception text instead of being
            ' sent to ErrorLog.
            Dim msg As String
            msg = err.ToString
            MsgBox(msg)
        End Try
    End Sub
    ''' <summary>
    ''' Per-session login and connection details, including credentials, local and public IPs,
    ''' machine identifiers, the server address and port, and the login flags.
    ''' </summary>
    Public Structure GlobalVars
        Public UserID As String
        Public UserIDForRT As String
        Public Password As String
        Public PreLoginConnect As Boolean
        Public AppLoginStatus As Boolean
        Public ConnType As LimitStructure.mdlStructureServer.eConnType
        Public LocalIP As String
        Public PublicIP As String
        Public MACAddress As String
        Public ObtainingMachID As Boolean
        Public MachineID As String
        Public HDDSrNo As String
        Public ClientType As Integer
        Public VersionNo As String
        Public ServerPublicIP As String
        Public ServerLocalIP As String
        ''' <summary>
        ''' UInt16 limits the port to the valid range 0 to 65535.
        ''' </summary>
        Public Port As UInt16
        Public isTMDefined As Boolean
        Public isTM As Boolean
        Public isIDBound As Boolean
        Public ReConnection As Boolean
        Public LastLoginDt As Integer
    End Structure
    Public g_htLimitClosedClients As New Hashtable
    Public g_alColumn2Hide As New ArrayList
End Module
