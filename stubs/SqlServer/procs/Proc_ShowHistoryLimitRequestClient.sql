-- Stand-in procedure: clients with requests on one day (@DataDt = start of the day). Column ClientCode.
SELECT DISTINCT ClientCode FROM LimitRequest WHERE iReqDateTime >= @DataDt AND iReqDateTime < @DataDt + 86400 ORDER BY ClientCode;
