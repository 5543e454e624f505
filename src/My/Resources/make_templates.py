#!/usr/bin/env python3
"""Makes the import, conversion and Schedule-III templates of My.Resources (run from this folder).

Each workbook holds the sheets and heading row that its job reads: the Import > Masters and
Vouchers templates the headings Frm_importIntegratedMasters and Frm_ImportIntegratedVouchers
look for (mandatory headings in red, the colour their checks read), the Data Conversion formats
the columns their conversion form maps. A sample-data workbook adds rows that import into the
sample company (or convert with their job); ready-to-fill and empty templates hold the headings.
"""
import datetime
import zipfile
from xml.sax.saxutils import escape

RED = object()  # marks a mandatory heading


class F(str):
    """A formula cell."""


def cell(ref, value, style=0):
    s = ' s="%d"' % style if style else ''
    if value is None or value == '':
        return ''
    if isinstance(value, F):
        return '<c r="%s"%s><f>%s</f></c>' % (ref, s, escape(value))
    if isinstance(value, datetime.date):
        return '<c r="%s" s="2"><v>%d</v></c>' % (ref, (value - datetime.date(1899, 12, 30)).days)
    if isinstance(value, (int, float)):
        return '<c r="%s"%s><v>%s</v></c>' % (ref, s, value)
    return '<c r="%s"%s t="inlineStr"><is><t>%s</t></is></c>' % (ref, s, escape(value))


def col(i):
    name = ''
    while i:
        i, r = divmod(i - 1, 26)
        name = chr(65 + r) + name
    return name


def sheet_xml(heads, rows):
    out = []
    for r, values in enumerate([heads] + rows, 1):
        cells = []
        for c, v in enumerate(values, 1):
            style = 0
            if r == 1 and isinstance(v, tuple):
                v, style = v[0], 1
            cells.append(cell(col(c) + str(r), v, style))
        if ''.join(cells):
            out.append('<row r="%d">%s</row>' % (r, ''.join(cells)))
    return ('<?xml version="1.0" encoding="UTF-8" standalone="yes"?><worksheet xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main">'
            '<sheetData>%s</sheetData></worksheet>' % ''.join(out))


def write(name, sheets, sample):
    decl = '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
    n = len(sheets)
    files = {
        '[Content_Types].xml': decl + '<Types xmlns="http://schemas.openxmlformats.org/package/2006/content-types"><Default Extension="rels" ContentType="application/vnd.openxmlformats-package.relationships+xml"/><Default Extension="xml" ContentType="application/xml"/><Override PartName="/xl/workbook.xml" ContentType="application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml"/><Override PartName="/xl/styles.xml" ContentType="application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml"/>'
        + ''.join('<Override PartName="/xl/worksheets/sheet%d.xml" ContentType="application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml"/>' % i for i in range(1, n + 1)) + '</Types>',
        '_rels/.rels': decl + '<Relationships xmlns="http://schemas.openxmlformats.org/package/2006/relationships"><Relationship Id="rId1" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument" Target="xl/workbook.xml"/></Relationships>',
    }
    for i, (_, heads, rows) in enumerate(sheets, 1):
        files['xl/worksheets/sheet%d.xml' % i] = sheet_xml(heads, rows if sample else [])
    files['xl/workbook.xml'] = decl + '<workbook xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main" xmlns:r="http://schemas.openxmlformats.org/officeDocument/2006/relationships"><sheets>' + ''.join(
        '<sheet name="%s" sheetId="%d" r:id="rId%d"/>' % (escape(s[0]), i, i) for i, s in enumerate(sheets, 1)) + '</sheets></workbook>'
    files['xl/_rels/workbook.xml.rels'] = decl + '<Relationships xmlns="http://schemas.openxmlformats.org/package/2006/relationships">' + ''.join(
        '<Relationship Id="rId%d" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet" Target="worksheets/sheet%d.xml"/>' % (i, i) for i in range(1, n + 1)) + (
        '<Relationship Id="rId%d" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles" Target="styles.xml"/></Relationships>' % (n + 1))
    # Style 1: a mandatory heading (red); style 2, in workbooks with dates: a date (format 14).
    dates = sample and any(isinstance(v, datetime.date) for _, _, rows in sheets for row in rows for v in row)
    xfs = '<cellXfs count="3"><xf/><xf fontId="1" applyFont="1"/><xf numFmtId="14" applyNumberFormat="1"/></cellXfs>' if dates else '<cellXfs count="2"><xf/><xf fontId="1" applyFont="1"/></cellXfs>'
    files['xl/styles.xml'] = decl + '<styleSheet xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main"><fonts count="2"><font><sz val="11"/><name val="Calibri"/></font><font><sz val="11"/><color rgb="FFFF0000"/><name val="Calibri"/></font></fonts><fills count="2"><fill><patternFill patternType="none"/></fill><fill><patternFill patternType="gray125"/></fill></fills><borders count="1"><border/></borders><cellStyleXfs count="1"><xf/></cellStyleXfs>' + xfs + '</styleSheet>'
    with zipfile.ZipFile(name + '.xlsx', 'w', zipfile.ZIP_DEFLATED) as z:
        for path, text in files.items():
            info = zipfile.ZipInfo(path, (2026, 12, 16, 2, 28, 10))
            info.external_attr = 0o600 << 16
            z.writestr(info, text, zipfile.ZIP_DEFLATED)


def m(h):
    """A mandatory (red) heading."""
    return (h,)


