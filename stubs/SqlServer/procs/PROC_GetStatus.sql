-- Stand-in procedure: request statuses. Columns Status (eStatus), StatusName.
SELECT Status, StatusName FROM StatusMaster ORDER BY Status;
