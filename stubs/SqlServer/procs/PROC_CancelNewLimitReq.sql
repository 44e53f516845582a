-- Stand-in procedure: the branch withdraws a pending request. One row (DocketNo, Msg) when it was pending, else none.
DELETE FROM LimitRequest WHERE DocketNo = @DocketNo AND Status = 1;
SELECT @DocketNo AS DocketNo, 'Limit Request Cancelled' AS Msg WHERE changes() > 0;
