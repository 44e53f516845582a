-- Stand-in procedure: clients of the user's branch (HO: all). Columns = BranchUserData1: BranchCode, ClientCode, BranchName.
SELECT c.BranchCode, c.ClientCode, b.BranchName FROM ClientMaster c
 JOIN loginmaster l ON l.loginId = @UserId LEFT JOIN BranchMaster b ON b.BranchCode = c.BranchCode
 WHERE l.IsHoLogin = 1 OR c.BranchCode = l.BranchCode ORDER BY c.ClientCode;