def both(sample, blank, sheets):
    """A sample-data workbook and its ready-to-fill twin (headings only)."""
    write(sample, sheets, True)
    write(blank, sheets, False)


# ---- Import > Masters (Frm_importIntegratedMasters and the forms it hands each sheet to) ----
LEDGERS = ('Ledgers', [m('Ledger Name'), m('Parent'), 'Opening Balance', 'Dr/Cr'],
           [['Kappa Traders', 'Sundry Debtors', 5000, 'Dr'], ['Lambda Supplies', 'Sundry Creditors', 5000, 'Cr']])
# Frm_ImportCostCentres: name, parent ("Primary" at the top), category, alias.
COSTCENTRES = ('CostCentre', [m('Cost Centre Name'), m('Parent'), m('Category'), 'Alias'],
               [['Mumbai Depot', 'Primary', 'Primary Cost Category', ''], ['Marketing Dept', 'Primary', 'Departments', '']])
# Frm_BillWiseUpdateLedgers: C1 must read IsBillWiseOn; credit period in days.
BILLWISE = ('BillWise', [m('Ledger Name'), m('Parent'), m('IsBillWiseOn'), 'Credit Period'],
            [['Loan from Director', 'Unsecured Loans', 'Yes', 90], ['Security Deposit - Rent', 'Deposits (Asset)', 'Yes', 30]])
# Frm_Stock_Items: name, stock group, category, unit, alias, godown, opening quantity, rate and value.
STOCKITEMS = ('StockItems', [m('Stock Item Name'), m('Stock Group'), 'Category', m('Unit'), 'Alias', 'Godown', 'Opening Qty', 'Opening Rate', 'Opening Value'],
              [['Wireless Mouse', 'Accessories', 'Standard', 'Nos', '', 'Main Location', '', '', ''],
               ['Bluetooth Speaker', 'Electronics', 'Premium', 'Nos', '', 'Main Location', '', '', '']])
# Frm_ImportCostCategory: attendance types (name, parent, type, period, unit) and employees
# (name, employee group, cost category, mailing name, display name).
ATTENDANCETYPES = ('AttendanceTypes', [m('Attendance Type Name'), m('Parent'), 'Attendance Type', 'Period', 'Unit'],
                   [['Sick Leave', 'Primary', 'Attendance / Leave with Pay', 'Days', ''], ['Overtime Hours', 'Primary', 'Production', '', 'Hrs']])
EMPLOYEES = ('Employees', [m('Employee Name'), m('Under'), m('Category'), 'Mailing Name', 'Display Name'],
             [['Ravi Shah', 'Staff', 'Primary Cost Category', 'Ravi Shah', 'Ravi Shah'], ['Meena Iyer', 'Staff', 'Primary Cost Category', 'Meena Iyer', 'Meena Iyer']])

for name, sheets in [('Accounting', [LEDGERS]), ('Accounting_CostCentre', [LEDGERS, COSTCENTRES]),
                     ('Accounting_BillWise', [LEDGERS, BILLWISE]), ('Accounting_CostCentre_BillWise', [LEDGERS, COSTCENTRES, BILLWISE]),
                     ('Inventories', [STOCKITEMS]), ('Inventories_CostCentres', [STOCKITEMS, COSTCENTRES]),
                     ('Inventories_BillWise', [STOCKITEMS, BILLWISE]), ('Inventories_CostCentres_BillWise', [STOCKITEMS, COSTCENTRES, BILLWISE]),
                     ('Attendance', [ATTENDANCETYPES, EMPLOYEES])]:
    both('E2T_%s_Masters_Sample_Data' % name, 'E2T_%s_Masters_Empty_Template' % name, sheets)

# Alter: column 2 holds the new name (B1 starting "New" selects Alter), the rest as the import.
LEDGERS_ALTER = ('Ledgers', [m('Ledger Name'), m('New Ledger Name'), m('Parent'), 'Opening Balance', 'Dr/Cr'],
                 [['Discount Received', 'Discounts Received', 'Indirect Incomes', '', ''], ['Bad Debts', 'Bad Debts Written Off', 'Indirect Expenses', '', '']])
COSTCENTRES_ALTER = ('CostCentre', [m('Cost Centre Name'), m('New Cost Centre Name'), m('Parent'), m('Category')],
                     [['Admin Dept', 'Administration', 'Primary', 'Departments'], ['Sales Dept', 'Sales Dept', 'Primary', 'Departments']])
STOCKITEMS_ALTER = ('StockItems', [m('Stock Item Name'), m('New Stock Item Name'), m('Stock Group'), 'Category', m('Unit')],
                    [['USB Cable', 'USB Cable', 'Accessories', 'Premium', 'Box'], ['Screen Guard', 'Screen Guard', 'Accessories', 'Premium', 'Nos']])
ATTENDANCETYPES_ALTER = ('AttendanceTypes', [m('Attendance Type Name'), m('New Attendance Type Name'), m('Parent'), 'Attendance Type', 'Period', 'Unit'],
                         [['Present', 'Present', 'Primary', 'Attendance / Leave with Pay', 'Days', ''], ['Absent', 'Absent', 'Primary', 'Leave without Pay', 'Days', '']])
