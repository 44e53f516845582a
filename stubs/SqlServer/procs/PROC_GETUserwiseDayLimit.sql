-- Stand-in procedure: a login's caps; DirectUpdate reads them by position: 1 cash margin cap, 2 F&O margin cap,
-- 3 cash day-limit cap, 4 F&O day-limit cap.
SELECT loginId AS LoginId, CashLimitAmt, FNOLimitAmt, CashDayLimit, FNODayLimit FROM loginmaster WHERE loginId = @Loginid;
