-- Stand-in procedure: a client's ad hoc limit (xNeutrino). Column Msg.
UPDATE ClientMaster SET AdHocLmt = @iAdHocLmt WHERE ClientCode = @ClientCode;
SELECT CASE WHEN changes() > 0 THEN 'AdHoc Limit Updated' ELSE 'Client not found' END AS Msg;
