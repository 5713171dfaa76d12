-- The warehouse schema (MariaDB), in its plainest working form: the tables and columns that the SQL of 007, 004 and 009
-- reads and writes. Loaded by .ci/db.sh. Every statement can run again on a loaded database.
-- Flags that the SQL compares with -1 (IsDefault, Enabled) hold -1 for true. The Store* tables of the web store are
-- made by 009 itself.

CREATE TABLE IF NOT EXISTS `system` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Version` VARCHAR(50) NULL
);

CREATE TABLE IF NOT EXISTS `configuration` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Key` VARCHAR(50) NOT NULL,
  `Value` TEXT NULL,
  `UserID` INT NOT NULL DEFAULT -1,
  KEY `KeyUser` (`Key`, `UserID`)
);

CREATE TABLE IF NOT EXISTS `applicationlog` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Message` TEXT NULL,
  `UserID` INT NULL DEFAULT 0,
  `UserRealTime` DATETIME NULL
);

CREATE TABLE IF NOT EXISTS `registration` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Company` VARCHAR(255) NULL DEFAULT '',
  `MOL` VARCHAR(255) NULL DEFAULT '',
  `City` VARCHAR(255) NULL DEFAULT '',
  `Address` VARCHAR(255) NULL DEFAULT '',
  `Phone` VARCHAR(255) NULL DEFAULT '',
  `Fax` VARCHAR(255) NULL DEFAULT '',
  `Email` VARCHAR(255) NULL DEFAULT '',
  `Bulstat` VARCHAR(255) NULL DEFAULT '',
  `TaxNo` VARCHAR(255) NULL DEFAULT '',
  `BankName` VARCHAR(255) NULL DEFAULT '',
  `BankCode` VARCHAR(255) NULL DEFAULT '',
  `BankAcct` VARCHAR(255) NULL DEFAULT '',
  `BankVATAcct` VARCHAR(255) NULL DEFAULT '',
  `Note1` VARCHAR(255) NULL DEFAULT '',
  `Note2` VARCHAR(255) NULL DEFAULT '',
  `IsDefault` INT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS `users` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT '',
  `Name2` VARCHAR(255) NULL DEFAULT '',
  `Password` VARCHAR(255) NULL DEFAULT '',
  `UserLevel` INT NULL DEFAULT 0,
  `GroupID` INT NULL DEFAULT -1,
  `IsVeryUsed` INT NULL DEFAULT 0,
  `Deleted` INT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS `usersgroups` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS `objects` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT '',
  `Name2` VARCHAR(255) NULL DEFAULT '',
  `PriceGroup` INT NULL DEFAULT 0,
  `GroupID` INT NULL DEFAULT -1,
  `IsVeryUsed` INT NULL DEFAULT 0,
  `Deleted` INT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS `objectsgroups` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS `partners` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Company` VARCHAR(255) NULL DEFAULT '',
  `Company2` VARCHAR(255) NULL DEFAULT '',
  `MOL` VARCHAR(255) NULL DEFAULT '',
  `MOL2` VARCHAR(255) NULL DEFAULT '',
  `City` VARCHAR(255) NULL DEFAULT '',
  `City2` VARCHAR(255) NULL DEFAULT '',
  `Address` VARCHAR(255) NULL DEFAULT '',
  `Address2` VARCHAR(255) NULL DEFAULT '',
  `Phone` VARCHAR(255) NULL DEFAULT '',
  `Phone2` VARCHAR(255) NULL DEFAULT '',
  `Fax` VARCHAR(255) NULL DEFAULT '',
  `eMail` VARCHAR(255) NULL DEFAULT '',
  `TaxNo` VARCHAR(255) NULL DEFAULT '',
  `Bulstat` VARCHAR(255) NULL DEFAULT '',
  `BankName` VARCHAR(255) NULL DEFAULT '',
  `BankCode` VARCHAR(255) NULL DEFAULT '',
  `BankAcct` VARCHAR(255) NULL DEFAULT '',
  `BankVATName` VARCHAR(255) NULL DEFAULT '',
  `BankVATCode` VARCHAR(255) NULL DEFAULT '',
  `BankVATAcct` VARCHAR(255) NULL DEFAULT '',
  `PriceGroup` INT NULL DEFAULT 0,
  `Discount` DOUBLE NULL DEFAULT 0,
  `Type` INT NULL DEFAULT 0,
  `IsVeryUsed` INT NULL DEFAULT 0,
  `UserID` INT NULL DEFAULT 0,
  `UserRealTime` DATETIME NULL,
  `GroupID` INT NULL DEFAULT -1,
  `Deleted` INT NULL DEFAULT 0,
  `CardNumber` VARCHAR(255) NULL DEFAULT '',
  `Note1` VARCHAR(255) NULL DEFAULT '',
  `Note2` VARCHAR(255) NULL DEFAULT '',
  `PaymentDays` INT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS `partnersgroups` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS `vatgroups` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT '',
  `VATValue` DOUBLE NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS `currencies` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Currency` VARCHAR(50) NULL DEFAULT '',
  `Description` VARCHAR(255) NULL DEFAULT '',
  `ExchangeRate` DOUBLE NULL DEFAULT 1,
  `Deleted` INT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS `goods` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT '',
  `Name2` VARCHAR(255) NULL DEFAULT '',
  `Barcode1` VARCHAR(255) NULL DEFAULT '',
  `Barcode2` VARCHAR(255) NULL DEFAULT '',
  `Barcode3` VARCHAR(255) NULL DEFAULT '',
  `Catalog1` VARCHAR(255) NULL DEFAULT '',
  `Catalog2` VARCHAR(255) NULL DEFAULT '',
  `Catalog3` VARCHAR(255) NULL DEFAULT '',
  `Measure1` VARCHAR(50) NULL DEFAULT '',
  `Measure2` VARCHAR(50) NULL DEFAULT '',
  `Ratio` DOUBLE NULL DEFAULT 1,
  `PriceIn` DOUBLE NULL DEFAULT 0,
  `PriceOut1` DOUBLE NULL DEFAULT 0,
  `PriceOut2` DOUBLE NULL DEFAULT 0,
  `PriceOut3` DOUBLE NULL DEFAULT 0,
  `PriceOut4` DOUBLE NULL DEFAULT 0,
  `PriceOut5` DOUBLE NULL DEFAULT 0,
  `PriceOut6` DOUBLE NULL DEFAULT 0,
  `PriceOut7` DOUBLE NULL DEFAULT 0,
  `PriceOut8` DOUBLE NULL DEFAULT 0,
  `PriceOut9` DOUBLE NULL DEFAULT 0,
  `PriceOut10` DOUBLE NULL DEFAULT 0,
  `MinQtty` DOUBLE NULL DEFAULT 0,
  `NormalQtty` DOUBLE NULL DEFAULT 0,
  `Description` TEXT NULL,
  `Type` INT NULL DEFAULT 0,
  `IsRecipe` INT NULL DEFAULT 0,
  `TaxGroup` INT NULL DEFAULT 1,
  `IsVeryUsed` INT NULL DEFAULT 0,
  `GroupID` INT NULL DEFAULT -1,
  `Deleted` INT NULL DEFAULT 0,
  KEY `Code` (`Code`),
  KEY `Barcode1` (`Barcode1`)
);

