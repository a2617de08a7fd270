-- Stand-in for the hotel's property-management (PMS) database: the tables and columns that the
-- library's SQL and the PMS web API stand-in read and write.

CREATE TABLE config (
  hotel_date DATE
);

CREATE TABLE tablerunno (
  theruntable VARCHAR(50) NOT NULL, therunfield VARCHAR(50) NOT NULL, runno INT NOT NULL DEFAULT 0,
  PRIMARY KEY (theruntable, therunfield)
);

CREATE TABLE guest (
  rowids INT NOT NULL PRIMARY KEY,
  guestno INT NOT NULL, first VARCHAR(100), last VARCHAR(100), title VARCHAR(20),
  pax INT DEFAULT 1, arrive DATE, depart DATE, room VARCHAR(20), rmtype VARCHAR(20),
  -- I: in house.
  status VARCHAR(2), gst_vip VARCHAR(10), remark VARCHAR(255), posnopost VARCHAR(1),
  rsvnno INT NOT NULL DEFAULT 0, reservno INT NOT NULL DEFAULT 0, deffolio INT,
  no_ofroom INT NOT NULL DEFAULT 1,
  lockf1 VARCHAR(1), lockf2 VARCHAR(1), lockf3 VARCHAR(1), lockf4 VARCHAR(1)
);

CREATE TABLE guestprofile (
  guestno INT NOT NULL PRIMARY KEY,
  picture LONGBLOB, signname LONGBLOB, gst_srmk VARCHAR(255),
  gst_picture_file VARCHAR(255), gst_signature_pic_file VARCHAR(255)
);

CREATE TABLE tranlist (
  code VARCHAR(20) NOT NULL PRIMARY KEY, description VARCHAR(100),
  vat_per DECIMAL(9,4), serv_per DECIMAL(9,4), additiontaxper DECIMAL(9,4),
  caltaxfrom VARCHAR(10) NOT NULL DEFAULT '', taxcalctype VARCHAR(10) NOT NULL DEFAULT ''
);

CREATE TABLE foliotran (
  tranno INT NOT NULL PRIMARY KEY,
  foliono INT, gstrowids INT, reservno INT, tran_date DATE, rsvnno INT, room_no VARCHAR(20), guestno INT,
  tran_code VARCHAR(20), reference VARCHAR(50), payf VARCHAR(5), amount DECIMAL(18,4), folio_seq INT,
  org_amount DECIMAL(18,4), tranuser VARCHAR(50), remark VARCHAR(255), tran_time VARCHAR(10),
  vat_amt DECIMAL(18,4), serv_amt DECIMAL(18,4), billremark VARCHAR(255), description VARCHAR(100),
  vat_per DECIMAL(9,4), serv_per DECIMAL(9,4), vattype VARCHAR(1), caltaxfrom VARCHAR(10),
  checkno VARCHAR(50), pos_paycode VARCHAR(20), discountamt DECIMAL(18,4), taxcalctype VARCHAR(10),
  additiontax DECIMAL(18,4), additiontaxper DECIMAL(9,4), original_date DATE, creditcard_no VARCHAR(50),
  outletcode VARCHAR(20), source_db VARCHAR(100), outlet_tranno INT, payremark2 VARCHAR(100)
);

CREATE TABLE posinfdetail (
  rowids INT NOT NULL PRIMARY KEY,
  tranno INT, outletcode VARCHAR(20), shiftcode VARCHAR(20), checkno VARCHAR(50),
  majorgroup VARCHAR(20), minorgroup VARCHAR(20), tran_code VARCHAR(20), description VARCHAR(100),
  totalamt DECIMAL(18,4), servamt DECIMAL(18,4), vatamt DECIMAL(18,4), discountamt DECIMAL(18,4),
  acc_totalamt VARCHAR(20), acc_discountamt VARCHAR(20), acc_servamt VARCHAR(20), acc_vatamt VARCHAR(20),
  postby VARCHAR(50), posttime VARCHAR(10), posdate DATE, status VARCHAR(5), offline VARCHAR(5),
  exciseamt DECIMAL(18,4), acc_exciseamt VARCHAR(20)
);
