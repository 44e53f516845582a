-- Stand-in procedure: base report: each entity directly under @Lineage (an EntityID), its subtree's figures
-- between @From and @To; @ETH (when given) keeps entities of that designation code.
-- Columns = BrokData: EntityID, EntityName, Exch, Lineage, Designation, TOVer, Brokerage, Salary, Target, Variance, Basic,
-- Refund, TOVerComm, CommBrokerage, TOVerCurr, CurrBrokerage, CommRefund, CurrRefund, GrossRefund, EquityNet, CommNet,
-- CurrNet, GrossNet, GrossBrokerage, NoofAccounts, TotNoofAccounts, isFamily, Custype, TransActionDt (0 here).
-- TOVer/Brokerage/Refund/EquityNet are equity (NSE, BSE); Comm = MCX; Curr = CDS; @From/@To are D2N day numbers.
SELECT ch.EntityID, ch.EntityName, '' AS Exch, ch.Lineage, COALESCE(d.DesigNationName, '') AS Designation,
 COALESCE(SUM(CASE WHEN t.Segment = 'E'  THEN t.TOVer END), 0) AS TOVer,
 COALESCE(SUM(CASE WHEN t.Segment = 'E'  THEN t.Brokerage END), 0) AS Brokerage,
 ch.Salary, ch.Target, COALESCE(SUM(t.Brokerage), 0) - ch.Target AS Variance, ch.Basic,
 COALESCE(SUM(CASE WHEN t.Segment = 'E'  THEN t.Refund END), 0) AS Refund,
 COALESCE(SUM(CASE WHEN t.Segment = 'C' THEN t.TOVer END), 0) AS TOVerComm,
 COALESCE(SUM(CASE WHEN t.Segment = 'C' THEN t.Brokerage END), 0) AS CommBrokerage,
 COALESCE(SUM(CASE WHEN t.Segment = 'U' THEN t.TOVer END), 0) AS TOVerCurr,
 COALESCE(SUM(CASE WHEN t.Segment = 'U' THEN t.Brokerage END), 0) AS CurrBrokerage,
 COALESCE(SUM(CASE WHEN t.Segment = 'C' THEN t.Refund END), 0) AS CommRefund,
 COALESCE(SUM(CASE WHEN t.Segment = 'U' THEN t.Refund END), 0) AS CurrRefund,
 COALESCE(SUM(t.Refund), 0) AS GrossRefund,
 COALESCE(SUM(CASE WHEN t.Segment = 'E'  THEN t.Brokerage - t.Refund END), 0) AS EquityNet,
 COALESCE(SUM(CASE WHEN t.Segment = 'C' THEN t.Brokerage - t.Refund END), 0) AS CommNet,
 COALESCE(SUM(CASE WHEN t.Segment = 'U' THEN t.Brokerage - t.Refund END), 0) AS CurrNet,
 COALESCE(SUM(t.Brokerage - t.Refund), 0) AS GrossNet, COALESCE(SUM(t.Brokerage), 0) AS GrossBrokerage,
 COALESCE(SUM(t.Accounts), 0) AS NoofAccounts,
 (SELECT COUNT(*) FROM ClientMaster c JOIN EntityMaster s ON s.EntityID = c.EntityID
   WHERE ('\' || s.Lineage || '\') LIKE ('%\' || ch.EntityID || '\%')) AS TotNoofAccounts,
 ch.isFamily, ch.Custype, 0 AS TransActionDt
 FROM EntityMaster ch LEFT JOIN DesignationMaster d ON d.DesignationCode = ch.DesignationCode
 LEFT JOIN vwMisTree t ON t.AncestorID = ch.EntityID AND t.TransActionDt BETWEEN @From AND @To 
 WHERE ch.ParentID = @Lineage AND (@ETH IS NULL OR ch.DesignationCode = @ETH)
 GROUP BY ch.EntityID ORDER BY ch.EntityID;
