-- Stand-in for SQL Server: seed rows. Logins (password -> MD5 stored, as the client sends it):
-- BR01, BR02 branch users (branch123); HO01 head office (ho123); Z1 West Zone's manager (zm123; Revenue Tracker only, the login ID is its
-- revenue-tracker entity, with the relationship managers R1 and R2 under it).
-- Requests are dated relative to today so that "day requests" and history always have rows.
INSERT INTO EntityTypeMaster VALUES
 (1, 1, '801|802|805|808|816|818|90909'),
 (2, 2, '801|803|830|805|808|807|812|813|814|815|816|817|818|821|822|823|824|826|827|90909'),
 (3, 4, '821|822|823|824|826|827|90909');
INSERT INTO msmqdetails VALUES (1, 'BPT');
INSERT INTO Details VALUES ('Limit Station');
INSERT INTO BranchMaster VALUES ('B01', 'Andheri', 'Asha Rao', '192.168.1.10'), ('B02', 'Pune', 'Vikram Shah', '192.168.2.10'),
 ('HO', 'Head Office', 'Meera Iyer', '192.168.0.10');
INSERT INTO loginmaster (loginId, Password, UserName, BranchCode, userright, IsHoLogin, EntityID, CashLimitAmt, FNOLimitAmt, CashDayLimit, FNODayLimit, LastLoginDt) VALUES
 ('BR01', 'd363c53532e5a9e5a43192b76691561a', 'Andheri Desk', 'B01', 1, 0, 'Z1', 500000, 400000, 800000, 600000, 1400000000),
 ('BR02', 'd363c53532e5a9e5a43192b76691561a', 'Pune Desk', 'B02', 1, 0, 'Z2', 300000, 200000, 500000, 400000, 1400000000),
 ('HO01', '762097f801698400e2bb434de53f5548', 'Head Office', 'HO', 2, 1, 'HO', 5000000, 5000000, 9000000, 9000000, 1400000000),
 ('Z1', '84694fb1eb742f485d2c76fcabaaf916', 'West Zone', 'B01', 3, 0, 'Z1', 0, 0, 0, 0, 1400000000);
INSERT INTO LimitAmtLog SELECT 'BR01', 400000, 500000, TodayN - 86400 * 3 + 36000 FROM vwNow;
INSERT INTO LimitAmtLog SELECT 'BR02', 250000, 300000, TodayN - 86400 * 2 + 40000 FROM vwNow;
INSERT INTO LimitAmtLog SELECT 'HO01', 4000000, 5000000, TodayN - 86400 + 55234 FROM vwNow;

-- Clients are named by their CustomerType (the MSMQ route); NOIP01 has no MSMQ host.
INSERT INTO ClientMaster VALUES
 ('BPT01', 'Anil Traders', 'B01', 'G1', 'Retail', 'A', 0, 1, 'BPT', 'N', 'N', 'R1', '127.0.0.1',
  250000, 120000, 80000, 40000, 0, 0, 50000, 300000, 100000, 60000, 200000, 150000, 20, 15, 5000, 1000000, 0),
 ('NIR01', 'Bina Shares', 'B01', 'G1', 'Retail', 'B', 1, 1, 'NIR', 'N', 'N', 'R1', '127.0.0.1',
  180000, 90000, 60000, 30000, 10000, 0, 40000, 200000, 80000, 50000, 150000, 100000, 20, 15, 3000, 500000, 0),
 ('ENR01', 'Chetan Invest', 'B02', 'G2', 'HNI', 'A', 2, 1, 'ENR', 'N', 'N', 'R2', '127.0.0.1',
  900000, 400000, 300000, 100000, 0, 20000, 150000, 800000, 250000, 150000, 600000, 450000, 25, 20, 10000, 2500000, 0),
 ('EMK01', 'Deepa Holdings', 'B02', 'G2', 'Retail', 'C', 0, 0, 'EMK', 'Y', 'Y', 'R3', '127.0.0.1',
  50000, -5000, -5000, 0, 0, 0, 10000, 40000, 0, 0, 30000, 20000, 20, 15, 1000, 100000, 0),
 ('NOIP01', 'Esha Exports', 'B02', 'G2', 'Retail', 'B', 0, 1, 'BPT', 'N', 'N', 'R3', NULL,
  70000, 30000, 20000, 10000, 0, 0, 10000, 60000, 0, 0, 40000, 30000, 20, 15, 1000, 200000, 0);
