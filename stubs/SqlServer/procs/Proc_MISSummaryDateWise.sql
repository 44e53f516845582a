-- Stand-in procedure: date-wise revenue tracker: @EntityID's subtree figures per day between @From and @To. Columns
-- (BrokData names): TransActionDt (D2N day), EntityID, EntityName, TOVer, Brokerage, Salary, Target, Variance, Basic,
-- EquityNet, Refund.
SELECT t.TransActionDt, e.EntityID, e.EntityName, SUM(t.TOVer) AS TOVer, SUM(t.Brokerage) AS Brokerage, e.Salary, e.Target,
 SUM(t.Brokerage) - e.Target AS Variance, e.Basic, SUM(t.Brokerage - t.Refund) AS EquityNet, SUM(t.Refund) AS Refund
 FROM EntityMaster e JOIN vwMisTree t ON t.AncestorID = e.EntityID
 WHERE e.EntityID = @EntityID AND t.TransActionDt BETWEEN @From AND @To
 GROUP BY t.TransActionDt ORDER BY t.TransActionDt;
