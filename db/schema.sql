-- easyLAB database schema (MariaDB 10.11, lower_case_table_names=1, sql_mode without ONLY_FULL_GROUP_BY)
-- Re-runnable: mariadb -uroot < db/schema.sql
CREATE USER IF NOT EXISTS 'laboratory'@'localhost' IDENTIFIED BY 'YOUR_DB_PASSWORD';
CREATE USER IF NOT EXISTS 'laboratory'@'127.0.0.1' IDENTIFIED BY 'YOUR_DB_PASSWORD';
GRANT ALL ON *.* TO 'laboratory'@'localhost';
GRANT ALL ON *.* TO 'laboratory'@'127.0.0.1';

CREATE DATABASE IF NOT EXISTS labsoft;
CREATE DATABASE IF NOT EXISTS labsoft_out;
CREATE DATABASE IF NOT EXISTS obratec;
CREATE DATABASE IF NOT EXISTS h360;
CREATE DATABASE IF NOT EXISTS mindray;
CREATE DATABASE IF NOT EXISTS sysmex;
CREATE DATABASE IF NOT EXISTS weblab_db;

USE labsoft;

-- ---------------------------------------------------------------- views first (they read the tables below)
DROP VIEW IF EXISTS dayview;
DROP VIEW IF EXISTS clinic_dayview;
DROP VIEW IF EXISTS testsngroups;

-- ---------------------------------------------------------------- settings and licence
-- Settings: one row per item that mdiform.LoadSettings reads, FrmSettings edits them in a grid.
DROP TABLE IF EXISTS settings;
CREATE TABLE settings (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Item VARCHAR(100) NOT NULL DEFAULT '',
  Value TEXT NULL
);

-- Client: the lab row A01 (LoadSettings reads every column, Email, EmailPassword, Timing, Phone may be NULL).
DROP TABLE IF EXISTS client;
CREATE TABLE client (
  ID VARCHAR(10) NOT NULL PRIMARY KEY,
  NAME VARCHAR(200) NOT NULL DEFAULT '',
  Address VARCHAR(500) NOT NULL DEFAULT '',
  Phone VARCHAR(100) NULL,
  Timing VARCHAR(200) NULL,
  Email VARCHAR(200) NULL,
  EmailPassword VARCHAR(200) NULL,
  EmailServer VARCHAR(200) NOT NULL DEFAULT '',
  SMTPPort INT NOT NULL DEFAULT 25,
  SSLEnabled VARCHAR(10) NOT NULL DEFAULT 'no',
  SMSString1 VARCHAR(500) NOT NULL DEFAULT '',
  SMSString2 VARCHAR(500) NOT NULL DEFAULT '',
  Server VARCHAR(200) NOT NULL DEFAULT '',
  UserID VARCHAR(100) NOT NULL DEFAULT '',
  Password VARCHAR(100) NOT NULL DEFAULT '',
  DB VARCHAR(100) NOT NULL DEFAULT '',
  Clients VARCHAR(100) NOT NULL DEFAULT '',
  Validity VARCHAR(100) NOT NULL DEFAULT '',
  Features VARCHAR(10) NOT NULL DEFAULT '1',
  Expired VARCHAR(10) NOT NULL DEFAULT '1',
  Reminder INT NOT NULL DEFAULT 0,
  CBCIntegration VARCHAR(10) NOT NULL DEFAULT 'no',
  Dist INT NOT NULL DEFAULT 0,
  Header LONGBLOB NULL,
  Footer LONGBLOB NULL
);

