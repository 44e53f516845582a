' Stand-in for the Limit server: the list and report jobs of the client xLimitStation, each
' answered through LimitDataLayer.clsBusLogic in the packets the client's mdlResponse reads.
' Limit updation log, mapped IP list, client code manager mismatch, limit history (dates, a date's
' client codes, rows; also the BP variants), and the revenue tracker (entity tree, exchanges,
' base report, exchange-wise base report, RM performance, designations, entity-wise and
' date-wise tracker). A failure or no rows is an ErrorMsg carrying the request's code, on which
' the client clears that report.
Imports LimitStructure.mdlStructureServer
Imports LimitStructure.mdlStructureSalesMis
Imports FuncResponse = ClassLibrary.mdlStructure.FuncResponse

Public Module mdlReportHandlers

    Public Sub Register()
        Serve(MessageCodes.LimitUpdationLog, GetType(LoginIdWiseLimitAmtLog), Function(bl, b) bl.GetLoginIDwiseLimitAmtUpdationLog())
        Serve(MessageCodes.GETMappedBrIPLIST, GetType(MappedBrIPLIST), Function(bl, b) bl.GetMappedBrIPLIST())
        Serve(MessageCodes.ClientCodeManagerMismatch, GetType(MappedBrIPLIST), Function(bl, b) bl.GetClientCodeManagerMismatch())
        Serve(MessageCodes.GetLimitHistoryDate, GetType(LoginIdWiseLimitAmtLog), Function(bl, b) bl.GEtHistodyDates())
        For Each code As MessageCodes In {MessageCodes.GetLimitHistoryDateWiseCCode, MessageCodes.GetLimitHistoryDateWiseCCodeBP}
            Serve(code, GetType(HistoryLimit), Function(bl, b) bl.GetLimitHistoryDateWiseClientCode(Decode(Of HistoryDataReq)(b).iHisToryDate))
        Next
        For Each code As MessageCodes In {MessageCodes.GetHisToricalData, MessageCodes.GetHisToricalDataBP}
            Serve(code, GetType(HistoryLimit), Function(bl, b) bl.GEtHistoryData(Decode(Of HistoryDataReq)(b).ClientCode.Replace(vbNullChar, "").Trim,
                                                                                  Decode(Of HistoryDataReq)(b).iHisToryDate), AddressOf HistoryRow)
        Next
        Serve(MessageCodes.GetEntityIds, GetType(HeirarchyDataRes), Function(bl, b) bl.GetEntityIds())
        Serve(MessageCodes.GetExchange, GetType(GetExchange), Function(bl, b) bl.GetExch())
        Serve(MessageCodes.DesigNationMaster, GetType(DesigNationMaster), Function(bl, b) bl.GetDesignationMasterData())
        Serve(MessageCodes.BrokGridData, GetType(BrokGridData), Function(bl, b) bl.GetBrokData(Brok(b).Lineage, Brok(b).iTo, Brok(b).iFrom, Brok(b).Eth, Brok(b).UserID))
        Serve(MessageCodes.RMPerf, GetType(BrokGridData), Function(bl, b) bl.GetRMPerfData(Brok(b).Lineage, Brok(b).iTo, Brok(b).iFrom, Brok(b).Eth, Brok(b).UserID))
        Serve(MessageCodes.BrokGridExchWiseData, GetType(BrokGridData), Function(bl, b) bl.GetBrokDataExchWise(Brok(b).Lineage, Brok(b).iTo, Brok(b).iFrom, Brok(b).Eth, Brok(b).Exch))
        Serve(MessageCodes.BrokGridDataEntityWise, GetType(BrokGridData), Function(bl, b) bl.GetBrokDataEntityWise(Brok(b)))
        Serve(MessageCodes.BrokGridDataDateWise, GetType(BrokGridData), Function(bl, b) bl.GetBrokDataDateWise(Brok(b)))
    End Sub

    ''' <summary>Registers code: query runs on a new clsBusLogic and its table goes back under the same code in tPacket packets.</summary>
    Private Sub Serve(ByVal code As MessageCodes, ByVal tPacket As Type, ByVal query As Func(Of LimitDataLayer.clsBusLogic, Byte(), FuncResponse),
                      Optional ByVal fill As Func(Of DataRow, Object) = Nothing)
        Handle(code, Sub(s As clsSession, b() As Byte)
                         Dim r As FuncResponse = query(NewBusLogic(), b)
                         If r.bStatus AndAlso TypeOf r.oRetObject Is DataTable Then
                             SendInPackets(s, code, tPacket, CType(r.oRetObject, DataTable), fill)
                         Else
                             SendError(s, code, If(String.IsNullOrEmpty(r.Msg), "No data", r.Msg))
                         End If
                     End Sub)
    End Sub

    Private Function Decode(Of T)(ByVal b() As Byte) As T
        Return CType(LimitStructure.mdlCommon.Bytes2Struct(b, GetType(T)), T)
    End Function

    Private Function Brok(ByVal b() As Byte) As BrokGridDataReq
        Return Decode(Of BrokGridDataReq)(b)
    End Function

    ''' <summary>
    ''' A history row: HistoryLimitData carries one LimitData, so, as the client shows it (M2MLimit,
    ''' APPM2MLimit), its M2MLimitCash holds the requested and M2MlimitFno the approved M2M limit
    ''' (cash and F&amp;O added: a request has one of them by its segment).
    ''' </summary>
    Private Function HistoryRow(ByVal row As DataRow) As Object
        Dim rec As HistoryLimitData = CType(Row2Struct(row, GetType(HistoryLimitData)), HistoryLimitData)
        Dim lim As LimitData = rec.ReqLimit
        lim.M2MLimitCash = CSng(Num(row, "M2MLimitCash") + Num(row, "M2MlimitFno"))
        lim.M2MlimitFno = CSng(Num(row, "AppM2MLimitCash") + Num(row, "AppM2MlimitFno"))
        rec.ReqLimit = lim
        Return rec
    End Function

    Private Function Num(ByVal row As DataRow, ByVal sCol As String) As Double
        Return If(IsDBNull(row(sCol)), 0, Convert.ToDouble(row(sCol)))
    End Function

End Module
