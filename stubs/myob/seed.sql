-- Seed data of the MYOB stand-in: the company of the data file, a few cards (active and inactive) with
-- addresses, cost centres, jobs, accounts and tax codes. Loaded by stubs/myob/start after schema.sql.
INSERT INTO DataFileInformation (CompanyName) VALUES ('Clearwater Plumbing Pty Ltd');
INSERT INTO Customers (CardRecordID, CardIdentification, Name, LastName, FirstName, IsIndividual, IsInactive, ABN, CreditLimit) VALUES
  (1, '*None', 'Harbour View Cafe', 'Harbour View Cafe', '', 'N', 'N', '51 824 753 556', 5000),
  (2, 'CLI12', 'Nguyen, Linh', 'Nguyen', 'Linh', 'Y', 'N', '', 0),
  (3, '*None', 'Old Mill Bakery', 'Old Mill Bakery', '', 'N', 'Y', '', 0);
INSERT INTO Suppliers (CardRecordID, CardIdentification, Name, LastName, FirstName, IsIndividual, IsInactive, ABN, BSBCode, BankAccountNumber, BankAccountName) VALUES
  (4, '*None', 'Pipe & Fitting Supplies', 'Pipe & Fitting Supplies', '', 'N', 'N', '33 102 417 032', '062-000', '10203040', 'Pipe & Fitting Supplies'),
  (5, 'SUP7', 'Brown, Sam', 'Brown', 'Sam', 'Y', 'N', '', '', '', ''),
  (6, '*None', 'Closed Hardware', 'Closed Hardware', '', 'N', 'Y', '', '', '', '');
INSERT INTO Employees (CardRecordID, CardIdentification, Name, LastName, FirstName, IsIndividual, IsInactive, BSBCode, BankAccountNumber, BankAccountName, TaxFileNumber, StartDate, DateOfBirth) VALUES
  (7, '*None', 'Walker, Jess', 'Walker', 'Jess', 'Y', 'N', '033-001', '55667788', 'J Walker', '123456782', '2019-02-04', '1990-07-21'),
  (8, 'EMP3', 'Singh, Raj', 'Singh', 'Raj', 'Y', 'N', '', '', '', '', NULL, NULL),
  (9, '*None', 'Former, Pat', 'Former', 'Pat', 'Y', 'Y', '', '', '', '', NULL, NULL);
SELECT SETVAL(card_seq, 100);
INSERT INTO Address (CardRecordID, Location, StreetLine1, City, State, Postcode, Country, Phone1, Email) VALUES
  (1, 1, '2 Wharf Street', 'Sydney', 'NSW', '2000', 'Australia', '02 9000 0001', 'hello@harbourview.example'),
  (1, 2, 'PO Box 17', 'Sydney', 'NSW', '2001', 'Australia', '', ''),
  (2, 1, '14 Elm Road', 'Parramatta', 'NSW', '2150', 'Australia', '0400 000 002', 'linh@example.com'),
  (2, 2, '', '', '', '', '', '', ''),
  (3, 1, '1 Mill Lane', 'Penrith', 'NSW', '2750', 'Australia', '', ''),
  (3, 2, '', '', '', '', '', '', ''),
  (4, 1, '80 Industrial Drive', 'Smithfield', 'NSW', '2164', 'Australia', '02 9000 0004', 'sales@pipefitting.example'),
  (4, 2, '', '', '', '', '', '', ''),
  (5, 1, '3 Gum Street', 'Blacktown', 'NSW', '2148', 'Australia', '0400 000 005', ''),
  (5, 2, '', '', '', '', '', '', ''),
  (6, 1, '', '', '', '', '', '', ''),
  (6, 2, '', '', '', '', '', '', ''),
  (7, 1, '9 River Road', 'Ryde', 'NSW', '2112', 'Australia', '0400 000 007', 'jess@example.com'),
  (7, 2, '', '', '', '', '', '', ''),
  (8, 1, '21 Hill Street', 'Liverpool', 'NSW', '2170', 'Australia', '', ''),
  (8, 2, '', '', '', '', '', '', ''),
  (9, 1, '', '', '', '', '', '', ''),
  (9, 2, '', '', '', '', '', '', '');
INSERT INTO CostCentres (CostCentreIdentification) VALUES ('Maintenance'), ('Installation'), ('Service');
INSERT INTO Jobs (JobNumber, JobName) VALUES ('100', 'Office fit-out'), ('200', 'Warehouse');
INSERT INTO Accounts (AccountNumber, AccountName) VALUES
  ('1-1000', 'Cheque Account'), ('1-1110', 'Undeposited Funds'), ('1-1200', 'Trade Debtors'), ('1-1300', 'Inventory'),
  ('2-1200', 'Trade Creditors'), ('2-1310', 'GST Collected'), ('2-1330', 'GST Paid'), ('4-1000', 'Sales'),
  ('5-1000', 'Cost of Sales'), ('6-1000', 'Purchases'), ('6-2000', 'Subcontractors'),
  ('4-2000', 'Sales - Materials'), ('5-1900', 'Stock Adjustments'), ('5-2000', 'Subcontract Costs'), ('6-1500', 'Merchant Fees');
INSERT INTO TaxCodes (TaxCode, TaxCodeDescription) VALUES
  ('GST', 'Goods & Services Tax'), ('FRE', 'GST Free'), ('NCG', 'Non-Capital Acquisitions'),
  ('NCF', 'Non-Capital, GST Free'), ('N-T', 'Not Reportable'), ('CAP', 'Capital Acquisitions'), ('EXP', 'Export Sales');
