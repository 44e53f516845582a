Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlCommon
Imports Xunit

Public Class StructureTests
    <Fact> Public Sub PacketsKeepTheSizesTheirCommentsStateAndRoundTrip()
        ' These byte counts are the packets' fixed sizes. Any change to a structure's fields or
        ' their marshalling shows up here first.
        Assert.Equal(11004, Struct2Bytes(New BranchMaster).Length)
        Assert.Equal(420, Struct2Bytes(New InitLimitData).Length)

        Dim stMsg As New stMessageAll With {.iMsgTyp = eMsgType.Notification, .Msg = "Market closes early", .LoginID = "HO1"}
        Dim bytes() As Byte = Struct2Bytes(stMsg)
        Assert.Equal(1038, bytes.Length)
        ' Bytes2Struct needs the target type passed in, and its result is cast back to the
        ' structure.
        Dim stBack As stMessageAll = CType(Bytes2Struct(bytes, GetType(stMessageAll)), stMessageAll)
        Assert.Equal(eMsgType.Notification, stBack.iMsgTyp)
        ' Compared after Trim, so only the text itself has to survive the round trip.
        Assert.Equal("Market closes early", stBack.Msg.Trim)
    End Sub

    <Fact> Public Sub VersionPacketKeepsItsTenFiles()
        Dim stVersion As New LimitStructure.mdlAutoUpdateStruct.VersionDetails With {.iLastPkt = 1}
        ' ReDim(9) gives ten elements, the ten file slots of one packet.
        ReDim stVersion.ClientVersion(9)
        stVersion.ClientVersion(3).FileName = "xLimitStation.exe"
        stVersion.ClientVersion(3).lastModified = 12345
        Dim stBack = CType(Bytes2Struct(Struct2Bytes(stVersion), stVersion.GetType), LimitStructure.mdlAutoUpdateStruct.VersionDetails)
        Assert.Equal("xLimitStation.exe", stBack.ClientVersion(3).FileName)
        ' 12345UI matches the field's unsigned type.
        Assert.Equal(12345UI, stBack.ClientVersion(3).lastModified)
        ' A slot that was never set reads back as an empty string, not Nothing.
        Assert.Equal("", stBack.ClientVersion(4).FileName)
        Assert.Equal(1, stBack.iLastPkt)
    End Sub
End Class
