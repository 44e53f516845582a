-- Stand-in procedure: today's limit requests of the user's branch (HO: all). Columns = vwLimitRequest
-- (ReqLimitData members; ReqLimit unprefixed, AppLimit prefixed "App").
SELECT v.* FROM vwLimitRequest v JOIN loginmaster l ON l.loginId = @UserId
 WHERE v.iReqDateTime >= (SELECT TodayN FROM vwNow) AND (l.IsHoLogin = 1 OR v.BranchCode = l.BranchCode)
 ORDER BY v.DocketNo;
