-- Stand-in for the accounting program's company data: the base tables of one sample company.
-- Read by the ODBC side (views.sql builds the collections the add-in selects from) and by the
-- XML/HTTP side (stubs/Accounting/XmlServer), which computes its reports from the same tables.
-- Conventions: amounts Dr < 0, Cr > 0; stock quantities positive; flags 'Yes'/'No'; missing text ''.
-- Names are `$Name` style like the columns the add-in selects; balances are never stored, the
-- views compute them from the vouchers.

CREATE TABLE tl_company (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$CompanyNumber` VARCHAR(20) NOT NULL DEFAULT '',
  `$IsCurrent` VARCHAR(3) NOT NULL DEFAULT 'No',           -- the company that is open
  `$StartingFrom` DATE NULL,                               -- financial year from
  `$BooksFrom` DATE NULL,
  `$CurrentDate` DATE NULL,                                -- the program's current date
  `$BasicCompanyFormalName` VARCHAR(255) NOT NULL DEFAULT '',
  `$_Name` VARCHAR(255) NOT NULL DEFAULT '',
  `$_DBName` VARCHAR(255) NOT NULL DEFAULT '',
  `$Address` VARCHAR(500) NOT NULL DEFAULT '',
  `$_Address1` VARCHAR(255) NOT NULL DEFAULT '',
  `$_Address2` VARCHAR(255) NOT NULL DEFAULT '',
  `$_Address3` VARCHAR(255) NOT NULL DEFAULT '',
  `$EMail` VARCHAR(255) NOT NULL DEFAULT '',
  `$StateName` VARCHAR(255) NOT NULL DEFAULT '',
  `$CountryName` VARCHAR(255) NOT NULL DEFAULT '',
  `$CurrencyName` VARCHAR(50) NOT NULL DEFAULT '',        -- base currency
  `$PINCode` VARCHAR(20) NOT NULL DEFAULT '',
  `$PhoneNumber` VARCHAR(255) NOT NULL DEFAULT '',
  `$MobileNumbers` VARCHAR(255) NOT NULL DEFAULT '',
  `$ConnectName` VARCHAR(255) NOT NULL DEFAULT '',
  `$CompanyContactPerson` VARCHAR(255) NOT NULL DEFAULT '',
  `$CompanyContactNumber` VARCHAR(255) NOT NULL DEFAULT '',
  `$TANumber` VARCHAR(255) NOT NULL DEFAULT '',
  `$IncomeTaxNumber` VARCHAR(255) NOT NULL DEFAULT '',
  `$GSTRegistrationNumber` VARCHAR(255) NOT NULL DEFAULT '',
  `$GSTRegistrationType` VARCHAR(255) NOT NULL DEFAULT '',
  `$GSTApplicableDate` DATE NULL,
  `$VatApplDate` DATE NULL,
  `$CompositeApplicableDate` DATE NULL,
  `$VATRegDate` DATE NULL,
  `$STRegDate` DATE NULL,
  `$CSTApplDate` DATE NULL,
  `$AuditedUpto` DATE NULL,
  `$StatutoryVersion` VARCHAR(255) NOT NULL DEFAULT '',
  `$UserAccountIds` VARCHAR(255) NOT NULL DEFAULT '',
  `$STOrgType` VARCHAR(255) NOT NULL DEFAULT '',
  `$STRegNumber` VARCHAR(255) NOT NULL DEFAULT '',
  `$STAssesseeCode` VARCHAR(255) NOT NULL DEFAULT '',
  `$STMajorService` VARCHAR(255) NOT NULL DEFAULT '',
  `$STDivisionCode` VARCHAR(255) NOT NULL DEFAULT '',
  `$STDivisionName` VARCHAR(255) NOT NULL DEFAULT '',
  `$STRangeCode` VARCHAR(255) NOT NULL DEFAULT '',
  `$STRangeName` VARCHAR(255) NOT NULL DEFAULT '',
  `$STCommrtCode` VARCHAR(255) NOT NULL DEFAULT '',
  `$STCommrtName` VARCHAR(255) NOT NULL DEFAULT '',
  `$STPremisesCodeNo` VARCHAR(255) NOT NULL DEFAULT '',
  `$VATDealerType` VARCHAR(255) NOT NULL DEFAULT '',
  `$VATPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$CSTPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$STPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$TDSPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$TCSPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$PFPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$PTPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$ESIPymtPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$VATPymtDueDate` DATE NULL,
  `$CSTPymtDueDate` DATE NULL,
  `$STPymtDueDate` DATE NULL,
  `$TDSPymtDueDate` DATE NULL,
  `$TCSPymtDueDate` DATE NULL,
  `$PFPymtDueDate` DATE NULL,
  `$PTPymtDueDate` DATE NULL,
  `$ESIPymtDueDate` DATE NULL,
  `$HSNCode` VARCHAR(50) NOT NULL DEFAULT '',
  `$HSNDescription` VARCHAR(255) NOT NULL DEFAULT '',
  `$IntegratedTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CentralTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$StateTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$Cess` DECIMAL(18,2) NOT NULL DEFAULT 0,
  -- features (F11) and security settings
  `$IsAccountingOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsInventoryOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsIntegrated` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsBillWiseOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsAllBillWiseOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsCostCentresOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsCostCategoryOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsStockCategoryOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsMultiGodownOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsPayrollOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsGSTOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsTDSOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsSalesOrdersOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsPurcOrdersOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsInvoicingOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsSecurityOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTallyAuditOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IndianVat` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsVATRegdDealer` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsVATCompositeDealer` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsAuditWorkingPaperOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsAuditCategoryOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBatchWiseOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsPerishableOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsMultiCurrencyOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsRevJrnlOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsRemindersOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsDCNoteOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsRejectionOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTrackingOn` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsExciseOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsChqPrintingOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$DiffActualQty` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$UseZeroEntries` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$AddlAmount` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBudgetsOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsServiceTaxOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsJobCostingOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTcsOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsExciseReportsOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsCompositeDealer` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBOMOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsDiscountsOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$CNoteAsInvoice` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$UsePriceLevels` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsInterestOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsAdvInterestOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$PurcAsInvoice` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$UseAutoCost` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$DNoteAsInvoice` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$PLasIncomeExpense` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$AllowinMobile` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsIndentOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsExciseMfgrTraderOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsPayrollStatOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsEntryTaxApplicable` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsProprietorship` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsYearWise` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsMultiAddressOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsEbankingOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsJobWorkOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsMaterialTransferOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsCostTrackingOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsDefPwdPolicyAltered` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBankingVchMigrated` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBeneficiaryCodeOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTransferModeOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBankingforCCOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsImpBankDetailsOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsApprovalOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsDisallowInEduMode` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsGSTClassifOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$EnablePwdPolicy` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$RestrictPwdReuse` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$ResetPwdOnFirstLogin` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$AllowPwdReset` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$NotifyOfExpiry` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$PwdLength` INT NOT NULL DEFAULT 0,
  `$LettersInPwd` INT NOT NULL DEFAULT 0,
  `$NumeralsInPwd` INT NOT NULL DEFAULT 0,
  `$SpclCharsInPwd` INT NOT NULL DEFAULT 0,
  `$PwdHistory` INT NOT NULL DEFAULT 0,
  `$PwdExpiry` INT NOT NULL DEFAULT 0,
  `$ExpiryNotifPeriod` INT NOT NULL DEFAULT 0
);

