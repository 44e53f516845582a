''' <summary>Bitness of the client's Windows, kept by the client in g_oCurrOSBit. The Pack-1 frames are
''' laid out alike on both, so the framing helpers accept it and lay out the bytes the same way.</summary>
Public Enum eOSBit
    x86 = 0
    x64 = 1
End Enum

''' <summary>Imported by the client (Imports ClientServer.eSocketMode); no member is used.</summary>
Public Enum eSocketMode
    SockBlocking = 0
    SockNonBlocking = 1
End Enum

''' <summary>Imported by the client (Imports ClientServer.eClntConnType); no member is used.</summary>
Public Enum eClntConnType
    ClntLAN = 0
    ClntInternet = 1
End Enum

''' <summary>One message taken out of the stream: its code and its payload.</summary>
Public Class clsServerResp
    Public MsgCd As UShort
    Public bytData() As Byte
End Class
