-- Stand-in procedure: a branch's new limit request (status as sent, normally Pending). Returns the new
-- request as one vwLimitRequest row (DocketNo assigned here, iReqDateTime = now).
INSERT INTO LimitRequest (ClientCode, ClientReqID, CashBuy, CashSell, M2MLimitCash, M2MlimitFno, FNOExposure, FNOOption,
 MarginCash, MarginFno, MarginValue, RequestMode, ChequeNo, ChqDate, BankCode, BranchRemarks, RequestedBy, Status, Segment,
 LimitReqType, iReqDateTime)
SELECT @ClientCode, @ClientReqID, @CashBuy, @CashSell, @M2MLimitCash, @M2MLimitFNO, @FNOExpo, @FNOOpt, @MarginCash, @MarginFNO,
 @MarginValue, @RequestMode, @ChqRefNo, CAST(@ChqDate AS INTEGER), @BankCode, @BranchRemark, @RequestedBy, @Status, @SegMentType,
 0, NowN FROM vwNow WHERE EXISTS (SELECT 1 FROM ClientMaster WHERE ClientCode = @ClientCode);
SELECT * FROM vwLimitRequest WHERE DocketNo = last_insert_rowid() AND changes() > 0;
