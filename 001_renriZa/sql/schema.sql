-- Schema and seed rows of renriZa (InfoPlus) for MariaDB 10.11. Plain SQL; loading it again
-- drops and recreates the three databases and the program's user.
--   talderex       the system database: terminals, company, financial years, users, auto numbers
--                  and the licence settings table (left empty on purpose)
--   talderex_curr  the data of the financial year "Current Year"
--   pre_2025       the data of the financial year "Previous 2025"
-- Table names are <prefix>_<code>_<name>: prefix "talderex" lies in the system database, every other
-- prefix in the database of the chosen financial year. The user rows are encrypted with
-- renriZa.talderexCrypt keyed by the CKValue of settings/infoplus.txt.

DROP DATABASE IF EXISTS `talderex`;
DROP DATABASE IF EXISTS `talderex_curr`;
DROP DATABASE IF EXISTS `pre_2025`;
CREATE DATABASE `talderex` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE DATABASE `talderex_curr` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE DATABASE `pre_2025` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;

-- the program's user (settings/initialize.txt, group talderexDbsHost)
DROP USER IF EXISTS 'talderex'@'localhost';
DROP USER IF EXISTS 'talderex'@'127.0.0.1';
CREATE USER 'talderex'@'localhost' IDENTIFIED BY 'tdx_local_2026';
CREATE USER 'talderex'@'127.0.0.1' IDENTIFIED BY 'tdx_local_2026';
GRANT ALL PRIVILEGES ON `talderex`.* TO 'talderex'@'localhost';
GRANT ALL PRIVILEGES ON `talderex\_curr`.* TO 'talderex'@'localhost';
GRANT ALL PRIVILEGES ON `pre\_2025`.* TO 'talderex'@'localhost';
GRANT ALL PRIVILEGES ON `talderex`.* TO 'talderex'@'127.0.0.1';
GRANT ALL PRIVILEGES ON `talderex\_curr`.* TO 'talderex'@'127.0.0.1';
GRANT ALL PRIVILEGES ON `pre\_2025`.* TO 'talderex'@'127.0.0.1';

-- ================================================================ system database
USE `talderex`;

