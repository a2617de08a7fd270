-- Stand-in for the hotel's accounts-receivable (AR) database: the tables and columns that the
-- library's SQL reads and writes.

CREATE TABLE charmst (
  rowids INT NOT NULL PRIMARY KEY,
  mst_arno VARCHAR(20), mst_acno VARCHAR(20), mst_name VARCHAR(100),
  mst_add1 VARCHAR(100), mst_add2 VARCHAR(100), mst_add3 VARCHAR(100), mst_add4 VARCHAR(100),
  mst_tel VARCHAR(50), mst_fax VARCHAR(50)
);

CREATE TABLE aracct (
  acct_code VARCHAR(20) NOT NULL PRIMARY KEY, acct_desc VARCHAR(100)
);

CREATE TABLE ac_transfer (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  docno VARCHAR(50), rowid INT, trandate DATE, deb_dept VARCHAR(20), deb_refer VARCHAR(50),
  deb_desc VARCHAR(100), deb_gst VARCHAR(100), deb_nvat DECIMAL(18,4), deb_vat DECIMAL(18,4),
  deb_amt DECIMAL(18,4), org_amt DECIMAL(18,4), deb_rmk VARCHAR(255), mst_arno VARCHAR(20),
  deb_onvat DECIMAL(18,4), deb_oldamt DECIMAL(18,4), deb_oldvat DECIMAL(18,4), deb_xfer INT,
  paytype VARCHAR(5), folio_seq INT, crcardno VARCHAR(50)
);
