-- Stand-in procedure: each login's limit amount and what is still available of it. Columns = LoginIdWiseLimitAmtData:
-- LoginId, LimitAmt (cash + F&O margin caps), DayLimitAppAmt (LimitAmt less the requests the login raised that were
-- approved today, each by the segment's requested amount as the client deducts it; HO's own direct approvals aside),
-- ExposureAmt (day-limit caps), UpdatationTime.
SELECT l.loginId AS LoginId, l.CashLimitAmt + l.FNOLimitAmt AS LimitAmt,
 l.CashLimitAmt + l.FNOLimitAmt - COALESCE((SELECT SUM(CASE r.Segment WHEN 'E' THEN r.M2MLimitCash WHEN 'C' THEN r.M2MlimitFno
  WHEN 'O' THEN r.FNOOption ELSE 0 END) FROM LimitRequest r WHERE r.RequestedBy = l.loginId AND r.Status IN (2, 3)
  AND r.LimitReqType = 0 AND r.iAppDateTime >= (SELECT TodayN FROM vwNow)), 0) AS DayLimitAppAmt,
 l.CashDayLimit + l.FNODayLimit AS ExposureAmt,
 COALESCE((SELECT MAX(UpdatationTime) FROM LimitAmtLog g WHERE g.LoginId = l.loginId), 0) AS UpdatationTime
 FROM loginmaster l WHERE l.CashLimitAmt + l.FNOLimitAmt > 0 ORDER BY l.loginId;
