-- Stand-in procedure: a client's total approved limits: morning limit plus today's approved amounts.
-- Columns read by clsBusLogic.UpdateMSMQ: AppAppCashBuy, AppCashSell, AppM2MLimit, AppMargin, Deposit, AppM2MLimitFNO,
-- AppMarginFNO, DepositFNO, AppFNOOpt, AppFNOExpo, MaxSingleTraQuant, MaxSingleTraLimit.
SELECT m.CashBuy + COALESCE(SUM(r.AppCashBuy), 0) AS AppAppCashBuy, m.CashSell + COALESCE(SUM(r.AppCashSell), 0) AS AppCashSell,
 m.M2MLimitCash + COALESCE(SUM(r.AppM2MLimitCash), 0) AS AppM2MLimit, m.MarginCash + COALESCE(SUM(r.AppMarginCash), 0) AS AppMargin,
 m.DepositCash AS Deposit, m.M2MlimitFno + COALESCE(SUM(r.AppM2MlimitFno), 0) AS AppM2MLimitFNO,
 m.MarginFno + COALESCE(SUM(r.AppMarginFno), 0) AS AppMarginFNO, m.DepositFno AS DepositFNO,
 m.FNOOption + COALESCE(SUM(r.AppFNOOption), 0) AS AppFNOOpt, m.FNOExposure + COALESCE(SUM(r.AppFNOExposure), 0) AS AppFNOExpo,
 c.MaxSingleTraQuant, c.MaxSingleTraLimit
 FROM ClientMaster c JOIN MornLimit m ON m.ClientCode = c.ClientCode
 LEFT JOIN LimitRequest r ON r.ClientCode = c.ClientCode AND r.Status IN (2, 3) AND r.iReqDateTime >= (SELECT TodayN FROM vwNow)
 WHERE c.ClientCode = @ClientCode GROUP BY c.ClientCode;
