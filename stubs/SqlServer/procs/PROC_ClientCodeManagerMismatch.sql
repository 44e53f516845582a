-- Stand-in procedure: the client-manager mappings of each branch where a client is mapped to a manager other than the
-- branch's. Columns as MappedBrIPLISTData (the client code in BranchName, as the client shows it): BranchCode,
-- BranchName, Manager, IpAddress; also ClientCode. Order as the client reads it: a branch's first row gives its
-- manager, and a client's first row is the one it highlights, so the clients without a mismatch come first and a
-- mismatching client's other manager before the branch's.
SELECT m.BranchCode, m.ClientCode AS BranchName, m.Manager, '' AS IpAddress, m.ClientCode
 FROM ClientManager m JOIN BranchMaster b ON b.BranchCode = m.BranchCode
 WHERE m.BranchCode IN (SELECT x.BranchCode FROM ClientManager x JOIN BranchMaster y ON y.BranchCode = x.BranchCode WHERE x.Manager <> y.Manager)
 ORDER BY m.BranchCode,
  m.ClientCode IN (SELECT x.ClientCode FROM ClientManager x JOIN BranchMaster y ON y.BranchCode = x.BranchCode WHERE x.Manager <> y.Manager),
  m.ClientCode, m.Manager = b.Manager, m.Manager;
