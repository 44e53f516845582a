-- Stand-in procedure: a request's cheque image. Columns DocketNo, ImageData (bytes), Length.
SELECT DocketNo, ChqImage AS ImageData, length(ChqImage) AS Length FROM LimitRequest
 WHERE DocketNo = @ReqID AND ChqImage IS NOT NULL;