-- 0010 terminals: fldgroup counter no, fldid product id, fldtype its editor type (Options: the
-- companies), flddescription company id, fldvalue company name
CREATE TABLE talderex_0010_terminal (
  mautono INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  listsno INT NOT NULL DEFAULT 0,
  fldgroup VARCHAR(20) NOT NULL DEFAULT '',
  fldid VARCHAR(50) NOT NULL DEFAULT '',
  fldtype VARCHAR(20) NOT NULL DEFAULT '',
  flddescription VARCHAR(100) NOT NULL DEFAULT '',
  fldvalue VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB;

-- 0010 companies (the terminal editor's choices): fldgroup version name, fldid company id,
-- fldvalue company name
CREATE TABLE talderex_0010_company (
  mautono INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  listsno INT NOT NULL DEFAULT 0,
  fldGroup VARCHAR(20) NOT NULL DEFAULT '',
  fldId VARCHAR(50) NOT NULL DEFAULT '',
  fldType VARCHAR(20) NOT NULL DEFAULT '',
  fldDescription VARCHAR(100) NOT NULL DEFAULT '',
  fldValue VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB;

-- 0011 financial years: fldid year id, fldtype company id, fldvalue the year's name
-- ("Current Year" -> talderex_curr, "Previous 2025" -> pre_2025)
CREATE TABLE talderex_0011_financialyear (
  mautono INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  listsno INT NOT NULL DEFAULT 0,
  fldGroup VARCHAR(20) NOT NULL DEFAULT '',
  fldId VARCHAR(50) NOT NULL DEFAULT '',
  fldType VARCHAR(20) NOT NULL DEFAULT '',
  fldDescription VARCHAR(100) NOT NULL DEFAULT '',
  fldValue VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB;

-- 0019 auto numbers: fldid transaction type, fldtype counter no, fldvalue the last number
CREATE TABLE talderex_0019_autonumber (
  mautono INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  fldgroup VARCHAR(20) NOT NULL DEFAULT '',
  fldid VARCHAR(20) NOT NULL DEFAULT '',
  fldtype VARCHAR(20) NOT NULL DEFAULT '',
  flddescription VARCHAR(100) NOT NULL DEFAULT '',
  fldvalue VARCHAR(50) NOT NULL DEFAULT ''
) ENGINE=InnoDB;

-- 0043 users, every field encrypted: fldGroup user id, fldId password, fldType role,
-- fldDescription user code, fldValue menu profile (settings/menu_<profile>.txt)
CREATE TABLE talderex_0043_users (
  mautono INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  fldGroup VARCHAR(255) NOT NULL,
  fldId VARCHAR(255) NOT NULL,
  fldType VARCHAR(255) NOT NULL DEFAULT '',
  fldDescription VARCHAR(255) NOT NULL DEFAULT '',
  fldValue VARCHAR(255) NOT NULL DEFAULT '',
  UNIQUE KEY user_login (fldGroup, fldId)
) ENGINE=InnoDB;

-- 0000 settings read by activateMethods.internalCheck (a licence limit). It ships EMPTY: no row
-- is seeded here.
CREATE TABLE talderex_0000_settings (
  defid VARCHAR(20) NOT NULL PRIMARY KEY,
  defvalue DATE NOT NULL,
  defcount INT NOT NULL DEFAULT 0,
  deftype VARCHAR(10) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
INSERT INTO talderex_0010_terminal (listsno, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES
  (1, '01', '', 'Options', 'C001', 'Talderex Trading LLC'),
  (2, '02', '', 'Options', 'C001', 'Talderex Trading LLC');
INSERT INTO talderex_0010_company (listsno, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES
  (1, 'TR', 'C001', '', 'Trading', 'Talderex Trading LLC'),
  (2, 'TR', 'C002', '', 'Trading', 'Talderex Supplies LLC');
INSERT INTO talderex_0011_financialyear (listsno, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES
  (1, '0011', 'FY2026', 'C001', 'Financial year 2026', 'Current Year'),
  (2, '0011', 'FY2025', 'C001', 'Financial year 2025', 'Previous 2025'),
  (3, '0011', 'FY2026', 'C002', 'Financial year 2026', 'Current Year');
INSERT INTO talderex_0019_autonumber (fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES
  ('0019', '20', '01', 'Last number', '2001-000000'),
  ('0019', '21', '01', 'Last number', '2101-000000'),
  ('0019', '22', '01', 'Last number', '2201-000000'),
  ('0019', '23', '01', 'Last number', '2301-000000'),
  ('0019', '24', '01', 'Last number', '2401-000000'),
  ('0019', '40', '01', 'Last number', '4001-000000'),
  ('0019', '41', '01', 'Last number', '4101-000000'),
  ('0019', '42', '01', 'Last number', '4201-000000');
-- admin/admin123 (Administrator, U001, admin), clerk/clerk123 (Clerk, U002, clerk),
-- manager/manager123 (Manager, U003, admin)
INSERT INTO talderex_0043_users (fldGroup, fldId, fldType, fldDescription, fldValue) VALUES
  ('SepWnon25ZEBFp9IUv6FZQ==', 'SepWnon25ZFBnjThAcimQGZp5Ffyty+Q', 'UHaXBR3ZrW7len5nG/VjPqcdkr8Jxlmzyexf3S3WifA=', 'JsIG9VJsO8lVuR7yvsrQWw==', 'SepWnon25ZEBFp9IUv6FZQ=='),
  ('IY8MFaRGvViBIHsksjvR8w==', 'IY8MFaRGvVjFN7/LwDdyAKwwP3aNcEkx', 'v0Y2NQ9l1ppqZ4WY+ShGAg==', 'Tl1xFBqMQyYuKKsX9m12gw==', 'IY8MFaRGvViBIHsksjvR8w=='),
  ('9Arsi/RrYqpTu5ilMVwdFw==', '9Arsi/RrYqqy5DMJ9wMOlXqFpSPcfbA5', 'vPJ//hG52Bv251XuhMs6+A==', 'PjRuIQUQwY5syyYY7b6lMA==', 'SepWnon25ZEBFp9IUv6FZQ==');

-- ================================================================ financial year database talderex_curr
USE `talderex_curr`;

-- defaults of the option editor (groups 0012..J600): fldid key, fldtype editor
-- (Text, Options, Boolean, Period, Date or a master code type), flddescription label
CREATE TABLE def_0034_defaults (
  mautono INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  listsno INT NOT NULL DEFAULT 0,
  fldgroup VARCHAR(20) NOT NULL DEFAULT '',
  fldid VARCHAR(50) NOT NULL DEFAULT '',
  fldtype VARCHAR(20) NOT NULL DEFAULT '',
  flddescription VARCHAR(100) NOT NULL DEFAULT '',
  fldvalue VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB;

CREATE TABLE mst_01_customer (
  flddebtorid VARCHAR(20) NOT NULL PRIMARY KEY,
  flddebtorname VARCHAR(100) NOT NULL DEFAULT '',
  flddebtortel VARCHAR(30) NOT NULL DEFAULT '',
  flddebtormobile VARCHAR(30) NOT NULL DEFAULT '',
  flddebtorremark VARCHAR(100) NOT NULL DEFAULT '',
  flddebtorledgertype VARCHAR(20) NOT NULL DEFAULT '',
  flddebtorgroup VARCHAR(20) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE mst_01_customer_feature (
  fldftrdebtorid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldftrsalesmanid VARCHAR(20) NOT NULL DEFAULT '',
  fldftrcreditlimit DECIMAL(18,2) NOT NULL DEFAULT 0,
  fldvatregno VARCHAR(30) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE mst_02_supplier (
  fldcreditorid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldcreditorname VARCHAR(100) NOT NULL DEFAULT '',
  fldcreditortel VARCHAR(30) NOT NULL DEFAULT '',
  fldcreditormobile VARCHAR(30) NOT NULL DEFAULT '',
  fldcreditorremark VARCHAR(100) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE mst_03_employees (
  fldemployeeid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldemployeename VARCHAR(100) NOT NULL DEFAULT '',
  fldemployeetel VARCHAR(30) NOT NULL DEFAULT '',
  fldemployeemobile VARCHAR(30) NOT NULL DEFAULT '',
  fldemployeeremark VARCHAR(100) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE mst_04_accounts (
  fldaccountid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldaccountname VARCHAR(100) NOT NULL DEFAULT '',
  fldaccounttype VARCHAR(20) NOT NULL DEFAULT '',
  fldaccountremark VARCHAR(100) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE mst_06_group (
  fldaccgroupid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldaccgroupname VARCHAR(100) NOT NULL DEFAULT '',
  fldaccgroupnature VARCHAR(20) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE mst_01_customer_balance (
  fldid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE mst_02_supplier_balance (
  fldid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE mst_03_employees_balance (
  fldid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE mst_04_accounts_balance (
  fldid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE mst_06_group_balance (
  fldid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE prd_05_product_balance (
  fldid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE prd_05_product (
  fldproductid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldproductname VARCHAR(100) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE prd_05_product_unit (
  fldunitcode VARCHAR(20) NOT NULL PRIMARY KEY,
  fldunitproductid VARCHAR(20) NOT NULL,
  fldunitproductunit VARCHAR(10) NOT NULL,
  fldunitrelation DECIMAL(18,4) NOT NULL DEFAULT 1,
  fldunitcost DECIMAL(18,2) NOT NULL DEFAULT 0,
  fldunitprice DECIMAL(18,2) NOT NULL DEFAULT 0,
  fldunitdefault CHAR(1) NOT NULL DEFAULT 'N',
  fldunitdsno INT NOT NULL DEFAULT 1,
  KEY unit_product (fldunitproductid)
) ENGINE=InnoDB;
CREATE TABLE prd_05_product_feature (
  fldftrproductid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldftrpacking VARCHAR(30) NOT NULL DEFAULT '',
  fldftrinputvat DECIMAL(5,2) NOT NULL DEFAULT 0,
  fldftroutputvat DECIMAL(5,2) NOT NULL DEFAULT 0
) ENGINE=InnoDB;
CREATE TABLE prd_05_product_partno (
  fldpartnoid VARCHAR(30) NOT NULL PRIMARY KEY,
  fldpartnoproductid VARCHAR(20) NOT NULL
) ENGINE=InnoDB;
CREATE TABLE prd_05_product_barcode (
  fldbarcode VARCHAR(30) NOT NULL PRIMARY KEY,
  fldbcodeproductid VARCHAR(20) NOT NULL,
  fldbcodeunit VARCHAR(10) NOT NULL
) ENGINE=InnoDB;
-- stock movements not yet posted: cod product id, store, unit, quantities in and out
CREATE TABLE prd_05_pendingjournal (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  mtno VARCHAR(20) NOT NULL DEFAULT '',
  cod VARCHAR(20) NOT NULL,
  store VARCHAR(20) NOT NULL,
  unit VARCHAR(10) NOT NULL,
  qin DECIMAL(18,2) NOT NULL DEFAULT 0,
  qout DECIMAL(18,2) NOT NULL DEFAULT 0,
  KEY pending_product (cod)
) ENGINE=InnoDB;
CREATE TABLE prd_08_stores (
  fldstoreid VARCHAR(20) NOT NULL PRIMARY KEY,
  fldstorename VARCHAR(100) NOT NULL DEFAULT ''
) ENGINE=InnoDB;
CREATE TABLE prd_08_stores_balance (
  fldstorid VARCHAR(20) NOT NULL,
  fldprodid VARCHAR(20) NOT NULL,
  fldclbal DECIMAL(18,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (fldstorid, fldprodid)
) ENGINE=InnoDB;
-- transactions (the types activateMethods.internalCheck counts for version TR): mtno the number
-- ("2001-000001": type, counter, number), mdate, mcounter, mpost, mupdateflag
CREATE TABLE trn_20_salesinvoice (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_20_salesinvoice_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_21_salesreturn (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_21_salesreturn_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_22_purchaseinvoice (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_22_purchaseinvoice_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_23_purchasereturn (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_23_purchasereturn_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_24_stocktransfer (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_24_stocktransfer_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_40_receipt (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_40_receipt_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_41_payment (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_41_payment_date (mdate)
) ENGINE=InnoDB;
CREATE TABLE trn_42_journal (
  mtno VARCHAR(20) NOT NULL PRIMARY KEY,
  mdate DATE NOT NULL,
  mcounter VARCHAR(2) NOT NULL DEFAULT '01',
  mpost VARCHAR(10) NOT NULL DEFAULT 'Open',
  mupdateflag VARCHAR(20) NOT NULL DEFAULT '01',
  KEY trn_42_journal_date (mdate)
) ENGINE=InnoDB;

INSERT INTO def_0034_defaults (listsno, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES
  (1, '0012', 'CompanyName', 'Text', 'Company Name', 'Talderex Trading LLC'),
  (2, '0012', 'Address', 'Text', 'Address', 'Office 12, Al Quoz, Dubai'),
  (3, '0012', 'Emirate', 'Options', 'Emirate', 'Dubai'),
  (4, '0012', 'Telephone', 'Text', 'Telephone', '+971 4 000 0000'),
  (5, '0012', 'DefaultPeriod', 'Period', 'Default Period', '01/01/2026 TO 31/12/2026'),
  (6, '0012', 'FinancialYear', 'Period', 'Financial Year', '01/01/2026 TO 31/12/2026'),
  (1, '0013', 'CashAccount', '04', 'Cash Account', '0401-000001'),
  (2, '0013', 'BankAccount', '04', 'Bank Account', '0401-000002'),
  (1, '0014', 'DefaultStore', '08', 'Default Store', '0801-000001'),
  (2, '0014', 'NegativeStock', 'Boolean', 'Negative Stock', 'DISABLE'),
  (3, '0014', 'DefaultProduct', '05', 'Default Product', '0501-000001'),
  (1, '0015', 'DefaultCustomer', '01', 'Default Customer', '0101-000001'),
  (2, '0015', 'PriceMode', 'Options', 'Price Mode', 'Retail'),
  (1, '0016', 'DefaultSupplier', '02', 'Default Supplier', '0201-000001'),
  (2, '0016', 'VatOnPurchase', 'Boolean', 'VAT On Purchase', 'ENABLE'),
  (1, '0034', 'AccountsBulkPostSP', 'Boolean', 'Accounts Bulk Post SP', 'DISABLE'),
  (2, '0034', 'InventoryBulkPostSP', 'Boolean', 'Inventory Bulk Post SP', 'DISABLE'),
  (3, '0034', 'TrialBalancePostSP', 'Boolean', 'Trial Balance Post SP', 'DISABLE'),
  (4, '0034', 'TextileBulkPostSP', 'Boolean', 'Textile Bulk Post SP', 'DISABLE'),
  (5, '0034', 'SerialBulkPostSP', 'Boolean', 'Serial Bulk Post SP', 'DISABLE'),
  (6, '0034', 'ServiceBulkPostSP', 'Boolean', 'Service Bulk Post SP', 'DISABLE'),
  (1, '0040', 'SessionTimeout', 'Text', 'Session Timeout (min)', '30'),
  (2, '0040', 'ShowLastUser', 'Boolean', 'Show Last User', 'DISABLE'),
  (1, '0041', 'PasswordPolicy', 'Options', 'Password Policy', 'Simple'),
  (2, '0041', 'LockAfterFailures', 'Text', 'Lock After Failures', '5'),
  (1, '3600', 'SalaryCycle', 'Options', 'Salary Cycle', 'Monthly'),
  (2, '3600', 'PayrollAccount', '04', 'Payroll Account', '0401-000003'),
  (1, '6800', 'BookingPeriod', 'Period', 'Booking Period', '01/01/2026 TO 31/12/2026'),
  (2, '6800', 'AllowOverbooking', 'Boolean', 'Allow Overbooking', 'DISABLE'),
  (1, '7000', 'ProductionStore', '08', 'Production Store', '0801-000002'),
  (2, '7000', 'AutoConsume', 'Boolean', 'Auto Consume', 'ENABLE'),
  (1, '7100', 'DeliveryDays', 'Text', 'Delivery Days', '7'),
  (2, '7100', 'MeasureUnit', 'Text', 'Measure Unit', 'MTR'),
  (1, 'J600', 'ServiceAccount', '04', 'Service Income Account', '0401-000004'),
  (2, 'J600', 'WarrantyDays', 'Text', 'Warranty Days', '90');
INSERT INTO mst_06_group (fldaccgroupid, fldaccgroupname, fldaccgroupnature) VALUES
  ('0601-000001', 'Current Assets', 'Assets'),
  ('0601-000002', 'Current Liabilities', 'Liabilities'),
  ('0601-000003', 'Income', 'Income'),
  ('0601-000004', 'Expenses', 'Expense');
INSERT INTO mst_01_customer (flddebtorid, flddebtorname, flddebtortel, flddebtormobile, flddebtorremark, flddebtorledgertype, flddebtorgroup) VALUES
  ('0101-000001', 'Al Noor Trading', '+971 4 111 1001', '+971 50 111 1001', 'Noor', 'Sub Ledger', '0601-000001'),
  ('0101-000002', 'Blue Sky Stores', '+971 4 111 1002', '+971 50 111 1002', 'Blue Sky', 'Sub Ledger', '0601-000001'),
  ('0101-000003', 'Cedar Supplies', '+971 6 111 1003', '+971 55 111 1003', 'Cedar', 'Sub Ledger', '0601-000001');
INSERT INTO mst_01_customer_feature (fldftrdebtorid, fldftrsalesmanid, fldftrcreditlimit, fldvatregno) VALUES
  ('0101-000001', '0301-000001', 50000, '100200300400003'),
  ('0101-000002', '0301-000002', 25000, '100200300500003'),
  ('0101-000003', '0301-000001', 10000, '');
INSERT INTO mst_02_supplier (fldcreditorid, fldcreditorname, fldcreditortel, fldcreditormobile, fldcreditorremark) VALUES
  ('0201-000001', 'Gulf Wholesale LLC', '+971 4 222 2001', '+971 50 222 2001', 'Gulf'),
  ('0201-000002', 'Desert Packaging', '+971 6 222 2002', '+971 55 222 2002', 'Packaging'),
  ('0201-000003', 'Harbour Imports', '+971 4 222 2003', '+971 52 222 2003', 'Harbour');
INSERT INTO mst_03_employees (fldemployeeid, fldemployeename, fldemployeetel, fldemployeemobile, fldemployeeremark) VALUES
  ('0301-000001', 'Samir Haddad', '+971 4 333 3001', '+971 50 333 3001', 'Sales'),
  ('0301-000002', 'Maria Santos', '+971 4 333 3002', '+971 50 333 3002', 'Sales'),
  ('0301-000003', 'Ravi Kumar', '+971 4 333 3003', '+971 55 333 3003', 'Stores');
INSERT INTO mst_04_accounts (fldaccountid, fldaccountname, fldaccounttype, fldaccountremark) VALUES
  ('0401-000001', 'Cash in Hand', 'Cash', 'Cash'),
  ('0401-000002', 'Emirates Bank Current', 'Bank', 'Bank'),
  ('0401-000003', 'Salaries Payable', 'Other', 'Salaries'),
  ('0401-000004', 'Service Income', 'Other', 'Service'),
  ('0401-000005', 'Sales', 'Other', 'Sales');
INSERT INTO mst_01_customer_balance (fldid, fldclbal) VALUES
  ('0101-000001', 1250.0),
  ('0101-000002', 830.5),
  ('0101-000003', 0.0);
INSERT INTO mst_02_supplier_balance (fldid, fldclbal) VALUES
  ('0201-000001', -2400.0),
  ('0201-000002', -310.0),
  ('0201-000003', 0.0);
INSERT INTO mst_03_employees_balance (fldid, fldclbal) VALUES
  ('0301-000001', 0.0),
  ('0301-000002', 150.0);
INSERT INTO mst_04_accounts_balance (fldid, fldclbal) VALUES
  ('0401-000001', 5400.0),
  ('0401-000002', 48250.75),
  ('0401-000003', -9000.0),
  ('0401-000004', -1200.0),
  ('0401-000005', -30500.0);
INSERT INTO mst_06_group_balance (fldid, fldclbal) VALUES
  ('0601-000001', 55734.25),
  ('0601-000002', -11710.0),
  ('0601-000003', -31700.0),
  ('0601-000004', 0.0);
INSERT INTO prd_05_product_balance (fldid, fldclbal) VALUES
  ('0501-000001', 120.0),
  ('0501-000002', 48.0),
  ('0501-000003', 300.0);
INSERT INTO prd_05_product (fldproductid, fldproductname) VALUES
  ('0501-000001', 'Mineral Water 500ml'),
  ('0501-000002', 'Olive Oil 1L'),
  ('0501-000003', 'Basmati Rice 5kg');
INSERT INTO prd_05_product_unit (fldunitcode, fldunitproductid, fldunitproductunit, fldunitrelation, fldunitcost, fldunitprice, fldunitdefault, fldunitdsno) VALUES
  ('UNT-0001', '0501-000001', 'PCS', 1, 0.5, 1.0, 'Y', 1),
  ('UNT-0002', '0501-000001', 'CTN', 24, 11.0, 22.0, 'N', 2),
  ('UNT-0003', '0501-000002', 'BTL', 1, 18.0, 27.5, 'Y', 1),
  ('UNT-0004', '0501-000002', 'CTN', 12, 205.0, 320.0, 'N', 2),
  ('UNT-0005', '0501-000003', 'BAG', 1, 32.0, 45.0, 'Y', 1);
INSERT INTO prd_05_product_feature (fldftrproductid, fldftrpacking, fldftrinputvat, fldftroutputvat) VALUES
  ('0501-000001', '24 x 500ml', 5, 5),
  ('0501-000002', '12 x 1L', 5, 5),
  ('0501-000003', '5kg bag', 5, 5);
INSERT INTO prd_05_product_partno (fldpartnoid, fldpartnoproductid) VALUES
  ('PN-WTR-500', '0501-000001'),
  ('PN-OIL-1000', '0501-000002'),
  ('PN-RCE-5000', '0501-000003');
INSERT INTO prd_05_product_barcode (fldbarcode, fldbcodeproductid, fldbcodeunit) VALUES
  ('6291000000011', '0501-000001', 'PCS'),
  ('6291000000028', '0501-000001', 'CTN'),
  ('6291000000035', '0501-000002', 'BTL'),
  ('6291000000042', '0501-000003', 'BAG');
INSERT INTO prd_08_stores (fldstoreid, fldstorename) VALUES
  ('0801-000001', 'Main Store'),
  ('0801-000002', 'Warehouse Jebel Ali');
INSERT INTO prd_08_stores_balance (fldstorid, fldprodid, fldclbal) VALUES
  ('0801-000001', '0501-000001', 80.0),
  ('0801-000002', '0501-000001', 40.0),
  ('0801-000001', '0501-000002', 30.0),
  ('0801-000002', '0501-000002', 18.0),
  ('0801-000001', '0501-000003', 100.0),
  ('0801-000002', '0501-000003', 200.0);
INSERT INTO prd_05_pendingjournal (cod, store, unit, qin, qout) VALUES
  ('0501-000001', '0801-000001', 'CTN', 2, 0),
  ('0501-000001', '0801-000001', 'PCS', 0, 10),
  ('0501-000002', '0801-000002', 'BTL', 0, 3),
  ('0501-000003', '0801-000001', 'BAG', 20, 0);
INSERT INTO trn_20_salesinvoice (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2001-000001', '2026-01-15', '01', 'Posted', '01'),
  ('2001-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_21_salesreturn (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2101-000001', '2026-01-15', '01', 'Posted', '01'),
  ('2101-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_22_purchaseinvoice (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2201-000001', '2026-01-15', '01', 'Posted', '01'),
  ('2201-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_23_purchasereturn (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2301-000001', '2026-01-15', '01', 'Posted', '01'),
  ('2301-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_24_stocktransfer (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2401-000001', '2026-01-15', '01', 'Posted', '01'),
  ('2401-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_40_receipt (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('4001-000001', '2026-01-15', '01', 'Posted', '01'),
  ('4001-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_41_payment (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('4101-000001', '2026-01-15', '01', 'Posted', '01'),
  ('4101-000002', '2026-02-10', '01', 'Open', '01');
INSERT INTO trn_42_journal (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('4201-000001', '2026-01-15', '01', 'Posted', '01'),
  ('4201-000002', '2026-02-10', '01', 'Open', '01');

-- posting (galreniaPosting.dll, menus 0030 0031 0035 6801 SR01 J001 6501): each journal row names the
-- transaction it belongs to (mtno, "" for none; its first two characters are the type: 68 booking,
-- SR serial, J0 service, the others general); posted rows are removed and a transaction with no
-- rows left is marked Posted in its trn table. Account movements not yet posted: ledger the master
-- code (01 customer, 02 supplier, 03 employee, 04 account), cod its id, dr and cr amounts.
CREATE TABLE mst_00_pendingjournal (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  mtno VARCHAR(20) NOT NULL DEFAULT '',
  ledger VARCHAR(2) NOT NULL,
  cod VARCHAR(20) NOT NULL,
  dr DECIMAL(18,2) NOT NULL DEFAULT 0,
  cr DECIMAL(18,2) NOT NULL DEFAULT 0,
  KEY pending_transaction (mtno)
) ENGINE=InnoDB;
INSERT INTO prd_05_pendingjournal (mtno, cod, store, unit, qin, qout) VALUES
  ('2001-000002', '0501-000002', '0801-000001', 'BTL', 0, 4),
  ('6801-000001', '0501-000003', '0801-000002', 'BAG', 0, 5),
  ('SR01-000001', '0501-000001', '0801-000002', 'CTN', 1, 0),
  ('SR01-000002', '0501-000002', '0801-000001', 'BTL', 2, 0);
INSERT INTO mst_00_pendingjournal (mtno, ledger, cod, dr, cr) VALUES
  ('2001-000002', '01', '0101-000001', 110, 0), ('2001-000002', '04', '0401-000005', 0, 110),
  ('4001-000002', '04', '0401-000001', 500, 0), ('4001-000002', '01', '0101-000002', 0, 500),
  ('4101-000002', '02', '0201-000001', 800, 0), ('4101-000002', '04', '0401-000002', 0, 800),
  ('4201-000002', '03', '0301-000002', 150, 0), ('4201-000002', '04', '0401-000003', 0, 150),
  ('6801-000001', '01', '0101-000003', 225, 0), ('6801-000001', '04', '0401-000005', 0, 225),
  ('J001-000001', '01', '0101-000002', 300, 0), ('J001-000001', '04', '0401-000004', 0, 300);

-- ================================================================ financial year database pre_2025
USE `pre_2025`;

-- defaults of the option editor (groups 0012..J600): fldid key, fldtype editor
-- (Text, Options, Boolean, Period, Date or a master code type), flddescription label
CREATE TABLE def_0034_defaults LIKE talderex_curr.def_0034_defaults;

CREATE TABLE mst_01_customer LIKE talderex_curr.mst_01_customer;
CREATE TABLE mst_01_customer_feature LIKE talderex_curr.mst_01_customer_feature;
CREATE TABLE mst_02_supplier LIKE talderex_curr.mst_02_supplier;
CREATE TABLE mst_03_employees LIKE talderex_curr.mst_03_employees;
CREATE TABLE mst_04_accounts LIKE talderex_curr.mst_04_accounts;
CREATE TABLE mst_06_group LIKE talderex_curr.mst_06_group;
CREATE TABLE mst_01_customer_balance LIKE talderex_curr.mst_01_customer_balance;
CREATE TABLE mst_02_supplier_balance LIKE talderex_curr.mst_02_supplier_balance;
CREATE TABLE mst_03_employees_balance LIKE talderex_curr.mst_03_employees_balance;
CREATE TABLE mst_04_accounts_balance LIKE talderex_curr.mst_04_accounts_balance;
CREATE TABLE mst_06_group_balance LIKE talderex_curr.mst_06_group_balance;
CREATE TABLE prd_05_product_balance LIKE talderex_curr.prd_05_product_balance;
CREATE TABLE prd_05_product LIKE talderex_curr.prd_05_product;
CREATE TABLE prd_05_product_unit LIKE talderex_curr.prd_05_product_unit;
CREATE TABLE prd_05_product_feature LIKE talderex_curr.prd_05_product_feature;
CREATE TABLE prd_05_product_partno LIKE talderex_curr.prd_05_product_partno;
CREATE TABLE prd_05_product_barcode LIKE talderex_curr.prd_05_product_barcode;
-- stock movements not yet posted: cod product id, store, unit, quantities in and out
CREATE TABLE prd_05_pendingjournal LIKE talderex_curr.prd_05_pendingjournal;
CREATE TABLE prd_08_stores LIKE talderex_curr.prd_08_stores;
CREATE TABLE prd_08_stores_balance LIKE talderex_curr.prd_08_stores_balance;
-- transactions (the types activateMethods.internalCheck counts for version TR): mtno the number
-- ("2001-000001": type, counter, number), mdate, mcounter, mpost, mupdateflag
CREATE TABLE trn_20_salesinvoice LIKE talderex_curr.trn_20_salesinvoice;
CREATE TABLE trn_21_salesreturn LIKE talderex_curr.trn_21_salesreturn;
CREATE TABLE trn_22_purchaseinvoice LIKE talderex_curr.trn_22_purchaseinvoice;
CREATE TABLE trn_23_purchasereturn LIKE talderex_curr.trn_23_purchasereturn;
CREATE TABLE trn_24_stocktransfer LIKE talderex_curr.trn_24_stocktransfer;
CREATE TABLE trn_40_receipt LIKE talderex_curr.trn_40_receipt;
CREATE TABLE trn_41_payment LIKE talderex_curr.trn_41_payment;
CREATE TABLE trn_42_journal LIKE talderex_curr.trn_42_journal;

INSERT INTO def_0034_defaults (listsno, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES
  (1, '0012', 'CompanyName', 'Text', 'Company Name', 'Talderex Trading LLC'),
  (2, '0012', 'Address', 'Text', 'Address', 'Office 12, Al Quoz, Dubai'),
  (3, '0012', 'Emirate', 'Options', 'Emirate', 'Dubai'),
  (4, '0012', 'Telephone', 'Text', 'Telephone', '+971 4 000 0000'),
  (5, '0012', 'DefaultPeriod', 'Period', 'Default Period', '01/01/2025 TO 31/12/2025'),
  (6, '0012', 'FinancialYear', 'Period', 'Financial Year', '01/01/2025 TO 31/12/2025'),
  (1, '0013', 'CashAccount', '04', 'Cash Account', '0401-000001'),
  (2, '0013', 'BankAccount', '04', 'Bank Account', '0401-000002'),
  (1, '0014', 'DefaultStore', '08', 'Default Store', '0801-000001'),
  (2, '0014', 'NegativeStock', 'Boolean', 'Negative Stock', 'DISABLE'),
  (3, '0014', 'DefaultProduct', '05', 'Default Product', '0501-000001'),
  (1, '0015', 'DefaultCustomer', '01', 'Default Customer', '0101-000001'),
  (2, '0015', 'PriceMode', 'Options', 'Price Mode', 'Retail'),
  (1, '0016', 'DefaultSupplier', '02', 'Default Supplier', '0201-000001'),
  (2, '0016', 'VatOnPurchase', 'Boolean', 'VAT On Purchase', 'ENABLE'),
  (1, '0034', 'AccountsBulkPostSP', 'Boolean', 'Accounts Bulk Post SP', 'DISABLE'),
  (2, '0034', 'InventoryBulkPostSP', 'Boolean', 'Inventory Bulk Post SP', 'DISABLE'),
  (3, '0034', 'TrialBalancePostSP', 'Boolean', 'Trial Balance Post SP', 'DISABLE'),
  (4, '0034', 'TextileBulkPostSP', 'Boolean', 'Textile Bulk Post SP', 'DISABLE'),
  (5, '0034', 'SerialBulkPostSP', 'Boolean', 'Serial Bulk Post SP', 'DISABLE'),
  (6, '0034', 'ServiceBulkPostSP', 'Boolean', 'Service Bulk Post SP', 'DISABLE'),
  (1, '0040', 'SessionTimeout', 'Text', 'Session Timeout (min)', '30'),
  (2, '0040', 'ShowLastUser', 'Boolean', 'Show Last User', 'DISABLE'),
  (1, '0041', 'PasswordPolicy', 'Options', 'Password Policy', 'Simple'),
  (2, '0041', 'LockAfterFailures', 'Text', 'Lock After Failures', '5'),
  (1, '3600', 'SalaryCycle', 'Options', 'Salary Cycle', 'Monthly'),
  (2, '3600', 'PayrollAccount', '04', 'Payroll Account', '0401-000003'),
  (1, '6800', 'BookingPeriod', 'Period', 'Booking Period', '01/01/2025 TO 31/12/2025'),
  (2, '6800', 'AllowOverbooking', 'Boolean', 'Allow Overbooking', 'DISABLE'),
  (1, '7000', 'ProductionStore', '08', 'Production Store', '0801-000002'),
  (2, '7000', 'AutoConsume', 'Boolean', 'Auto Consume', 'ENABLE'),
  (1, '7100', 'DeliveryDays', 'Text', 'Delivery Days', '7'),
  (2, '7100', 'MeasureUnit', 'Text', 'Measure Unit', 'MTR'),
  (1, 'J600', 'ServiceAccount', '04', 'Service Income Account', '0401-000004'),
  (2, 'J600', 'WarrantyDays', 'Text', 'Warranty Days', '90');
INSERT INTO mst_06_group SELECT * FROM talderex_curr.mst_06_group;
INSERT INTO mst_01_customer SELECT * FROM talderex_curr.mst_01_customer;
INSERT INTO mst_01_customer_feature SELECT * FROM talderex_curr.mst_01_customer_feature;
INSERT INTO mst_02_supplier SELECT * FROM talderex_curr.mst_02_supplier;
INSERT INTO mst_03_employees SELECT * FROM talderex_curr.mst_03_employees;
INSERT INTO mst_04_accounts SELECT * FROM talderex_curr.mst_04_accounts;
INSERT INTO mst_01_customer_balance (fldid, fldclbal) VALUES
  ('0101-000001', 1000.0),
  ('0101-000002', 664.4),
  ('0101-000003', 0.0);
INSERT INTO mst_02_supplier_balance (fldid, fldclbal) VALUES
  ('0201-000001', -1920.0),
  ('0201-000002', -248.0),
  ('0201-000003', 0.0);
INSERT INTO mst_03_employees_balance (fldid, fldclbal) VALUES
  ('0301-000001', 0.0),
  ('0301-000002', 120.0);
INSERT INTO mst_04_accounts_balance (fldid, fldclbal) VALUES
  ('0401-000001', 4320.0),
  ('0401-000002', 38600.6),
  ('0401-000003', -7200.0),
  ('0401-000004', -960.0),
  ('0401-000005', -24400.0);
INSERT INTO mst_06_group_balance (fldid, fldclbal) VALUES
  ('0601-000001', 44587.4),
  ('0601-000002', -9368.0),
  ('0601-000003', -25360.0),
  ('0601-000004', 0.0);
INSERT INTO prd_05_product_balance (fldid, fldclbal) VALUES
  ('0501-000001', 96.0),
  ('0501-000002', 38.4),
  ('0501-000003', 240.0);
INSERT INTO prd_05_product SELECT * FROM talderex_curr.prd_05_product;
INSERT INTO prd_05_product_unit SELECT * FROM talderex_curr.prd_05_product_unit;
INSERT INTO prd_05_product_feature SELECT * FROM talderex_curr.prd_05_product_feature;
INSERT INTO prd_05_product_partno SELECT * FROM talderex_curr.prd_05_product_partno;
INSERT INTO prd_05_product_barcode SELECT * FROM talderex_curr.prd_05_product_barcode;
INSERT INTO prd_08_stores SELECT * FROM talderex_curr.prd_08_stores;
INSERT INTO prd_08_stores_balance (fldstorid, fldprodid, fldclbal) VALUES
  ('0801-000001', '0501-000001', 64.0),
  ('0801-000002', '0501-000001', 32.0),
  ('0801-000001', '0501-000002', 24.0),
  ('0801-000002', '0501-000002', 14.4),
  ('0801-000001', '0501-000003', 80.0),
  ('0801-000002', '0501-000003', 160.0);
INSERT INTO prd_05_pendingjournal SELECT * FROM talderex_curr.prd_05_pendingjournal;
INSERT INTO trn_20_salesinvoice (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2001-000001', '2025-01-15', '01', 'Posted', '01'),
  ('2001-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_21_salesreturn (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2101-000001', '2025-01-15', '01', 'Posted', '01'),
  ('2101-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_22_purchaseinvoice (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2201-000001', '2025-01-15', '01', 'Posted', '01'),
  ('2201-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_23_purchasereturn (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2301-000001', '2025-01-15', '01', 'Posted', '01'),
  ('2301-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_24_stocktransfer (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('2401-000001', '2025-01-15', '01', 'Posted', '01'),
  ('2401-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_40_receipt (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('4001-000001', '2025-01-15', '01', 'Posted', '01'),
  ('4001-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_41_payment (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('4101-000001', '2025-01-15', '01', 'Posted', '01'),
  ('4101-000002', '2025-02-10', '01', 'Open', '01');
INSERT INTO trn_42_journal (mtno, mdate, mcounter, mpost, mupdateflag) VALUES
  ('4201-000001', '2025-01-15', '01', 'Posted', '01'),
  ('4201-000002', '2025-02-10', '01', 'Open', '01');

-- posting (galreniaPosting.dll, menus 0030 0031 0035 6801 SR01 J001 6501): each journal row names the
-- transaction it belongs to (mtno, "" for none; its first two characters are the type: 68 booking,
-- SR serial, J0 service, the others general); posted rows are removed and a transaction with no
-- rows left is marked Posted in its trn table. Account movements not yet posted: ledger the master
-- code (01 customer, 02 supplier, 03 employee, 04 account), cod its id, dr and cr amounts.
CREATE TABLE mst_00_pendingjournal LIKE talderex_curr.mst_00_pendingjournal;
INSERT INTO mst_00_pendingjournal SELECT * FROM talderex_curr.mst_00_pendingjournal;
