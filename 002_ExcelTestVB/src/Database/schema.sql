-- The host program's databases as the database jobs use them in MULTIUSER mode (MySQL or
-- MariaDB, names compared case-insensitively: lower_case_table_names=1, as on Windows).
-- Dates are numbers yyyymmdd (GetDateNumber, CURRENT_DATE()+0); times are text "h:m:s".
-- Load as root: mysql -uroot < schema.sql

CREATE DATABASE IF NOT EXISTS TDSMain;
CREATE DATABASE IF NOT EXISTS TDSRegularExcelMain;

USE TDSMain;

-- Companies (deductors): Frm_LoginCombo lists DisplayName where IsCompDel<>1 and opens one by
-- OrgCode; State and RespState hold the state code of statecode.
CREATE TABLE IF NOT EXISTS mstCompany (
  ID INT NOT NULL,
  OrgCode VARCHAR(20) NOT NULL,
  OrgName VARCHAR(255),
  DisplayName VARCHAR(255),
  BsrDvision VARCHAR(255),
  Block1 VARCHAR(255),
  Build2 VARCHAR(255),
  PostOffice3 VARCHAR(255),
  SubDivi4 VARCHAR(255),
  Town VARCHAR(255),
  State VARCHAR(60),
  Pincode VARCHAR(10),
  Email VARCHAR(255),
  TelePhone VARCHAR(30),
  OrgType VARCHAR(60),
  AYearFrom INT,
  AYearTo INT,
  PANNo VARCHAR(10),
  TANNo VARCHAR(10),
  chkOrgAddChange CHAR(1) DEFAULT 'N',
  RespName VARCHAR(255),
  RespDesignation VARCHAR(255),
  RespAddress1 VARCHAR(255),
  RespAddress2 VARCHAR(255),
  RespAddress3 VARCHAR(255),
  RespAddress4 VARCHAR(255),
  RespAddress5 VARCHAR(255),
  RespState VARCHAR(60),
  RespPincode VARCHAR(10),
  RespTelePhone VARCHAR(30),
  chkRespAddChange CHAR(1) DEFAULT 'N',
  ResPan VARCHAR(10),
  UserName VARCHAR(60),
  Password VARCHAR(60),
  FinancialYear INT,
  IsCompDel INT NOT NULL DEFAULT 0,
  ITDPassword VARCHAR(255),
  KEY (ID),
  KEY (OrgCode)
);

-- Government deductors' codes and the extra contact fields (LEFT JOIN on OrgCode).
CREATE TABLE IF NOT EXISTS MstCompanyExt (
  OrgCode VARCHAR(20) NOT NULL PRIMARY KEY,
  MinistryCode VARCHAR(10),
  PAOCode VARCHAR(20),
  DDOCode VARCHAR(20),
  PAORegiNo VARCHAR(20),
  DDORegiNo VARCHAR(20),
  Other1 VARCHAR(255),
  Other2 VARCHAR(255),
  Other3 VARCHAR(255),
  STD VARCHAR(10),
  RespSTD VARCHAR(10),
  Ainno VARCHAR(20)
);

CREATE TABLE IF NOT EXISTS statecode (
  StateCode INT NOT NULL PRIMARY KEY,
  StateName VARCHAR(60) NOT NULL
);

-- The codes GetState (MdlMain.vb) gives each state name; where two names share a code, the
-- first one it names.
INSERT IGNORE INTO statecode (StateCode, StateName) VALUES
  (1, 'ANDAMAN AND NICOBAR ISLANDS'), (2, 'ANDHRA PRADESH'), (3, 'ARUNACHAL PRADESH'),
  (4, 'ASSAM'), (5, 'BIHAR'), (6, 'CHANDIGARH'), (7, 'DADRA & NAGAR HAVELI'), (9, 'DELHI'),
  (10, 'GOA'), (11, 'GUJARAT'), (12, 'HARYANA'), (13, 'HIMACHAL PRADESH'),
  (14, 'JAMMU & KASHMIR'), (15, 'KARNATAKA'), (16, 'KERALA'), (17, 'LAKHSWADEEP'),
  (18, 'MADHYA PRADESH'), (19, 'MAHARASHTRA'), (20, 'MANIPUR'), (21, 'MEGHALAYA'),
  (22, 'MIZORAM'), (23, 'NAGALAND'), (24, 'ODISHA'), (25, 'PONDICHERRY'), (26, 'PUNJAB'),
  (27, 'RAJASTHAN'), (28, 'SIKKIM'), (29, 'TAMILNADU'), (30, 'TRIPURA'),
  (31, 'UTTAR PRADESH'), (32, 'WEST BENGAL'), (33, 'CHHATISHGARH'), (34, 'UTTARAKHAND'),
  (35, 'JHARKHAND'), (36, 'TELANGANA'), (37, 'LADAKH'), (99, 'ANY FOREIGN STATE');

-- Challans downloaded from the income-tax portal, per TAN and financial year ("2025-26").
-- UpdateDtUnconsumed stays 0 until the unconsumed balance is fetched from TRACES.
CREATE TABLE IF NOT EXISTS DowloadedChallan (
  SerialNo INT NOT NULL,
  Tanno VARCHAR(10) NOT NULL,
  FinancialYear VARCHAR(10) NOT NULL,
  cin VARCHAR(40),
  BankReferenceNumber VARCHAR(60),
  DateofPayment INT,
  TenderDate INT,
  BankName VARCHAR(255),
  BSRcode INT,
  ChallanNumber BIGINT,
  Amount DOUBLE,
  CreateDt INT,
  UpdateDt INT,
  CreateTime VARCHAR(20),
  UpdateTime VARCHAR(20),
  SecCode VARCHAR(20),
  MajorHead VARCHAR(20),
  UnconsumedAmt DOUBLE DEFAULT 0,
  UpdateDtUnconsumed INT DEFAULT 0,
  UpdateTimeUnconsumed VARCHAR(20),
  KEY (Tanno, FinancialYear)
);

-- TRACES login per TAN (FrmTracesDetails, frm_DepartmentLogin).
CREATE TABLE IF NOT EXISTS TANRegistration (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  strUserName VARCHAR(255),
  strPassword VARCHAR(255),
  tanregno VARCHAR(10)
);

-- Licence markers of the multi-user install (mdlServerActive.vb); they stay empty.
CREATE TABLE IF NOT EXISTS bankdata (
  bankname VARCHAR(60)
);
CREATE TABLE IF NOT EXISTS userdata (
  RegKey VARCHAR(255),
  CDKey VARCHAR(255)
);
CREATE TABLE IF NOT EXISTS ActiveUser (
  id INT,
  ComputerName VARCHAR(255),
  IsDefaultActive INT
);

USE TDSRegularExcelMain;

-- Return workbooks recorded by the host program; RecentFileList shows them and opens Filepath
-- as ReturnType (24Q, 26Q, 27Q or 27EQ).
CREATE TABLE IF NOT EXISTS TDSRegularExcelDetail (
  FileName VARCHAR(255),
  CompanyName VARCHAR(255),
  TAN VARCHAR(10),
  Finyear VARCHAR(10),
  Quarter VARCHAR(5),
  ReturnType VARCHAR(5),
  Filepath VARCHAR(1000),
  ModifiedDate DATETIME
);
