Imports System.IO.Compression
Imports LimitStructure.mdlStructureServer

''' <summary>
''' The frame on the wire, both ways:
'''   ComprMsgHdr (4 bytes: MsgCompLen UInt16, MsgLen UInt16, little-endian, Pack 1)
'''   followed by MsgCompLen bytes of body.
''' The body is the message (MSGHEADER + payload) in zlib format (RFC 1950: 2-byte header, deflate,
''' Adler-32) when that is strictly shorter; then MsgCompLen &lt; MsgLen. Otherwise the message goes
''' as it is and MsgCompLen = MsgLen (as mdlClientCommon.PrefixWithCompHdr does).
''' MSGHEADER.MsgLen inside the message: the client's sends (SendData2Server, GetBytes2Send) set it to
''' payload + MSGHEADER; the client's receive side (ProcessDataPackets) reads it as the payload alone.
''' The frame split itself never looks at MSGHEADER.MsgLen, only at ComprMsgHdr.
''' Both lengths are UInt16, so a message is at most 65535 bytes.
''' </summary>
Public Module mdlFraming

    Private Const COMPR_HDR_LEN As Integer = 4
    Private Const MSG_HDR_LEN As Integer = 4

    ''' <summary>The ComprMsgHdr at the start of the buffer (zeros where the buffer is shorter).</summary>
    Public Function GetCompHdr(ByVal bytes() As Byte) As ComprMsgHdr
        Dim hdr As New ComprMsgHdr
        If bytes IsNot Nothing AndAlso bytes.Length >= COMPR_HDR_LEN Then
            hdr.MsgCompLen = BitConverter.ToUInt16(bytes, 0)
            hdr.MsgLen = BitConverter.ToUInt16(bytes, 2)
        End If
        Return hdr
    End Function

    ''' <summary>
    ''' Takes the first frame (ComprMsgHdr + MsgCompLen body bytes, described by comprHdr) out of
    ''' bytes: bytes is left holding what follows it, possibly an empty array. Returns the message
    ''' (MSGHEADER + payload), inflated when it was sent compressed. Returns Nothing and leaves bytes
    ''' untouched when the frame is not complete yet; returns Nothing after removing the frame when
    ''' its body does not inflate to MsgLen bytes.
    ''' </summary>
    Public Function GetBytes2Process(ByRef bytes() As Byte, ByVal comprHdr As ComprMsgHdr, ByVal oOSBit As eOSBit) As Byte()
        If bytes Is Nothing Then Return Nothing
        Dim iFrameLen As Integer = COMPR_HDR_LEN + comprHdr.MsgCompLen
        If bytes.Length < iFrameLen Then Return Nothing
        Dim body(comprHdr.MsgCompLen - 1) As Byte
        Array.Copy(bytes, COMPR_HDR_LEN, body, 0, body.Length)
        Dim rest(bytes.Length - iFrameLen - 1) As Byte
        Array.Copy(bytes, iFrameLen, rest, 0, rest.Length)
        bytes = rest
        If comprHdr.MsgCompLen >= comprHdr.MsgLen Then Return body
        Return ZlibInflate(body, comprHdr.MsgLen)
    End Function

    ''' <summary>The MSGHEADER at the start of a message.</summary>
    Public Function GetMsgHdr(ByVal bytes() As Byte) As MSGHEADER
        Dim hdr As New MSGHEADER
        If bytes IsNot Nothing AndAlso bytes.Length >= MSG_HDR_LEN Then
            hdr.MsgLen = BitConverter.ToUInt16(bytes, 0)
            hdr.MsgCd = CType(BitConverter.ToUInt16(bytes, 2), MessageCodes)
        End If
        Return hdr
    End Function

    ''' <summary>
    ''' The message clsClient.Send takes: MSGHEADER (MsgLen = payload + MSGHEADER, as SendData2Server
    ''' sets it) followed by the payload. oData is a Byte() taken as it is, a Pack-1 structure, or
    ''' Nothing for no payload.
    ''' </summary>
    Public Function GetBytes2Send(ByVal oData As Object, ByVal MsgCode As MessageCodes, ByVal oOSBit As eOSBit) As Byte()
        Dim payload() As Byte
        If oData Is Nothing Then
            payload = New Byte() {}
        ElseIf TypeOf oData Is Byte() Then
            payload = DirectCast(oData, Byte())
        Else
            payload = LimitStructure.mdlCommon.Struct2Bytes(oData)
        End If
        Dim msg(MSG_HDR_LEN + payload.Length - 1) As Byte
        BitConverter.GetBytes(CUShort(msg.Length)).CopyTo(msg, 0)
        BitConverter.GetBytes(CUShort(MsgCode)).CopyTo(msg, 2)
        payload.CopyTo(msg, MSG_HDR_LEN)
        Return msg
    End Function

    ''' <summary>
    ''' One frame for the wire: ComprMsgHdr + the message zlib-compressed when that is shorter (and
    ''' bCompress), else ComprMsgHdr + the message as it is. clsClient.Send frames with it; a server
    ''' frames its replies with it too.
    ''' </summary>
    Public Function BuildFrame(ByVal msg() As Byte, Optional ByVal bCompress As Boolean = True) As Byte()
        If msg Is Nothing Then msg = New Byte() {}
        If msg.Length > UShort.MaxValue Then Throw New ArgumentException("Message longer than 65535 bytes: " & msg.Length)
        Dim body() As Byte = msg
        If bCompress Then
            Dim z() As Byte = ZlibDeflate(msg)
            If z.Length < msg.Length Then body = z
        End If
        Dim frame(COMPR_HDR_LEN + body.Length - 1) As Byte
        BitConverter.GetBytes(CUShort(body.Length)).CopyTo(frame, 0)
        BitConverter.GetBytes(CUShort(msg.Length)).CopyTo(frame, 2)
        body.CopyTo(frame, COMPR_HDR_LEN)
        Return frame
    End Function

#Region "zlib (RFC 1950) over DeflateStream"

    Private Function ZlibDeflate(ByVal data() As Byte) As Byte()
        Using ms As New MemoryStream
            ms.WriteByte(&H78) : ms.WriteByte(&H9C)
            Using ds As New DeflateStream(ms, CompressionMode.Compress, True)
                ds.Write(data, 0, data.Length)
            End Using
            Dim a As UInteger = Adler32(data, data.Length)
            ms.WriteByte(CByte(a >> 24)) : ms.WriteByte(CByte((a >> 16) And &HFF))
            ms.WriteByte(CByte((a >> 8) And &HFF)) : ms.WriteByte(CByte(a And &HFF))
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>The inflated bytes, or Nothing when the header, length or Adler-32 is wrong.</summary>
    Private Function ZlibInflate(ByVal z() As Byte, ByVal iLen As Integer) As Byte()
        If z.Length < 6 OrElse (z(0) And &HF) <> 8 OrElse ((CInt(z(0)) << 8) Or z(1)) Mod 31 <> 0 OrElse (z(1) And &H20) <> 0 Then Return Nothing
        Dim out(iLen - 1) As Byte
        Dim n As Integer = 0
        Try
            Using ds As New DeflateStream(New MemoryStream(z, 2, z.Length - 6), CompressionMode.Decompress)
                Do While n < iLen
                    Dim r As Integer = ds.Read(out, n, iLen - n)
                    If r <= 0 Then Exit Do
                    n += r
                Loop
            End Using
        Catch ex As InvalidDataException
            Return Nothing
        End Try
        If n <> iLen Then Return Nothing
        Dim a As UInteger = Adler32(out, iLen)
        Dim t As Integer = z.Length - 4
        Dim stored As UInteger = (CUInt(z(t)) << 24) Or (CUInt(z(t + 1)) << 16) Or (CUInt(z(t + 2)) << 8) Or z(t + 3)
        If a <> stored Then Return Nothing
        Return out
    End Function

    Private Function Adler32(ByVal data() As Byte, ByVal iLen As Integer) As UInteger
        Dim a As UInteger = 1, b As UInteger = 0
        For i As Integer = 0 To iLen - 1
            a = (a + data(i)) Mod 65521UI
            b = (b + a) Mod 65521UI
        Next
        Return (b << 16) Or a
    End Function

#End Region

End Module