-- Account groups; primary groups have `$Parent` = ''.
CREATE TABLE tl_group (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$IsReserved` VARCHAR(3) NOT NULL DEFAULT 'No',          -- predefined group
  `$IsRevenue` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$AffectsGrossProfit` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsDeemedPositive` VARCHAR(3) NOT NULL DEFAULT 'No',    -- debit nature
  `$IsSubLedger` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsBillWiseOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsCostCentresOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$TrackNegativeBalances` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$SortPosition` INT NOT NULL DEFAULT 0,
  `$CreatedDate` DATE NULL,
  `$CreatedBy` VARCHAR(255) NOT NULL DEFAULT '',
  `$AlteredOn` DATE NULL,
  `$AlteredBy` VARCHAR(255) NOT NULL DEFAULT ''
);

-- Ledgers. `$OpeningBalance` at the start of the books (Dr < 0). Pay heads are ledgers with `$PayType` set.
CREATE TABLE tl_ledger (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$OpeningBalance` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$MailingName` VARCHAR(255) NOT NULL DEFAULT '',
  `$Address1` VARCHAR(255) NOT NULL DEFAULT '',
  `$Address2` VARCHAR(255) NOT NULL DEFAULT '',
  `$Address3` VARCHAR(255) NOT NULL DEFAULT '',
  `$LedStateName` VARCHAR(255) NOT NULL DEFAULT '',
  `$CountryName` VARCHAR(255) NOT NULL DEFAULT '',
  `$LedgerCountryISDCode` VARCHAR(10) NOT NULL DEFAULT '',
  `$PINCode` VARCHAR(20) NOT NULL DEFAULT '',
  `$LedgerContact` VARCHAR(255) NOT NULL DEFAULT '',
  `$LedgerPhone` VARCHAR(255) NOT NULL DEFAULT '',
  `$LedgerMobile` VARCHAR(255) NOT NULL DEFAULT '',
  `$LedgerFax` VARCHAR(255) NOT NULL DEFAULT '',
  `$EMail` VARCHAR(255) NOT NULL DEFAULT '',
  `$EmailCC` VARCHAR(255) NOT NULL DEFAULT '',
  `$Website` VARCHAR(255) NOT NULL DEFAULT '',
  `$IncomeTaxNumber` VARCHAR(20) NOT NULL DEFAULT '',     -- PAN
  `$NameonPan` VARCHAR(255) NOT NULL DEFAULT '',
  `$PANStatus` VARCHAR(50) NOT NULL DEFAULT '',
  `$PANApplicableFrom` DATE NULL,
  `$PartyGSTIN` VARCHAR(20) NOT NULL DEFAULT '',
  `$GSTRegistrationType` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTApplicable` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTType` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTTypeofSupply` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTDutyHead` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTNatureofSupply` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTAppropriateTo` VARCHAR(50) NOT NULL DEFAULT '',
  `$HSNCode` VARCHAR(50) NOT NULL DEFAULT '',
  `$HSNDescription` VARCHAR(255) NOT NULL DEFAULT '',
  `$IntegratedTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CentralTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$StateTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$Cess` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$VATDealerType` VARCHAR(50) NOT NULL DEFAULT '',
  `$VATApplicable` VARCHAR(50) NOT NULL DEFAULT '',
  `$VATTINNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$InterstateSTNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$RegistrationNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$IsBillWiseOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$BillCreditPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$IsCreditDaysChkOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$CreditLimit` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$OverRideCreditLimit` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsCostCentresOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsInterestOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$InterestOnBillwise` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$OverrideInterest` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTDSApplicable` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTCSApplicable` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTDSExpense` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$TDSDeducteeType` VARCHAR(50) NOT NULL DEFAULT '',
  `$DeducteeReference` VARCHAR(50) NOT NULL DEFAULT '',
  `$TDSRateName` VARCHAR(50) NOT NULL DEFAULT '',
  `$IseBankingEnabled` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$BankAccHolderName` VARCHAR(255) NOT NULL DEFAULT '',
  `$BankDetails` VARCHAR(255) NOT NULL DEFAULT '',
  `$IsRelatedParty` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$RelationType` VARCHAR(50) NOT NULL DEFAULT '',
  `$AffectsStock` VARCHAR(3) NOT NULL DEFAULT 'No',
  -- pay head fields (payroll)
  `$PayType` VARCHAR(50) NOT NULL DEFAULT '',
  `$PayStatType` VARCHAR(50) NOT NULL DEFAULT '',
  `$CalculationType` VARCHAR(50) NOT NULL DEFAULT '',
  `$CalculationPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$ComputationType` VARCHAR(50) NOT NULL DEFAULT '',
  `$AttendanceType` VARCHAR(50) NOT NULL DEFAULT '',
  `$LeaveType` VARCHAR(50) NOT NULL DEFAULT '',
  `$PayslipName` VARCHAR(255) NOT NULL DEFAULT '',
  `$RoundingMethod` VARCHAR(50) NOT NULL DEFAULT '',
  `$RoundingLimit` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$TaxType` VARCHAR(50) NOT NULL DEFAULT '',
  `$ITComponent` VARCHAR(50) NOT NULL DEFAULT '',
  `$ITNature` VARCHAR(50) NOT NULL DEFAULT '',
  `$IsTDSProjected` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$ShowinPayslip` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$UseForGratuity` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$ProfessionalTaxNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$CreatedDate` DATE NULL,
  `$CreatedBy` VARCHAR(255) NOT NULL DEFAULT '',
  `$AlteredOn` DATE NULL,
  `$AlteredBy` VARCHAR(255) NOT NULL DEFAULT ''
);

-- Opening bills of bill-wise ledgers (amount Dr < 0).
CREATE TABLE tl_openingbill (
  `$LedgerName` VARCHAR(255) NOT NULL,
  `$Name` VARCHAR(255) NOT NULL,                          -- bill reference
  `$Date` DATE NOT NULL,
  `$Amount` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CreditPeriod` INT NOT NULL DEFAULT 0                  -- days
);

