-- Stand-in for the accounting program's data: one sample company (financial year 2023-24) with its
-- groups, ledgers, stock, cost centres, payroll masters and a year of vouchers. Hand-written.
-- Amounts: Dr < 0, Cr > 0 (a voucher's ledger lines add up to 0).

INSERT INTO tl_company (`$Name`, `$CompanyNumber`, `$IsCurrent`, `$StartingFrom`, `$BooksFrom`, `$CurrentDate`,
  `$BasicCompanyFormalName`, `$_Name`, `$_DBName`, `$Address`, `$_Address1`, `$_Address2`, `$_Address3`, `$EMail`,
  `$StateName`, `$CountryName`, `$PINCode`, `$PhoneNumber`, `$MobileNumbers`, `$ConnectName`, `$CompanyContactPerson`,
  `$CompanyContactNumber`, `$TANumber`, `$IncomeTaxNumber`, `$GSTRegistrationNumber`, `$GSTRegistrationType`,
  `$GSTApplicableDate`, `$StatutoryVersion`, `$UserAccountIds`, `$TDSPymtPeriod`, `$PFPymtPeriod`, `$PTPymtPeriod`,
  `$ESIPymtPeriod`, `$AuditedUpto`)
VALUES ('Demo Trading Co', '10001', 'Yes', '2023-04-01', '2023-04-01', '2024-03-31',
  'Demo Trading Company Private Limited', 'Demo Trading Co', '10001', '12 Market Road, Fort, Mumbai', '12 Market Road',
  'Fort', 'Mumbai', 'accounts@demotrading.example', 'Maharashtra', 'India', '400001', '022-22001100', '9800000001',
  'Demo Trading Co', 'R Sharma', '9800000001', 'MUMD12345E', 'AAACD1234F', '27AAACD1234F1Z5', 'Regular',
  '2017-07-01', '6.6', '', 'Monthly', 'Monthly', 'Monthly', 'Monthly', '2023-03-31');

-- Predefined groups, then the company's own.
INSERT INTO tl_group (`$Name`, `$Parent`, `$IsReserved`, `$IsRevenue`, `$AffectsGrossProfit`, `$IsDeemedPositive`, `$IsBillWiseOn`, `$SortPosition`) VALUES
 ('Capital Account', '', 'Yes', 'No', 'No', 'No', 'No', 10),
 ('Loans (Liability)', '', 'Yes', 'No', 'No', 'No', 'No', 20),
 ('Current Liabilities', '', 'Yes', 'No', 'No', 'No', 'No', 30),
 ('Fixed Assets', '', 'Yes', 'No', 'No', 'Yes', 'No', 40),
 ('Investments', '', 'Yes', 'No', 'No', 'Yes', 'No', 50),
 ('Current Assets', '', 'Yes', 'No', 'No', 'Yes', 'No', 60),
 ('Branch / Divisions', '', 'Yes', 'No', 'No', 'No', 'No', 70),
 ('Misc. Expenses (ASSET)', '', 'Yes', 'No', 'No', 'Yes', 'No', 80),
 ('Suspense A/c', '', 'Yes', 'No', 'No', 'No', 'No', 90),
 ('Sales Accounts', '', 'Yes', 'Yes', 'Yes', 'No', 'No', 100),
 ('Purchase Accounts', '', 'Yes', 'Yes', 'Yes', 'Yes', 'No', 110),
 ('Direct Incomes', '', 'Yes', 'Yes', 'Yes', 'No', 'No', 120),
 ('Direct Expenses', '', 'Yes', 'Yes', 'Yes', 'Yes', 'No', 130),
 ('Indirect Incomes', '', 'Yes', 'Yes', 'No', 'No', 'No', 140),
 ('Indirect Expenses', '', 'Yes', 'Yes', 'No', 'Yes', 'No', 150),
 ('Reserves & Surplus', 'Capital Account', 'Yes', 'No', 'No', 'No', 'No', 11),
 ('Bank OD A/c', 'Loans (Liability)', 'Yes', 'No', 'No', 'No', 'No', 21),
 ('Secured Loans', 'Loans (Liability)', 'Yes', 'No', 'No', 'No', 'No', 22),
 ('Unsecured Loans', 'Loans (Liability)', 'Yes', 'No', 'No', 'No', 'No', 23),
 ('Duties & Taxes', 'Current Liabilities', 'Yes', 'No', 'No', 'No', 'No', 31),
 ('Provisions', 'Current Liabilities', 'Yes', 'No', 'No', 'No', 'No', 32),
 ('Sundry Creditors', 'Current Liabilities', 'Yes', 'No', 'No', 'No', 'Yes', 33),
 ('Stock-in-Hand', 'Current Assets', 'Yes', 'No', 'No', 'Yes', 'No', 61),
 ('Deposits (Asset)', 'Current Assets', 'Yes', 'No', 'No', 'Yes', 'No', 62),
 ('Loans & Advances (Asset)', 'Current Assets', 'Yes', 'No', 'No', 'Yes', 'No', 63),
 ('Sundry Debtors', 'Current Assets', 'Yes', 'No', 'No', 'Yes', 'Yes', 64),
 ('Cash-in-Hand', 'Current Assets', 'Yes', 'No', 'No', 'Yes', 'No', 65),
 ('Bank Accounts', 'Current Assets', 'Yes', 'No', 'No', 'Yes', 'No', 66),
 ('Prepaid Expenses', 'Current Assets', 'No', 'No', 'No', 'Yes', 'No', 67),
 ('Staff Advances', 'Loans & Advances (Asset)', 'No', 'No', 'No', 'Yes', 'No', 68),
 ('Salary Payable', 'Current Liabilities', 'No', 'No', 'No', 'No', 'No', 34),
 ('Capital Work in Progress', 'Fixed Assets', 'No', 'No', 'No', 'Yes', 'No', 41);
UPDATE tl_group SET `$CreatedDate` = '2023-04-01', `$CreatedBy` = 'admin', `$AlteredOn` = '2023-04-01', `$AlteredBy` = 'admin';

-- Ledgers with opening balances. 'Profit & Loss A/c' carries the difference so that the
-- opening trial balance (with the opening stock of 5,40,000) agrees.
INSERT INTO tl_ledger (`$Name`, `$Parent`, `$OpeningBalance`, `$IsBillWiseOn`, `$IsCostCentresOn`) VALUES
 ('Profit & Loss A/c', '', 0, 'No', 'No'),
 ('Cash', 'Cash-in-Hand', -50000, 'No', 'No'),
 ('HDFC Bank', 'Bank Accounts', -250000, 'No', 'No'),
 ('SBI Overdraft', 'Bank OD A/c', 100000, 'No', 'No'),
 ('Proprietor Capital', 'Capital Account', 600000, 'No', 'No'),
 ('General Reserve', 'Reserves & Surplus', 50000, 'No', 'No'),
 ('Term Loan - SBI', 'Secured Loans', 200000, 'No', 'No'),
 ('Loan from Director', 'Unsecured Loans', 75000, 'No', 'No'),
 ('Furniture and Fixtures', 'Fixed Assets', -120000, 'No', 'No'),
 ('Computers', 'Fixed Assets', -85000, 'No', 'No'),
 ('Small Tools', 'Fixed Assets', -3500, 'No', 'No'),
 ('Building Under Construction', 'Capital Work in Progress', -150000, 'No', 'No'),
 ('Fixed Deposit - HDFC', 'Investments', -100000, 'No', 'No'),
 ('Security Deposit - Rent', 'Deposits (Asset)', -60000, 'No', 'No'),
 ('Staff Advance - Anil', 'Staff Advances', -10000, 'No', 'No'),
 ('Prepaid Insurance', 'Prepaid Expenses', -12000, 'No', 'No'),
 ('Suspense', 'Suspense A/c', 0, 'No', 'No'),
 ('Input CGST', 'Duties & Taxes', 0, 'No', 'No'),
 ('Input SGST', 'Duties & Taxes', 0, 'No', 'No'),
 ('Input IGST', 'Duties & Taxes', 0, 'No', 'No'),
 ('Output CGST', 'Duties & Taxes', 0, 'No', 'No'),
 ('Output SGST', 'Duties & Taxes', 0, 'No', 'No'),
 ('Output IGST', 'Duties & Taxes', 0, 'No', 'No'),
 ('TDS Payable', 'Duties & Taxes', 4500, 'No', 'No'),
 ('Provision for Audit Fee', 'Provisions', 25000, 'No', 'No'),
 ('Salaries Payable A/c', 'Salary Payable', 0, 'No', 'No'),
 ('Sales - Local', 'Sales Accounts', 0, 'No', 'Yes'),
 ('Sales - Interstate', 'Sales Accounts', 0, 'No', 'No'),
 ('Purchase - Local', 'Purchase Accounts', 0, 'No', 'No'),
 ('Purchase - Interstate', 'Purchase Accounts', 0, 'No', 'No'),
 ('Freight Inward', 'Direct Expenses', 0, 'No', 'No'),
 ('Wages', 'Direct Expenses', 0, 'No', 'Yes'),
 ('Job Work Income', 'Direct Incomes', 0, 'No', 'No'),
 ('Rent', 'Indirect Expenses', 0, 'No', 'Yes'),
 ('Electricity Charges', 'Indirect Expenses', 0, 'No', 'Yes'),
 ('Printing & Stationery', 'Indirect Expenses', 0, 'No', 'No'),
 ('Audit Fee', 'Indirect Expenses', 0, 'No', 'No'),
 ('Bank Charges', 'Indirect Expenses', 0, 'No', 'No'),
 ('Interest on Loan', 'Indirect Expenses', 0, 'No', 'No'),
 ('Bad Debts', 'Indirect Expenses', 0, 'No', 'No'),
 ('Insurance', 'Indirect Expenses', 0, 'No', 'No'),
 ('Depreciation', 'Indirect Expenses', 0, 'No', 'No'),
 ('Interest Received', 'Indirect Incomes', 0, 'No', 'No'),
 ('Discount Received', 'Indirect Incomes', 0, 'No', 'No');

-- Parties (bill-wise, with addresses and GST details).
INSERT INTO tl_ledger (`$Name`, `$Parent`, `$OpeningBalance`, `$IsBillWiseOn`, `$BillCreditPeriod`, `$MailingName`,
  `$Address1`, `$Address2`, `$LedStateName`, `$CountryName`, `$PINCode`, `$PartyGSTIN`, `$GSTRegistrationType`,
  `$IncomeTaxNumber`, `$EMail`, `$LedgerMobile`, `$CreditLimit`, `$IsRelatedParty`, `$RelationType`) VALUES
 ('Alpha Retail', 'Sundry Debtors', -180000, 'Yes', '30 Days', 'Alpha Retail', '4 Linking Road', 'Bandra, Mumbai', 'Maharashtra', 'India', '400050', '27AABCA1111B1Z2', 'Regular', 'AABCA1111B', 'alpha@retail.example', '9800000011', 300000, 'No', ''),
 ('Beta Stores', 'Sundry Debtors', -95000, 'Yes', '45 Days', 'Beta Stores', '9 CG Road', 'Ahmedabad', 'Gujarat', 'India', '380009', '24AABCB2222C1Z3', 'Regular', 'AABCB2222C', 'beta@stores.example', '9800000012', 200000, 'No', ''),
 ('Gamma Mart', 'Sundry Debtors', 15000, 'Yes', '15 Days', 'Gamma Mart', '22 FC Road', 'Pune', 'Maharashtra', 'India', '411004', '', 'Unregistered', '', '', '9800000013', 0, 'No', ''),
 ('Delta Enterprises', 'Sundry Debtors', 0, 'Yes', '30 Days', 'Delta Enterprises', '7 MG Road', 'Nashik', 'Maharashtra', 'India', '422001', '27AABCD3333D1Z4', 'Regular', 'AABCD3333D', 'delta@ent.example', '9800000014', 100000, 'Yes', 'Director Interested'),
 ('Omega Suppliers', 'Sundry Creditors', 140000, 'Yes', '30 Days', 'Omega Suppliers', '15 Lal Baug', 'Mumbai', 'Maharashtra', 'India', '400012', '27AABCO4444E1Z5', 'Regular', 'AABCO4444E', 'omega@supply.example', '9800000021', 0, 'No', ''),
 ('Sigma Traders', 'Sundry Creditors', 65000, 'Yes', '60 Days', 'Sigma Traders', '3 Brigade Road', 'Bengaluru', 'Karnataka', 'India', '560025', '29AABCS5555F1Z6', 'Regular', 'AABCS5555F', 'sigma@traders.example', '9800000022', 0, 'No', ''),
 ('Zeta Industries', 'Sundry Creditors', -8000, 'Yes', '30 Days', 'Zeta Industries', '1 MIDC', 'Thane', 'Maharashtra', 'India', '400604', '27AABCZ6666G1Z7', 'Regular', 'AABCZ6666G', '', '9800000023', 0, 'No', '');

UPDATE tl_ledger SET `$CountryName` = 'India' WHERE `$CountryName` = '';
UPDATE tl_ledger SET `$GSTApplicable` = 'Applicable', `$GSTTypeofSupply` = 'Goods' WHERE `$Parent` IN ('Sales Accounts', 'Purchase Accounts');
UPDATE tl_ledger SET `$GSTType` = 'GST', `$TaxType` = 'GST',
  `$GSTDutyHead` = CASE WHEN `$Name` LIKE '%CGST' THEN 'Central Tax' WHEN `$Name` LIKE '%SGST' THEN 'State Tax' ELSE 'Integrated Tax' END
  WHERE `$Name` LIKE '%GST';
UPDATE tl_ledger SET `$HSNCode` = '997212', `$HSNDescription` = 'Rental services', `$IntegratedTax` = 18, `$CentralTax` = 9, `$StateTax` = 9, `$GSTApplicable` = 'Applicable', `$GSTTypeofSupply` = 'Services' WHERE `$Name` = 'Rent';
UPDATE tl_ledger SET `$IsTDSApplicable` = 'Yes', `$TDSDeducteeType` = 'Company - Resident', `$IsTDSExpense` = 'Yes', `$TDSRateName` = 'Rent on Land and Building' WHERE `$Name` = 'Rent';
UPDATE tl_ledger SET `$BankAccHolderName` = 'Demo Trading Co', `$BankDetails` = '50100012345678', `$IseBankingEnabled` = 'Yes' WHERE `$Name` = 'HDFC Bank';

-- Pay heads (payroll).
INSERT INTO tl_ledger (`$Name`, `$Parent`, `$IsCostCentresOn`, `$PayType`, `$PayStatType`, `$CalculationType`, `$CalculationPeriod`,
  `$ComputationType`, `$AttendanceType`, `$PayslipName`, `$RoundingMethod`, `$TaxType`, `$ITComponent`, `$ITNature`, `$ShowinPayslip`,
  `$UseForGratuity`, `$ProfessionalTaxNumber`) VALUES
 ('Basic Pay', 'Indirect Expenses', 'Yes', 'Earnings for Employees', '', 'On Attendance', 'Months', '', 'Present', 'Basic Pay', 'Normal Rounding', '', 'Basic Salary', 'Taxable', 'Yes', 'Yes', ''),
 ('Professional Tax', 'Duties & Taxes', 'No', 'Deductions from Employees', 'Professional Tax', 'As Computed Value', 'Months', 'On Current Earnings Total', '', 'Professional Tax', 'Normal Rounding', 'Professional Tax', '', '', 'Yes', 'No', 'PT-27-0001');
UPDATE tl_ledger SET `$CreatedDate` = '2023-04-01', `$CreatedBy` = 'admin', `$AlteredOn` = '2023-04-01', `$AlteredBy` = 'admin';

-- Opening stock is 5,40,000 (stock items below); the opening trial balance agrees through 'Profit & Loss A/c'.
UPDATE tl_ledger SET `$OpeningBalance` = 540000 - (SELECT s FROM (SELECT SUM(`$OpeningBalance`) s FROM tl_ledger) t) WHERE `$Name` = 'Profit & Loss A/c';

INSERT INTO tl_openingbill (`$LedgerName`, `$Name`, `$Date`, `$Amount`, `$CreditPeriod`) VALUES
 ('Alpha Retail', 'OB-A1', '2023-03-15', -180000, 30),
 ('Beta Stores', 'OB-B1', '2023-02-20', -95000, 45),
 ('Gamma Mart', 'ADV-G1', '2023-03-25', 15000, 0),
 ('Omega Suppliers', 'OB-O1', '2023-03-10', 140000, 30),
 ('Sigma Traders', 'OB-S1', '2023-03-05', 65000, 60),
 ('Zeta Industries', 'ADV-Z1', '2023-03-28', -8000, 0);

INSERT INTO tl_vouchertype (`$Name`, `$Parent`, `$AffectsStock`, `$IsTaxInvoice`, `$PreventDuplicates`) VALUES
 ('Sales', 'Sales', 'Yes', 'Yes', 'Yes'),
 ('Purchase', 'Purchase', 'Yes', 'No', 'No'),
 ('Receipt', 'Receipt', 'No', 'No', 'No'),
 ('Payment', 'Payment', 'No', 'No', 'No'),
 ('Contra', 'Contra', 'No', 'No', 'No'),
 ('Journal', 'Journal', 'No', 'No', 'No'),
 ('Credit Note', 'Credit Note', 'Yes', 'No', 'No'),
 ('Debit Note', 'Debit Note', 'Yes', 'No', 'No'),
 ('Sales Order', 'Sales Order', 'No', 'No', 'No'),
 ('Purchase Order', 'Purchase Order', 'No', 'No', 'No'),
 ('Delivery Note', 'Delivery Note', 'Yes', 'No', 'No'),
 ('Receipt Note', 'Receipt Note', 'Yes', 'No', 'No'),
 ('Stock Journal', 'Stock Journal', 'Yes', 'No', 'No'),
 ('Memorandum', 'Memorandum', 'No', 'No', 'No'),
 ('Payroll', 'Payroll', 'No', 'No', 'No'),
 ('Attendance', 'Attendance', 'No', 'No', 'No');
UPDATE tl_vouchertype SET `$MailingName` = `$Name`;

-- Inventory masters.
INSERT INTO tl_unit (`$Name`, `$FormalName`, `$DecimalPlaces`) VALUES ('Nos', 'Numbers', 0), ('Box', 'Boxes', 0), ('Kg', 'Kilograms', 3);
INSERT INTO tl_stockgroup (`$Name`, `$Parent`, `$BaseUnits`, `$HSNCode`, `$IntegratedTax`, `$CentralTax`, `$StateTax`) VALUES
 ('Electronics', '', 'Nos', '8528', 18, 9, 9),
 ('Mobile Phones', 'Electronics', 'Nos', '8517', 18, 9, 9),
 ('Accessories', '', '', '', 18, 9, 9);
INSERT INTO tl_stockcategory (`$Name`, `$Parent`) VALUES ('Premium', ''), ('Standard', '');
INSERT INTO tl_godown (`$Name`, `$Parent`, `$Address`, `$TaxUnitName`) VALUES
 ('Main Location', '', '12 Market Road, Fort, Mumbai', 'Default Tax Unit'),
 ('Warehouse - Pune', '', 'Plot 8, Chakan MIDC, Pune', 'Default Tax Unit');
INSERT INTO tl_stockitem (`$Name`, `$Parent`, `$Category`, `$BaseUnits`, `$GodownName`, `$OpeningBalance`, `$OpeningRate`, `$OpeningValue`,
  `$GSTApplicable`, `$HSNCode`, `$HSNDescription`, `$IntegratedTax`, `$CentralTax`, `$StateTax`, `$ReorderBase`, `$MinimumOrderBase`) VALUES
 ('LED TV 32 inch', 'Electronics', 'Premium', 'Nos', 'Main Location', 20, 12000, 240000, 'Applicable', '8528', 'Television sets', 18, 9, 9, 5, 10),
 ('Smartphone X1', 'Mobile Phones', 'Premium', 'Nos', 'Warehouse - Pune', 30, 9000, 270000, 'Applicable', '8517', 'Mobile phones', 18, 9, 9, 10, 10),
 ('USB Cable', 'Accessories', 'Standard', 'Box', 'Main Location', 50, 400, 20000, 'Applicable', '8544', 'Insulated cables', 18, 9, 9, 20, 20),
 ('Screen Guard', 'Accessories', 'Standard', 'Nos', 'Main Location', 200, 50, 10000, 'Applicable', '3919', 'Plastic film', 18, 9, 9, 100, 200);

-- Cost categories and centres; employees.
INSERT INTO tl_costcategory (`$Name`, `$AllocateRevenue`, `$AllocateNonRevenue`) VALUES
 ('Primary Cost Category', 'Yes', 'No'), ('Departments', 'Yes', 'No');
INSERT INTO tl_costcentre (`$Name`, `$Parent`, `$Category`) VALUES
 ('Head Office', '', 'Primary Cost Category'),
 ('Pune Branch', '', 'Primary Cost Category'),
 ('Sales Dept', '', 'Departments'),
 ('Admin Dept', '', 'Departments');
INSERT INTO tl_costcentre (`$Name`, `$Parent`, `$Category`, `$ForPayroll`, `$IsEmployeeGroup`, `$EmpDisplayName`, `$IdentityNumber`,
  `$DateOfBirth`, `$DateOfJoin`, `$PFJoiningDate`, `$Designation`, `$Function`, `$Location`, `$Gender`, `$EmailID`, `$PANNumber`,
  `$PFAccountNumber`, `$FPFAccountNumber`, `$BankDetails`, `$BankAccountNumber`, `$BankBranch`) VALUES
 ('Staff', '', 'Primary Cost Category', 'Yes', 'Yes', '', '', NULL, NULL, NULL, '', '', '', '', '', '', '', '', '', '', ''),
 ('Anil Kumar', 'Staff', 'Primary Cost Category', 'Yes', 'No', 'Anil Kumar', 'E001', '1988-06-14', '2019-07-01', '2019-07-01', 'Accountant', 'Accounts', 'Mumbai', 'Male', 'anil@demotrading.example', 'ABCPK1234A', 'MH/BOM/12345/001', 'FPF001', 'HDFC Bank', '50100099887766', 'Fort'),
 ('Priya Nair', 'Staff', 'Primary Cost Category', 'Yes', 'No', 'Priya Nair', 'E002', '1992-11-03', '2021-01-15', '2021-01-15', 'Sales Executive', 'Sales', 'Pune', 'Female', 'priya@demotrading.example', 'ABCPN5678B', 'MH/BOM/12345/002', 'FPF002', 'HDFC Bank', '50100055443322', 'Pune');

INSERT INTO tl_attendancetype (`$Name`, `$AttendanceProductionType`, `$AttendancePeriod`) VALUES
 ('Present', 'Attendance / Leave with Pay', 'Days'), ('Absent', 'Leave without Pay', 'Days');

INSERT INTO tl_taxclassification (`$Name`, `$Category`, `$TaxType`, `$Section`, `$ExemptionSection`, `$DeductionSection`, `$IsITExempted`) VALUES
 ('Basic Salary', 'Salary', 'Income Tax', '17(1)', '', '', 'No'),
 ('House Rent Allowance', 'Salary', 'Income Tax', '17(1)', '10(13A)', '', 'Yes');
INSERT INTO tl_tdsrate (`$Name`, `$SectionName`, `$TDSRateSection`, `$TdsRateChallanCode`, `$SingleBillLimit`) VALUES
 ('Rent on Land and Building', '194I', '194I(b)', '94I', 240000),
 ('Professional Fees', '194J', '194J(b)', '94J', 30000);

-- Vouchers of the year.
INSERT INTO tl_voucher (`$MasterID`, `$Date`, `$VoucherTypeName`, `$VoucherNumber`, `$PartyLedgerName`, `$Narration`, `$Reference`, `$InstrumentNumber`, `$BasicPurchaseOrderNo`, `$IsInvoice`, `$IsCancelled`) VALUES
 (1, '2023-04-05', 'Sales', '1', 'Alpha Retail', 'Sale of 2 LED TVs', '', '', '', 'Yes', 'No'),
 (2, '2023-04-10', 'Purchase', '1', 'Omega Suppliers', 'Purchase of USB cables', 'OS/101', '', '', 'Yes', 'No'),
 (3, '2023-04-15', 'Receipt', '1', 'Alpha Retail', 'Received against opening bill', '', '', '', 'No', 'No'),
 (4, '2023-04-20', 'Payment', '1', 'Omega Suppliers', 'Paid against opening bill', '', '000101', '', 'No', 'No'),
 (5, '2023-04-30', 'Payment', '2', 'Rent', 'Office and branch rent for April', '', '000102', '', 'No', 'No'),
 (6, '2023-05-03', 'Contra', '1', 'Cash', 'Cash withdrawn', '', '000103', '', 'No', 'No'),
 (7, '2023-05-12', 'Sales', '2', 'Beta Stores', 'Interstate sale of smartphones', '', '', '', 'Yes', 'No'),
 (8, '2023-05-20', 'Purchase', '2', 'Sigma Traders', 'Interstate purchase of smartphones', 'ST/55', '', '', 'Yes', 'No'),
 (9, '2023-05-31', 'Payroll', '1', 'Salaries Payable A/c', 'Salary for May 2023', '', '', '', 'No', 'No'),
 (10, '2023-06-05', 'Payment', '3', 'Salaries Payable A/c', 'Salary paid for May 2023', '', '000104', '', 'No', 'No'),
 (11, '2023-06-10', 'Sales Order', '1', 'Gamma Mart', 'Order for 3 LED TVs', 'SO/1', '', '', 'Yes', 'No'),
 (12, '2023-06-12', 'Purchase Order', '1', 'Omega Suppliers', 'Order for screen guards', 'PO/1', '', '', 'Yes', 'No'),
 (13, '2023-06-25', 'Sales', '3', 'Gamma Mart', 'Sale against order SO/1', '', '', 'SO/1', 'Yes', 'No'),
 (14, '2023-07-05', 'Purchase', '3', 'Omega Suppliers', 'Purchase against order PO/1', 'OS/188', '', 'PO/1', 'Yes', 'No'),
 (15, '2023-07-15', 'Receipt', '2', 'Gamma Mart', 'Balance received after advance', '', '', '', 'No', 'No'),
 (16, '2023-07-31', 'Journal', '1', 'Interest on Loan', 'Interest on term loan for Q1', '', '', '', 'No', 'No'),
 (17, '2023-08-10', 'Credit Note', '1', 'Alpha Retail', 'One LED TV returned', '', '', '', 'Yes', 'No'),
 (18, '2023-08-18', 'Debit Note', '1', 'Omega Suppliers', 'Five boxes of USB cables returned', 'OS/101', '', '', 'Yes', 'No'),
 (19, '2023-08-22', 'Sales', '4', 'Alpha Retail', 'Cancelled', '', '', '', 'Yes', 'Yes'),
 (20, '2023-09-05', 'Payment', '4', 'Electricity Charges', 'Electricity bill for August', '', '', '', 'No', 'No'),
 (21, '2023-09-15', 'Receipt', '3', 'Beta Stores', 'Received against invoice 2', '', '', '', 'No', 'No'),
 (22, '2023-09-30', 'Payment', '5', 'Sigma Traders', 'Paid against ST/55', '', '000105', '', 'No', 'No'),
 (23, '2023-10-05', 'Contra', '2', 'HDFC Bank', 'Cash deposited', '', '', '', 'No', 'No'),
 (24, '2023-10-12', 'Sales', '5', 'Delta Enterprises', 'Sale of accessories', '', '', '', 'Yes', 'No'),
 (25, '2023-11-02', 'Payment', '6', 'Printing & Stationery', 'Stationery bought', '', '', '', 'No', 'No'),
 (26, '2023-11-15', 'Stock Journal', '1', '', 'LED TVs moved to Pune', '', '', '', 'No', 'No'),
 (27, '2023-11-20', 'Journal', '2', 'Bad Debts', 'Part of opening bill written off', '', '', '', 'No', 'No'),
 (28, '2023-12-08', 'Receipt', '4', 'Interest Received', 'Interest on fixed deposit', '', '', '', 'No', 'No'),
 (29, '2023-12-20', 'Payment', '7', 'Staff Advance - Anil', 'Advance to staff', '', '', '', 'No', 'No'),
 (30, '2024-01-10', 'Sales', '6', 'Alpha Retail', 'Sale of smartphones', '', '', '', 'Yes', 'No'),
 (31, '2024-01-25', 'Purchase', '4', 'Omega Suppliers', 'Purchase of LED TVs', 'OS/240', '', '', 'Yes', 'No'),
 (32, '2024-01-31', 'Payroll', '2', 'Salaries Payable A/c', 'Salary for January 2024', '', '', '', 'No', 'No'),
 (33, '2024-02-05', 'Payment', '8', 'Bank Charges', 'Bank charges', '', '', '', 'No', 'No'),
 (34, '2024-02-15', 'Receipt', '5', 'Alpha Retail', 'Received against invoices 1 and 6', '', '', '', 'No', 'No'),
 (35, '2024-02-20', 'Sales Order', '2', 'Beta Stores', 'Order for 6 smartphones', 'SO/2', '', '', 'Yes', 'No'),
 (36, '2024-02-28', 'Payment', '9', 'Freight Inward', 'Freight and wages', '', '', '', 'No', 'No'),
 (37, '2024-03-05', 'Purchase Order', '2', 'Sigma Traders', 'Order for 15 smartphones', 'PO/2', '', '', 'Yes', 'No'),
 (38, '2024-03-10', 'Contra', '3', 'SBI Overdraft', 'Overdraft reduced', '', '000106', '', 'No', 'No'),
 (39, '2024-03-15', 'Journal', '3', 'Suspense', 'Cash difference pending explanation', '', '', '', 'No', 'No'),
 (40, '2024-03-20', 'Receipt', '6', 'Job Work Income', 'Job work charges received', '', '', '', 'No', 'No'),
 (41, '2024-03-25', 'Payment', '10', 'Loan from Director', 'Part repayment of loan', '', '000107', '', 'No', 'No'),
 (42, '2024-03-31', 'Journal', '4', 'Depreciation', 'Depreciation for the year', '', '', '', 'No', 'No'),
 (43, '2024-03-31', 'Journal', '5', 'Audit Fee', 'Audit fee provided and insurance expired', '', '', '', 'No', 'No');
UPDATE tl_voucher v JOIN tl_ledger l ON l.`$Name` = v.`$PartyLedgerName`
  SET v.`$PartyGSTIN` = l.`$PartyGSTIN`, v.`$PlaceOfSupply` = l.`$LedStateName`
  WHERE v.`$VoucherTypeName` IN ('Sales', 'Purchase', 'Credit Note', 'Debit Note', 'Sales Order', 'Purchase Order');
UPDATE tl_voucher SET `$EnteredBy` = 'admin', `$AlterID` = `$MasterID`, `$GUID` = CONCAT('demo-', `$MasterID`);
-- The interstate sale of smartphones moved under an e-way bill; the other invoices have none yet.
UPDATE tl_voucher SET `$EWayBillNo` = '331001234567' WHERE `$MasterID` = 7;

INSERT INTO tl_ledgerentry (`$VoucherID`, `$LineNo`, `$LedgerName`, `$Amount`) VALUES
 (1, 1, 'Alpha Retail', -35400), (1, 2, 'Sales - Local', 30000), (1, 3, 'Output CGST', 2700), (1, 4, 'Output SGST', 2700),
 (2, 1, 'Omega Suppliers', 8968), (2, 2, 'Purchase - Local', -7600), (2, 3, 'Input CGST', -684), (2, 4, 'Input SGST', -684),
 (3, 1, 'Alpha Retail', 100000), (3, 2, 'HDFC Bank', -100000),
 (4, 1, 'Omega Suppliers', -50000), (4, 2, 'HDFC Bank', 50000),
 (5, 1, 'Rent', -25000), (5, 2, 'HDFC Bank', 25000),
 (6, 1, 'Cash', -20000), (6, 2, 'HDFC Bank', 20000),
 (7, 1, 'Beta Stores', -64900), (7, 2, 'Sales - Interstate', 55000), (7, 3, 'Output IGST', 9900),
 (8, 1, 'Sigma Traders', 103840), (8, 2, 'Purchase - Interstate', -88000), (8, 3, 'Input IGST', -15840),
 (9, 1, 'Basic Pay', -60000), (9, 2, 'Professional Tax', 400), (9, 3, 'Salaries Payable A/c', 59600),
 (10, 1, 'Salaries Payable A/c', -59600), (10, 2, 'HDFC Bank', 59600),
 (11, 1, 'Gamma Mart', -54870), (11, 2, 'Sales - Local', 46500), (11, 3, 'Output CGST', 4185), (11, 4, 'Output SGST', 4185),
 (12, 1, 'Omega Suppliers', 26550), (12, 2, 'Purchase - Local', -22500), (12, 3, 'Input CGST', -2025), (12, 4, 'Input SGST', -2025),
 (13, 1, 'Gamma Mart', -54870), (13, 2, 'Sales - Local', 46500), (13, 3, 'Output CGST', 4185), (13, 4, 'Output SGST', 4185),
 (14, 1, 'Omega Suppliers', 26550), (14, 2, 'Purchase - Local', -22500), (14, 3, 'Input CGST', -2025), (14, 4, 'Input SGST', -2025),
 (15, 1, 'Gamma Mart', 39870), (15, 2, 'HDFC Bank', -39870),
 (16, 1, 'Interest on Loan', -18000), (16, 2, 'Term Loan - SBI', 18000),
 (17, 1, 'Sales - Local', -15000), (17, 2, 'Output CGST', -1350), (17, 3, 'Output SGST', -1350), (17, 4, 'Alpha Retail', 17700),
 (18, 1, 'Omega Suppliers', -2242), (18, 2, 'Purchase - Local', 1900), (18, 3, 'Input CGST', 171), (18, 4, 'Input SGST', 171),
 (20, 1, 'Electricity Charges', -8450), (20, 2, 'Cash', 8450),
 (21, 1, 'Beta Stores', 64900), (21, 2, 'HDFC Bank', -64900),
 (22, 1, 'Sigma Traders', -103840), (22, 2, 'HDFC Bank', 103840),
 (23, 1, 'HDFC Bank', -10000), (23, 2, 'Cash', 10000),
 (24, 1, 'Delta Enterprises', -28320), (24, 2, 'Sales - Local', 24000), (24, 3, 'Output CGST', 2160), (24, 4, 'Output SGST', 2160),
 (25, 1, 'Printing & Stationery', -3200), (25, 2, 'Cash', 3200),
 (27, 1, 'Bad Debts', -15000), (27, 2, 'Beta Stores', 15000),
 (28, 1, 'HDFC Bank', -6500), (28, 2, 'Interest Received', 6500),
 (29, 1, 'Staff Advance - Anil', -5000), (29, 2, 'Cash', 5000),
 (30, 1, 'Alpha Retail', -54280), (30, 2, 'Sales - Local', 46000), (30, 3, 'Output CGST', 4140), (30, 4, 'Output SGST', 4140),
 (31, 1, 'Omega Suppliers', 139240), (31, 2, 'Purchase - Local', -118000), (31, 3, 'Input CGST', -10620), (31, 4, 'Input SGST', -10620),
 (32, 1, 'Basic Pay', -62000), (32, 2, 'Professional Tax', 400), (32, 3, 'Salaries Payable A/c', 61600),
 (33, 1, 'Bank Charges', -590), (33, 2, 'HDFC Bank', 590),
 (34, 1, 'Alpha Retail', 50000), (34, 2, 'HDFC Bank', -50000),
 (35, 1, 'Beta Stores', -77880), (35, 2, 'Sales - Interstate', 66000), (35, 3, 'Output IGST', 11880),
 (36, 1, 'Freight Inward', -4200), (36, 2, 'Wages', -6000), (36, 3, 'Cash', 10200),
 (37, 1, 'Sigma Traders', 153990), (37, 2, 'Purchase - Interstate', -130500), (37, 3, 'Input IGST', -23490),
 (38, 1, 'SBI Overdraft', -50000), (38, 2, 'HDFC Bank', 50000),
 (39, 1, 'Suspense', -2500), (39, 2, 'Cash', 2500),
 (40, 1, 'Cash', -12000), (40, 2, 'Job Work Income', 12000),
 (41, 1, 'Loan from Director', -25000), (41, 2, 'HDFC Bank', 25000),
 (42, 1, 'Depreciation', -20500), (42, 2, 'Furniture and Fixtures', 12000), (42, 3, 'Computers', 8500),
 (43, 1, 'Audit Fee', -30000), (43, 2, 'Provision for Audit Fee', 30000), (43, 3, 'Insurance', -12000), (43, 4, 'Prepaid Insurance', 12000);

INSERT INTO tl_inventoryentry (`$VoucherID`, `$LineNo`, `$StockItemName`, `$GodownName`, `$LedgerName`, `$IsDeemedPositive`, `$ActualQty`, `$BilledQty`, `$Rate`, `$Amount`, `$OrderDueDate`) VALUES
 (1, 1, 'LED TV 32 inch', 'Main Location', 'Sales - Local', 'No', 2, 2, 15000, 30000, NULL),
 (2, 1, 'USB Cable', 'Main Location', 'Purchase - Local', 'Yes', 20, 20, 380, -7600, NULL),
 (7, 1, 'Smartphone X1', 'Warehouse - Pune', 'Sales - Interstate', 'No', 5, 5, 11000, 55000, NULL),
 (8, 1, 'Smartphone X1', 'Warehouse - Pune', 'Purchase - Interstate', 'Yes', 10, 10, 8800, -88000, NULL),
 (11, 1, 'LED TV 32 inch', 'Main Location', 'Sales - Local', 'No', 3, 3, 15500, 46500, '2023-06-30'),
 (12, 1, 'Screen Guard', 'Main Location', 'Purchase - Local', 'Yes', 500, 500, 45, -22500, '2023-07-15'),
 (13, 1, 'LED TV 32 inch', 'Main Location', 'Sales - Local', 'No', 3, 3, 15500, 46500, NULL),
 (14, 1, 'Screen Guard', 'Main Location', 'Purchase - Local', 'Yes', 500, 500, 45, -22500, NULL),
 (17, 1, 'LED TV 32 inch', 'Main Location', 'Sales - Local', 'Yes', 1, 1, 15000, -15000, NULL),
 (18, 1, 'USB Cable', 'Main Location', 'Purchase - Local', 'No', 5, 5, 380, 1900, NULL),
 (24, 1, 'USB Cable', 'Main Location', 'Sales - Local', 'No', 10, 10, 600, 6000, NULL),
 (24, 2, 'Screen Guard', 'Main Location', 'Sales - Local', 'No', 200, 200, 90, 18000, NULL),
 (26, 1, 'LED TV 32 inch', 'Main Location', '', 'No', 5, 5, 12000, 60000, NULL),
 (26, 2, 'LED TV 32 inch', 'Warehouse - Pune', '', 'Yes', 5, 5, 12000, -60000, NULL),
 (30, 1, 'Smartphone X1', 'Warehouse - Pune', 'Sales - Local', 'No', 4, 4, 11500, 46000, NULL),
 (31, 1, 'LED TV 32 inch', 'Main Location', 'Purchase - Local', 'Yes', 10, 10, 11800, -118000, NULL),
 (35, 1, 'Smartphone X1', 'Warehouse - Pune', 'Sales - Interstate', 'No', 6, 6, 11000, 66000, '2024-03-15'),
 (37, 1, 'Smartphone X1', 'Warehouse - Pune', 'Purchase - Interstate', 'Yes', 15, 15, 8700, -130500, '2024-03-31');

INSERT INTO tl_billentry (`$VoucherID`, `$LedgerName`, `$BillType`, `$Name`, `$Amount`, `$CreditPeriod`) VALUES
 (1, 'Alpha Retail', 'New Ref', '1', -35400, 30),
 (2, 'Omega Suppliers', 'New Ref', 'OS/101', 8968, 30),
 (3, 'Alpha Retail', 'Agst Ref', 'OB-A1', 100000, 0),
 (4, 'Omega Suppliers', 'Agst Ref', 'OB-O1', -50000, 0),
 (7, 'Beta Stores', 'New Ref', '2', -64900, 45),
 (8, 'Sigma Traders', 'New Ref', 'ST/55', 103840, 60),
 (13, 'Gamma Mart', 'New Ref', '3', -54870, 15),
 (14, 'Omega Suppliers', 'New Ref', 'OS/188', 26550, 30),
 (15, 'Gamma Mart', 'Agst Ref', '3', 39870, 0),
 (17, 'Alpha Retail', 'Agst Ref', '1', 17700, 0),
 (18, 'Omega Suppliers', 'Agst Ref', 'OS/101', -2242, 0),
 (21, 'Beta Stores', 'Agst Ref', '2', 64900, 0),
 (22, 'Sigma Traders', 'Agst Ref', 'ST/55', -103840, 0),
 (24, 'Delta Enterprises', 'New Ref', '5', -28320, 30),
 (27, 'Beta Stores', 'Agst Ref', 'OB-B1', 15000, 0),
 (30, 'Alpha Retail', 'New Ref', '6', -54280, 30),
 (31, 'Omega Suppliers', 'New Ref', 'OS/240', 139240, 30),
 (34, 'Alpha Retail', 'Agst Ref', '1', 17700, 0),
 (34, 'Alpha Retail', 'Agst Ref', '6', 32300, 0);

INSERT INTO tl_costentry (`$VoucherID`, `$LedgerName`, `$Category`, `$CostCentre`, `$Amount`) VALUES
 (1, 'Sales - Local', 'Primary Cost Category', 'Head Office', 30000),
 (5, 'Rent', 'Primary Cost Category', 'Head Office', -15000),
 (5, 'Rent', 'Primary Cost Category', 'Pune Branch', -10000),
 (5, 'Rent', 'Departments', 'Admin Dept', -25000),
 (9, 'Basic Pay', 'Primary Cost Category', 'Anil Kumar', -35000),
 (9, 'Basic Pay', 'Primary Cost Category', 'Priya Nair', -25000),
 (13, 'Sales - Local', 'Primary Cost Category', 'Pune Branch', 46500),
 (17, 'Sales - Local', 'Primary Cost Category', 'Head Office', -15000),
 (17, 'Alpha Retail', 'Departments', 'Sales Dept', 17700),
 (20, 'Electricity Charges', 'Primary Cost Category', 'Head Office', -8450),
 (24, 'Sales - Local', 'Primary Cost Category', 'Head Office', 24000),
 (30, 'Sales - Local', 'Departments', 'Sales Dept', 46000),
 (32, 'Basic Pay', 'Primary Cost Category', 'Anil Kumar', -36000),
 (32, 'Basic Pay', 'Primary Cost Category', 'Priya Nair', -26000),
 (36, 'Wages', 'Primary Cost Category', 'Pune Branch', -6000);

-- Professional Tax deducted from each employee in the payroll vouchers (200 a month each).
UPDATE tl_ledger SET `$IsCostCentresOn` = 'Yes' WHERE `$Name` = 'Professional Tax';
INSERT INTO tl_costentry (`$VoucherID`, `$LedgerName`, `$Category`, `$CostCentre`, `$Amount`) VALUES
 (9, 'Professional Tax', 'Primary Cost Category', 'Anil Kumar', 200),
 (9, 'Professional Tax', 'Primary Cost Category', 'Priya Nair', 200),
 (32, 'Professional Tax', 'Primary Cost Category', 'Anil Kumar', 200),
 (32, 'Professional Tax', 'Primary Cost Category', 'Priya Nair', 200);

-- The company's currency; the parties' country dialling code and contact person.
UPDATE tl_company SET `$CurrencyName` = '₹';
UPDATE tl_ledger SET `$LedgerCountryISDCode` = '+91' WHERE `$Parent` IN ('Sundry Debtors', 'Sundry Creditors');
UPDATE tl_ledger SET `$LedgerContact` = CASE `$Name` WHEN 'Alpha Retail' THEN 'Meena Joshi' WHEN 'Beta Stores' THEN 'Kiran Patel'
  WHEN 'Gamma Mart' THEN 'Sunil Deshmukh' WHEN 'Delta Enterprises' THEN 'Ravi Kulkarni' ELSE `$LedgerContact` END;

-- A second company loaded beside the first, not open: it is listed with the loaded companies here and
-- keeps its books in a database of its own (`company2`, the same tables), which the XML server reads
-- for the requests naming it (SVCURRENTCOMPANY). A few ledgers, some shared by name with the first
-- company, and a few vouchers of the same year.
INSERT INTO tl_company (`$Name`, `$CompanyNumber`, `$IsCurrent`, `$StartingFrom`, `$BooksFrom`, `$CurrentDate`,
  `$BasicCompanyFormalName`, `$_Name`, `$_DBName`, `$Address`, `$_Address1`, `$_Address2`, `$_Address3`, `$EMail`,
  `$StateName`, `$CountryName`, `$CurrencyName`, `$PINCode`, `$PhoneNumber`, `$IncomeTaxNumber`, `$GSTRegistrationType`,
  `$IsInventoryOn`, `$IsPayrollOn`)
VALUES ('Demo Services LLP', '10002', 'No', '2023-04-01', '2023-04-01', '2024-03-31',
  'Demo Services LLP', 'Demo Services LLP', '10002', '5 Park Street, Kolkata', '5 Park Street', 'Kolkata', '',
  'office@demoservices.example', 'West Bengal', 'India', '₹', '700016', '033-22004400', 'AAFFD5678K', 'Unregistered', 'No', 'No');

DROP DATABASE IF EXISTS company2;
CREATE DATABASE company2 CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE TABLE company2.tl_company LIKE tl_company;
CREATE TABLE company2.tl_group LIKE tl_group;
CREATE TABLE company2.tl_ledger LIKE tl_ledger;
CREATE TABLE company2.tl_openingbill LIKE tl_openingbill;
CREATE TABLE company2.tl_vouchertype LIKE tl_vouchertype;
CREATE TABLE company2.tl_voucher LIKE tl_voucher;
CREATE TABLE company2.tl_ledgerentry LIKE tl_ledgerentry;
CREATE TABLE company2.tl_inventoryentry LIKE tl_inventoryentry;
CREATE TABLE company2.tl_billentry LIKE tl_billentry;
CREATE TABLE company2.tl_costentry LIKE tl_costentry;
CREATE TABLE company2.tl_unit LIKE tl_unit;
CREATE TABLE company2.tl_stockgroup LIKE tl_stockgroup;
CREATE TABLE company2.tl_stockcategory LIKE tl_stockcategory;
CREATE TABLE company2.tl_godown LIKE tl_godown;
CREATE TABLE company2.tl_stockitem LIKE tl_stockitem;
CREATE TABLE company2.tl_costcategory LIKE tl_costcategory;
CREATE TABLE company2.tl_costcentre LIKE tl_costcentre;
CREATE TABLE company2.tl_taxclassification LIKE tl_taxclassification;
CREATE TABLE company2.tl_tdsrate LIKE tl_tdsrate;

-- In its own books the second company is the open one.
INSERT INTO company2.tl_company SELECT * FROM tl_company WHERE `$Name` = 'Demo Services LLP';
UPDATE company2.tl_company SET `$IsCurrent` = 'Yes';
INSERT INTO company2.tl_group SELECT * FROM tl_group WHERE `$IsReserved` = 'Yes';
INSERT INTO company2.tl_vouchertype SELECT * FROM tl_vouchertype WHERE `$Name` IN ('Sales', 'Receipt', 'Payment', 'Contra', 'Journal');
INSERT INTO company2.tl_godown (`$Name`) VALUES ('Main Location');
INSERT INTO company2.tl_costcategory (`$Name`) VALUES ('Primary Cost Category');

-- Opening balances; 'Profit & Loss A/c' carries the difference (no stock).
INSERT INTO company2.tl_ledger (`$Name`, `$Parent`, `$OpeningBalance`, `$IsBillWiseOn`, `$CountryName`) VALUES
 ('Profit & Loss A/c', '', 20000, 'No', 'India'),
 ('Cash', 'Cash-in-Hand', -15000, 'No', 'India'),
 ('ICICI Bank', 'Bank Accounts', -85000, 'No', 'India'),
 ('Partners Capital', 'Capital Account', 100000, 'No', 'India'),
 ('Alpha Retail', 'Sundry Debtors', -20000, 'Yes', 'India'),
 ('Consultancy Income', 'Sales Accounts', 0, 'No', 'India'),
 ('Rent', 'Indirect Expenses', 0, 'No', 'India'),
 ('Staff Salary', 'Indirect Expenses', 0, 'No', 'India');

INSERT INTO company2.tl_voucher (`$MasterID`, `$Date`, `$VoucherTypeName`, `$VoucherNumber`, `$PartyLedgerName`, `$Narration`, `$IsInvoice`) VALUES
 (1, '2023-05-10', 'Sales', '1', 'Alpha Retail', 'Consultancy for May', 'Yes'),
 (2, '2023-06-15', 'Receipt', '1', 'Alpha Retail', 'Received against invoice 1', 'No'),
 (3, '2023-07-01', 'Payment', '1', 'Rent', 'Office rent for July', 'No'),
 (4, '2023-09-30', 'Payment', '2', 'Staff Salary', 'Salaries for September', 'No'),
 (5, '2024-01-20', 'Contra', '1', 'Cash', 'Cash withdrawn', 'No');
UPDATE company2.tl_voucher SET `$EnteredBy` = 'admin', `$AlterID` = `$MasterID`, `$GUID` = CONCAT('services-', `$MasterID`);

INSERT INTO company2.tl_ledgerentry (`$VoucherID`, `$LineNo`, `$LedgerName`, `$Amount`) VALUES
 (1, 1, 'Alpha Retail', -50000), (1, 2, 'Consultancy Income', 50000),
 (2, 1, 'Alpha Retail', 40000), (2, 2, 'ICICI Bank', -40000),
 (3, 1, 'Rent', -12000), (3, 2, 'ICICI Bank', 12000),
 (4, 1, 'Staff Salary', -18000), (4, 2, 'ICICI Bank', 18000),
 (5, 1, 'Cash', -5000), (5, 2, 'ICICI Bank', 5000);

INSERT INTO company2.tl_billentry (`$VoucherID`, `$LedgerName`, `$BillType`, `$Name`, `$Amount`, `$CreditPeriod`) VALUES
 (1, 'Alpha Retail', 'New Ref', 'DS/1', -50000, 30),
 (2, 'Alpha Retail', 'Agst Ref', 'DS/1', 40000, 0);