CREATE TABLE IF NOT EXISTS `goodsgroups` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Code` VARCHAR(255) NULL DEFAULT '',
  `Name` VARCHAR(255) NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS `lots` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `SerialNo` VARCHAR(255) NULL DEFAULT '',
  `EndDate` DATETIME NULL,
  `ProductionDate` DATETIME NULL,
  `Location` VARCHAR(255) NULL DEFAULT ''
);

-- The quantity of each good in each object, by lot.
CREATE TABLE IF NOT EXISTS `store` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ObjectID` INT NOT NULL DEFAULT 0,
  `GoodID` INT NOT NULL DEFAULT 0,
  `Qtty` DOUBLE NULL DEFAULT 0,
  `Price` DOUBLE NULL DEFAULT 0,
  `Lot` VARCHAR(255) NULL DEFAULT ' ',
  `LotID` INT NULL DEFAULT 1,
  `LotOrder` INT NULL DEFAULT 0,
  KEY `GoodObject` (`GoodID`, `ObjectID`)
);

-- The rows of every document; a document is OperType and Acct.
CREATE TABLE IF NOT EXISTS `operations` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `OperType` INT NOT NULL DEFAULT 0,
  `Acct` INT NOT NULL DEFAULT 0,
  `GoodID` INT NULL DEFAULT 0,
  `PartnerID` INT NULL DEFAULT 0,
  `ObjectID` INT NULL DEFAULT 0,
  `OperatorID` INT NULL DEFAULT 0,
  `Qtty` DOUBLE NULL DEFAULT 0,
  `Sign` INT NULL DEFAULT 0,
  `PriceIn` DOUBLE NULL DEFAULT 0,
  `PriceOut` DOUBLE NULL DEFAULT 0,
  `VATIn` DOUBLE NULL DEFAULT 0,
  `VATOut` DOUBLE NULL DEFAULT 0,
  `Discount` DOUBLE NULL DEFAULT 0,
  `CurrencyID` INT NULL DEFAULT 1,
  `CurrencyRate` DOUBLE NULL DEFAULT 1,
  `Date` DATETIME NULL,
  `Lot` VARCHAR(255) NULL DEFAULT ' ',
  `LotID` INT NULL DEFAULT 1,
  `Note` VARCHAR(255) NULL DEFAULT '',
  `SrcDocID` INT NULL DEFAULT 0,
  `UserID` INT NULL DEFAULT 0,
  `UserRealTime` DATETIME NULL,
  KEY `Document` (`OperType`, `Acct`),
  KEY `GoodID` (`GoodID`),
  KEY `PartnerID` (`PartnerID`)
);