both('E2T_Accounting_Masters_Update_SampleData', 'E2T_Accounting_Masters_Update_Empty_Template', [LEDGERS_ALTER])
both('E2T_Accounting_CostCentres_Masters_Update_SampleData', 'E2T_Accounting_CostCentres_Masters_Update_Empty_Template', [LEDGERS_ALTER, COSTCENTRES_ALTER])
both('E2T_Inventories_Masters_Update_SampleData', 'E2T_Inventories_Masters_Update_Empty_Template', [STOCKITEMS_ALTER])
both('E2T_Inventories_CostCentres_Masters_Update_SampleData', 'E2T_Inventories_CostCentres_Masters_Update_Empty_Template', [STOCKITEMS_ALTER, COSTCENTRES_ALTER])
both('E2T_Attendance_Masters_Update_Sample_Data', 'E2T_Attendance_Masters_Update_Empty_Template', [ATTENDANCETYPES_ALTER])

# The four master tasks of Import > Masters: the sheet name says which task lists it. Deleting takes
# masters without a balance: two ledgers of the sample company, the two items the sample above makes.
both('E2T_Accounting_Masters_DeleteLedgers', 'E2T_Accounting_Masters_DeleteLedgers_ReadyToFill',
     [('Ledgers', [m('Ledger Name')], [['Bad Debts'], ['Audit Fee']])])
both('E2T_Accounting_Masters_ParentsOfLedgers', 'E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill',
     [('Ledgers', [m('Ledger Name'), m('New ParentName')], [['Discount Received', 'Direct Incomes'], ['Job Work Income', 'Indirect Incomes']])])
both('E2T_Accounting_DeleteStockItems', 'E2T_Accounting_DeleteStockItems_ReadyToFill',
     [('StockItems', [m('Stock Item Name')], [['Wireless Mouse'], ['Bluetooth Speaker']])])
both('E2T_Accounting_Masters_StockGrp4StockItems', 'E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill',
     [('StockGroup', [m('Stock Item Name'), m('New Stock Group Name')], [['USB Cable', 'Electronics'], ['Screen Guard', 'Mobile Phones']])])

# ---- Import > Vouchers (Frm_ImportIntegratedVouchers): rows of one Trans Id, VchType and Date make a voucher ----
VCH = [m('Trans Id'), m('Date'), m('VchType'), 'VchNumber', m('LedgerName'), 'Debit', 'Credit']
CC = ['Cost Category', 'Cost Centre', 'CC Debit', 'CC Credit']
BW = ['BillType', 'Ref. Name', 'Bill Debit', 'Bill Credit', 'CreditPeriod']
INV = ['Item Name', 'Quantity', 'UOM', 'Rate/ Tax Rate', 'Godown']


def vouchers(name, heads, rows):
    both('E2T_%s_Vouchers_Sample_Data' % name, 'E2T_%s_Vouchers_Empty_Template' % name, [('Vouchers', heads + ['Narration'], rows)])


def line(heads, **values):
    return [values.get(h[0] if isinstance(h, tuple) else h, '') for h in heads + ['Narration']]


def journal(heads, first, second, narration):
    """Two lines of one voucher; first and second hold the line's own columns."""
    head = {'Trans Id': 1, 'Date': '01-06-2023', 'Narration': narration}
    return [line(heads, **dict(head, **first)), line(heads, **dict(head, **second))]


acc = dict(VchType='Journal', VchNumber='J-1')
vouchers('Accounting', VCH, journal(VCH, dict(acc, LedgerName='Printing & Stationery', Debit=500), dict(acc, LedgerName='Cash', Credit=500), 'Stationery bought for cash'))
h = VCH + CC
vouchers('Accounting_CostCentre', h, journal(h, dict(acc, LedgerName='Electricity Charges', Debit=1200, **{'Cost Category': 'Primary Cost Category', 'Cost Centre': 'Head Office', 'CC Debit': 1200}),
                                            dict(acc, LedgerName='Cash', Credit=1200), 'Electricity bill of the head office'))
rct = dict(VchType='Receipt', VchNumber='R-1')
h = VCH + BW
vouchers('Accounting_BillWise', h, journal(h, dict(rct, LedgerName='HDFC Bank', Debit=20000),
                                          dict(rct, LedgerName='Alpha Retail', Credit=20000, BillType='Agst Ref', **{'Ref. Name': 'OB-A1', 'Bill Credit': 20000}), 'Part payment of the opening bill'))
sal = dict(VchType='Sales', VchNumber='S-1')
h = VCH + CC + BW
vouchers('Accounting_CostCentre_BillWise', h, journal(h, dict(sal, LedgerName='Alpha Retail', Debit=10000, BillType='New Ref', CreditPeriod=30, **{'Ref. Name': 'S-1', 'Bill Debit': 10000}),
                                                     dict(sal, LedgerName='Sales - Local', Credit=10000, **{'Cost Category': 'Primary Cost Category', 'Cost Centre': 'Head Office', 'CC Credit': 10000}), 'Services billed'))
item = {'Item Name': 'USB Cable', 'Quantity': 4, 'UOM': 'Box', 'Rate/ Tax Rate': 500, 'Godown': 'Main Location'}
ccSales = {'Cost Category': 'Primary Cost Category', 'Cost Centre': 'Head Office', 'CC Credit': 2000}
bwParty = {'BillType': 'New Ref', 'Ref. Name': 'S-2', 'Bill Debit': 2000, 'CreditPeriod': 30}
sal = dict(VchType='Sales', VchNumber='S-2')
for name, extra, party, stock in [('Inventories', [], {}, {}), ('Inventories_CostCentres', CC, {}, ccSales),
                                  ('Inventories_BillWise', BW, bwParty, {}), ('Inventories_CostCentres_BillWise', CC + BW, bwParty, ccSales)]:
    h = VCH + INV + extra
    vouchers(name, h, journal(h, dict(sal, LedgerName='Alpha Retail', Debit=2000, **party), dict(sal, LedgerName='Sales - Local', Credit=2000, **dict(item, **stock)), 'USB cables sold'))
