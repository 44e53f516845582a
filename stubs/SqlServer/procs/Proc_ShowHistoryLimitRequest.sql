-- Stand-in procedure: requests of one day (@DataDt = start of the day; 0 = every day) and client ('' = all).
-- Columns = HistoryLimitData: ClientCode, RequestedBy, ApprovedBy, ClientName, BranchName, Segment, HORemarks,
-- BranchRemarks, DPStock, ProjRisk, ActualRisk, FinalLimit, OpBal, RequestMode, Status, iAppDateTime, iReqDateTime,
-- and ReqLimit's CashBuy ... MarginFNOValue; also AppM2MLimitCash, AppM2MlimitFno, DocketNo.
SELECT v.ClientCode, v.RequestedBy, v.ApprovedBy, v.ClientName, b.BranchName, v.Segment, v.HORemarks, v.BranchRemarks,
 c.ClientDpStock AS DPStock, v.ProjRisk, v.ActualRisk, v.AppM2MLimitCash + v.AppM2MlimitFno + v.AppFNOOption AS FinalLimit,
 c.Ledger AS OpBal, v.RequestMode, v.Status, v.iAppDateTime, v.iReqDateTime,
 v.CashBuy, v.CashSell, v.M2MLimitCash, v.M2MlimitFno, v.FNOExposure, v.FNOOption, v.MarginCash, v.MarginFno,
 v.DepositCash, v.DepositOpt, v.DepositFno, v.MarginValue, v.MarginFNOValue, v.AppM2MLimitCash, v.AppM2MlimitFno, v.DocketNo
 FROM vwLimitRequest v JOIN ClientMaster c ON c.ClientCode = v.ClientCode LEFT JOIN BranchMaster b ON b.BranchCode = v.BranchCode
 WHERE (COALESCE(@DataDt, 0) = 0 OR (v.iReqDateTime >= @DataDt AND v.iReqDateTime < @DataDt + 86400))
  AND (COALESCE(@ClientCode, '') = '' OR v.ClientCode = @ClientCode) ORDER BY v.iReqDateTime;
