-- Stand-in procedure: client codes mapped to more than one manager. Columns as MappedBrIPLISTData (the client code in
-- BranchName, as the client shows it): BranchCode, BranchName, Manager, IpAddress; also ClientCode.
SELECT m.BranchCode, m.ClientCode AS BranchName, m.Manager, '' AS IpAddress, m.ClientCode FROM ClientManager m
 WHERE m.ClientCode IN (SELECT ClientCode FROM ClientManager GROUP BY ClientCode HAVING COUNT(DISTINCT Manager) > 1)
 ORDER BY m.ClientCode, m.Manager;