h = [m('Trans Id'), m('Date'), m('VchType'), 'VchNumber', m('Employee Name'), m('Attendance Type'), m('Attendance Type Time Value')]
att = dict(VchType='Attendance', VchNumber='A-1', Date='31-05-2023', **{'Attendance Type': 'Present'})
vouchers('Attendance', h, [line(h, **dict(att, **{'Trans Id': 1, 'Employee Name': 'Anil Kumar', 'Attendance Type Time Value': 26, 'Narration': 'Days present in May'})),
                           line(h, **dict(att, **{'Trans Id': 1, 'Employee Name': 'Priya Nair', 'Attendance Type Time Value': 25, 'Narration': 'Days present in May'}))])
pay = dict(VchType='Payment', VchNumber='P-1')
write('E2T_All_Vouchers_Mandatory_Fields_Sample_Data', [('Vouchers', VCH + ['Narration'], journal(VCH, dict(pay, LedgerName='Bank Charges', Debit=250), dict(pay, LedgerName='HDFC Bank', Credit=250), 'Bank charges for June'))], True)

# ---- Data Conversion formats (Frm_TemplateForConvertData): the columns each conversion form maps ----
D = datetime.date


def fmt(sample, blank, sheet, heads, rows):
    both(sample, blank, [(sheet, heads, rows)])


# Bank / Cash (Frm_ConvertRcptAndPymtData): receipts in one amount column and payments in the other,
# or one amount column whose voucher type column tells them apart; the ledger is the other side.
fmt('BankStatement_DebitAndCreditAmountColumn', 'BankStatement_DebitAndCreditAmountColumn_ReadytoFill', 'BankStatement',
    ['Date', 'Vch No', 'Ledger Name', 'Narration', 'Cheque No', 'Withdrawal', 'Deposit'],
    [[D(2023, 7, 1), 1, 'Alpha Retail', 'Received from Alpha Retail', '', '', 25000], [D(2023, 7, 2), 2, 'Rent', 'Rent for July', 456123, 15000, '']])
fmt('BankStatement_SingleAmountColumn', 'BankStatement_SingleAmountColumn_ReadytoFill', 'BankStatement',
    ['Date', 'Vch No', 'Ledger Name', 'Narration', 'Vch Type', 'Amount'],
    [[D(2023, 7, 1), 1, 'Alpha Retail', 'Received from Alpha Retail', 'Receipt', 25000], [D(2023, 7, 2), 2, 'Rent', 'Rent for July', 'Payment', 15000]])
# Rct / Pymt (the same form): the bank or cash ledger in a column of its own.
fmt('ReceiptsAndPayments', 'ReceiptsAndPayments_ReadytoFill', 'ReceiptsAndPayments',
    ['Date', 'Vch No', 'Vch Type', 'Ledger Name', 'Bank / Cash', 'Amount', 'Narration'],
    [[D(2023, 8, 1), 'R-1', 'Receipt', 'Beta Stores', 'HDFC Bank', 30000, 'Received from Beta Stores'],
     [D(2023, 8, 2), 'P-1', 'Payment', 'Electricity Charges', 'Cash', 2500, 'Electricity bill for July']])
fmt('Receipts', 'Receipts_ReadytoFill', 'Receipts', ['Date', 'Vch No', 'Ledger Name', 'Bank / Cash', 'Amount', 'Narration'],
    [[D(2023, 8, 1), 'R-1', 'Beta Stores', 'HDFC Bank', 30000, 'Received from Beta Stores'], [D(2023, 8, 31), 'R-2', 'Gamma Mart', 'Cash', 5000, 'Received from Gamma Mart']])
fmt('Payments', 'Payments_Readytofill', 'Payments', ['Date', 'Vch No', 'Ledger Name', 'Bank / Cash', 'Amount', 'Narration'],
    [[D(2023, 8, 1), 'P-1', 'Electricity Charges', 'HDFC Bank', 2500, 'Electricity bill for July'], [D(2023, 8, 2), 'P-2', 'Printing & Stationery', 'Cash', 750, 'Stationery']])
# Salaries (Frm_ConvertSalariesData): each pay head column is headed by its ledger.
fmt('Salaries', 'Salaries_ReadytoFill', 'Salaries', ['Date', 'Employee Name', 'Basic Pay', 'Professional Tax', 'Salaries Payable A/c'],
    [[D(2023, 7, 31), 'Anil Kumar', 30000, 200, 29800], [D(2023, 7, 31), 'Priya Nair', 25000, 200, 24800]])
# Services / JV(s) (Frm_ServicesConvertData): one side in a ledger and amount column, the other in
# amount columns headed by their ledgers.
fmt('Services_Format1', 'Services_Format1_ReadyToFill', 'Services', ['Date', 'Vch No', 'Debit Ledger', 'Debit Amount', 'HDFC Bank', 'TDS Payable', 'Narration'],
    [[D(2023, 9, 1), 'JV-1', 'Rent', 15000, 13500, 1500, 'Rent for September'], [D(2023, 10, 1), 'JV-2', 'Rent', 15000, 13500, 1500, 'Rent for October']])
