-- Stand-in procedure: clients under the login's entity (HO: all). Columns ClientCode, ClientName, BranchCode, EntityID.
SELECT c.ClientCode, c.ClientName, c.BranchCode, c.EntityID FROM ClientMaster c
 JOIN EntityMaster e ON e.EntityID = c.EntityID
 JOIN loginmaster l ON l.loginId = @LoginCode
 JOIN EntityMaster le ON le.EntityID = l.EntityID
 WHERE ('\' || e.Lineage || '\') LIKE ('%\' || le.EntityID || '\%') ORDER BY c.ClientCode;
