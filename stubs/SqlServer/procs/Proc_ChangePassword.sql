-- Stand-in procedure: password change (MD5 hex old and new). Columns Msg, ReturnStatus (1 changed, 0 not).
UPDATE loginmaster SET Password = @NewPwd WHERE loginId = @LoginId AND lower(Password) = lower(@OldPwd);
SELECT CASE WHEN changes() > 0 THEN 'Password changed successfully' ELSE 'Old password is wrong' END AS Msg,
 CASE WHEN changes() > 0 THEN 1 ELSE 0 END AS ReturnStatus;