-- Invoices and other tax documents issued for a document.
CREATE TABLE IF NOT EXISTS `documents` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Acct` INT NOT NULL DEFAULT 0,
  `OperType` INT NOT NULL DEFAULT 0,
  `InvoiceNumber` VARCHAR(255) NULL DEFAULT '',
  `InvoiceDate` DATETIME NULL,
  `DocumentType` INT NULL DEFAULT 0,
  `ExternalInvoiceNumber` VARCHAR(255) NULL DEFAULT '',
  `ExternalInvoiceDate` DATETIME NULL,
  `PaymentType` INT NULL DEFAULT 0,
  `Recipient` VARCHAR(255) NULL DEFAULT '',
  `EGN` VARCHAR(255) NULL DEFAULT '',
  `Provider` VARCHAR(255) NULL DEFAULT '',
  `TaxDate` DATETIME NULL,
  `Reason` VARCHAR(255) NULL DEFAULT '',
  `Description` VARCHAR(255) NULL DEFAULT '',
  `Place` VARCHAR(255) NULL DEFAULT '',
  KEY `Document` (`OperType`, `Acct`),
  KEY `InvoiceNumber` (`InvoiceNumber`)
);

-- Debts (Mode -1) and payments (Mode 1) of the documents.
CREATE TABLE IF NOT EXISTS `payments` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Acct` INT NOT NULL DEFAULT 0,
  `OperType` INT NOT NULL DEFAULT 0,
  `PartnerID` INT NULL DEFAULT 0,
  `Qtty` DOUBLE NULL DEFAULT 0,
  `Mode` INT NULL DEFAULT 0,
  `Sign` INT NULL DEFAULT 0,
  `Date` DATETIME NULL,
  `UserID` INT NULL DEFAULT 0,
  `ObjectID` INT NULL DEFAULT 0,
  `Type` INT NULL DEFAULT 1,
  `TransactionNumber` VARCHAR(255) NULL DEFAULT '',
  `EndDate` DATETIME NULL,
  `UserRealTime` DATETIME NULL,
  KEY `Document` (`OperType`, `Acct`),
  KEY `PartnerID` (`PartnerID`)
);

