-- Stand-in procedure: stores a request's cheque image. No row on success; one row (Msg) when the docket is unknown.
UPDATE LimitRequest SET ChqImage = @ChqImage WHERE DocketNo = @DocketNo;
SELECT 'Docket ' || @DocketNo || ' not found' AS Msg WHERE changes() = 0;
