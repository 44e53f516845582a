-- Stand-in procedure: designations. Columns = DesigNationData: DesignationCode, DesigNationName.
SELECT DesignationCode, DesigNationName FROM DesignationMaster ORDER BY DesignationCode;
