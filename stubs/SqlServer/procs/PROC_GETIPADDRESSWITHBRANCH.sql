-- Stand-in procedure: branches with their mapped IP. Columns = MappedBrIPLISTData: BranchCode, BranchName, Manager, IpAddress.
SELECT BranchCode, BranchName, Manager, IpAddress FROM BranchMaster WHERE IpAddress <> '' ORDER BY BranchCode;
