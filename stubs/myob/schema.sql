-- Stand-in for MYOB's ODBC data: the MYOB tables and columns the program reads or writes (see
-- notes/myob-odbc.md), and AFTER INSERT triggers that import Import_* rows the way MYOB's ODBC import
-- does. Loaded by stubs/myob/start into each data file's database with NO_BACKSLASH_ESCAPES in force.
CREATE SEQUENCE card_seq START WITH 1;             -- one CardRecordID space for all card types, as in MYOB
CREATE TABLE DataFileInformation (CompanyName VARCHAR(255) NOT NULL DEFAULT '') ENGINE=InnoDB;
CREATE TABLE Customers (
  CardRecordID INT NOT NULL DEFAULT (NEXT VALUE FOR card_seq) PRIMARY KEY,
  CardIdentification VARCHAR(255) NOT NULL DEFAULT '*None',
  Name VARCHAR(255) NOT NULL DEFAULT '', LastName VARCHAR(255) NOT NULL DEFAULT '', FirstName VARCHAR(255) NOT NULL DEFAULT '',
  IsIndividual CHAR(1) NOT NULL DEFAULT 'N', IsInactive CHAR(1) NOT NULL DEFAULT 'N',
  ABN VARCHAR(255) NOT NULL DEFAULT '', CreditLimit DOUBLE NOT NULL DEFAULT 0,
  KEY (CardIdentification)) ENGINE=InnoDB;
CREATE TABLE Suppliers (
  CardRecordID INT NOT NULL DEFAULT (NEXT VALUE FOR card_seq) PRIMARY KEY,
  CardIdentification VARCHAR(255) NOT NULL DEFAULT '*None',
  Name VARCHAR(255) NOT NULL DEFAULT '', LastName VARCHAR(255) NOT NULL DEFAULT '', FirstName VARCHAR(255) NOT NULL DEFAULT '',
  IsIndividual CHAR(1) NOT NULL DEFAULT 'N', IsInactive CHAR(1) NOT NULL DEFAULT 'N', ABN VARCHAR(255) NOT NULL DEFAULT '',
  BSBCode VARCHAR(255) NOT NULL DEFAULT '', BankAccountNumber VARCHAR(255) NOT NULL DEFAULT '', BankAccountName VARCHAR(255) NOT NULL DEFAULT '',
  KEY (CardIdentification)) ENGINE=InnoDB;
CREATE TABLE Employees (
  CardRecordID INT NOT NULL DEFAULT (NEXT VALUE FOR card_seq) PRIMARY KEY,
  CardIdentification VARCHAR(255) NOT NULL DEFAULT '*None',
  Name VARCHAR(255) NOT NULL DEFAULT '', LastName VARCHAR(255) NOT NULL DEFAULT '', FirstName VARCHAR(255) NOT NULL DEFAULT '',
  IsIndividual CHAR(1) NOT NULL DEFAULT 'Y', IsInactive CHAR(1) NOT NULL DEFAULT 'N',
  BSBCode VARCHAR(255) NOT NULL DEFAULT '', BankAccountNumber VARCHAR(255) NOT NULL DEFAULT '', BankAccountName VARCHAR(255) NOT NULL DEFAULT '',
  TaxFileNumber VARCHAR(255) NOT NULL DEFAULT '', StartDate DATE NULL, DateOfBirth DATE NULL,
  KEY (CardIdentification)) ENGINE=InnoDB;
CREATE TABLE Address (                                -- rows for Location 1 and 2 per card
  CardRecordID INT NOT NULL, Location INT NOT NULL,
  StreetLine1 VARCHAR(255) NOT NULL DEFAULT '', StreetLine2 VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine3 VARCHAR(255) NOT NULL DEFAULT '', StreetLine4 VARCHAR(255) NOT NULL DEFAULT '',
  City VARCHAR(255) NOT NULL DEFAULT '', State VARCHAR(255) NOT NULL DEFAULT '', Postcode VARCHAR(255) NOT NULL DEFAULT '',
  Country VARCHAR(255) NOT NULL DEFAULT '', Phone1 VARCHAR(255) NOT NULL DEFAULT '', Phone2 VARCHAR(255) NOT NULL DEFAULT '',
  Phone3 VARCHAR(255) NOT NULL DEFAULT '', Fax VARCHAR(255) NOT NULL DEFAULT '', Email VARCHAR(255) NOT NULL DEFAULT '',
  WWW VARCHAR(255) NOT NULL DEFAULT '', PRIMARY KEY (CardRecordID, Location)) ENGINE=InnoDB;
