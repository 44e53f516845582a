-- Stand-in procedure: morning limits of the user's clients (HO: all). Columns = InitLimitData members
-- (LimitData InitLimit unprefixed: CashBuy ... MarginFNOValue).
SELECT c.BranchCode, c.ClientCode, c.ExptAndViolation, c.GroupID, c.ClientName, b.BranchName, c.ClientGRP, c.LimitClosed,
 c.ClientCategory, c.ClientType, c.Trading, c.Holding, c.Ledger, c.CashLedger, c.FNOLedger, c.UnclearChqcash, c.UnclearChqFNO,
 c.CashstockMargin, c.ClientDpStock, c.FNOStock, c.FNOMargin, m.iAppDateTime, c.GHVStock, c.THVStock, c.GHVPerc, c.THVPerc,
 m.CashBuy, m.CashSell, m.M2MLimitCash, m.M2MlimitFno, m.FNOExposure, m.FNOOption, m.MarginCash, m.MarginFno,
 m.DepositCash, m.DepositOpt, m.DepositFno, m.MarginValue, m.MarginFNOValue, c.CustomerType
 FROM ClientMaster c JOIN MornLimit m ON m.ClientCode = c.ClientCode JOIN loginmaster l ON l.loginId = @UserId
 LEFT JOIN BranchMaster b ON b.BranchCode = c.BranchCode
 WHERE l.IsHoLogin = 1 OR c.BranchCode = l.BranchCode ORDER BY c.ClientCode;
