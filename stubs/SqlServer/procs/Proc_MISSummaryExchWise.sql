-- Stand-in procedure: entity-wise revenue tracker: every entity of designation @DesignationCode below @Lineage with its
-- subtree's figures (all exchanges) between @From and @To. Columns (BrokData names): EntityID, EntityName, Designation,
-- TOVer, Brokerage, Salary, Target, Variance, Refund, EquityNet, Custype, isFamily.
SELECT ch.EntityID, ch.EntityName, d.DesigNationName AS Designation, COALESCE(SUM(t.TOVer), 0) AS TOVer,
 COALESCE(SUM(t.Brokerage), 0) AS Brokerage, ch.Salary, ch.Target, COALESCE(SUM(t.Brokerage), 0) - ch.Target AS Variance,
 COALESCE(SUM(t.Refund), 0) AS Refund, COALESCE(SUM(t.Brokerage - t.Refund), 0) AS EquityNet, ch.Custype, ch.isFamily
 FROM EntityMaster ch LEFT JOIN DesignationMaster d ON d.DesignationCode = ch.DesignationCode
 LEFT JOIN vwMisTree t ON t.AncestorID = ch.EntityID AND t.TransActionDt BETWEEN @From AND @To
 WHERE ch.DesignationCode = CAST(@DesignationCode AS INTEGER) AND ('\' || ch.Lineage || '\') LIKE ('%\' || @Lineage || '\%')
 GROUP BY ch.EntityID ORDER BY ch.EntityID;