-- Morning limits: ClientCode, CashBuy, CashSell, M2MLimitCash, M2MlimitFno, FNOExposure, FNOOption, MarginCash, MarginFno,
-- DepositCash, DepositOpt, DepositFno, MarginValue, MarginFNOValue, iAppDateTime.
INSERT INTO MornLimit SELECT x.*, n.TodayN + 30000 FROM (
 SELECT 'BPT01', 240000, 240000, 5000, 0, 0, 0, 30000, 0, 80000, 0, 0, 30000, 0
 UNION ALL SELECT 'NIR01', 180000, 180000, 5000, 0, 0, 0, 22500, 0, 60000, 0, 30000, 22500, 0
 UNION ALL SELECT 'ENR01', 800000, 800000, 5000, 50000, 300000, 0, 100000, 25000, 300000, 0, 100000, 100000, 25000
 UNION ALL SELECT 'EMK01', 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0
 UNION ALL SELECT 'NOIP01', 60000, 60000, 5000, 0, 0, 0, 7500, 0, 20000, 0, 0, 7500, 0) x, vwNow n;
INSERT INTO BankMaster VALUES ('HDFC', 'HDFC Bank'), ('ICICI', 'ICICI Bank'), ('SBI', 'State Bank of India');
INSERT INTO ClientBank VALUES ('BPT01', 'HDFC'), ('BPT01', 'SBI'), ('NIR01', 'ICICI'), ('ENR01', 'HDFC'), ('EMK01', 'SBI'),
 ('NOIP01', 'ICICI');
INSERT INTO ClientManager VALUES ('BPT01', 'B01', 'Asha Rao'), ('NIR01', 'B01', 'Asha Rao'), ('NIR01', 'B01', 'Ravi Kulkarni'),
 ('ENR01', 'B02', 'Vikram Shah'), ('EMK01', 'B02', 'Vikram Shah'), ('NOIP01', 'B02', 'Vikram Shah');
INSERT INTO StatusMaster VALUES (0, 'Morning Limit'), (1, 'Pending'), (2, 'Approved'), (3, 'Partly Approved'), (4, 'Rejected');

-- Requests: today one in each status (1 BPT01 pending, 2 EMK01 approved, 3 ENR01 F&O partly approved, 4 ENR01
-- rejected), and older ones for the history.
INSERT INTO LimitRequest (ClientCode, ClientReqID, CashBuy, CashSell, M2MLimitCash, M2MlimitFno, FNOExposure, FNOOption,
  MarginCash, MarginFno, MarginValue, RequestMode, ChequeNo, ChqDate, BankCode, BranchRemarks, RequestedBy, Status, Segment,
  LimitReqType, iReqDateTime, iAppDateTime, AppCashBuy, AppCashSell, AppM2MLimitCash, AppM2MlimitFno, AppFNOExposure,
  AppFNOOption, AppMarginCash, AppMarginFno, AppMarginValue, HORemarks, ApprovedBy)
SELECT 'BPT01', 1, 50000, 50000, 20000, 0, 0, 0, 10000, 0, 10000, 0, '', 0, '', 'Intraday top-up', 'BR01', 1, 'E', 0, TodayN + 36000, 0,
  0, 0, 0, 0, 0, 0, 0, 0, 0, '', '' FROM vwNow
UNION ALL SELECT 'EMK01', 2, 40000, 40000, 15000, 0, 0, 0, 8000, 0, 8000, 2, '004512', 0, 'SBI', 'Cheque deposited', 'BR02', 2, 'E', 0, TodayN + 37000, TodayN + 38000,
  40000, 40000, 15000, 0, 0, 0, 8000, 0, 8000, 'Approved as per policy', 'HO01' FROM vwNow
