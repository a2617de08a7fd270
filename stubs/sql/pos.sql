-- Stand-in for the point-of-sale program's own tables in its database: the columns that the SQL
-- of the library and of the stand-ins reads and writes. Prices in OrderDetail exclude VAT.

CREATE TABLE ProductLevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelCode VARCHAR(20), ProductLevelName VARCHAR(100)
);

CREATE TABLE ProductDept (
  ProductDeptID INT NOT NULL PRIMARY KEY, ProductGroupID INT NOT NULL, ProductDeptName VARCHAR(100)
);

CREATE TABLE Products (
  ProductID INT NOT NULL PRIMARY KEY, ProductDeptID INT NOT NULL,
  ProductCode VARCHAR(20), ProductName VARCHAR(100)
);

CREATE TABLE Staffs (
  StaffID INT NOT NULL PRIMARY KEY, StaffCode VARCHAR(20), StaffFirstName VARCHAR(100)
);

CREATE TABLE PayType (
  TypeID INT NOT NULL PRIMARY KEY, PayTypeCode VARCHAR(20), DisplayName VARCHAR(100)
);

CREATE TABLE DocumentType (
  DocumentTypeID INT NOT NULL, ShopID INT NOT NULL, ComputerID INT NOT NULL DEFAULT 0, LangID INT NOT NULL,
  DocumentTypeHeader VARCHAR(20), DocumentTypeName VARCHAR(100),
  -- +1 puts stock in, -1 takes it out.
  MovementInStock INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentTypeID, ShopID, ComputerID, LangID)
);

CREATE TABLE OrderTransaction (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, ShopID INT NOT NULL,
  SaleDate DATE, OpenTime DATETIME, PaidTime DATETIME,
  TransactionStatusID INT NOT NULL, PaidStaffID INT,
  ReceiptID INT NOT NULL DEFAULT 0, ReceiptYear INT, ReceiptMonth INT,
  DocType INT, CloseComputerID INT, ReferenceNo VARCHAR(50),
  VATPercent DECIMAL(9,4) NOT NULL DEFAULT 0, ServiceChargePercent DECIMAL(9,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
);
CREATE TABLE OrderTransactionFront LIKE OrderTransaction;

CREATE TABLE OrderDetail (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderDetailID INT NOT NULL,
  ProductID INT NOT NULL, OtherProductGroupID INT NOT NULL DEFAULT 0, OrderStatusID INT NOT NULL,
  TotalRetailPrice DECIMAL(18,4) NOT NULL, PriceDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);
CREATE TABLE OrderDetailFront LIKE OrderDetail;

CREATE TABLE PayDetail (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, PayDetailID INT NOT NULL,
  PayTypeID INT NOT NULL, Amount DECIMAL(18,4) NOT NULL,
  IsCalculateVAT INT NOT NULL DEFAULT 1,
  -- A room charge keeps the room number in CreditCardNo and the guest's row id in CardHolderName.
  CreditCardNo VARCHAR(50), CardHolderName VARCHAR(100), CreditCardType INT NOT NULL DEFAULT 0,
  PaidByName VARCHAR(100),
  PRIMARY KEY (TransactionID, ComputerID, PayDetailID)
);
CREATE TABLE PayDetailFront LIKE PayDetail;

CREATE TABLE OtherIncomeType (
  IncomeTypeID INT NOT NULL PRIMARY KEY, IncomeCode VARCHAR(20), IncomeName VARCHAR(100)
);

CREATE TABLE OrderTransactionOtherIncomeDetail (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, IncomeTypeID INT NOT NULL, Amount DECIMAL(18,4)
);

CREATE TABLE Export_Sale_OrderTransaction (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, ShopID INT NOT NULL,
  SaleDate DATE, OpenTime DATETIME, PaidTime DATETIME, TransactionStatusID INT, ReferenceNo VARCHAR(50),
  TotalRetailPriceBeforeVAT DECIMAL(18,4), DiscountPriceBeforeVAT DECIMAL(18,4),
  ServiceChargeBeforeVAT DECIMAL(18,4), TransactionVAT DECIMAL(18,4),
  PRIMARY KEY (TransactionID, ComputerID)
);

CREATE TABLE Export_Sale_OrderDetail (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderDetailID INT NOT NULL,
  ProductID INT NOT NULL, OrderStatusID INT NOT NULL,
  TotalRetailPriceBeforeVAT DECIMAL(18,4), DiscountPriceBeforeVAT DECIMAL(18,4),
  ServiceChargeBeforeVAT DECIMAL(18,4), SalePriceVAT DECIMAL(18,4), ServiceChargeVAT DECIMAL(18,4),
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);

CREATE TABLE Export_Sale_PaymentByOrderDetail (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, PayDetailID INT NOT NULL,
  PayTypeID INT NOT NULL, OrderDetailID INT NOT NULL, ProductID INT NOT NULL,
  PayPrice DECIMAL(18,4), PayPriceVAT DECIMAL(18,4),
  PRIMARY KEY (TransactionID, ComputerID, PayDetailID, OrderDetailID)
);

CREATE TABLE Materials (
  MaterialID INT NOT NULL PRIMARY KEY, MaterialCode VARCHAR(20), MaterialName VARCHAR(100)
);

CREATE TABLE UnitSmall (
  UnitSmallID INT NOT NULL PRIMARY KEY, UnitSmallName VARCHAR(50)
);

CREATE TABLE DocumentTypeGroup (
  DocumentTypeGroupID INT NOT NULL PRIMARY KEY, GroupHeader VARCHAR(50), Ordering INT NOT NULL DEFAULT 0
);

CREATE TABLE DocumentTypeGroupValue (
  DocumentTypeGroupID INT NOT NULL, DocumentTypeID INT NOT NULL,
  PRIMARY KEY (DocumentTypeGroupID, DocumentTypeID)
);

CREATE TABLE Document (
  DocumentID INT NOT NULL, ShopID INT NOT NULL, DocumentTypeID INT NOT NULL,
  DocumentDate DATE NOT NULL,
  -- 2: approved.
  DocumentStatus INT NOT NULL, ProductLevelID INT NOT NULL,
  PRIMARY KEY (DocumentID, ShopID)
);

CREATE TABLE DocDetail (
  DocDetailID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DocumentID INT NOT NULL, ShopID INT NOT NULL, ProductID INT NOT NULL,
  ProductUnit INT NOT NULL, UnitSmallAmount DECIMAL(18,4) NOT NULL
);
