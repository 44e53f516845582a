-- Stand-in procedure: client code -> MSMQ host (column 0 ClientCode, column 1 IPAddress).
SELECT ClientCode, MsmqIP AS IPAddress FROM ClientMaster WHERE COALESCE(MsmqIP, '') <> '' ORDER BY ClientCode;
