-- Stand-in procedure: login -> entity (column 0 LoginId, column 1 EntityID).
SELECT loginId AS LoginId, EntityID FROM loginmaster ORDER BY loginId;
