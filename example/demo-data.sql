-- Demo data for the example, dated today: one restaurant (shop 1) with three bills of today (1 paid
-- in cash and by a room charge to room 101, 2 charged to a city-ledger AR account, 3 voided after
-- it was paid in cash), and the stock documents of today.

USE posdb;
INSERT INTO PMSCMC_ConfigSetting (CMCIPAddress, CMCDBName, DBPortNo, UserName, Password, SendSaleToCMCType,
  CMCAPIURLAddress, CMCAPIToken, CMCAPIApplicationID, IsExportToAR, AR_IPAddress, AR_DBName, AR_DBPortNo,
  AR_UserName, AR_Password, AmountFormat, PriceFormat, DateFormat, TimeFormat, UseTimeForMappingShift,
  SendVoidTransactionToCMC, CheckHotelDateWhenSendCMC, IsExportSaleUsageStockTextFileAtEndDay,
  DefaultFolderExportUsageStockTextFile, DelimeterForExportUsageStockTextFile)
VALUES ('127.0.0.1', 'cmcpms', '3306', 'posuser', 'pospass', 0,
  'http://127.0.0.1:8089', 'demo-token', 'demo-app', 1, '127.0.0.1', 'cmcar', '3306',
  'posuser', 'pospass', '', '0.00', '', '', 0,
  1, 1, 1, '', '|');

INSERT INTO ProductLevel VALUES (1, 'S01', 'Garden Restaurant');
INSERT INTO Staffs VALUES (7, 'C07', 'Anna');
INSERT INTO PayType VALUES (1, 'CASH', 'Cash'), (2, 'CARD', 'Credit card'), (3, 'CITY', 'City ledger'),
  (1130, 'ROOM', 'Charge to room');
INSERT INTO ProductDept VALUES (10, 1, 'Thai food'), (11, 1, 'Desserts'), (20, 2, 'Soft drinks');
INSERT INTO Products VALUES (101, 10, 'F101', 'Pad Thai'), (111, 11, 'F111', 'Mango sticky rice'),
  (201, 20, 'B201', 'Iced tea');
INSERT INTO DocumentType (DocumentTypeID, ShopID, ComputerID, LangID, DocumentTypeHeader, DocumentTypeName, MovementInStock)
VALUES (8, 1, 0, 1, 'RC', 'Receipt', 0), (50, 1, 0, 1, 'SU', 'Sale usage', -1), (51, 1, 0, 1, 'WA', 'Waste', -1),
  (52, 1, 0, 1, 'TR', 'Transfer in', 1);

INSERT INTO OrderTransaction VALUES
  (1, 1, 1, CURDATE(), CURDATE() + INTERVAL 12 HOUR, CURDATE() + INTERVAL 12 HOUR + INTERVAL 40 MINUTE,
   2, 7, 1, YEAR(CURDATE()), MONTH(CURDATE()), 8, 1, '', 7, 10),
  (2, 1, 1, CURDATE(), CURDATE() + INTERVAL 19 HOUR, CURDATE() + INTERVAL 19 HOUR + INTERVAL 10 MINUTE,
   2, 7, 2, YEAR(CURDATE()), MONTH(CURDATE()), 8, 1, 'EV-2211', 7, 10),
  (3, 1, 1, CURDATE(), CURDATE() + INTERVAL 20 HOUR, CURDATE() + INTERVAL 20 HOUR + INTERVAL 5 MINUTE,
   5, 7, 3, YEAR(CURDATE()), MONTH(CURDATE()), 8, 1, '', 7, 10);
INSERT INTO OrderDetail VALUES (1, 1, 1, 101, 0, 1, 200, 0), (1, 1, 2, 111, 0, 1, 80, 0), (1, 1, 3, 201, 0, 1, 100, 0),
  (2, 1, 1, 201, 0, 1, 100, 0), (3, 1, 1, 101, 0, 1, 200, 0);
INSERT INTO PayDetail VALUES (1, 1, 1, 1, 250, 1, '', '', 0, 'Cash'),
  (1, 1, 2, 1130, 197.26, 1, '101', '1001', 0, 'Mr John Smith'),
  (2, 1, 1, 3, 117.70, 1, '', '', 0, 'Siam Travel Co.'), (3, 1, 1, 1, 235.40, 1, '', '', 0, 'Cash');

INSERT INTO PMSCMC_OutletMapping VALUES (1, 'S01');
INSERT INTO PMSCMC_ShiftMapping VALUES
  (1, 1, 'BF', '2000-01-01 06:00:00', '2000-01-01 10:59:59', 'F01', 'VAT', 'SVC'),
  (1, 2, 'DN', '2000-01-01 11:00:00', '2000-01-01 05:59:59', 'F01', 'VAT', 'SVC');
INSERT INTO PMSCMC_PaymentMapping (ProductLevelID, PayTypeID, CreditCardTypeID, IsChargeToRoom, IsSendPayTypeToAR,
  DummyRoom, TranCode, AccountNoForAR, MST_ARNo)