-- Voucher types. `$Parent` is the base type (Sales, Purchase, Receipt, Payment, Contra, Journal,
-- Credit Note, Debit Note, Sales Order, Purchase Order, Stock Journal, Delivery Note, Receipt Note,
-- Memorandum, Payroll, Attendance ...); orders, memoranda, notes of goods and attendance post no ledger.
CREATE TABLE tl_vouchertype (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$MailingName` VARCHAR(255) NOT NULL DEFAULT '',
  `$NumberingMethod` VARCHAR(50) NOT NULL DEFAULT 'Automatic',
  `$BeginningNumber` INT NOT NULL DEFAULT 1,
  `$AffectsStock` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsTaxInvoice` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$PreventDuplicates` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$AsMfgJrnl` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$UseForExcise` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$UseForExciseTraderInvoice` VARCHAR(3) NOT NULL DEFAULT 'No'
);

-- Vouchers (one row each) and their entries.
CREATE TABLE tl_voucher (
  `$MasterID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `$Date` DATE NOT NULL,
  `$VoucherTypeName` VARCHAR(255) NOT NULL,
  `$VoucherNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$PartyLedgerName` VARCHAR(255) NOT NULL DEFAULT '',
  `$Narration` VARCHAR(1000) NOT NULL DEFAULT '',
  `$Reference` VARCHAR(255) NOT NULL DEFAULT '',
  `$ReferenceDate` DATE NULL,
  `$InstrumentNumber` VARCHAR(50) NOT NULL DEFAULT '',    -- cheque number
  `$InstrumentDate` DATE NULL,
  `$BasicPurchaseOrderNo` VARCHAR(255) NOT NULL DEFAULT '', -- order against which an invoice is made
  `$PartyGSTIN` VARCHAR(20) NOT NULL DEFAULT '',
  `$PlaceOfSupply` VARCHAR(255) NOT NULL DEFAULT '',
  `$EWayBillNo` VARCHAR(20) NOT NULL DEFAULT '',         -- e-way bill of the goods an invoice moves
  `$IsInvoice` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsCancelled` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsOptional` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$EnteredBy` VARCHAR(255) NOT NULL DEFAULT '',
  `$AlterID` INT NOT NULL DEFAULT 0,
  `$GUID` VARCHAR(100) NOT NULL DEFAULT ''
);