CREATE TABLE Sales (SaleID INT AUTO_INCREMENT PRIMARY KEY /*helper*/, InvoiceNumber VARCHAR(255) NOT NULL,
  CardRecordID INT NULL /*helper*/, UNIQUE KEY (InvoiceNumber)) ENGINE=InnoDB;
CREATE TABLE SalesInvoices LIKE Sales;                                        -- 2011 (newGen) driver only
CREATE TABLE CustomerPayments (CustomerPaymentID INT AUTO_INCREMENT PRIMARY KEY /*helper*/,
  CustomerPaymentNumber VARCHAR(255) NOT NULL, UNIQUE KEY (CustomerPaymentNumber)) ENGINE=InnoDB;
CREATE TABLE Purchases (PurchaseID INT AUTO_INCREMENT PRIMARY KEY /*helper*/, PurchaseNumber VARCHAR(255) NOT NULL DEFAULT '' /*helper*/,
  SupplierInvoiceNumber VARCHAR(255) NOT NULL DEFAULT '', CardRecordID INT NULL, TotalLines DOUBLE NOT NULL DEFAULT 0,
  KEY (SupplierInvoiceNumber)) ENGINE=InnoDB;
CREATE TABLE PurchaseBills LIKE Purchases;                                    -- 2011 (newGen) driver only
CREATE TABLE GeneralJournals (GeneralJournalID INT AUTO_INCREMENT PRIMARY KEY, GeneralJournalNumber VARCHAR(255) NOT NULL,
  Memo VARCHAR(255) NOT NULL DEFAULT '', KEY (GeneralJournalNumber)) ENGINE=InnoDB;
CREATE TABLE GeneralJournalLines (GeneralJournalLineID INT AUTO_INCREMENT PRIMARY KEY /*helper*/, GeneralJournalID INT NOT NULL,
  AccountNumber VARCHAR(255) NOT NULL DEFAULT '' /*helper*/, TaxExclusiveAmount DOUBLE NOT NULL DEFAULT 0, KEY (GeneralJournalID)) ENGINE=InnoDB;
