-- Stand-in procedure: HO's decision on a pending request (approved amounts, remarks, approver, time).
-- Returns the updated vwLimitRequest row; none when the docket is not pending.
UPDATE LimitRequest SET Status = @UpdatedStatus, AppCashBuy = @AppCashBuy, AppCashSell = @AppCashSell,
 AppM2MLimitCash = @AppM2MCash, AppM2MlimitFno = @AppM2MLimitFNO, AppFNOExposure = @AppFNOExposure,
 AppFNOOption = @AppFNOOption, AppMarginCash = @AppMarginCash, AppMarginFno = @AppMarginFNO, AppMarginValue = @AppMarginValue,
 HORemarks = @HoRemarks, ApprovedBy = @AppBy, iAppDateTime = (SELECT NowN FROM vwNow)
 WHERE DocketNo = @DocketNo AND Status = 1;
SELECT * FROM vwLimitRequest WHERE DocketNo = @DocketNo AND changes() > 0;
