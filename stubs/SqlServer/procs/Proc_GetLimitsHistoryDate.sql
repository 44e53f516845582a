-- Stand-in procedure: the past days that have limit requests, newest first. Column UpdatationTime (start of the day).
SELECT DISTINCT r.iReqDateTime - ((r.iReqDateTime - n.TodayN) % 86400 + 86400) % 86400 AS UpdatationTime
 FROM LimitRequest r, vwNow n WHERE r.iReqDateTime < n.TodayN ORDER BY 1 DESC;