fmt('Services_Format2', 'Services_Format2_ReadyToFill', 'Services', ['Date', 'Invoice No', 'Party Name', 'Invoice Value', 'Job Work Income', 'Output CGST', 'Output SGST'],
    [[D(2023, 9, 1), 'JW-1', 'Alpha Retail', 11800, 10000, 900, 900], [D(2023, 9, 2), 'JW-2', 'Delta Enterprises', 5900, 5000, 450, 450]])
fmt('Services_Format3', 'Services_Format3_ReadyToFill', 'Services', ['Date', 'Bill No', 'Party Name', 'Bill Amount', 'Printing & Stationery', 'Electricity Charges'],
    [[D(2023, 9, 1), 'EB-1', 'Omega Suppliers', 2000, 1200, 800], [D(2023, 9, 2), 'EB-2', 'Zeta Industries', 1000, 600, 400]])
# Sales and Purchases (Frm_SalesData): one invoice a row with its tax amounts (the headers the
# ledgers, or a ledger column), or a row for each GST rate, or columns for each rate.
for kind, party, local, inter, tax, vch in [('Sales', ['Alpha Retail', 'Beta Stores', 'Gamma Mart'], 'Sales - Local', 'Sales - Interstate', 'Output', 'S'),
                                            ('Purchases', ['Omega Suppliers', 'Sigma Traders', 'Zeta Industries'], 'Purchase - Local', 'Purchase - Interstate', 'Input', 'P')]:
    fmt(kind + '_SingleRateCol', kind + '_SingleRateCol_ReadytoFill', kind, ['Date', 'Invoice No', 'Party Name', local, tax + ' CGST', tax + ' SGST'],
        [[D(2023, 10, 1), vch + '-101', party[0], 10000, 900, 900], [D(2023, 10, 2), vch + '-102', party[2], 5000, 450, 450]])
    fmt(kind + '_SingleRate_WithColumnLedgerName', kind + '_SingleRate_WithColumnLedgerName_ReadyToFill', kind,
        ['Date', 'Invoice No', 'Party Name', 'Ledger Name', 'Taxable Value', 'CGST', 'SGST', 'IGST'],
        [[D(2023, 10, 1), vch + '-101', party[0], local, 10000, 900, 900, 0], [D(2023, 10, 2), vch + '-102', party[1], inter, 20000, 0, 0, 3600]])
    fmt(kind + '_MultipleRateInRows', kind + '_MultipleRateInRows_ReadytoFill', kind,
        ['Date', 'Invoice No', 'Party Name', 'GST Rate', 'Taxable Value', 'CGST', 'SGST', 'IGST'],
        [[D(2023, 10, 1), vch + '-103', party[0], 18, 10000, 900, 900, 0], [D(2023, 10, 1), vch + '-103', party[0], 12, 5000, 300, 300, 0]])
    fmt(kind + '_MultipleRateInColumns', kind + '_MultipleRateInColumns_ReadytoFill', kind,
        ['Date', 'Invoice No', 'Party Name', 'Taxable 12%', 'CGST 6%', 'SGST 6%', 'Taxable 18%', 'CGST 9%', 'SGST 9%'],
        [[D(2023, 10, 1), vch + '-104', party[0], 5000, 300, 300, 10000, 900, 900], [D(2023, 10, 2), vch + '-105', party[2], 2000, 120, 120, '', '', '']])
# Sales and purchase returns (Frm_SalesData with its return option: Credit Note, Debit Note): the same
# four layouts, a note a row (or a row for each rate), on the ledgers the sample company's notes use.
for kind, party, local, inter, tax, no in [('SalesReturns', ['Alpha Retail', 'Beta Stores', 'Gamma Mart'], 'Sales - Local', 'Sales - Interstate', 'Output', 'Credit Note No'),
                                           ('PurchaseReturns', ['Omega Suppliers', 'Sigma Traders', 'Zeta Industries'], 'Purchase - Local', 'Purchase - Interstate', 'Input', 'Debit Note No')]:
    n = no[0] + 'N'
    fmt(kind + '_SingleRateCol', kind + '_SingleRateCol_ReadytoFill', kind, ['Date', no, 'Party Name', local, tax + ' CGST', tax + ' SGST'],
        [[D(2023, 12, 1), n + '-11', party[0], 2000, 180, 180], [D(2023, 12, 2), n + '-12', party[2], 1000, 90, 90]])
    fmt(kind + '_SingleRate_WithColumnLedgerName', kind + '_SingleRate_WithColumnLedgerName_ReadyToFill', kind,
        ['Date', no, 'Party Name', 'Ledger Name', 'Taxable Value', 'CGST', 'SGST', 'IGST'],
        [[D(2023, 12, 1), n + '-11', party[0], local, 2000, 180, 180, 0], [D(2023, 12, 2), n + '-12', party[1], inter, 5000, 0, 0, 900]])
    fmt(kind + '_MultipleRateInRows', kind + '_MultipleRateInRows_ReadytoFill', kind,
        ['Date', no, 'Party Name', 'GST Rate', 'Taxable Value', 'CGST', 'SGST', 'IGST'],
        [[D(2023, 12, 1), n + '-13', party[0], 18, 2000, 180, 180, 0], [D(2023, 12, 1), n + '-13', party[0], 12, 1000, 60, 60, 0]])
    fmt(kind + '_MultipleRateInColumns', kind + '_MultipleRateInColumns_ReadytoFill', kind,
        ['Date', no, 'Party Name', 'Taxable 12%', 'CGST 6%', 'SGST 6%', 'Taxable 18%', 'CGST 9%', 'SGST 9%'],
        [[D(2023, 12, 1), n + '-14', party[0], 1000, 60, 60, 2000, 180, 180], [D(2023, 12, 2), n + '-15', party[2], 500, 30, 30, '', '', '']])