-- Ledger lines of a voucher: Dr < 0, Cr > 0; a voucher's lines add up to 0.
CREATE TABLE tl_ledgerentry (
  `$VoucherID` INT NOT NULL,                              -- tl_voucher.`$MasterID`
  `$LineNo` INT NOT NULL,
  `$LedgerName` VARCHAR(255) NOT NULL,
  `$Amount` DECIMAL(18,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (`$VoucherID`, `$LineNo`)
);

-- Stock lines of a voucher. `$IsDeemedPositive` = 'Yes' for stock coming in; `$Amount` signed like
-- the ledger line it sits under (purchase Dr < 0, sale Cr > 0); `$LedgerName` is that line's ledger.
CREATE TABLE tl_inventoryentry (
  `$VoucherID` INT NOT NULL,
  `$LineNo` INT NOT NULL,
  `$StockItemName` VARCHAR(255) NOT NULL,
  `$GodownName` VARCHAR(255) NOT NULL DEFAULT 'Main Location',
  `$LedgerName` VARCHAR(255) NOT NULL DEFAULT '',
  `$IsDeemedPositive` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$ActualQty` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `$BilledQty` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `$Rate` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$Amount` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$OrderDueDate` DATE NULL,
  PRIMARY KEY (`$VoucherID`, `$LineNo`)
);

-- Bill allocations of a voucher's ledger line (`$BillType`: New Ref, Agst Ref, Advance, On Account).
CREATE TABLE tl_billentry (
  `$VoucherID` INT NOT NULL,
  `$LedgerName` VARCHAR(255) NOT NULL,
  `$BillType` VARCHAR(20) NOT NULL DEFAULT 'New Ref',
  `$Name` VARCHAR(255) NOT NULL DEFAULT '',
  `$Amount` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CreditPeriod` INT NOT NULL DEFAULT 0
);

-- Cost-centre allocations of a voucher's ledger line.
CREATE TABLE tl_costentry (
  `$VoucherID` INT NOT NULL,
  `$LedgerName` VARCHAR(255) NOT NULL,
  `$Category` VARCHAR(255) NOT NULL DEFAULT 'Primary Cost Category',
  `$CostCentre` VARCHAR(255) NOT NULL,
  `$Amount` DECIMAL(18,2) NOT NULL DEFAULT 0
);

-- Attendance of employees (cost centres) in attendance vouchers, by attendance type.
CREATE TABLE tl_attendanceentry (
  `$VoucherID` INT NOT NULL,
  `$Name` VARCHAR(255) NOT NULL,
  `$AttendanceType` VARCHAR(255) NOT NULL,
  `$Value` DECIMAL(18,2) NOT NULL DEFAULT 0
);

-- Inventory masters.
CREATE TABLE tl_unit (
  `$Name` VARCHAR(50) NOT NULL PRIMARY KEY,
  `$FormalName` VARCHAR(255) NOT NULL DEFAULT '',
  `$DecimalPlaces` INT NOT NULL DEFAULT 0
);

CREATE TABLE tl_stockgroup (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$BaseUnits` VARCHAR(50) NOT NULL DEFAULT '',
  `$IsAddable` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$HSNCode` VARCHAR(50) NOT NULL DEFAULT '',
  `$HSNDescription` VARCHAR(255) NOT NULL DEFAULT '',
  `$IntegratedTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CentralTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$StateTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$Cess` DECIMAL(18,2) NOT NULL DEFAULT 0
);

CREATE TABLE tl_stockcategory (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT ''
);

CREATE TABLE tl_godown (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$Address` VARCHAR(500) NOT NULL DEFAULT '',
  `$TaxUnitName` VARCHAR(255) NOT NULL DEFAULT ''
);

-- Stock items; the opening stock (`$OpeningBalance` qty, `$OpeningValue` positive) lies in `$GodownName`.
CREATE TABLE tl_stockitem (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Category` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$BaseUnits` VARCHAR(50) NOT NULL DEFAULT '',
  `$AdditionalUnits` VARCHAR(50) NOT NULL DEFAULT '',
  `$GodownName` VARCHAR(255) NOT NULL DEFAULT 'Main Location',
  `$OpeningBalance` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `$OpeningRate` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$OpeningValue` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CostingMethod` VARCHAR(50) NOT NULL DEFAULT 'Avg. Cost',
  `$ValuationMethod` VARCHAR(50) NOT NULL DEFAULT 'Avg. Price',
  `$PriceLevel` VARCHAR(50) NOT NULL DEFAULT '',
  `$TaxClassificationName` VARCHAR(255) NOT NULL DEFAULT '',
  `$ExciseItemClassification` VARCHAR(255) NOT NULL DEFAULT '',
  `$GSTApplicable` VARCHAR(50) NOT NULL DEFAULT '',
  `$GSTTypeofSupply` VARCHAR(50) NOT NULL DEFAULT 'Goods',
  `$HSNCode` VARCHAR(50) NOT NULL DEFAULT '',
  `$HSNDescription` VARCHAR(255) NOT NULL DEFAULT '',
  `$IntegratedTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$CentralTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$StateTax` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$Cess` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$ReorderBase` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `$MinimumOrderBase` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `$ReOrderPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$MinOrderPeriod` VARCHAR(50) NOT NULL DEFAULT '',
  `$IsBatchWiseOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsPerishableOn` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IgnoreNegativeStock` VARCHAR(3) NOT NULL DEFAULT 'No'
);

-- Cost categories, cost centres; employees are cost centres with `$ForPayroll` = 'Yes'
-- (employee groups have `$IsEmployeeGroup` = 'Yes').
CREATE TABLE tl_costcategory (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$AllocateRevenue` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$AllocateNonRevenue` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$AffectsStock` VARCHAR(3) NOT NULL DEFAULT 'No'
);

CREATE TABLE tl_costcentre (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Category` VARCHAR(255) NOT NULL DEFAULT 'Primary Cost Category',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$AffectsStock` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$ForPayroll` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$ForJobCosting` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$IsEmployeeGroup` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$EmpDisplayName` VARCHAR(255) NOT NULL DEFAULT '',
  `$IdentityNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$DateOfBirth` DATE NULL,
  `$DateOfJoin` DATE NULL,
  `$DeactivationDate` DATE NULL,
  `$PFJoiningDate` DATE NULL,
  `$Designation` VARCHAR(255) NOT NULL DEFAULT '',
  `$Function` VARCHAR(255) NOT NULL DEFAULT '',
  `$Location` VARCHAR(255) NOT NULL DEFAULT '',
  `$Gender` VARCHAR(20) NOT NULL DEFAULT '',
  `$EmailID` VARCHAR(255) NOT NULL DEFAULT '',
  `$PANNumber` VARCHAR(20) NOT NULL DEFAULT '',
  `$PFAccountNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$FPFAccountNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$BankDetails` VARCHAR(255) NOT NULL DEFAULT '',
  `$BankAccountNumber` VARCHAR(50) NOT NULL DEFAULT '',
  `$BankBranch` VARCHAR(255) NOT NULL DEFAULT ''
);

-- Attendance and production types (payroll).
CREATE TABLE tl_attendancetype (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$AttendanceProductionType` VARCHAR(50) NOT NULL DEFAULT '',
  `$AttendancePeriod` VARCHAR(20) NOT NULL DEFAULT '',
  `$BaseUnits` VARCHAR(50) NOT NULL DEFAULT ''
);

-- Statutory masters (income-tax classifications, TDS rates).
CREATE TABLE tl_taxclassification (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Parent` VARCHAR(255) NOT NULL DEFAULT '',
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$Category` VARCHAR(255) NOT NULL DEFAULT '',
  `$TaxType` VARCHAR(50) NOT NULL DEFAULT '',
  `$Section` VARCHAR(50) NOT NULL DEFAULT '',
  `$ExemptionSection` VARCHAR(50) NOT NULL DEFAULT '',
  `$DeductionSection` VARCHAR(50) NOT NULL DEFAULT '',
  `$IsITExempted` VARCHAR(3) NOT NULL DEFAULT 'No'
);

CREATE TABLE tl_tdsrate (
  `$Name` VARCHAR(255) NOT NULL PRIMARY KEY,
  `$Alias` VARCHAR(255) NOT NULL DEFAULT '',
  `$SectionName` VARCHAR(50) NOT NULL DEFAULT '',
  `$TDSRateSection` VARCHAR(50) NOT NULL DEFAULT '',
  `$TdsRateChallanCode` VARCHAR(50) NOT NULL DEFAULT '',
  `$SingleBillLimit` DECIMAL(18,2) NOT NULL DEFAULT 0,
  `$IsActive` VARCHAR(3) NOT NULL DEFAULT 'Yes',
  `$IsForTCS` VARCHAR(3) NOT NULL DEFAULT 'No',
  `$Notes` VARCHAR(255) NOT NULL DEFAULT ''
);
