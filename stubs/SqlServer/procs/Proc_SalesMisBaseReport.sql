-- Stand-in procedure: the entity tree under @ParentID (itself included). Columns = HeirarchyData: EntityID, EntityName,
-- Lineage, ParentID.
SELECT e.EntityID, e.EntityName, e.Lineage, e.ParentID FROM EntityMaster e
 WHERE ('\' || e.Lineage || '\') LIKE ('%\' || @ParentID || '\%') ORDER BY e.Lineage;
