' Declares the state held by an Excel add-in class that derives from AddInBase. Most of it is
' Office command bar buttons declared WithEvents and grouped by comments into menu areas; handler
' methods bound with Handles clauses react to each button's Click. The rest is private String,
' Integer, DateTime and Boolean fields, an ArrayList, a private kernel32 import for reading
' INI-style profile files, a WebClient, and the host Application with its task pane and smart tag
' collections. Every field starts at its type's default, and each button raises nothing until a
' CommandBarButton is assigned to its field, so the code that builds the menus must store each
' control before its handler can fire. These are instance fields rather than locals, so their
' values persist between calls for as long as the add-in instance lives.
Imports Mixpanel
Imports System.Net.Mail
Imports System.IO 'Importing System.IO
Imports System.IO.Path
Imports System.Data.OleDb
Imports System.Management
Imports System.Net
Imports System.Text
Imports Microsoft.Win32
Imports Office = Microsoft.Office.Core
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms



Imports System.Xml.Serialization

#Region "IImports"
Imports WINCER_GRD
Imports WINCER_PF 'importing Files from Project(WINCER_PF)
Imports WINCER_Tab.CustomTabControl
Imports Newtonsoft.Json


Imports Microsoft.Office.Core
Imports Microsoft.Win32.TaskScheduler
#End Region

