-- Stand-in procedure: exchanges. Column Exchange.
SELECT Exchange FROM ExchangeMaster ORDER BY Exchange;