# Delivery and receipt notes (Frm_SalesData's delivery-note mode): one item a row, with its ledger.
NOTE = ['Date', 'Note No', 'Party Name', 'Item Name', 'Quantity', 'UOM', 'Rate', 'Amount', 'Item Ledger', 'Godown']
fmt('E2T_DeliveryNote_Sample_Data', 'E2T_DeliveryNote_Ready2Fill', 'DeliveryNote', NOTE,
    [[D(2023, 11, 1), 'DN-1', 'Alpha Retail', 'LED TV 32 inch', 2, 'Nos', 15000, 30000, 'Sales - Local', 'Main Location'],
     [D(2023, 11, 2), 'DN-2', 'Delta Enterprises', 'USB Cable', 5, 'Box', 500, 2500, 'Sales - Local', 'Main Location']])
fmt('E2T_ReceiptNote_Sample_Data', 'E2T_ReceiptNote_Ready2Fill', 'ReceiptNote', NOTE,
    [[D(2023, 11, 1), 'RN-1', 'Omega Suppliers', 'Screen Guard', 100, 'Nos', 50, 5000, 'Purchase - Local', 'Main Location'],
     [D(2023, 11, 2), 'RN-2', 'Zeta Industries', 'USB Cable', 10, 'Box', 400, 4000, 'Purchase - Local', 'Main Location']])
# Debit and credit notes (Frm_ServicesConvertData's note modes): the party with the note's amount,
# and the purchase or sales ledger as the header of the other side's amount.
fmt('E2T_DebitNote_Sample_Data', 'E2T_DebitNote_Ready2Fill', 'DebitNote', ['Date', 'Note No', 'Party Name', 'Note Amount', 'Purchase - Local', 'Narration'],
    [[D(2023, 11, 1), 'DR-1', 'Omega Suppliers', 1000, 1000, 'Short supply returned'], [D(2023, 11, 2), 'DR-2', 'Zeta Industries', 500, 500, 'Rate difference']])
fmt('E2T_CreditNote_Sample_Data', 'E2T_CreditNote_Ready2Fill_Data', 'CreditNote', ['Date', 'Note No', 'Party Name', 'Note Amount', 'Sales - Local', 'Narration'],
    [[D(2023, 11, 1), 'CR-1', 'Alpha Retail', 1000, 1000, 'Goods returned'], [D(2023, 11, 2), 'CR-2', 'Gamma Mart', 400, 400, 'Discount allowed']])

# ---- Schedule-III (Frm_ScheduleIIIReports): Format 1 Schedule3Reports, Format 2 ScheduleIII_LatestTemplates,
# Format 3 ScheduleIII_LatestTemplates1. Every run writes Company Details B1:B7. Formats 1 and 2 write
# MasterData D4:D9 and paste the trial balance (ledger, parent, primary group, closing Dr, closing Cr, the
# balance; Dr < 0) into TB_CY or TB_PY from C3, the bills into BillsOutstanding_CY or _PY from A3. Format 3
# pastes the current year's ledgers into TrialBalances B5 and their opening, debit, credit and closing
# into D5, then fills C5 (the ledger's group, from Ledgers) and H5 (its line, from Groups) down.
# Each BS totals the trial balances by formula: the current year in B, the previous year in C.
# A line: its label and the figures it adds (a column taking one off starts with "-"), picked by
# TB column C (ledger), D (parent) or E (primary group). Assets are the debit balances, negated.
EQUITY = [('Share capital', [('E', 'Capital Account')]),
          ('Reserves and surplus', [('E', 'Reserves & Surplus'), ('C', 'Profit & Loss A/c')] + [('E', g) for g in (
              'Sales Accounts', 'Purchase Accounts', 'Direct Incomes', 'Direct Expenses', 'Indirect Incomes', 'Indirect Expenses')]),
          ('Long-term borrowings', [('E', 'Loans (Liability)'), ('E', 'Secured Loans'), ('E', 'Unsecured Loans')]),
          ('Short-term borrowings', [('E', 'Bank OD A/c')]),
          ('Trade payables', [('E', 'Sundry Creditors')]),
          ('Short-term provisions', [('E', 'Provisions')]),
          ('Other current liabilities', [('E', g) for g in ('Current Liabilities', 'Duties & Taxes', 'Suspense A/c', 'Branch / Divisions')])]
ASSETS = [('Property, plant and equipment', [('E', 'Fixed Assets'), ('-D', 'Capital Work in Progress')]),
          ('Capital work-in-progress', [('D', 'Capital Work in Progress')]),
          ('Non-current investments', [('E', 'Investments')]),
          ('Inventories', [('C', 'Stock-in-Hand'), ('E', 'Stock-in-Hand')]),
          ('Trade receivables', [('E', 'Sundry Debtors')]),
          ('Cash and cash equivalents', [('E', 'Cash-in-Hand'), ('E', 'Bank Accounts')]),
          ('Short-term loans and advances', [('E', 'Loans & Advances (Asset)'), ('E', 'Deposits (Asset)')]),
          ('Other current assets', [('E', 'Current Assets'), ('E', 'Misc. Expenses (ASSET)')])]
