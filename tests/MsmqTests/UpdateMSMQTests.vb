Imports System.Data
Imports System.IO
Imports Xunit
Imports LimitDataLayer
Imports LimitStructure.mdlStructureServer

''' <summary>
''' clsBusLogic.UpdateMSMQ for each client-type route of the seed data (stubs/SqlServer), reading
''' back what reached the queue folder of the System.Messaging stand-in (stubs/Messaging).
''' </summary>
Public Class UpdateMSMQTests
    Implements IClassFixture(Of SqlStandInFixture)

    ''' <summary>
    ''' QueuedRecords reads message files from the netz_in folder below this root.
    ''' </summary>
    Private ReadOnly m_Root As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "msmq")
    Private ReadOnly m_NetzIn As String = Path.Combine(m_Root, "127.0.0.1", "private$", "netz_in")
    Private ReadOnly m_BL As clsBusLogic
    Private ReadOnly m_sDbFile As String

    Public Sub New(ByVal oSql As SqlStandInFixture)
        ' MSMQ_ROOT is set before clsBusLogic is created. xUnit builds a new instance for each
        ' test, so each test sets it and then deletes and recreates the folder, which keeps
        ' earlier tests' messages out of the folder.
        Environment.SetEnvironmentVariable("MSMQ_ROOT", m_Root)
        If Directory.Exists(m_Root) Then Directory.Delete(m_Root, True)
        Directory.CreateDirectory(m_NetzIn)
        m_BL = New clsBusLogic(oSql.UdlFile)
        m_sDbFile = oSql.DbFile
        ' The IP mappings must load, because ClientWithoutMappedIpGivesMsg2 relies on NOIP01
        ' having no mapping.
        Assert.True(m_BL.ReloadIpAddress())
    End Sub

    ''' <summary>
    ''' Builds the same approval each time, with group G1 and iAdHocLimit 3. Only the client and
    ''' segment vary.
    ''' </summary>
    Private Shared Function Approval(ByVal sClient As String, ByVal sSegment As String) As UpdateStatusHo
        Dim st As New UpdateStatusHo
        st.ClientCode = sClient
        st.GroupID = "G1"
        st.Segment = sSegment
        st.iAdHocLimit = 3
        Return st
    End Function

    ''' <summary>"UploadType:UploadData" of each message in the queue, in sending order.</summary>
    Private Function QueuedRecords() As String()
        Dim l As New List(Of String)
        ' Each message is a .body file with a .props file beside it. The order comes from sorting
        ' the file names.
        For Each f As String In Directory.GetFiles(m_NetzIn, "*.body").OrderBy(Function(s) s)
            Dim st As MSMQUpload = CType(LimitStructure.mdlCommon.Bytes2Struct(File.ReadAllBytes(f), GetType(MSMQUpload)), MSMQUpload)
            ' Every queued body must carry message code 30235 and be labelled LimitUpdate in its
            ' properties.
            Assert.Equal(30235S, st.MsgHdr.MsgCode)
            Assert.Contains("Label=LimitUpdate", File.ReadAllText(Path.ChangeExtension(f, ".props")))
            ' Trailing NUL characters are cut from UploadData so the record compares as plain
            ' text.
            l.Add(st.UploadType & ":" & st.UploadData.TrimEnd(Chr(0)))
        Next
        Return l.ToArray()
    End Function

    <Fact> Public Sub BptSendsTheCashRecord()
        ' BPT gives bStatus True, Msg "1" and exactly one type-2 record for BPT01.
        Dim r = m_BL.UpdateMSMQ(Approval("BPT01", "E"), "BPT")
        Assert.True(r.bStatus)
        Assert.Equal("1", r.Msg)
        Assert.Equal({"2:2|BPT01|G1|5000|||||35|||||-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|0|-1|0.75||1||-1|-1|-1|-1|-1|0|0|0|-1|0|"}, QueuedRecords())
    End Sub

    <Fact> Public Sub NirSendsOnlyTheFnoRecord()
        ' NIR with segment C queues a single record for NIR01.
        Dim r = m_BL.UpdateMSMQ(Approval("NIR01", "C"), "NIR")
        Assert.True(r.bStatus)
        Assert.Equal({"2:2|NIR01|G1|30000|||||16|||||-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|-1|30000|-1|0|-1|-1|-1|-1|-1|1|0|0|0|"}, QueuedRecords())
    End Sub

    <Fact> Public Sub EnrUpdatesTheAdHocLimitInsteadOfSending()
        Dim r = m_BL.UpdateMSMQ(Approval("ENR01", "E"), "ENR")
        Assert.True(r.bStatus)
        ' For ENR nothing reaches the queue. The effect is checked in ClientMaster instead, where
        ' AdHocLmt must read 5000.
        Assert.Empty(QueuedRecords())
        Using oConn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & m_sDbFile)
            oConn.Open()
            Dim oCmd As New Mono.Data.Sqlite.SqliteCommand("SELECT AdHocLmt FROM ClientMaster WHERE ClientCode = @ClientCode", oConn)
            oCmd.Parameters.AddWithValue("@ClientCode", "ENR01")
            Assert.Equal(5000D, CDec(oCmd.ExecuteScalar()))
        End Using
    End Sub

    <Fact> Public Sub EmkSendsNothingAndCountsAsFailed()
        ' For EMK, bStatus is False even though Msg is "1", and the queue stays empty.
        Dim r = m_BL.UpdateMSMQ(Approval("EMK01", "E"), "EMK")
        Assert.False(r.bStatus)
        Assert.Equal("1", r.Msg)
        Assert.Empty(QueuedRecords())
    End Sub

    <Fact> Public Sub ClientWithoutMappedIpGivesMsg2()
        ' NOIP01 has no mapped IP, so the call fails with Msg "2" before anything is queued.
        Dim r = m_BL.UpdateMSMQ(Approval("NOIP01", "E"), "BPT")
        Assert.False(r.bStatus)
        Assert.Equal("2", r.Msg)
        Assert.Empty(QueuedRecords())
    End Sub
End Class
