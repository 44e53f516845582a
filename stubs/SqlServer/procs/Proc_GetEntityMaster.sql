-- Stand-in procedure: every entity. Columns = HeirarchyData: EntityID, EntityName, Lineage, ParentID; also DesignationCode.
SELECT EntityID, EntityName, Lineage, ParentID, DesignationCode FROM EntityMaster ORDER BY Lineage;