-- Login: FrmUsers shows the nine columns by index (2 Password, 6 Signature and 8 Phone hidden).
DROP TABLE IF EXISTS login;
CREATE TABLE login (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  User VARCHAR(50) NOT NULL DEFAULT '',
  Password VARCHAR(100) NOT NULL DEFAULT '',
  Mode VARCHAR(10) NOT NULL DEFAULT '',
  UserName VARCHAR(100) NOT NULL DEFAULT '',
  Designation VARCHAR(200) NOT NULL DEFAULT '',
  Signature LONGBLOB NULL,
  Department VARCHAR(200) NOT NULL DEFAULT '',
  Phone VARCHAR(50) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS logs;
CREATE TABLE logs (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Item VARCHAR(100) NOT NULL DEFAULT '',
  Date DATETIME NULL,
  TechId INT NOT NULL DEFAULT 0,
  Trans INT NOT NULL DEFAULT 0
);

-- ---------------------------------------------------------------- patients and lab bills
DROP TABLE IF EXISTS customer;
CREATE TABLE customer (
  cID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Title VARCHAR(20) NOT NULL DEFAULT '',
  NAME VARCHAR(200) NOT NULL DEFAULT '',
  AGE INT NOT NULL DEFAULT 0,
  Month VARCHAR(50) NOT NULL DEFAULT '',
  Sex VARCHAR(10) NOT NULL DEFAULT 'False',
  Phone VARCHAR(50) NOT NULL DEFAULT '',
  Whatsapp VARCHAR(50) NOT NULL DEFAULT '',
  Email VARCHAR(200) NOT NULL DEFAULT '',
  Location VARCHAR(200) NOT NULL DEFAULT '',
  Password VARCHAR(50) NOT NULL DEFAULT '',
  Referrer VARCHAR(200) NOT NULL DEFAULT ''
) AUTO_INCREMENT = 500001;

-- Bill: BillNo is given by the program (ifnull(max(BillNo)+1,100001)), RepDate = Date means not released.
DROP TABLE IF EXISTS bill;
CREATE TABLE bill (
  BillNo INT NOT NULL PRIMARY KEY,
  cID INT NOT NULL DEFAULT 0,
  Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  RepDate DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Doctor VARCHAR(200) NOT NULL DEFAULT '',
  Tech VARCHAR(20) NOT NULL DEFAULT '',
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Discount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Status VARCHAR(5) NOT NULL DEFAULT '0',
  Notes VARCHAR(500) NOT NULL DEFAULT '',
  KEY (cID), KEY (Date)
);

-- Tests: one row per test (or group heading, TestID G<id>) of a bill, tech grid columns.
DROP TABLE IF EXISTS tests;
CREATE TABLE tests (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BillNo INT NOT NULL DEFAULT 0,
  TestID VARCHAR(20) NOT NULL DEFAULT '',
  TestName VARCHAR(200) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Section VARCHAR(100) NOT NULL DEFAULT '',
  `Order` INT NOT NULL DEFAULT 0,
  Value TEXT NOT NULL DEFAULT '',
  `Next` VARCHAR(100) NOT NULL DEFAULT '',
  Unit VARCHAR(100) NOT NULL DEFAULT '',
  `Range` VARCHAR(500) NOT NULL DEFAULT '',
  Methord VARCHAR(200) NOT NULL DEFAULT '',
  Comments TEXT NOT NULL DEFAULT '',
  Tech VARCHAR(20) NOT NULL DEFAULT '',
  KEY (BillNo)
);

-- BillReceipt: one payment row per bill and day (Date is a day: the code matches Date = yyyy-MM-dd).
DROP TABLE IF EXISTS billreceipt;
CREATE TABLE billreceipt (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Tech VARCHAR(20) NOT NULL DEFAULT '',
  cID INT NOT NULL DEFAULT 0,
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Discount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Recieved DECIMAL(12,2) NOT NULL DEFAULT 0,
  Card DECIMAL(12,2) NOT NULL DEFAULT 0,
  Balance DECIMAL(12,2) NOT NULL DEFAULT 0,
  BillNo INT NOT NULL DEFAULT 0,
  KEY (BillNo), KEY (cID)
);

-- Opening balance of a month (stored against its first day).
DROP TABLE IF EXISTS opbalance;
CREATE TABLE opbalance (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0
);

-- analyzer: values an analyser left for a bill (FrmMultiTests btnGet).
DROP TABLE IF EXISTS analyzer;
CREATE TABLE analyzer (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BillNo VARCHAR(20) NOT NULL DEFAULT '',
  TestCode VARCHAR(50) NOT NULL DEFAULT '',
  Value VARCHAR(200) NOT NULL DEFAULT ''
);

-- ---------------------------------------------------------------- lab masters
-- testdetails: TestID is the code tech calculations name (Cells(9)), TestCode the analyser code.
DROP TABLE IF EXISTS testdetails;
CREATE TABLE testdetails (
  TestID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TestCode VARCHAR(50) NOT NULL DEFAULT '',
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Section VARCHAR(100) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  MRate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Unit VARCHAR(100) NOT NULL DEFAULT '',
  `Range` VARCHAR(500) NOT NULL DEFAULT '',
  Methord VARCHAR(200) NOT NULL DEFAULT '',
  LowValue VARCHAR(50) NOT NULL DEFAULT '',
  HighValue VARCHAR(50) NOT NULL DEFAULT '',
  `Order` INT NOT NULL DEFAULT 0
);

-- testgroup: Tests is a comma list of TestIDs, G<id> for a nested group.
DROP TABLE IF EXISTS testgroup;
CREATE TABLE testgroup (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  GroupCode VARCHAR(50) NOT NULL DEFAULT '',
  GroupName VARCHAR(200) NOT NULL DEFAULT '',
  Section VARCHAR(100) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  MRate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Tests VARCHAR(2000) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS defaultvalues;
CREATE TABLE defaultvalues (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Test VARCHAR(200) NOT NULL DEFAULT '',
  Section VARCHAR(100) NOT NULL DEFAULT '',
  Value VARCHAR(500) NOT NULL DEFAULT '',
  `Default` VARCHAR(10) NOT NULL DEFAULT 'no'
);

-- SpTests: culture tests (TestID of testdetails), Antibiotics: the culture report antibiotics.
DROP TABLE IF EXISTS sptests;
CREATE TABLE sptests (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TestID VARCHAR(20) NOT NULL DEFAULT '',
  Type VARCHAR(10) NOT NULL DEFAULT '1'
);

DROP TABLE IF EXISTS antibiotics;
CREATE TABLE antibiotics (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TestName VARCHAR(200) NOT NULL DEFAULT '',
  `Order` INT NOT NULL DEFAULT 1
);

DROP TABLE IF EXISTS doctors;
CREATE TABLE doctors (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Email VARCHAR(200) NOT NULL DEFAULT '',
  Phone VARCHAR(50) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS locations;
CREATE TABLE locations (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT ''
);

-- Labs: outsourcing labs (FrmDiscounts, FrmMultiTests: Email is the ,-separated list) and the
-- agent of a location (FrmStatements joins customer.Location = labs.Name).
DROP TABLE IF EXISTS labs;
CREATE TABLE labs (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Agent VARCHAR(200) NOT NULL DEFAULT '',
  Email VARCHAR(500) NOT NULL DEFAULT ''
);

-- Discounts: a lab (Doctor) rate for a test.
DROP TABLE IF EXISTS discounts;
CREATE TABLE discounts (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Doctor VARCHAR(200) NOT NULL DEFAULT '',
  TestName VARCHAR(200) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  TestCode VARCHAR(50) NULL
);

-- ---------------------------------------------------------------- clinic
DROP TABLE IF EXISTS clinicitems;
CREATE TABLE clinicitems (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Descriptions VARCHAR(500) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Section VARCHAR(100) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS clinic_bill;
CREATE TABLE clinic_bill (
  BillNo INT NOT NULL PRIMARY KEY,
  cID INT NOT NULL DEFAULT 0,
  Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Doctor VARCHAR(200) NOT NULL DEFAULT '',
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Discount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Status VARCHAR(5) NOT NULL DEFAULT '0',
  Executive VARCHAR(100) NOT NULL DEFAULT '',
  Notes VARCHAR(500) NOT NULL DEFAULT '',
  KEY (cID), KEY (Date)
);

DROP TABLE IF EXISTS clinic_bill_items;
CREATE TABLE clinic_bill_items (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BillNo INT NOT NULL DEFAULT 0,
  ItemID VARCHAR(20) NOT NULL DEFAULT '',
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Section VARCHAR(100) NOT NULL DEFAULT '',
  KEY (BillNo)
);

DROP TABLE IF EXISTS clinic_billreceipt;
CREATE TABLE clinic_billreceipt (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Tech VARCHAR(20) NOT NULL DEFAULT '',
  cID INT NOT NULL DEFAULT 0,
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Discount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Recieved DECIMAL(12,2) NOT NULL DEFAULT 0,
  Balance DECIMAL(12,2) NOT NULL DEFAULT 0,
  BillNo INT NOT NULL DEFAULT 0,
  KEY (BillNo), KEY (cID)
);

DROP TABLE IF EXISTS clinic_opbalance;
CREATE TABLE clinic_opbalance (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0
);

-- executives: the names clinic_bill.Executive holds.
DROP TABLE IF EXISTS executives;
CREATE TABLE executives (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(100) NOT NULL DEFAULT ''
);

-- cDoctors: consulting doctors, FCDays = free follow-up days (CheckVisitHistory interval).
DROP TABLE IF EXISTS cdoctors;
CREATE TABLE cdoctors (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Fees DECIMAL(12,2) NOT NULL DEFAULT 0,
  VDays VARCHAR(100) NOT NULL DEFAULT '',
  Timing VARCHAR(100) NOT NULL DEFAULT '',
  Room VARCHAR(50) NOT NULL DEFAULT '',
  FCDays INT NOT NULL DEFAULT 0,
  Department VARCHAR(100) NOT NULL DEFAULT '',
  Degree VARCHAR(100) NOT NULL DEFAULT '',
  RegNo VARCHAR(50) NOT NULL DEFAULT ''
);

-- dbooking: a doctor (DID) booking of a patient (CID) with its token (TNO), Status Y = visited.
DROP TABLE IF EXISTS dbooking;
CREATE TABLE dbooking (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATETIME NULL,
  TNO INT NOT NULL DEFAULT 0,
  CNAME VARCHAR(200) NOT NULL DEFAULT '',
  CID INT NOT NULL DEFAULT 0,
  DID INT NOT NULL DEFAULT 0,
  Fees DECIMAL(12,2) NOT NULL DEFAULT 0,
  Status VARCHAR(5) NOT NULL DEFAULT 'N',
  KEY (DID, Date)
);

-- ---------------------------------------------------------------- accounts (FrmStatements PURCHASES, RECEIPTS, PAYMENTS)
DROP TABLE IF EXISTS parties;
CREATE TABLE parties (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Phone VARCHAR(50) NOT NULL DEFAULT '',
  Address VARCHAR(500) NOT NULL DEFAULT '',
  Notes VARCHAR(500) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS products;
CREATE TABLE products (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Notes VARCHAR(500) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS purchases;
CREATE TABLE purchases (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Party VARCHAR(200) NOT NULL DEFAULT '',
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Notes VARCHAR(500) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS purchaseitems;
CREATE TABLE purchaseitems (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  PurchaseID INT NOT NULL DEFAULT 0,
  Date DATE NULL,
  Party VARCHAR(200) NOT NULL DEFAULT '',
  Product VARCHAR(200) NOT NULL DEFAULT '',
  Qty DECIMAL(12,2) NOT NULL DEFAULT 0,
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Notes VARCHAR(500) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS payments;
CREATE TABLE payments (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Party VARCHAR(200) NOT NULL DEFAULT '',
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Notes VARCHAR(500) NOT NULL DEFAULT ''
);

DROP TABLE IF EXISTS receipts;
CREATE TABLE receipts (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Date DATE NULL,
  Party VARCHAR(200) NOT NULL DEFAULT '',
  Amount DECIMAL(12,2) NOT NULL DEFAULT 0,
  Notes VARCHAR(500) NOT NULL DEFAULT ''
);

-- ---------------------------------------------------------------- views
-- DayView / clinic_dayview: the day list (BillNo, Name, Age, Status, Date) and tech EMAIL, NAME by BillNo.
CREATE VIEW dayview AS
  SELECT b.BillNo, c.NAME AS Name, c.AGE AS Age, b.Status, b.Date, c.Email, c.Phone, b.cID, b.Doctor
  FROM bill b LEFT JOIN customer c ON c.cID = b.cID;

CREATE VIEW clinic_dayview AS
  SELECT b.BillNo, c.NAME AS Name, c.AGE AS Age, b.Status, b.Date, c.Email, c.Phone, b.cID, b.Doctor
  FROM clinic_bill b LEFT JOIN customer c ON c.cID = b.cID;

-- TestsNGroups: the tests and groups a bill can take.
CREATE VIEW testsngroups AS
  SELECT TestID AS ID, TestCode AS Code, Name, Rate, MRate, 'Test' AS Type FROM testdetails
  UNION ALL
  SELECT ID, GroupCode, GroupName, Rate, MRate, 'Group' FROM testgroup;

-- ---------------------------------------------------------------- labsoft_out: the outsourcing lab database
-- (FrmMultiTests reads its tests and login, the same tables as in labsoft)
USE labsoft_out;
DROP TABLE IF EXISTS tests;
CREATE TABLE tests LIKE labsoft.tests;
DROP TABLE IF EXISTS login;
CREATE TABLE login LIKE labsoft.login;
DROP TABLE IF EXISTS labs;
CREATE TABLE labs LIKE labsoft.labs;

-- ---------------------------------------------------------------- analyser stand-ins
-- h360: the CBC analyser samples (sid = bill number) and their values (GetCBCValues, tech.ResultEntry.vb).
USE h360;
DROP TABLE IF EXISTS sample;
CREATE TABLE sample (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  sid VARCHAR(20) NOT NULL DEFAULT ''
);
DROP TABLE IF EXISTS tests;
CREATE TABLE tests (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Sid INT NOT NULL DEFAULT 0,
  TestName VARCHAR(50) NOT NULL DEFAULT '',
  Value VARCHAR(50) NOT NULL DEFAULT ''
);

-- sysmex / mindray: the samples and values UpLoadResult copies to the web database (tech.UploadResult.vb).
USE sysmex;
DROP TABLE IF EXISTS sample;
CREATE TABLE sample (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  SID VARCHAR(20) NOT NULL DEFAULT ''
);

USE mindray;
DROP TABLE IF EXISTS tests;
CREATE TABLE tests (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  SID INT NOT NULL DEFAULT 0,
  TestCode VARCHAR(50) NOT NULL DEFAULT '',
  TestName VARCHAR(100) NOT NULL DEFAULT '',
  Value VARCHAR(50) NOT NULL DEFAULT '',
  Unit VARCHAR(50) NOT NULL DEFAULT '',
  NormalRange VARCHAR(100) NOT NULL DEFAULT '',
  `Order` INT NOT NULL DEFAULT 0
);

-- ---------------------------------------------------------------- weblab_db: the web reporting database (tech.UploadResult.vb UpLoadResult)
USE weblab_db;
DROP TABLE IF EXISTS bill;
CREATE TABLE bill (
  BillNo INT NOT NULL PRIMARY KEY,
  cID INT NOT NULL DEFAULT 0,
  Date DATETIME NULL,
  RepDate DATETIME NULL,
  Doctor VARCHAR(200) NOT NULL DEFAULT '',
  Tech VARCHAR(20) NOT NULL DEFAULT ''
);
DROP TABLE IF EXISTS tests;
CREATE TABLE tests (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BillNo INT NOT NULL DEFAULT 0,
  TestID VARCHAR(20) NOT NULL DEFAULT '',
  TestName VARCHAR(200) NOT NULL DEFAULT '',
  Value TEXT NOT NULL DEFAULT '',
  Unit VARCHAR(100) NOT NULL DEFAULT '',
  `Range` VARCHAR(500) NOT NULL DEFAULT '',
  `Order` INT NOT NULL DEFAULT 0,
  `Next` VARCHAR(100) NOT NULL DEFAULT '',
  Tech VARCHAR(20) NOT NULL DEFAULT '',
  Rate DECIMAL(12,2) NOT NULL DEFAULT 0,
  Section VARCHAR(100) NOT NULL DEFAULT '',
  Methord VARCHAR(200) NOT NULL DEFAULT '',
  Comments TEXT NOT NULL DEFAULT '',
  KEY (BillNo)
);
DROP TABLE IF EXISTS customer;
CREATE TABLE customer (
  cID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(200) NOT NULL DEFAULT '',
  Age INT NOT NULL DEFAULT 0,
  Month VARCHAR(50) NOT NULL DEFAULT '',
  Sex VARCHAR(10) NOT NULL DEFAULT '',
  Phone VARCHAR(50) NOT NULL DEFAULT '',
  WhatsApp VARCHAR(50) NOT NULL DEFAULT '',
  Email VARCHAR(200) NOT NULL DEFAULT '',
  Location VARCHAR(200) NOT NULL DEFAULT '',
  Date DATETIME NULL,
  Password VARCHAR(50) NOT NULL DEFAULT '',
  Title VARCHAR(20) NOT NULL DEFAULT '',
  Referrer VARCHAR(200) NOT NULL DEFAULT ''
);
DROP TABLE IF EXISTS `cbc-sysmex`;
CREATE TABLE `cbc-sysmex` (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BillNo INT NOT NULL DEFAULT 0,
  TestCode VARCHAR(50) NOT NULL DEFAULT '',
  TestName VARCHAR(100) NOT NULL DEFAULT '',
  Value VARCHAR(50) NOT NULL DEFAULT '',
  Unit VARCHAR(50) NOT NULL DEFAULT '',
  NormalRange VARCHAR(100) NOT NULL DEFAULT '',
  `Order` INT NOT NULL DEFAULT 0,
  KEY (BillNo)
);