CREATE TABLE IF NOT EXISTS `paymenttypes` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Name` VARCHAR(255) NULL DEFAULT '',
  `PaymentMethod` INT NULL DEFAULT 0
);

-- Document numbers taken by a session: the key refuses a number twice.
CREATE TABLE IF NOT EXISTS `nextacct` (
  `NextAcct` VARCHAR(255) NOT NULL PRIMARY KEY
);

CREATE TABLE IF NOT EXISTS `ecrreceipts` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `OperType` INT NULL DEFAULT 0,
  `Acct` INT NULL DEFAULT 0,
  `ReceiptID` INT NULL DEFAULT 0,
  `ReceiptDate` DATETIME NULL,
  `ReceiptType` INT NULL DEFAULT 0,
  `ECRID` VARCHAR(255) NULL DEFAULT '',
  `Description` VARCHAR(255) NULL DEFAULT '',
  `Total` DOUBLE NULL DEFAULT 0,
  `UserID` INT NULL DEFAULT 0,
  `UserRealTime` DATETIME NULL,
  KEY `Document` (`OperType`, `Acct`)
);

CREATE TABLE IF NOT EXISTS `cashbook` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Date` DATETIME NULL,
  `Desc` VARCHAR(255) NULL DEFAULT '',
  `OperType` INT NULL DEFAULT 0,
  `Sign` INT NULL DEFAULT 0,
  `Profit` DOUBLE NULL DEFAULT 0,
  `ObjectID` INT NULL DEFAULT 0,
  `UserID` INT NULL DEFAULT 0,
  `UserRealTime` DATETIME NULL
);

CREATE TABLE IF NOT EXISTS `transformations` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `RootOperType` INT NULL DEFAULT 0,
  `RootAcct` INT NULL DEFAULT 0,
  `FromOperType` INT NULL DEFAULT 0,
  `FromAcct` INT NULL DEFAULT 0,
  `ToOperType` INT NULL DEFAULT 0,
  `ToAcct` INT NULL DEFAULT 0,
  `UserID` INT NULL DEFAULT 0,
  `UserRealTime` DATETIME NULL,
  KEY `FromDocument` (`FromOperType`, `FromAcct`),
  KEY `ToDocument` (`ToOperType`, `ToAcct`)
);