<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObject(0)>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Both names share the one As String clause, so each is a String that is Nothing, not an empty
    ''' string, until assigned; comparisons should allow for Nothing.
    ''' </summary>
    Private RightClick_Status, Template_Criteria As String
    ''' <summary>
    ''' Each of the three is a separate String that starts as Nothing; String.IsNullOrEmpty covers
    ''' both the unassigned and the empty case before these values are compared or concatenated.
    ''' </summary>
    Private strMotherboardID, FUID, MAC_Address As String
    ''' <summary>
    ''' An untyped ArrayList stores its items as Object, so each item read back needs a cast or
    ''' conversion; the field is Nothing until a New ArrayList is assigned, and calling Add or Count
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private My_Exipry_days_Count As ArrayList
    ''' <summary>
    ''' Declare Auto lets the marshaller pick the Unicode entry point on current Windows. The
    ''' function copies the value for lpKeyName in section lpAppName into lpReturnedString, or
    ''' copies lpDefault when the key is absent, and returns the number of characters copied, not
    ''' counting the terminating null. The StringBuilder needs a capacity of at least nSize; a value
    ''' longer than the buffer is cut short, and the return is then nSize minus 1. A bare file name
    ''' with no path is looked up in the Windows directory. Being Private, it can be called only
    ''' from this class.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' One As String clause types every name in the list, so all eleven are Strings and Nothing
    ''' until assigned.
    ''' </summary>
    Private strOldDay, strOldMonth, strOldYear, strRegName, strRegCode, strTrialDone, strCompID, strYahoo, strUUID, RegProcessorID, RegVolumeSerial As String
    ''' <summary>
    ''' Despite the Str prefix this is an Integer that starts at 0; text assigned to it must convert
    ''' to a number, and non-numeric text raises InvalidCastException unless Option Strict On
    ''' rejects the assignment at compile time.
    ''' </summary>
    Private StrNoOfLicences As Integer
    ''' <summary>
    ''' Each of these DateTime fields starts as DateTime.MinValue rather than Nothing, so an unset
    ''' value can be detected only by comparing against MinValue.
    ''' </summary>
    Private eCAAT_LANG, TCAAT_LANG, eCTemplate_LANG, eCAATBI_LANG, eCAATTS_LANG As DateTime
    ''' <summary>
    ''' Declared on its own line but of the same type and default as the fields above.
    ''' </summary>
    Private TCTemplate_LANG As DateTime
    ''' <summary>
    ''' An Integer that starts at 0 and keeps any value set on it across calls.
    ''' </summary>
    Private Find_Updates As Integer
    ''' <summary>
    ''' As a class-level field, this counter is not reset when a method returns; a loop that reuses
    ''' it must set it back to 0 itself, or it continues from the last value left by any other
    ''' method.
    ''' </summary>
    Private MyCount_for_Looping As Integer
    ''' <summary>
    ''' Starts as False and stays so until set.
    ''' </summary>
    Private WinCAAT_Exe_Status As Boolean
    Public WithEvents A1 As Office.CommandBarButton
    Public WithEvents A2 As Office.CommandBarButton
    Public WithEvents A3 As Office.CommandBarButton
    ''' <summary>
    ''' A class-level field keeps each button's COM wrapper reachable. A button held only in a local
    ''' variable can be garbage collected, and its Click handler then silently stops firing.
    ''' </summary>
    Public WithEvents Configure_OpenTally As Office.CommandBarButton
    Public WithEvents Configure_Company_Info As Office.CommandBarButton
    Public WithEvents Configure_WorkNBackground As Office.CommandBarButton
    Public WithEvents Doc_Log_FileInfo As Office.CommandBarButton
    Public WithEvents Doc_Log_ExcelLog As Office.CommandBarButton
    Public WithEvents Doc_log_ActivitiesLog As Office.CommandBarButton
    ''' <summary>
    ''' Assigning a new CommandBarButton to a WithEvents field detaches Handles-bound handlers from
    ''' the old object and attaches them to the new one; assigning Nothing stops all its events.
    ''' </summary>
    Public WithEvents Doc_SampleData As Office.CommandBarButton
    Public WithEvents Doc_Checklist As Office.CommandBarButton
    Public WithEvents Doc_Rerun As Office.CommandBarButton
    Public WithEvents Doc_Refresh As Office.CommandBarButton
    Public WithEvents Doc_IndexSheets As Office.CommandBarButton
    ''' <summary>
    ''' A Click handler bound through Handles receives the clicked control and a ByRef CancelDefault
    ''' flag, which lets it suppress the control's built-in action.
    ''' </summary>
    Public WithEvents Profile_GeneralInfo As Office.CommandBarButton
    Public WithEvents Profile_MasterInfo As Office.CommandBarButton
    Public WithEvents Profile_Queries As Office.CommandBarButton
    ' ACCOUNTING TRANSACTIONS START
    Public WithEvents Acc_Daybok_Transactions As Office.CommandBarButton
    ''' <summary>
    ''' These fields are Public, so any code holding the add-in instance can replace a button and so
    ''' move its handlers to another control.
    ''' </summary>
    Public WithEvents Acc_Daybok_BillWiseTransactions As Office.CommandBarButton
    Public WithEvents Acc_Daybok_Ledger_Voucher As Office.CommandBarButton
    Public WithEvents ACC_Daybok_Cash_Trans As Office.CommandBarButton
    Public WithEvents Acc_Daybok_Bank_Trans As Office.CommandBarButton
    Public WithEvents Acc_Daybok_CashBank_Trans As Office.CommandBarButton
    Public WithEvents Acc_Daybok_Bank_Grp_Summary As Office.CommandBarButton
    Public WithEvents Acc_Daybok_ConsolidateLedgers As Office.CommandBarButton
    Public WithEvents Acc_Trial_Bal_Closing_Ledger_Bal As Office.CommandBarButton
    Public WithEvents Acc_Trans_Sumy_Groupwise As Office.CommandBarButton
    Public WithEvents Acc_Trans_Sumy_Ledgerwise As Office.CommandBarButton
    Public WithEvents Acc_Trans_Sumy_LedgerAndGrup As Office.CommandBarButton
    Public WithEvents Acc_Trial_Bal_Ledgerwithgroups As Office.CommandBarButton
    Public WithEvents Acc_Trial_Bal_PeriodWise As Office.CommandBarButton
    Public WithEvents Acc_Trial_Bal_For_Multi_Company As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_ListOfLedger As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_VoucherTypes As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_LedgerGroup As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_Grup_Config As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_ExpenseLedgers As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_SpacificExpenceLedger As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_RevenueLedgers As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_SpecificRevenueLedger As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_Specific_Ledgers As Office.CommandBarButton
    Public WithEvents Acc_Qry_Master_GSTRelatedLedgers As Office.CommandBarButton
    ' ACCOUNTING TRANSACTIONS END

    ' INVENTORY TRANSACTIONS START
    Public WithEvents Inven_Transactions As Office.CommandBarButton
    ''' <summary>
    ''' A button left as Nothing is not an error; its handlers simply never run.
    ''' </summary>
    Public WithEvents Inven_StockSummary As Office.CommandBarButton
    Public WithEvents Inven_Godowns As Office.CommandBarButton
    Public WithEvents Inven_Stock_Item_Configuration As Office.CommandBarButton
    Public WithEvents Inven_Stock_Inven_Bal As Office.CommandBarButton
    Public WithEvents Inven_Stock_Category_Analy As Office.CommandBarButton
    Public WithEvents Inven_Stock_Group_Sumary As Office.CommandBarButton
    Public WithEvents Inven_Stock_ItemDetails As Office.CommandBarButton
    Public WithEvents Inven_Stock_ItemList As Office.CommandBarButton
    Public WithEvents Inven_Stock_GroupDetails As Office.CommandBarButton
    ' INVENTORY TRANSACTIONS END

    ' COST CENTRES START
    Public WithEvents Cost_Centre_Transactions As Office.CommandBarButton
    ''' <summary>
    ''' Visual Basic identifiers ignore case, so this name and the one on the next line stay
    ''' distinct only because of the underscore between Ledger and Cost; removing it would make the
    ''' two declarations collide.
    ''' </summary>
    Public WithEvents Cost_Centre_Breakup_Ledgercost As Office.CommandBarButton
    Public WithEvents Cost_Centre_Breakup_Ledger_Cost As Office.CommandBarButton
    Public WithEvents Cost_Centre_Breakup_Category_Summary As Office.CommandBarButton
    Public WithEvents Cost_Centre_Categort As Office.CommandBarButton
    ' COST CENTRES END

    ' PAYROLL STARTS HERE
    Public WithEvents Payroll_Transactions As Office.CommandBarButton
    ''' <summary>
    ''' One button object can be assigned to two WithEvents fields, and a click then runs the
    ''' handlers bound to both.
    ''' </summary>
    Public WithEvents Payroll_Salary As Office.CommandBarButton
    Public WithEvents Compliances_Prof_Tax As Office.CommandBarButton
    Public WithEvents Payroll_Employees As Office.CommandBarButton
    Public WithEvents Compliances_ITClassification As Office.CommandBarButton
    Public WithEvents Compliances_TDSRates As Office.CommandBarButton
    ' PAYROLL ENDS HERE

    ' GST COMPLIANCES START
    Public WithEvents GST_Trans_Sales As Office.CommandBarButton
    ''' <summary>
    ''' Declared with the other fields here, so these buttons live for the add-in instance's
    ''' lifetime and are released only when it is.
    ''' </summary>
    Public WithEvents GST_Trans_Purchases As Office.CommandBarButton
    Public WithEvents GST_Trans_DutiesAndTaxes As Office.CommandBarButton
    Public WithEvents GST_Trans_AllGSTransactions As Office.CommandBarButton
    Public WithEvents GST_Trans_GSTR1_Doc_Sumy As Office.CommandBarButton
    Public WithEvents GST_Trans_GSTR2_HSNSAC_Sumr As Office.CommandBarButton
    Public WithEvents GST_Master_Regn_Config_Info As Office.CommandBarButton
    Public WithEvents GST_Master_GSTRates As Office.CommandBarButton
    Public WithEvents GST_Master_Party_GSTIN As Office.CommandBarButton
    Public WithEvents GST_Master_GST_UQC As Office.CommandBarButton
    Public WithEvents GST_Reports_GSTR1 As Office.CommandBarButton
    Public WithEvents GST_Reports_GSTR2 As Office.CommandBarButton
    Public WithEvents GST_Reports_GSTR3B As Office.CommandBarButton
    Public WithEvents GST_Reports_GST_eSugam As Office.CommandBarButton
    Public WithEvents GST_Reports_GSTR2Matching As Office.CommandBarButton
    Public WithEvents GST_Reports_Convert_JsonToExcel As Office.CommandBarButton
    Public WithEvents GST_Reports_Convert_Excel2Json As Office.CommandBarButton
    Public WithEvents GST_Reports_Convert_XML2Excel As Office.CommandBarButton
    ' GST COMPLIANCES ENDS

    'Reports Tab Starts Start

    ' FINAL ACOOUNT STATEMENTS START
    Public WithEvents Reports_Final_Acs_Balanc_Sheet As Office.CommandBarButton
    ''' <summary>
    ''' Each field holds a single button, so building the same menu twice and assigning again
    ''' detaches handlers from the first set of controls.
    ''' </summary>
    Public WithEvents Reports_Final_Acs_Profit_Loss As Office.CommandBarButton
    Public WithEvents Reports_Final_Acs_ReceiptsAndPayment As Office.CommandBarButton
    Public WithEvents Reports_Final_Acs_CashFlow As Office.CommandBarButton
    ' FINAL ACOOUNT STATEMENTS END

    ' SALES REGISTER STARTS
    Public WithEvents Reports_Sales_Reg_Registers As Office.CommandBarButton
    ''' <summary>
    ''' Like every other field in this block, Nothing until a created control is stored here.
    ''' </summary>
    Public WithEvents Reports_Sales_Reg_Vouchers As Office.CommandBarButton
    Public WithEvents Reports_Sales_Reg_Ledgers As Office.CommandBarButton
    Public WithEvents Reports_Sales_Reg_Extract As Office.CommandBarButton
    Public WithEvents Reports_Sales_Reg_Columnr As Office.CommandBarButton
    Public WithEvents Reports_SalesReg_AllOrders As Office.CommandBarButton
    ' SALES REGISTER ENDS

    ' PURCHASE REGISTER STARTS
    Public WithEvents Reports_Purchase_Reg_Registers As Office.CommandBarButton
    ''' <summary>
    ''' Handles clauses naming these fields compile only because they are declared WithEvents; a
    ''' plain field would need AddHandler instead.
    ''' </summary>
    Public WithEvents Reports_Purchase_Reg_Voucher As Office.CommandBarButton
    Public WithEvents Reports_Purchase_Reg_Ledgers As Office.CommandBarButton
    Public WithEvents Reports_Purchase_reg_Extract As Office.CommandBarButton
    Public WithEvents Reports_Purchase_Reg_Columnar As Office.CommandBarButton
    Public WithEvents Reports_PurchaseReg_AllOrders As Office.CommandBarButton
    ' PURCHASE REGISTER ENDS 

    ' OTHER REGISTERS STARTS
    Public WithEvents Reports_OtherRegisters_Contra As Office.CommandBarButton
    ''' <summary>
    ''' A single handler method may list several of these fields in its Handles clause and tell them
    ''' apart by the Ctrl argument it receives.
    ''' </summary>
    Public WithEvents Reports_OtherRegisters_CreditNote As Office.CommandBarButton
    Public WithEvents Reports_OtherRegisters_DebitNote As Office.CommandBarButton
    Public WithEvents Reports_OtherRegisters_Journal As Office.CommandBarButton
    Public WithEvents Reports_OtherRegisters_Payment As Office.CommandBarButton
    Public WithEvents Reports_OtherRegisters_Receipt As Office.CommandBarButton
    ' OTHER REGISTERS ENDS


    ' JOURNAL REGISTER STARTS
    Public WithEvents Reports_Journal_Reg_Vouchers As Office.CommandBarButton
    ''' <summary>
    ''' The Public WithEvents rules stated above for the other button groups hold for these fields
    ''' too.
    ''' </summary>
    Public WithEvents Reports_Journal_Reg_Extract As Office.CommandBarButton
    Public WithEvents Reports_Journal_Reg_Columnar As Office.CommandBarButton
    ' JOURNAL REGISTER ENDS

    Public WithEvents Reports_Journal_ForCrossTab As Office.CommandBarButton
    ''' <summary>
    ''' Declared after the Journal register group but outside its START and ENDS comments.
    ''' </summary>
    Public WithEvents Reports_Journal_ForSparkLine As Office.CommandBarButton
    Public WithEvents Reports_Ratios As Office.CommandBarButton

    'Reports Tab Ends End

    'Analyse Tab Starts
    Public WithEvents Analyse_Audit_Ledger_Scrytiny As Office.CommandBarButton
    ''' <summary>
    ''' The _2 suffix makes this a separate field and button from the one above; the two share no
    ''' handlers unless a Handles clause lists both.
    ''' </summary>
    Public WithEvents Analyse_Audit_Ledger_Scrytiny_2 As Office.CommandBarButton
    Public WithEvents Analyse_Audit_Summaries As Office.CommandBarButton
    Public WithEvents Analyse_Audit_Compliances As Office.CommandBarButton
    Public WithEvents Analyse_Audit_Exceptions As Office.CommandBarButton
    Public WithEvents Analyse_Audit_ContraBal As Office.CommandBarButton
    Public WithEvents Analyse_Audit_CashTrans As Office.CommandBarButton
    Public WithEvents Analyse_Audit_MISDetails As Office.CommandBarButton
    Public WithEvents Analyse_Audit_DailyBreakup As Office.CommandBarButton

    ' ANALYSIS  of STATISTICS STARTS
    Public WithEvents Analyse_Statistics_All As Office.CommandBarButton
    ''' <summary>
    ''' Each declaration creates no control; it only reserves a slot that raises events once filled.
    ''' </summary>
    Public WithEvents Analyse_Statistics_User As Office.CommandBarButton
    Public WithEvents Analyse_Statistics_RelativeSizeFactor As Office.CommandBarButton
    Public WithEvents Analyse_Statistics_Repeated_Transactions As Office.CommandBarButton
    ' ANALYSIS  of STATISTICS ENDS

    ' VALIDATION STARTS
    Public WithEvents Analyse_Validate_Patterns As Office.CommandBarButton
    ''' <summary>
    ''' An exception thrown inside a COM Click handler does not stop the host, but the handler's
    ''' remaining steps are skipped.
    ''' </summary>
    Public WithEvents Analyse_Validate_GSTIN As Office.CommandBarButton
    Public WithEvents Analyse_Validate_FilterAndExtract As Office.CommandBarButton
    Public WithEvents Analyse_Validate_IdentifyMasters2Trim As Office.CommandBarButton
    ' VALIDATION ENDS

    Public WithEvents By_Process_Profile As Office.CommandBarButton
    ''' <summary>
    ''' These fields sit under the Analyse heading, but their Analyse Tab Ends marker comes only
    ''' after the last of them.
    ''' </summary>
    Public WithEvents By_Process_Accounting As Office.CommandBarButton
    Public WithEvents By_Process_Inventory As Office.CommandBarButton
    Public WithEvents By_Process_CostCentre As Office.CommandBarButton
    Public WithEvents By_Process_Payroll As Office.CommandBarButton
    Public WithEvents By_Process_Compliances As Office.CommandBarButton
    Public WithEvents By_Process_GST As Office.CommandBarButton
    Public WithEvents By_Process_Reports As Office.CommandBarButton
    Public WithEvents By_Process_Analyse As Office.CommandBarButton
    Public WithEvents By_Function_Masters As Office.CommandBarButton
    Public WithEvents By_Function_Transactions As Office.CommandBarButton
    Public WithEvents By_Function_Reportss As Office.CommandBarButton

    'Analyse Tab Ends

    ' QuickHormonise
    Public WithEvents QuickHormonise As Office.CommandBarButton

    ''' <summary>
    ''' Declared on its own, apart from the commented groups, with the same WithEvents behaviour as
    ''' the rest.
    ''' </summary>
    Public WithEvents TCAAT_SearchRun_Btn As Office.CommandBarButton

    ' T_CAAT Config Tab ----------------------------------------------------------------------------
    Public WithEvents TCP_OpenTally As Office.CommandBarButton
    ''' <summary>
    ''' Several of these fields are named like ones declared earlier, but each is a separate
    ''' variable, so a click on one runs only the handlers bound to that field.
    ''' </summary>
    Public WithEvents TCP_CompanyInfo As Office.CommandBarButton
    Public WithEvents TCP_GeneralInfo As Office.CommandBarButton
    Public WithEvents TCP_MasterInfo As Office.CommandBarButton
    Public WithEvents TCP_DBTrans As Office.CommandBarButton
    Public WithEvents TCP_BillWise As Office.CommandBarButton
    Public WithEvents TCP_CashTrans As Office.CommandBarButton
    Public WithEvents TCP_BankTrans As Office.CommandBarButton
    Public WithEvents TCP_CashBankTrans As Office.CommandBarButton
    Public WithEvents TCP_LedgerWise As Office.CommandBarButton
    Public WithEvents TCP_LedWithGrp As Office.CommandBarButton
    Public WithEvents TCP_PeriodWise As Office.CommandBarButton
    Public WithEvents TCP_ForMultipleCompanise As Office.CommandBarButton
    Public WithEvents TCP_InvTrans As Office.CommandBarButton
    Public WithEvents TCP_StkSummary As Office.CommandBarButton
    Public WithEvents TCP_ItemConfig As Office.CommandBarButton
    Public WithEvents TCP_InvBalance As Office.CommandBarButton
    Public WithEvents TCP_CategoryAnalysis As Office.CommandBarButton
    Public WithEvents TCP_GrpSummary As Office.CommandBarButton
    Public WithEvents TCP_StkItemList As Office.CommandBarButton
    Public WithEvents TCP_Godowns As Office.CommandBarButton
    Public WithEvents TCP_CCTrans As Office.CommandBarButton
    Public WithEvents TCP_BU_CC As Office.CommandBarButton
    Public WithEvents TCP_BU_LedCost As Office.CommandBarButton
    Public WithEvents TCP_BU_CatSummary As Office.CommandBarButton
    Public WithEvents TCP_Category As Office.CommandBarButton
    Public WithEvents TCP_Sales_Registers As Office.CommandBarButton
    Public WithEvents TCP_Sales_Ledgers As Office.CommandBarButton
    Public WithEvents TCP_Sales_AllOrders As Office.CommandBarButton
    Public WithEvents TCP_Sales_Vouchers As Office.CommandBarButton
    Public WithEvents TCP_Sales_Extract As Office.CommandBarButton
    Public WithEvents TCP_Sales_Columnar As Office.CommandBarButton
    Public WithEvents TCP_Purchase_Registers As Office.CommandBarButton
    Public WithEvents TCP_Purchase_Ledgers As Office.CommandBarButton
    Public WithEvents TCP_Purchase_AllOrders As Office.CommandBarButton
    Public WithEvents TCP_Purchase_Vouchers As Office.CommandBarButton
    Public WithEvents TCP_Purchase_Extract As Office.CommandBarButton
    Public WithEvents TCP_Purchase_Columnar As Office.CommandBarButton
    Public WithEvents TCP_Other_Contra As Office.CommandBarButton
    Public WithEvents TCP_Other_CreditNote As Office.CommandBarButton
    Public WithEvents TCP_Other_DebitNote As Office.CommandBarButton
    Public WithEvents TCP_Other_Journal As Office.CommandBarButton
    Public WithEvents TCP_Other_Payment As Office.CommandBarButton
    Public WithEvents TCP_Other_Receipt As Office.CommandBarButton
    Public WithEvents TCP_Journal_Vouchers As Office.CommandBarButton
    Public WithEvents TCP_Journal_Extract As Office.CommandBarButton
    Public WithEvents TCP_Journal_Columnar As Office.CommandBarButton
    Public WithEvents TCP_LedgerScritiny As Office.CommandBarButton
    Public WithEvents TCP_Exceptions As Office.CommandBarButton
    Public WithEvents TCP_Ratios As Office.CommandBarButton
    Public WithEvents TCP_Sts_All As Office.CommandBarButton
    Public WithEvents TCP_Sts_User As Office.CommandBarButton
    Public WithEvents TCP_Sts_RSF As Office.CommandBarButton
    Public WithEvents TCP_Sts_RepeatTrans As Office.CommandBarButton
    Public WithEvents TCP_ValidatePatterm As Office.CommandBarButton
    ' T_CAAT Config Tab Ends----------------------------------------------------------------------------
    ' AUTO_TCAAT TAB STARST
    Public WithEvents AUTO_TCP_OpenTally As Office.CommandBarButton
    ''' <summary>
    ''' Each field is Nothing until assigned, so none of its handlers run before the button is
    ''' created and stored.
    ''' </summary>
    Public WithEvents AUTO_TCP_CompanyInfo As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Configuarion As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Profile As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Accounting As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Inventory As Office.CommandBarButton
    Public WithEvents AUTO_TCP_CostCentres As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Registers As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Analyse As Office.CommandBarButton
    Public WithEvents AUTO_TCP_Functions As Office.CommandBarButton
    ' AUTO_TCAAT TAB END

    Private Client As WebClient

    ''' <summary>
    ''' Friend makes this visible throughout the assembly but not outside it.
    ''' </summary>
    Friend WithEvents CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection
    ''' <summary>
    ''' WithEvents here allows Handles clauses on the collection's own events.
    ''' </summary>
    Friend WithEvents VstoSmartTags As Microsoft.Office.Tools.SmartTagCollection
    ''' <summary>
    ''' The GeneratedCode attribute applies only to the declaration right below it. That field holds
    ''' the Excel host's Application object, so Handles clauses can bind to its events, such as
    ''' WorkbookOpen or SheetBeforeRightClick.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0")>
    Friend WithEvents Application As Microsoft.Office.Interop.Excel.Application


#Region "Tally Connector"


#Region "FileOperations"

#End Region

#End Region

End Class
