-- Stand-in for the accounting program's ODBC collections: views over the base tables of schema.sql,
-- named and labelled as the add-in selects them. Balances are computed from the vouchers.
-- "Balance" columns are balances at the end of the period named (Dr < 0, Cr > 0); $_PrimaryGroup
-- is the nearest predefined group (the group itself for a predefined one).

-- The open company's periods: the financial year from $StartingFrom, quarters around $CurrentDate.
CREATE VIEW tl_period AS
SELECT c.$Name AS CompanyName, c.$StartingFrom AS YearBeg,
       c.$StartingFrom + INTERVAL 1 YEAR - INTERVAL 1 DAY AS YearEnd,
       c.$StartingFrom - INTERVAL 1 YEAR AS PrevYearBeg,
       c.$StartingFrom - INTERVAL 1 DAY AS PrevYearEnd,
       MAKEDATE(YEAR(d.d), 1) + INTERVAL (QUARTER(d.d) - 1) QUARTER AS QuarterBeg,
       MAKEDATE(YEAR(d.d), 1) + INTERVAL QUARTER(d.d) QUARTER - INTERVAL 1 DAY AS QuarterEnd,
       MAKEDATE(YEAR(d.d), 1) + INTERVAL (QUARTER(d.d) - 2) QUARTER AS PrevQuarterBeg,
       MAKEDATE(YEAR(d.d), 1) + INTERVAL (QUARTER(d.d) - 1) QUARTER - INTERVAL 1 DAY AS PrevQuarterEnd,
       d.d AS CurrentDate
FROM tl_company c
JOIN (SELECT $Name, COALESCE($CurrentDate, $StartingFrom + INTERVAL 1 YEAR - INTERVAL 1 DAY) AS d FROM tl_company) d ON d.$Name = c.$Name
WHERE c.$Name = (SELECT $Name FROM tl_company ORDER BY $IsCurrent = 'Yes' DESC, $Name LIMIT 1);

-- Every group with each of its ancestors (Depth 0 = itself).
CREATE VIEW tl_groupchain AS
WITH RECURSIVE ch AS (
  SELECT $Name AS GroupName, $Name AS Ancestor, 0 AS Depth FROM tl_group
  UNION ALL
  SELECT ch.GroupName, g.$Parent, ch.Depth + 1 FROM ch JOIN tl_group g ON g.$Name = ch.Ancestor
  WHERE g.$Parent <> '' AND ch.Depth < 20)
SELECT GroupName, Ancestor, Depth FROM ch;

CREATE VIEW tl_groupprimary AS
SELECT ch.GroupName,
       (SELECT c2.Ancestor FROM tl_groupchain c2 JOIN tl_group g2 ON g2.$Name = c2.Ancestor
         WHERE c2.GroupName = ch.GroupName AND g2.$IsReserved = 'Yes' ORDER BY c2.Depth LIMIT 1) AS PrimaryGroup,
       (SELECT c3.Ancestor FROM tl_groupchain c3 WHERE c3.GroupName = ch.GroupName ORDER BY c3.Depth DESC LIMIT 1) AS TopGroup
FROM tl_groupchain ch WHERE ch.Depth = 0;

-- Ledger lines that post: not cancelled, not optional, not an order, memorandum or goods note.
CREATE VIEW tl_posting AS
SELECT e.$VoucherID AS VoucherID, v.$Date AS VchDate, e.$LedgerName AS LedgerName, e.$Amount AS Amount,
       EXISTS (SELECT 1 FROM tl_ledgerentry c JOIN tl_ledger cl ON cl.$Name = c.$LedgerName
               JOIN tl_groupprimary cp ON cp.GroupName = cl.$Parent
               WHERE c.$VoucherID = e.$VoucherID AND c.$LedgerName <> e.$LedgerName
                 AND cp.PrimaryGroup IN ('Cash-in-Hand', 'Bank Accounts', 'Bank OD A/c')) AS WithCash
FROM tl_ledgerentry e
JOIN tl_voucher v ON v.$MasterID = e.$VoucherID
LEFT JOIN tl_vouchertype t ON t.$Name = v.$VoucherTypeName
WHERE v.$IsCancelled <> 'Yes' AND v.$IsOptional <> 'Yes'
  AND COALESCE(t.$Parent, v.$VoucherTypeName) NOT IN
      ('Sales Order', 'Purchase Order', 'Memorandum', 'Delivery Note', 'Receipt Note', 'Rejections In',
       'Rejections Out', 'Physical Stock', 'Attendance');

