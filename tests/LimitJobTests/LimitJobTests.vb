Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports LimitStructure.mdlStructureServer
Imports xLimitStation
Imports xLimitStation.mdlCommon
Imports Xunit

''' <summary>
''' The limit-request jobs end to end: this process runs the client program (its forms' own code,
''' on Ui's thread), a Peer plays the other client, both against the SQL Server and Limit server
''' stand-ins. Run under xvfb-run with MONO_IOMAP=all.
''' </summary>
Public Class LimitJobTests
    Implements IClassFixture(Of StandIns)

    Private ReadOnly m_fx As StandIns

    Public Sub New(ByVal fx As StandIns)
        m_fx = fx
    End Sub

    ''' <summary>
    ''' Branch: New Limit Request for NIR01 by bank cheque with a 40 KB image. HO gets it forwarded
    ''' (with the bank's code) and the image back whole; HO's approval then changes the branch's
    ''' row and the branch user's available limit.
    ''' </summary>
    <Fact>
    Public Sub BranchRequestWithChequeReachesHOAndApprovalComesBack()
        Client.LoginAs(m_fx, "BR01", "branch123")
        Using ho As New Peer(m_fx.LimitPort, "HO01", "ho123")
            Dim f As frmLimitStation = OpenFromMenu("mnuLimit_New", Function() g_ofrmLimit)
            Dim sImg As String = ChequeImageFile()
            Ui.Run(Sub()
                       Ctl(Of ComboBox)(f, "cmbClientCode").SelectedItem = "NIR01"
                       Ctl(Of Control)(f, "xtbLimitAmount").Text = "100000"
                       Ctl(Of ComboBox)(f, "cmbMode").SelectedIndex = eRequestBasis.Basis_of_Bank_Cheque
                   End Sub)
            Dim cmbBank As ComboBox = Ctl(Of ComboBox)(f, "cmbBankName")
            Assert.True(Ui.WaitFor(Function() cmbBank.Items.Count > 0))
            Ui.Run(Sub()
                       cmbBank.SelectedIndex = 0
                       Ctl(Of Control)(f, "xtbChequeNo").Text = "CHQ123"
                       Ctl(Of Control)(f, "xtbFilePath").Text = sImg
                       ' The Browse dialog is cancelled as it appears: the path in the box is read.
                       Dim tmr As New Timer With {.Interval = 200}
                       AddHandler tmr.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "DialogForm").ToList.ForEach(Sub(d) d.Close())
                       tmr.Start()
                       CallPrivate(f, "btnBrowse_Click", Nothing, EventArgs.Empty)
                       tmr.Stop()
                       Assert.NotNull(Ctl(Of PictureBox)(f, "picImageUploaded").Image)
                       CallPrivate(f, "xtb_LostFocus", Nothing, EventArgs.Empty)
                       Ctl(Of Button)(f, "btnSave").PerformClick()
                   End Sub)

            Dim req As ReqLimitData = Peer.Decode(Of ReqLimitData)(ho.WaitFor(MessageCodes.NewLimitMCast))
            Assert.Equal("NIR01", req.ClientCode)
            Assert.Equal("ICICI", req.BankCode)
            Assert.True(req.isChqImageAdded)
            Assert.True(Ui.WaitFor(Function() f.FindReqIDRow(req.DocketNo) > 0))
            ' HO gets the image back whole once the branch has uploaded it.
            Assert.Equal(File.ReadAllBytes(sImg), ViewImage(ho, req.DocketNo))

            Dim lAvail As Long = Ui.Get(Function() CLng(g_htLoginIDWiseLimitAmt("BR01")))
            ho.Send(MessageCodes.UpdateStatusByHo, New UpdateStatusHo With {.DocketNo = req.DocketNo, .ReqIDClient = req.ClientReqID,
                    .status = eStatus.Approved, .ClientCode = "NIR01", .Segment = "E", .ApproveBy = "HO01", .GroupID = "", .HORemarks = "ok",
                    .AppLimit = New LimitData With {.M2MLimitCash = 150000, .MarginCash = 20000, .MarginValue = 150000}})
            Dim cfg As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "cfgParams")
            Assert.True(Ui.WaitFor(Function() CStr(cfg.Rows(f.FindReqIDRow(req.DocketNo))("Status")) = "Approved"))
            Assert.Equal(150000.0, Ui.Get(Function() CDbl(cfg.Rows(f.FindReqIDRow(req.DocketNo))("AppM2M"))))
            ' The branch's available limit drops by the approved request's M2M amount.
            Dim lLeft As Long = lAvail - CLng(req.ReqLimit.M2MLimitCash)
            Assert.True(Ui.WaitFor(Function() Ctl(Of ToolStripItem)(f, "tlpAvailableLimit").Text = "Available Limit :" & lLeft), Ui.Get(Function() Ctl(Of ToolStripItem)(f, "tlpAvailableLimit").Text))
            Assert.Equal("Limit Availed :" & (900000 - lLeft), Ui.Get(Function() Ctl(Of ToolStripItem)(f, "tlpLimitAvailed").Text))
            ' A click on the tick removes the image and shows the removed mark.
            Ui.Run(Sub() CallPrivate(f, "picImageUploaded_Click", Nothing, EventArgs.Empty))
            ' For an SHI desk a segment switch brings that segment's deposit (NIR01: cash 60000, commodity 30000).
            Ui.Run(Sub()
                       g_ClientType = "SHI"
                       Try
                           Ctl(Of RadioButton)(f, "radEquity").Checked = True
                           Ctl(Of Control)(f, "xtbLimitAmount").Text = "1000"
                           Ctl(Of RadioButton)(f, "radCommodity").Checked = True
                       Finally
                           g_ClientType = "BPT"
                       End Try
                   End Sub)
            Assert.Equal("30000", Ui.Get(Function() Ctl(Of Label)(f, "lblMorningLimit").Text))
        End Using
    End Sub

    ''' <summary>
    ''' HO: a branch request arriving while Limit Approval is open shows in its grid; submitting it
    ''' still Pending, or approved with a negative amount, is refused by the form; approved with
    ''' amounts it goes to the branch and locks the row.
    ''' </summary>
    <Fact>
    Public Sub HOApprovesABranchRequestFromTheLimitApprovalGrid()
        Client.LoginAs(m_fx, "HO01", "ho123")
        Using br As New Peer(m_fx.LimitPort, "BR01", "branch123")
            Dim f As frmLimitStationForHo = OpenFromMenu("mnuLimit_Approve", Function() g_ofrmLimitHO)
            Dim req As ReqLimitData = SendRequest(br, "BPT01", 50000)
            Dim cfg As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "cfgViewAllLimit")
            Assert.True(Ui.WaitFor(Function() f.FindReqIDRow(req.DocketNo) > 0))
            Dim iRow As Integer = Ui.Get(Function() f.FindReqIDRow(req.DocketNo))
            Dim key = Sub(k As Keys) Ui.Run(Sub()
                                                 cfg.Row = iRow : cfg.RowSel = iRow
                                                 CallPrivate(f, "cfgViewAllLimit_KeyDown", cfg, New KeyEventArgs(k))
                                             End Sub)
            key(Keys.F4)
            Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Request is still pending. Cannot send")))
            key(Keys.F5)
            Ui.Run(Sub() cfg.Rows(iRow)("AppM2MLimitCash") = -5)
            key(Keys.F4)
            Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Amont Can not be Negative.Enter Amount Again")))
            Ui.Run(Sub()
                       cfg.Rows(iRow)("AppM2MLimitCash") = 60000
                       cfg.Rows(iRow)("AppMarginFNO") = 0
                   End Sub)
            Dim lBefore As Long = Ui.Get(Function() CLng(g_htLoginIDWiseLimitAmt("BR01")))
            key(Keys.F4)

            Dim st As UpdateStatusHo = Peer.Decode(Of UpdateStatusHo)(br.WaitFor(MessageCodes.HOLimitApprovalMCast))
            Assert.Equal(req.DocketNo, st.DocketNo)
            Assert.Equal(eStatus.Approved, st.status)
            Assert.Equal(60000.0F, st.AppLimit.M2MLimitCash)
            Assert.Equal("E", st.Segment)
            Assert.True(Ui.WaitFor(Function() Not cfg.Rows(iRow).AllowEditing AndAlso cfg.Rows(iRow).Style IsNot Nothing AndAlso cfg.Rows(iRow).Style.Name = "Approved"))
            ' The requesting branch's available amount drops by the request's M2M amount (50000),
            ' as HO's UserID Wise Limit shows it.
            Assert.True(Ui.WaitFor(Function() lBefore - CLng(g_htLoginIDWiseLimitAmt("BR01")) = 50000), lBefore & " -> " & Ui.Get(Function() CLng(g_htLoginIDWiseLimitAmt("BR01"))))
            Dim u As frmUserIDWiseLimit = OpenFromMenu("mnuUserIDWiseLimit", Function() g_ofrmUserIDWiseLimit)
            Dim cfgU As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(u, "cfgUsersLimit")
            Assert.Equal(lBefore - 50000, Ui.Get(Function() CLng(cfgU.Rows(cfgU.FindRow("BR01", 1, cfgU.Cols.IndexOf("UserId"), False, True, False))("AvailableLimit"))))
        End Using
    End Sub

    ''' <summary>HO: Request and Approve (ADD, code 14024) is stored approved and relayed to the branch with the program's client type.</summary>
    <Fact>
    Public Sub HORequestAndApproveReachesTheBranch()
        Client.LoginAs(m_fx, "HO01", "ho123")
        Using br As New Peer(m_fx.LimitPort, "BR01", "branch123")
            Dim f As frmReqApproveByHo = OpenFromMenu("mnuRequestAndApprove", Function() g_ofrmReqApproveByHo)
            Ui.Run(Sub()
                       Ctl(Of ComboBox)(f, "cmbClientCode").SelectedItem = "BPT01"
                       Ctl(Of ComboBox)(f, "cmbAddUpdate").SelectedItem = "ADD"
                       Ctl(Of Control)(f, "xtbMargin").Text = "25000"
                       CallPrivate(f, "btnApprove_Click", Nothing, EventArgs.Empty)
                   End Sub)
            Dim req As ReqLimitData = Peer.Decode(Of ReqLimitData)(br.WaitFor(MessageCodes.NewLimitByHOMCast))
            Assert.Equal("BPT01", req.ClientCode)
            Assert.Equal(eStatus.Approved, req.Status)
            Assert.Equal(3S, req.iAdHocLimit)
            Assert.Equal(25000.0F, req.ReqLimit.CashBuy)
            Assert.True(Ui.WaitFor(Function() Ui.Shown.Contains("Request sent to server")))
            ' Commodity straight to Options brings the options deposit (ENR01: commodity 100000, options 0).
            Ui.Run(Sub()
                       Ctl(Of ComboBox)(f, "cmbClientCode").SelectedItem = "ENR01"
                       Ctl(Of RadioButton)(f, "radCommodity").Checked = True
                       Ctl(Of RadioButton)(f, "radOptions").Checked = True
                   End Sub)
            Assert.Equal("0", Ui.Get(Function() Ctl(Of Label)(f, "lblDepositAmt").Text))
        End Using
    End Sub

    ''' <summary>
    ''' HO: Approve Limit Requests checks every ticked row against the user's limit (HO01: 18000000
    ''' on no deposit) before anything is sent; an options row shows the options deposit; an
    ''' approval of an eight-digit docket reaches its row.
    ''' </summary>
    <Fact>
    Public Sub ApproveLimitRequestsChecksEveryTickedRowAndTakesTheApproval()
        Client.LoginAs(m_fx, "HO01", "ho123")
        Using br As New Peer(m_fx.LimitPort, "BR01", "branch123")
            Dim f As FrmTBGrid = OpenFromMenu("mnuApproveLimit", Function() g_ofrmTBGrid)
            Dim reqAbove As ReqLimitData = SendRequest(br, "EMK01", 20000000)
            Dim reqWithin As ReqLimitData = SendRequest(br, "BPT01", 30000)
            Dim dt As Data.DataTable = CType(f.GetType.GetField("m_dt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Data.DataTable)
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "ctbtest")
            Dim rowOf = Function(iDocket As Integer) Enumerable.Range(0, grid.Splits(0).Rows.Count).First(Function(i) grid.Columns("ReqID").CellText(i) = CStr(iDocket))
            Assert.True(Ui.WaitFor(Function() dt.Select("ReqID=" & reqWithin.DocketNo).Length = 1))
            Dim iShown As Integer = Ui.Shown.Count
            Ui.Run(Sub()
                       grid(rowOf(reqAbove.DocketNo), "Tick") = True
                       grid(rowOf(reqWithin.DocketNo), "Tick") = True
                       grid.Row = rowOf(reqWithin.DocketNo)
                       CallPrivate(f, "btnApprove_Click", Nothing, EventArgs.Empty)
                   End Sub)
            Assert.True(Ui.WaitFor(Function() Ui.Shown.Count > iShown))
            Assert.Equal("Oops You Can't Approve this...This is Above Your Limit!!!", Ui.Shown(iShown))

            Ui.Run(Sub()
                       f.UpdateNewLimit(New ReqLimitData With {.ClientCode = "BPT01", .ClientReqID = 77, .DocketNo = 12345678, .Segment = "O",
                                        .Status = eStatus.Pending, .RequestedBy = "BR01", .BranchRemarks = "", .HORemarks = "", .GroupID = "G1",
                                        .ReqLimit = New LimitData With {.FNOOption = 4000}})
                       f.UpdateApprovalLimit(New UpdateStatusHo With {.DocketNo = 12345678, .status = eStatus.Approved, .ClientCode = "BPT01",
                                             .Segment = "O", .HORemarks = "ok", .AppLimit = New LimitData With {.FNOOption = 4000}}, 4000)
                   End Sub)
            Dim row As Data.DataRow = dt.Select("ReqID=12345678").Single
            Assert.Equal(0.0F, CSng(row("MornM2MLimit")))
            Assert.Equal("Approved", row("Status"))
        End Using
    End Sub

    ''' <summary>Login brings the predefined reasons (seed: four) that Ctrl+R offers in the approval grids.</summary>
    <Fact>
    Public Sub LoginBringsThePredefinedReasons()
        Client.LoginAs(m_fx, "HO01", "ho123")
        Assert.Equal({"Approved as per policy", "Cheque not cleared", "Client limit closed", "Insufficient margin"},
                     Ui.Get(Function() g_alReasons.Cast(Of String).ToArray))
    End Sub

    ''' <summary>HO: Individual Approved Request lists the requests HO01 decided today (seed: EMK01, ENR01 twice) with their values.</summary>
    <Fact>
    Public Sub IndividualApprovedRequestShowsTheDecidedRequests()
        Client.LoginAs(m_fx, "HO01", "ho123")
        Dim f As frmIndLimitReq = OpenFromMenu("mnuIndAppReq", Function() g_ofrmIndLimitReq)
        Dim cfg As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "cfgIndLimitAppGrid")
        Dim rows As List(Of String) = Ui.Get(Function() Enumerable.Range(1, cfg.Rows.Count - 1).Select(
            Function(r) String.Join("|", {"Status", "ReqID", "ClientCode", "Segment", "AppM2M"}.Select(Function(c) Convert.ToString(cfg.Rows(r)(c))))).ToList)
        Assert.True(rows.Count >= 3, String.Join(";", rows))
        Assert.Contains(rows, Function(r) r.StartsWith("Approved|") AndAlso r.EndsWith("|EMK01|Equity|15000"))
        Assert.Contains(rows, Function(r) r.StartsWith("PartlyApproved|") AndAlso r.EndsWith("|ENR01|Commodity|40000"))
        Assert.All(rows, Sub(r) Assert.DoesNotContain("||", r))
        ' The values are drawn: the first row's cells (17 pixels high) hold dark text.
        Dim bmp As Bitmap = Ui.Get(Function()
                                       Dim view As Control = cfg.Controls(0)
                                       Dim b As New Bitmap(view.Width, view.Height)
                                       view.DrawToBitmap(b, New Rectangle(Point.Empty, view.Size))
                                       Return b
                                   End Function)
        Dim iTop As Integer = Ui.Get(Function() CType(cfg.Controls(0), DataGridView).GetRowDisplayRectangle(1, False).Top)
        Assert.True(Enumerable.Range(0, bmp.Width).Sum(Function(x) Enumerable.Range(iTop + 2, 13).Count(Function(y) bmp.GetPixel(x, y).GetBrightness < 0.3)) > 50)
    End Sub

    ''' <summary>HO: All Client Margin Ledger, Refresh, then Save To Excel writes a file with a row for every client.</summary>
    <Fact>
    Public Sub MarginLedgerSavesItsRowsToAnExcelFile()
        Client.LoginAs(m_fx, "HO01", "ho123")
        Dim f As frmAllClientMarginLedger = OpenFromMenu("mnuAllClientMarginLedger", Function() g_ofrmAllClientMarginLedger)
        Dim sFile As String = Path.Combine(Path.GetTempPath, "ledger_" & Guid.NewGuid.ToString("N") & ".xls")
        Ui.Run(Sub()
                   ' The Save As dialog is answered with sFile.
                   Dim tmr As New Timer With {.Interval = 200}
                   AddHandler tmr.Tick, Sub()
                                            For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "DialogForm").ToList
                                                tmr.Stop()
                                                Dim fd As Object = d.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d)
                                                Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                                CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(fd), ComboBox).Text = sFile
                                                GetType(FileDialog).GetMethod("OnClickOpenSaveButton", flags).Invoke(fd, {Nothing, EventArgs.Empty})
                                            Next
                                        End Sub
                   tmr.Start()
                   CallPrivate(f, "mnuRefresh_Click", Nothing, EventArgs.Empty)
                   CallPrivate(f, "mnuSaveToExcel_Click", Nothing, EventArgs.Empty)
               End Sub)
        Dim sXml As String = File.ReadAllText(sFile)
        Dim asCodes() As String = Ui.Get(Function() g_objLimitReqs.GetClientCodes)
        Assert.Equal(asCodes.Length + 1, System.Text.RegularExpressions.Regex.Matches(sXml, "<(ss:)?Row[ >]").Count)
        Assert.All(asCodes, Sub(c) Assert.Contains(">" & c & "<", sXml))
        Assert.Contains("Total Records  : " & asCodes.Length, Ui.Get(Function() Ctl(Of ToolStripItem)(f, "tlpTotalRecords").Text))
    End Sub

    ''' <summary>
    ''' The client's table of the day's requests: two approvals of one client in the same second
    ''' still give the approved limit; a client holding requests but no morning record gets a new
    ''' request ID other than the morning record's 0, and its cheque image is kept.
    ''' </summary>
    <Fact>
    Public Sub RequestTableKeepsSameSecondApprovalsAndClientsWithoutAMorningRecord()
        Dim oReqs As New clsLimitReqs
        For Each iReqID As Integer In {1, 2}
            oReqs.AddLimitReq(New ReqLimitData With {.ClientCode = "BPT01", .ClientReqID = iReqID, .DocketNo = 70 + iReqID, .Segment = "E",
                              .iAppDateTime = 1000, .AppLimit = New LimitData With {.M2MLimitCash = 50000}})
        Next
        Assert.Equal(50000.0F, oReqs.GetMaxM2MLimitCash("BPT01"))
        Assert.NotEqual(0, oReqs.GetNewReqID("BPT01"))
        oReqs.AddLimitReq(New ReqLimitData With {.ClientCode = "NIR01", .ClientReqID = 5, .DocketNo = 80})
        oReqs.AddChequeImage(80, New Byte() {1, 2, 3})
        Assert.Equal(New Byte() {1, 2, 3}, oReqs.GetChqImage("NIR01", 5))
    End Sub

    ''' <summary>A branch's New Limit Request as the branch client sends it; returns the HO copy's echo to the branch.</summary>
    Private Function SendRequest(ByVal br As Peer, ByVal sClient As String, ByVal sngAmt As Single) As ReqLimitData
        br.Send(MessageCodes.NewLimit, New ReqLimitData With {.ClientCode = sClient, .DocketNo = -1, .ClientReqID = 900 + CInt(sngAmt \ 1000),
                .Segment = "E", .Status = eStatus.Pending, .RequestedBy = "BR01", .BranchRemarks = "test", .GroupID = "G1",
                .ReqLimit = New LimitData With {.M2MLimitCash = sngAmt, .MarginCash = 10000, .MarginValue = sngAmt}})
        Return Peer.Decode(Of ReqLimitData)(br.WaitFor(MessageCodes.NewLimit))
    End Function

    ''' <summary>A 40 KB bitmap: three 15000-byte chunks on the wire.</summary>
    Private Function ChequeImageFile() As String
        Dim sFile As String = Path.Combine(Path.GetTempPath, "cheque_" & Guid.NewGuid.ToString("N") & ".bmp")
        Using bmp As New Bitmap(120, 110)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawString("Pay 100000", SystemFonts.DefaultFont, Brushes.Black, 5, 40)
            End Using
            bmp.Save(sFile, Imaging.ImageFormat.Bmp)
        End Using
        Return sFile
    End Function

    ''' <summary>A docket's image as the server sends it (ImageView chunks), asked again until the upload has landed.</summary>
    Private Function ViewImage(ByVal p As Peer, ByVal iDocket As Integer) As Byte()
        For i As Integer = 1 To 50
            p.Send(MessageCodes.ImageView, New ViewChqImageReq With {.DocketNo = iDocket})
            Dim ms As New MemoryStream
            Do
                Dim m As KeyValuePair(Of MessageCodes, Byte()) = p.Take({MessageCodes.ImageView, MessageCodes.ErrorMsg})
                If m.Key = MessageCodes.ErrorMsg Then Exit Do
                Dim c As ChequeImage = Peer.Decode(Of ChequeImage)(m.Value)
                ms.Write(c.ImageData, 0, c.Length)
                If c.SendComplete Then Return ms.ToArray
            Loop
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function
End Class
