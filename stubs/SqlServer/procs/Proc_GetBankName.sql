-- Stand-in procedure: a client's banks. Columns = ClientBankInfoResData: BankCode, ClientCode, BankName.
SELECT b.BankCode, cb.ClientCode, b.BankName FROM ClientBank cb JOIN BankMaster b ON b.BankCode = cb.BankCode
 WHERE cb.ClientCode = @ClientCode ORDER BY b.BankName;
