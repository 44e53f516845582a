Imports System.Runtime.InteropServices

''' <summary>
''' Revenue tracker (sales MIS) requests and replies. Replies are fixed-size packets of records;
''' PktCount counts the packets still to come and is 0 on the last one.
''' </summary>
Public Module mdlStructureSalesMis
    ''' <summary>
    ''' One hierarchy node in 170 fixed bytes: ID 10, name 50, lineage 100 and parent ID 10. Each is
    ''' a private byte array whose String property converts through Bytes2Text and Text2Bytes, using
    ''' the same length as its SizeConst.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure HeirarchyData
        ''' <summary>
        ''' Only the private arrays are fields in the layout; the public properties add nothing. So
        ''' the order of fields sets the byte offsets: EntityID at 0, EntityName at 10, Lineage at
        ''' 60 and ParentID at 160.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _EntityID() As Byte
        Public Property EntityID() As String
            Get
                Return Bytes2Text(_EntityID)
            End Get
            Set(ByVal value As String)
                _EntityID = Text2Bytes(value, 10)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _EntityName() As Byte
        Public Property EntityName() As String
            Get
                Return Bytes2Text(_EntityName)
            End Get
            Set(ByVal value As String)
                _EntityName = Text2Bytes(value, 50)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Lineage() As Byte
        Public Property Lineage() As String
            Get
                Return Bytes2Text(_Lineage)
            End Get
            Set(ByVal value As String)
                _Lineage = Text2Bytes(value, 100)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ParentID() As Byte
        Public Property ParentID() As String
            Get
                Return Bytes2Text(_ParentID)
            End Get
            Set(ByVal value As String)
                _ParentID = Text2Bytes(value, 10)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One reply packet: 100 records of 170 bytes, then the Int32 PktCount, for 17004 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure HeirarchyDataRes
        ''' <summary>
        ''' As a Const, cNoOfRecs takes no space in the layout and only feeds SizeConst below.
        ''' Changing it changes the packet size that sender and receiver must agree on.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100
        ''' <summary>
        ''' Data should be allocated with cNoOfRecs elements before the structure is marshalled, so
        ''' that it fills the reserved slot.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As HeirarchyData
        ''' <summary>Packets still to come; 0 on the last one.</summary>
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' A single exchange name in a 10-byte slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ExchData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                ' Unlike the other text fields, this getter decodes the bytes itself as ASCII and
                ' trims them instead of going through Bytes2Text. An array that was never set
                ' reads as an empty string.
                Return If(_Exchange Is Nothing, "", System.Text.Encoding.ASCII.GetString(_Exchange).Trim)
            End Get
            Set(ByVal value As String)
                _Exchange = Text2Bytes(value, 10)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Exchange list packet: 20 entries of 10 bytes plus PktCount, 204 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure GetExchange
        Public Const cNoOfRecs As Int16 = 20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stGetExchData() As ExchData
        ''' <summary>Packets still to come; 0 on the last one.</summary>
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' Designation record: the Int32 code at offset 0 and a 50-byte name after it, 54 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure DesigNationData
        Public DesignationCode As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _DesigNationName() As Byte
        Public Property DesigNationName() As String
            Get
                Return Bytes2Text(_DesigNationName)
            End Get
            Set(ByVal value As String)
                _DesigNationName = Text2Bytes(value, 50)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Designation packet: 50 records of 54 bytes plus PktCount, 2704 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure DesigNationMaster
        Public Const cNoOfRecs As Int16 = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As DesigNationData
        ''' <summary>Packets still to come; 0 on the last one.</summary>
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' One tracker row of 372 bytes: five text slots (10 + 50 + 10 + 100 + 30 = 200 bytes), then 19
    ''' Doubles (152), four Int32 (16) and TransActionDt (4).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BrokData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _EntityID() As Byte
        Public Property EntityID() As String
            Get
                Return Bytes2Text(_EntityID)
            End Get
            Set(ByVal value As String)
                _EntityID = Text2Bytes(value, 10)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _EntityName() As Byte
        Public Property EntityName() As String
            Get
                Return Bytes2Text(_EntityName)
            End Get
            Set(ByVal value As String)
                _EntityName = Text2Bytes(value, 50)
            End Set
        End Property
        ''' <summary>
        ''' Here Exch sits between EntityName and Lineage, at offset 60, whereas in HeirarchyData
        ''' Lineage follows the name directly.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Exch() As Byte
        Public Property Exch() As String
            Get
                Return Bytes2Text(_Exch)
            End Get
            Set(ByVal value As String)
                _Exch = Text2Bytes(value, 10)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Lineage() As Byte
        Public Property Lineage() As String
            Get
                Return Bytes2Text(_Lineage)
            End Get
            Set(ByVal value As String)
                _Lineage = Text2Bytes(value, 100)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Designation() As Byte
        Public Property Designation() As String
            Get
                Return Bytes2Text(_Designation)
            End Get
            Set(ByVal value As String)
                _Designation = Text2Bytes(value, 30)
            End Set
        End Property
        ''' <summary>
        ''' The Doubles start at offset 200, right after the Designation slot, because Pack:=1
        ''' leaves no alignment gap. Inserting or reordering a field shifts every later offset.
        ''' </summary>
        Public TOVer As Double
        Public Brokerage As Double
        Public Salary As Double
        Public Target As Double
        Public Variance As Double
        Public Basic As Double
        Public Refund As Double
        Public TOVerComm As Double
        Public CommBrokerage As Double
        Public TOVerCurr As Double
        Public CurrBrokerage As Double
        Public CommRefund As Double
        Public CurrRefund As Double
        Public GrossRefund As Double
        Public EquityNet As Double
        Public CommNet As Double
        Public CurrNet As Double
        Public GrossNet As Double
        Public GrossBrokerage As Double
        ''' <summary>
        ''' The four Integer fields follow the last Double at offset 352, which puts TransActionDt
        ''' at 368.
        ''' </summary>
        Public NoofAccounts As Integer
        Public TotNoofAccounts As Integer
        Public isFamily As Integer
        Public Custype As Integer
        ''' <summary>Date number of the row (date-wise tracker); 0 ends a packet.</summary>
        Public TransActionDt As UInt32
    End Structure

    ''' <summary>
    ''' Tracker reply packet: 50 rows of 372 bytes plus PktCount, 18604 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BrokGridData
        Public Const cNoOfRecs As Int16 = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As BrokData
        ''' <summary>Packets still to come; 0 on the last one.</summary>
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' Tracker request, 146 bytes: iTo, iFrom, Eth and DesignationCode as four 4-byte numbers at
    ''' offsets 0 to 12. Then come Lineage (100) and UserID, Exch and EntityID (10 each).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BrokGridDataReq
        ''' <summary>
        ''' iTo comes before iFrom in the layout, so swapping these two lines swaps the range the
        ''' receiver reads.
        ''' </summary>
        Public iTo As UInt32
        Public iFrom As UInt32
        Public Eth As Integer
        Public DesignationCode As Integer
        ''' <summary>
        ''' Lineage starts at offset 16, after the four numbers.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Lineage() As Byte
        Public Property Lineage() As String
            Get
                Return Bytes2Text(_Lineage)
            End Get
            Set(ByVal value As String)
                _Lineage = Text2Bytes(value, 100)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _UserID() As Byte
        Public Property UserID() As String
            Get
                Return Bytes2Text(_UserID)
            End Get
            Set(ByVal value As String)
                _UserID = Text2Bytes(value, 10)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Exch() As Byte
        Public Property Exch() As String
            Get
                Return Bytes2Text(_Exch)
            End Get
            Set(ByVal value As String)
                _Exch = Text2Bytes(value, 10)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _EntityID() As Byte
        Public Property EntityID() As String
            Get
                Return Bytes2Text(_EntityID)
            End Get
            Set(ByVal value As String)
                _EntityID = Text2Bytes(value, 10)
            End Set
        End Property
        ''' <summary>The designation code as the server binds it.</summary>
        Public ReadOnly Property Designation() As String
            Get
                ' Built from DesignationCode on each read and holds no bytes of its own; a code of
                ' 7 gives "7".
                Return DesignationCode.ToString
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' A request carrying only the user ID in a 10-byte slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ClientReq
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _UserID() As Byte
        Public Property UserID() As String
            Get
                Return Bytes2Text(_UserID)
            End Get
            Set(ByVal value As String)
                _UserID = Text2Bytes(value, 10)
            End Set
        End Property
    End Structure
End Module
