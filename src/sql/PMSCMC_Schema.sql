-- The library's own tables in the point-of-sale database: its settings, its mappings of POS shops,
-- shifts, payments and product groups to the PMS, and what it has sent.

CREATE TABLE PMSCMC_ConfigSetting (
  CMCIPAddress VARCHAR(100), CMCDBName VARCHAR(100), DBPortNo VARCHAR(10),
  UserName VARCHAR(50), Password VARCHAR(50),
  -- 0: write into the PMS database; 1: send through the PMS web API.
  SendSaleToCMCType INT NOT NULL DEFAULT 0,
  CMCAPIURLAddress VARCHAR(255), CMCAPIToken VARCHAR(255), CMCAPIApplicationID VARCHAR(100),
  IsExportToAR INT NOT NULL DEFAULT 0,
  AR_IPAddress VARCHAR(100), AR_DBName VARCHAR(100), AR_DBPortNo VARCHAR(10),
  AR_UserName VARCHAR(50), AR_Password VARCHAR(50),
  AmountFormat VARCHAR(20), PriceFormat VARCHAR(20), DateFormat VARCHAR(20), TimeFormat VARCHAR(20),
  -- 0: map the shift by paid time; 1: by open time.
  UseTimeForMappingShift INT NOT NULL DEFAULT 0,
  SendVoidTransactionToCMC INT NOT NULL DEFAULT 0,
  CheckHotelDateWhenSendCMC INT NOT NULL DEFAULT 1,
  IsExportSaleUsageStockTextFileAtEndDay INT NOT NULL DEFAULT 0,
  DefaultFolderExportUsageStockTextFile VARCHAR(255),
  DelimeterForExportUsageStockTextFile VARCHAR(5)
);

CREATE TABLE PMSCMC_APIType (
  APIType INT NOT NULL PRIMARY KEY,
  CallAPIURL VARCHAR(255),
  TestJSonText TEXT
);

CREATE TABLE PMSCMC_OutletMapping (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  OutletCode VARCHAR(20)
);

CREATE TABLE PMSCMC_ShiftMapping (
  ProductLevelID INT NOT NULL, ShiftID INT NOT NULL,
  ShiftCode VARCHAR(20),
  -- Only the time of day counts; a shift whose end is before its start runs past midnight.
  StartTime DATETIME NOT NULL, EndTime DATETIME NOT NULL,
  TranCode VARCHAR(20), VAT_AccountCode VARCHAR(20), Service_AccountCode VARCHAR(20),
  PRIMARY KEY (ProductLevelID, ShiftID)
);

CREATE TABLE PMSCMC_PaymentMapping (
  ProductLevelID INT NOT NULL, PayTypeID INT NOT NULL, CreditCardTypeID INT NOT NULL DEFAULT 0,
  -- 0: post to DummyRoom with TranCode; 1: a room charge; 2: always to AR; 3: no payment line.
  IsChargeToRoom INT NOT NULL DEFAULT 0,
  IsSendPayTypeToAR INT NOT NULL DEFAULT 0,
  DummyRoom VARCHAR(20), TranCode VARCHAR(20),
  AccountNoForAR VARCHAR(20), MST_ARNo VARCHAR(20),
  PRIMARY KEY (ProductLevelID, PayTypeID, CreditCardTypeID)
);

CREATE TABLE PMSCMC_ProductGroupMapping (
  ProductLevelID INT NOT NULL, ShiftID INT NOT NULL, ProductGroupID INT NOT NULL,
  Major VARCHAR(20), MajorName VARCHAR(100), TranCode VARCHAR(20),
  TotalPrice_AccountCode VARCHAR(20), DiscountPrice_AccountCode VARCHAR(20),
  VAT_AccountCode VARCHAR(20), Service_AccountCode VARCHAR(20),
  PRIMARY KEY (ProductLevelID, ShiftID, ProductGroupID)
);

CREATE TABLE PMSCMC_ProductDeptMapping (
  ProductLevelID INT NOT NULL, ShiftID INT NOT NULL, ProductDeptID INT NOT NULL,
  Minor VARCHAR(20), MinorName VARCHAR(100),
  TotalPrice_AccountCode VARCHAR(20), DiscountPrice_AccountCode VARCHAR(20),
  VAT_AccountCode VARCHAR(20), Service_AccountCode VARCHAR(20),
  PRIMARY KEY (ProductLevelID, ShiftID, ProductDeptID)
);

CREATE TABLE PMSCMC_MaxFolioSeq (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  FolioSeq INT NOT NULL DEFAULT 0
);

CREATE TABLE PMSCMC_PaymentRoomInfo (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, PayDetailID INT NOT NULL,
  ShopID INT, SaleDate DATE, PaymentAmount DECIMAL(18,4), PayTypeID INT, IsChargeToRoom INT,
  CMC_TranCode VARCHAR(20), CMC_VATAmount DECIMAL(18,4), CMC_ServiceChargeAmount DECIMAL(18,4),
  CMC_FolioSeq INT, CMC_RevenueTranNo INT, CMC_PaymentTranNo INT,
  Room_RowID INT, CMC_RoomNo VARCHAR(20),
  KEY (TransactionID, ComputerID)
);

CREATE TABLE PMSCMC_PaymentARAccountInfo (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, PayDetailID INT NOT NULL,
  ShopID INT, SaleDate DATE, PaymentAmount DECIMAL(18,4), PayTypeID INT,
  CMC_Dept VARCHAR(20), CMC_Refer VARCHAR(50), CMC_Desc VARCHAR(100), CMC_Gst VARCHAR(100),
  CMC_NVAT DECIMAL(18,4), CMC_VAT DECIMAL(18,4), CMC_Amount DECIMAL(18,4), CMC_Rmk VARCHAR(255),
  CMC_MST_ARNo VARCHAR(20), CMC_PayType VARCHAR(5), CMC_FolioSeq INT, CMC_CRCardNo VARCHAR(50),
  AR_RowID INT, AR_DocNo VARCHAR(50),
  KEY (TransactionID, ComputerID)
);

CREATE TABLE PMSCMC_ExportTransactionLog (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL,
  ShopID INT, SaleDate DATE, ExportDateTime DATETIME,
  ExportToCMCAPI INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
);

CREATE TABLE PMSCMC_ExportUsageStockTextFileColumn (
  ProductLevelID INT NOT NULL, DocumentTypeGroupID INT NOT NULL,
  PRIMARY KEY (ProductLevelID, DocumentTypeGroupID)
);