CREATE TABLE IF NOT EXISTS `pricerules` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Name` VARCHAR(255) NULL DEFAULT '',
  `Formula` TEXT NULL,
  `Enabled` INT NULL DEFAULT 0,
  `Priority` INT NULL DEFAULT 0
);

-- The names of the operation types, one column per language (Configuration.CultureAbbreviation).
CREATE TABLE IF NOT EXISTS `operationtype` (
  `ID` INT NOT NULL PRIMARY KEY,
  `BG` VARCHAR(255) NULL DEFAULT '',
  `EN` VARCHAR(255) NULL DEFAULT '',
  `RU` VARCHAR(255) NULL DEFAULT '',
  `RO` VARCHAR(255) NULL DEFAULT '',
  `EL` VARCHAR(255) NULL DEFAULT '',
  `DE` VARCHAR(255) NULL DEFAULT '',
  `CS` VARCHAR(255) NULL DEFAULT ''
);

-- What the program needs to start: one system row (the Configuration row of the print data is made per system
-- row), the default company registration (IsDefault -1), the first user, object, partner, currency, VAT group and
-- goods group (the SQL names ID 1 as the default), and the names of the operation types.
INSERT IGNORE INTO `system` (`ID`, `Version`) VALUES (1, NULL);
INSERT IGNORE INTO `registration` (`ID`, `Code`, `Company`, `IsDefault`) VALUES (1, '1', 'Company', -1);
INSERT IGNORE INTO `users` (`ID`, `Code`, `Name`, `Name2`, `Password`, `UserLevel`) VALUES (1, '1', 'Administrator', 'Administrator', '', 2);
INSERT IGNORE INTO `usersgroups` (`ID`, `Code`, `Name`) VALUES (1, '-1', 'Users');
INSERT IGNORE INTO `objects` (`ID`, `Code`, `Name`, `Name2`) VALUES (1, '1', 'Object', 'Object');
INSERT IGNORE INTO `objectsgroups` (`ID`, `Code`, `Name`) VALUES (1, '-1', 'Objects');
INSERT IGNORE INTO `partners` (`ID`, `Code`, `Company`, `Company2`) VALUES (1, '1', 'Partner', 'Partner');
INSERT IGNORE INTO `partnersgroups` (`ID`, `Code`, `Name`) VALUES (1, '-1', 'Partners');
INSERT IGNORE INTO `goodsgroups` (`ID`, `Code`, `Name`) VALUES (1, '-1', 'Goods');
INSERT IGNORE INTO `currencies` (`ID`, `Currency`, `Description`, `ExchangeRate`) VALUES (1, 'BGN', 'BGN', 1);
INSERT IGNORE INTO `vatgroups` (`ID`, `Code`, `Name`, `VATValue`) VALUES (1, '1', 'VAT 20%', 20);
INSERT IGNORE INTO `lots` (`ID`, `SerialNo`, `Location`) VALUES (1, '', '');
INSERT IGNORE INTO `operationtype` (`ID`, `BG`, `EN`, `RU`, `RO`, `EL`, `DE`, `CS`) VALUES
  (1, 'Delivery', 'Delivery', 'Delivery', 'Delivery', 'Delivery', 'Delivery', 'Delivery'),
  (2, 'Sale', 'Sale', 'Sale', 'Sale', 'Sale', 'Sale', 'Sale'),
  (3, 'Waste', 'Waste', 'Waste', 'Waste', 'Waste', 'Waste', 'Waste'),
  (4, 'Revision', 'Revision', 'Revision', 'Revision', 'Revision', 'Revision', 'Revision'),
  (6, 'Production', 'Production', 'Production', 'Production', 'Production', 'Production', 'Production'),
  (7, 'Transfer', 'Transfer', 'Transfer', 'Transfer', 'Transfer', 'Transfer', 'Transfer'),
  (11, 'Write-off', 'Write-off', 'Write-off', 'Write-off', 'Write-off', 'Write-off', 'Write-off'),
  (12, 'Request', 'Request', 'Request', 'Request', 'Request', 'Request', 'Request'),
  (13, 'Offer', 'Offer', 'Offer', 'Offer', 'Offer', 'Offer', 'Offer'),
  (14, 'Proforma invoice', 'Proforma invoice', 'Proforma invoice', 'Proforma invoice', 'Proforma invoice', 'Proforma invoice', 'Proforma invoice'),
  (15, 'Consignment', 'Consignment', 'Consignment', 'Consignment', 'Consignment', 'Consignment', 'Consignment'),
  (16, 'Consignment sale', 'Consignment sale', 'Consignment sale', 'Consignment sale', 'Consignment sale', 'Consignment sale', 'Consignment sale'),
  (19, 'Order', 'Order', 'Order', 'Order', 'Order', 'Order', 'Order'),
  (25, 'Complex production', 'Complex production', 'Complex production', 'Complex production', 'Complex production', 'Complex production', 'Complex production'),
  (26, 'Debit note', 'Debit note', 'Debit note', 'Debit note', 'Debit note', 'Debit note', 'Debit note'),
  (27, 'Credit note', 'Credit note', 'Credit note', 'Credit note', 'Credit note', 'Credit note', 'Credit note'),
  (34, 'Refund', 'Refund', 'Refund', 'Refund', 'Refund', 'Refund', 'Refund'),
  (37, 'Received debit note', 'Received debit note', 'Received debit note', 'Received debit note', 'Received debit note', 'Received debit note', 'Received debit note'),
  (38, 'Received credit note', 'Received credit note', 'Received credit note', 'Received credit note', 'Received credit note', 'Received credit note', 'Received credit note'),
  (41, 'Consignment received', 'Consignment received', 'Consignment received', 'Consignment received', 'Consignment received', 'Consignment received', 'Consignment received'),
  (42, 'Consignment received sale', 'Consignment received sale', 'Consignment received sale', 'Consignment received sale', 'Consignment received sale', 'Consignment received sale', 'Consignment received sale');

-- ---------------------------------------------------------------------------------------------------
-- Users' rights (Telbebex.Security.UserSecurity.Security.GetControlSetting). One row per user and
-- command or control name ("mnuOperSales", "mnuEditPaysbtnPay", ...) that the user may not use;
-- State holds the PermisionType (1 = Disabled). A name without a row is available to the user.
-- ---------------------------------------------------------------------------------------------------
CREATE TABLE IF NOT EXISTS `userssecurity` (
  `UserID` INT NOT NULL,
  `ControlName` VARCHAR(255) NOT NULL,
  `State` INT NOT NULL DEFAULT 1,
  PRIMARY KEY (`UserID`, `ControlName`)
);

-- ---------------------------------------------------------------------------------------------------------------------
-- 009_DomainModel (the web store). Its install page (Default.aspx) makes the Store* tables itself, but first checks that
-- the warehouse database is the version that its Web.config names (appSettings dbVersion, "1"): the version of this
-- schema is set here when none is set yet.
-- ---------------------------------------------------------------------------------------------------------------------
UPDATE `system` SET `Version` = '1' WHERE `ID` = 1 AND `Version` IS NULL;

-- ---------------------------------------------------------------------------------------------------------------------
-- Telbebex.Nomenclatures (added by the Nomenclatures part): the tables its classes write that the SQL of the callers
-- does not name.
-- revaluationdates: when the sale price of a good was set (Nomenclatures.Revaluation.SaveRevaluationDate), by hand
-- or import (PriceOut, Acct, ObjectID 0) or by a delivery (its price, number and object).
-- egaisexcises: the markings (GS1 DataMatrix codes) of labelled goods that documents moved
-- (Nomenclatures.ExciseLabeling.SaveDatamatrixIntoEgaisExcisesTable).
-- ---------------------------------------------------------------------------------------------------------------------
CREATE TABLE IF NOT EXISTS `revaluationdates` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `GoodID` INT NOT NULL DEFAULT 0,
  `PriceOut` DOUBLE NULL DEFAULT 0,
  `Acct` INT NULL DEFAULT 0,
  `ObjectID` INT NULL DEFAULT 0,
  `Date` DATETIME NULL,
  `UserID` INT NULL DEFAULT 0,
  KEY `GoodID` (`GoodID`)
);

CREATE TABLE IF NOT EXISTS `egaisexcises` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `GoodID` INT NOT NULL DEFAULT 0,
  `ObjectID` INT NULL DEFAULT 0,
  `Excise` VARCHAR(255) NULL DEFAULT '',
  `GTIN` VARCHAR(50) NULL DEFAULT '',
  `Serial` VARCHAR(100) NULL DEFAULT '',
  `ItemType` INT NULL DEFAULT 0,
  `OperType` INT NULL DEFAULT 0,
  `Date` DATETIME NULL,
  KEY `Excise` (`Excise`)
);

-- ---------------------------------------------------------------------------------------------------------------------
-- Payments (007 PaymentsForm, PaymentsImportForm, the cash book): the payment types a new warehouse starts with
-- (paymenttypes.PaymentMethod holds TPaymentType + 1). The payments of a document are read only under a type of this
-- list; a bank import books its payments under type 2.
-- ---------------------------------------------------------------------------------------------------------------------
INSERT IGNORE INTO `paymenttypes` (`ID`, `Name`, `PaymentMethod`) VALUES (1, 'Cash', 1), (2, 'Bank', 2), (3, 'Card', 3), (4, 'Voucher', 4), (5, 'Electronic points', 5);

-- ---------------------------------------------------------------------------------------------------------------------
-- Exchange (007 exports to accounting): the 1C export writes each user with the number of the user's card.
-- ---------------------------------------------------------------------------------------------------------------------
ALTER TABLE `users` ADD COLUMN IF NOT EXISTS `CardNumber` VARCHAR(255) NULL DEFAULT '';