VALUES (1, 1, 0, 0, 0, '9901', 'P01', '', ''), (1, 2, 0, 0, 0, '9901', 'P02', '', ''),
  (1, 3, 0, 0, 1, '9901', 'P03', 'A100', 'AR001');
INSERT INTO PMSCMC_ProductGroupMapping VALUES
  (1, 1, 1, 'FOOD', 'Food', 'F01', '4000', '4090', '2100', '4100'), (1, 1, 2, 'BEV', 'Beverage', 'B01', '4010', '4091', '2100', '4100'),
  (1, 2, 1, 'FOOD', 'Food', 'F01', '4000', '4090', '2100', '4100'), (1, 2, 2, 'BEV', 'Beverage', 'B01', '4010', '4091', '2100', '4100');
INSERT INTO PMSCMC_ProductDeptMapping VALUES
  (1, 1, 10, 'THAI', 'Thai food', '4001', '', '2100', '4100'), (1, 2, 10, 'THAI', 'Thai food', '4001', '', '2100', '4100');
INSERT INTO PMSCMC_APIType (APIType, CallAPIURL) VALUES (1, ''), (2, ''), (3, '');

INSERT INTO Materials VALUES (1, 'M001', 'Jasmine rice'), (2, 'M002', 'Palm sugar'), (3, 'M003', 'Tea leaves');
INSERT INTO UnitSmall VALUES (1, 'g');
INSERT INTO DocumentTypeGroup VALUES (1, 'SALE', 1), (2, 'WASTE', 2);
INSERT INTO DocumentTypeGroupValue VALUES (1, 50), (2, 51);
INSERT INTO PMSCMC_ExportUsageStockTextFileColumn VALUES (1, 1), (1, 2);
INSERT INTO Document VALUES (1, 1, 50, CURDATE(), 2, 1), (2, 1, 51, CURDATE(), 2, 1), (3, 1, 52, CURDATE(), 2, 1),
  (4, 1, 50, CURDATE(), 1, 1);
INSERT INTO DocDetail (DocumentID, ShopID, ProductID, ProductUnit, UnitSmallAmount)
VALUES (1, 1, 1, 1, 1200), (1, 1, 2, 1, 150.5), (1, 1, 1, 1, 300), (2, 1, 1, 1, 75), (3, 1, 3, 1, 500), (4, 1, 3, 1, 40);

USE cmcpms;
INSERT INTO config VALUES (CURDATE());
INSERT INTO tablerunno VALUES ('foliotran', 'tranno', 100), ('posinfdetail', 'rowids', 500);
INSERT INTO guest (rowids, guestno, first, last, title, pax, arrive, depart, room, rmtype, status, gst_vip, remark,
  posnopost, rsvnno, reservno, deffolio, lockf1, lockf2, lockf3, lockf4)
VALUES (1001, 5001, 'John', 'Smith', 'Mr', 2, CURDATE() - INTERVAL 2 DAY, CURDATE() + INTERVAL 3 DAY, '101', 'DLX', 'I', '', 'Late check-out', 'N', 71, 81, 1, '0', '0', '0', '0'),
  (1002, 5002, 'Mary', 'Jones', 'Ms', 1, CURDATE() - INTERVAL 1 DAY, CURDATE() + INTERVAL 1 DAY, '102', 'STD', 'I', 'V1', 'No POS charges', 'Y', 72, 82, 1, '0', '0', '0', '0'),
  (1003, 5003, 'Ken', 'Tanaka', 'Mr', 1, CURDATE() - INTERVAL 3 DAY, CURDATE() + INTERVAL 2 DAY, '103', 'STD', 'I', '', 'Account locked', 'N', 73, 83, 1, '1', '1', '1', '1'),
  (1004, 5004, 'Lena', 'Meyer', 'Ms', 1, CURDATE() - INTERVAL 4 DAY, CURDATE() - INTERVAL 1 DAY, '104', 'STD', 'I', '', 'Overstayed', 'N', 74, 84, 1, '0', '0', '0', '0'),
  (1005, 5005, 'Outlet', 'House account', '', 1, CURDATE() - INTERVAL 30 DAY, CURDATE() + INTERVAL 300 DAY, '9901', 'HSE', 'I', '', 'POS dummy room', 'N', 75, 85, 2, '0', '0', '0', '0');
INSERT INTO tranlist VALUES ('F01', 'Food revenue', 7, 10, 0, 'A', '1'), ('B01', 'Beverage revenue', 7, 10, 0, 'A', '1'),
  ('P01', 'Cash payment', 0, 0, 0, 'A', '1'), ('P02', 'Card payment', 0, 0, 0, 'A', '1'), ('P03', 'City ledger', 0, 0, 0, 'A', '1');

USE cmcar;
INSERT INTO charmst VALUES (1, 'AR001', 'AC001', 'Siam Travel Co.', '12 Sukhumvit Rd', 'Bangkok', '', '', '02-111-2222', ''),
  (2, 'AR002', 'AC002', 'Orchid Events', '5 Silom Rd', 'Bangkok', '', '', '02-333-4444', '');
INSERT INTO aracct VALUES ('A100', 'City ledger - restaurant');
