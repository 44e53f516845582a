-- Stand-in procedure: each login's limit amount and what it approved today. Columns = LoginIdWiseLimitAmtData:
-- LoginId, LimitAmt (cash + F&O margin caps), DayLimitAppAmt (today's approved margins), ExposureAmt (day-limit caps), UpdatationTime.
SELECT l.loginId AS LoginId, l.CashLimitAmt + l.FNOLimitAmt AS LimitAmt,
 COALESCE((SELECT SUM(r.AppMarginCash + r.AppMarginFno) FROM LimitRequest r WHERE r.ApprovedBy = l.loginId AND r.Status IN (2, 3)
  AND r.iReqDateTime >= (SELECT TodayN FROM vwNow)), 0) AS DayLimitAppAmt,
 l.CashDayLimit + l.FNODayLimit AS ExposureAmt,
 COALESCE((SELECT MAX(UpdatationTime) FROM LimitAmtLog g WHERE g.LoginId = l.loginId), 0) AS UpdatationTime
 FROM loginmaster l WHERE l.CashLimitAmt + l.FNOLimitAmt > 0 ORDER BY l.loginId;
