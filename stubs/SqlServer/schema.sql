-- Stand-in for SQL Server: the Limit database's tables, as SQLite. Dates are whole seconds since
-- 1980-01-01 local time (the client's D2N); amounts are MONEY (read back as Decimal).
-- vwNow gives now and the start of today in those numbers.
CREATE VIEW vwNow AS SELECT
  CAST(strftime('%s','now','localtime') AS INTEGER) - 315532800 AS NowN,
  CAST(strftime('%s','now','localtime','start of day') AS INTEGER) - 315532800 AS TodayN;

-- Rights: menu tags joined by "|"; EntityType: eUserLevels (1 Branch, 2 HO, 3 RiskHead, 4 RiskManager).
CREATE TABLE EntityTypeMaster (EntityTypeId INTEGER PRIMARY KEY, EntityType INTEGER, Rights TEXT);
CREATE TABLE msmqdetails (GrossExposure INTEGER, ClientType TEXT);
CREATE TABLE Details (AppName TEXT);
CREATE TABLE BranchMaster (BranchCode TEXT PRIMARY KEY, BranchName TEXT, Manager TEXT, IpAddress TEXT);
CREATE TABLE loginmaster (loginId TEXT PRIMARY KEY COLLATE NOCASE, Password TEXT, UserName TEXT,
  BranchCode TEXT, userright INTEGER, IsHoLogin INTEGER, EntityID TEXT,
  CashLimitAmt MONEY, FNOLimitAmt MONEY, CashDayLimit MONEY, FNODayLimit MONEY,
  LastLoginDt INTEGER DEFAULT 0, PrevLoginDt INTEGER DEFAULT 0, MachineID TEXT, LastIP TEXT);
CREATE TABLE LimitAmtLog (LoginId TEXT, PrevLimitAmt MONEY, UpdatedLimitAmt MONEY, UpdatationTime INTEGER);

-- CustomerType: EMK/BPT/NIR/ENR (the MSMQ route); ClientType: eClientType; MsmqIP: the client's queue host.
CREATE TABLE ClientMaster (ClientCode TEXT PRIMARY KEY, ClientName TEXT, BranchCode TEXT, GroupID TEXT,
  ClientGRP TEXT, ClientCategory TEXT, ClientType INTEGER, Trading INTEGER, CustomerType TEXT,
  LimitClosed TEXT, ExptAndViolation TEXT, EntityID TEXT, MsmqIP TEXT,
  Holding MONEY, Ledger MONEY, CashLedger MONEY, FNOLedger MONEY, UnclearChqcash MONEY, UnclearChqFNO MONEY,
  CashstockMargin MONEY, ClientDpStock MONEY, FNOStock MONEY, FNOMargin MONEY,
  GHVStock MONEY, THVStock MONEY, GHVPerc MONEY, THVPerc MONEY,
  MaxSingleTraQuant INTEGER, MaxSingleTraLimit MONEY, AdHocLmt MONEY DEFAULT 0);
-- Morning limits (LimitData of InitLimitData).
CREATE TABLE MornLimit (ClientCode TEXT PRIMARY KEY, CashBuy MONEY, CashSell MONEY, M2MLimitCash MONEY,
  M2MlimitFno MONEY, FNOExposure MONEY, FNOOption MONEY, MarginCash MONEY, MarginFno MONEY,
  DepositCash MONEY, DepositOpt MONEY, DepositFno MONEY, MarginValue MONEY, MarginFNOValue MONEY,
  iAppDateTime INTEGER);
CREATE TABLE BankMaster (BankCode TEXT PRIMARY KEY, BankName TEXT);
CREATE TABLE ClientBank (ClientCode TEXT, BankCode TEXT);
CREATE TABLE ClientManager (ClientCode TEXT, BranchCode TEXT, Manager TEXT);
CREATE TABLE StatusMaster (Status INTEGER PRIMARY KEY, StatusName TEXT);

-- Limit requests. Status: eStatus (1 Pending, 2 Approved, 3 PartlyApproved, 4 Rejected);
-- LimitReqType: 0 sent to HO, 1 made and approved by HO. App* = approved amounts.
CREATE TABLE LimitRequest (DocketNo INTEGER PRIMARY KEY AUTOINCREMENT, ClientCode TEXT, ClientReqID INTEGER,
  CashBuy MONEY, CashSell MONEY, M2MLimitCash MONEY, M2MlimitFno MONEY, FNOExposure MONEY, FNOOption MONEY,
  MarginCash MONEY, MarginFno MONEY, MarginValue MONEY,
  RequestMode INTEGER, ChequeNo TEXT, ChqDate INTEGER, BankCode TEXT, BranchRemarks TEXT, RequestedBy TEXT,
  Status INTEGER, Segment TEXT, LimitReqType INTEGER DEFAULT 0, iReqDateTime INTEGER, iAppDateTime INTEGER DEFAULT 0,
  AppCashBuy MONEY DEFAULT 0, AppCashSell MONEY DEFAULT 0, AppM2MLimitCash MONEY DEFAULT 0,
  AppM2MlimitFno MONEY DEFAULT 0, AppFNOExposure MONEY DEFAULT 0, AppFNOOption MONEY DEFAULT 0,
  AppMarginCash MONEY DEFAULT 0, AppMarginFno MONEY DEFAULT 0, AppMarginValue MONEY DEFAULT 0,
  HORemarks TEXT DEFAULT '', ApprovedBy TEXT DEFAULT '', ChqImage BLOB);

-- One row per request with the column names of ReqLimitData (LimitData ReqLimit unprefixed,
-- LimitData AppLimit prefixed "App"), plus ClientName and BranchCode.
CREATE VIEW vwLimitRequest AS SELECT r.DocketNo, r.ClientReqID, r.ClientCode, c.ClientName, c.BranchCode,
  c.GroupID, c.ClientCategory, c.FNOMargin AS FNOLiVeMargin, c.GHVStock, c.THVStock, c.GHVPerc, c.THVPerc,
  r.Segment, r.ChequeNo, r.ChqDate, r.BankCode, CASE WHEN r.ChqImage IS NULL THEN 0 ELSE 1 END AS isChqImageAdded,
  r.BranchRemarks, r.RequestedBy, r.ApprovedBy, r.HORemarks,
  (c.Ledger + c.ClientDpStock) - (r.M2MLimitCash + r.M2MlimitFno) AS ProjRisk,
  c.Ledger + c.ClientDpStock AS ActualRisk, c.CustomerType,
  0 AS iLimitcreated, r.iAppDateTime, r.iReqDateTime, r.RequestMode, r.Status, r.LimitReqType,
  r.LimitReqType AS isDirectAppByadmin, 0 AS iAdHocLimit,
  r.CashBuy, r.CashSell, r.M2MLimitCash, r.M2MlimitFno, r.FNOExposure, r.FNOOption, r.MarginCash, r.MarginFno,
  m.DepositCash, m.DepositOpt, m.DepositFno, r.MarginValue, m.MarginFNOValue,
  r.AppCashBuy, r.AppCashSell, r.AppM2MLimitCash, r.AppM2MlimitFno, r.AppFNOExposure, r.AppFNOOption,
  r.AppMarginCash, r.AppMarginFno, m.DepositCash AS AppDepositCash, m.DepositOpt AS AppDepositOpt,
  m.DepositFno AS AppDepositFno, r.AppMarginValue, m.MarginFNOValue AS AppMarginFNOValue
  FROM LimitRequest r JOIN ClientMaster c ON c.ClientCode = r.ClientCode
  LEFT JOIN MornLimit m ON m.ClientCode = r.ClientCode;

-- Sales MIS: entity tree (Lineage = IDs from the root joined by "\"), daily figures per exchange.
CREATE TABLE EntityMaster (EntityID TEXT PRIMARY KEY, EntityName TEXT, ParentID TEXT, Lineage TEXT,
  DesignationCode INTEGER, Salary MONEY, Target MONEY, Basic MONEY, isFamily INTEGER, Custype INTEGER);
CREATE TABLE DesignationMaster (DesignationCode INTEGER PRIMARY KEY, DesigNationName TEXT);
CREATE TABLE ExchangeMaster (Exchange TEXT PRIMARY KEY, Segment TEXT);
CREATE TABLE MisDaily (EntityID TEXT, Exch TEXT, TransActionDt INTEGER, TOVer MONEY, Brokerage MONEY,
  Refund MONEY, Accounts INTEGER);

-- Read by plain SQL in clsBusLogic.
CREATE TABLE xtbtoenable (TypeOfRequest TEXT, xtbRights TEXT);
CREATE TABLE predefinedreason (ReasonID INTEGER PRIMARY KEY, Reason TEXT);
CREATE TABLE columntohide (ColumnName TEXT, Status INTEGER);

-- Each entity's figures with those of every entity below it: AncestorID = the entity summed into.
CREATE VIEW vwMisTree AS SELECT a.EntityID AS AncestorID, md.EntityID, md.Exch, md.TransActionDt, md.TOVer, md.Brokerage,
  md.Refund, md.Accounts, x.Segment
  FROM EntityMaster a JOIN EntityMaster s ON ('\' || s.Lineage || '\') LIKE ('%\' || a.EntityID || '\%')
  JOIN MisDaily md ON md.EntityID = s.EntityID JOIN ExchangeMaster x ON x.Exchange = md.Exch;
