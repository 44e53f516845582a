Imports Xunit
Imports LimitDataLayer
Imports LimitStructure.mdlStructureServer

''' <summary>LimitDataLayer's jobs through clsBusLogic against the SQL Server stand-in and its seed data.</summary>
Public Class BusLogicTests
    Implements IClassFixture(Of SqlStandInFixture)

    ''' <summary>
    ''' The fixture, and so its database, is shared by every test in this class. Changes such as
    ''' docket 1's approval or BR02's new password stay for the tests that run later.
    ''' </summary>
    Private ReadOnly m_BL As clsBusLogic

    Public Sub New(ByVal oFixture As SqlStandInFixture)
        m_BL = New clsBusLogic(oFixture.UdlFile)
    End Sub

    Private Shared Function LoginReq(ByVal sUser As String, ByVal sPassword As String) As LoginRequest
        Dim st As New LoginRequest
        st.UserID = sUser
        ' Passwords are sent only as their MD5 hash, so the seed data holds hashes too.
        st.Password = ClassLibrary.GetMD5Hash(sPassword)
        st.MachineID = "M1" : st.HDSerialNumber = "HD1" : st.MACAddress = "00-11-22-33-44-55"
        st.LocalIP = "127.0.0.1" : st.PublicIP = "127.0.0.1"
        Return st
    End Function

    ''' <summary>
    ''' Fails with the call's own Msg when bStatus is False, then reads oRetObject as a DataTable.
    ''' </summary>
    Private Shared Function Rows(ByVal r As ClassLibrary.FuncResponse) As DataRowCollection
        Assert.True(r.bStatus, r.Msg)
        Return CType(r.oRetObject, DataTable).Rows
    End Function

    <Fact> Public Sub LoginChecksPasswordAndRefusesASecondSession()
        Dim r = m_BL.ValidateLogin(LoginReq("BR01", "branch123"), New SortedList)
        Assert.True(r.bStatus)
        Assert.Equal("B01", CStr(CType(r.oRetObject, DataTable).Rows(0)("BranchID")))
        r = m_BL.ValidateLogin(LoginReq("BR01", "wrong"), New SortedList)
        Assert.False(r.bStatus)
        Assert.Equal("Invalid Password", r.Msg)
        ' A user found among the values of the logged-in list is refused even with the right
        ' password.
        Dim slLoggedIn As New SortedList From {{1, "BR01"}}
        Assert.Equal("Client Already Logged in", m_BL.ValidateLogin(LoginReq("BR01", "branch123"), slLoggedIn).Msg)
    End Sub

    <Fact> Public Sub InitLimitsAreTheBranchsClients()
        Dim oRows = Rows(m_BL.GetInitLimit("BR01"))
        ' Only the branch's two clients come back, in this order.
        Assert.Equal({"BPT01", "NIR01"}, oRows.Cast(Of DataRow).Select(Function(d) CStr(d("ClientCode"))))
        Assert.Equal(240000D, CDec(oRows(0)("CashBuy")))
    End Sub

    <Fact> Public Sub NewRequestShowsInTheDayRequests()
        Dim st As New ReqLimitData
        st.ClientCode = "NIR01" : st.RequestedBy = "BR01" : st.Segment = "E" : st.ChequeNo = "" : st.BankCode = ""
        st.BranchRemarks = "test" : st.Status = eStatus.Pending : st.ClientReqID = 77
        st.ReqLimit.CashBuy = 1234.5
        ' AddNewLimit answers with a one-row table holding the new DocketNo.
        Dim iDocket As Long = CLng(Rows(m_BL.AddNewLimit(st))(0)("DocketNo"))
        Dim oRow = Rows(m_BL.GetDayLimitReqs("BR01")).Cast(Of DataRow).Single(Function(d) CLng(d("DocketNo")) = iDocket)
        Assert.Equal(1234.5D, CDec(oRow("CashBuy")))
        Assert.Equal(77L, CLng(oRow("ClientReqID")))
        ' Status is stored as a number. A pending request reads 1 here, and an approved one reads
        ' 2 in the approval test.
        Assert.Equal(1L, CLng(oRow("Status")))
    End Sub

    <Fact> Public Sub HoApprovalUpdatesTheRequestOnce()
        Dim st As New UpdateStatusHo
        ' Docket 1 comes from the seed data.
        st.DocketNo = 1 : st.status = eStatus.Approved : st.HORemarks = "ok" : st.ApproveBy = "HO01"
        st.AppLimit.CashBuy = 45000
        Assert.True(m_BL.UpdateStatus(st).bStatus)
        Dim oRow = Rows(m_BL.GetDayLimitReqs("HO01")).Cast(Of DataRow).Single(Function(d) CLng(d("DocketNo")) = 1)
        Assert.Equal(2L, CLng(oRow("Status")))
        Assert.Equal(45000D, CDec(oRow("AppCashBuy")))
        Assert.Equal("HO01", CStr(oRow("ApprovedBy")))
        ' A second update of the same docket fails, so a request can be decided only once.
        Assert.False(m_BL.UpdateStatus(st).bStatus)
    End Sub

    <Fact> Public Sub ChequeImageIsStoredAndRead()
        Dim bImage(19999) As Byte
        ' A fixed seed gives the same 20000 bytes on every run.
        Call New Random(5).NextBytes(bImage)
        Assert.True(m_BL.AddChqImg(3, bImage).bStatus)
        Assert.Equal(bImage, CType(Rows(m_BL.GetImageDetails(3))(0)("ImageData"), Byte()))
        ' Docket 999 does not exist and docket 4 has no image, so both calls report failure.
        Assert.False(m_BL.AddChqImg(999, bImage).bStatus)
        Assert.False(m_BL.GetImageDetails(4).bStatus)
    End Sub

    <Fact> Public Sub HistoryByDateAndClient()
        ' Dates are stored as ClassLibrary.D2N numbers, and the first history day in the seed is
        ' two days ago.
        Dim iDay As Long = CLng(Rows(m_BL.GEtHistodyDates())(0)("UpdatationTime"))
        Assert.Equal(ClassLibrary.D2N(Today.AddDays(-2)), CUInt(iDay))
        Dim oCodes = Rows(m_BL.GetLimitHistoryDateWiseClientCode(iDay))
        Assert.Equal("BPT01", CStr(oCodes(0)("ClientCode")))
        Dim oRow = Rows(m_BL.GEtHistoryData("BPT01", iDay))(0)
        Assert.Equal("Old request", CStr(oRow("BranchRemarks")))
        ' A client with no history on that day gives a failed response, not an empty table.
        Assert.False(m_BL.GEtHistoryData("ENR01", iDay).bStatus)
    End Sub

    <Fact> Public Sub MisSummaryAddsUpEachSubtree()
        ' Now and seven days back bound the range, so today's seed rows are included.
        Dim iTo As Long = ClassLibrary.D2N(Now), iFrom As Long = ClassLibrary.D2N(Today.AddDays(-7))
        Dim oRows = Rows(m_BL.GetBrokData("HO", iTo, iFrom, 0, "HO01"))
        ' Per the comment below, 17000 × 1.0 + 17000 × 0.6 = 17000 + 10200 = 27200, compared to 3
        ' decimal places.
        Dim oZ1 = oRows.Cast(Of DataRow).Single(Function(d) CStr(d("EntityID")) = "Z1")
        ' R1 (x1.0) and R2 (x0.6) under Z1: NSE 12000 + BSE 5000 equity brokerage in the last week.
        Assert.Equal(27200.0, CDbl(oZ1("Brokerage")), 3)
        Assert.Equal(2, Rows(m_BL.GetBrokData("Z1", iTo, iFrom, 3, "HO01")).Count)
    End Sub

    <Fact> Public Sub PasswordChangeNeedsTheOldPassword()
        ' A wrong old password is refused, and the next login proves the stored password did not
        ' change.
        Dim r = m_BL.ChangePassword("BR02", ClassLibrary.GetMD5Hash("nope"), ClassLibrary.GetMD5Hash("pass1234"))
        Assert.Equal("Old password is wrong", r.Msg)
        Assert.True(m_BL.ValidateLogin(LoginReq("BR02", "branch123"), Nothing).bStatus)
        r = m_BL.ChangePassword("BR02", ClassLibrary.GetMD5Hash("branch123"), ClassLibrary.GetMD5Hash("pass1234"))
        Assert.Equal("Password changed successfully", r.Msg)
        Assert.True(m_BL.ValidateLogin(LoginReq("BR02", "pass1234"), Nothing).bStatus)
    End Sub
End Class
