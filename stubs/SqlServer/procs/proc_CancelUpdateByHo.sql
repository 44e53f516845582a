-- Stand-in procedure: HO takes back a decision: the request is Pending again with no approved amounts.
-- Returns the vwLimitRequest row; none when the docket had no decision.
UPDATE LimitRequest SET Status = 1, AppCashBuy = 0, AppCashSell = 0, AppM2MLimitCash = 0, AppM2MlimitFno = 0,
 AppFNOExposure = 0, AppFNOOption = 0, AppMarginCash = 0, AppMarginFno = 0, AppMarginValue = 0, HORemarks = '',
 ApprovedBy = '', iAppDateTime = 0
 WHERE DocketNo = @DocketNo AND Status IN (2, 3, 4);
SELECT * FROM vwLimitRequest WHERE DocketNo = @DocketNo AND changes() > 0;
