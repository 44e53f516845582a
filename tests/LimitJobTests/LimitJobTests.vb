Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports LimitStructure.mdlStructureServer
Imports xLimitStation
Imports xLimitStation.mdlCommon
Imports Xunit

''' <summary>
''' The limit-request jobs end to end: this process runs the client program (its forms' own code),
''' a Peer plays the other client, both against the SQL Server and Limit server stand-ins.
''' Run under xvfb-run with MONO_IOMAP=all.
''' </summary>
Public Class LimitJobTests
    Implements IClassFixture(Of StandIns)

    Private ReadOnly m_fx As StandIns

    Public Sub New(ByVal fx As StandIns)
        m_fx = fx
    End Sub

    ''' <summary>
    ''' Branch: New Limit Request for NIR01 by Bank Transfer with a 40 KB cheque image. HO sees it
    ''' (forwarded, with the bank's code) and gets the image back whole; HO's approval then changes
    ''' the branch's row and the branch user's available limit.
    ''' </summary>
    <Fact>
    Public Sub BranchRequestWithChequeReachesHOAndApprovalComesBack()
        Using ho As New Peer(m_fx.Port, "HO01", "ho123")
            Client.LoginAs("BR01", "branch123")
            Dim f As frmLimitStation = OpenLimitStation()
            Ctl(Of ComboBox)(f, "cmbClientCode").SelectedItem = "NIR01"
            Ctl(Of Control)(f, "xtbLimitAmount").Text = "100000"
            Dim cmbBank As ComboBox = Ctl(Of ComboBox)(f, "cmbBankName")
            Ctl(Of ComboBox)(f, "cmbMode").SelectedIndex = eRequestBasis.Basis_of_Bank_Cheque
            Assert.True(Pump(Function() cmbBank.Items.Count > 0))
            cmbBank.SelectedIndex = 0
            Ctl(Of Control)(f, "xtbChequeNo").Text = "CHQ123"
            Dim sImg As String = ChequeImageFile()
            Ctl(Of Control)(f, "xtbFilePath").Text = sImg
            f.ConvertImageFiletoBytes(sImg)
            Dim btnSave As Button = Ctl(Of Button)(f, "btnSave")
            btnSave.Enabled = CBool(CallPrivate(f, "CheckValidation"))
            btnSave.PerformClick()

            Dim req As ReqLimitData = Peer.Decode(Of ReqLimitData)(ho.WaitFor(MessageCodes.NewLimitMCast))
            Assert.Equal("NIR01", req.ClientCode)
            Assert.Equal("ICICI", req.BankCode)
            Assert.True(req.isChqImageAdded)
            Dim cfg As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "cfgParams")
            Assert.True(Pump(Function() f.FindReqIDRow(req.DocketNo) > 0))

            ' HO asks for the image once the branch has uploaded it.
            Assert.Equal(File.ReadAllBytes(sImg), ViewImage(ho, req.DocketNo))

            Dim sAvail As String = Ctl(Of ToolStripItem)(f, "tlpAvailableLimit").Text
            ho.Send(MessageCodes.UpdateStatusByHo, New UpdateStatusHo With {.DocketNo = req.DocketNo, .ReqIDClient = req.ClientReqID,
                    .status = eStatus.Approved, .ClientCode = "NIR01", .Segment = "E", .ApproveBy = "HO01", .GroupID = "", .HORemarks = "ok",
                    .AppLimit = New LimitData With {.M2MLimitCash = 150000, .MarginCash = 20000, .MarginValue = 150000}})
            Dim iRow As Integer = f.FindReqIDRow(req.DocketNo)
            Assert.True(Pump(Function() CStr(cfg.Rows(iRow)("Status")) = "Approved" AndAlso Ctl(Of ToolStripItem)(f, "tlpAvailableLimit").Text <> sAvail), sAvail)
            Assert.Equal(150000.0, CDbl(cfg.Rows(iRow)("AppM2M")))
        End Using
    End Sub

    Private Function OpenLimitStation() As frmLimitStation
        Ctl(Of ToolStripMenuItem)(g_objMDIMain, "mnuLimit_New").PerformClick()
        Assert.True(Pump(Function() g_ofrmLimit IsNot Nothing AndAlso Ctl(Of ComboBox)(g_ofrmLimit, "cmbMode").Items.Count = 3))
        Return g_ofrmLimit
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

    ''' <summary>The image of a docket as the server sends it (ImageView chunks), retried until the upload has landed.</summary>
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
            Pump(Function() False, 200)
        Next
        Return Nothing
    End Function
End Class
