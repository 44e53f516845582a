-- Stand-in procedure: login check (LoginID, Password = MD5 hex from the client, MachineID, ITs_IP, ServerIP,
-- ClientIP, MACADD, HDNo). Columns: status (0 = OK, 1 = unknown ID, 2 = wrong password), msg, and the
-- LoginResponse fields UserName, BranchID, UserType, IsHoLogin, UserRight, LastLoginDt (the previous login).
UPDATE loginmaster SET PrevLoginDt = LastLoginDt, LastLoginDt = (SELECT NowN FROM vwNow), MachineID = @MachineID, LastIP = @ClientIP
 WHERE loginId = @LoginID AND lower(Password) = lower(@Password);
SELECT CASE WHEN l.loginId IS NULL THEN 1 WHEN lower(l.Password) <> lower(@Password) THEN 2 ELSE 0 END AS status,
 CASE WHEN l.loginId IS NULL THEN 'Invalid Login ID' WHEN lower(l.Password) <> lower(@Password) THEN 'Invalid Password'
  ELSE 'Login Successful' END AS msg,
 l.loginId AS UserID, l.UserName, l.BranchCode AS BranchID, t.EntityType AS UserType, l.IsHoLogin, l.userright AS UserRight,
 l.PrevLoginDt AS LastLoginDt, l.EntityID
 FROM (SELECT @LoginID AS id) q LEFT JOIN loginmaster l ON l.loginId = q.id LEFT JOIN EntityTypeMaster t ON t.EntityTypeId = l.userright;
