-- Stand-in procedure: what a login's requests already took today (approved or partly approved); DirectUpdate reads
-- by position: 0 cash margin, 1 F&O margin, 2 cash M2M, 3 F&O M2M.
SELECT COALESCE(SUM(AppMarginCash), 0) AS MarginCash, COALESCE(SUM(AppMarginFno), 0) AS MarginFno,
 COALESCE(SUM(AppM2MLimitCash), 0) AS M2MLimitCash, COALESCE(SUM(AppM2MlimitFno), 0) AS M2MlimitFno
 FROM LimitRequest WHERE RequestedBy = @Loginid AND Status IN (2, 3) AND iReqDateTime >= (SELECT TodayN FROM vwNow);