CREATE VIEW tl_ledgerbal AS
SELECT l.$Name AS LedgerName,
       gp.PrimaryGroup, gp.TopGroup,
       l.$OpeningBalance AS Opening,
       l.$OpeningBalance + COALESCE(SUM(CASE WHEN p.VchDate <= pr.YearEnd THEN p.Amount END), 0) AS YearClosing,
       l.$OpeningBalance + COALESCE(SUM(p.Amount), 0) AS Closing,
       l.$OpeningBalance + COALESCE(SUM(CASE WHEN p.VchDate <= pr.QuarterEnd THEN p.Amount END), 0) AS QuarterClosing,
       l.$OpeningBalance + COALESCE(SUM(CASE WHEN p.VchDate <= pr.PrevQuarterEnd THEN p.Amount END), 0) AS PrevQuarterClosing,
       COALESCE(SUM(CASE WHEN p.Amount < 0 THEN p.Amount END), 0) AS DebitTotal,
       COALESCE(SUM(CASE WHEN p.Amount > 0 THEN p.Amount END), 0) AS CreditTotal,
       CASE WHEN gp.PrimaryGroup IN ('Cash-in-Hand', 'Bank Accounts', 'Bank OD A/c')
            THEN -COALESCE(SUM(CASE WHEN p.Amount < 0 THEN p.Amount END), 0)
            ELSE COALESCE(SUM(CASE WHEN p.WithCash AND p.Amount > 0 THEN p.Amount END), 0) END AS CashIn,
       CASE WHEN gp.PrimaryGroup IN ('Cash-in-Hand', 'Bank Accounts', 'Bank OD A/c')
            THEN -COALESCE(SUM(CASE WHEN p.Amount > 0 THEN p.Amount END), 0)
            ELSE COALESCE(SUM(CASE WHEN p.WithCash AND p.Amount < 0 THEN p.Amount END), 0) END AS CashOut
FROM tl_ledger l
LEFT JOIN tl_groupprimary gp ON gp.GroupName = l.$Parent
LEFT JOIN tl_posting p ON p.LedgerName = l.$Name
CROSS JOIN tl_period pr
GROUP BY l.$Name, gp.PrimaryGroup, gp.TopGroup, l.$OpeningBalance;

-- Ledger collections.
CREATE VIEW Ledger AS
SELECT l.*,
       COALESCE(b.PrimaryGroup, '') AS $_PrimaryGroup,
       COALESCE(g.$Parent, '') AS $_GrantParent,
       b.Closing AS $_ClosingBalance,
       b.YearClosing AS $_ThisYearBalance,
       b.Opening AS $_PrevYearBalance,
       b.QuarterClosing AS $_ThisQuarterBalance,
       b.PrevQuarterClosing AS $_PrevQuarterBalance,
       b.CashIn AS $_CashInFlow,
       b.CashOut AS $_CashOutFlow,
       COALESCE((SELECT SUM(be.$Amount) FROM tl_billentry be WHERE be.$LedgerName = l.$Name AND be.$BillType = 'On Account'), 0) AS $_OnAccountValue,
       l.$Alias AS $$Alias, l.$Alias AS $_FirstAlias,
       (SELECT c.$CurrencyName FROM tl_company c JOIN tl_period pr ON pr.CompanyName = c.$Name) AS $CurrencyName,
       CONCAT_WS(', ', NULLIF(l.$Address1, ''), NULLIF(l.$Address2, ''), NULLIF(l.$Address3, '')) AS $Address,
       l.$Address1 AS $_Address1, l.$Address2 AS $_Address2, l.$Address3 AS $_Address3, '' AS $_Address4, '' AS $_Address5,
       l.$HSNCode AS $_HSNCode, l.$HSNDescription AS $_HSNDescription, l.$IntegratedTax AS $_IntegratedTax,
       l.$CentralTax AS $_CentralTax, l.$StateTax AS $_StateTax, l.$Cess AS $_Cess,
       l.$GSTRegistrationType AS $GSTREgisterationType,
       IF(l.$GSTApplicable = 'Applicable', 'Yes', 'No') AS $IsGSTApplicable,
       l.$TDSDeducteeType AS $DeducteeType, l.$TDSDeducteeType AS $TDSDeducteeTypeMST,
       IF(l.$PayType <> '', 'Yes', 'No') AS $ForPayroll, 'No' AS $IsCostTrackingOn, 'No' AS $Audited,
       '' AS $CalculationBasis, '' AS $ServiceCategory,
       l.$CreatedDate AS $CreatedOn, l.$AlteredOn AS $UpdatedDateTime, 'No' AS $IsDeleted,
       'No' AS $IsSecurityOnWhenEntered, '' AS $ObjectUpdateAction, '' AS $TypeOfUpdateActivity, '' AS $_Performance
