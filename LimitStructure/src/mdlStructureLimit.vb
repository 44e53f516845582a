Imports System.Runtime.InteropServices

''' <summary>
''' The binary limit record posted to the trading system's OrderResponse queue.
''' </summary>
Public Module mdlStructureLimit
    ''' <summary>
    ''' Pack:=1 places the two Int16 fields back to back, so the header takes exactly 4 bytes with
    ''' MsgCode first.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure MSGHDR
        Public MsgCode As Int16
        Public MsgLength As Int16
    End Structure

    ''' <summary>
    ''' Size in memory, adding the fields in order with no padding: 4 header + 4 Token + 12 + 12 +
    ''' 12 for the three Int32 + 80 for ten Doubles + 4 + 8 + 4 = 140 bytes. The String properties
    ''' take no space; only the private byte arrays do.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LIMITUPDATE1
        Public MsgHdr As MSGHDR
        Public Token As Int32
        ''' <summary>
        ''' SizeConst and the length passed to Text2Bytes are both 12. Change them together so the
        ''' byte array matches the slot the layout reserves.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
        Private _DealerId() As Byte
        Public Property DealerId() As String
            Get
                Return Bytes2Text(_DealerId)
            End Get
            Set(ByVal value As String)
                _DealerId = Text2Bytes(value, 12)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
        Private _GroupId() As Byte
        Public Property GroupId() As String
            Get
                Return Bytes2Text(_GroupId)
            End Get
            Set(ByVal value As String)
                _GroupId = Text2Bytes(value, 12)
            End Set
        End Property
        Public Periodicity As Int32
        Public RetainMultiplier As Int32
        Public GrossCheck As Int32
        Public AdHocDeposit As Double
        Public Deposit As Double
        Public GrossExposureLimit As Double
        Public NetExposureLimit As Double
        Public NetSaleExposureLimit As Double
        Public NetPositionLimit As Double
        Public TurnoverLimit As Double
        Public PendingOrdersLimit As Double
        Public MTMLossLimit As Double
        Public MaxSingleTransValue As Double
        Public MaxSingleTransQty As Int32
        Public IMLimit As Double
        Public NetQuantityLimit As Int32
    End Structure
End Module
