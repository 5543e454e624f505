' Gives each ribbon menu item its extended hover text, and handles the command that checks whether
' the ODBC accounting source is already answering and, if not, opens a company dialog.
' Ribbon_ToolTip only writes SuperTip strings onto controls reached through
' Globals.Ribbons.Ribbon1 and keeps no state of its own. The click handler queries the source for
' company names and stores the last name found in the shared gReFirstFld. A name means the source
' is already running; no name or a failed connection shows Frm_OpenTallyCompany modally. Around
' that dialog it sets and clears the shared TCAAT_Pro_SelectState flag, then turns Excel's screen
' updating and alerts back on and queues a background Add_MixPanel call.
Imports System.Windows.Forms.Ribbon35
Imports System.Drawing
Imports PRISAREX_PF.parameters
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Assigns SuperTip text, the longer description shown when the pointer rests on a ribbon
    ''' control, to each menu item one at a time. The statements do not depend on each other, so
    ''' their order does not matter. A new control needs its own assignment here, and a control left
    ''' out shows no extended tip. Targets are reached through Globals.Ribbons.Ribbon1, the add-in's
    ''' live ribbon instance, rather than Me, so the text lands on the ribbon Excel actually
    ''' displays.
    ''' </summary>
    Private Sub Ribbon_ToolTip()
        ' Pieces split across lines are joined with & into one SuperTip string. The leading space
        ' of the second piece keeps the two sentences apart once they are joined.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_HarmoniseSheet.SuperTip =
            "Provides multiple options in one function which can be used as required for curating the worksheet so that data is ready for conversion/import." &
            " The options are: Combine Columns, Total Multiple Columns, Total Multiple Rows, Rename Columns, Delete Selected "
        ' The conversion entries describe turning spreadsheet rows of sales, purchases, services,
        ' bank, receipts and salaries into voucher layout for import. Each control gets its own
        ' full sentence even where the wording is close to a neighbour's.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesReturns.SuperTip =
            "Converts Sales / Sales Returns data from MS Excel format to voucher format (for import to Tally) with option to add additional details of inventory, cost centre or bill-wise as required."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseReturns.SuperTip =
            "Converts Purchase / Returns data from MS Excel format to voucher format (for import to Tally) with option to select other additional details of inventory, cost centre or bill-wise as required."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ServicesJVs.SuperTip =
            "Converts Services/JV data (invoicing for services) from MS Excel format to services/Journal voucher format (for import to Tally) with option to add additional details of inventory, cost centre or bill-wise as required."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BankCash.SuperTip =
            "Converts data from bank statement in MS Excel format to voucher format  (for import to Tally) with option to enter corresponding ledger names, voucher numbers and other additional details of cost centre or bill-wise."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ReceiptPayment.SuperTip =
            "Converts Receipts/Payment data (Receipts/Payments from Cash/Bank) from MS Excel format to Receipt/Payment voucher format (for import to Tally) with option to enter corresponding ledger names, voucher numbers and other additional details of cost-centre or bill-wise."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Salaries.SuperTip =
            "Converts Salaries data (Salaries paid with detailed breakup) from MS Excel format to Salary Payable voucher format for each employee or consolidated as per ledger name (for import to Tally) with option to add other additional details of cost-centre."
        ' The mapping tip refers to a fixed count of five source formats. If the number of formats
        ' the mapping feature offers changes, this text needs to change with it.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MapVouchers.SuperTip =
            "Map data column-wise from MS Excel spreadsheet by selecting specific format as applicable from the given 5 different formats and convert to standard voucher template for importing vouchers from Excel to Tally."
        ' The template entries cover sample masters and voucher layouts; the three that follow
        ' describe sub-items of this group.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SampleTemplates.SuperTip =
            "Displays various types of Templates for Masters and Vouchers (Accounting, Inventory, Cost Centre and Bill-wise) for importing to Tally or to create xml file. Includes Invoice template for invoicing/input to Tally."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MastersTemplate.SuperTip =
            "Provides Templates  (with sample data and ready to fill)  to import masters details of Accounting, Inventory, Cost Centres and Bill-wise  as selected by user."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_VouchersTemplate.SuperTip =
            "Provides Templates (with sample data and ready to fill)  to import various types of vouchers of Accounting, Inventory, Cost Centres and Bill-wise as selected by user."
        ' This is a two-part concatenation like the first tip. The trailing space on the first
        ' piece separates "converting" from "data" in the joined text.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DataConversion.SuperTip =
            "Provides Formats for functions in convert2vouchers and Map Vouchers functions with sample data & ready to fill (multiple variations of details) in MS Excel which can be selected and used for converting " &
            "data of Sales, Purchases,  Services/JVs, Bank Statement, Receipts/Payments, Salary Payable details and mapping data to voucher template and import into Tally."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ImportMasters.SuperTip = "Provides options to import/update masters/vouchers of Accounting, Inventory and Cost Centres."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ImportVouchers.SuperTip = "Provides option to import/update all vouchers of Accounting, Inventory, Cost Centres and Bill-wise as selected by user."
        ' This tip is on the same control whose Click event Mnu_Open_Tally_Click handles below. If
        ' that handler's behaviour changes, this wording should be updated with it.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Open_Tally.SuperTip = "Opens Tally software for performing T-CAAT functions."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TestData.SuperTip = "Displays T-CAAT Guidelines, FAQs,  Tally Settings and sample data for testing GSTIN, TAN and PAN patterns."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_IndexSheet.SuperTip = "Creates a worksheet with index and statistics of all worksheets in the current workbook."
        ' From here on the entries describe extraction features: masters, queries and follow-up of
        ' receivables, grouped the same way as on the ribbon.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TallyMaster.SuperTip = "Tally Master refers to analyzing the data to get an overall perspective and validating the data. Tally Master in T-CAAT extracts critical master information from Tally such as company info, statutory info, master info and enabled settings."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MasterInfo.SuperTip = "Displays reports relating to General Info, Accounting, Inventory, Cost Centre, Compliances & Payroll."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Queries.SuperTip = "Displays data relating to opening / closing balances, credit limits, cost centre/ bill-wise, PAN and unused ledgers."
        Globals.Ribbons.Ribbon1.Mnu_DebtorsFollowUp.SuperTip = "Extracts overdue receivables data from Tally to Excel for tracking, follow-up reminders, and aging analysis."
        ' Panel-level entries such as this one give a summary of the panel. The lines after it
        ' describe the individual commands inside it.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Accounting.SuperTip =
            "Accounting panel extracts various types of transactions pertaining to ledgers from Tally based on specific criteria/ conditions. Also, various types of Trial Balance reports and key master details can be extracted from Tally using the functions in this panel."

        ' These are the daybook, cash and bank entries. Two of them carry identical sentences, but
        ' each still needs its own assignment because SuperTip belongs to each control separately.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DayBook.SuperTip = "Extracts the Daybook, Cash Book, Bank Book, Bank Group Summary and Ledger Vouchers."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DBTransactions.SuperTip = "Displays Daybook transactions for all/ specific ledgers as per conditions and/ or month-wise."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BillWiseTransactions.SuperTip = "Displays voucher transactions for all/ specific ledgers as per conditions and/ or month-wise."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerVouchers.SuperTip = "Displays voucher transactions for all/ specific ledgers as per conditions and/ or month-wise."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BankCashTransaction.SuperTip = "Displays Cash and Bank Book transactions for active/selected period."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BankGroupSummary.SuperTip = "Displays Cash & Bank Summary report."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ConsolidateLegders.SuperTip =
            "Extracts Transactions of Multiple Ledgers from one/multiple companies (opened) for Active Fin. Year for the same period for all companies for selected companies and displays results with option to append/consolidate ledgers and additional options to display selected ledgers with parent/primary group and in separate worksheets for each ledger."

        ' These are the trial balance entries. Several mention an Active Fin. Year or a custom
        ' period, which describes the options their own forms offer.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TrialBalance.SuperTip = "Extract various types of reports of Trial Balance based on ledgernames/groups with options of transactions, Opening Balances."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ClosingLedgerBalances.SuperTip = "Displays ledger-wise closing Trial Balance, with Parent, Primary Group, This Year Balance, Previous Year Balance, etc."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GroupWise.SuperTip = "Displays group-wise Trial Balance."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerWise.SuperTip = "Displays ledger-wise Trial Balance."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgersWithGroups.SuperTip =
            "Displays Trial Balance (for Active Fin. Year or Custom Period) summary of transactions as per Ledgers with related Groups with option to select OB, CB, Transactions, etc."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PeriodWise.SuperTip = "Displays group/ ledger wise Trial Balance (for Active Fin. Year or Custom Period) with options for breakup for yearly, half-yearly, quarterly and monthly."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MultipleCompanies.SuperTip = "Displays Trial balance (for Active Fin. Year or Custom Period) for selected companies with  ledgers, groups, ledgers & groups (Opening Balances, Transactions, Closing balances) with option to append or consolidate."
        ' These are the master query entries for ledgers, groups, voucher types and revenue or
        ' expense ledgers. The paired "specific" items reuse the general item's sentence,
        ' sometimes word for word.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_QueryMasters.SuperTip = "Extract various master reports relating to ledgers, ledger groups & voucher types with options for selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ListOfLedgers.SuperTip = "Displays list of ledgers from the Accounts Master with filters based on opening balance, closing balance, on account values, etc."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerGroups.SuperTip = "Displays list of ledger groups from the Accounts Master with filters based on opening balance, closing balance, cash inflow, cash outflow, etc."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GroupConfig.SuperTip = "Displays ledger configuration from the Accounts Master with filters based on cost centres, sub ledgers, bill-wise, revenue, etc."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_RevenueLedgers.SuperTip = "Displays revenue ledgers (sales accounts, purchase account, direct & indirect expense, direct & indirect incomes) with related summary information with option to display specific fields as specified by user."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SpecificRevenueLedgers.SuperTip = "Displays revenue ledgers (sales accounts, purchase account, direct & indirect expense, direct & indirect incomes) with related summary information."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ExpenseLedgers.SuperTip = "Displays expense ledgers (direct & indirect) with related summary information."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SpecificExpenseLedgers.SuperTip = "Displays expense ledgers (direct & indirect) with related summary information."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SpecificLedgers.SuperTip = "Displays OB/CB of specific Ledgers/groups as selected."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GSTRelatedLedgers.SuperTip = "Displays all GST-related ledgers with parent and primary group with OB/CB."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_VoucherTypes.SuperTip = "Displays list of voucher types from the Accounts Master with filters based on numbering methods, ledgers affecting stock and total vouchers."

        ' These are the inventory panel entries, listed from the panel summary down to individual
        ' stock reports and godowns.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Inventory.SuperTip = "Inventory panel extracts inventory transactions and master data from Tally."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_InventoryTransactions.SuperTip = "Displays inventory related transactions from the daybook."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockSummary.SuperTip = "Displays item/ group-wise Stock Summary based on selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockItems.SuperTip = "Extract reports such as Item Configuration, Inventory Balances, Stock Item List, etc. from the Inventory Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ItemConfiguration.SuperTip = "Displays item-wise stock information from the Inventory Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_InventoryBalances.SuperTip = "Displays group-wise Pricing Configuration & Inventory Balances from the Inventory Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CategoryAnalysis.SuperTip = "Displays category-wise Inventory Analysis from the Inventory Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GroupSummary.SuperTip = "Displays group-wise information of inventory from the Inventory Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockItemDetails.SuperTip = "Displays item-wise list of inventory items from Inventory Master with HSN/GST details as applicable."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockItemList.SuperTip = "Displays item-wise list of inventory items from Inventory Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockGroupDetails.SuperTip = "Displays item-wise list of inventory items as per Stock Groups from Inventory Master with HSN/GST details as applicable."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Godowns.SuperTip = "Displays list of godowns from the Inventory Master."

        ' These are the cost centre and payroll entries. Several controls here share one sentence,
        ' so editing the text of one does not affect the others.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CostCentre.SuperTip = "Displays cost centre related transactions from the daybook."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CCTransactions.SuperTip = "Extract reports such as Cost Centre Breakup, Ledger Cost Breakup and Category Summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Breakup.SuperTip = "Extract reports such as Cost Centre Breakup, Ledger Cost Breakup and Category Summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BreakUp_CostCentre.SuperTip = "Displays Cost Centre Break-up summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerCost.SuperTip = "Displays Ledger Cost Break-up summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CategorySummary.SuperTip = "Displays the Cost Category Summary Breakup report from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CC_Category.SuperTip = "Displays the Cost Category report from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Payroll.SuperTip = "Displays payroll related transactions from the daybook."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PayrollTransaction.SuperTip = "Extract reports such as Cost Centre Breakup, Ledger Cost Breakup and Category Summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Employees.SuperTip = "Extract reports such as Cost Centre Breakup, Ledger Cost Breakup and Category Summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Salary.SuperTip = "Displays salary details from the Payroll Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_List.SuperTip = "Displays employee details from the Payroll Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ProfTax.SuperTip = "Displays professional tax details."

        ' These are the income tax entries, followed by the register and final-accounts report
        ' entries.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_IncomeTax.SuperTip = "Extract reports such as Cost Centre Breakup, Ledger Cost Breakup and Category Summary from the Cost Centre Master."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Classification.SuperTip = "Displays Income Tax Classifications list."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TDSRates.SuperTip = "Displays TDS Rates list."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Reports.SuperTip = "Displays information from Registers of Sales, purchase and Journal and Ratios"
        ' Long SuperTip strings are wrapped by the ribbon's tooltip window, so a full paragraph
        ' can be assigned as one literal without adding breaks.
        Globals.Ribbons.Ribbon1.Mnu_BalanceSheet.SuperTip = "Enables the extraction of the Balance Sheet from Tally to Excel, with options to generate either a detailed ledger-wise report or a summarized group-wise view. Users can define a specific date range to tailor the report to a particular financial period."
        Globals.Ribbons.Ribbon1.Mnu_ProfitAndLoss.SuperTip = "Facilitates the extraction of the Profit and Loss statement from Tally to Excel, with options to view either detailed ledger-wise data or a summarized group-level report. Users can specify a custom date range to reflect performance for a defined financial period."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesReports.SuperTip = "Extract Sales reports based on vouchers, extract or columnar."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesRegisters.SuperTip = "Displays Sales vouchers in detailed or summary format."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesLedgers.SuperTip = "Displays Sales Ledgers for selected ledgers as per ledger format in single/separate worksheets."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesAllOrders.SuperTip = "Displays sales order related details."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseReports.SuperTip = "Extract Purchase reports based on vouchers, extract or columnar."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseRegisters.SuperTip = "Displays Purchase vouchers in detailed or summary format."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseLedgers.SuperTip = "Displays Purchase Ledgers for selected ledgers as per ledger format in single/separate worksheets."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseAllOrders.SuperTip = "Displays purchase order related details."

        ' These are the entries for the other voucher registers: contra, credit and debit notes,
        ' journal, payment and receipt. They follow one sentence pattern in which only the
        ' register name changes.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherReports.SuperTip = "Extract registers related reports based on vouchers, extract or columnar."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherContra.SuperTip = "Displays Contra Registers in detailed or summary or columnar format with the selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherCreditNote.SuperTip = "Displays Credit Note Registers in detailed or summary or columnar format with the selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherDebitNote.SuperTip = "Displays Debit Note Registers in detailed or summary or columnar format with the selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherJournal.SuperTip = "Displays Journal Registers in detailed or summary or columnar format with the selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherPayment.SuperTip = "Displays Payment Registers in detailed or summary or columnar format with the selected options."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherReceipt.SuperTip = "Displays Receipt Registers in detailed or summary or columnar format with the selected options."
        Globals.Ribbons.Ribbon1.Mnu_SalesReg4Zen.SuperTip = "Displays Sales vouchers in GST Zen format."

        ' The analyse panel summary is the longest single tip. It is kept as one literal so the
        ' paragraph reads continuously in the hover window.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Analyse.SuperTip =
            "Analyse refers to examining the data in details so as to discover essential features by breaking data into specific components by grouping, identifying and reviewing specific features. Analyse panel extracts audit information from Tally including exceptions, final accounts for various periods and sales & purchase registers with transactions as per selected details. It also provides overall statistics, ratio analysis and data extraction using specific queries."

        ' These are the audit entries for summaries, compliances, exceptions, contra balances,
        ' cash transactions and MIS.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Audit.SuperTip = "Extract reports relating to ledger scrutiny and exceptions."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AuditSummaries.SuperTip = "Displays various types of summary reports in two tabs of Ledger and Monthly with option to display sparklines in monthly summaries."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Compliances.SuperTip = "Displays list of ledgers (pertaining to compliances) with option to display details of vouchers/ledgers/daily breakup."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Exceptions.SuperTip = "Displays list of ledgers which are exceptions, with option to display details of vouchers/ledgers/daily breakup."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ContraBalance.SuperTip = "Displays list of ledgers (under various groups) which have contra balances with option to display details of vouchers/ledgers/daily breakup. for each of the ledgers as applicable."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CashTransactions.SuperTip = "Displays list of cash ledgers and cash transactions of various types and conditions as selected."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MISDetails.SuperTip = "Displays list of ledgers with useful MIS reports, with option to display details of vouchers/ledgers/daily breakup."
        ' These are the analysis entries for daily breakup, ratios, cross-tab and sparklines. They
        ' describe options chosen on each command's own form.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DailyBreakup.SuperTip = "Extract and display daily breakup of nett transaction/closing balances for selected ledger(s)/Stock Item(s) for the specified period."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Ratios.SuperTip = "Displays Ratio Analysis report for selected period(s) such as yearly, half-yearly, quarterly or monthly."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CrossTab.SuperTip = "Displays list of values (trend) in columns for each group of records on specified conditions of occurrence or variance with option to display sparklines or chart."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Sparklines.SuperTip = "Displays line chart (sparkline, column, win-lose) or other charts for each of the rows in  the selected worksheet with options to display statistics (count, average, minimum, maximum, average and MVF) and combining columns with condition applied for count > 1 and/or variance > specified no. (if required)."
        ' These are the statistics entries for vouchers, users and relative size factor.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Statistics.SuperTip = "Extract voucher, account and user-wise statistics."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AllVouchers.SuperTip = "Displays voucher & account-wise Statistics such as count of vouchers per voucher type, count of groups, ledgers, etc."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AllUsers.SuperTip = "Displays user-wise statistics of user types and count of entries made per user."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_RelativeSizeFactor.SuperTip = "Displays relative size factor for each of the ledgers computed on transactions of selected period."
        ' These are the validation and extraction entries for identifier patterns, GSTIN checks,
        ' filtered voucher extraction and trimming of master names.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Validate.SuperTip = "Validate patterns of standard regulatory numbers such as PAN, TAN and Aadhar."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ValidatePatterns.SuperTip = "Finds variances in patterns of standard formats such as PAN, TAN, GSTIN, Aadhar numbers and user specified criteria."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ValidateGSTIN.SuperTip = "Displays whether selected single GSTIN or multiple GSTIN as per selected column is valid/invalid and provides specific category of assessee."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_FilterAndExtract.SuperTip = "Displays not just rows but the complete voucher details for the specified ledger/field and combination of selected common field(s)."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TrimMasters.SuperTip = "Identifies and removes extra spaces in the name of selected masters of Tally as applicable."

        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ScheduleIII.SuperTip = "Provides guidelines & instructions for the preparation of financial statements, which include the balance sheet, the statement of profit and loss, cash flow statements, notes to accounts or notes to financial statements and related statements of a company."
        ' This is a two-part concatenation. The trailing space after "classification," keeps the
        ' joined sentence readable.
        Globals.Ribbons.Ribbon1.Mnu_NaturalLang2TallySQL.SuperTip = "Enables seamless extraction of masters, transactional data, and financial reports from Tally to Excel using AI-driven automation. Supports intelligent classification, " &
                                                                     "data validation, and customizable output formats to assist in accurate reporting, analysis, and business decision-making."


        ' These are the help, update, support and connection entries. The connection check tip
        ' describes a link between Excel and the accounting source.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ImportLog.SuperTip = "Displays log file of statistics of masters and transactions imported to Tally."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SearchAndRun.SuperTip = "Shortcut for search and run specific function."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Help.SuperTip = "Display all help related contents of T-CAAT."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Help_Contents.SuperTip = "Display contents of help for T-CAAT."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Help_Search.SuperTip = "Searches contents from help of T-CAAT."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ReleaseNote.SuperTip = "Checks for T-CAAT Release notes."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Updates.SuperTip = "Checks for T-CAAT updates online."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GettingStarted.SuperTip = "Opens T-CAAT's Getting Started Document."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Guidelines.SuperTip = "Opens the Guidelines for using T-CAAT document."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TipOfTheDay.SuperTip = "Learn T-CAAT functions with berif descriptions, Practical examples and videos."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_FAQ.SuperTip = "Opens T-CAAT's online FAQ."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Online.SuperTip = "Visit T-CAAT's website."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Videos.SuperTip = "Opens T-CAAT video demonstration playlist for all the functions."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Support.SuperTip = "Opens T-CAAT's online support."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Feedback.SuperTip = "Opens T-CAAT's online feedback form."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ContactUs.SuperTip = "Provides contact details from website section of T-CAAT."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CRM_Portal_Login.SuperTip = "Provide the details to login a  a portal user."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TallySettings.SuperTip = "Opens Tally's setting configuration."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ConnectionCheck.SuperTip = "Check the connectivity between excel and tally."

        ' These are the licensing entries for activation, renewal, surrender, reactivation,
        ' additional installs, requests, registration and the about box. Paid and plain license
        ' items share one sentence.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Licensing.SuperTip = "Activate, surrender, reactivate, add and request for WinCAAT software license."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_License.SuperTip = "Activate paid WinCAAT software license using a new license number."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PaidLicense.SuperTip = "Activate paid WinCAAT software license using a new license number."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_FreeLicense.SuperTip = "Activate Free WinCAAT software license using a new license number."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_RenewalOrAddLicense.SuperTip = "Renew / Add the license using WinCAAT software."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SurrenderLicense.SuperTip = "Surrender the selected WinCAAT software (attached to the current license) from your system."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ReActivate.SuperTip = "Reactivate your surrendered/ formatted WinCAAT software license."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Reactivate_Surrender_License.SuperTip = "Reactivate your surrendered WinCAAT software license."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Reactivate_Formatted_License.SuperTip =
            "Reactivate a previously activated (not surrendered) paid WinCAAT software license in your system."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AddLicense.SuperTip = "Install additionally purchased WinCAAT software for the current WinCAAT software license."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_RequestLicense.SuperTip = "Request for new/ renew your WinCAAT software license."
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Register.SuperTip = "User Register/Update in regards to change of Password/Email ID, for future reference."
        ' This is the last assignment in the method; new entries can go anywhere in the list.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ABoutUs.SuperTip = "View T-CAAT's license information and version."

    End Sub

    ''' <summary>
    ''' Runs when the Open Tally menu item is clicked. It first tries to read a company name over
    ''' ODBC; an answer means the source is already up, and the user is told so. With no answer, it
    ''' shows Frm_OpenTallyCompany modally, then restores Excel settings, clears the Pro flag and
    ''' queues an analytics call. The connection attempt is inside Try/Finally, so the connection is
    ''' released whether or not the query succeeds.
    ''' </summary>
    Private Sub Mnu_Open_Tally_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Mnu_TCAAT_Open_Tally.Click


        ' The sender is cast to RibbonButton so its Id can be compared with the fixed Pro button
        ' identifier on the next line.
        Dim clickedButton As Microsoft.Office.Tools.Ribbon.RibbonButton = TryCast(sender, Microsoft.Office.Tools.Ribbon.RibbonButton)

        ' 👇 Set flag ONLY if Pro version button is clicked
        If clickedButton.Id = "Mnu_TCAATPro_OpenTally" Then
            ' TCAAT_Pro_SelectState is shared state that the dialog path can read. After the
            ' dialog closes it is set back to False, so on that path the flag only lasts for this
            ' one command.
            TCAAT_Pro_SelectState = True
        End If

        ' This stays Nothing unless the query returns a row. That Nothing is the "not running"
        ' signal tested after the Try block.
        Dim ReFirstFld As String = Nothing
        ' A parameterless connection is created up front so that objConn is never Nothing when
        ' Finally calls Dispose, even if an exception occurs before either DSN branch assigns it.
        Dim objConn As New Odbc.OdbcConnection
        Try


            Dim tDSN As String = Nothing
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources are
            ' registered separately for each bitness, so the DSN name must match the host Excel.
            ' For example, 64-bit Excel takes the second branch and uses TallyODBC64_9000.
            If IntPtr.Size = 4 Then
                objConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;")
            ElseIf IntPtr.Size = 8 Then
                objConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;")
            End If
            ' If nothing answers on the DSN, Open throws. Control jumps to the empty Catch,
            ' ReFirstFld stays Nothing, and the dialog path below is taken.
            objConn.Open()
            ' $Name is the field syntax this ODBC source expects. The query returns one row per
            ' company the source reports.
            Dim objCmd As New Odbc.OdbcCommand("Select $Name from Company", objConn)
            Dim objRdr As Odbc.OdbcDataReader = objCmd.ExecuteReader
            ' Each row overwrites the previous value, so the last row wins. For example, rows "A"
            ' then "B" leave ReFirstFld as "B", while zero rows leave it Nothing.
            While objRdr.Read
                ' Item(0) returns Object, which is converted implicitly to String on assignment.
                ReFirstFld = objRdr.Item(0)
            End While
            ' The reader and command are released here, before the connection is disposed in
            ' Finally.
            objRdr.Close()
            objCmd.Dispose()
            ' The shared gReFirstFld is updated only when the whole query succeeds. If Open or the
            ' query throws, it keeps whatever value it held before this click.
            gReFirstFld = ReFirstFld
        Catch ex As Exception
        Finally
            ' Finally runs on both success and failure. Disposing the connection also closes it if
            ' Open had succeeded.
            objConn.Dispose()
        End Try

        ' In Visual Basic, comparing a String with Nothing using = is also true for an empty
        ' string. So no rows, a failed connection, or a blank company name all lead to the dialog.
        If ReFirstFld = Nothing Then
            ' Frm_OpenTallyCompany takes over when no company name was read; how it starts or
            ' chooses a company is up to that form.
            Dim objFrmConnect As New Frm_OpenTallyCompany
            ' ShowDialog blocks until the form closes. The setting restore and the flag reset
            ' below therefore run only after the user has finished with it.
            objFrmConnect.ShowDialog()
        Else
            ' A company name was read, so the source is treated as already running and the user is
            ' only informed.
            MessageBox.Show("Tally is already open.", "TCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' EndProgressBar is called only on this branch, just before the method returns.
            EndProgressBar()
            ' Returning here skips the Excel setting restore, the flag reset and the analytics
            ' call that follow the If block.
            Exit Sub
        End If

        ' These two Excel settings are turned back on after the dialog, whatever state the dialog
        ' left them in.
        With Globals.ThisAddIn.Application
            ' With ScreenUpdating True, Excel redraws normally after the dialog's work.
            .ScreenUpdating = True
            ' With DisplayAlerts True, Excel's own confirmation prompts appear again.
            .DisplayAlerts = True
        End With

        'Mixpanel

        TCAAT_Pro_SelectState = False

        ' The Try only surrounds starting the task. Anything thrown later inside the task does not
        ' reach this Catch.
        Try
            ' Add_MixPanel receives the button label, the group label and an empty string, and
            ' runs on a thread-pool task that is not awaited. The click therefore returns without
            ' waiting for that call to finish.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_Open_Tally.Label, Grp_TCAAT_ExportFromTally.Label, ""))
        Catch ex As Exception
        End Try
    End Sub

End Class
