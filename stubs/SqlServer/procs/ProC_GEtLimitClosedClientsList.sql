-- Stand-in procedure: clients whose limit is closed today. Column ClientCode.
SELECT ClientCode FROM ClientMaster WHERE LimitClosed = 'Y' ORDER BY ClientCode;