CREATE TABLE CostCentres (CostCentreIdentification VARCHAR(255) NOT NULL PRIMARY KEY) ENGINE=InnoDB;
CREATE TABLE Jobs (JobNumber VARCHAR(255) NOT NULL PRIMARY KEY, JobName VARCHAR(255) NOT NULL DEFAULT '' /*helper*/) ENGINE=InnoDB;
-- the import checks look these up (only the triggers read them)
CREATE TABLE Accounts (AccountNumber VARCHAR(255) NOT NULL PRIMARY KEY, AccountName VARCHAR(255) NOT NULL DEFAULT '') ENGINE=InnoDB;
CREATE TABLE TaxCodes (TaxCode VARCHAR(255) NOT NULL PRIMARY KEY, TaxCodeDescription VARCHAR(255) NOT NULL DEFAULT '') ENGINE=InnoDB;
CREATE TABLE ImportErrors (ImportErrorID INT NOT NULL PRIMARY KEY, Description VARCHAR(255) NOT NULL DEFAULT '') ENGINE=InnoDB;
CREATE TABLE ImportWarnings (ImportWarningID INT NOT NULL PRIMARY KEY, Description VARCHAR(255) NOT NULL DEFAULT '') ENGINE=InnoDB;
CREATE TABLE InternalODBCErrors (NativeErrorNumber INT NOT NULL PRIMARY KEY, Description VARCHAR(255) NOT NULL DEFAULT '') ENGINE=InnoDB;
-- write-only import tables: every column TEXT NULL (values arrive as '...' strings, '' for blanks, dates dd-MM-yyyy)
CREATE TABLE Import_Customer_Cards (RecordID TEXT, CardRecordID TEXT, CardID TEXT, CoLastName TEXT, FirstName TEXT,
  Address1AddressLine1 TEXT, Address1AddressLine2 TEXT, Address1AddressLine3 TEXT, Address1AddressLine4 TEXT,
  Address1City TEXT, Address1State TEXT, Address1PostCode TEXT, Address1Country TEXT, Address1Phone1 TEXT, Address1Phone2 TEXT,
  Address1Phone3 TEXT, Address1Fax TEXT, Address1Email TEXT, Address1Website TEXT, Address2AddressLine1 TEXT, Address2AddressLine2 TEXT,
  Address2AddressLine3 TEXT, Address2AddressLine4 TEXT, Address2City TEXT, Address2State TEXT, Address2PostCode TEXT,
  Notes TEXT, ABN TEXT, TaxIDNumber TEXT, PaymentIsDue TEXT, BalanceDueDays TEXT, CurrencyCode TEXT, CreditLimit TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Supplier_Cards (RecordID TEXT, CardRecordID TEXT, CardID TEXT, CoLastName TEXT, FirstName TEXT,
  Address1AddressLine1 TEXT, Address1AddressLine2 TEXT, Address1AddressLine3 TEXT, Address1AddressLine4 TEXT,
  Address1City TEXT, Address1State TEXT, Address1PostCode TEXT, Address1Country TEXT, Address1Phone1 TEXT, Address1Fax TEXT,
  Address1Email TEXT, Address1Website TEXT, Address2AddressLine1 TEXT, Address2AddressLine2 TEXT, Address2AddressLine3 TEXT,
  Address2AddressLine4 TEXT, Address2City TEXT, Address2State TEXT, Address2PostCode TEXT, Notes TEXT, ABN TEXT, TaxIDNumber TEXT,
  PaymentIsDue TEXT, BalanceDueDays TEXT, AccountNumber TEXT, AccountName TEXT, BSB TEXT, BankAndBranch TEXT, TaxCode TEXT,
  PurchaseDelivery TEXT, CurrencyCode TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Employee_Cards (RecordID TEXT, CardRecordID TEXT, CardID TEXT, CoLastName TEXT, FirstName TEXT,
  Address1AddressLine1 TEXT, Address1AddressLine2 TEXT, Address1AddressLine3 TEXT, Address1AddressLine4 TEXT, Address1City TEXT,
  Address1State TEXT, Address1PostCode TEXT, Address1Country TEXT, Address1Phone1 TEXT, Address1Fax TEXT, Address1Email TEXT,
  PayStubEmail TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Jobs (JobNumber TEXT, JobName TEXT, Header TEXT, LinkedCustomer TEXT, Description TEXT, Contact TEXT,
  StartDate TEXT, PercentComplete TEXT, InactiveJob TEXT, Manager TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Service_Sales (CoLastName TEXT, CardID TEXT, AddressLine1 TEXT, AddressLine2 TEXT, AddressLine3 TEXT,
  AddressLine4 TEXT, Inclusive TEXT, InvoiceNumber TEXT, SaleDate TEXT, CustomersNumber TEXT, Description TEXT, AccountNumber TEXT,
  Amount TEXT, ExTaxAmount TEXT, IncTaxAmount TEXT, GSTAmount TEXT, SaleStatus TEXT, DeliveryStatus TEXT, PaymentIsDue TEXT,
  DiscountDays TEXT, BalanceDueDays TEXT, PercentDiscount TEXT, PercentMonthlyCharge TEXT, SalesPersonLastName TEXT, Job TEXT,
  Category TEXT, CurrencyCode TEXT, ExchangeRate TEXT, TaxCode TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Service_Sale_Invoices LIKE Import_Service_Sales;          -- 2011 (newGen) driver only
CREATE TABLE Import_Receive_Payments (CoLastName TEXT, CardID TEXT, DepositAccount TEXT, TransactionID TEXT, ReceiptDate TEXT,
  InvoiceNumber TEXT, AmountApplied TEXT, PaymentMethod TEXT, PaymentNotes TEXT, Memo TEXT, CurrencyCode TEXT, ExchangeRate TEXT,
  NameOnCard TEXT, CardNumber TEXT, ExpiryDate TEXT, AuthorisationCode TEXT, DrawerBSB TEXT, DrawerBankandBranch TEXT,
  DrawerAccountNumber TEXT, DrawerAccountName TEXT, DrawerChequeNumber TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Service_Purchases (CoLastName TEXT, CardID TEXT, AddressLine1 TEXT, AddressLine2 TEXT, AddressLine3 TEXT,
  AddressLine4 TEXT, Inclusive TEXT, PurchaseNumber TEXT, PurchaseDate TEXT, SuppliersNumber TEXT, DeliveryStatus TEXT,
  Description TEXT, AccountNumber TEXT, ExTaxAmount TEXT, IncTaxAmount TEXT, Job TEXT, GSTAmount TEXT, FreightExTaxAmount TEXT,
  FreightIncTaxAmount TEXT, FreightGSTAmount TEXT, PurchaseStatus TEXT, PaymentIsDue TEXT, DiscountDays TEXT, BalanceDueDays TEXT,
  Comment TEXT, Category TEXT, CurrencyCode TEXT, ExchangeRate TEXT, TaxCode TEXT, Memo TEXT) ENGINE=InnoDB;
CREATE TABLE Import_Service_Purchase_Invoices LIKE Import_Service_Purchases;  -- 2011 (newGen) driver only
CREATE TABLE Import_General_Journals (JournalNumber TEXT, JournalDate TEXT, Memo TEXT, AccountNumber TEXT,
  DebitExTaxAmount TEXT, DebitIncTaxAmount TEXT, CreditExTaxAmount TEXT, CreditIncTaxAmount TEXT,
  GSTBASReporting TEXT, GSTReporting TEXT, BASReporting TEXT) ENGINE=InnoDB;

-- Errors are raised in MYOB's form "[ODBC] - <message>": the program keeps the text after "ODBC]" and
-- matches it against MYOB's messages. No message may end with "Transaction rollback".
DELIMITER //
CREATE FUNCTION myob_inv(n TEXT) RETURNS VARCHAR(255) DETERMINISTIC      -- numeric invoice numbers padded to 8 digits
  RETURN IF(n REGEXP '^[0-9]+$' AND CHAR_LENGTH(n) < 8, LPAD(n, 8, '0'), n)//
CREATE PROCEDURE myob_check_line(acct TEXT, tax TEXT)                    -- account (with or without its separator) and tax code of a line
BEGIN
  IF COALESCE(acct,'') <> '' AND NOT EXISTS (SELECT 1 FROM Accounts WHERE REPLACE(AccountNumber,'-','') = REPLACE(acct,'-','')) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Account number not found in list of postable accounts.';
  END IF;
  IF COALESCE(tax,'') <> '' AND NOT EXISTS (SELECT 1 FROM TaxCodes WHERE TaxCode = tax) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Invalid Tax code for this transaction.';
  END IF;
END//
-- Cards: a RecordID (or CardRecordID) names the card to update (IDENTIFY_BY=RECORD_ID); otherwise the
-- card with the same CardID is updated or a new card is made (IDENTIFY_BY=CARD_ID, UPDATE_DUPLICATES).
CREATE TRIGGER imp_cust AFTER INSERT ON Import_Customer_Cards FOR EACH ROW
BEGIN
  DECLARE rid INT DEFAULT NULL;
  DECLARE rec TEXT DEFAULT COALESCE(NULLIF(NEW.RecordID,''), NULLIF(NEW.CardRecordID,''));
  IF rec IS NOT NULL THEN
    IF NOT EXISTS (SELECT 1 FROM Customers WHERE CardRecordID = rec) THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Record ID does not match with a Customer card. Record not updated.';
    END IF;
    UPDATE Customers SET CardIdentification = COALESCE(NEW.CardID, CardIdentification) WHERE CardRecordID = rec;
  ELSE
    IF COALESCE(NEW.CoLastName,'') = '' THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Co./Last Name may not be blank.';
    END IF;
    IF COALESCE(NEW.CardID,'') NOT IN ('', '*None') THEN
      SET rid = (SELECT CardRecordID FROM Customers WHERE CardIdentification = NEW.CardID LIMIT 1);
    END IF;
    IF rid IS NULL THEN
      SET rid = NEXT VALUE FOR card_seq;
      INSERT INTO Customers (CardRecordID, CardIdentification) VALUES (rid, IF(COALESCE(NEW.CardID,'') = '', '*None', NEW.CardID));
      INSERT INTO Address (CardRecordID, Location) VALUES (rid,1),(rid,2);
    END IF;
    UPDATE Customers SET IsIndividual = IF(COALESCE(NEW.FirstName,'') <> '', 'Y', 'N'), LastName = NEW.CoLastName,
      FirstName = COALESCE(NEW.FirstName, ''),
      Name = IF(COALESCE(NEW.FirstName,'') <> '', CONCAT(NEW.CoLastName, ', ', NEW.FirstName), NEW.CoLastName),
      ABN = COALESCE(NEW.ABN, NEW.TaxIDNumber, ABN), CreditLimit = COALESCE(NULLIF(NEW.CreditLimit,'') + 0, CreditLimit)
    WHERE CardRecordID = rid;
    UPDATE Address SET StreetLine1 = COALESCE(NEW.Address1AddressLine1, StreetLine1), StreetLine2 = COALESCE(NEW.Address1AddressLine2, StreetLine2),
      StreetLine3 = COALESCE(NEW.Address1AddressLine3, StreetLine3), StreetLine4 = COALESCE(NEW.Address1AddressLine4, StreetLine4),
      City = COALESCE(NEW.Address1City, City), State = COALESCE(NEW.Address1State, State), Postcode = COALESCE(NEW.Address1PostCode, Postcode),
      Country = COALESCE(NEW.Address1Country, Country), Phone1 = COALESCE(NEW.Address1Phone1, Phone1), Phone2 = COALESCE(NEW.Address1Phone2, Phone2),
      Phone3 = COALESCE(NEW.Address1Phone3, Phone3), Fax = COALESCE(NEW.Address1Fax, Fax), Email = COALESCE(NEW.Address1Email, Email),
      WWW = COALESCE(NEW.Address1Website, WWW)
    WHERE CardRecordID = rid AND Location = 1;
    UPDATE Address SET StreetLine1 = COALESCE(NEW.Address2AddressLine1, StreetLine1), StreetLine2 = COALESCE(NEW.Address2AddressLine2, StreetLine2),
      StreetLine3 = COALESCE(NEW.Address2AddressLine3, StreetLine3), StreetLine4 = COALESCE(NEW.Address2AddressLine4, StreetLine4),
      City = COALESCE(NEW.Address2City, City), State = COALESCE(NEW.Address2State, State), Postcode = COALESCE(NEW.Address2PostCode, Postcode)
    WHERE CardRecordID = rid AND Location = 2;
  END IF;
END//
CREATE TRIGGER imp_supp AFTER INSERT ON Import_Supplier_Cards FOR EACH ROW
BEGIN
  DECLARE rid INT DEFAULT NULL;
  DECLARE rec TEXT DEFAULT COALESCE(NULLIF(NEW.RecordID,''), NULLIF(NEW.CardRecordID,''));
  IF rec IS NOT NULL THEN
    IF NOT EXISTS (SELECT 1 FROM Suppliers WHERE CardRecordID = rec) THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Record ID does not match with a Supplier card. Record not updated.';
    END IF;
    UPDATE Suppliers SET CardIdentification = COALESCE(NEW.CardID, CardIdentification) WHERE CardRecordID = rec;
  ELSE
    IF COALESCE(NEW.CoLastName,'') = '' THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Co./Last Name may not be blank.';
    END IF;
    IF COALESCE(NEW.CardID,'') NOT IN ('', '*None') THEN
      SET rid = (SELECT CardRecordID FROM Suppliers WHERE CardIdentification = NEW.CardID LIMIT 1);
    END IF;
    IF rid IS NULL THEN
      SET rid = NEXT VALUE FOR card_seq;
      INSERT INTO Suppliers (CardRecordID, CardIdentification) VALUES (rid, IF(COALESCE(NEW.CardID,'') = '', '*None', NEW.CardID));
      INSERT INTO Address (CardRecordID, Location) VALUES (rid,1),(rid,2);
    END IF;
    UPDATE Suppliers SET IsIndividual = IF(COALESCE(NEW.FirstName,'') <> '', 'Y', 'N'), LastName = NEW.CoLastName,
      FirstName = COALESCE(NEW.FirstName, ''),
      Name = IF(COALESCE(NEW.FirstName,'') <> '', CONCAT(NEW.CoLastName, ', ', NEW.FirstName), NEW.CoLastName),
      ABN = COALESCE(NEW.ABN, NEW.TaxIDNumber, ABN), BSBCode = COALESCE(NEW.BSB, NEW.BankAndBranch, BSBCode),
      BankAccountNumber = COALESCE(NEW.AccountNumber, BankAccountNumber), BankAccountName = COALESCE(NEW.AccountName, BankAccountName)
    WHERE CardRecordID = rid;
    UPDATE Address SET StreetLine1 = COALESCE(NEW.Address1AddressLine1, StreetLine1), StreetLine2 = COALESCE(NEW.Address1AddressLine2, StreetLine2),
      StreetLine3 = COALESCE(NEW.Address1AddressLine3, StreetLine3), StreetLine4 = COALESCE(NEW.Address1AddressLine4, StreetLine4),
      City = COALESCE(NEW.Address1City, City), State = COALESCE(NEW.Address1State, State), Postcode = COALESCE(NEW.Address1PostCode, Postcode),
      Country = COALESCE(NEW.Address1Country, Country), Phone1 = COALESCE(NEW.Address1Phone1, Phone1), Fax = COALESCE(NEW.Address1Fax, Fax),
      Email = COALESCE(NEW.Address1Email, Email), WWW = COALESCE(NEW.Address1Website, WWW)
    WHERE CardRecordID = rid AND Location = 1;
    UPDATE Address SET StreetLine1 = COALESCE(NEW.Address2AddressLine1, StreetLine1), StreetLine2 = COALESCE(NEW.Address2AddressLine2, StreetLine2),
      StreetLine3 = COALESCE(NEW.Address2AddressLine3, StreetLine3), StreetLine4 = COALESCE(NEW.Address2AddressLine4, StreetLine4),
      City = COALESCE(NEW.Address2City, City), State = COALESCE(NEW.Address2State, State), Postcode = COALESCE(NEW.Address2PostCode, Postcode)
    WHERE CardRecordID = rid AND Location = 2;
  END IF;
END//
CREATE TRIGGER imp_emp AFTER INSERT ON Import_Employee_Cards FOR EACH ROW
BEGIN
  DECLARE rid INT DEFAULT NULL;
  DECLARE rec TEXT DEFAULT COALESCE(NULLIF(NEW.RecordID,''), NULLIF(NEW.CardRecordID,''));
  IF rec IS NOT NULL THEN
    IF NOT EXISTS (SELECT 1 FROM Employees WHERE CardRecordID = rec) THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Record ID does not match with an Employee card. Record not updated.';
    END IF;
    UPDATE Employees SET CardIdentification = COALESCE(NEW.CardID, CardIdentification) WHERE CardRecordID = rec;
  ELSE
    IF COALESCE(NEW.CoLastName,'') = '' THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Co./Last Name may not be blank.';
    END IF;
    IF COALESCE(NEW.CardID,'') NOT IN ('', '*None') THEN
      SET rid = (SELECT CardRecordID FROM Employees WHERE CardIdentification = NEW.CardID LIMIT 1);
    END IF;
    IF rid IS NULL THEN
      SET rid = NEXT VALUE FOR card_seq;
      INSERT INTO Employees (CardRecordID, CardIdentification) VALUES (rid, IF(COALESCE(NEW.CardID,'') = '', '*None', NEW.CardID));
      INSERT INTO Address (CardRecordID, Location) VALUES (rid,1),(rid,2);
    END IF;
    UPDATE Employees SET IsIndividual = IF(COALESCE(NEW.FirstName,'') <> '', 'Y', 'N'), LastName = NEW.CoLastName,
      FirstName = COALESCE(NEW.FirstName, ''),
      Name = IF(COALESCE(NEW.FirstName,'') <> '', CONCAT(NEW.CoLastName, ', ', NEW.FirstName), NEW.CoLastName)
    WHERE CardRecordID = rid;
    UPDATE Address SET StreetLine1 = COALESCE(NEW.Address1AddressLine1, StreetLine1), StreetLine2 = COALESCE(NEW.Address1AddressLine2, StreetLine2),
      StreetLine3 = COALESCE(NEW.Address1AddressLine3, StreetLine3), StreetLine4 = COALESCE(NEW.Address1AddressLine4, StreetLine4),
      City = COALESCE(NEW.Address1City, City), State = COALESCE(NEW.Address1State, State), Postcode = COALESCE(NEW.Address1PostCode, Postcode),
      Country = COALESCE(NEW.Address1Country, Country), Phone1 = COALESCE(NEW.Address1Phone1, Phone1), Fax = COALESCE(NEW.Address1Fax, Fax),
      Email = COALESCE(NEW.Address1Email, Email)
    WHERE CardRecordID = rid AND Location = 1;
  END IF;
END//
CREATE TRIGGER imp_jobs AFTER INSERT ON Import_Jobs FOR EACH ROW
  INSERT INTO Jobs (JobNumber, JobName) VALUES (NEW.JobNumber, COALESCE(NEW.JobName,''))
  ON DUPLICATE KEY UPDATE JobName = VALUES(JobName)//
-- Sales: one row per invoice line; the invoice appears once in Sales (SalesInvoices for the 2011 driver).
CREATE PROCEDURE imp_sale(newgen BOOL, cardid TEXT, inv TEXT, acct TEXT, tax TEXT)
BEGIN
  DECLARE rid INT DEFAULT (SELECT CardRecordID FROM Customers WHERE CardIdentification = cardid LIMIT 1);
  IF rid IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Customer not found. Sale invoice not imported.';
  END IF;
  CALL myob_check_line(acct, tax);
  IF newgen THEN
    INSERT IGNORE INTO SalesInvoices (InvoiceNumber, CardRecordID) VALUES (myob_inv(inv), rid);
  ELSE
    INSERT IGNORE INTO Sales (InvoiceNumber, CardRecordID) VALUES (myob_inv(inv), rid);
  END IF;
END//
CREATE TRIGGER imp_sales AFTER INSERT ON Import_Service_Sales FOR EACH ROW
  CALL imp_sale(FALSE, NEW.CardID, NEW.InvoiceNumber, NEW.AccountNumber, NEW.TaxCode)//
CREATE TRIGGER imp_sales_ng AFTER INSERT ON Import_Service_Sale_Invoices FOR EACH ROW
  CALL imp_sale(TRUE, NEW.CardID, NEW.InvoiceNumber, NEW.AccountNumber, NEW.TaxCode)//
CREATE TRIGGER imp_pay AFTER INSERT ON Import_Receive_Payments FOR EACH ROW
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Sales WHERE InvoiceNumber = myob_inv(NEW.InvoiceNumber))
     AND NOT EXISTS (SELECT 1 FROM SalesInvoices WHERE InvoiceNumber = myob_inv(NEW.InvoiceNumber)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Invoice # not found.';
  END IF;
  INSERT IGNORE INTO CustomerPayments (CustomerPaymentNumber) VALUES (NEW.TransactionID);
END//
-- Purchases: one row per bill line; lines of the same bill add up in TotalLines (ex tax).
CREATE PROCEDURE imp_purchase(newgen BOOL, cardid TEXT, purchno TEXT, suppno TEXT, extax TEXT, acct TEXT, tax TEXT)
BEGIN
  DECLARE rid INT DEFAULT (SELECT CardRecordID FROM Suppliers WHERE CardIdentification = cardid LIMIT 1);
  DECLARE pid INT DEFAULT NULL;
  IF rid IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '[ODBC] - Supplier not found. Purchase order not imported.';
  END IF;
  CALL myob_check_line(acct, tax);
  IF newgen THEN
    SET pid = (SELECT PurchaseID FROM PurchaseBills WHERE PurchaseNumber = COALESCE(purchno,'')
               AND SupplierInvoiceNumber = COALESCE(suppno,'') AND CardRecordID = rid LIMIT 1);
    IF pid IS NULL THEN
      INSERT INTO PurchaseBills (PurchaseNumber, SupplierInvoiceNumber, CardRecordID, TotalLines)
        VALUES (COALESCE(purchno,''), COALESCE(suppno,''), rid, COALESCE(NULLIF(extax,'') + 0, 0));
    ELSE
      UPDATE PurchaseBills SET TotalLines = TotalLines + COALESCE(NULLIF(extax,'') + 0, 0) WHERE PurchaseID = pid;
    END IF;
  ELSE
    SET pid = (SELECT PurchaseID FROM Purchases WHERE PurchaseNumber = COALESCE(purchno,'')
               AND SupplierInvoiceNumber = COALESCE(suppno,'') AND CardRecordID = rid LIMIT 1);
    IF pid IS NULL THEN
      INSERT INTO Purchases (PurchaseNumber, SupplierInvoiceNumber, CardRecordID, TotalLines)
        VALUES (COALESCE(purchno,''), COALESCE(suppno,''), rid, COALESCE(NULLIF(extax,'') + 0, 0));
    ELSE
      UPDATE Purchases SET TotalLines = TotalLines + COALESCE(NULLIF(extax,'') + 0, 0) WHERE PurchaseID = pid;
    END IF;
  END IF;
END//
CREATE TRIGGER imp_purch AFTER INSERT ON Import_Service_Purchases FOR EACH ROW
  CALL imp_purchase(FALSE, NEW.CardID, NEW.PurchaseNumber, NEW.SuppliersNumber, NEW.ExTaxAmount, NEW.AccountNumber, NEW.TaxCode)//
CREATE TRIGGER imp_purch_ng AFTER INSERT ON Import_Service_Purchase_Invoices FOR EACH ROW
  CALL imp_purchase(TRUE, NEW.CardID, NEW.PurchaseNumber, NEW.SuppliersNumber, NEW.ExTaxAmount, NEW.AccountNumber, NEW.TaxCode)//
-- General journals: the lines of one statement with the same number and memo make one journal.
CREATE TRIGGER imp_gj AFTER INSERT ON Import_General_Journals FOR EACH ROW
BEGIN
  DECLARE gid INT DEFAULT (SELECT GeneralJournalID FROM GeneralJournals
                           WHERE GeneralJournalNumber = NEW.JournalNumber AND Memo = COALESCE(NEW.Memo,'') LIMIT 1);
  CALL myob_check_line(NEW.AccountNumber, NULL);
  IF gid IS NULL THEN
    INSERT INTO GeneralJournals (GeneralJournalNumber, Memo) VALUES (NEW.JournalNumber, COALESCE(NEW.Memo,''));
    SET gid = LAST_INSERT_ID();
  END IF;
  INSERT INTO GeneralJournalLines (GeneralJournalID, AccountNumber, TaxExclusiveAmount)
    VALUES (gid, COALESCE(NEW.AccountNumber,''),
            COALESCE(NULLIF(NEW.DebitExTaxAmount,'') + 0, 0) - COALESCE(NULLIF(NEW.CreditExTaxAmount,'') + 0, 0));
END//
DELIMITER ;