SIDES = [('EQUITY AND LIABILITIES', 1, EQUITY, 'Total equity and liabilities'), ('ASSETS', -1, ASSETS, 'Total assets')]
# Format 2 sets the lines under the headings of the amended schedule.
LATEST = [('EQUITY AND LIABILITIES', 1, ['Equity'] + EQUITY[:2] + ['Non-current liabilities', EQUITY[2], 'Current liabilities'] + EQUITY[3:],
           'Total equity and liabilities'),
          ('ASSETS', -1, ['Non-current assets'] + ASSETS[:3] + ['Current assets'] + ASSETS[3:], 'Total assets')]


def balance_sheet(title, sides, figure):
    """The BS sheet; figure(label, terms, year) gives a line's formula, year 0 current and 1 previous."""
    rows = [[title], [], ['Particulars', 'Current Year', 'Previous Year']]
    for heading, sign, lines, total in sides:
        rows.append([heading])
        first = len(rows) + 2
        for line in lines:
            rows.append([line] if isinstance(line, str) else
                        [line[0]] + [F(('%s' if sign > 0 else '-(%s)') % figure(line[0], line[1], y)) for y in (0, 1)])
        rows.append([total] + [F('SUM(%s%d:%s%d)' % (c, first, c, len(rows) + 1)) for c in 'BC'])
    return ('BS', [F("'Company Details'!B1")], rows)


def tb_figure(label, terms, year):
    tb = ('TB_CY', 'TB_PY')[year]
    return ''.join(('-' if c[0] == '-' else '+') + 'SUMIF(%s!$%s$3:$%s$5000,"%s",%s!$H$3:$H$5000)' % (tb, c[-1], c[-1], n, tb)
                   for c, n in terms).lstrip('+')


COMPANY = ('Company Details', ['Company Name'], [['Address'], ['PIN Code'], ['E-Mail'], ['State'], ['Country'], ['Declaration']])
for name, sides in [('Schedule3Reports', SIDES), ('ScheduleIII_LatestTemplates', LATEST)]:
    write(name, [balance_sheet(F('"Balance Sheet (Schedule III), year "&MasterData!D9'), sides, tb_figure), COMPANY,
                 ('MasterData', [], [[], [], ['', '', 'Address 1'], ['', '', 'Address 2'], ['', '', 'Address 3'], ['', '', 'State - PIN'], [], ['', '', 'Financial Year']])]
          + [('TB_' + y, ['Trial Balance (%s year)' % t], [['', '', 'Ledger Name', 'Parent', 'Primary Group', 'Closing Debit', 'Closing Credit', 'Closing Balance']])
             for y, t in (('CY', 'current'), ('PY', 'previous'))]
          + [('BillsOutstanding_' + y, ['Bills Outstanding (%s year)' % t], [['Bill Date', 'Reference', 'Party', 'Closing Value', 'Due On', 'Bill Type', '', 'Year']])
             for y, t in (('CY', 'current'), ('PY', 'previous'))], True)
# Format 3: the previous year's figures are the ledgers' opening balances. Ledgers lists the company's
# ledgers (here the sample company's, and the trial balance's opening-stock line) with their group.
LEDGERS3 = {'Capital Account': ['Proprietor Capital'], 'Reserves & Surplus': ['General Reserve', 'Profit & Loss A/c'],
            'Bank OD A/c': ['SBI Overdraft'], 'Secured Loans': ['Term Loan - SBI'], 'Unsecured Loans': ['Loan from Director'],
            'Sundry Creditors': ['Omega Suppliers', 'Sigma Traders', 'Zeta Industries'], 'Provisions': ['Provision for Audit Fee'],
            'Duties & Taxes': ['Input CGST', 'Input SGST', 'Input IGST', 'Output CGST', 'Output SGST', 'Output IGST', 'TDS Payable', 'Professional Tax'],
            'Current Liabilities': ['Salaries Payable A/c'], 'Suspense A/c': ['Suspense'],
            'Fixed Assets': ['Furniture and Fixtures', 'Computers', 'Small Tools'], 'Capital Work in Progress': ['Building Under Construction'],
            'Investments': ['Fixed Deposit - HDFC'], 'Stock-in-Hand': ['Stock-in-Hand'], 'Deposits (Asset)': ['Security Deposit - Rent'],
            'Loans & Advances (Asset)': ['Staff Advance - Anil'], 'Current Assets': ['Prepaid Insurance'],
            'Sundry Debtors': ['Alpha Retail', 'Beta Stores', 'Gamma Mart', 'Delta Enterprises'], 'Cash-in-Hand': ['Cash'], 'Bank Accounts': ['HDFC Bank'],
            'Sales Accounts': ['Sales - Local', 'Sales - Interstate'], 'Purchase Accounts': ['Purchase - Local', 'Purchase - Interstate'],
            'Direct Incomes': ['Job Work Income'], 'Direct Expenses': ['Freight Inward', 'Wages'],
            'Indirect Incomes': ['Interest Received', 'Discount Received'],
            'Indirect Expenses': ['Rent', 'Electricity Charges', 'Printing & Stationery', 'Audit Fee', 'Bank Charges', 'Interest on Loan',
                                  'Bad Debts', 'Insurance', 'Depreciation', 'Basic Pay']}
