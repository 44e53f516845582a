Imports System.Runtime.InteropServices
Imports ClientServer
Imports LimitStructure.mdlStructureServer

Public Class FramingTests

    ''' <summary>
    ''' libz's own uncompress checks the body independently of ClientServer. It returns 0 on
    ''' success, and destLen is both the buffer size in and the written length out.
    ''' </summary>
    <DllImport("libz.so.1")>
    Private Shared Function uncompress(ByVal dest() As Byte, ByRef destLen As UIntPtr, ByVal source() As Byte, ByVal sourceLen As UIntPtr) As Integer
    End Function

    ' Takes one message out the way mdlClientCommon.ProcessDataPackets does; payload = after MSGHEADER.
    Private Shared Function TakeMessage(ByRef buf() As Byte, ByRef code As MessageCodes) As Byte()
        ' buf is passed ByRef. A consumed frame, good or corrupt, is removed from its front.
        ' Nothing comes back when no complete valid message is there.
        Dim msg() As Byte = GetBytes2Process(buf, GetCompHdr(buf), eOSBit.x86)
        If msg Is Nothing Then Return Nothing
        code = GetMsgHdr(msg).MsgCd
        ' MSGHEADER is 4 bytes and MsgLen counts it, so 3 payload bytes give MsgLen 7.
        Return msg.Skip(4).ToArray()
    End Function

    <Fact>
    Public Sub TwoFramesCompressedAndPlainThenPartialFrameStays()
        Dim big(999) As Byte                       ' zeros: deflates well below its size
        big(500) = 7
        Dim small() As Byte = {1, 2, 3}            ' zlib would make it longer: sent as it is
        Dim f1() As Byte = BuildFrame(GetBytes2Send(big, MessageCodes.ServerConfig, eOSBit.x86))
        ' Built with eOSBit.x64 but read back with x86 below, and it still decodes.
        Dim f2() As Byte = BuildFrame(GetBytes2Send(small, MessageCodes.Login, eOSBit.x64))
        Dim f3() As Byte = BuildFrame(GetBytes2Send(small, MessageCodes.LogOff, eOSBit.x86))
        ' A body is compressed only when that makes it shorter. A plain frame carries MsgCompLen
        ' equal to MsgLen.
        Assert.True(GetCompHdr(f1).MsgCompLen < GetCompHdr(f1).MsgLen)
        Assert.Equal(GetCompHdr(f2).MsgLen, GetCompHdr(f2).MsgCompLen)
        Assert.Equal(CUShort(3 + 4), GetMsgHdr(GetBytes2Send(small, MessageCodes.Login, eOSBit.x86)).MsgLen)

        ' Two whole frames followed by the first 6 bytes of a third, as one socket read might
        ' deliver.
        Dim buf() As Byte = f1.Concat(f2).Concat(f3.Take(6)).ToArray()
        Dim code As MessageCodes
        Assert.Equal(big, TakeMessage(buf, code))
        Assert.Equal(MessageCodes.ServerConfig, code)
        Assert.Equal(small, TakeMessage(buf, code))
        Assert.Equal(MessageCodes.Login, code)
        ' Only the 6 bytes of the partial frame remain after the two takes.
        Assert.Equal(6, buf.Length)
        Assert.Null(TakeMessage(buf, code))
        Assert.Equal(6, buf.Length)               ' an incomplete frame is left for the next arrival
    End Sub

    <Fact>
    Public Sub CompressedBodyIsStandardZlib()
        ' 400 repeated 'A' bytes compress, so the frame body is a zlib stream.
        Dim msg() As Byte = GetBytes2Send(Text.Encoding.ASCII.GetBytes(New String("A"c, 400)), MessageCodes.Notification, eOSBit.x86)
        Dim frame() As Byte = BuildFrame(msg)
        ' The first 4 bytes of a frame are the compression header, and the zlib data follows.
        Dim body() As Byte = frame.Skip(4).ToArray()
        ' Sized to the uncompressed message, so a successful inflate fills it exactly.
        Dim out(msg.Length - 1) As Byte
        Dim outLen As New UIntPtr(CUInt(out.Length))
        Assert.Equal(0, uncompress(out, outLen, body, New UIntPtr(CUInt(body.Length))))
        Assert.Equal(msg, out)
    End Sub

    <Fact>
    Public Sub CorruptCompressedFrameIsDroppedAndNextFrameRead()
        ' 300 zero bytes compress, so the frame ends with the zlib checksum that the next line
        ' spoils.
        Dim bad() As Byte = BuildFrame(GetBytes2Send(New Byte(299) {}, MessageCodes.Login, eOSBit.x86))
        bad(bad.Length - 1) = CByte(bad(bad.Length - 1) Xor &HFF)   ' Adler-32 no longer matches
        Dim good() As Byte = BuildFrame(GetBytes2Send(New Byte() {9}, MessageCodes.LogOff, eOSBit.x86))
        Dim buf() As Byte = bad.Concat(good).ToArray()
        Dim code As MessageCodes
        ' The corrupt frame yields Nothing but is still removed, so the next call reaches the good
        ' frame and the buffer ends empty.
        Assert.Null(TakeMessage(buf, code))
        Assert.Equal(New Byte() {9}, TakeMessage(buf, code))
        Assert.Empty(buf)
    End Sub

End Class
