' Defines the shared vocabulary for a limit-request exchange: enums for statuses, request bases,
' user levels and message codes, two date helpers, and fixed-layout structures that are marshalled
' to and from byte buffers. Each text field is a fixed-size ASCII byte array behind a property
' whose setter forces the string to exactly that width and whose getter turns the bytes back into
' a trimmed string. Amounts are kept as whole hundredths in integer fields and shown as Single or
' Double through properties that multiply or divide by 100. Paged replies wrap a Data array of
' cNoOfRecs fixed slots plus a PktCount, so every page of a given type has the same marshalled
' size. MSGHEADER pairs a 16-bit length with a MessageCodes value.
Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' As a Module, every enum, function and structure here is shared and can be used without
''' qualifying it by mdlStructureServer.
''' </summary>
Public Module mdlStructureServer

    ''' <summary>
    ''' Maps a status name back to its eStatus by comparing it with each member's ToString text,
    ''' which is the member name, so "PartlyApproved" returns 3. Only Pending, Approved,
    ''' PartlyApproved and Rejected are matched. Any other text, including "MorningLimit", "Created"
    ''' or Nothing, leaves the function without a Return, so it yields the enum default 0, which is
    ''' MorningLimit.
    ''' </summary>
    Public Function GetStatus(ByVal sStatus As String) As eStatus
        Try
            Select Case sStatus
                ' The case labels are built from the enum at run time, so renaming a member also
                ' changes which incoming string it accepts, and stored text written with the old
                ' name stops matching.
                Case eStatus.Pending.ToString
                    Return eStatus.Pending
                Case eStatus.Approved.ToString
                    Return eStatus.Approved
                Case eStatus.PartlyApproved.ToString
                    Return eStatus.PartlyApproved
                Case eStatus.Rejected.ToString
                    Return eStatus.Rejected
            End Select
        Catch ex As Exception
            ' An exception goes to ErrorLog and is not rethrown, so the caller still receives the
            ' default value 0 (MorningLimit) and cannot tell a failure from an unmatched name.
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' The Int16 base makes LoginRequest.ConnectionType a 2-byte field in the marshalled login
    ''' request.
    ''' </summary>
    Public Enum eConnType As Int16
        LAN = 0
        Internet = 1
        VSAT = 2
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so a zero-filled UserMenuResponse.UserType matches no named level.
    ''' The Integer base gives that field 4 bytes.
    ''' </summary>
    Public Enum eUserLevels As Integer
        Branch = 1
        HO = 2
        RISKHEAD = 3
        RISKMANAGER = 4
    End Enum
    ''' <summary>
    ''' Int16 base, so InitLimitData.Trading takes 2 bytes; a zero-filled record reads as Offline.
    ''' </summary>
    Public Enum eTrading As Int16
        Offline = 0
        Diet = 1
    End Enum
    ''' <summary>
    ''' Carried as 2-byte Int16 fields in ReqLimitData, UpdateStatusHo, HistoryLimitData,
    ''' AllDataViewReq and LimitApprovalStatusData. The numbers, not the names, travel, so both ends
    ''' must agree on each value, and a zero-filled record reads as MorningLimit.
    ''' </summary>
    Public Enum eStatus As Int16
        MorningLimit = 0
        Pending = 1
        Approved = 2
        PartlyApproved = 3
        Rejected = 4
        Created = 5 ' marks the client's detail rows under a request in the HO grid
    End Enum

    ''' <summary>
    ''' The Int32 base makes every RequestMode field 4 bytes wide, unlike the 2-byte eStatus field
    ''' next to it in ReqLimitData and HistoryLimitData.
    ''' </summary>
    Public Enum eRequestBasis As Int32
        Intraday = 0
        Delivery = 1
        Basis_of_Bank_Cheque = 2
        Addhoc = 3 ' HO's own ADD of an ad hoc limit
        Normal = 4 ' HO's own UPDATE of the limit
    End Enum
    ''' <summary>
    ''' Int16 base, giving InitLimitData.ClientType 2 bytes. eRequestBasis also has a member named
    ''' Normal, so code that refers to it must qualify it with the enum name.
    ''' </summary>
    Public Enum eClientType As Int16
        Normal = 0
        EAS = 1
        PVG = 2
    End Enum
    ''' <summary>
    ''' No member has the value 3. stMessageAll.iMsgTyp holds this enum as a 4-byte field.
    ''' </summary>
    Public Enum eMsgType As Int32
        Simple = 0
        SimpleWithFlash = 1
        Notification = 2
        Alert = 4
    End Enum
    ''' <summary>
    ''' Int32 base, so ReqLimitData.LimitReqType takes 4 bytes; a zero-filled record reads as
    ''' SendTOHo.
    ''' </summary>
    Public Enum eLimitReqType As Int32
        SendTOHo = 0
        DirectUpdate = 1
    End Enum

    ''' <summary>
    ''' Counts whole seconds from midnight, 1 January 1970 to dt using DateDiff. For example
    ''' DateSerial(1970, 1, 2) gives 86400, and a date before 1970 gives a negative count. No
    ''' time-zone adjustment is made. DateDiff returns a Long; a result outside Integer range
    ''' (roughly 68 years either side) fails the narrowing. The empty Catch then swallows the error
    ''' and no Return runs, so the caller gets 0, the same as the epoch itself.
    ''' </summary>
    Public Function SecondsFrom1970(ByVal dt As Date) As Integer
        Try
            Return DateDiff(DateInterval.Second, DateSerial(1970, 1, 1), dt)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Inverse of SecondsFrom1970: adds iSecs seconds to 1 January 1970, so 86400 gives 2 January
    ''' 1970 and 0 gives the epoch. If an exception occurs, the empty Catch leaves no Return, and
    ''' the default Date, midnight 1 January of year 1, comes back.
    ''' </summary>
    Public Function SecondsFrom1970toDt(ByVal iSecs As Integer) As Date
        Try
            Return DateAdd(DateInterval.Second, iSecs, DateSerial(1970, 1, 1))
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Each code is a UShort carried in MSGHEADER.MsgCd and ErrorMessage.MsgCode, so a value must
    ''' stay within 0 to 65535 and be unique. Two members with the same number could not be told
    ''' apart once received. Most client-server codes run consecutively from &amp;H36B1, with gaps
    ''' such as &amp;H36B2, &amp;H36CD and &amp;H36D9 to &amp;H36DC that carry no member.
    ''' </summary>
    Public Enum MessageCodes As UShort
        'Common Commands between Server to Server , Server to Client and vice versa
        VerNo = &HC 'Server to Server Message code
        PerformShutdown = &HD 'Server to Server Message code

        'Client - Server 
        Login = &H36B1
        LogOff = &H36B3
        UserRights = &H36B4
        BankDetails = &H36B5
        ClientBranchMapping = &H36B6
        ClientDetails = &H36B7
        ImageView = &H36B8
        NewLimit = &H36B9
        AddChequeImage = &H36BA
        NewLimitMCast = &H36BB

        'LIMIT TO BRANCH
        InitLimit = &H36BC
        DayLimitReq = &H36BD

        'LIMIT TO HO
        AllLimitHO = &H36BE
        HOLimitApproval = &H36BF
        HOLimitApprovalMCast = &H36C0

        Esclate = &H36C1
        StatusDetails = &H36C2

        CancelAddLimitReq = &H36C3 '<client>

        BranchDetails = &H36C4  '<server>

        'limit set by HO end

        UpdateStatusByHo = &H36C5 '<client>
        XtbToEnable = &H36C6 '<server>
        Column2Hide = &H36C7
        BothReqApproveByHo = &H36C8 '<client>
        NewLimitByHOMCast = &H36C9 '<server>
        Notification = &H36CA '<server>
        PredefinedReasons = &H36CB '<server>
        LoginIDWiseLimitAmt = &H36CC '<server>
        LimitUpdationLog = &H36CE '<server>

        GETMappedBrIPLIST = &H36CF '<server>
        ClientCodeManagerMismatch = &H36D0 '<server>
        GetLimitHistoryDate = &H36D1 '<client>
        GetHisToricalData = &H36D2 '<client>
        GetLimitHistoryDateWiseCCode = &H36D3  '<client>
        'GET LOGIN ID WISE LIMIT HISTORY DATA 
        GetLimitHistoryDateWiseCCodeBP = &H36D4  '<client>
        GetHisToricalDataBP = &H36D5 '<client>
        ServerConfig = &H36D6 '<server>
        LogoBig = &H36D7 '<server>
        LogoSmall = &H36D8 '<server>


        ''' <summary>
        ''' The password and error codes sit in a separate block, &amp;H3711 to &amp;H3713, above
        ''' the &amp;H36xx range.
        ''' </summary>
        PwdChangeResponse = &H3711
        PwdChangeRequest = &H3712 'to server, to client

        ErrorMsg = &H3713 'to server, to client

        ''' <summary>
        ''' The version and auto-update codes use their own block, &amp;H2736 to &amp;H2739, below
        ''' the &amp;H36xx range.
        ''' </summary>
        ClientVersionReq = &H2736
        ClientVersionRes = &H2737
        AutoUpdateReq = &H2738
        AutoUpdateResp = &H2739
        BrokingMIS = &H36DD
        ''' <summary>
        ''' Written in decimal: 14046 is &amp;H36DE, which fills the slot between BrokingMIS
        ''' (&amp;H36DD) and BrokGridData (&amp;H36DF).
        ''' </summary>
        GetEntityIds = 14046
        BrokGridData = &H36DF
        DesigNationMaster = &H36E0
        BrokGridDataEntityWise = &H36E1
        BrokGridDataDateWise = &H36E2
        BrokGridExchWiseData = &H36E3
        GetExchange = &H36E4
        ''' <summary>
        ''' Also decimal: 14053 is &amp;H36E5, the value right after GetExchange (&amp;H36E4). A
        ''' code added after it would start at &amp;H36E6 so that it does not collide with an
        ''' existing member.
        ''' </summary>
        RMPerf = 14053
    End Enum

#Region "Data Structure"
    ''' <summary>
    ''' One row of a per-login limit list. It holds a 10-byte ASCII login id followed by four 8-byte
    ''' Longs, 42 bytes in all, with Pack:=1 leaving no gaps. The offsets are 0 for the id, then 10,
    ''' 18, 26 and 34 for the numbers. The three amount properties store whole hundredths, so
    ''' setting LimitAmt to 2500.75 stores 250075, and reading it divides back to 2500.75.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LoginIdWiseLimitAmtData
        ''' <summary>
        ''' The getter below only works after the array exists, either from the setter or from
        ''' unmarshalling. On a freshly declared structure _LoginId is Nothing and
        ''' Encoding.GetString throws. The same applies to every byte-array getter in this module
        ''' except ClientVersion.FileName.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
       Private _LoginId As Byte()  '<server>
        ''' <summary>
        ''' The setter pads with spaces to 11 characters and then cuts at index 10, leaving exactly
        ''' 10 characters. Padding to one more than the width keeps String.Remove from throwing when
        ''' the value is already 10 long. For example, "AB12" becomes "AB12" plus six spaces, while
        ''' a 14-character id loses its last four. Passing Nothing throws at PadRight. The getter
        ''' drops NUL bytes from a zero-filled buffer and then trims off the space padding.
        ''' </summary>
        Public Property LoginId() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_LoginId).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                ' ASCII.GetBytes replaces characters outside the ASCII range with '?', so such
                ' text does not come back as it was written.
                _LoginId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Private _LimitAmt As Long  '<server>
        ''' <summary>
        ''' The multiplication by 100 happens in Single, which keeps only about seven significant
        ''' digits, so large amounts lose their last hundredths before the implicit conversion to
        ''' Long. Reading divides the Long by 100 as a Double and narrows the result to Single.
        ''' </summary>
        Public Property LimitAmt() As Single
            Get
                Return _LimitAmt / 100
            End Get
            Set(ByVal value As Single)
                _LimitAmt = value * 100
            End Set
        End Property

        Private _DayLimitAmt As Long  '<server>
        ''' <summary>
        ''' Uses the same hundredths scaling as LimitAmt. It is backed by _DayLimitAmt, and that
        ''' field's place between _LimitAmt and _ExposureAmt fixes its offset at byte 18.
        ''' </summary>
        Public Property DayLimitAppAmt() As Single
            Get
                Return _DayLimitAmt / 100
            End Get
            Set(ByVal value As Single)
                _DayLimitAmt = value * 100
            End Set
        End Property

        Private _ExposureAmt As Long  '<server>
        Public Property ExposureAmt() As Single
            Get
                Return _ExposureAmt / 100
            End Get
            Set(ByVal value As Single)
                _ExposureAmt = value * 100
            End Set
        End Property

        ''' <summary>
        ''' A raw 8-byte value with no scaling and no conversion property, unlike the three amounts
        ''' before it.
        ''' </summary>
        Public UpdatationTime As Long  '<server>
    End Structure

    ''' <summary>
    ''' Four bytes: MsgLen as an unsigned 16-bit count, so it cannot exceed 65535, followed by the
    ''' 2-byte MessageCodes value.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MSGHEADER
        Public MsgLen As UInt16
        Public MsgCd As MessageCodes
    End Structure

    ''' <summary>
    ''' One page of branch rows: 100 fixed BranchMasterData slots of 110 bytes each plus a 4-byte
    ''' PktCount, 11004 bytes when marshalled, however many slots hold real data.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BranchMaster


        ''' <summary>
        ''' SizeConst below reads this constant, so changing it changes the page size, and both ends
        ''' must use the same count.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As BranchMasterData  '<server>
        Public PktCount As Integer  '<server>
    End Structure

    ''' <summary>
    ''' Uses Pack:=2 instead of 1. The 4-byte type is followed by 1023 message bytes and 10 login-id
    ''' bytes, 1037 bytes in all, which marshalling rounds up to an even 1038 with one trailing pad
    ''' byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMessageAll
        Public iMsgTyp As eMsgType 'size=4
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1023)> Private m_Msg() As Byte
        ''' <summary>
        ''' The width is 1023, so the setter pads to 1024 and cuts at 1023. The getter neither
        ''' removes NULs nor trims, so the returned string is always 1023 characters, with trailing
        ''' spaces or zero characters that callers have to strip themselves.
        ''' </summary>
        Public Property Msg() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(m_Msg)
            End Get
            Set(ByVal value As String)
                m_Msg = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024).Remove(1023))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private m_LoginID() As Byte
        ''' <summary>
        ''' Like Msg, the getter returns the raw 10 characters, padding included, whereas most
        ''' LoginID getters in this module clean the text.
        ''' </summary>
        Public Property LoginID() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(m_LoginID)
            End Get
            Set(ByVal value As String)
                m_LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' With Pack:=2, an 8-byte value followed by a 10-byte code gives 18 bytes, which is already
    ''' even, so no padding is added.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure HistoryDataReq

        ''' <summary>
        ''' Carried as a raw 8-byte value; no date conversion is applied in this structure.
        ''' </summary>
        Public iHisToryDate As Long  '<client>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' The getter only calls Trim, which removes spaces but not NUL characters. A zero-filled
        ''' buffer therefore comes back as ten NUL characters rather than an empty string, unlike
        ''' the getters that replace vbNullChar first.
        ''' </summary>
        Public Property ClientCode() As String  '<client>
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' One client row of the initial-limit page. It holds nine fixed ASCII text fields (192 bytes),
    ''' two 2-byte enums, an embedded 112-byte LimitData, and then amounts mostly kept as
    ''' hundredths, 420 bytes when marshalled with Pack:=1. Field order is the wire order, so a
    ''' field can only be added, removed or moved together with every peer that reads this layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure InitLimitData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
       Private _BranchCode() As Byte  '<client>
        ''' <summary>
        ''' Width 10, like ClientCode and GroupID. The getter removes NULs before trimming, so an
        ''' all-zero field reads as an empty string.
        ''' </summary>
        Public Property BranchCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte   '<client>
        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ExptAndViolation() As Byte   '<client>
        ''' <summary>
        ''' Width 50: the setter pads to 51 and cuts at 50, so longer text is cut without warning,
        ''' and the getter returns at most 50 characters.
        ''' </summary>
        Public Property ExptAndViolation() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ExptAndViolation).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ExptAndViolation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
       Private _GroupID() As Byte  '<client>
        Public Property GroupID() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_GroupID).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _GroupID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte   '<client>
        Public Property ClientName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _BranchName() As Byte   '<server>
        Public Property BranchName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Private _ClientGRP() As Byte   '<server>
        ''' <summary>
        ''' Width 5. For example, "AB" is stored as "AB" plus three spaces and reads back as "AB".
        ''' </summary>
        Public Property ClientGRP() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientGRP).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientGRP = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Private _LimitClosed() As Byte   '<server>
        Public Property LimitClosed() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_LimitClosed).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _LimitClosed = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _ClientCategory() As Byte   '<client>
        ''' <summary>
        ''' Width 2. An empty string is stored as two spaces and reads back as "".
        ''' </summary>
        Public Property ClientCategory() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCategory).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property

        ''' <summary>
        ''' ClientType and Trading are each 2 bytes, because of their Int16 enum bases.
        ''' </summary>
        Public ClientType As eClientType  '<client>
        Public Trading As eTrading  '<client>
        ''' <summary>
        ''' The embedded LimitData is laid out inline as its full 112 bytes, not as a reference, so
        ''' its size shifts every field that follows.
        ''' </summary>
        Public InitLimit As LimitData  '<server>


        ''' <summary>
        ''' This backing field is Public, so code can read or write the raw hundredths directly,
        ''' bypassing the division by 100 that the property applies.
        ''' </summary>
        Public _Holding As Long  '<server>
        Public Property Holding() As Single
            Get
                Return _Holding / 100
            End Get
            Set(ByVal value As Single)
                _Holding = value * 100
            End Set
        End Property

        Public _Ledger As Long  '<server>
        Public Property Ledger() As Single
            Get
                Return _Ledger / 100
            End Get
            Set(ByVal value As Single)
                _Ledger = value * 100
            End Set
        End Property

        ''' <summary>
        ''' Backed by a Double instead of a Long, so the scaled value keeps fractions. Setting 0.125
        ''' stores 12.5, whereas a Long-backed property would round it to 12. The field still takes
        ''' 8 bytes, but in floating-point format.
        ''' </summary>
        Private _CashLedger As Double  '<server>
        Public Property CashLedger() As Double
            Get
                Return _CashLedger / 100
            End Get
            Set(ByVal value As Double)
                _CashLedger = value * 100
            End Set
        End Property

        Private _FNOLedger As Double  '<server>
        Public Property FNOLedger() As Double
            Get
                Return _FNOLedger / 100
            End Get
            Set(ByVal value As Double)
                _FNOLedger = value * 100
            End Set
        End Property

        Private _UnclearChqcash As Long  '<server>
        Public Property UnclearChqcash() As Single
            Get
                Return _UnclearChqcash / 100
            End Get
            Set(ByVal value As Single)
                ' CInt narrows the scaled value to Int32 before it widens into the Long field.
                ' Hundredths above 2147483647 (amounts over 21474836.47) therefore throw
                ' OverflowException here, while the neighbouring properties without CInt accept
                ' larger values. CInt also rounds halves to the nearest even number.
                _UnclearChqcash = CInt(value * 100)
            End Set
        End Property

        Private _UnclearChqFNO As Long  '<server>
        Public Property UnclearChqFNO() As Single
            Get
                Return _UnclearChqFNO / 100
            End Get
            Set(ByVal value As Single)
                _UnclearChqFNO = CInt(value * 100)
            End Set
        End Property

        Private _CashstockMargin As Long  '<server>
        Public Property CashstockMargin() As Single
            Get
                Return _CashstockMargin / 100
            End Get
            Set(ByVal value As Single)
                _CashstockMargin = CInt(value * 100)
            End Set
        End Property

        Private _ClientDpStock As Long  '<server>
        Public Property ClientDpStock() As Single
            Get
                Return _ClientDpStock / 100
            End Get
            Set(ByVal value As Single)
                _ClientDpStock = CInt(value * 100)
            End Set
        End Property

        ''' <summary>
        ''' Int32 backing, 4 bytes instead of 8. Amounts beyond 21474836.47 cannot be stored, and
        ''' the implicit conversion throws past that point.
        ''' </summary>
        Private _FNOStock As Int32  '<server>
        Public Property FNOStock() As Single
            Get
                Return _FNOStock / 100
            End Get
            Set(ByVal value As Single)
                _FNOStock = value * 100
            End Set
        End Property

        Private _FNOMargin As Int32  '<server>
        Public Property FNOMargin() As Single
            Get
                Return _FNOMargin / 100
            End Get
            Set(ByVal value As Single)
                _FNOMargin = value * 100
            End Set
        End Property

        ''' <summary>
        ''' A raw 8-byte value placed among the amounts, with no scaling. Its position puts it
        ''' between _FNOMargin and _GHVStock in the wire order.
        ''' </summary>
        Public iAppDateTime As Long

        ''' <summary>
        ''' The GHV and THV stock and percentage fields follow the same hundredths rule, so a
        ''' percentage of 12.5 is stored as 1250.
        ''' </summary>
        Private _GHVStock As Long  '<server>
        Public Property GHVStock() As Single
            Get
                Return _GHVStock / 100
            End Get
            Set(ByVal value As Single)
                _GHVStock = value * 100
            End Set
        End Property

        Private _THVStock As Long  '<server>
        Public Property THVStock() As Single
            Get
                Return _THVStock / 100
            End Get
            Set(ByVal value As Single)
                _THVStock = value * 100
            End Set
        End Property

        Private _GHVPerc As Long  '<server>
        Public Property GHVPerc() As Single
            Get
                Return _GHVPerc / 100
            End Get
            Set(ByVal value As Single)
                _GHVPerc = value * 100
            End Set
        End Property

        Private _THVPerc As Long  '<server>
        Public Property THVPerc() As Single
            Get
                Return _THVPerc / 100
            End Get
            Set(ByVal value As Single)
                _THVPerc = value * 100
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Fourteen 8-byte Longs, 112 bytes, embedded inline in InitLimitData, ReqLimitData (twice),
    ''' UpdateStatusHo and HistoryLimitData. Any change here shifts every field that follows a
    ''' LimitData in those structures. Each property multiplies by 100 on write and divides on read,
    ''' so CashBuy = 1500.5 stores 150050.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LimitData
        Private _CashBuy As Long
        Public Property CashBuy() As Single
            Get
                Return _CashBuy / 100
            End Get
            Set(ByVal value As Single)
                ' The conversion of the Single product to Long rounds halves to the nearest even
                ' number. Setting 0.125 stores 12 and reads back 0.12, while 0.375 stores 38 and
                ' reads back 0.38.
                _CashBuy = value * 100
            End Set
        End Property

        Private _CashSell As Long
        Public Property CashSell() As Single
            Get
                Return _CashSell / 100
            End Get
            Set(ByVal value As Single)
                _CashSell = value * 100
            End Set
        End Property

        Private _M2MLimitCash As Long
        Public Property M2MLimitCash() As Single
            Get
                Return _M2MLimitCash / 100
            End Get
            Set(ByVal value As Single)
                _M2MLimitCash = value * 100
            End Set
        End Property

        Private _M2MlimitFno As Long
        Public Property M2MlimitFno() As Single
            Get
                Return _M2MlimitFno / 100
            End Get
            Set(ByVal value As Single)
                _M2MlimitFno = value * 100
            End Set
        End Property

        Private _FNOExposure As Long
        Public Property FNOExposure() As Single
            Get
                Return _FNOExposure / 100
            End Get
            Set(ByVal value As Single)
                _FNOExposure = value * 100
            End Set
        End Property

        Private _FNOOption As Long
        Public Property FNOOption() As Single
            Get
                Return _FNOOption / 100
            End Get
            Set(ByVal value As Single)
                _FNOOption = value * 100
            End Set
        End Property

        Private _MarginCash As Long
        Public Property MarginCash() As Single
            Get
                Return _MarginCash / 100
            End Get
            Set(ByVal value As Single)
                _MarginCash = value * 100
            End Set
        End Property

        Private _MarginFno As Long
        Public Property MarginFno() As Single
            Get
                Return _MarginFno / 100
            End Get
            Set(ByVal value As Single)
                _MarginFno = value * 100
            End Set
        End Property

        Private _DepositCash As Long
        Public Property DepositCash() As Single
            Get
                Return _DepositCash / 100
            End Get
            Set(ByVal value As Single)
                _DepositCash = value * 100
            End Set
        End Property

        Private _DepositOpt As Long
        Public Property DepositOpt() As Single
            Get
                Return _DepositOpt / 100
            End Get
            Set(ByVal value As Single)
                _DepositOpt = value * 100
            End Set
        End Property


        Private _DepositFno As Long
        Public Property DepositFno() As Single
            Get
                Return _DepositFno / 100
            End Get
            Set(ByVal value As Single)
                _DepositFno = value * 100
            End Set
        End Property

        Private _MarginValue As Long
        Public Property MarginValue() As Single
            Get
                Return _MarginValue / 100
            End Get
            Set(ByVal value As Single)
                _MarginValue = value * 100
            End Set
        End Property

        Private _MarginFNOValue As Long
        Public Property MarginFNOValue() As Single
            Get
                Return _MarginFNOValue / 100
            End Get
            Set(ByVal value As Single)
                _MarginFNOValue = value * 100
            End Set
        End Property


        ''' <summary>
        ''' Has no property, but it still fills the last 8 bytes of the layout. Removing it would
        ''' shrink LimitData to 104 bytes and move every field after an embedded LimitData.
        ''' </summary>
        Private _MarginOptValue As Long

    End Structure

    ''' <summary>
    ''' A limit request record. It holds identifiers, the embedded ReqLimit and AppLimit blocks,
    ''' risk and stock figures in hundredths, cheque details, remarks and user ids, with the basis,
    ''' status and request-type enums at the end. With Pack:=1 and the two Boolean fields marshalled
    ''' as 4-byte values, the record is 606 bytes, and RequestedLimits carries 15 of them per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ReqLimitData
        ''' <summary>
        ''' Uses the same Int32 type as DocketNo in UpdateStatusHo, ChequeImage and ViewChqImageReq,
        ''' so a number taken from one can be placed in the others without conversion.
        ''' </summary>
        Public DocketNo As Int32     '<server>
        Public ClientReqID As Integer  '<server>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _GroupID() As Byte   '<client>
        Public Property GroupID() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_GroupID).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _GroupID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Width 2, matching InitLimitData.ClientCategory, so a value copied between the two keeps
        ''' both characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _ClientCategory() As Byte
        Public Property ClientCategory() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCategory).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property
        Public ReqLimit As LimitData   '<client>


        ''' <summary>
        ''' Two bytes, the same width as UpdateStatusHo.iLimitcreated, which is declared as Int16.
        ''' </summary>
        Public iLimitcreated As Short   '<client>

        ''' <summary>
        ''' Public backing field in hundredths. Writing it directly skips the multiplication by 100
        ''' that FNOLiVeMargin applies.
        ''' </summary>
        Public _FNOLiVeMargin As Long   '<server>
        Public Property FNOLiVeMargin() As Single
            Get
                Return _FNOLiVeMargin / 100
            End Get
            Set(ByVal value As Single)
                _FNOLiVeMargin = value * 100
            End Set
        End Property

        ''' <summary>
        ''' iAppDateTime and iReqDateTime are raw 8-byte values with no conversion; the structure
        ''' only carries them.
        ''' </summary>
        Public iAppDateTime As Long   '<server>
        Public iReqDateTime As Long   '<client>

        Public _GHVStock As Long   '<server>
        Public Property GHVStock() As Single
            Get
                Return _GHVStock / 100
            End Get
            Set(ByVal value As Single)
                _GHVStock = value * 100
            End Set
        End Property

        Public _THVStock As Long   '<server>
        Public Property THVStock() As Single
            Get
                Return _THVStock / 100
            End Get
            Set(ByVal value As Single)
                _THVStock = value * 100
            End Set
        End Property

        Public _GHVPerc As Long   '<server>
        Public Property GHVPerc() As Single
            Get
                Return _GHVPerc / 100
            End Get
            Set(ByVal value As Single)
                _GHVPerc = value * 100
            End Set
        End Property

        Public _THVPerc As Long   '<server>
        Public Property THVPerc() As Single
            Get
                Return _THVPerc / 100
            End Get
            Set(ByVal value As Single)
                _THVPerc = value * 100
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte   '<server>
        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' A single-character field. The setter pads to 2 and keeps only the first character, so
        ''' "XY" is sent as "X", and an empty string becomes one space, which reads back as "".
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _Segment() As Byte   '<client>
        Public Property Segment() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Segment).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ChequeNo() As Byte   '<client>
        Public Property ChequeNo() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ChequeNo).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ChequeNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        ''' <summary>
        ''' A public Int32 holding the count produced by SecondsFrom1980. That helper pair is
        ''' separate from the 1970 functions in this module, so a stored value has to be read back
        ''' through SecondsFrom1980ToDt, not SecondsFrom1970toDt. Assigning _ChqDate directly
        ''' bypasses the conversion.
        ''' </summary>
        Public _ChqDate As Int32   '<client>
        Public Property ChqDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ChqDate)
            End Get
            Set(ByVal value As Date)
                _ChqDate = SecondsFrom1980(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BankCode() As Byte   '<client>
        Public Property BankCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BankCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BankCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' A Boolean field without MarshalAs. Standard marshalling writes it as a 4-byte value,
        ''' nonzero meaning True, not as one byte; the same holds for isDirectAppByadmin.
        ''' </summary>
        Private _isChqImageAdded As Boolean   '<client>
        Public Property isChqImageAdded() As Boolean
            Get
                Return _isChqImageAdded
            End Get
            Set(ByVal value As Boolean)
                _isChqImageAdded = value
            End Set
        End Property
        ''' <summary>
        ''' Width 100: the setter pads to 101 and cuts at 100. HORemarks uses the same width, so
        ''' remarks longer than 100 characters lose their tail.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _BranchRemarks() As Byte   '<client>
        Public Property BranchRemarks() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchRemarks).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchRemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _RequestedBy() As Byte  '<client>
        Public Property RequestedBy() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_RequestedBy).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _RequestedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ApprovedBy() As Byte   '<client>
        Public Property ApprovedBy() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ApprovedBy).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ApprovedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _HORemarks() As Byte   '<client>
        Public Property HORemarks() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_HORemarks).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _HORemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        ''' <summary>
        ''' ProjRisk and ActualRisk expose Public hundredths fields, which can be set directly
        ''' without scaling.
        ''' </summary>
        Public _ProjRisk As Long   '<server>
        Public Property ProjRisk() As Single
            Get
                Return _ProjRisk / 100
            End Get
            Set(ByVal value As Single)
                _ProjRisk = value * 100
            End Set
        End Property

        Public _ActualRisk As Long   '<server>
        Public Property ActualRisk() As Single
            Get
                Return _ActualRisk / 100
            End Get
            Set(ByVal value As Single)
                _ActualRisk = value * 100
            End Set
        End Property

        ''' <summary>
        ''' The second embedded LimitData, another 112 bytes in this record, placed after the risk
        ''' figures and before CustomerType.
        ''' </summary>
        Public AppLimit As LimitData   '<client>

        ''' <summary>
        ''' Width 3: the setter pads to 4 and cuts at 3.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _CustomerType() As Byte 'Customer type added '<server>
        Public Property CustomerType() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_CustomerType).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _CustomerType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        Public RequestMode As eRequestBasis  '<client>   'Basis of Bank Cheque or Intraday or Delivery
        ''' <summary>
        ''' The 2-byte eStatus follows the 4-byte RequestMode, and the 4-byte LimitReqType comes
        ''' after it, so the offsets after this point depend on those enum bases.
        ''' </summary>
        Public Status As eStatus '<client>
        Public LimitReqType As eLimitReqType  '<client>
        Public isDirectAppByadmin As Boolean '<client>
        ''' <summary>
        ''' Two bytes, closing the record. Its position makes it the final field of the 606-byte
        ''' layout.
        ''' </summary>
        Public iAdHocLimit As Int16  '<client>
    End Structure

    ''' <summary>
    ''' A status update record keyed by DocketNo and ReqIDClient. It carries the new eStatus,
    ''' remarks and user fields, an approved LimitData and ad hoc values, 290 bytes with Pack:=1.
    ''' Unlike ReqLimitData it has no requested LimitData, cheque or risk fields, so records cannot
    ''' be copied between the two as raw bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure UpdateStatusHo
        Public DocketNo As Int32  '<client>
        ''' <summary>
        ''' A 2-byte eStatus placed directly after the 4-byte DocketNo; a zero-filled record reads
        ''' as MorningLimit.
        ''' </summary>
        Public status As eStatus  '<client>
        Public iLimitcreated As Int16  '<client>
        Public iAppDateTime As Long  '<client>
        Public ReqIDClient As Int32  '<client>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _Segment() As Byte  '<client>
        Public Property Segment() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Segment).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                ' Single character: only the first character of value is kept, the same rule as
                ' ReqLimitData.Segment.
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte  '<client>
        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ApproveBy() As Byte  '<client>
        Public Property ApproveBy() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ApproveBy).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ApproveBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
      Private _GroupID() As Byte  '<client>
        Public Property GroupID() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_GroupID).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _GroupID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _HORemarks() As Byte  '<client>
        Public Property HORemarks() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_HORemarks).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _HORemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        ''' <summary>
        ''' Stored as hundredths, so 150 becomes 15000, unlike MaxSingleTransValue just below, which
        ''' is carried unscaled.
        ''' </summary>
        Private _MaxSingleTraQuant As Long  '<client>
        Public Property MaxSingleTraQuant() As Single
            Get
                Return _MaxSingleTraQuant / 100
            End Get
            Set(ByVal value As Single)
                _MaxSingleTraQuant = value * 100
            End Set
        End Property

        ''' <summary>
        ''' A raw 8-byte Long with no scaling property, so callers store and read it in its own
        ''' units.
        ''' </summary>
        Public MaxSingleTransValue As Long  '<client>
        Public AppLimit As LimitData  '<client>
        ''' <summary>
        ''' A 2-byte Short placed between the approved LimitData and CustomerType.
        ''' </summary>
        Public iAddUpdateAdHoc As Short  '<client>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _CustomerType() As Byte '<client>
        Public Property CustomerType() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_CustomerType).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _CustomerType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
        ''' <summary>
        ''' iAdHocLimit (2 bytes) and RequestMode (4 bytes) close the record, making the last six
        ''' bytes of the 290-byte layout.
        ''' </summary>
        Public iAdHocLimit As Int16  '<client>
        Public RequestMode As eRequestBasis  '<client>
    End Structure

    ''' <summary>
    ''' One history row: client and user codes, names, segment, remarks, two raw 8-byte values, the
    ''' embedded ReqLimit and five amounts in hundredths, 505 bytes with Pack:=1. HistoryLimit packs
    ''' 80 of these per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure HistoryLimitData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte '<server>
        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' RequestMode (4 bytes) is followed by Status (2 bytes), so RequestedBy starts at byte 16.
        ''' </summary>
        Public RequestMode As eRequestBasis '<server>
        Public Status As eStatus  '<server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
       Private _RequestedBy() As Byte  '<server>
        Public Property RequestedBy() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_RequestedBy).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _RequestedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ApprovedBy() As Byte  '<server>
        Public Property ApprovedBy() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ApprovedBy).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ApprovedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public iAppDateTime As Long  '<server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte  '<server>
        Public Property ClientName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _BranchName() As Byte  '<server>
        Public Property BranchName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _Segment() As Byte  '<server>
        Public Property Segment() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Segment).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _HORemarks() As Byte  '<server>
        Public Property HORemarks() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_HORemarks).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _HORemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _BranchRemarks() As Byte  '<server>
        Public Property BranchRemarks() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchRemarks).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchRemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public iReqDateTime As Long  '<server>
        Public ReqLimit As LimitData '<server>,Holding,Ledger are branch entered value
        ''' <summary>
        ''' DPStock, ProjRisk, ActualRisk, FinalLimit and OpBal keep Private backing fields, so here
        ''' they can only be set through the scaling properties, unlike the Public fields in
        ''' ReqLimitData.
        ''' </summary>
        Private _DPStock As Long   '<server>
        Public Property DPStock() As Single
            Get
                Return _DPStock / 100
            End Get
            Set(ByVal value As Single)
                _DPStock = value * 100
            End Set
        End Property

        Private _ProjRisk As Long   '<server>
        Public Property ProjRisk() As Single
            Get
                Return _ProjRisk / 100
            End Get
            Set(ByVal value As Single)
                _ProjRisk = value * 100
            End Set
        End Property

        Private _ActualRisk As Long   '<server>
        Public Property ActualRisk() As Single
            Get
                Return _ActualRisk / 100
            End Get
            Set(ByVal value As Single)
                _ActualRisk = value * 100
            End Set
        End Property

        Private _FinalLimit As Long   '<server>
        Public Property FinalLimit() As Single
            Get
                Return _FinalLimit / 100
            End Get
            Set(ByVal value As Single)
                _FinalLimit = value * 100
            End Set
        End Property

        Private _OpBal As Long   '<server>
        Public Property OpBal() As Single
            Get
                Return _OpBal / 100
            End Get
            Set(ByVal value As Single)
                _OpBal = value * 100
            End Set
        End Property
    End Structure
#End Region

    ''' <summary>
    ''' A 12-byte request: a 10-byte client code followed by a 2-byte eStatus.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure AllDataViewReq
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte '<client>
        Public Property ClientCode() As String  '<client>
            Get
                ' The getter only trims, so NUL bytes are kept; a zero-filled code reads back as
                ' ten NUL characters, not "".
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Status As eStatus '<client>>
    End Structure

    ''' <summary>
    ''' One chunk of a cheque image: a 4-byte DocketNo, a fixed 15000-byte buffer, a 2-byte Length
    ''' and a 1-byte completion flag, 15007 bytes. An image larger than BytesToSend must be split
    ''' across several chunks, each carrying its DocketNo. Length says how many buffer bytes are
    ''' meaningful, and 15000 fits within Int16's limit of 32767.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ChequeImage
        Public Const BytesToSend As Int16 = 15000 '<server>
        Public DocketNo As Int32  '<client>,<server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=BytesToSend)> _
        Public ImageData() As Byte    '<client>,<server>
        Public Length As Int16   '<client>,<server>
        Private _SendComplete As Byte    '<client>,<server>
        ''' <summary>
        ''' The encoding is inverted: True is stored as byte 0 and False as 1, so a zero-filled
        ''' chunk reads as complete. LogoFile.SendComp uses the opposite convention, where 1 means
        ''' True.
        ''' </summary>
        Public Property SendComplete() As Boolean
            Get
                Return _SendComplete = 0
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _SendComplete = 0
                Else
                    _SendComplete = 1
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A 120-byte row made of a 10-byte branch code, a 10-byte client code and a 100-byte branch
    ''' name. The getters only trim spaces, so NUL bytes remain in the strings.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BranchUserData1
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte '<client>
        Public Property BranchCode() As String  '<client>
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchCode).Trim
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte '<client>
        Public Property ClientCode() As String  '<client>
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _BranchName() As Byte '<client>
        Public Property BranchName() As String  '<client>
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchName).Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A 26-byte MSGHDR_VER91 followed by a 2-byte UploadType, a 4-byte MsgIdentifier and a fixed
    ''' 2048-byte payload, 2080 bytes with Pack:=1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MSMQUpload
        <MarshalAs(UnmanagedType.Struct)> _
        Public MsgHdr As MSGHDR_VER91     '<client>,<server>
        Public UploadType As Int16 '<client>,<server>
        Public MsgIdentifier As Int32  '<client>,<server> 'check
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2048)> _
        Public _UploadData() As Byte      '<client>,<server>
        Public Property UploadData() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_UploadData)
            End Get
            Set(ByVal value As String)
                ' After padding to 2048 characters, every space becomes a NUL byte, including
                ' spaces inside value. For example, "A B" is sent as A, NUL, B and then 2045 NULs.
                ' The getter returns the raw 2048 characters, so that same text reads back with
                ' NULs where the spaces were.
                _UploadData = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2049).Remove(2048).Replace(" ", vbNullChar))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A 26-byte header: a 4-byte timestamp, 3 filler bytes, a 2-byte MsgCode, a 2-byte Filler2, 9
    ''' filler bytes, a 2-byte MsgLength and a 4-byte Filler4. MsgCode and MsgLength are signed
    ''' Int16, so neither can hold a value above 32767.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MSGHDR_VER91    '<client>,<server>
        Public _TimeStamp As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _Filler1() As Byte
        Public MsgCode As Int16
        Public Filler2 As Int16
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
        Private _Filler3() As Byte
        Public MsgLength As Int16
        Public Filler4 As Int32
        ''' <summary>
        ''' Converted through the 1970 helpers. A date whose seconds overflow Integer makes
        ''' SecondsFrom1970 return 0, which reads back as 1 January 1970.
        ''' </summary>
        Public Property TimeStamp() As Date
            Get
                Return SecondsFrom1970toDt(_TimeStamp)
            End Get
            Set(ByVal value As Date)
                _TimeStamp = SecondsFrom1970(value)
            End Set
        End Property
        ''' <summary>
        ''' The Filler1 and Filler3 getters return the raw characters without trimming, and their
        ''' setters pad to exactly 3 and 9 characters.
        ''' </summary>
        Public Property Filler1() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Filler1)
            End Get
            Set(ByVal value As String)
                _Filler1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
        Public Property Filler3() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Filler3)
            End Get
            Set(ByVal value As String)
                _Filler3 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10).Remove(9))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Same 2080-byte shape as MSMQUpload but built on MSGHDR_VER91Comm, whose layout matches
    ''' MSGHDR_VER91 field for field. The two are distinct types to the compiler, so a value of one
    ''' cannot be assigned to the other without copying each field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MSMQUploadComm
        <MarshalAs(UnmanagedType.Struct)> _
        Public MsgHdr As MSGHDR_VER91Comm     '<client>,<server>
        Public UploadType As Int16 '<client>,<server>
        Public MsgIdentifier As Int32  '<client>,<server> 'check
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2048)> _
        Public _UploadData() As Byte      '<client>,<server>
        Public Property UploadData() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_UploadData)
            End Get
            Set(ByVal value As String)
                ' Applies the same space-to-NUL rule as MSMQUpload.UploadData, including spaces
                ' inside the text.
                _UploadData = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2049).Remove(2048).Replace(" ", vbNullChar))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Has the same 26-byte field order and sizes as MSGHDR_VER91, so both headers marshal to
    ''' identical bytes for identical values.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MSGHDR_VER91Comm    '<client>,<server>
        Public _TimeStamp As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _Filler1() As Byte
        Public MsgCode As Int16
        Public Filler2 As Int16
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
        Private _Filler3() As Byte
        Public MsgLength As Int16
        Public Filler4 As Int32
        Public Property TimeStamp() As Date
            Get
                Return SecondsFrom1970toDt(_TimeStamp)
            End Get
            Set(ByVal value As Date)
                _TimeStamp = SecondsFrom1970(value)
            End Set
        End Property
        Public Property Filler1() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Filler1)
            End Get
            Set(ByVal value As String)
                _Filler1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
        Public Property Filler3() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Filler3)
            End Get
            Set(ByVal value As String)
                _Filler3 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10).Remove(9))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A display and branding configuration: names, two BarColors sets, colours stored as 4-byte
    ''' ARGB integers, two file names with 8-byte checksums and a 2-byte SegAllwd. With Pack:=1 it
    ''' marshals to 938 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ServerConfig
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> _
        Private _Name() As Byte         '<Server>
        Public Property Name() As String
            Get
                ' NULs are removed first, then the VB Trim function strips the space padding, so
                ' an all-zero name reads as "".
                Return Trim(System.Text.Encoding.ASCII.GetString(_Name).Replace(vbNullChar, ""))
            End Get
            Set(ByVal value As String)
                _Name = System.Text.Encoding.ASCII.GetBytes(value.PadRight(256).Remove(255))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=35)> _
        Private _ShortName() As Byte         '<Server>
        Public Property ShortName() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_ShortName).Replace(vbNullChar, ""))
            End Get
            Set(ByVal value As String)
                _ShortName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(36).Remove(35))
            End Set
        End Property

        ''' <summary>
        ''' Each BarColors value is 36 bytes: two 12-byte ColorSetting values and three 4-byte
        ''' stColor values.
        ''' </summary>
        Public MB As BarColors       '<Server>
        Public IB As BarColors       '<Server>
        Public MW_TBBkClr As stColor       '<Server>
        Public MW_EdColClr As stColor       '<Server>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> _
        Private _LBFileName As Byte()    '<Server>
        Public Property LBFileName() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_LBFileName).Replace(vbNullChar, ""))
            End Get
            Set(ByVal value As String)
                _LBFileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(256).Remove(255))
            End Set
        End Property
        ''' <summary>
        ''' A raw 8-byte value carried unchanged. This structure applies no conversion, and so does
        ''' LSChkSum.
        ''' </summary>
        Public LBChkSum As Long     '<Server>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> _
        Private _LSFileName As Byte()    '<Server>
        Public Property LSFileName() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_LSFileName).Replace(vbNullChar, ""))
            End Get
            Set(ByVal value As String)
                _LSFileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(256).Remove(255))
            End Set
        End Property
        Public LSChkSum As Long     '<Server>
        Public SegAllwd As UInt16   '<Server>
        Public xtbBkClr As stColor       '<Server>
        Public xtbDisClr As stColor       '<Server>
        Public xtbGFClr As stColor       '<Server>
        Public xtbLkdClr As stColor       '<Server>
        Public xtbMFClr As stColor       '<Server>
        Public MDIBkClr As stColor       '<Server>
        Public FrmBkClr As stColor       '<Server>
        Public BtnBkClr As stColor       '<Server>
        Public CmbBkClr As stColor       '<Server>
        Public GrpBkClr As stColor       '<Server>
    End Structure

    ''' <summary>
    ''' One block of a logo file: a 2-byte SeqNo, a 4-byte FileSize, a 2-byte NoOfBytes, a fixed
    ''' 4096-byte buffer and a 2-byte completion flag, 4106 bytes. A file larger than 4096 bytes
    ''' needs several blocks, and NoOfBytes, being unsigned 16-bit, can describe the whole buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LogoFile
        Public SeqNo As UInt16                  '<Server>
        Public FileSize As Int32                 '<Server>
        Public NoOfBytes As UInt16             '<Server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4096)> _
        Public Bytes() As Byte                        '<Server>
        Private _SendComp As UInt16             '<Server>
        ''' <summary>
        ''' Only an exact 1 reads as True; 0, 2 or any other value reads as False. This is the
        ''' reverse of ChequeImage.SendComplete, where 0 means True.
        ''' </summary>
        Public Property SendComp() As Boolean
            Get
                Return _SendComp = &H1
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _SendComp = &H1
                Else
                    _SendComp = &H0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Holds a colour as its 32-bit ARGB integer. Round trips keep the ARGB value but not the
    ''' named-colour identity: Color.FromArgb(Color.Red.ToArgb) has the same components as Color.Red
    ''' yet compares unequal to it, because Color equality also checks the name state.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    <Serializable()> _
    Public Structure stColor
        Public _Color As Integer
        Public Property Color() As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(_Color)
            End Get
            Set(ByVal value As Drawing.Color)
                _Color = Convert.ToInt32(value.ToArgb)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Twelve bytes: two 4-byte ARGB integers and a 4-byte LinearGradientMode.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    <Serializable()> _
    Public Structure ColorSetting
        Public _Color1 As Integer
        Public _Color2 As Integer
        Public Shading As System.Drawing.Drawing2D.LinearGradientMode
        Public Property Color1() As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(_Color1)
            End Get
            Set(ByVal value As Drawing.Color)
                _Color1 = Convert.ToInt32(value.ToArgb)
            End Set
        End Property
        Public Property Color2() As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(_Color2)
            End Get
            Set(ByVal value As Drawing.Color)
                _Color2 = Convert.ToInt32(value.ToArgb)
            End Set
        End Property
        ''' <summary>
        ''' True only when both stored ARGB values are non-zero. Only fully transparent black, with
        ''' all four components 0, stores as 0. Opaque black is &amp;HFF000000, a negative non-zero
        ''' integer, so it still counts as a colour.
        ''' </summary>
        Public ReadOnly Property TwoClrs() As Boolean
            Get
                Return (_Color1 <> 0 AndAlso _Color2 <> 0)
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Has no StructLayout attribute, so it takes the default sequential layout. With a single
    ''' byte-array field, packing makes no difference to its size.
    ''' </summary>
    Public Structure ClientEXEVerNo
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _VerNo As Byte()       '<client>,<server>
        Public Property VerNo() As String
            Get
                ' The VB Trim function strips spaces only, so NUL bytes from a zero-filled buffer
                ' stay in the returned string.
                Return Trim(System.Text.Encoding.ASCII.GetString(_VerNo))
            End Get
            Set(ByVal value As String)
                _VerNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    <Serializable()> _
    Public Structure BarColors
        Public BkClr As ColorSetting
        Public HoverClr As ColorSetting
        Public SelClr As stColor
        Public TextClr As stColor
        Public TBClr As stColor
    End Structure

    ''' <summary>
    ''' Two unsigned 16-bit lengths, 4 bytes in total, each limited to 65535.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ComprMsgHdr
        Public MsgCompLen As UInt16
        Public MsgLen As UInt16
    End Structure

    ''' <summary>
    ''' A 34-byte row: a 10-byte login id and three 8-byte Longs. The two amounts are hundredths, so
    ''' PrevLimitAmt = 1000 stores 100000, and UpdatationTime is raw.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LoginIdWiseLimitAmtLogData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
       Private _LoginId As Byte()  '<server>
        Public Property LoginId() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_LoginId).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _LoginId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Private _UpdatedLimitAmt As Long  '<server>
        Public Property UpdatedLimitAmt() As Single
            Get
                Return _UpdatedLimitAmt / 100
            End Get
            Set(ByVal value As Single)
                _UpdatedLimitAmt = value * 100
            End Set
        End Property

        Private _PrevLimitAmt As Long  '<server>
        Public Property PrevLimitAmt() As Single
            Get
                Return _PrevLimitAmt / 100
            End Get
            Set(ByVal value As Single)
                _PrevLimitAmt = value * 100
            End Set
        End Property

        Public UpdatationTime As Long  '<server>
    End Structure

    ''' <summary>
    ''' A 75-byte row made of a 10-byte branch code, a 40-byte name, a 10-byte manager field and a
    ''' 15-byte address text. Fifteen characters is the longest dotted-quad IPv4 text, so any IPv4
    ''' address in that form fits without being cut.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MappedBrIPLISTData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte  '<Server>
        Public Property BranchCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private _BranchName() As Byte  '<Server>
        Public Property BranchName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Manager() As Byte  '<Server>
        Public Property Manager() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Manager).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _Manager = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _IpAddress() As Byte  '<Server>
        Public Property IpAddress() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_IpAddress).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _IpAddress = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Sixteen bytes: a one-character request type and a 15-character rights string, both read back
    ''' with NULs removed and spaces trimmed.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure XtbForEnableData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _TypeOfRequest() As Byte '<client>
        Public Property TypeOfRequest() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_TypeOfRequest).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _TypeOfRequest = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _xtbRights() As Byte '<client>
        Public Property xtbRights() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_xtbRights).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _xtbRights = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A bare 10-byte code. The array is Public, so it can be assigned directly, skipping the
    ''' padding the property applies; a shorter array then gives a different marshalled width than
    ''' the declared 10.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ClientCode
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Public _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Login request of 128 bytes with Pack:=1: user id 10, password 40, an 8-byte LastLoginDt,
    ''' three 20-byte machine fields, a 2-byte ConnectionType and two 4-byte IPv4 values.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LoginRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _UserID() As Byte    '<client>
        Public Property UserID() As String
            Get
                ' The VB Trim first strips spaces, Replace then drops NULs, and a final Trim
                ' removes spaces that the NULs had hidden from the first Trim. For example, "AB"
                ' plus two spaces and six NULs reads back as "AB".
                Return Trim(System.Text.Encoding.ASCII.GetString(_UserID)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                ' value is passed ByVal, so reassigning it changes only the local copy before it
                ' is encoded.
                value = value.PadRight(11).Remove(10)
                _UserID = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private _Password() As Byte  '<client>
        Public Property Password() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Password)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                ' Width 40: the setter pads to 41 and cuts at 40, so longer text is cut without
                ' warning.
                value = value.PadRight(41).Remove(40)
                _Password = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        Public LastLoginDt As Long '<client>

      
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _HDSerialNumber() As Byte '<client>
        Public Property HDSerialNumber() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_HDSerialNumber)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                value = value.PadRight(21).Remove(20)
                _HDSerialNumber = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _MACAddress() As Byte '<client>
        Public Property MACAddress() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_MACAddress)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                value = value.PadRight(21).Remove(20)
                _MACAddress = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _MachineID() As Byte '<client>
        Public Property MachineID() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_MachineID)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                value = value.PadRight(21).Remove(20)
                _MachineID = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property
        Public ConnectionType As eConnType '<client>
        Private _LocalIP As UInt32   '<client>
        ''' <summary>
        ''' New IPAddress(Long) widens the UInt32 and uses its lowest byte as the first dotted
        ''' octet. The text shown therefore depends on the byte order GetIPAddress stores into
        ''' _LocalIP.
        ''' </summary>
        Public Property LocalIP() As String
            Get
                Return New Net.IPAddress(_LocalIP).ToString
            End Get
            Set(ByVal value As String)
                _LocalIP = GetIPAddress(value)
            End Set
        End Property

        Private _PublicIP As UInt32   '<client>
        Public Property PublicIP() As String
            Get
                Return New Net.IPAddress(_PublicIP).ToString
            End Get
            Set(ByVal value As String)
                _PublicIP = GetIPAddress(value)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Login reply of 390 bytes with Pack:=1: three one-byte flags stored inverted, IsHoLogin (2
    ''' bytes), UserRight (4 bytes), an 8-byte LastLoginDt, and text fields of 255, 100, 15 and 3
    ''' bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LoginResponse

        Private _Success As Byte   '<server>
        ''' <summary>
        ''' Inverted flag: True is stored as 0 and False as 1, so a zero-filled reply reads as
        ''' successful. isIDBound and NewVersion below follow the same rule.
        ''' </summary>
        Public Property Success() As Boolean
            Get
                Return _Success = 0
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Success = 0
                Else
                    _Success = 1
                End If
            End Set
        End Property

        Private _isIDBound As Byte '<client>
        Public Property isIDBound() As Boolean
            Get
                Return _isIDBound = 0
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _isIDBound = 0
                Else
                    _isIDBound = 1
                End If
            End Set
        End Property

        ''' <summary>
        ''' A 2-byte value that both ends write, placed after the two flag bytes and before the
        ''' 4-byte UserRight.
        ''' </summary>
        Public IsHoLogin As Int16   '<server>,<client>
        Public UserRight As Int32   '<client>

        Private _NewVersion As Byte '<server>
        Public Property NewVersion() As Boolean
            Get
                Return _NewVersion = 0
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _NewVersion = 0
                Else
                    _NewVersion = 1
                End If
            End Set
        End Property

        Public LastLoginDt As Long '<client>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> _
        Private _Message() As Byte '<server>
        Public Property Message() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Message)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                value = value.PadRight(256).Remove(255)
                _Message = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _UserName() As Byte '<server>
        Public Property UserName() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_UserName)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _UserName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _BranchID() As Byte '<server>
        Public Property BranchID() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_BranchID)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _UserType() As Byte '<server>
        Public Property UserType() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_UserType).Replace(vbNullChar, "")).Trim
            End Get
            Set(ByVal value As String)
                _UserType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Fifty-four bytes: a 4-byte unsigned lastModified, a 20-byte version text and a 30-byte file
    ''' name. Both arrays are Public, so direct assignment skips the width padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ClientVersion  '<server>,<client>

        Public lastModified As UInt32

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Public _ClientVersion() As Byte

        Public Property ClientVersion() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientVersion).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientVersion = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Public _FileName() As Byte       '<server>,<client>

        Public Property FileName() As String
            Get
                ' Unlike the other getters, this one returns "" when the array was never set, so a
                ' freshly declared ClientVersion can be read here. The ClientVersion getter above
                ' has no such check and throws in that case.
                If IsNothing(_FileName) Then Return ""
                Return System.Text.Encoding.ASCII.GetString(_FileName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _FileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A 1046-byte reply: a 1000-byte menu text, a 30-byte name, a 4-byte type text, a 4-byte
    ''' eUserLevels and two 4-byte Int32 values.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure UserMenuResponse '<server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1000)> _
        Private _UserMenu() As Byte    '<Server>
        Public Property UserMenu() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_UserMenu).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _UserMenu = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1001).Remove(1000))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _ClientName() As Byte     '<Server>
        Public Property ClientName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private _ClientType() As Byte     '<Server>
        Public Property ClientType() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientType).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public UserType As eUserLevels   '<Server>

        Public iGrosExposure As Int32    '<Server>
        Public iLimitExposure As Int32     '<Server>
    End Structure

    ''' <summary>
    ''' A 257-byte error reply: 255 bytes of text followed by the 2-byte MessageCodes value.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ErrorMessage

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> _
        Private _ErrorMessage() As Byte        '<Server>
        Public Property ErrorMessage() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_ErrorMessage)).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ErrorMessage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(256).Remove(255))
            End Set
        End Property

        Public MsgCode As MessageCodes  '<Server>
    End Structure

    ''' <summary>
    ''' An 11-byte record: a 10-byte user id and a single Relogin byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LogoutRequest    '<client>,<server>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Public _UserID() As Byte    '<client>,<server>
        Public Property UserID() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_UserID).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _UserID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Relogin As Byte    '<client>
    End Structure

    ''' <summary>
    ''' Has no StructLayout attribute, so it takes the default sequential layout. All three getters
    ''' return the raw padded text without trimming, so callers have to strip spaces and NULs
    ''' themselves. LoginID is 20 wide here, compared with 10 in LoginRequest.
    ''' </summary>
    Public Structure ChangePasswordRequest         '<client>,<server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
    Public _LoginID() As Byte    '<client>,<server>
        Public Property LoginID() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
       Public _OldPassword() As Byte    '<client>,<server>
        Public Property OldPassword() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_OldPassword)
            End Get
            Set(ByVal value As String)
                _OldPassword = System.Text.Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
       Public _NewPassword() As Byte    '<client>,<server>
        Public Property NewPassword() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_NewPassword)
            End Get
            Set(ByVal value As String)
                _NewPassword = System.Text.Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The Message getter trims spaces only, so NUL bytes from a zero-filled buffer remain in the
    ''' string.
    ''' </summary>
    Public Structure ChangePasswordResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Public _Message() As Byte  '<client>,<server>
        Public Property Message() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Message).Trim
            End Get
            Set(ByVal value As String)
                _Message = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public ReturnStatus As Byte '<client>,<server> 0 for failed 1 for success
    End Structure

    ''' <summary>
    ''' A 110-byte row: a 10-byte branch code and a 100-byte name, the unit that BranchMaster
    ''' repeats 100 times.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BranchMasterData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte '<Server>
        Public Property BranchCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _BranchName() As Byte '<Server>
        Public Property BranchName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BranchName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A single 10-byte client code, read back with NULs removed and spaces trimmed.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ClientBankInfoReq
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte  '<client>
        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A 120-byte row: a bank code and a client code of 10 bytes each, and a 100-byte bank name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ClientBankInfoResData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BankCode() As Byte   '<Server>  , <Client>
        Public Property BankCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BankCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BankCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte   '<Server>  , <Client>
        Public Property ClientCode() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _BankName() As Byte   '<Server>  , <Client>
        Public Property BankName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BankName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _BankName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A single 50-byte column name; ColumnToHIDE carries five of these.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ColumnToHIDEDATA

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ColumnName() As Byte '<Server>
        Public Property ColumnName() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ColumnName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _ColumnName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

#Region "Table Outer Structure"

    ''' <summary>
    ''' A single 100-byte reason text; PreDefinedReason carries 50 of these.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure PreDefinedReasonData     '<server>

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Reasons() As Byte     ',<server>
        Public Property Reasons() As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Reasons).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _Reasons = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Fifty 100-byte slots plus a 4-byte PktCount, 5004 bytes per page, whether or not every slot
    ''' holds data.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure PreDefinedReason
        Public Const cNoOfRecs As Int16 = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As PreDefinedReasonData   '<server>
        Public PktCount As Integer  '<server>
    End Structure

    ''' <summary>
    ''' One hundred 75-byte slots plus a 4-byte PktCount, 7504 bytes per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MappedBrIPLIST
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As MappedBrIPLISTData   '<server>
        Public PktCount As Integer  '<server>
    End Structure

    ''' <summary>
    ''' Eighty 505-byte rows plus a 4-byte PktCount, 40404 bytes per page. Raising cNoOfRecs grows
    ''' every page by 505 bytes per added slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure HistoryLimit
        Public Const cNoOfRecs As Int16 = 80 '<server>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As HistoryLimitData  '<server>
        Public PktCount As Integer  '<server>
    End Structure
    
    ''' <summary>
    ''' Ten 2-byte eStatus values, 20 bytes, with no PktCount, so the number of meaningful entries
    ''' is not carried in this structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure LimitApprovalStatus
        Public Const cNoOfRecs As Int16 = 10
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stLimitApprovalStatusData() As LimitApprovalStatusData
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LimitApprovalStatusData
        Public Status As eStatus
    End Structure

    ''' <summary>
    ''' One hundred 120-byte BranchUserData1 rows plus a 4-byte PktCount, 12004 bytes per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BranchUser1
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stBranchUserData() As BranchUserData1
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' One hundred 120-byte bank rows plus a 4-byte PktCount, 12004 bytes per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure ClientBankInfoRes
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As ClientBankInfoResData   '<Server>, <Client>
        Public PktCount As Integer   '<Server>, <Client>
    End Structure

    ''' <summary>
    ''' Five 50-byte column names plus a 4-byte PktCount, 254 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure ColumnToHIDE
        Public Const cNoOfRecs As Int16 = 5
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As ColumnToHIDEDATA   '<Server>
        Public PktCount As Integer   '<Server>
    End Structure

    ''' <summary>
    ''' Fifty 42-byte rows plus a 4-byte PktCount, 2104 bytes per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
      Public Structure LoginIdWiseLimitAmt
        Public Const cNoOfRecs As Int16 = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As LoginIdWiseLimitAmtData   '<Server>
        Public PktCount As Integer   '<Server>
    End Structure

    ''' <summary>
    ''' Fifty 34-byte log rows plus a 4-byte PktCount, 1704 bytes per page.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Public Structure LoginIdWiseLimitAmtLog
        Public Const cNoOfRecs As Int16 = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As LoginIdWiseLimitAmtLogData   '<Server>
        Public PktCount As Integer   '<Server>
    End Structure

    ''' <summary>
    ''' One hundred 420-byte InitLimitData rows plus a 4-byte PktCount, 42004 bytes per page, the
    ''' largest page type in this module.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure InitLimits
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As InitLimitData   '<client>,<server>
        Public PktCount As Integer   '<client>,<server>
    End Structure

    ''' <summary>
    ''' Fifteen 606-byte ReqLimitData rows plus a 4-byte PktCount, 9094 bytes per page, given the
    ''' 4-byte marshalling of its Boolean fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure RequestedLimits
        Public Const cNoOfRecs As Int16 = 15
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As ReqLimitData
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' A 4-byte request holding only the Int32 DocketNo, the same type used in ChequeImage.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ViewChqImageReq  '<client>,<server>
        Public DocketNo As Int32
    End Structure


    ''' <summary>
    ''' Two 16-byte XtbForEnableData rows plus a 4-byte PktCount, 36 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure XtbForEnable
        Public Const cNoOfRecs As Int16 = 2
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As XtbForEnableData   '<client>,<server>
        Public PktCount As Integer   '<client>,<server>
    End Structure

#End Region

End Module