FROM tl_ledger l
JOIN tl_ledgerbal b ON b.LedgerName = l.$Name
LEFT JOIN tl_group g ON g.$Name = l.$Parent;

-- A ledger's pending bills (opening bills and bill allocations of its posted vouchers) past their due
-- date (bill date + credit period) at the current date: the amount they leave outstanding, unsigned.
CREATE VIEW tl_overduebills AS
SELECT b.LedgerName, ABS(SUM(b.Pending)) AS Overdue
FROM (SELECT u.LedgerName, SUM(u.Amount) AS Pending, MIN(u.BillDate) + INTERVAL MAX(u.CreditPeriod) DAY AS Due
      FROM (SELECT $LedgerName AS LedgerName, $Name AS Bill, $Date AS BillDate, $Amount AS Amount, $CreditPeriod AS CreditPeriod FROM tl_openingbill
            UNION ALL
            SELECT x.$LedgerName, x.$Name, v.$Date, x.$Amount, x.$CreditPeriod FROM tl_billentry x JOIN tl_voucher v ON v.$MasterID = x.$VoucherID
            WHERE x.$BillType <> 'On Account' AND x.$VoucherID IN (SELECT VoucherID FROM tl_posting)) u
      GROUP BY u.LedgerName, u.Bill) b
CROSS JOIN tl_period pr
WHERE b.Pending <> 0 AND b.Due < pr.CurrentDate
GROUP BY b.LedgerName;

-- The ledgers as Profile > Queries reads them: also their on-account value as $accountvalue and their overdue bills.
CREATE VIEW ListofAllLedgers AS
SELECT l.*, l.$_OnAccountValue AS $accountvalue, COALESCE(o.Overdue, 0) AS $Overduebills
FROM Ledger l LEFT JOIN tl_overduebills o ON o.LedgerName = l.$Name;
-- Ledgers under the expense groups (the primary revenue groups of debit nature) and their sub-groups.
CREATE VIEW LedgerUnderExpensesGroup AS
SELECT * FROM Ledger WHERE $Parent IN (SELECT ch.GroupName FROM tl_groupchain ch JOIN tl_group g ON g.$Name = ch.Ancestor
  WHERE g.$Parent = '' AND g.$IsRevenue = 'Yes' AND g.$IsDeemedPositive = 'Yes');
CREATE VIEW LedgerCostBreakup AS SELECT * FROM Ledger WHERE $IsCostCentresOn = 'Yes';
CREATE VIEW PayHead AS SELECT * FROM Ledger WHERE $PayType <> '';
CREATE VIEW PTComputation AS SELECT * FROM Ledger WHERE $PayStatType = 'Professional Tax';

-- Groups with the totals of the ledgers under them.
CREATE VIEW Groups AS
SELECT g.*,
       COALESCE(gp.PrimaryGroup, '') AS $_PrimaryGroup,
       COALESCE(pg.$Parent, '') AS $_GrandParent,
       COALESCE(t.Opening, 0) AS $OpeningBalance,
       COALESCE(t.Opening, 0) AS $_OpeningBalance,
       COALESCE(t.Closing, 0) AS $_ClosingBalance,
       COALESCE(t.YearClosing, 0) AS $_ThisYearBalance,
       COALESCE(t.Opening, 0) AS $_PrevYearBalance,
       COALESCE(t.QuarterClosing, 0) AS $_ThisQuarterBalance,
       COALESCE(t.PrevQuarterClosing, 0) AS $_PrevQuarterBalance,
       COALESCE(t.DebitOpening, 0) AS $_DebitOpeningBalance,
       COALESCE(t.CreditOpening, 0) AS $_CreditOpeningBalance,
       COALESCE(t.DebitTotal, 0) AS $_DebitTotals,
       COALESCE(t.CreditTotal, 0) AS $_CreditTotals,
       COALESCE(t.DebitClosing, 0) AS $_DebitClosingBalance,
       COALESCE(t.CreditClosing, 0) AS $_CreditClosingBalance,
       COALESCE(t.CashIn, 0) AS $_CashInFlow,
       COALESCE(t.CashOut, 0) AS $_CashOutFlow,
       0 AS $_OverdueBills,
       g.$IsReserved AS $_IsReserved, g.$IsBillWiseOn AS $_HasBillwise, g.$IsCostCentresOn AS $_HasCostCentres,
       g.$Alias AS $$Alias, 'No' AS $IsDeleted, 'No' AS $IsSecurityOnWhenEntered, '' AS $ObjectUpdateAction,
       '' AS $TypeOfUpdateActivity, g.$AlteredOn AS $UpdatedDateTime