UNION ALL SELECT 'ENR01', 1, 0, 0, 0, 60000, 90000, 0, 0, 20000, 20000, 1, '', 0, '', 'F&O expiry', 'BR02', 3, 'C', 0, TodayN + 39000, TodayN + 40000,
  0, 0, 0, 40000, 60000, 0, 0, 15000, 15000, 'Partly approved', 'HO01' FROM vwNow
UNION ALL SELECT 'ENR01', 2, 30000, 30000, 10000, 0, 0, 0, 5000, 0, 5000, 0, '', 0, '', 'Extra buy', 'BR02', 4, 'E', 0, TodayN + 41000, TodayN + 42000,
  0, 0, 0, 0, 0, 0, 0, 0, 0, 'Insufficient margin', 'HO01' FROM vwNow
UNION ALL SELECT 'BPT01', 9, 30000, 30000, 12000, 0, 0, 0, 6000, 0, 6000, 0, '', 0, '', 'Old request', 'BR01', 2, 'E', 0, TodayN - 86400 * 2 + 50400, TodayN - 86400 * 2 + 55234,
  30000, 30000, 12000, 0, 0, 0, 6000, 0, 6000, 'Ok', 'HO01' FROM vwNow
UNION ALL SELECT 'ENR01', 8, 0, 0, 0, 50000, 70000, 0, 0, 12000, 12000, 1, '', 0, '', 'Old F&O', 'BR02', 4, 'C', 0, TodayN - 86400 * 10 + 36000, TodayN - 86400 * 10 + 39000,
  0, 0, 0, 0, 0, 0, 0, 0, 0, 'Rejected', 'HO01' FROM vwNow;

INSERT INTO DesignationMaster VALUES (1, 'Head'), (2, 'Zonal Manager'), (3, 'Relationship Manager');
INSERT INTO ExchangeMaster VALUES ('NSE', 'E'), ('BSE', 'E'), ('MCX', 'C'), ('CDS', 'U');
INSERT INTO EntityMaster VALUES
 ('HO', 'Head Office', '', 'HO', 1, 0, 0, 0, 0, 0),
 ('Z1', 'West Zone', 'HO', 'HO\Z1', 2, 90000, 400000, 60000, 0, 0),
 ('Z2', 'South Zone', 'HO', 'HO\Z2', 2, 85000, 350000, 55000, 0, 0),
 ('R1', 'Rahul Menon', 'Z1', 'HO\Z1\R1', 3, 40000, 150000, 25000, 0, 1),
 ('R2', 'Sneha Pillai', 'Z1', 'HO\Z1\R2', 3, 38000, 120000, 24000, 1, 1),
 ('R3', 'Kiran Das', 'Z2', 'HO\Z2\R3', 3, 36000, 100000, 23000, 0, 1);
INSERT INTO MisDaily SELECT e.EntityID, x.Exch, n.TodayN - 86400 * x.DaysAgo, x.TOVer * e.f, x.Brokerage * e.f, x.Refund * e.f, x.Accounts
 FROM (SELECT 'R1' AS EntityID, 1.0 AS f UNION ALL SELECT 'R2', 0.6 UNION ALL SELECT 'R3', 0.8) e,
 (SELECT 'NSE' AS Exch, 1 AS DaysAgo, 5000000 AS TOVer, 12000 AS Brokerage, 1500 AS Refund, 12 AS Accounts
  UNION ALL SELECT 'BSE', 1, 2000000, 5000, 600, 7 UNION ALL SELECT 'MCX', 2, 3000000, 7000, 900, 5
  UNION ALL SELECT 'CDS', 2, 1000000, 2000, 200, 3 UNION ALL SELECT 'NSE', 40, 4000000, 9000, 1000, 10) x, vwNow n;

INSERT INTO xtbtoenable VALUES ('F', '3|7'), ('C', '3|7'), ('O', '3|7');
INSERT INTO predefinedreason (Reason) VALUES ('Insufficient margin'), ('Cheque not cleared'), ('Approved as per policy'), ('Client limit closed');
INSERT INTO columntohide VALUES ('ProjRisk', 0), ('ActualRisk', 0), ('GHVStock', 1);
