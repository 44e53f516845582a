-- Stand-in procedure: changes of the logins' limit amounts. Columns = LoginIdWiseLimitAmtLogData: LoginId,
-- UpdatedLimitAmt, PrevLimitAmt, UpdatationTime.
SELECT LoginId, UpdatedLimitAmt, PrevLimitAmt, UpdatationTime FROM LimitAmtLog ORDER BY UpdatationTime DESC;