GROUPS3 = [[n, label] for label, terms in EQUITY + ASSETS for c, n in terms if c in ('D', 'E')]
write('ScheduleIII_LatestTemplates1', [
    balance_sheet('Balance Sheet (Schedule III)', SIDES,
                  lambda label, terms, year: 'SUMIF(TrialBalances!$H$5:$H$5000,"%s",TrialBalances!$%s$5:$%s$5000)' % (label, 'GD'[year], 'GD'[year])),
    COMPANY,
    ('TrialBalances', ['Trial Balance (current year)'], [[], [], ['', 'Ledger Name', 'Group', 'Opening', 'Debit', 'Credit', 'Closing', 'Schedule III line'],
                                                          ['', '', F('IFERROR(VLOOKUP(B5,Ledgers!$A$2:$B$5000,2,FALSE),"")'), '', '', '', '',
                                                           F('IFERROR(VLOOKUP(C5,Groups!$A$2:$B$100,2,FALSE),"")')]]),
    ('Ledgers', ['Ledger Name', 'Group'], [[n, g] for g, names in LEDGERS3.items() for n in names]),
    ('Groups', ['Group', 'Schedule III line'], GROUPS3)], True)

# ---- Data Conversion formats of the single-sheet, multiple-statement, JV and map options ----
# Sales & Purchase / Sales & Returns in one sheet (Frm_SalesData, single trans): the Vch Type
# column gives each row's voucher type; the purchase rows name their own ledgers in columns.
fmt('Sales_PurchasesinSingleSheet', 'Sales_PurchasesinSingleSheet_ReadytoFill', 'SalesPurchases',
    ['Date', 'Vch Type', 'Invoice No', 'Party Name', 'Ledger Name', 'Taxable Value', 'CGST', 'SGST', 'CGST Ledger', 'SGST Ledger'],
    [[D(2023, 10, 3), 'Sales', 'S-106', 'Alpha Retail', 'Sales - Local', 10000, 900, 900, 'Output CGST', 'Output SGST'],
     [D(2023, 10, 4), 'Purchase', 'P-106', 'Omega Suppliers', 'Purchase - Local', 8000, 720, 720, 'Input CGST', 'Input SGST']])
fmt('Sales_SalesReturnsinSingleSheet', 'Sales_SalesReturnsinSingleSheet_ReadytoFill', 'SalesReturns',
    ['Date', 'Vch Type', 'Invoice No', 'Party Name', 'Sales - Local', 'Output CGST', 'Output SGST'],
    [[D(2023, 10, 5), 'Sales', 'S-107', 'Alpha Retail', 10000, 900, 900], [D(2023, 10, 9), 'Credit Note', 'SR-2', 'Alpha Retail', 2000, 180, 180]])
# Bank / Cash with Multiple (Frm_SelectMultipleBankstatements): one sheet a statement, the same
# headings in each, the bank named in its own column.
BANKS = ['Date', 'Vch No', 'Ledger Name', 'Narration', 'Cheque No', 'Withdrawal', 'Deposit', 'Bank']
both('BankStatement_DebitAndCreditAmountMultiple', 'BankStatement_DebitAndCreditAmountMultiple_ReadytoFill',
     [('HDFC Bank', BANKS, [[D(2023, 7, 1), 1, 'Alpha Retail', 'Received from Alpha Retail', '', '', 25000, 'HDFC Bank']]),
      ('SBI Overdraft', BANKS, [[D(2023, 7, 2), 2, 'Rent', 'Rent for July', 456123, 15000, '', 'SBI Overdraft']])])
# Services / JV(s), Gn/Jv with Additional Ledgers: the party's debit, the sales ledger and its
# amount on the credit side, the additional ledgers' amounts headed by their ledgers.
fmt('SaleswithAdditionalLedger', 'SalesJV_with_AdditionalLedgers_ReadytoFill', 'SalesJV',
    ['Date', 'Vch No', 'Party Name', 'Invoice Value', 'Sales Ledger', 'Taxable Value', 'Output CGST', 'Output SGST', 'Narration'],
    [[D(2023, 9, 5), 'JV-3', 'Alpha Retail', 11800, 'Sales - Local', 10000, 900, 900, 'Sales booked by journal'],
     [D(2023, 9, 6), 'JV-4', 'Gamma Mart', 5900, 'Sales - Local', 5000, 450, 450, 'Sales booked by journal']])
# Services / JV(s), Dr/Cr (Single Row) (Frm_ServiceConvertData_SingleRow): each row a voucher.
fmt('Debit_Credit_in_Single_Rows', 'Debit_Credit_in_Single_Rows_ReadytoFill', 'JV',
    ['Date', 'Vch No', 'Vch Type', 'Dr Ledger', 'Debit Amount', 'Cr Ledger', 'Credit Amount', 'Narration'],
    [[D(2023, 9, 10), 'JV-5', 'Journal', 'Rent', 15000, 'Security Deposit - Rent', 15000, 'Rent adjusted against deposit'],
     [D(2023, 9, 30), 'JV-6', 'Journal', 'Depreciation', 2000, 'Computers', 2000, 'Depreciation on computers']])
# Map Vouchers (Frm_MappingUserSheet, single ledger column, two amount columns): sample only.
write('Map_Vouchers_Sample_data', [('Vouchers', ['Date', 'Vch No', 'Vch Type', 'Ledger Name', 'Debit', 'Credit', 'Narration'],
                                    [[D(2023, 6, 5), 'J-2', 'Journal', 'Printing & Stationery', 500, '', 'Stationery bought for cash'],
                                     [D(2023, 6, 5), 'J-2', 'Journal', 'Cash', '', 500, 'Stationery bought for cash']])], True)