FROM tl_group g
LEFT JOIN tl_groupprimary gp ON gp.GroupName = g.$Name
LEFT JOIN tl_group pg ON pg.$Name = g.$Parent
LEFT JOIN (
  SELECT ch.Ancestor AS GroupName, SUM(b.Opening) AS Opening, SUM(b.Closing) AS Closing, SUM(b.YearClosing) AS YearClosing,
         SUM(b.QuarterClosing) AS QuarterClosing, SUM(b.PrevQuarterClosing) AS PrevQuarterClosing,
         SUM(LEAST(b.Opening, 0)) AS DebitOpening, SUM(GREATEST(b.Opening, 0)) AS CreditOpening,
         SUM(b.DebitTotal) AS DebitTotal, SUM(b.CreditTotal) AS CreditTotal,
         SUM(LEAST(b.Closing, 0)) AS DebitClosing, SUM(GREATEST(b.Closing, 0)) AS CreditClosing,
         SUM(b.CashIn) AS CashIn, SUM(b.CashOut) AS CashOut
  FROM tl_ledger l JOIN tl_ledgerbal b ON b.LedgerName = l.$Name
  JOIN tl_groupchain ch ON ch.GroupName = l.$Parent
  GROUP BY ch.Ancestor) t ON t.GroupName = g.$Name;

-- Voucher types with their counts.
CREATE VIEW VoucherType AS
SELECT t.*,
       (SELECT COUNT(*) FROM tl_voucher v WHERE v.$VoucherTypeName = t.$Name AND v.$IsCancelled <> 'Yes') AS $_TotalVouchers,
       (SELECT COUNT(*) FROM tl_voucher v WHERE v.$VoucherTypeName = t.$Name AND v.$IsCancelled = 'Yes') AS $_CancelledVouchers,
       COALESCE((SELECT MAX(CAST(v.$VoucherNumber AS UNSIGNED)) FROM tl_voucher v WHERE v.$VoucherTypeName = t.$Name), 0) AS $LastNumber,
       t.$Alias AS $$Alias, 0 AS $_ClosingBalance, '' AS $_PrimaryGroup, 0 AS $OpeningBalance
FROM tl_vouchertype t;

-- Stock movements that count: like tl_posting, but goods notes move stock too.
CREATE VIEW tl_stockmove AS
SELECT i.$StockItemName AS ItemName, i.$GodownName AS GodownName, v.$Date AS VchDate,
       COALESCE(t.$Parent, v.$VoucherTypeName) AS BaseType, v.$PartyLedgerName AS Party,
       IF(i.$IsDeemedPositive = 'Yes', i.$ActualQty, 0) AS InQty,
       IF(i.$IsDeemedPositive = 'Yes', 0, i.$ActualQty) AS OutQty,
       IF(i.$IsDeemedPositive = 'Yes', ABS(i.$Amount), 0) AS InValue,
       IF(i.$IsDeemedPositive = 'Yes', 0, ABS(i.$Amount)) AS OutValue,
       i.$Rate AS Rate, i.$ActualQty AS Qty, i.$Amount AS Amount
FROM tl_inventoryentry i
JOIN tl_voucher v ON v.$MasterID = i.$VoucherID
LEFT JOIN tl_vouchertype t ON t.$Name = v.$VoucherTypeName
WHERE v.$IsCancelled <> 'Yes' AND v.$IsOptional <> 'Yes'
  AND COALESCE(t.$Parent, v.$VoucherTypeName) NOT IN ('Sales Order', 'Purchase Order', 'Memorandum', 'Physical Stock');

