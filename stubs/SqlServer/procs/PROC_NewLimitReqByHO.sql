-- Stand-in procedure: HO requests and approves in one step: the approved amounts equal the requested
-- ones, ApprovedBy = RequestedBy, LimitReqType 1. Returns the new vwLimitRequest row.
INSERT INTO LimitRequest (ClientCode, ClientReqID, CashBuy, CashSell, M2MLimitCash, M2MlimitFno, FNOExposure, FNOOption,
 MarginCash, MarginFno, MarginValue, RequestMode, ChequeNo, ChqDate, BankCode, BranchRemarks, RequestedBy, Status, Segment,
 LimitReqType, iReqDateTime, iAppDateTime, AppCashBuy, AppCashSell, AppM2MLimitCash, AppM2MlimitFno, AppFNOExposure,
 AppFNOOption, AppMarginCash, AppMarginFno, AppMarginValue, ApprovedBy)
SELECT @ClientCode, @ClientReqID, @CashBuy, @CashSell, @M2MLimitCash, @M2MLimitFNO, @FNOExpo, @FNOOpt, @MarginCash, @MarginFNO,
 @MarginValue, @RequestMode, @ChqRefNo, CAST(@ChqDate AS INTEGER), @BankCode, @BranchRemark, @RequestedBy, @Status, @SegMentType,
 1, NowN, NowN, @CashBuy, @CashSell, @M2MLimitCash, @M2MLimitFNO, @FNOExpo, @FNOOpt, @MarginCash, @MarginFNO, @MarginValue,
 @RequestedBy FROM vwNow WHERE EXISTS (SELECT 1 FROM ClientMaster WHERE ClientCode = @ClientCode);
SELECT * FROM vwLimitRequest WHERE DocketNo = last_insert_rowid() AND changes() > 0;
