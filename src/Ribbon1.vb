Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Management
Imports System.ComponentModel

Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Text
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Security.Permissions
Imports System.Xml.XPath
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Net.Http.Headers

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase
#Region "Initialize Component"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon1))
        Me.T_CAAT = Me.Factory.CreateRibbonTab
        Me.Group_TCAAT_DataConversionTool = Me.Factory.CreateRibbonGroup
        Me.Mnu_TCAAT_HarmoniseSheet = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SalesReturns = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_PurchaseReturns = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ServicesJVs = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_BankCash = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ReceiptPayment = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Salaries = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_MapVouchers = Me.Factory.CreateRibbonButton
        Me.Group_TCAAT_ImportToTally = Me.Factory.CreateRibbonGroup
        Me.Mnu_TCAAT_SampleTemplates = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_MastersTemplate = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_VouchersTemplate = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_DataConversion = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ImportMasters = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ImportVouchers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ImportStatistics = Me.Factory.CreateRibbonButton
        Me.Grp_TCAAT_ExportFromTally = Me.Factory.CreateRibbonGroup
        Me.Mnu_TCAAT_Open_Tally = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TestData = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_IndexSheet = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TallyMaster = Me.Factory.CreateRibbonMenu
        Me.Mnu_tCAAT_CompanyGeneralInfo = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_MasterInfo = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Queries = Me.Factory.CreateRibbonButton
        Me.Mnu_DebtorsFollowUp = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Accounting = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_DayBook = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_DBTransactions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_BillWiseTransactions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_LedgerVouchers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_BankCashTransaction = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_BankGroupSummary = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ConsolidateLegders = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TrialBalance = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_ClosingLedgerBalances = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_GroupWise = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_LedgerWise = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_LedgersWithGroups = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_PeriodWise = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_MultipleCompanies = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_QueryMasters = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_ListOfLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_LedgerGroups = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_GroupConfig = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_RevenueLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SpecificRevenueLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ExpenseLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SpecificExpenseLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SpecificLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_GSTRelatedLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_VoucherTypes = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Inventory = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_InventoryTransactions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_StockSummary = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_StockItems = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_ItemConfiguration = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_InventoryBalances = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CategoryAnalysis = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_GroupSummary = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_StockItemDetails = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_StockItemList = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_StockGroupDetails = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Godowns = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CostCentre = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_CCTransactions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Breakup = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_BreakUp_CostCentre = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_LedgerCost = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CategorySummary = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CC_Category = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Payroll = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_PayrollTransaction = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Employees = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_Salary = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_List = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ProfTax = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_IncomeTax = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_Classification = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TDSRates = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Reports = Me.Factory.CreateRibbonMenu
        Me.Mnu_BalanceSheet = Me.Factory.CreateRibbonButton
        Me.Mnu_ProfitAndLoss = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SalesReports = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_SalesRegisters = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SalesLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SalesAllOrders = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_PurchaseReports = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_PurchaseRegisters = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_PurchaseLedgers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_PurchaseAllOrders = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_OtherReports = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_OtherContra = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_OtherCreditNote = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_OtherDebitNote = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_OtherJournal = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_OtherPayment = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_OtherReceipt = Me.Factory.CreateRibbonButton
        Me.Mnu_SalesReg4Zen = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Analyse = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_Audit = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_AuditSummaries = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Compliances = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Exceptions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ContraBalance = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CashTransactions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_MISDetails = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_DailyBreakup = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Ratios = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CrossTab = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Sparklines = Me.Factory.CreateRibbonButton
        Me.Mnu_LedgerScrutiny3 = Me.Factory.CreateRibbonButton
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Statistics = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_AllVouchers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_AllUsers = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_RelativeSizeFactor = Me.Factory.CreateRibbonButton
        Me.Mnu_Repeated_Transactions = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Validate = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_ValidatePatterns = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ValidateGSTIN = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_FilterAndExtract = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TrimMasters = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ScheduleIII = Me.Factory.CreateRibbonButton
        Me.Grp_OpenAI = Me.Factory.CreateRibbonGroup
        Me.Mnu_NaturalLang2TallySQL = Me.Factory.CreateRibbonButton
        Me.Group_TCAAT_Tools = Me.Factory.CreateRibbonGroup
        Me.Mnu_TCAAT_ImportLog = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SearchAndRun = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_HideUnhide = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_HideUnhideByPanels = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_HideUnhideByModules = Me.Factory.CreateRibbonButton
        Me.Group_TCAAT_HelpAndOptions = Me.Factory.CreateRibbonGroup
        Me.Mnu_TCAAT_Help = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_FAQ = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Help_Contents = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Help_Search = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ReleaseNote = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Updates = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_GettingStarted = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Guidelines = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TipOfTheDay = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Online = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_Videos = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Support = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Feedback = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ContactUs = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_CRM_Portal_Login = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_TallySettings = Me.Factory.CreateRibbonButton
        Me.Separator20 = Me.Factory.CreateRibbonSeparator
        Me.Mnu_TCAAT_ConnectionCheck = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Licensing = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_License = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_PaidLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_FreeLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_RenewalOrAddLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_SurrenderLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ReActivate = Me.Factory.CreateRibbonMenu
        Me.Mnu_TCAAT_Reactivate_Surrender_License = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Reactivate_Formatted_License = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_AddLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_RequestLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_Register = Me.Factory.CreateRibbonButton
        Me.Mnu_TCAAT_ABoutUs = Me.Factory.CreateRibbonButton
        Me.Group_Activate_Wincaat = Me.Factory.CreateRibbonGroup
        Me.Mnu_WinCAAT_NewActivate = Me.Factory.CreateRibbonMenu
        Me.Btn_WinCAAT_NewLicense = Me.Factory.CreateRibbonButton
        Me.Mnu_WinCAAT_Demo_License = Me.Factory.CreateRibbonButton
        Me.Mnu_WincAAT_Renew_Add = Me.Factory.CreateRibbonButton
        Me.Btn_WinCAAT_Renew_License = Me.Factory.CreateRibbonButton
        Me.Mnu_WinCAAT_ReActivate = Me.Factory.CreateRibbonMenu
        Me.Btn_Refresh_License = Me.Factory.CreateRibbonButton
        Me.Btn_WinCAAT_Reactivate_Surrender_License = Me.Factory.CreateRibbonButton
        Me.Btn_WinCAAT_Reactivate_Formatted_License = Me.Factory.CreateRibbonButton
        Me.Btn_WINCAAT_Reactive_Formatted_Demo = Me.Factory.CreateRibbonButton
        Me.Btn_Migrate_License_To_Loc_Mac = Me.Factory.CreateRibbonButton
        Me.Btn_WinCAAT_Cust_Tabs = Me.Factory.CreateRibbonButton
        Me.Btn_UnInstallWinCAAT = Me.Factory.CreateRibbonButton
        Me.Btn_Update_License = Me.Factory.CreateRibbonButton
        Me.T_CAAT.SuspendLayout()
        Me.Group_TCAAT_DataConversionTool.SuspendLayout()
        Me.Group_TCAAT_ImportToTally.SuspendLayout()
        Me.Grp_TCAAT_ExportFromTally.SuspendLayout()
        Me.Grp_OpenAI.SuspendLayout()
        Me.Group_TCAAT_Tools.SuspendLayout()
        Me.Group_TCAAT_HelpAndOptions.SuspendLayout()
        Me.Group_Activate_Wincaat.SuspendLayout()
        Me.SuspendLayout()
        '
        'T_CAAT
        '
        Me.T_CAAT.Groups.Add(Me.Group_TCAAT_DataConversionTool)
        Me.T_CAAT.Groups.Add(Me.Group_TCAAT_ImportToTally)
        Me.T_CAAT.Groups.Add(Me.Grp_TCAAT_ExportFromTally)
        Me.T_CAAT.Groups.Add(Me.Grp_OpenAI)
        Me.T_CAAT.Groups.Add(Me.Group_TCAAT_Tools)
        Me.T_CAAT.Groups.Add(Me.Group_TCAAT_HelpAndOptions)
        Me.T_CAAT.Groups.Add(Me.Group_Activate_Wincaat)
        Me.T_CAAT.Label = "T-CAAT"
        Me.T_CAAT.Name = "T_CAAT"
        '
        'Group_TCAAT_DataConversionTool
        '
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_HarmoniseSheet)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_SalesReturns)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_PurchaseReturns)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_ServicesJVs)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_BankCash)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_ReceiptPayment)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_Salaries)
        Me.Group_TCAAT_DataConversionTool.Items.Add(Me.Mnu_TCAAT_MapVouchers)
        Me.Group_TCAAT_DataConversionTool.Label = "Data Conversion Tool"
        Me.Group_TCAAT_DataConversionTool.Name = "Group_TCAAT_DataConversionTool"
        Me.Group_TCAAT_DataConversionTool.Visible = False
        '
        'Mnu_TCAAT_HarmoniseSheet
        '
        Me.Mnu_TCAAT_HarmoniseSheet.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_HarmoniseSheet.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Harmonize
        Me.Mnu_TCAAT_HarmoniseSheet.Label = "Harmonize Sheet"
        Me.Mnu_TCAAT_HarmoniseSheet.Name = "Mnu_TCAAT_HarmoniseSheet"
        Me.Mnu_TCAAT_HarmoniseSheet.ScreenTip = "E2Tally-Soft - Configure And Create"
        Me.Mnu_TCAAT_HarmoniseSheet.ShowImage = True
        '
        'Mnu_TCAAT_SalesReturns
        '
        Me.Mnu_TCAAT_SalesReturns.Image = Global.T_CAAT.My.Resources.Resources.E2T_SalesReturns
        Me.Mnu_TCAAT_SalesReturns.Label = "Sales / Returns"
        Me.Mnu_TCAAT_SalesReturns.Name = "Mnu_TCAAT_SalesReturns"
        Me.Mnu_TCAAT_SalesReturns.ScreenTip = "E2Tally-Soft - Sales / Returns"
        Me.Mnu_TCAAT_SalesReturns.ShowImage = True
        '
        'Mnu_TCAAT_PurchaseReturns
        '
        Me.Mnu_TCAAT_PurchaseReturns.Image = Global.T_CAAT.My.Resources.Resources.E2T_Purchase
        Me.Mnu_TCAAT_PurchaseReturns.Label = "Purchases / Returns"
        Me.Mnu_TCAAT_PurchaseReturns.Name = "Mnu_TCAAT_PurchaseReturns"
        Me.Mnu_TCAAT_PurchaseReturns.ScreenTip = "E2Tally-Soft - Purchases / Returns"
        Me.Mnu_TCAAT_PurchaseReturns.ShowImage = True
        '
        'Mnu_TCAAT_ServicesJVs
        '
        Me.Mnu_TCAAT_ServicesJVs.Image = Global.T_CAAT.My.Resources.Resources.E2T_ServiceAndJournal
        Me.Mnu_TCAAT_ServicesJVs.Label = "Services / JV(s)"
        Me.Mnu_TCAAT_ServicesJVs.Name = "Mnu_TCAAT_ServicesJVs"
        Me.Mnu_TCAAT_ServicesJVs.ScreenTip = "E2Tally-Soft - Services/JV(s)"
        Me.Mnu_TCAAT_ServicesJVs.ShowImage = True
        '
        'Mnu_TCAAT_BankCash
        '
        Me.Mnu_TCAAT_BankCash.Image = Global.T_CAAT.My.Resources.Resources.E2T_BankAndCash
        Me.Mnu_TCAAT_BankCash.Label = "Bank / Cash"
        Me.Mnu_TCAAT_BankCash.Name = "Mnu_TCAAT_BankCash"
        Me.Mnu_TCAAT_BankCash.ScreenTip = "E2Tally-Soft - Bank / Cash"
        Me.Mnu_TCAAT_BankCash.ShowImage = True
        '
        'Mnu_TCAAT_ReceiptPayment
        '
        Me.Mnu_TCAAT_ReceiptPayment.Image = Global.T_CAAT.My.Resources.Resources.E2T_ReceiptAndPayment
        Me.Mnu_TCAAT_ReceiptPayment.Label = "Rct / Pymt"
        Me.Mnu_TCAAT_ReceiptPayment.Name = "Mnu_TCAAT_ReceiptPayment"
        Me.Mnu_TCAAT_ReceiptPayment.ScreenTip = "E2Tally-Soft - Rct / Pymt"
        Me.Mnu_TCAAT_ReceiptPayment.ShowImage = True
        '
        'Mnu_TCAAT_Salaries
        '
        Me.Mnu_TCAAT_Salaries.Image = Global.T_CAAT.My.Resources.Resources.E2T_Salaries
        Me.Mnu_TCAAT_Salaries.Label = "Salaries"
        Me.Mnu_TCAAT_Salaries.Name = "Mnu_TCAAT_Salaries"
        Me.Mnu_TCAAT_Salaries.ScreenTip = "E2Tally-Soft - Salaries"
        Me.Mnu_TCAAT_Salaries.ShowImage = True
        '
        'Mnu_TCAAT_MapVouchers
        '
        Me.Mnu_TCAAT_MapVouchers.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_MapVouchers.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_MapVouchers
        Me.Mnu_TCAAT_MapVouchers.Label = "Map Vouchers"
        Me.Mnu_TCAAT_MapVouchers.Name = "Mnu_TCAAT_MapVouchers"
        Me.Mnu_TCAAT_MapVouchers.ScreenTip = "E2Tally-Soft - Map Vouchers"
        Me.Mnu_TCAAT_MapVouchers.ShowImage = True
        Me.Mnu_TCAAT_MapVouchers.SuperTip = resources.GetString("Mnu_TCAAT_MapVouchers.SuperTip")
        '
        'Group_TCAAT_ImportToTally
        '
        Me.Group_TCAAT_ImportToTally.Items.Add(Me.Mnu_TCAAT_SampleTemplates)
        Me.Group_TCAAT_ImportToTally.Items.Add(Me.Mnu_TCAAT_ImportMasters)
        Me.Group_TCAAT_ImportToTally.Items.Add(Me.Mnu_TCAAT_ImportVouchers)
        Me.Group_TCAAT_ImportToTally.Items.Add(Me.Mnu_TCAAT_ImportStatistics)
        Me.Group_TCAAT_ImportToTally.Label = "Import To Tally"
        Me.Group_TCAAT_ImportToTally.Name = "Group_TCAAT_ImportToTally"
        Me.Group_TCAAT_ImportToTally.Visible = False
        '
        'Mnu_TCAAT_SampleTemplates
        '
        Me.Mnu_TCAAT_SampleTemplates.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_SampleTemplates.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_SampleData
        Me.Mnu_TCAAT_SampleTemplates.Items.Add(Me.Mnu_TCAAT_MastersTemplate)
        Me.Mnu_TCAAT_SampleTemplates.Items.Add(Me.Mnu_TCAAT_VouchersTemplate)
        Me.Mnu_TCAAT_SampleTemplates.Items.Add(Me.Mnu_TCAAT_DataConversion)
        Me.Mnu_TCAAT_SampleTemplates.Label = "Sample Templates"
        Me.Mnu_TCAAT_SampleTemplates.Name = "Mnu_TCAAT_SampleTemplates"
        Me.Mnu_TCAAT_SampleTemplates.ScreenTip = "T-CAAT - Sample Templates"
        Me.Mnu_TCAAT_SampleTemplates.ShowImage = True
        '
        'Mnu_TCAAT_MastersTemplate
        '
        Me.Mnu_TCAAT_MastersTemplate.Image = Global.T_CAAT.My.Resources.Resources.E2T_Masters
        Me.Mnu_TCAAT_MastersTemplate.Label = "Masters"
        Me.Mnu_TCAAT_MastersTemplate.Name = "Mnu_TCAAT_MastersTemplate"
        Me.Mnu_TCAAT_MastersTemplate.ScreenTip = "E2Tally-Soft - Masters"
        Me.Mnu_TCAAT_MastersTemplate.ShowImage = True
        '
        'Mnu_TCAAT_VouchersTemplate
        '
        Me.Mnu_TCAAT_VouchersTemplate.Image = Global.T_CAAT.My.Resources.Resources.E2T_Vouchers
        Me.Mnu_TCAAT_VouchersTemplate.Label = "Vouchers"
        Me.Mnu_TCAAT_VouchersTemplate.Name = "Mnu_TCAAT_VouchersTemplate"
        Me.Mnu_TCAAT_VouchersTemplate.ScreenTip = "E2Tally-Soft - Vouchers"
        Me.Mnu_TCAAT_VouchersTemplate.ShowImage = True
        '
        'Mnu_TCAAT_DataConversion
        '
        Me.Mnu_TCAAT_DataConversion.Image = Global.T_CAAT.My.Resources.Resources.E2T_Convert2Vch
        Me.Mnu_TCAAT_DataConversion.Label = "Data Conversion"
        Me.Mnu_TCAAT_DataConversion.Name = "Mnu_TCAAT_DataConversion"
        Me.Mnu_TCAAT_DataConversion.ScreenTip = "E2Tally-Soft - Convert2Vch"
        Me.Mnu_TCAAT_DataConversion.ShowImage = True
        Me.Mnu_TCAAT_DataConversion.Tag = ""
        '
        'Mnu_TCAAT_ImportMasters
        '
        Me.Mnu_TCAAT_ImportMasters.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_ImportMasters.Image = Global.T_CAAT.My.Resources.Resources.E2T_Masters
        Me.Mnu_TCAAT_ImportMasters.Label = "Masters"
        Me.Mnu_TCAAT_ImportMasters.Name = "Mnu_TCAAT_ImportMasters"
        Me.Mnu_TCAAT_ImportMasters.ScreenTip = "E2Tally-Soft - Masters"
        Me.Mnu_TCAAT_ImportMasters.ShowImage = True
        '
        'Mnu_TCAAT_ImportVouchers
        '
        Me.Mnu_TCAAT_ImportVouchers.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_ImportVouchers.Image = Global.T_CAAT.My.Resources.Resources.E2T_Vouchers
        Me.Mnu_TCAAT_ImportVouchers.Label = "Vouchers"
        Me.Mnu_TCAAT_ImportVouchers.Name = "Mnu_TCAAT_ImportVouchers"
        Me.Mnu_TCAAT_ImportVouchers.ScreenTip = "E2Tally-Soft - Vouchers"
        Me.Mnu_TCAAT_ImportVouchers.ShowImage = True
        '
        'Mnu_TCAAT_ImportStatistics
        '
        Me.Mnu_TCAAT_ImportStatistics.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_ImportStatistics.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Statistics
        Me.Mnu_TCAAT_ImportStatistics.Label = "Statistics"
        Me.Mnu_TCAAT_ImportStatistics.Name = "Mnu_TCAAT_ImportStatistics"
        Me.Mnu_TCAAT_ImportStatistics.ScreenTip = "E2Tally-Soft - Statistics"
        Me.Mnu_TCAAT_ImportStatistics.ShowImage = True
        Me.Mnu_TCAAT_ImportStatistics.Visible = False
        '
        'Grp_TCAAT_ExportFromTally
        '
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_Open_Tally)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_TestData)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_IndexSheet)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_TallyMaster)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_Accounting)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_Inventory)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_CostCentre)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_Payroll)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_Reports)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_Analyse)
        Me.Grp_TCAAT_ExportFromTally.Items.Add(Me.Mnu_TCAAT_ScheduleIII)
        Me.Grp_TCAAT_ExportFromTally.Label = "Export From Tally"
        Me.Grp_TCAAT_ExportFromTally.Name = "Grp_TCAAT_ExportFromTally"
        Me.Grp_TCAAT_ExportFromTally.Visible = False
        '
        'Mnu_TCAAT_Open_Tally
        '
        Me.Mnu_TCAAT_Open_Tally.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_Open_Tally.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Tally
        Me.Mnu_TCAAT_Open_Tally.Label = "Open Tally"
        Me.Mnu_TCAAT_Open_Tally.Name = "Mnu_TCAAT_Open_Tally"
        Me.Mnu_TCAAT_Open_Tally.ScreenTip = "T-CAAT - Open Tally"
        Me.Mnu_TCAAT_Open_Tally.ShowImage = True
        '
        'Mnu_TCAAT_TestData
        '
        Me.Mnu_TCAAT_TestData.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_TestData.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_SampleData
        Me.Mnu_TCAAT_TestData.Label = "Test Data"
        Me.Mnu_TCAAT_TestData.Name = "Mnu_TCAAT_TestData"
        Me.Mnu_TCAAT_TestData.ScreenTip = "T-CAAT - Test Data"
        Me.Mnu_TCAAT_TestData.ShowImage = True
        '
        'Mnu_TCAAT_IndexSheet
        '
        Me.Mnu_TCAAT_IndexSheet.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_IndexSheet.Image = Global.T_CAAT.My.Resources.Resources.TE_IndexSheet
        Me.Mnu_TCAAT_IndexSheet.Label = "Index Sheet"
        Me.Mnu_TCAAT_IndexSheet.Name = "Mnu_TCAAT_IndexSheet"
        Me.Mnu_TCAAT_IndexSheet.ScreenTip = "T-CAAT - Index Sheet"
        Me.Mnu_TCAAT_IndexSheet.ShowImage = True
        '
        'Mnu_TCAAT_TallyMaster
        '
        Me.Mnu_TCAAT_TallyMaster.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_TallyMaster.Image = Global.T_CAAT.My.Resources.Resources.TE_TallyMaster
        Me.Mnu_TCAAT_TallyMaster.Items.Add(Me.Mnu_tCAAT_CompanyGeneralInfo)
        Me.Mnu_TCAAT_TallyMaster.Items.Add(Me.Mnu_TCAAT_MasterInfo)
        Me.Mnu_TCAAT_TallyMaster.Items.Add(Me.Mnu_TCAAT_Queries)
        Me.Mnu_TCAAT_TallyMaster.Items.Add(Me.Mnu_DebtorsFollowUp)
        Me.Mnu_TCAAT_TallyMaster.Label = "Tally Master"
        Me.Mnu_TCAAT_TallyMaster.Name = "Mnu_TCAAT_TallyMaster"
        Me.Mnu_TCAAT_TallyMaster.ScreenTip = "T-CAAT - Tally Master"
        Me.Mnu_TCAAT_TallyMaster.ShowImage = True
        '
        'Mnu_tCAAT_CompanyGeneralInfo
        '
        Me.Mnu_tCAAT_CompanyGeneralInfo.Image = Global.T_CAAT.My.Resources.Resources.GeneralInfo
        Me.Mnu_tCAAT_CompanyGeneralInfo.Label = "General Info"
        Me.Mnu_tCAAT_CompanyGeneralInfo.Name = "Mnu_tCAAT_CompanyGeneralInfo"
        Me.Mnu_tCAAT_CompanyGeneralInfo.ScreenTip = "T-CAAT - General Info"
        Me.Mnu_tCAAT_CompanyGeneralInfo.ShowImage = True
        Me.Mnu_tCAAT_CompanyGeneralInfo.Visible = False
        '
        'Mnu_TCAAT_MasterInfo
        '
        Me.Mnu_TCAAT_MasterInfo.Image = Global.T_CAAT.My.Resources.Resources.MasterInfo
        Me.Mnu_TCAAT_MasterInfo.Label = "Master Info"
        Me.Mnu_TCAAT_MasterInfo.Name = "Mnu_TCAAT_MasterInfo"
        Me.Mnu_TCAAT_MasterInfo.ScreenTip = "T-CAAT - Master Info"
        Me.Mnu_TCAAT_MasterInfo.ShowImage = True
        '
        'Mnu_TCAAT_Queries
        '
        Me.Mnu_TCAAT_Queries.Image = Global.T_CAAT.My.Resources.Resources.Queries
        Me.Mnu_TCAAT_Queries.Label = "Queries"
        Me.Mnu_TCAAT_Queries.Name = "Mnu_TCAAT_Queries"
        Me.Mnu_TCAAT_Queries.ScreenTip = "T-CAAT - Queries"
        Me.Mnu_TCAAT_Queries.ShowImage = True
        '
        'Mnu_DebtorsFollowUp
        '
        Me.Mnu_DebtorsFollowUp.Image = Global.T_CAAT.My.Resources.Resources.DebtorFollowUp
        Me.Mnu_DebtorsFollowUp.Label = "Debtor Follow-Up"
        Me.Mnu_DebtorsFollowUp.Name = "Mnu_DebtorsFollowUp"
        Me.Mnu_DebtorsFollowUp.ScreenTip = "T-CAAT - Debtor Follow-Up"
        Me.Mnu_DebtorsFollowUp.ShowImage = True
        '
        'Mnu_TCAAT_Accounting
        '
        Me.Mnu_TCAAT_Accounting.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_Accounting.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Accounting
        Me.Mnu_TCAAT_Accounting.Items.Add(Me.Mnu_TCAAT_DayBook)
        Me.Mnu_TCAAT_Accounting.Items.Add(Me.Mnu_TCAAT_TrialBalance)
        Me.Mnu_TCAAT_Accounting.Items.Add(Me.Mnu_TCAAT_QueryMasters)
        Me.Mnu_TCAAT_Accounting.Label = "Accounting"
        Me.Mnu_TCAAT_Accounting.Name = "Mnu_TCAAT_Accounting"
        Me.Mnu_TCAAT_Accounting.ScreenTip = "T-CAAT - Accounting"
        Me.Mnu_TCAAT_Accounting.ShowImage = True
        '
        'Mnu_TCAAT_DayBook
        '
        Me.Mnu_TCAAT_DayBook.Image = Global.T_CAAT.My.Resources.Resources.DayBook
        Me.Mnu_TCAAT_DayBook.Items.Add(Me.Mnu_TCAAT_DBTransactions)
        Me.Mnu_TCAAT_DayBook.Items.Add(Me.Mnu_TCAAT_BillWiseTransactions)
        Me.Mnu_TCAAT_DayBook.Items.Add(Me.Mnu_TCAAT_LedgerVouchers)
        Me.Mnu_TCAAT_DayBook.Items.Add(Me.Mnu_TCAAT_BankCashTransaction)
        Me.Mnu_TCAAT_DayBook.Items.Add(Me.Mnu_TCAAT_BankGroupSummary)
        Me.Mnu_TCAAT_DayBook.Items.Add(Me.Mnu_TCAAT_ConsolidateLegders)
        Me.Mnu_TCAAT_DayBook.Label = "DayBook"
        Me.Mnu_TCAAT_DayBook.Name = "Mnu_TCAAT_DayBook"
        Me.Mnu_TCAAT_DayBook.ScreenTip = "T-CAAT - DayBook"
        Me.Mnu_TCAAT_DayBook.ShowImage = True
        '
        'Mnu_TCAAT_DBTransactions
        '
        Me.Mnu_TCAAT_DBTransactions.Image = Global.T_CAAT.My.Resources.Resources.Transactions
        Me.Mnu_TCAAT_DBTransactions.Label = "Transactions"
        Me.Mnu_TCAAT_DBTransactions.Name = "Mnu_TCAAT_DBTransactions"
        Me.Mnu_TCAAT_DBTransactions.ScreenTip = "T-CAAT - Transactions"
        Me.Mnu_TCAAT_DBTransactions.ShowImage = True
        '
        'Mnu_TCAAT_BillWiseTransactions
        '
        Me.Mnu_TCAAT_BillWiseTransactions.Image = Global.T_CAAT.My.Resources.Resources.BillWiseTransactions
        Me.Mnu_TCAAT_BillWiseTransactions.Label = "Bill-wise Transactions"
        Me.Mnu_TCAAT_BillWiseTransactions.Name = "Mnu_TCAAT_BillWiseTransactions"
        Me.Mnu_TCAAT_BillWiseTransactions.ScreenTip = "T-CAAT - Bill wise Transactions"
        Me.Mnu_TCAAT_BillWiseTransactions.ShowImage = True
        '
        'Mnu_TCAAT_LedgerVouchers
        '
        Me.Mnu_TCAAT_LedgerVouchers.Image = Global.T_CAAT.My.Resources.Resources.LedgerAndGroup
        Me.Mnu_TCAAT_LedgerVouchers.Label = "Ledger Vouchers"
        Me.Mnu_TCAAT_LedgerVouchers.Name = "Mnu_TCAAT_LedgerVouchers"
        Me.Mnu_TCAAT_LedgerVouchers.ScreenTip = "T-CAAT - Ledger Vouchers"
        Me.Mnu_TCAAT_LedgerVouchers.ShowImage = True
        '
        'Mnu_TCAAT_BankCashTransaction
        '
        Me.Mnu_TCAAT_BankCashTransaction.Image = Global.T_CAAT.My.Resources.Resources.CashAndBank
        Me.Mnu_TCAAT_BankCashTransaction.Label = "Cash && Bank Transactions"
        Me.Mnu_TCAAT_BankCashTransaction.Name = "Mnu_TCAAT_BankCashTransaction"
        Me.Mnu_TCAAT_BankCashTransaction.ScreenTip = "T-CAAT - Cash && Bank Transactions"
        Me.Mnu_TCAAT_BankCashTransaction.ShowImage = True
        '
        'Mnu_TCAAT_BankGroupSummary
        '
        Me.Mnu_TCAAT_BankGroupSummary.Image = Global.T_CAAT.My.Resources.Resources.GroupSummary
        Me.Mnu_TCAAT_BankGroupSummary.Label = "Bank Group Summary"
        Me.Mnu_TCAAT_BankGroupSummary.Name = "Mnu_TCAAT_BankGroupSummary"
        Me.Mnu_TCAAT_BankGroupSummary.ScreenTip = "T-CAAT - Bank Group Summary"
        Me.Mnu_TCAAT_BankGroupSummary.ShowImage = True
        '
        'Mnu_TCAAT_ConsolidateLegders
        '
        Me.Mnu_TCAAT_ConsolidateLegders.Image = Global.T_CAAT.My.Resources.Resources.Consolidate
        Me.Mnu_TCAAT_ConsolidateLegders.Label = "Consolidate Legders"
        Me.Mnu_TCAAT_ConsolidateLegders.Name = "Mnu_TCAAT_ConsolidateLegders"
        Me.Mnu_TCAAT_ConsolidateLegders.ScreenTip = "T-CAAT - Consolidate Legders"
        Me.Mnu_TCAAT_ConsolidateLegders.ShowImage = True
        '
        'Mnu_TCAAT_TrialBalance
        '
        Me.Mnu_TCAAT_TrialBalance.Image = Global.T_CAAT.My.Resources.Resources.Trial_Balance
        Me.Mnu_TCAAT_TrialBalance.Items.Add(Me.Mnu_TCAAT_ClosingLedgerBalances)
        Me.Mnu_TCAAT_TrialBalance.Items.Add(Me.Mnu_TCAAT_GroupWise)
        Me.Mnu_TCAAT_TrialBalance.Items.Add(Me.Mnu_TCAAT_LedgerWise)
        Me.Mnu_TCAAT_TrialBalance.Items.Add(Me.Mnu_TCAAT_LedgersWithGroups)
        Me.Mnu_TCAAT_TrialBalance.Items.Add(Me.Mnu_TCAAT_PeriodWise)
        Me.Mnu_TCAAT_TrialBalance.Items.Add(Me.Mnu_TCAAT_MultipleCompanies)
        Me.Mnu_TCAAT_TrialBalance.Label = "Trial Balance"
        Me.Mnu_TCAAT_TrialBalance.Name = "Mnu_TCAAT_TrialBalance"
        Me.Mnu_TCAAT_TrialBalance.ScreenTip = "T-CAAT - Trial Balance"
        Me.Mnu_TCAAT_TrialBalance.ShowImage = True
        '
        'Mnu_TCAAT_ClosingLedgerBalances
        '
        Me.Mnu_TCAAT_ClosingLedgerBalances.Image = Global.T_CAAT.My.Resources.Resources.ClosingLedgerBalances
        Me.Mnu_TCAAT_ClosingLedgerBalances.Label = "Closing Ledger Balances"
        Me.Mnu_TCAAT_ClosingLedgerBalances.Name = "Mnu_TCAAT_ClosingLedgerBalances"
        Me.Mnu_TCAAT_ClosingLedgerBalances.ScreenTip = "T-CAAT - Closing Ledger Balances"
        Me.Mnu_TCAAT_ClosingLedgerBalances.ShowImage = True
        '
        'Mnu_TCAAT_GroupWise
        '
        Me.Mnu_TCAAT_GroupWise.Image = Global.T_CAAT.My.Resources.Resources.Groupwise
        Me.Mnu_TCAAT_GroupWise.Label = "Group Wise"
        Me.Mnu_TCAAT_GroupWise.Name = "Mnu_TCAAT_GroupWise"
        Me.Mnu_TCAAT_GroupWise.ScreenTip = "T-CAAT - Group Wise"
        Me.Mnu_TCAAT_GroupWise.ShowImage = True
        '
        'Mnu_TCAAT_LedgerWise
        '
        Me.Mnu_TCAAT_LedgerWise.Image = Global.T_CAAT.My.Resources.Resources.LedgerWise
        Me.Mnu_TCAAT_LedgerWise.Label = "Ledger Wise"
        Me.Mnu_TCAAT_LedgerWise.Name = "Mnu_TCAAT_LedgerWise"
        Me.Mnu_TCAAT_LedgerWise.ScreenTip = "T-CAAT - Ledger Wise"
        Me.Mnu_TCAAT_LedgerWise.ShowImage = True
        '
        'Mnu_TCAAT_LedgersWithGroups
        '
        Me.Mnu_TCAAT_LedgersWithGroups.Image = Global.T_CAAT.My.Resources.Resources.LedgerAndGroup
        Me.Mnu_TCAAT_LedgersWithGroups.Label = "Ledgers with Groups"
        Me.Mnu_TCAAT_LedgersWithGroups.Name = "Mnu_TCAAT_LedgersWithGroups"
        Me.Mnu_TCAAT_LedgersWithGroups.ScreenTip = "T-CAAT - Ledgers with Groups"
        Me.Mnu_TCAAT_LedgersWithGroups.ShowImage = True
        '
        'Mnu_TCAAT_PeriodWise
        '
        Me.Mnu_TCAAT_PeriodWise.Image = Global.T_CAAT.My.Resources.Resources.PeriodWise
        Me.Mnu_TCAAT_PeriodWise.Label = "Period-wise"
        Me.Mnu_TCAAT_PeriodWise.Name = "Mnu_TCAAT_PeriodWise"
        Me.Mnu_TCAAT_PeriodWise.ScreenTip = "T-CAAT - Period wise"
        Me.Mnu_TCAAT_PeriodWise.ShowImage = True
        '
        'Mnu_TCAAT_MultipleCompanies
        '
        Me.Mnu_TCAAT_MultipleCompanies.Image = Global.T_CAAT.My.Resources.Resources.Consolidate
        Me.Mnu_TCAAT_MultipleCompanies.Label = "For Multiple Companies"
        Me.Mnu_TCAAT_MultipleCompanies.Name = "Mnu_TCAAT_MultipleCompanies"
        Me.Mnu_TCAAT_MultipleCompanies.ScreenTip = "T-CAAT - For Multiple Companies"
        Me.Mnu_TCAAT_MultipleCompanies.ShowImage = True
        '
        'Mnu_TCAAT_QueryMasters
        '
        Me.Mnu_TCAAT_QueryMasters.Image = Global.T_CAAT.My.Resources.Resources.QueryMasters
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_ListOfLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_LedgerGroups)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_GroupConfig)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_RevenueLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_SpecificRevenueLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_ExpenseLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_SpecificExpenseLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_SpecificLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_GSTRelatedLedgers)
        Me.Mnu_TCAAT_QueryMasters.Items.Add(Me.Mnu_TCAAT_VoucherTypes)
        Me.Mnu_TCAAT_QueryMasters.Label = "Query-Masters"
        Me.Mnu_TCAAT_QueryMasters.Name = "Mnu_TCAAT_QueryMasters"
        Me.Mnu_TCAAT_QueryMasters.ScreenTip = "T-CAAT - Query-Masters"
        Me.Mnu_TCAAT_QueryMasters.ShowImage = True
        '
        'Mnu_TCAAT_ListOfLedgers
        '
        Me.Mnu_TCAAT_ListOfLedgers.Image = Global.T_CAAT.My.Resources.Resources.LedgerScrutiny2
        Me.Mnu_TCAAT_ListOfLedgers.Label = "List Of Ledgers"
        Me.Mnu_TCAAT_ListOfLedgers.Name = "Mnu_TCAAT_ListOfLedgers"
        Me.Mnu_TCAAT_ListOfLedgers.ScreenTip = "T-CAAT - List of Ledgers"
        Me.Mnu_TCAAT_ListOfLedgers.ShowImage = True
        '
        'Mnu_TCAAT_LedgerGroups
        '
        Me.Mnu_TCAAT_LedgerGroups.Image = Global.T_CAAT.My.Resources.Resources.LedgerAndGroup
        Me.Mnu_TCAAT_LedgerGroups.Label = "Ledger Groups"
        Me.Mnu_TCAAT_LedgerGroups.Name = "Mnu_TCAAT_LedgerGroups"
        Me.Mnu_TCAAT_LedgerGroups.ScreenTip = "T-CAAT - Ledger Groups"
        Me.Mnu_TCAAT_LedgerGroups.ShowImage = True
        '
        'Mnu_TCAAT_GroupConfig
        '
        Me.Mnu_TCAAT_GroupConfig.Image = Global.T_CAAT.My.Resources.Resources.Groupwise
        Me.Mnu_TCAAT_GroupConfig.Label = "Group Config"
        Me.Mnu_TCAAT_GroupConfig.Name = "Mnu_TCAAT_GroupConfig"
        Me.Mnu_TCAAT_GroupConfig.ScreenTip = "T-CAAT - Group Config"
        Me.Mnu_TCAAT_GroupConfig.ShowImage = True
        '
        'Mnu_TCAAT_RevenueLedgers
        '
        Me.Mnu_TCAAT_RevenueLedgers.Image = Global.T_CAAT.My.Resources.Resources.RerunTask
        Me.Mnu_TCAAT_RevenueLedgers.Label = "Revenue Ledgers"
        Me.Mnu_TCAAT_RevenueLedgers.Name = "Mnu_TCAAT_RevenueLedgers"
        Me.Mnu_TCAAT_RevenueLedgers.ScreenTip = "T-CAAT - Revenue Ledgers"
        Me.Mnu_TCAAT_RevenueLedgers.ShowImage = True
        '
        'Mnu_TCAAT_SpecificRevenueLedgers
        '
        Me.Mnu_TCAAT_SpecificRevenueLedgers.Image = Global.T_CAAT.My.Resources.Resources.save32
        Me.Mnu_TCAAT_SpecificRevenueLedgers.Label = "Specific Revenue Ledgers"
        Me.Mnu_TCAAT_SpecificRevenueLedgers.Name = "Mnu_TCAAT_SpecificRevenueLedgers"
        Me.Mnu_TCAAT_SpecificRevenueLedgers.ScreenTip = "T-CAAT - Specific Revenue Ledgers"
        Me.Mnu_TCAAT_SpecificRevenueLedgers.ShowImage = True
        '
        'Mnu_TCAAT_ExpenseLedgers
        '
        Me.Mnu_TCAAT_ExpenseLedgers.Image = Global.T_CAAT.My.Resources.Resources.ExcelLog
        Me.Mnu_TCAAT_ExpenseLedgers.Label = "Expense Ledgers"
        Me.Mnu_TCAAT_ExpenseLedgers.Name = "Mnu_TCAAT_ExpenseLedgers"
        Me.Mnu_TCAAT_ExpenseLedgers.ScreenTip = "T-CAAT - Expense Ledgers"
        Me.Mnu_TCAAT_ExpenseLedgers.ShowImage = True
        '
        'Mnu_TCAAT_SpecificExpenseLedgers
        '
        Me.Mnu_TCAAT_SpecificExpenseLedgers.Image = Global.T_CAAT.My.Resources.Resources.Feedback
        Me.Mnu_TCAAT_SpecificExpenseLedgers.Label = "Specific Expense Ledgers"
        Me.Mnu_TCAAT_SpecificExpenseLedgers.Name = "Mnu_TCAAT_SpecificExpenseLedgers"
        Me.Mnu_TCAAT_SpecificExpenseLedgers.ScreenTip = "T-CAAT - Specific Expense Ledgers"
        Me.Mnu_TCAAT_SpecificExpenseLedgers.ShowImage = True
        '
        'Mnu_TCAAT_SpecificLedgers
        '
        Me.Mnu_TCAAT_SpecificLedgers.Image = Global.T_CAAT.My.Resources.Resources.LedgerWise
        Me.Mnu_TCAAT_SpecificLedgers.Label = "Specific Ledgers"
        Me.Mnu_TCAAT_SpecificLedgers.Name = "Mnu_TCAAT_SpecificLedgers"
        Me.Mnu_TCAAT_SpecificLedgers.ScreenTip = "T-CAAT - Specific Ledgers"
        Me.Mnu_TCAAT_SpecificLedgers.ShowImage = True
        '
        'Mnu_TCAAT_GSTRelatedLedgers
        '
        Me.Mnu_TCAAT_GSTRelatedLedgers.Image = Global.T_CAAT.My.Resources.Resources.ItemConfiguration
        Me.Mnu_TCAAT_GSTRelatedLedgers.Label = "GST Related Ledgers"
        Me.Mnu_TCAAT_GSTRelatedLedgers.Name = "Mnu_TCAAT_GSTRelatedLedgers"
        Me.Mnu_TCAAT_GSTRelatedLedgers.ScreenTip = "T-CAAT - GST Related Ledgers"
        Me.Mnu_TCAAT_GSTRelatedLedgers.ShowImage = True
        '
        'Mnu_TCAAT_VoucherTypes
        '
        Me.Mnu_TCAAT_VoucherTypes.Image = Global.T_CAAT.My.Resources.Resources.Utilities
        Me.Mnu_TCAAT_VoucherTypes.Label = "Voucher Types"
        Me.Mnu_TCAAT_VoucherTypes.Name = "Mnu_TCAAT_VoucherTypes"
        Me.Mnu_TCAAT_VoucherTypes.ScreenTip = "T-CAAT - Voucher Types"
        Me.Mnu_TCAAT_VoucherTypes.ShowImage = True
        '
        'Mnu_TCAAT_Inventory
        '
        Me.Mnu_TCAAT_Inventory.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_Inventory.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Inventory
        Me.Mnu_TCAAT_Inventory.Items.Add(Me.Mnu_TCAAT_InventoryTransactions)
        Me.Mnu_TCAAT_Inventory.Items.Add(Me.Mnu_TCAAT_StockSummary)
        Me.Mnu_TCAAT_Inventory.Items.Add(Me.Mnu_TCAAT_StockItems)
        Me.Mnu_TCAAT_Inventory.Label = "Inventory"
        Me.Mnu_TCAAT_Inventory.Name = "Mnu_TCAAT_Inventory"
        Me.Mnu_TCAAT_Inventory.ScreenTip = "T-CAAT - Inventory"
        Me.Mnu_TCAAT_Inventory.ShowImage = True
        '
        'Mnu_TCAAT_InventoryTransactions
        '
        Me.Mnu_TCAAT_InventoryTransactions.Image = Global.T_CAAT.My.Resources.Resources.Transactions
        Me.Mnu_TCAAT_InventoryTransactions.Label = "Transactions"
        Me.Mnu_TCAAT_InventoryTransactions.Name = "Mnu_TCAAT_InventoryTransactions"
        Me.Mnu_TCAAT_InventoryTransactions.ScreenTip = "T-CAAT - Transactions"
        Me.Mnu_TCAAT_InventoryTransactions.ShowImage = True
        '
        'Mnu_TCAAT_StockSummary
        '
        Me.Mnu_TCAAT_StockSummary.Image = Global.T_CAAT.My.Resources.Resources.StockSummary
        Me.Mnu_TCAAT_StockSummary.Label = "Stock Summary"
        Me.Mnu_TCAAT_StockSummary.Name = "Mnu_TCAAT_StockSummary"
        Me.Mnu_TCAAT_StockSummary.ScreenTip = "T-CAAT - Stock Summary"
        Me.Mnu_TCAAT_StockSummary.ShowImage = True
        '
        'Mnu_TCAAT_StockItems
        '
        Me.Mnu_TCAAT_StockItems.Image = Global.T_CAAT.My.Resources.Resources.StockItem
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_ItemConfiguration)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_InventoryBalances)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_CategoryAnalysis)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_GroupSummary)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_StockItemDetails)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_StockItemList)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_StockGroupDetails)
        Me.Mnu_TCAAT_StockItems.Items.Add(Me.Mnu_TCAAT_Godowns)
        Me.Mnu_TCAAT_StockItems.Label = "Stock Items"
        Me.Mnu_TCAAT_StockItems.Name = "Mnu_TCAAT_StockItems"
        Me.Mnu_TCAAT_StockItems.ScreenTip = "T-CAAT - Stock Items"
        Me.Mnu_TCAAT_StockItems.ShowImage = True
        '
        'Mnu_TCAAT_ItemConfiguration
        '
        Me.Mnu_TCAAT_ItemConfiguration.Image = Global.T_CAAT.My.Resources.Resources.ItemConfiguration
        Me.Mnu_TCAAT_ItemConfiguration.Label = "Item Configuration"
        Me.Mnu_TCAAT_ItemConfiguration.Name = "Mnu_TCAAT_ItemConfiguration"
        Me.Mnu_TCAAT_ItemConfiguration.ScreenTip = "T-CAAT - Item Configuration"
        Me.Mnu_TCAAT_ItemConfiguration.ShowImage = True
        '
        'Mnu_TCAAT_InventoryBalances
        '
        Me.Mnu_TCAAT_InventoryBalances.Image = Global.T_CAAT.My.Resources.Resources.InventoryBalances
        Me.Mnu_TCAAT_InventoryBalances.Label = "Inventory Balances"
        Me.Mnu_TCAAT_InventoryBalances.Name = "Mnu_TCAAT_InventoryBalances"
        Me.Mnu_TCAAT_InventoryBalances.ScreenTip = "T-CAAT - Inventory Balances"
        Me.Mnu_TCAAT_InventoryBalances.ShowImage = True
        '
        'Mnu_TCAAT_CategoryAnalysis
        '
        Me.Mnu_TCAAT_CategoryAnalysis.Image = Global.T_CAAT.My.Resources.Resources.Category
        Me.Mnu_TCAAT_CategoryAnalysis.Label = "Category Analysis"
        Me.Mnu_TCAAT_CategoryAnalysis.Name = "Mnu_TCAAT_CategoryAnalysis"
        Me.Mnu_TCAAT_CategoryAnalysis.ScreenTip = "T-CAAT - Category Analysis"
        Me.Mnu_TCAAT_CategoryAnalysis.ShowImage = True
        '
        'Mnu_TCAAT_GroupSummary
        '
        Me.Mnu_TCAAT_GroupSummary.Image = Global.T_CAAT.My.Resources.Resources.GroupSummary
        Me.Mnu_TCAAT_GroupSummary.Label = "Group Summary"
        Me.Mnu_TCAAT_GroupSummary.Name = "Mnu_TCAAT_GroupSummary"
        Me.Mnu_TCAAT_GroupSummary.ScreenTip = "T-CAAT - Group Summary"
        Me.Mnu_TCAAT_GroupSummary.ShowImage = True
        '
        'Mnu_TCAAT_StockItemDetails
        '
        Me.Mnu_TCAAT_StockItemDetails.Image = Global.T_CAAT.My.Resources.Resources.StockItem
        Me.Mnu_TCAAT_StockItemDetails.Label = "Stock Item Details"
        Me.Mnu_TCAAT_StockItemDetails.Name = "Mnu_TCAAT_StockItemDetails"
        Me.Mnu_TCAAT_StockItemDetails.ScreenTip = "T-CAAT - Stock Item Details"
        Me.Mnu_TCAAT_StockItemDetails.ShowImage = True
        '
        'Mnu_TCAAT_StockItemList
        '
        Me.Mnu_TCAAT_StockItemList.Image = Global.T_CAAT.My.Resources.Resources.StockSummary
        Me.Mnu_TCAAT_StockItemList.Label = "Stock Item List"
        Me.Mnu_TCAAT_StockItemList.Name = "Mnu_TCAAT_StockItemList"
        Me.Mnu_TCAAT_StockItemList.ScreenTip = "T-CAAT - Stock Item List"
        Me.Mnu_TCAAT_StockItemList.ShowImage = True
        '
        'Mnu_TCAAT_StockGroupDetails
        '
        Me.Mnu_TCAAT_StockGroupDetails.Image = Global.T_CAAT.My.Resources.Resources.StockGroupDetails
        Me.Mnu_TCAAT_StockGroupDetails.Label = "Stock Group Details"
        Me.Mnu_TCAAT_StockGroupDetails.Name = "Mnu_TCAAT_StockGroupDetails"
        Me.Mnu_TCAAT_StockGroupDetails.ScreenTip = "T-CAAT - Stock Group Details"
        Me.Mnu_TCAAT_StockGroupDetails.ShowImage = True
        '
        'Mnu_TCAAT_Godowns
        '
        Me.Mnu_TCAAT_Godowns.Image = Global.T_CAAT.My.Resources.Resources.Godowns
        Me.Mnu_TCAAT_Godowns.Label = "Godowns"
        Me.Mnu_TCAAT_Godowns.Name = "Mnu_TCAAT_Godowns"
        Me.Mnu_TCAAT_Godowns.ScreenTip = "T-CAAT - Godowns"
        Me.Mnu_TCAAT_Godowns.ShowImage = True
        '
        'Mnu_TCAAT_CostCentre
        '
        Me.Mnu_TCAAT_CostCentre.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_CostCentre.Image = Global.T_CAAT.My.Resources.Resources.TE_CostCentre
        Me.Mnu_TCAAT_CostCentre.Items.Add(Me.Mnu_TCAAT_CCTransactions)
        Me.Mnu_TCAAT_CostCentre.Items.Add(Me.Mnu_TCAAT_Breakup)
        Me.Mnu_TCAAT_CostCentre.Items.Add(Me.Mnu_TCAAT_CC_Category)
        Me.Mnu_TCAAT_CostCentre.Label = "Cost Centre"
        Me.Mnu_TCAAT_CostCentre.Name = "Mnu_TCAAT_CostCentre"
        Me.Mnu_TCAAT_CostCentre.ScreenTip = "T-CAAT - Cost Centre"
        Me.Mnu_TCAAT_CostCentre.ShowImage = True
        '
        'Mnu_TCAAT_CCTransactions
        '
        Me.Mnu_TCAAT_CCTransactions.Image = Global.T_CAAT.My.Resources.Resources.Transactions
        Me.Mnu_TCAAT_CCTransactions.Label = "Transactions"
        Me.Mnu_TCAAT_CCTransactions.Name = "Mnu_TCAAT_CCTransactions"
        Me.Mnu_TCAAT_CCTransactions.ScreenTip = "T-CAAT - Transactions"
        Me.Mnu_TCAAT_CCTransactions.ShowImage = True
        '
        'Mnu_TCAAT_Breakup
        '
        Me.Mnu_TCAAT_Breakup.Image = Global.T_CAAT.My.Resources.Resources.BreakUps
        Me.Mnu_TCAAT_Breakup.Items.Add(Me.Mnu_TCAAT_BreakUp_CostCentre)
        Me.Mnu_TCAAT_Breakup.Items.Add(Me.Mnu_TCAAT_LedgerCost)
        Me.Mnu_TCAAT_Breakup.Items.Add(Me.Mnu_TCAAT_CategorySummary)
        Me.Mnu_TCAAT_Breakup.Label = "Breakup"
        Me.Mnu_TCAAT_Breakup.Name = "Mnu_TCAAT_Breakup"
        Me.Mnu_TCAAT_Breakup.ScreenTip = "T-CAAT - Breakup"
        Me.Mnu_TCAAT_Breakup.ShowImage = True
        '
        'Mnu_TCAAT_BreakUp_CostCentre
        '
        Me.Mnu_TCAAT_BreakUp_CostCentre.Image = Global.T_CAAT.My.Resources.Resources.CostCentre
        Me.Mnu_TCAAT_BreakUp_CostCentre.Label = "Cost Centre"
        Me.Mnu_TCAAT_BreakUp_CostCentre.Name = "Mnu_TCAAT_BreakUp_CostCentre"
        Me.Mnu_TCAAT_BreakUp_CostCentre.ScreenTip = "T-CAAT - Cost Centre"
        Me.Mnu_TCAAT_BreakUp_CostCentre.ShowImage = True
        '
        'Mnu_TCAAT_LedgerCost
        '
        Me.Mnu_TCAAT_LedgerCost.Image = Global.T_CAAT.My.Resources.Resources.LedgerAndGroup
        Me.Mnu_TCAAT_LedgerCost.Label = "Ledger Cost"
        Me.Mnu_TCAAT_LedgerCost.Name = "Mnu_TCAAT_LedgerCost"
        Me.Mnu_TCAAT_LedgerCost.ScreenTip = "T-CAAT - Ledger Cost"
        Me.Mnu_TCAAT_LedgerCost.ShowImage = True
        '
        'Mnu_TCAAT_CategorySummary
        '
        Me.Mnu_TCAAT_CategorySummary.Image = Global.T_CAAT.My.Resources.Resources.CategorySummary
        Me.Mnu_TCAAT_CategorySummary.Label = "Category Summary"
        Me.Mnu_TCAAT_CategorySummary.Name = "Mnu_TCAAT_CategorySummary"
        Me.Mnu_TCAAT_CategorySummary.ScreenTip = "T-CAAT - Category Summary"
        Me.Mnu_TCAAT_CategorySummary.ShowImage = True
        '
        'Mnu_TCAAT_CC_Category
        '
        Me.Mnu_TCAAT_CC_Category.Image = Global.T_CAAT.My.Resources.Resources.Category
        Me.Mnu_TCAAT_CC_Category.Label = "Category"
        Me.Mnu_TCAAT_CC_Category.Name = "Mnu_TCAAT_CC_Category"
        Me.Mnu_TCAAT_CC_Category.ScreenTip = "TCAAT - Category"
        Me.Mnu_TCAAT_CC_Category.ShowImage = True
        '
        'Mnu_TCAAT_Payroll
        '
        Me.Mnu_TCAAT_Payroll.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_Payroll.Image = Global.T_CAAT.My.Resources.Resources.TE_Payroll
        Me.Mnu_TCAAT_Payroll.Items.Add(Me.Mnu_TCAAT_PayrollTransaction)
        Me.Mnu_TCAAT_Payroll.Items.Add(Me.Mnu_TCAAT_Employees)
        Me.Mnu_TCAAT_Payroll.Items.Add(Me.Mnu_TCAAT_IncomeTax)
        Me.Mnu_TCAAT_Payroll.Label = "Payroll"
        Me.Mnu_TCAAT_Payroll.Name = "Mnu_TCAAT_Payroll"
        Me.Mnu_TCAAT_Payroll.ScreenTip = "T-CAAT - Payroll"
        Me.Mnu_TCAAT_Payroll.ShowImage = True
        '
        'Mnu_TCAAT_PayrollTransaction
        '
        Me.Mnu_TCAAT_PayrollTransaction.Image = Global.T_CAAT.My.Resources.Resources.Transactions
        Me.Mnu_TCAAT_PayrollTransaction.Label = "Transactions"
        Me.Mnu_TCAAT_PayrollTransaction.Name = "Mnu_TCAAT_PayrollTransaction"
        Me.Mnu_TCAAT_PayrollTransaction.ScreenTip = "T-CAAT - Transactions"
        Me.Mnu_TCAAT_PayrollTransaction.ShowImage = True
        '
        'Mnu_TCAAT_Employees
        '
        Me.Mnu_TCAAT_Employees.Image = Global.T_CAAT.My.Resources.Resources.Employee
        Me.Mnu_TCAAT_Employees.Items.Add(Me.Mnu_TCAAT_Salary)
        Me.Mnu_TCAAT_Employees.Items.Add(Me.Mnu_TCAAT_List)
        Me.Mnu_TCAAT_Employees.Items.Add(Me.Mnu_TCAAT_ProfTax)
        Me.Mnu_TCAAT_Employees.Label = "Employees"
        Me.Mnu_TCAAT_Employees.Name = "Mnu_TCAAT_Employees"
        Me.Mnu_TCAAT_Employees.ScreenTip = "T-CAAT - Employees"
        Me.Mnu_TCAAT_Employees.ShowImage = True
        '
        'Mnu_TCAAT_Salary
        '
        Me.Mnu_TCAAT_Salary.Image = Global.T_CAAT.My.Resources.Resources.Auto_TCAATPro_TransactionsMenu
        Me.Mnu_TCAAT_Salary.Label = "Salary"
        Me.Mnu_TCAAT_Salary.Name = "Mnu_TCAAT_Salary"
        Me.Mnu_TCAAT_Salary.ScreenTip = "T-CAAT - Salary"
        Me.Mnu_TCAAT_Salary.ShowImage = True
        '
        'Mnu_TCAAT_List
        '
        Me.Mnu_TCAAT_List.Image = Global.T_CAAT.My.Resources.Resources.List
        Me.Mnu_TCAAT_List.Label = "List"
        Me.Mnu_TCAAT_List.Name = "Mnu_TCAAT_List"
        Me.Mnu_TCAAT_List.ScreenTip = "T-CAAT - List"
        Me.Mnu_TCAAT_List.ShowImage = True
        '
        'Mnu_TCAAT_ProfTax
        '
        Me.Mnu_TCAAT_ProfTax.Image = Global.T_CAAT.My.Resources.Resources.ProfTax
        Me.Mnu_TCAAT_ProfTax.Label = "Prof. Tax"
        Me.Mnu_TCAAT_ProfTax.Name = "Mnu_TCAAT_ProfTax"
        Me.Mnu_TCAAT_ProfTax.ScreenTip = "T-CAAT - Prof. Tax"
        Me.Mnu_TCAAT_ProfTax.ShowImage = True
        '
        'Mnu_TCAAT_IncomeTax
        '
        Me.Mnu_TCAAT_IncomeTax.Image = Global.T_CAAT.My.Resources.Resources.IncomeTax
        Me.Mnu_TCAAT_IncomeTax.Items.Add(Me.Mnu_TCAAT_Classification)
        Me.Mnu_TCAAT_IncomeTax.Items.Add(Me.Mnu_TCAAT_TDSRates)
        Me.Mnu_TCAAT_IncomeTax.Label = "Income Tax"
        Me.Mnu_TCAAT_IncomeTax.Name = "Mnu_TCAAT_IncomeTax"
        Me.Mnu_TCAAT_IncomeTax.ScreenTip = "T-CAAT - Income Tax"
        Me.Mnu_TCAAT_IncomeTax.ShowImage = True
        '
        'Mnu_TCAAT_Classification
        '
        Me.Mnu_TCAAT_Classification.Image = Global.T_CAAT.My.Resources.Resources.Classification
        Me.Mnu_TCAAT_Classification.Label = "Classification"
        Me.Mnu_TCAAT_Classification.Name = "Mnu_TCAAT_Classification"
        Me.Mnu_TCAAT_Classification.ScreenTip = "T-CAAT - Classification"
        Me.Mnu_TCAAT_Classification.ShowImage = True
        '
        'Mnu_TCAAT_TDSRates
        '
        Me.Mnu_TCAAT_TDSRates.Image = Global.T_CAAT.My.Resources.Resources.TDS_Rates
        Me.Mnu_TCAAT_TDSRates.Label = "TDS Rates"
        Me.Mnu_TCAAT_TDSRates.Name = "Mnu_TCAAT_TDSRates"
        Me.Mnu_TCAAT_TDSRates.ScreenTip = "T-CAAT - TDS Rates"
        Me.Mnu_TCAAT_TDSRates.ShowImage = True
        '
        'Mnu_TCAAT_Reports
        '
        Me.Mnu_TCAAT_Reports.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_Reports.Image = Global.T_CAAT.My.Resources.Resources.TE_Reports
        Me.Mnu_TCAAT_Reports.Items.Add(Me.Mnu_BalanceSheet)
        Me.Mnu_TCAAT_Reports.Items.Add(Me.Mnu_ProfitAndLoss)
        Me.Mnu_TCAAT_Reports.Items.Add(Me.Mnu_TCAAT_SalesReports)
        Me.Mnu_TCAAT_Reports.Items.Add(Me.Mnu_TCAAT_PurchaseReports)
        Me.Mnu_TCAAT_Reports.Items.Add(Me.Mnu_TCAAT_OtherReports)
        Me.Mnu_TCAAT_Reports.Items.Add(Me.Mnu_SalesReg4Zen)
        Me.Mnu_TCAAT_Reports.Label = "Reports"
        Me.Mnu_TCAAT_Reports.Name = "Mnu_TCAAT_Reports"
        Me.Mnu_TCAAT_Reports.ScreenTip = "T-CAAT -Reports"
        Me.Mnu_TCAAT_Reports.ShowImage = True
        '
        'Mnu_BalanceSheet
        '
        Me.Mnu_BalanceSheet.Image = Global.T_CAAT.My.Resources.Resources.TE_Accounting
        Me.Mnu_BalanceSheet.Label = "Balance Sheet"
        Me.Mnu_BalanceSheet.Name = "Mnu_BalanceSheet"
        Me.Mnu_BalanceSheet.ScreenTip = "T-CAAT - Balance Sheet"
        Me.Mnu_BalanceSheet.ShowImage = True
        '
        'Mnu_ProfitAndLoss
        '
        Me.Mnu_ProfitAndLoss.Image = Global.T_CAAT.My.Resources.Resources.Update
        Me.Mnu_ProfitAndLoss.Label = "Profit && Loss"
        Me.Mnu_ProfitAndLoss.Name = "Mnu_ProfitAndLoss"
        Me.Mnu_ProfitAndLoss.ScreenTip = "T-CAAT - Profit and Loss"
        Me.Mnu_ProfitAndLoss.ShowImage = True
        '
        'Mnu_TCAAT_SalesReports
        '
        Me.Mnu_TCAAT_SalesReports.Image = Global.T_CAAT.My.Resources.Resources.Sales
        Me.Mnu_TCAAT_SalesReports.Items.Add(Me.Mnu_TCAAT_SalesRegisters)
        Me.Mnu_TCAAT_SalesReports.Items.Add(Me.Mnu_TCAAT_SalesLedgers)
        Me.Mnu_TCAAT_SalesReports.Items.Add(Me.Mnu_TCAAT_SalesAllOrders)
        Me.Mnu_TCAAT_SalesReports.Label = "Sales"
        Me.Mnu_TCAAT_SalesReports.Name = "Mnu_TCAAT_SalesReports"
        Me.Mnu_TCAAT_SalesReports.ScreenTip = "T-CAAT - Sales"
        Me.Mnu_TCAAT_SalesReports.ShowImage = True
        '
        'Mnu_TCAAT_SalesRegisters
        '
        Me.Mnu_TCAAT_SalesRegisters.Image = Global.T_CAAT.My.Resources.Resources.Register
        Me.Mnu_TCAAT_SalesRegisters.Label = "Registers"
        Me.Mnu_TCAAT_SalesRegisters.Name = "Mnu_TCAAT_SalesRegisters"
        Me.Mnu_TCAAT_SalesRegisters.ScreenTip = "T-CAAT - Registers"
        Me.Mnu_TCAAT_SalesRegisters.ShowImage = True
        '
        'Mnu_TCAAT_SalesLedgers
        '
        Me.Mnu_TCAAT_SalesLedgers.Image = Global.T_CAAT.My.Resources.Resources.LedgerAndGroup
        Me.Mnu_TCAAT_SalesLedgers.Label = "Ledgers"
        Me.Mnu_TCAAT_SalesLedgers.Name = "Mnu_TCAAT_SalesLedgers"
        Me.Mnu_TCAAT_SalesLedgers.ScreenTip = "T-CAAT - Ledgers"
        Me.Mnu_TCAAT_SalesLedgers.ShowImage = True
        '
        'Mnu_TCAAT_SalesAllOrders
        '
        Me.Mnu_TCAAT_SalesAllOrders.Image = Global.T_CAAT.My.Resources.Resources.Select_All
        Me.Mnu_TCAAT_SalesAllOrders.Label = "All Orders"
        Me.Mnu_TCAAT_SalesAllOrders.Name = "Mnu_TCAAT_SalesAllOrders"
        Me.Mnu_TCAAT_SalesAllOrders.ScreenTip = "T-CAAT - All Orders"
        Me.Mnu_TCAAT_SalesAllOrders.ShowImage = True
        '
        'Mnu_TCAAT_PurchaseReports
        '
        Me.Mnu_TCAAT_PurchaseReports.Image = Global.T_CAAT.My.Resources.Resources.Purchase
        Me.Mnu_TCAAT_PurchaseReports.Items.Add(Me.Mnu_TCAAT_PurchaseRegisters)
        Me.Mnu_TCAAT_PurchaseReports.Items.Add(Me.Mnu_TCAAT_PurchaseLedgers)
        Me.Mnu_TCAAT_PurchaseReports.Items.Add(Me.Mnu_TCAAT_PurchaseAllOrders)
        Me.Mnu_TCAAT_PurchaseReports.Label = "Purchase"
        Me.Mnu_TCAAT_PurchaseReports.Name = "Mnu_TCAAT_PurchaseReports"
        Me.Mnu_TCAAT_PurchaseReports.ScreenTip = "T-CAAT - Purchase"
        Me.Mnu_TCAAT_PurchaseReports.ShowImage = True
        '
        'Mnu_TCAAT_PurchaseRegisters
        '
        Me.Mnu_TCAAT_PurchaseRegisters.Image = Global.T_CAAT.My.Resources.Resources.Register
        Me.Mnu_TCAAT_PurchaseRegisters.Label = "Registers"
        Me.Mnu_TCAAT_PurchaseRegisters.Name = "Mnu_TCAAT_PurchaseRegisters"
        Me.Mnu_TCAAT_PurchaseRegisters.ScreenTip = "T-CAAT - Registers"
        Me.Mnu_TCAAT_PurchaseRegisters.ShowImage = True
        '
        'Mnu_TCAAT_PurchaseLedgers
        '
        Me.Mnu_TCAAT_PurchaseLedgers.Image = Global.T_CAAT.My.Resources.Resources.LedgerAndGroup
        Me.Mnu_TCAAT_PurchaseLedgers.Label = "Ledgers"
        Me.Mnu_TCAAT_PurchaseLedgers.Name = "Mnu_TCAAT_PurchaseLedgers"
        Me.Mnu_TCAAT_PurchaseLedgers.ScreenTip = "T-CAAT - Ledgers"
        Me.Mnu_TCAAT_PurchaseLedgers.ShowImage = True
        '
        'Mnu_TCAAT_PurchaseAllOrders
        '
        Me.Mnu_TCAAT_PurchaseAllOrders.Image = Global.T_CAAT.My.Resources.Resources.Select_All
        Me.Mnu_TCAAT_PurchaseAllOrders.Label = "All Orders"
        Me.Mnu_TCAAT_PurchaseAllOrders.Name = "Mnu_TCAAT_PurchaseAllOrders"
        Me.Mnu_TCAAT_PurchaseAllOrders.ScreenTip = "T-CAAT - All Orders"
        Me.Mnu_TCAAT_PurchaseAllOrders.ShowImage = True
        '
        'Mnu_TCAAT_OtherReports
        '
        Me.Mnu_TCAAT_OtherReports.Image = Global.T_CAAT.My.Resources.Resources.printpreview32
        Me.Mnu_TCAAT_OtherReports.Items.Add(Me.Mnu_TCAAT_OtherContra)
        Me.Mnu_TCAAT_OtherReports.Items.Add(Me.Mnu_TCAAT_OtherCreditNote)
        Me.Mnu_TCAAT_OtherReports.Items.Add(Me.Mnu_TCAAT_OtherDebitNote)
        Me.Mnu_TCAAT_OtherReports.Items.Add(Me.Mnu_TCAAT_OtherJournal)
        Me.Mnu_TCAAT_OtherReports.Items.Add(Me.Mnu_TCAAT_OtherPayment)
        Me.Mnu_TCAAT_OtherReports.Items.Add(Me.Mnu_TCAAT_OtherReceipt)
        Me.Mnu_TCAAT_OtherReports.Label = "Other"
        Me.Mnu_TCAAT_OtherReports.Name = "Mnu_TCAAT_OtherReports"
        Me.Mnu_TCAAT_OtherReports.ScreenTip = "T-CAAT - Other"
        Me.Mnu_TCAAT_OtherReports.ShowImage = True
        '
        'Mnu_TCAAT_OtherContra
        '
        Me.Mnu_TCAAT_OtherContra.Image = Global.T_CAAT.My.Resources.Resources.Contra
        Me.Mnu_TCAAT_OtherContra.Label = "Contra"
        Me.Mnu_TCAAT_OtherContra.Name = "Mnu_TCAAT_OtherContra"
        Me.Mnu_TCAAT_OtherContra.ScreenTip = "T-CAAT - Contra"
        Me.Mnu_TCAAT_OtherContra.ShowImage = True
        '
        'Mnu_TCAAT_OtherCreditNote
        '
        Me.Mnu_TCAAT_OtherCreditNote.Image = Global.T_CAAT.My.Resources.Resources.CreditNote
        Me.Mnu_TCAAT_OtherCreditNote.Label = "Credit Note"
        Me.Mnu_TCAAT_OtherCreditNote.Name = "Mnu_TCAAT_OtherCreditNote"
        Me.Mnu_TCAAT_OtherCreditNote.ScreenTip = "T-CAAT - Credit Note"
        Me.Mnu_TCAAT_OtherCreditNote.ShowImage = True
        '
        'Mnu_TCAAT_OtherDebitNote
        '
        Me.Mnu_TCAAT_OtherDebitNote.Image = Global.T_CAAT.My.Resources.Resources.DebitNote
        Me.Mnu_TCAAT_OtherDebitNote.Label = "Debit Note"
        Me.Mnu_TCAAT_OtherDebitNote.Name = "Mnu_TCAAT_OtherDebitNote"
        Me.Mnu_TCAAT_OtherDebitNote.ScreenTip = "T-CAAT - Debit Note"
        Me.Mnu_TCAAT_OtherDebitNote.ShowImage = True
        '
        'Mnu_TCAAT_OtherJournal
        '
        Me.Mnu_TCAAT_OtherJournal.Image = Global.T_CAAT.My.Resources.Resources.Journal
        Me.Mnu_TCAAT_OtherJournal.Label = "Journal"
        Me.Mnu_TCAAT_OtherJournal.Name = "Mnu_TCAAT_OtherJournal"
        Me.Mnu_TCAAT_OtherJournal.ScreenTip = "T-CAAT - Journal"
        Me.Mnu_TCAAT_OtherJournal.ShowImage = True
        '
        'Mnu_TCAAT_OtherPayment
        '
        Me.Mnu_TCAAT_OtherPayment.Image = Global.T_CAAT.My.Resources.Resources.Payment
        Me.Mnu_TCAAT_OtherPayment.Label = "Payment"
        Me.Mnu_TCAAT_OtherPayment.Name = "Mnu_TCAAT_OtherPayment"
        Me.Mnu_TCAAT_OtherPayment.ScreenTip = "T-CAAT - Payment"
        Me.Mnu_TCAAT_OtherPayment.ShowImage = True
        '
        'Mnu_TCAAT_OtherReceipt
        '
        Me.Mnu_TCAAT_OtherReceipt.Image = Global.T_CAAT.My.Resources.Resources.Receipt
        Me.Mnu_TCAAT_OtherReceipt.Label = "Receipt"
        Me.Mnu_TCAAT_OtherReceipt.Name = "Mnu_TCAAT_OtherReceipt"
        Me.Mnu_TCAAT_OtherReceipt.ScreenTip = "T-CAAT - Receipt"
        Me.Mnu_TCAAT_OtherReceipt.ShowImage = True
        '
        'Mnu_SalesReg4Zen
        '
        Me.Mnu_SalesReg4Zen.Image = Global.T_CAAT.My.Resources.Resources.Register
        Me.Mnu_SalesReg4Zen.Label = "Sales Registers4Zen"
        Me.Mnu_SalesReg4Zen.Name = "Mnu_SalesReg4Zen"
        Me.Mnu_SalesReg4Zen.ScreenTip = "T-CAAT - Sales Registers4Zen"
        Me.Mnu_SalesReg4Zen.ShowImage = True
        '
        'Mnu_TCAAT_Analyse
        '
        Me.Mnu_TCAAT_Analyse.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_Analyse.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Analyse
        Me.Mnu_TCAAT_Analyse.Items.Add(Me.Mnu_TCAAT_Audit)
        Me.Mnu_TCAAT_Analyse.Items.Add(Me.Mnu_TCAAT_Statistics)
        Me.Mnu_TCAAT_Analyse.Items.Add(Me.Mnu_TCAAT_Validate)
        Me.Mnu_TCAAT_Analyse.Label = "Analyse"
        Me.Mnu_TCAAT_Analyse.Name = "Mnu_TCAAT_Analyse"
        Me.Mnu_TCAAT_Analyse.ScreenTip = "T-CAAT - Analyse"
        Me.Mnu_TCAAT_Analyse.ShowImage = True
        '
        'Mnu_TCAAT_Audit
        '
        Me.Mnu_TCAAT_Audit.Image = Global.T_CAAT.My.Resources.Resources.Audit
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_AuditSummaries)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_Compliances)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_Exceptions)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_ContraBalance)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_CashTransactions)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_MISDetails)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_DailyBreakup)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_Ratios)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_CrossTab)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_TCAAT_Sparklines)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_LedgerScrutiny3)
        Me.Mnu_TCAAT_Audit.Items.Add(Me.Mnu_tCAAT_Document_Assurance_Verify_Trans)
        Me.Mnu_TCAAT_Audit.Label = "Audit"
        Me.Mnu_TCAAT_Audit.Name = "Mnu_TCAAT_Audit"
        Me.Mnu_TCAAT_Audit.ScreenTip = "T-CAAT - Audit"
        Me.Mnu_TCAAT_Audit.ShowImage = True
        '
        'Mnu_TCAAT_AuditSummaries
        '
        Me.Mnu_TCAAT_AuditSummaries.Image = Global.T_CAAT.My.Resources.Resources.Summarize
        Me.Mnu_TCAAT_AuditSummaries.Label = "Summaries"
        Me.Mnu_TCAAT_AuditSummaries.Name = "Mnu_TCAAT_AuditSummaries"
        Me.Mnu_TCAAT_AuditSummaries.ScreenTip = "T-CAAT - Summaries"
        Me.Mnu_TCAAT_AuditSummaries.ShowImage = True
        '
        'Mnu_TCAAT_Compliances
        '
        Me.Mnu_TCAAT_Compliances.Image = Global.T_CAAT.My.Resources.Resources.LedgerScrutiny2
        Me.Mnu_TCAAT_Compliances.Label = "Compliances"
        Me.Mnu_TCAAT_Compliances.Name = "Mnu_TCAAT_Compliances"
        Me.Mnu_TCAAT_Compliances.ScreenTip = "T-CAAT - Compliances"
        Me.Mnu_TCAAT_Compliances.ShowImage = True
        '
        'Mnu_TCAAT_Exceptions
        '
        Me.Mnu_TCAAT_Exceptions.Image = Global.T_CAAT.My.Resources.Resources.Exception
        Me.Mnu_TCAAT_Exceptions.Label = "Exceptions"
        Me.Mnu_TCAAT_Exceptions.Name = "Mnu_TCAAT_Exceptions"
        Me.Mnu_TCAAT_Exceptions.ScreenTip = "T-CAAT - Exceptions"
        Me.Mnu_TCAAT_Exceptions.ShowImage = True
        '
        'Mnu_TCAAT_ContraBalance
        '
        Me.Mnu_TCAAT_ContraBalance.Image = Global.T_CAAT.My.Resources.Resources.LedgerScrunity1
        Me.Mnu_TCAAT_ContraBalance.Label = "Contra Bal."
        Me.Mnu_TCAAT_ContraBalance.Name = "Mnu_TCAAT_ContraBalance"
        Me.Mnu_TCAAT_ContraBalance.ScreenTip = "T-CAAT - Contra Balances"
        Me.Mnu_TCAAT_ContraBalance.ShowImage = True
        '
        'Mnu_TCAAT_CashTransactions
        '
        Me.Mnu_TCAAT_CashTransactions.Image = Global.T_CAAT.My.Resources.Resources.CashAndBank
        Me.Mnu_TCAAT_CashTransactions.Label = "Cash Trans."
        Me.Mnu_TCAAT_CashTransactions.Name = "Mnu_TCAAT_CashTransactions"
        Me.Mnu_TCAAT_CashTransactions.ScreenTip = "T-CAAT - Cash Transactions"
        Me.Mnu_TCAAT_CashTransactions.ShowImage = True
        '
        'Mnu_TCAAT_MISDetails
        '
        Me.Mnu_TCAAT_MISDetails.Image = Global.T_CAAT.My.Resources.Resources.StockGroupDetails
        Me.Mnu_TCAAT_MISDetails.Label = "MIS Details"
        Me.Mnu_TCAAT_MISDetails.Name = "Mnu_TCAAT_MISDetails"
        Me.Mnu_TCAAT_MISDetails.ScreenTip = "T-CAAT - MIS Details"
        Me.Mnu_TCAAT_MISDetails.ShowImage = True
        '
        'Mnu_TCAAT_DailyBreakup
        '
        Me.Mnu_TCAAT_DailyBreakup.Image = Global.T_CAAT.My.Resources.Resources.DailyBreakUps
        Me.Mnu_TCAAT_DailyBreakup.Label = "Daily Breakup"
        Me.Mnu_TCAAT_DailyBreakup.Name = "Mnu_TCAAT_DailyBreakup"
        Me.Mnu_TCAAT_DailyBreakup.ScreenTip = "T-CAAT - Daily Breakup"
        Me.Mnu_TCAAT_DailyBreakup.ShowImage = True
        '
        'Mnu_TCAAT_Ratios
        '
        Me.Mnu_TCAAT_Ratios.Image = Global.T_CAAT.My.Resources.Resources.Ratio
        Me.Mnu_TCAAT_Ratios.Label = "Ratios"
        Me.Mnu_TCAAT_Ratios.Name = "Mnu_TCAAT_Ratios"
        Me.Mnu_TCAAT_Ratios.ScreenTip = "T-CAAT - Ratios"
        Me.Mnu_TCAAT_Ratios.ShowImage = True
        '
        'Mnu_TCAAT_CrossTab
        '
        Me.Mnu_TCAAT_CrossTab.Image = Global.T_CAAT.My.Resources.Resources.CrossTab
        Me.Mnu_TCAAT_CrossTab.Label = "Crosstab"
        Me.Mnu_TCAAT_CrossTab.Name = "Mnu_TCAAT_CrossTab"
        Me.Mnu_TCAAT_CrossTab.ScreenTip = "T-CAAT - Crosstab"
        Me.Mnu_TCAAT_CrossTab.ShowImage = True
        '
        'Mnu_TCAAT_Sparklines
        '
        Me.Mnu_TCAAT_Sparklines.Image = Global.T_CAAT.My.Resources.Resources.Sparklines
        Me.Mnu_TCAAT_Sparklines.Label = "Sparklines"
        Me.Mnu_TCAAT_Sparklines.Name = "Mnu_TCAAT_Sparklines"
        Me.Mnu_TCAAT_Sparklines.ScreenTip = "T-CAAT - Sparklines"
        Me.Mnu_TCAAT_Sparklines.ShowImage = True
        '
        'Mnu_LedgerScrutiny3
        '
        Me.Mnu_LedgerScrutiny3.Image = Global.T_CAAT.My.Resources.Resources.IndexSheets
        Me.Mnu_LedgerScrutiny3.Label = "Ledger Scrutiny 3"
        Me.Mnu_LedgerScrutiny3.Name = "Mnu_LedgerScrutiny3"
        Me.Mnu_LedgerScrutiny3.ScreenTip = "T-CAAT - Ledger Scrutiny 3"
        Me.Mnu_LedgerScrutiny3.ShowImage = True
        Me.Mnu_LedgerScrutiny3.Visible = False
        '
        'Mnu_tCAAT_Document_Assurance_Verify_Trans
        '
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans.Image = Global.T_CAAT.My.Resources.Resources.Exception
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans.Label = "Exceptions"
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans.Name = "Mnu_tCAAT_Document_Assurance_Verify_Trans"
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans.ScreenTip = "T-CAAT - Exceptions"
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans.ShowImage = True
        Me.Mnu_tCAAT_Document_Assurance_Verify_Trans.Visible = False
        '
        'Mnu_TCAAT_Statistics
        '
        Me.Mnu_TCAAT_Statistics.Image = Global.T_CAAT.My.Resources.Resources.Statitics
        Me.Mnu_TCAAT_Statistics.Items.Add(Me.Mnu_TCAAT_AllVouchers)
        Me.Mnu_TCAAT_Statistics.Items.Add(Me.Mnu_TCAAT_AllUsers)
        Me.Mnu_TCAAT_Statistics.Items.Add(Me.Mnu_TCAAT_RelativeSizeFactor)
        Me.Mnu_TCAAT_Statistics.Items.Add(Me.Mnu_Repeated_Transactions)
        Me.Mnu_TCAAT_Statistics.Label = "Statistics"
        Me.Mnu_TCAAT_Statistics.Name = "Mnu_TCAAT_Statistics"
        Me.Mnu_TCAAT_Statistics.ScreenTip = "T-CAAT - Statistics"
        Me.Mnu_TCAAT_Statistics.ShowImage = True
        '
        'Mnu_TCAAT_AllVouchers
        '
        Me.Mnu_TCAAT_AllVouchers.Image = Global.T_CAAT.My.Resources.Resources.AllVouchers
        Me.Mnu_TCAAT_AllVouchers.Label = "All Vouchers"
        Me.Mnu_TCAAT_AllVouchers.Name = "Mnu_TCAAT_AllVouchers"
        Me.Mnu_TCAAT_AllVouchers.ScreenTip = "T-CAAT - All Vouchers"
        Me.Mnu_TCAAT_AllVouchers.ShowImage = True
        '
        'Mnu_TCAAT_AllUsers
        '
        Me.Mnu_TCAAT_AllUsers.Image = Global.T_CAAT.My.Resources.Resources.UserStatistics
        Me.Mnu_TCAAT_AllUsers.Label = "All Users"
        Me.Mnu_TCAAT_AllUsers.Name = "Mnu_TCAAT_AllUsers"
        Me.Mnu_TCAAT_AllUsers.ScreenTip = "T-CAAT - All Users"
        Me.Mnu_TCAAT_AllUsers.ShowImage = True
        '
        'Mnu_TCAAT_RelativeSizeFactor
        '
        Me.Mnu_TCAAT_RelativeSizeFactor.Image = Global.T_CAAT.My.Resources.Resources.RSF
        Me.Mnu_TCAAT_RelativeSizeFactor.Label = "Relative Size Factor"
        Me.Mnu_TCAAT_RelativeSizeFactor.Name = "Mnu_TCAAT_RelativeSizeFactor"
        Me.Mnu_TCAAT_RelativeSizeFactor.ScreenTip = "T-CAAT - Relative Size Factor"
        Me.Mnu_TCAAT_RelativeSizeFactor.ShowImage = True
        '
        'Mnu_Repeated_Transactions
        '
        Me.Mnu_Repeated_Transactions.Image = Global.T_CAAT.My.Resources.Resources.RepeatedTransaction
        Me.Mnu_Repeated_Transactions.Label = "Repeated Transactions"
        Me.Mnu_Repeated_Transactions.Name = "Mnu_Repeated_Transactions"
        Me.Mnu_Repeated_Transactions.ScreenTip = "T-CAAT - Repeated Transactions"
        Me.Mnu_Repeated_Transactions.ShowImage = True
        Me.Mnu_Repeated_Transactions.Visible = False
        '
        'Mnu_TCAAT_Validate
        '
        Me.Mnu_TCAAT_Validate.Image = Global.T_CAAT.My.Resources.Resources.Validate
        Me.Mnu_TCAAT_Validate.Items.Add(Me.Mnu_TCAAT_ValidatePatterns)
        Me.Mnu_TCAAT_Validate.Items.Add(Me.Mnu_TCAAT_ValidateGSTIN)
        Me.Mnu_TCAAT_Validate.Items.Add(Me.Mnu_TCAAT_FilterAndExtract)
        Me.Mnu_TCAAT_Validate.Items.Add(Me.Mnu_TCAAT_TrimMasters)
        Me.Mnu_TCAAT_Validate.Label = "Validate"
        Me.Mnu_TCAAT_Validate.Name = "Mnu_TCAAT_Validate"
        Me.Mnu_TCAAT_Validate.ScreenTip = "T-CAAT - Validate"
        Me.Mnu_TCAAT_Validate.ShowImage = True
        '
        'Mnu_TCAAT_ValidatePatterns
        '
        Me.Mnu_TCAAT_ValidatePatterns.Image = Global.T_CAAT.My.Resources.Resources.ValidatePattern
        Me.Mnu_TCAAT_ValidatePatterns.Label = "Patterns"
        Me.Mnu_TCAAT_ValidatePatterns.Name = "Mnu_TCAAT_ValidatePatterns"
        Me.Mnu_TCAAT_ValidatePatterns.ScreenTip = "T-CAAT - Patterns"
        Me.Mnu_TCAAT_ValidatePatterns.ShowImage = True
        '
        'Mnu_TCAAT_ValidateGSTIN
        '
        Me.Mnu_TCAAT_ValidateGSTIN.Image = Global.T_CAAT.My.Resources.Resources.ValidateGSTIN
        Me.Mnu_TCAAT_ValidateGSTIN.Label = "GSTIN"
        Me.Mnu_TCAAT_ValidateGSTIN.Name = "Mnu_TCAAT_ValidateGSTIN"
        Me.Mnu_TCAAT_ValidateGSTIN.ScreenTip = "T-CAAT - GSTIN"
        Me.Mnu_TCAAT_ValidateGSTIN.ShowImage = True
        '
        'Mnu_TCAAT_FilterAndExtract
        '
        Me.Mnu_TCAAT_FilterAndExtract.Image = Global.T_CAAT.My.Resources.Resources.FilterAndExtract
        Me.Mnu_TCAAT_FilterAndExtract.Label = "Filter && Extract"
        Me.Mnu_TCAAT_FilterAndExtract.Name = "Mnu_TCAAT_FilterAndExtract"
        Me.Mnu_TCAAT_FilterAndExtract.ScreenTip = "T-CAAT - Filter & Extract"
        Me.Mnu_TCAAT_FilterAndExtract.ShowImage = True
        '
        'Mnu_TCAAT_TrimMasters
        '
        Me.Mnu_TCAAT_TrimMasters.Image = Global.T_CAAT.My.Resources.Resources.TrimAndClean
        Me.Mnu_TCAAT_TrimMasters.Label = "Trim Masters"
        Me.Mnu_TCAAT_TrimMasters.Name = "Mnu_TCAAT_TrimMasters"
        Me.Mnu_TCAAT_TrimMasters.ScreenTip = "T-CAAT - Trim Masters"
        Me.Mnu_TCAAT_TrimMasters.ShowImage = True
        '
        'Mnu_TCAAT_ScheduleIII
        '
        Me.Mnu_TCAAT_ScheduleIII.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_ScheduleIII.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_Schedule3
        Me.Mnu_TCAAT_ScheduleIII.Label = "Schedule-III"
        Me.Mnu_TCAAT_ScheduleIII.Name = "Mnu_TCAAT_ScheduleIII"
        Me.Mnu_TCAAT_ScheduleIII.ScreenTip = "E2Tally-Soft - Configure And Create"
        Me.Mnu_TCAAT_ScheduleIII.ShowImage = True
        '
        'Grp_OpenAI
        '
        Me.Grp_OpenAI.Items.Add(Me.Mnu_NaturalLang2TallySQL)
        Me.Grp_OpenAI.Label = "DalleVex AI"
        Me.Grp_OpenAI.Name = "Grp_OpenAI"
        Me.Grp_OpenAI.Visible = False
        '
        'Mnu_NaturalLang2TallySQL
        '
        Me.Mnu_NaturalLang2TallySQL.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_NaturalLang2TallySQL.Image = Global.T_CAAT.My.Resources.Resources.AI_Powered_Tally_Report
        Me.Mnu_NaturalLang2TallySQL.Label = "AI-Powered Tally Report"
        Me.Mnu_NaturalLang2TallySQL.Name = "Mnu_NaturalLang2TallySQL"
        Me.Mnu_NaturalLang2TallySQL.ScreenTip = "T-CAAT - AI-Powered Tally Report"
        Me.Mnu_NaturalLang2TallySQL.ShowImage = True
        '
        'Group_TCAAT_Tools
        '
        Me.Group_TCAAT_Tools.Items.Add(Me.Mnu_TCAAT_ImportLog)
        Me.Group_TCAAT_Tools.Items.Add(Me.Mnu_TCAAT_SearchAndRun)
        Me.Group_TCAAT_Tools.Items.Add(Me.Mnu_TCAAT_HideUnhide)
        Me.Group_TCAAT_Tools.Label = "Tools"
        Me.Group_TCAAT_Tools.Name = "Group_TCAAT_Tools"
        Me.Group_TCAAT_Tools.Visible = False
        '
        'Mnu_TCAAT_ImportLog
        '
        Me.Mnu_TCAAT_ImportLog.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_ImportLog.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_ImportLog
        Me.Mnu_TCAAT_ImportLog.Label = "Import Log"
        Me.Mnu_TCAAT_ImportLog.Name = "Mnu_TCAAT_ImportLog"
        Me.Mnu_TCAAT_ImportLog.ScreenTip = "E2Tally-Soft - Import Log"
        Me.Mnu_TCAAT_ImportLog.ShowImage = True
        Me.Mnu_TCAAT_ImportLog.SuperTip = "Displays log file of statistics of masters and transactions imported to Tally."
        '
        'Mnu_TCAAT_SearchAndRun
        '
        Me.Mnu_TCAAT_SearchAndRun.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_SearchAndRun.Image = Global.T_CAAT.My.Resources.Resources.TCAATMod_SearchAndRun
        Me.Mnu_TCAAT_SearchAndRun.Label = "Search && Run"
        Me.Mnu_TCAAT_SearchAndRun.Name = "Mnu_TCAAT_SearchAndRun"
        Me.Mnu_TCAAT_SearchAndRun.ScreenTip = "T-CAAT - Search && Run"
        Me.Mnu_TCAAT_SearchAndRun.ShowImage = True
        '
        'Mnu_TCAAT_HideUnhide
        '
        Me.Mnu_TCAAT_HideUnhide.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_TCAAT_HideUnhide.Image = Global.T_CAAT.My.Resources.Resources.TE_HideUnhide
        Me.Mnu_TCAAT_HideUnhide.Items.Add(Me.Mnu_TCAAT_HideUnhideByPanels)
        Me.Mnu_TCAAT_HideUnhide.Items.Add(Me.Mnu_TCAAT_HideUnhideByModules)
        Me.Mnu_TCAAT_HideUnhide.Label = "Hide/ Unhide"
        Me.Mnu_TCAAT_HideUnhide.Name = "Mnu_TCAAT_HideUnhide"
        Me.Mnu_TCAAT_HideUnhide.ScreenTip = "T-CAAT - Hide/ Unhide"
        Me.Mnu_TCAAT_HideUnhide.ShowImage = True
        Me.Mnu_TCAAT_HideUnhide.Visible = False
        '
        'Mnu_TCAAT_HideUnhideByPanels
        '
        Me.Mnu_TCAAT_HideUnhideByPanels.Image = Global.T_CAAT.My.Resources.Resources.ByPanel
        Me.Mnu_TCAAT_HideUnhideByPanels.Label = "By Panel"
        Me.Mnu_TCAAT_HideUnhideByPanels.Name = "Mnu_TCAAT_HideUnhideByPanels"
        Me.Mnu_TCAAT_HideUnhideByPanels.ScreenTip = "T-CAAT - By Panel"
        Me.Mnu_TCAAT_HideUnhideByPanels.ShowImage = True
        '
        'Mnu_TCAAT_HideUnhideByModules
        '
        Me.Mnu_TCAAT_HideUnhideByModules.Image = Global.T_CAAT.My.Resources.Resources.ByModule
        Me.Mnu_TCAAT_HideUnhideByModules.Label = "By Module(s)"
        Me.Mnu_TCAAT_HideUnhideByModules.Name = "Mnu_TCAAT_HideUnhideByModules"
        Me.Mnu_TCAAT_HideUnhideByModules.ScreenTip = "T-CAAT - By Module(s)"
        Me.Mnu_TCAAT_HideUnhideByModules.ShowImage = True
        '
        'Group_TCAAT_HelpAndOptions
        '
        Me.Group_TCAAT_HelpAndOptions.Items.Add(Me.Mnu_TCAAT_Help)
        Me.Group_TCAAT_HelpAndOptions.Items.Add(Me.Mnu_TCAAT_Licensing)
        Me.Group_TCAAT_HelpAndOptions.Items.Add(Me.Mnu_TCAAT_ABoutUs)
        Me.Group_TCAAT_HelpAndOptions.Label = "Help && Options"
        Me.Group_TCAAT_HelpAndOptions.Name = "Group_TCAAT_HelpAndOptions"
        Me.Group_TCAAT_HelpAndOptions.Visible = False
        '
        'Mnu_TCAAT_Help
        '
        Me.Mnu_TCAAT_Help.Image = Global.T_CAAT.My.Resources.Resources.Help_icon
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_FAQ)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_Help_Contents)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_Help_Search)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_ReleaseNote)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_Updates)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_GettingStarted)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_Guidelines)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_TipOfTheDay)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_Online)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_TallySettings)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Separator20)
        Me.Mnu_TCAAT_Help.Items.Add(Me.Mnu_TCAAT_ConnectionCheck)
        Me.Mnu_TCAAT_Help.Label = "Help"
        Me.Mnu_TCAAT_Help.Name = "Mnu_TCAAT_Help"
        Me.Mnu_TCAAT_Help.ScreenTip = "T-CAAT - Help"
        Me.Mnu_TCAAT_Help.ShowImage = True
        '
        'Mnu_TCAAT_FAQ
        '
        Me.Mnu_TCAAT_FAQ.Image = Global.T_CAAT.My.Resources.Resources.FAQ
        Me.Mnu_TCAAT_FAQ.Label = "FAQ"
        Me.Mnu_TCAAT_FAQ.Name = "Mnu_TCAAT_FAQ"
        Me.Mnu_TCAAT_FAQ.ScreenTip = "T-CAAT - FAQ"
        Me.Mnu_TCAAT_FAQ.ShowImage = True
        '
        'Mnu_TCAAT_Help_Contents
        '
        Me.Mnu_TCAAT_Help_Contents.Image = Global.T_CAAT.My.Resources.Resources.HelpContents
        Me.Mnu_TCAAT_Help_Contents.Label = "Tutorial"
        Me.Mnu_TCAAT_Help_Contents.Name = "Mnu_TCAAT_Help_Contents"
        Me.Mnu_TCAAT_Help_Contents.ScreenTip = "T-CAAT - Tutorial"
        Me.Mnu_TCAAT_Help_Contents.ShowImage = True
        '
        'Mnu_TCAAT_Help_Search
        '
        Me.Mnu_TCAAT_Help_Search.Image = Global.T_CAAT.My.Resources.Resources.HelpSearch
        Me.Mnu_TCAAT_Help_Search.Label = "Search"
        Me.Mnu_TCAAT_Help_Search.Name = "Mnu_TCAAT_Help_Search"
        Me.Mnu_TCAAT_Help_Search.ScreenTip = "T-CAAT - Search"
        Me.Mnu_TCAAT_Help_Search.ShowImage = True
        Me.Mnu_TCAAT_Help_Search.Visible = False
        '
        'Mnu_TCAAT_ReleaseNote
        '
        Me.Mnu_TCAAT_ReleaseNote.Image = Global.T_CAAT.My.Resources.Resources.ReleaseNotes
        Me.Mnu_TCAAT_ReleaseNote.Label = "Release Notes"
        Me.Mnu_TCAAT_ReleaseNote.Name = "Mnu_TCAAT_ReleaseNote"
        Me.Mnu_TCAAT_ReleaseNote.ScreenTip = "T-CAAT - Release Notes"
        Me.Mnu_TCAAT_ReleaseNote.ShowImage = True
        '
        'Mnu_TCAAT_Updates
        '
        Me.Mnu_TCAAT_Updates.Image = Global.T_CAAT.My.Resources.Resources.Update
        Me.Mnu_TCAAT_Updates.Label = "Updates"
        Me.Mnu_TCAAT_Updates.Name = "Mnu_TCAAT_Updates"
        Me.Mnu_TCAAT_Updates.ScreenTip = "T-CAAT - Updates"
        Me.Mnu_TCAAT_Updates.ShowImage = True
        '
        'Mnu_TCAAT_GettingStarted
        '
        Me.Mnu_TCAAT_GettingStarted.Image = Global.T_CAAT.My.Resources.Resources.Copy_32
        Me.Mnu_TCAAT_GettingStarted.Label = "Getting Started"
        Me.Mnu_TCAAT_GettingStarted.Name = "Mnu_TCAAT_GettingStarted"
        Me.Mnu_TCAAT_GettingStarted.ScreenTip = "TCAAT - Getting Started"
        Me.Mnu_TCAAT_GettingStarted.ShowImage = True
        Me.Mnu_TCAAT_GettingStarted.Visible = False
        '
        'Mnu_TCAAT_Guidelines
        '
        Me.Mnu_TCAAT_Guidelines.Image = Global.T_CAAT.My.Resources.Resources.addons32
        Me.Mnu_TCAAT_Guidelines.Label = "Guidelines"
        Me.Mnu_TCAAT_Guidelines.Name = "Mnu_TCAAT_Guidelines"
        Me.Mnu_TCAAT_Guidelines.ScreenTip = "T-CAAT - Guidelines"
        Me.Mnu_TCAAT_Guidelines.ShowImage = True
        Me.Mnu_TCAAT_Guidelines.Visible = False
        '
        'Mnu_TCAAT_TipOfTheDay
        '
        Me.Mnu_TCAAT_TipOfTheDay.Image = Global.T_CAAT.My.Resources.Resources.TipOfTheDay
        Me.Mnu_TCAAT_TipOfTheDay.Label = "Tip of the Day"
        Me.Mnu_TCAAT_TipOfTheDay.Name = "Mnu_TCAAT_TipOfTheDay"
        Me.Mnu_TCAAT_TipOfTheDay.ScreenTip = "T-CAAT - Tip of the Day"
        Me.Mnu_TCAAT_TipOfTheDay.ShowImage = True
        '
        'Mnu_TCAAT_Online
        '
        Me.Mnu_TCAAT_Online.Image = Global.T_CAAT.My.Resources.Resources.Online
        Me.Mnu_TCAAT_Online.Items.Add(Me.Mnu_TCAAT_Videos)
        Me.Mnu_TCAAT_Online.Items.Add(Me.Mnu_TCAAT_Support)
        Me.Mnu_TCAAT_Online.Items.Add(Me.Mnu_TCAAT_Feedback)
        Me.Mnu_TCAAT_Online.Items.Add(Me.Mnu_TCAAT_ContactUs)
        Me.Mnu_TCAAT_Online.Items.Add(Me.Mnu_TCAAT_CRM_Portal_Login)
        Me.Mnu_TCAAT_Online.Label = "Online "
        Me.Mnu_TCAAT_Online.Name = "Mnu_TCAAT_Online"
        Me.Mnu_TCAAT_Online.ScreenTip = "T-CAAT - Online"
        Me.Mnu_TCAAT_Online.ShowImage = True
        Me.Mnu_TCAAT_Online.Visible = False
        '
        'Mnu_TCAAT_Videos
        '
        Me.Mnu_TCAAT_Videos.Image = Global.T_CAAT.My.Resources.Resources.VideoIcon
        Me.Mnu_TCAAT_Videos.Label = "T-CAAT Videos"
        Me.Mnu_TCAAT_Videos.Name = "Mnu_TCAAT_Videos"
        Me.Mnu_TCAAT_Videos.ScreenTip = "eCAAT - T-CAAT Videos"
        Me.Mnu_TCAAT_Videos.ShowImage = True
        '
        'Mnu_TCAAT_Support
        '
        Me.Mnu_TCAAT_Support.Image = Global.T_CAAT.My.Resources.Resources.OnlineSupport
        Me.Mnu_TCAAT_Support.Label = "Support"
        Me.Mnu_TCAAT_Support.Name = "Mnu_TCAAT_Support"
        Me.Mnu_TCAAT_Support.ScreenTip = "T-CAAT - Support"
        Me.Mnu_TCAAT_Support.ShowImage = True
        '
        'Mnu_TCAAT_Feedback
        '
        Me.Mnu_TCAAT_Feedback.Image = Global.T_CAAT.My.Resources.Resources.Feedback
        Me.Mnu_TCAAT_Feedback.Label = "Feedback"
        Me.Mnu_TCAAT_Feedback.Name = "Mnu_TCAAT_Feedback"
        Me.Mnu_TCAAT_Feedback.ScreenTip = "T-CAAT - Feedback"
        Me.Mnu_TCAAT_Feedback.ShowImage = True
        Me.Mnu_TCAAT_Feedback.Visible = False
        '
        'Mnu_TCAAT_ContactUs
        '
        Me.Mnu_TCAAT_ContactUs.Image = Global.T_CAAT.My.Resources.Resources.ContactUs
        Me.Mnu_TCAAT_ContactUs.Label = "Contact Us"
        Me.Mnu_TCAAT_ContactUs.Name = "Mnu_TCAAT_ContactUs"
        Me.Mnu_TCAAT_ContactUs.ScreenTip = "T-CAAT - Contact Us"
        Me.Mnu_TCAAT_ContactUs.ShowImage = True
        '
        'Mnu_TCAAT_CRM_Portal_Login
        '
        Me.Mnu_TCAAT_CRM_Portal_Login.Image = Global.T_CAAT.My.Resources.Resources.PortalLogin
        Me.Mnu_TCAAT_CRM_Portal_Login.Label = "Portal Login"
        Me.Mnu_TCAAT_CRM_Portal_Login.Name = "Mnu_TCAAT_CRM_Portal_Login"
        Me.Mnu_TCAAT_CRM_Portal_Login.ScreenTip = "T-CAAT - Portal Login"
        Me.Mnu_TCAAT_CRM_Portal_Login.ShowImage = True
        '
        'Mnu_TCAAT_TallySettings
        '
        Me.Mnu_TCAAT_TallySettings.Image = Global.T_CAAT.My.Resources.Resources.TallySettings
        Me.Mnu_TCAAT_TallySettings.Label = "Tally Settings"
        Me.Mnu_TCAAT_TallySettings.Name = "Mnu_TCAAT_TallySettings"
        Me.Mnu_TCAAT_TallySettings.ScreenTip = "T-CAAT - Tally Settings"
        Me.Mnu_TCAAT_TallySettings.ShowImage = True
        '
        'Separator20
        '
        Me.Separator20.Name = "Separator20"
        '
        'Mnu_TCAAT_ConnectionCheck
        '
        Me.Mnu_TCAAT_ConnectionCheck.Image = Global.T_CAAT.My.Resources.Resources.ConnectionCheck
        Me.Mnu_TCAAT_ConnectionCheck.Label = "Connection Check"
        Me.Mnu_TCAAT_ConnectionCheck.Name = "Mnu_TCAAT_ConnectionCheck"
        Me.Mnu_TCAAT_ConnectionCheck.ScreenTip = "T-CAAT - Connection Check"
        Me.Mnu_TCAAT_ConnectionCheck.ShowImage = True
        '
        'Mnu_TCAAT_Licensing
        '
        Me.Mnu_TCAAT_Licensing.Image = Global.T_CAAT.My.Resources.Resources.Licensing
        Me.Mnu_TCAAT_Licensing.Items.Add(Me.Mnu_TCAAT_License)
        Me.Mnu_TCAAT_Licensing.Items.Add(Me.Mnu_TCAAT_SurrenderLicense)
        Me.Mnu_TCAAT_Licensing.Items.Add(Me.Mnu_TCAAT_ReActivate)
        Me.Mnu_TCAAT_Licensing.Items.Add(Me.Mnu_TCAAT_AddLicense)
        Me.Mnu_TCAAT_Licensing.Items.Add(Me.Mnu_TCAAT_RequestLicense)
        Me.Mnu_TCAAT_Licensing.Items.Add(Me.Mnu_TCAAT_Register)
        Me.Mnu_TCAAT_Licensing.Label = "Licensing"
        Me.Mnu_TCAAT_Licensing.Name = "Mnu_TCAAT_Licensing"
        Me.Mnu_TCAAT_Licensing.ScreenTip = "T-CAAT - Licensing"
        Me.Mnu_TCAAT_Licensing.ShowImage = True
        '
        'Mnu_TCAAT_License
        '
        Me.Mnu_TCAAT_License.Image = Global.T_CAAT.My.Resources.Resources.License
        Me.Mnu_TCAAT_License.Items.Add(Me.Mnu_TCAAT_PaidLicense)
        Me.Mnu_TCAAT_License.Items.Add(Me.Mnu_TCAAT_FreeLicense)
        Me.Mnu_TCAAT_License.Items.Add(Me.Mnu_TCAAT_RenewalOrAddLicense)
        Me.Mnu_TCAAT_License.Label = "License"
        Me.Mnu_TCAAT_License.Name = "Mnu_TCAAT_License"
        Me.Mnu_TCAAT_License.ScreenTip = "T-CAAT - New License"
        Me.Mnu_TCAAT_License.ShowImage = True
        Me.Mnu_TCAAT_License.Visible = False
        '
        'Mnu_TCAAT_PaidLicense
        '
        Me.Mnu_TCAAT_PaidLicense.Image = Global.T_CAAT.My.Resources.Resources.Paid
        Me.Mnu_TCAAT_PaidLicense.Label = "Paid"
        Me.Mnu_TCAAT_PaidLicense.Name = "Mnu_TCAAT_PaidLicense"
        Me.Mnu_TCAAT_PaidLicense.ScreenTip = "T-CAAT - Paid"
        Me.Mnu_TCAAT_PaidLicense.ShowImage = True
        '
        'Mnu_TCAAT_FreeLicense
        '
        Me.Mnu_TCAAT_FreeLicense.Image = Global.T_CAAT.My.Resources.Resources.FreeTrial
        Me.Mnu_TCAAT_FreeLicense.Label = "Free Trial"
        Me.Mnu_TCAAT_FreeLicense.Name = "Mnu_TCAAT_FreeLicense"
        Me.Mnu_TCAAT_FreeLicense.ScreenTip = "T-CAAT - Free Trial"
        Me.Mnu_TCAAT_FreeLicense.ShowImage = True
        '
        'Mnu_TCAAT_RenewalOrAddLicense
        '
        Me.Mnu_TCAAT_RenewalOrAddLicense.Image = Global.T_CAAT.My.Resources.Resources.Renew_License
        Me.Mnu_TCAAT_RenewalOrAddLicense.Label = "Renew /Add "
        Me.Mnu_TCAAT_RenewalOrAddLicense.Name = "Mnu_TCAAT_RenewalOrAddLicense"
        Me.Mnu_TCAAT_RenewalOrAddLicense.ScreenTip = "eCAAT - Add"
        Me.Mnu_TCAAT_RenewalOrAddLicense.ShowImage = True
        '
        'Mnu_TCAAT_SurrenderLicense
        '
        Me.Mnu_TCAAT_SurrenderLicense.Image = Global.T_CAAT.My.Resources.Resources.Surrender
        Me.Mnu_TCAAT_SurrenderLicense.Label = "Surrender"
        Me.Mnu_TCAAT_SurrenderLicense.Name = "Mnu_TCAAT_SurrenderLicense"
        Me.Mnu_TCAAT_SurrenderLicense.ScreenTip = "T-CAAT - Surrender"
        Me.Mnu_TCAAT_SurrenderLicense.ShowImage = True
        '
        'Mnu_TCAAT_ReActivate
        '
        Me.Mnu_TCAAT_ReActivate.Image = Global.T_CAAT.My.Resources.Resources.ReActivate
        Me.Mnu_TCAAT_ReActivate.Items.Add(Me.Mnu_TCAAT_Reactivate_Surrender_License)
        Me.Mnu_TCAAT_ReActivate.Items.Add(Me.Mnu_TCAAT_Reactivate_Formatted_License)
        Me.Mnu_TCAAT_ReActivate.Label = "Reactivate"
        Me.Mnu_TCAAT_ReActivate.Name = "Mnu_TCAAT_ReActivate"
        Me.Mnu_TCAAT_ReActivate.ScreenTip = "T-CAAT - Reactivate"
        Me.Mnu_TCAAT_ReActivate.ShowImage = True
        Me.Mnu_TCAAT_ReActivate.Visible = False
        '
        'Mnu_TCAAT_Reactivate_Surrender_License
        '
        Me.Mnu_TCAAT_Reactivate_Surrender_License.Image = Global.T_CAAT.My.Resources.Resources.Surrender1
        Me.Mnu_TCAAT_Reactivate_Surrender_License.Label = "Surrendered"
        Me.Mnu_TCAAT_Reactivate_Surrender_License.Name = "Mnu_TCAAT_Reactivate_Surrender_License"
        Me.Mnu_TCAAT_Reactivate_Surrender_License.ScreenTip = "T-CAAT - Surrendered"
        Me.Mnu_TCAAT_Reactivate_Surrender_License.ShowImage = True
        '
        'Mnu_TCAAT_Reactivate_Formatted_License
        '
        Me.Mnu_TCAAT_Reactivate_Formatted_License.Image = Global.T_CAAT.My.Resources.Resources.SameSystem
        Me.Mnu_TCAAT_Reactivate_Formatted_License.Label = "Same System"
        Me.Mnu_TCAAT_Reactivate_Formatted_License.Name = "Mnu_TCAAT_Reactivate_Formatted_License"
        Me.Mnu_TCAAT_Reactivate_Formatted_License.ScreenTip = "T-CAAT - Same System"
        Me.Mnu_TCAAT_Reactivate_Formatted_License.ShowImage = True
        '
        'Mnu_TCAAT_AddLicense
        '
        Me.Mnu_TCAAT_AddLicense.Image = Global.T_CAAT.My.Resources.Resources.Add
        Me.Mnu_TCAAT_AddLicense.Label = "Add"
        Me.Mnu_TCAAT_AddLicense.Name = "Mnu_TCAAT_AddLicense"
        Me.Mnu_TCAAT_AddLicense.ScreenTip = "T-CAAT - Add"
        Me.Mnu_TCAAT_AddLicense.ShowImage = True
        Me.Mnu_TCAAT_AddLicense.Visible = False
        '
        'Mnu_TCAAT_RequestLicense
        '
        Me.Mnu_TCAAT_RequestLicense.Image = Global.T_CAAT.My.Resources.Resources.Requesticon
        Me.Mnu_TCAAT_RequestLicense.Label = "Request"
        Me.Mnu_TCAAT_RequestLicense.Name = "Mnu_TCAAT_RequestLicense"
        Me.Mnu_TCAAT_RequestLicense.ScreenTip = "T-CAAT - Request"
        Me.Mnu_TCAAT_RequestLicense.ShowImage = True
        Me.Mnu_TCAAT_RequestLicense.Visible = False
        '
        'Mnu_TCAAT_Register
        '
        Me.Mnu_TCAAT_Register.Image = Global.T_CAAT.My.Resources.Resources.Register1
        Me.Mnu_TCAAT_Register.Label = "Register"
        Me.Mnu_TCAAT_Register.Name = "Mnu_TCAAT_Register"
        Me.Mnu_TCAAT_Register.ScreenTip = "T-CAAT - Register"
        Me.Mnu_TCAAT_Register.ShowImage = True
        Me.Mnu_TCAAT_Register.Visible = False
        '
        'Mnu_TCAAT_ABoutUs
        '
        Me.Mnu_TCAAT_ABoutUs.Image = Global.T_CAAT.My.Resources.Resources.AboutUs
        Me.Mnu_TCAAT_ABoutUs.Label = "About Us"
        Me.Mnu_TCAAT_ABoutUs.Name = "Mnu_TCAAT_ABoutUs"
        Me.Mnu_TCAAT_ABoutUs.ScreenTip = "T-CAAT - About Us"
        Me.Mnu_TCAAT_ABoutUs.ShowImage = True
        '
        'Group_Activate_Wincaat
        '
        Me.Group_Activate_Wincaat.Items.Add(Me.Mnu_WinCAAT_NewActivate)
        Me.Group_Activate_Wincaat.Items.Add(Me.Btn_WinCAAT_Renew_License)
        Me.Group_Activate_Wincaat.Items.Add(Me.Mnu_WinCAAT_ReActivate)
        Me.Group_Activate_Wincaat.Items.Add(Me.Btn_WinCAAT_Cust_Tabs)
        Me.Group_Activate_Wincaat.Items.Add(Me.Btn_UnInstallWinCAAT)
        Me.Group_Activate_Wincaat.Items.Add(Me.Btn_Update_License)
        Me.Group_Activate_Wincaat.Label = "DalleVex"
        Me.Group_Activate_Wincaat.Name = "Group_Activate_Wincaat"
        '
        'Mnu_WinCAAT_NewActivate
        '
        Me.Mnu_WinCAAT_NewActivate.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_WinCAAT_NewActivate.Image = Global.T_CAAT.My.Resources.Resources.TE_License
        Me.Mnu_WinCAAT_NewActivate.Items.Add(Me.Btn_WinCAAT_NewLicense)
        Me.Mnu_WinCAAT_NewActivate.Items.Add(Me.Mnu_WinCAAT_Demo_License)
        Me.Mnu_WinCAAT_NewActivate.Items.Add(Me.Mnu_WincAAT_Renew_Add)
        Me.Mnu_WinCAAT_NewActivate.Label = "License"
        Me.Mnu_WinCAAT_NewActivate.Name = "Mnu_WinCAAT_NewActivate"
        Me.Mnu_WinCAAT_NewActivate.ScreenTip = "WinCAAT - New License"
        Me.Mnu_WinCAAT_NewActivate.ShowImage = True
        '
        'Btn_WinCAAT_NewLicense
        '
        Me.Btn_WinCAAT_NewLicense.Image = Global.T_CAAT.My.Resources.Resources.Paid
        Me.Btn_WinCAAT_NewLicense.Label = "Paid"
        Me.Btn_WinCAAT_NewLicense.Name = "Btn_WinCAAT_NewLicense"
        Me.Btn_WinCAAT_NewLicense.ScreenTip = "WinCAAT - Paid"
        Me.Btn_WinCAAT_NewLicense.ShowImage = True
        '
        'Mnu_WinCAAT_Demo_License
        '
        Me.Mnu_WinCAAT_Demo_License.Image = Global.T_CAAT.My.Resources.Resources.FreeTrial
        Me.Mnu_WinCAAT_Demo_License.Label = "Free Trial"
        Me.Mnu_WinCAAT_Demo_License.Name = "Mnu_WinCAAT_Demo_License"
        Me.Mnu_WinCAAT_Demo_License.ScreenTip = "WinCAAT - Free Trial"
        Me.Mnu_WinCAAT_Demo_License.ShowImage = True
        '
        'Mnu_WincAAT_Renew_Add
        '
        Me.Mnu_WincAAT_Renew_Add.Image = Global.T_CAAT.My.Resources.Resources.Add
        Me.Mnu_WincAAT_Renew_Add.Label = "Renew / Add"
        Me.Mnu_WincAAT_Renew_Add.Name = "Mnu_WincAAT_Renew_Add"
        Me.Mnu_WincAAT_Renew_Add.ScreenTip = "WinCAAT - Renew / Add"
        Me.Mnu_WincAAT_Renew_Add.ShowImage = True
        Me.Mnu_WincAAT_Renew_Add.Visible = False
        '
        'Btn_WinCAAT_Renew_License
        '
        Me.Btn_WinCAAT_Renew_License.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Btn_WinCAAT_Renew_License.Image = Global.T_CAAT.My.Resources.Resources.TE_ReNew
        Me.Btn_WinCAAT_Renew_License.Label = "Renew License"
        Me.Btn_WinCAAT_Renew_License.Name = "Btn_WinCAAT_Renew_License"
        Me.Btn_WinCAAT_Renew_License.ScreenTip = "WinCAAT - Renew License"
        Me.Btn_WinCAAT_Renew_License.ShowImage = True
        Me.Btn_WinCAAT_Renew_License.Visible = False
        '
        'Mnu_WinCAAT_ReActivate
        '
        Me.Mnu_WinCAAT_ReActivate.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Mnu_WinCAAT_ReActivate.Image = Global.T_CAAT.My.Resources.Resources.TE_ReActivate
        Me.Mnu_WinCAAT_ReActivate.Items.Add(Me.Btn_Refresh_License)
        Me.Mnu_WinCAAT_ReActivate.Items.Add(Me.Btn_WinCAAT_Reactivate_Surrender_License)
        Me.Mnu_WinCAAT_ReActivate.Items.Add(Me.Btn_WinCAAT_Reactivate_Formatted_License)
        Me.Mnu_WinCAAT_ReActivate.Items.Add(Me.Btn_WINCAAT_Reactive_Formatted_Demo)
        Me.Mnu_WinCAAT_ReActivate.Items.Add(Me.Btn_Migrate_License_To_Loc_Mac)
        Me.Mnu_WinCAAT_ReActivate.Label = "Re-activate"
        Me.Mnu_WinCAAT_ReActivate.Name = "Mnu_WinCAAT_ReActivate"
        Me.Mnu_WinCAAT_ReActivate.ScreenTip = "WinCAAT - Re-activate"
        Me.Mnu_WinCAAT_ReActivate.ShowImage = True
        '
        'Btn_Refresh_License
        '
        Me.Btn_Refresh_License.Image = Global.T_CAAT.My.Resources.Resources.ExistingUser
        Me.Btn_Refresh_License.Label = "Existing / Current"
        Me.Btn_Refresh_License.Name = "Btn_Refresh_License"
        Me.Btn_Refresh_License.ScreenTip = "WinCAAT - Existing/Current"
        Me.Btn_Refresh_License.ShowImage = True
        Me.Btn_Refresh_License.Visible = False
        '
        'Btn_WinCAAT_Reactivate_Surrender_License
        '
        Me.Btn_WinCAAT_Reactivate_Surrender_License.Image = Global.T_CAAT.My.Resources.Resources.Surrender
        Me.Btn_WinCAAT_Reactivate_Surrender_License.Label = "Surrendered License"
        Me.Btn_WinCAAT_Reactivate_Surrender_License.Name = "Btn_WinCAAT_Reactivate_Surrender_License"
        Me.Btn_WinCAAT_Reactivate_Surrender_License.ScreenTip = "WinCAAT - Surrendered License"
        Me.Btn_WinCAAT_Reactivate_Surrender_License.ShowImage = True
        '
        'Btn_WinCAAT_Reactivate_Formatted_License
        '
        Me.Btn_WinCAAT_Reactivate_Formatted_License.Image = Global.T_CAAT.My.Resources.Resources.SameSystem
        Me.Btn_WinCAAT_Reactivate_Formatted_License.Label = "Same System"
        Me.Btn_WinCAAT_Reactivate_Formatted_License.Name = "Btn_WinCAAT_Reactivate_Formatted_License"
        Me.Btn_WinCAAT_Reactivate_Formatted_License.ScreenTip = "WInCAAT - Same System"
        Me.Btn_WinCAAT_Reactivate_Formatted_License.ShowImage = True
        '
        'Btn_WINCAAT_Reactive_Formatted_Demo
        '
        Me.Btn_WINCAAT_Reactive_Formatted_Demo.Image = Global.T_CAAT.My.Resources.Resources.FormattedSystem
        Me.Btn_WINCAAT_Reactive_Formatted_Demo.Label = "Formatted System (DEMO)"
        Me.Btn_WINCAAT_Reactive_Formatted_Demo.Name = "Btn_WINCAAT_Reactive_Formatted_Demo"
        Me.Btn_WINCAAT_Reactive_Formatted_Demo.ScreenTip = "WinCAAT - Formatted System (DEMO)"
        Me.Btn_WINCAAT_Reactive_Formatted_Demo.ShowImage = True
        Me.Btn_WINCAAT_Reactive_Formatted_Demo.Visible = False
        '
        'Btn_Migrate_License_To_Loc_Mac
        '
        Me.Btn_Migrate_License_To_Loc_Mac.Image = Global.T_CAAT.My.Resources.Resources.MultipleUser
        Me.Btn_Migrate_License_To_Loc_Mac.Label = "Multi-user"
        Me.Btn_Migrate_License_To_Loc_Mac.Name = "Btn_Migrate_License_To_Loc_Mac"
        Me.Btn_Migrate_License_To_Loc_Mac.ScreenTip = "WinCAAT - Add User"
        Me.Btn_Migrate_License_To_Loc_Mac.ShowImage = True
        Me.Btn_Migrate_License_To_Loc_Mac.Visible = False
        '
        'Btn_WinCAAT_Cust_Tabs
        '
        Me.Btn_WinCAAT_Cust_Tabs.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Btn_WinCAAT_Cust_Tabs.Image = Global.T_CAAT.My.Resources.Resources.TE_HideUnhide
        Me.Btn_WinCAAT_Cust_Tabs.Label = "Enable/Disable"
        Me.Btn_WinCAAT_Cust_Tabs.Name = "Btn_WinCAAT_Cust_Tabs"
        Me.Btn_WinCAAT_Cust_Tabs.ScreenTip = "WinCAAT - Customise Tab"
        Me.Btn_WinCAAT_Cust_Tabs.ShowImage = True
        Me.Btn_WinCAAT_Cust_Tabs.Visible = False
        '
        'Btn_UnInstallWinCAAT
        '
        Me.Btn_UnInstallWinCAAT.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Btn_UnInstallWinCAAT.Image = Global.T_CAAT.My.Resources.Resources.TE_UnInstall
        Me.Btn_UnInstallWinCAAT.Label = "Un-Install WinCAAT"
        Me.Btn_UnInstallWinCAAT.Name = "Btn_UnInstallWinCAAT"
        Me.Btn_UnInstallWinCAAT.ScreenTip = "WinCAAT - Un-Install WinCAAT"
        Me.Btn_UnInstallWinCAAT.ShowImage = True
        Me.Btn_UnInstallWinCAAT.Visible = False
        '
        'Btn_Update_License
        '
        Me.Btn_Update_License.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Btn_Update_License.Image = Global.T_CAAT.My.Resources.Resources.TE_UpdateLicense
        Me.Btn_Update_License.Label = "Update License "
        Me.Btn_Update_License.Name = "Btn_Update_License"
        Me.Btn_Update_License.ScreenTip = "T-CAAT Suite - Update License details"
        Me.Btn_Update_License.ShowImage = True
        Me.Btn_Update_License.Visible = False
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.T_CAAT)
        Me.T_CAAT.ResumeLayout(False)
        Me.T_CAAT.PerformLayout()
        Me.Group_TCAAT_DataConversionTool.ResumeLayout(False)
        Me.Group_TCAAT_DataConversionTool.PerformLayout()
        Me.Group_TCAAT_ImportToTally.ResumeLayout(False)
        Me.Group_TCAAT_ImportToTally.PerformLayout()
        Me.Grp_TCAAT_ExportFromTally.ResumeLayout(False)
        Me.Grp_TCAAT_ExportFromTally.PerformLayout()
        Me.Grp_OpenAI.ResumeLayout(False)
        Me.Grp_OpenAI.PerformLayout()
        Me.Group_TCAAT_Tools.ResumeLayout(False)
        Me.Group_TCAAT_Tools.PerformLayout()
        Me.Group_TCAAT_HelpAndOptions.ResumeLayout(False)
        Me.Group_TCAAT_HelpAndOptions.PerformLayout()
        Me.Group_Activate_Wincaat.ResumeLayout(False)
        Me.Group_Activate_Wincaat.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region
  
End Class