-- Per item and godown: opening and movements; the closing value is at the item's average cost.
CREATE VIEW tl_itemgodown AS
SELECT x.ItemName, x.GodownName,
       SUM(x.OpenQty) AS OpenQty, SUM(x.OpenValue) AS OpenValue,
       SUM(x.InQty) AS InQty, SUM(x.OutQty) AS OutQty, SUM(x.InValue) AS InValue, SUM(x.OutValue) AS OutValue,
       SUM(x.QuarterNet) AS QuarterNet, SUM(x.PrevQuarterNet) AS PrevQuarterNet
FROM (
  SELECT $Name AS ItemName, $GodownName AS GodownName, $OpeningBalance AS OpenQty, $OpeningValue AS OpenValue,
         0 AS InQty, 0 AS OutQty, 0 AS InValue, 0 AS OutValue, 0 AS QuarterNet, 0 AS PrevQuarterNet
  FROM tl_stockitem
  UNION ALL
  SELECT m.ItemName, m.GodownName, 0, 0, m.InQty, m.OutQty, m.InValue, m.OutValue,
         IF(m.VchDate > pr.QuarterEnd, m.InQty - m.OutQty, 0), IF(m.VchDate > pr.PrevQuarterEnd, m.InQty - m.OutQty, 0)
  FROM tl_stockmove m CROSS JOIN tl_period pr) x
GROUP BY x.ItemName, x.GodownName;

CREATE VIEW tl_itembal AS
SELECT ig.ItemName, SUM(ig.OpenQty) AS OpenQty, SUM(ig.OpenValue) AS OpenValue, SUM(ig.InQty) AS InQty,
       SUM(ig.OutQty) AS OutQty, SUM(ig.InValue) AS InValue, SUM(ig.OutValue) AS OutValue,
       SUM(ig.OpenQty + ig.InQty - ig.OutQty) AS CloseQty,
       SUM(ig.QuarterNet) AS QuarterNet, SUM(ig.PrevQuarterNet) AS PrevQuarterNet,
       ROUND(IF(SUM(ig.OpenQty + ig.InQty) = 0, 0, SUM(ig.OpenValue + ig.InValue) / SUM(ig.OpenQty + ig.InQty)), 2) AS AvgCost
FROM tl_itemgodown ig GROUP BY ig.ItemName;

CREATE VIEW StockItem AS
SELECT s.*,
       b.CloseQty AS $_ClosingBalance,
       b.AvgCost AS $_ClosingRate,
       ROUND(b.CloseQty * b.AvgCost, 2) AS $_ClosingValue,
       b.InQty AS $_InwardQuantity, b.OutQty AS $_OutwardQuantity,
       b.InValue AS $_InwardValue, b.OutValue AS $_OutwardValue,
       ROUND(b.OpenValue + b.InValue - b.CloseQty * b.AvgCost, 2) AS $_Consumption,
       b.OpenQty AS $_OpeningBalance, b.OpenValue AS $_OpeningValue,
       b.OutQty AS $_CreditTotals, b.InQty AS $_DebitTotals,
       b.CloseQty AS $_ThisYearBalance, b.OpenQty AS $_PrevYearBalance,
       b.CloseQty - b.QuarterNet AS $_ThisQuarterBalance, b.CloseQty - b.PrevQuarterNet AS $_PrevQuarterBalance,
       (SELECT m.VchDate FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Sales' ORDER BY m.VchDate DESC LIMIT 1) AS $_LastSaleDate,
       COALESCE((SELECT m.Party FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Sales' ORDER BY m.VchDate DESC LIMIT 1), '') AS $_LastSaleParty,
       COALESCE((SELECT m.Rate FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Sales' ORDER BY m.VchDate DESC LIMIT 1), 0) AS $_LastSalePrice,
       COALESCE((SELECT m.Qty FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Sales' ORDER BY m.VchDate DESC LIMIT 1), 0) AS $_LastSaleQty,
       (SELECT m.VchDate FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Purchase' ORDER BY m.VchDate DESC LIMIT 1) AS $_LastPurcDate,
       COALESCE((SELECT m.Party FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Purchase' ORDER BY m.VchDate DESC LIMIT 1), '') AS $_LastPurcParty,
       COALESCE((SELECT m.Rate FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Purchase' ORDER BY m.VchDate DESC LIMIT 1), 0) AS $_LastPurcPrice,
       COALESCE((SELECT ABS(m.Amount) FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Purchase' ORDER BY m.VchDate DESC LIMIT 1), 0) AS $_LastPurcCost,
       COALESCE((SELECT m.Qty FROM tl_stockmove m WHERE m.ItemName = s.$Name AND m.BaseType = 'Purchase' ORDER BY m.VchDate DESC LIMIT 1), 0) AS $_LastPurcQty,
       s.$OpeningBalance AS $BasicQty, s.$OpeningValue AS $BasicValue,
       ROUND(b.CloseQty * b.AvgCost, 2) AS $accountvalue,
       s.$Parent AS $_PrimaryGroup, s.$BaseUnits AS $_BaseUnits, s.$Alias AS $$Alias,
       s.$HSNCode AS $_HSNCode, s.$HSNDescription AS $_HSNDescription, s.$IntegratedTax AS $_IntegratedTax,
       s.$CentralTax AS $_CentralTax, s.$StateTax AS $_StateTax, s.$Cess AS $_Cess,
       'No' AS $ReOrderAsHigher, 'No' AS $MinOrderAsHigher, '' AS $ReOrderPeriodLength, '' AS $MinOrderPeriodLength,
       0 AS $MinOrderRoundLimit, 'No' AS $IsBillWiseOn, '' AS $BasicTariffType, '' AS $VatBaseUnit, '' AS $VatCommodity,
       'Yes' AS $AsOriginal, 'No' AS $AllowUseofExpiredItems, NULL AS $HasMfgDate, 'No' AS $IgnoreBatches,
       'No' AS $IgnoreGodowns, 'No' AS $IgnorePhysicalDifference, 'Yes' AS $IsAddable, 'No' AS $TreatPurchasesasConsumed,
       'No' AS $TreatRejectsasScrap, 'No' AS $TreatSalesasManufactured,
       'No' AS $IsDeleted, 'No' AS $IsSecurityOnWhenEntered, '' AS $ObjectUpdateAction, '' AS $TypeOfUpdateActivity,
       NULL AS $UpdatedDateTime
FROM tl_stockitem s JOIN tl_itembal b ON b.ItemName = s.$Name;

CREATE VIEW ListofStockItems AS SELECT * FROM StockItem;
CREATE VIEW ItemMovementAnalysis AS SELECT * FROM StockItem;
CREATE VIEW ExciseMfgrExcisableItemList AS SELECT * FROM StockItem;
CREATE VIEW PriceList AS SELECT * FROM StockItem;

-- Stock groups with the totals of the items under them (and under their sub-groups).
CREATE VIEW tl_stockgroupchain AS
WITH RECURSIVE ch AS (
  SELECT $Name AS GroupName, $Name AS Ancestor, 0 AS Depth FROM tl_stockgroup
  UNION ALL
  SELECT ch.GroupName, g.$Parent, ch.Depth + 1 FROM ch JOIN tl_stockgroup g ON g.$Name = ch.Ancestor
  WHERE g.$Parent <> '' AND ch.Depth < 20)
SELECT GroupName, Ancestor FROM ch;

CREATE VIEW StockGroup AS
SELECT g.*,
       g.$BaseUnits AS $_BaseUnits, g.$HSNCode AS $_HSNCode, g.$HSNDescription AS $_HSNDescription,
       g.$IntegratedTax AS $_IntegratedTax, g.$CentralTax AS $_CentralTax, g.$StateTax AS $_StateTax, g.$Cess AS $_Cess,
       COALESCE(SUM(i.$_OpeningBalance), 0) AS $_OpeningBalance, COALESCE(SUM(i.$_OpeningValue), 0) AS $_OpeningValue,
       COALESCE(SUM(i.$_InwardQuantity), 0) AS $_InwardQuantity, COALESCE(SUM(i.$_InwardValue), 0) AS $_InwardValue,
       COALESCE(SUM(i.$_OutwardQuantity), 0) AS $_OutwardQuantity, COALESCE(SUM(i.$_OutwardValue), 0) AS $_OutwardValue,
       COALESCE(SUM(i.$_ClosingBalance), 0) AS $_ClosingBalance, COALESCE(SUM(i.$_ClosingValue), 0) AS $_ClosingValue,
       COALESCE(SUM(i.$_Consumption), 0) AS $_Consumption, COALESCE(SUM(i.$_ClosingBalance), 0) AS $_ThisYearBalance,
       g.$Alias AS $$Alias, 'No' AS $IsDeleted, 'No' AS $IsSecurityOnWhenEntered, '' AS $ObjectUpdateAction,
       '' AS $TypeOfUpdateActivity, NULL AS $UpdatedDateTime
FROM tl_stockgroup g
LEFT JOIN tl_stockgroupchain ch ON ch.Ancestor = g.$Name
LEFT JOIN StockItem i ON i.$Parent = ch.GroupName
GROUP BY g.$Name;

CREATE VIEW CategoryAnalysis AS
SELECT c.*, 'Yes' AS $AsOriginal, '' AS $Type, '' AS $_PrimaryGroup, '' AS $BillCreditPeriod, c.$Alias AS $$Alias,
       COALESCE(SUM(i.$_OpeningBalance), 0) AS $_OpeningBalance, COALESCE(SUM(i.$_OpeningValue), 0) AS $_OpeningValue,
       COALESCE(SUM(i.$_InwardQuantity), 0) AS $_DebitTotals, COALESCE(SUM(i.$_InwardValue), 0) AS $_InwardValue,
       COALESCE(SUM(i.$_OutwardQuantity), 0) AS $_CreditTotals, COALESCE(SUM(i.$_OutwardValue), 0) AS $_OutwardValue,
       COALESCE(SUM(i.$_ClosingBalance), 0) AS $_ClosingBalance, COALESCE(SUM(i.$_ClosingValue), 0) AS $_ClosingValue,
       COALESCE(SUM(i.$_ThisYearBalance), 0) AS $_ThisYearBalance, COALESCE(SUM(i.$_PrevYearBalance), 0) AS $_PrevYearBalance,
       COALESCE(SUM(i.$_ThisQuarterBalance), 0) AS $_ThisQuarterBalance, COALESCE(SUM(i.$_PrevQuarterBalance), 0) AS $_PrevQuarterBalance
FROM tl_stockcategory c LEFT JOIN StockItem i ON i.$Category = c.$Name
GROUP BY c.$Name;

CREATE VIEW ListofGodowns AS
SELECT d.*, '' AS $ExciseRegistrationType, '' AS $ExciseManufacturerType, d.$Alias AS $$Alias, 0 AS $Overduebills,
       COALESCE(SUM(ig.OpenQty), 0) AS $_OpeningBalance, COALESCE(SUM(ig.OpenValue), 0) AS $_OpeningValue,
       COALESCE(SUM(ig.InQty), 0) AS $_DebitTotals, COALESCE(SUM(ig.InValue), 0) AS $_InwardValue,
       COALESCE(SUM(ig.OutQty), 0) AS $_CreditTotals, COALESCE(SUM(ig.OutValue), 0) AS $_OutwardValue,
       COALESCE(SUM(ig.OpenQty + ig.InQty - ig.OutQty), 0) AS $_ClosingBalance,
       COALESCE(ROUND(SUM((ig.OpenQty + ig.InQty - ig.OutQty) * b.AvgCost), 2), 0) AS $_ClosingValue,
       COALESCE(SUM(ig.OpenQty + ig.InQty - ig.OutQty), 0) AS $_ThisYearBalance,
       COALESCE(SUM(ig.OpenQty), 0) AS $_PrevYearBalance,
       COALESCE(SUM(ig.OpenQty + ig.InQty - ig.OutQty - ig.QuarterNet), 0) AS $_ThisQuarterBalance,
       COALESCE(SUM(ig.OpenQty + ig.InQty - ig.OutQty - ig.PrevQuarterNet), 0) AS $_PrevQuarterBalance
FROM tl_godown d
LEFT JOIN tl_itemgodown ig ON ig.GodownName = d.$Name
LEFT JOIN tl_itembal b ON b.ItemName = ig.ItemName
GROUP BY d.$Name;

CREATE VIEW Unit AS SELECT * FROM tl_unit;

-- Cost categories and centres; employees.
CREATE VIEW CostCategory AS
SELECT c.*, 0 AS $_OpeningBalance,
       COALESCE((SELECT SUM(e.$Amount) FROM tl_costentry e JOIN tl_voucher v ON v.$MasterID = e.$VoucherID
                 WHERE e.$Category = c.$Name AND v.$IsCancelled <> 'Yes'), 0) AS $_ClosingBalance,
       COALESCE((SELECT SUM(e.$Amount) FROM tl_costentry e JOIN tl_voucher v ON v.$MasterID = e.$VoucherID
                 WHERE e.$Category = c.$Name AND v.$IsCancelled <> 'Yes' AND e.$Amount > 0), 0) AS $_CreditTotals,
       COALESCE((SELECT SUM(e.$Amount) FROM tl_costentry e JOIN tl_voucher v ON v.$MasterID = e.$VoucherID
                 WHERE e.$Category = c.$Name AND v.$IsCancelled <> 'Yes' AND e.$Amount < 0), 0) AS $_DebitTotals,
       (SELECT COUNT(*) FROM tl_costcategory c2 WHERE c2.$Name <= c.$Name) AS $Alterid,
       '' AS $Parent, c.$Alias AS $$Alias, '' AS $_PrimaryGroup, 'Yes' AS $IsCostCentresOn
FROM tl_costcategory c;

CREATE VIEW CostCentreBreakup AS
SELECT c.*, (SELECT COUNT(*) FROM tl_costcentre c2 WHERE c2.$Name <= c.$Name) AS $Alterid,
       c.$Alias AS $$Alias, '' AS $_PrimaryGroup, 'No' AS $IsRelatedParty, '' AS $_Performance
FROM tl_costcentre c;
CREATE VIEW AllCostCentre AS SELECT * FROM CostCentreBreakup;
CREATE VIEW Employees AS SELECT * FROM CostCentreBreakup WHERE $ForPayroll = 'Yes' AND $IsEmployeeGroup = 'No';

-- Statutory masters.
CREATE VIEW IncomeTaxClassificationList AS
SELECT t.*, t.$Alias AS $$Alias, '' AS $_Performance, '' AS $_PrimaryGroup FROM tl_taxclassification t;
CREATE VIEW TDSRate AS
SELECT t.*, (SELECT COUNT(*) FROM tl_tdsrate t2 WHERE t2.$Name <= t.$Name) AS $Alterid, 'Yes' AS $AsOriginal,
       'No' AS $MarkforDeletion, t.$Alias AS $$Alias, '' AS $_PrimaryGroup, '' AS $IncomeTaxNumber, '' AS $NameonPan,
       '' AS $Parent
FROM tl_tdsrate t;

-- Obsolete service-tax and excise collections: no rows.
CREATE VIEW STCategory AS
SELECT '' AS $Name, '' AS $DisplayName, '' AS $CategoryCode, '' AS $AccountingCode, '' AS $PenaltyCode FROM DUAL WHERE 1 = 0;
CREATE VIEW STXCatTrTemp AS
SELECT '' AS $Category, CAST(NULL AS DATE) AS $Date, '' AS $Expenses, '' AS $NatureofService, '' AS $PartyLedger,
       '' AS $ServiceTaxLiabilityType, '' AS $TaxType FROM DUAL WHERE 1 = 0;
CREATE VIEW ExciseDutyClassification AS
SELECT '' AS $Name, '' AS $BasicTypeOfDuty, '' AS $PreviousName, '' AS $DisplayName, '' AS $MethodOfCalculation,
       '' AS $DutyCode, '' AS $DutyCalculationMethod, '' AS $DutyType FROM DUAL WHERE 1 = 0;

-- Companies: every company loaded, the open one last; StatCompanyOperations is the open one (exactly one row).
CREATE VIEW Company AS
SELECT c.*,
       c.$StartingFrom AS $_ThisYearBeg,
       c.$StartingFrom + INTERVAL 1 YEAR - INTERVAL 1 DAY AS $_ThisYearEnd,
       c.$StartingFrom - INTERVAL 1 YEAR AS $_PrevYearBeg,
       c.$StartingFrom - INTERVAL 1 DAY AS $_PrevYearEnd,
       pr.QuarterBeg AS $_ThisQuarterBeg, pr.QuarterEnd AS $_ThisQuarterEnd,
       pr.PrevQuarterBeg AS $_PrevQuarterBeg, pr.PrevQuarterEnd AS $_PrevQuarterEnd,
       c.$HSNCode AS $_HSNCode, c.$HSNDescription AS $_HSNDescription, c.$IntegratedTax AS $_IntegratedTax,
       c.$CentralTax AS $_CentralTax, c.$StateTax AS $_StateTax, c.$Cess AS $_Cess
FROM tl_company c CROSS JOIN tl_period pr
ORDER BY c.$Name = pr.CompanyName, c.$Name;
CREATE VIEW ListOfCompanies AS SELECT * FROM Company;
CREATE VIEW StatCompanyOperations AS SELECT * FROM Company WHERE $Name = (SELECT CompanyName FROM tl_period);
