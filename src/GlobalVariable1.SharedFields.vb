' Holds the application's process-wide state as a large set of Public Shared fields: text values
' and text flags, Booleans, Integer counters, ArrayLists, typed string lists, DataTables,
' DataSets, grid display options and connection strings, plus a few Private Shared members that
' only code inside GlobalVariable1's partial parts can reach. Apart from the initialisers, no code
' runs here; values pass between routines when one assigns a field and a later one reads it, so
' the order of those writes and reads is the whole contract. All initialisers run once, in
' declaration order, when the type is first used, so each list, table and dataset instance is
' created then and reused for the life of the process unless a caller assigns a new one. The class
' declares no locks, so every field is a single copy that any caller on any thread reads and
' overwrites. The SqlClient import serves the private SqlConnection and SqlCommand declared near
' the end.
Imports System.Data.SqlClient
Partial Public Class GlobalVariable1
    'LLM Global Variable
    Public Shared OpenAIAPIKey As String = ""
    Public Shared OpenAIAPIAuthKey As String = ""
    ''' <summary>
    ''' Every String field declared = Nothing starts as a null reference. Calling a String instance
    ''' member such as Trim or Length on it before any writer runs throws NullReferenceException,
    ''' while VB's Len returns 0 for it and the = operator treats it as zero-length text. An Is
    ''' Nothing test and an = test can give different answers on such a field, so pick the test to
    ''' match the starting value the field was given.
    ''' </summary>
    Public Shared BSPnLStatus As String = Nothing
    Public Shared AIInTallyReportStatus As String = Nothing
    Public Shared AIXMLStatus As String = Nothing
    Public Shared AIXMLRequest As String = Nothing
    Public Shared AISQLQuery As String = Nothing
    Public Shared AI_PreviewResponse As String = Nothing
    'end

    Public Shared Ary_DuplicateColumnAvailable_Bank As New ArrayList
    Public Shared Ary_ListOfDuplicateColumns_Bank As New ArrayList
    Public Shared Ary_ListOfDuplicateColumnsNo_Bank As New ArrayList
    Public Shared Duplicate_ColumnAvailable_Bank As String = ""

    Public Shared Ary_DuplicateColumnAvailable_Rct As New ArrayList
    Public Shared Ary_ListOfDuplicateColumns_Rct As New ArrayList
    Public Shared Ary_ListOfDuplicateColumnsNo_Rct As New ArrayList
    Public Shared Duplicate_ColumnAvailable_Rct As String = ""

    Public Shared Ary_DuplicateColumnAvailable_Salaries As New ArrayList
    Public Shared Ary_ListOfDuplicateColumns_Salaries As New ArrayList
    Public Shared Ary_ListOfDuplicateColumnsNo_Salaries As New ArrayList
    Public Shared Duplicate_ColumnAvailable_Salaries As String = ""
    Public Shared StatusOfSalesPurchases As String = Nothing

    ''' <summary>
    ''' Flags like these are text, not Boolean: this one starts as "No" and the next as "False".
    ''' Tests on them are string comparisons, so a check must use the exact word the writers store.
    ''' A Boolean False assigned to one of them becomes the text "False" through conversion, never
    ''' "No", so mixing the two styles on one field makes checks miss.
    ''' </summary>
    Public Shared CashAndBankWithValueDate As String = "No"
    Public Shared RctPymtFunctionSelectedStatus As String = "False"


    ''' <summary>
    ''' Ten numbered ColLedger/HeadrLedger pairs follow as separate fields, not an array, so a loop
    ''' counter cannot index them. Code that visits all ten has to name each field, and changing the
    ''' count means declaring or removing whole pairs here.
    ''' </summary>
    Public Shared ColLedger1 As String = Nothing
    Public Shared HeadrLedger1 As String = Nothing
    Public Shared ColLedger2 As String = Nothing
    Public Shared HeadrLedger2 As String = Nothing
    Public Shared ColLedger3 As String = Nothing
    Public Shared HeadrLedger3 As String = Nothing
    Public Shared ColLedger4 As String = Nothing
    Public Shared HeadrLedger4 As String = Nothing
    Public Shared ColLedger5 As String = Nothing
    Public Shared HeadrLedger5 As String = Nothing
    Public Shared ColLedger6 As String = Nothing
    Public Shared HeadrLedger6 As String = Nothing
    Public Shared ColLedger7 As String = Nothing
    Public Shared HeadrLedger7 As String = Nothing
    Public Shared ColLedger8 As String = Nothing
    Public Shared HeadrLedger8 As String = Nothing
    Public Shared ColLedger9 As String = Nothing
    Public Shared HeadrLedger9 As String = Nothing
    Public Shared ColLedger10 As String = Nothing
    Public Shared HeadrLedger10 As String = Nothing

    ''' <summary>
    ''' These four lists are independent objects, and nothing here keeps their lengths equal. Any
    ''' code that matches entries across them by position has to add, remove and clear all four
    ''' together, or the positions drift apart.
    ''' </summary>
    Public Shared Ary_ServiceJrnl_DebitLedgerName As New ArrayList
    Public Shared Ary_ServiceJrnl_CreditLedgerName As New ArrayList
    Public Shared Ary_ServiceJrnl_DebitAmount As New ArrayList
    Public Shared Ary_ServiceJrnl_CreditAmount As New ArrayList

    Public Shared selflds As String = Nothing
    Public Shared TallyPath As String = Nothing

    Public Shared SerJv_dr1 As New ArrayList
    Public Shared SerJv_Dr2 As New ArrayList
    Public Shared SerJv_Cr1 As New ArrayList
    Public Shared SerJv_Cr2 As New ArrayList
    ''' <summary>
    ''' CStr(False) yields the text "False", so this field is a String holding that word. A test
    ''' such as If btnAddDr Then depends on VB converting the text back to Boolean. That works for
    ''' "True" and "False" in any letter case and for numeric text, and throws InvalidCastException
    ''' for words such as "No".
    ''' </summary>
    Public Shared btnAddDr As String = CStr(False)
    Public Shared btnAddCr As String = CStr(False)

    Public Shared Ary_DuplicateColumnAvailable_JVs As New ArrayList
    Public Shared Ary_ListOfDuplicateColumns_JVs As New ArrayList
    Public Shared Ary_ListOfDuplicateColumnsNo_JVs As New ArrayList
    Public Shared Duplicate_ColumnAvailable_JVs As String = ""
    Public Shared Tcs_Cess As String = Nothing
    Public Shared Tcs_RoundOff As String = Nothing


    Public Shared Ary_DuplicateColumnAvailable_Purc As New ArrayList
    Public Shared Ary_ListOfDuplicateColumns_Purc As New ArrayList
    Public Shared Ary_ListOfDuplicateColumnsNo_Purc As New ArrayList
    Public Shared Duplicate_ColumnAvailable_Purc As String = ""


    Public Shared GSTRegistrationType As Boolean = False
    Public Shared lastViewedIndex As Integer = 0
    ''' <summary>
    ''' savedData is one DataTable with no columns, created at type load. A DataTable can belong to
    ''' only one DataSet at a time, so adding this shared instance to a second DataSet while it
    ''' still sits in another throws ArgumentException.
    ''' </summary>
    Public Shared savedData As New DataTable

    Public Shared rbSales As String = Nothing
    Public Shared rbSalereturn As String = Nothing
    Public Shared SalesPurchase As String = Nothing
    Public Shared SalesReturn As String = Nothing
    Public Shared RoundOff_Decimal As String = Nothing


    ''' <summary>
    ''' Nine independent SlPur_Mul_ strings, all starting as Nothing. No collection groups them, so
    ''' resetting the set means assigning each field in turn.
    ''' </summary>
    Public Shared SlPur_Mul_Date As String = Nothing
    Public Shared SlPur_Mul_VchNo As String = Nothing
    Public Shared SlPur_Mul_VchType As String = Nothing
    Public Shared SlPur_Mul_Lednme As String = Nothing
    Public Shared SlPur_Mul_SalesCol As String = Nothing
    Public Shared SlPur_Mul_IGST As String = Nothing
    Public Shared SlPur_Mul_CGST As String = Nothing
    Public Shared SlPur_Mul_SGST As String = Nothing
    Public Shared SlPur_Mul_Cess As String = Nothing


    Public Shared Ary_RoundOff4ServiceJVs As New ArrayList

    Public Shared ConnectTally_Status As String = "No"

    Public Shared closeform As Boolean = False
    Public Shared CheckReturnvalue As String = Nothing
    ''' <summary>
    ''' Ten numbered groups of four strings follow, pairing a name and an amount with two type
    ''' strings. Amounts are held as text, so arithmetic on them needs a conversion such as CDec.
    ''' CDec uses the current culture's decimal separator and throws InvalidCastException for text
    ''' that is not a number.
    ''' </summary>
    Public Shared ledgerName1 As String = Nothing
    Public Shared LedgerAmount1 As String = Nothing
    Public Shared ledgerAmountType1 As String = Nothing
    Public Shared LedgerNameType1 As String = Nothing

    Public Shared ledgerName2 As String = Nothing
    Public Shared LedgerAmount2 As String = Nothing
    Public Shared ledgerAmountType2 As String = Nothing
    Public Shared LedgerNameType2 As String = Nothing

    Public Shared ledgerName3 As String = Nothing
    Public Shared LedgerAmount3 As String = Nothing
    Public Shared ledgerAmountType3 As String = Nothing
    Public Shared LedgerNameType3 As String = Nothing

    Public Shared ledgerName4 As String = Nothing
    Public Shared LedgerAmount4 As String = Nothing
    Public Shared ledgerAmountType4 As String = Nothing
    Public Shared LedgerNameType4 As String = Nothing

    Public Shared ledgerName5 As String = Nothing
    Public Shared LedgerAmount5 As String = Nothing
    Public Shared ledgerAmountType5 As String = Nothing
    Public Shared LedgerNameType5 As String = Nothing

    Public Shared ledgerName6 As String = Nothing
    Public Shared LedgerAmount6 As String = Nothing
    Public Shared ledgerAmountType6 As String = Nothing
    Public Shared LedgerNameType6 As String = Nothing

    Public Shared ledgerName7 As String = Nothing
    Public Shared LedgerAmount7 As String = Nothing
    Public Shared ledgerAmountType7 As String = Nothing
    Public Shared LedgerNameType7 As String = Nothing

    Public Shared ledgerName8 As String = Nothing
    Public Shared LedgerAmount8 As String = Nothing
    Public Shared ledgerAmountType8 As String = Nothing
    Public Shared LedgerNameType8 As String = Nothing

    Public Shared ledgerName9 As String = Nothing
    Public Shared LedgerAmount9 As String = Nothing
    Public Shared ledgerAmountType9 As String = Nothing
    Public Shared LedgerNameType9 As String = Nothing

    Public Shared ledgerName10 As String = Nothing
    Public Shared LedgerAmount10 As String = Nothing
    Public Shared ledgerAmountType10 As String = Nothing
    Public Shared LedgerNameType10 As String = Nothing

    ''' <summary>
    ''' Unlike the ArrayList fields, List(Of String) returns typed String items, so no conversion is
    ''' needed on reading. It keeps insertion order and accepts duplicates, so a caller that wants
    ''' each item once must check Contains before adding.
    ''' </summary>
    Public Shared ListOfSelectedItems As New List(Of String)
    Public Shared MultipleType As String = Nothing


    Public Shared worksheetcount As Integer = 0


    Public Shared Ary_DuplicateColumnAvailable As New ArrayList
    Public Shared Ary_ListOfDuplicateColumns As New ArrayList
    Public Shared Ary_ListOfDuplicateColumnsNo As New ArrayList
    Public Shared Duplicate_ColumnAvailable As String = ""

    Public Shared finalsheetname As String = Nothing
    Public Shared bankstatementformat As Boolean = False
    Public Shared IsOptionalValue As Boolean = False
    Public Shared openfilenametoactivate As String = Nothing
    ''' <summary>
    ''' The neighbouring flags mix representations. e2TPro_Click is the text "No" while
    ''' e2TallySoftPro_Status is a real Boolean, so each field must be written and tested in its own
    ''' form.
    ''' </summary>
    Public Shared e2TPro_Click As String = "No"
    Public Shared e2TallySoftPro_Status As Boolean = False

    Public Shared TypeOfTemplates As String = Nothing

    Public Shared ValidateOrImport As String = Nothing
    Public Shared SystemDateFormat As String = Nothing
    Public Shared File_ReadOnlyStatus As String = "No"

    Public Shared ActLogWorkbookName As String = Nothing
    Public Shared ActLogWorkSheetName As String = Nothing
    Public Shared ActLogFilePath As String = Nothing

    Public Shared CreatedLedgerNameBank As String = Nothing
    Public Shared Activesheetselected As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Boolean gives False, so this starts exactly as if it were initialised
    ''' to False and has no separate unset state.
    ''' </summary>
    Public Shared ActivesheetcontainingVouchers As Boolean = Nothing
    Public Shared Validate_ShtName As String = Nothing
    Public Shared Validate_VchType As String = Nothing
    Public Shared Inv_Validate_VchType As String = Nothing

    Public Shared TransposeRows2Columns_BaseColumn As String = Nothing
    Public Shared TransposeRows2Columns_AryNumericColumnToTranspose As New ArrayList
    Public Shared TransposeRows2Columns_BaseCol4NumericColumns As String = Nothing
    ''' <summary>
    ''' VB identifiers are case-insensitive, so Arraylist here is the same
    ''' System.Collections.ArrayList type used everywhere else in the class.
    ''' </summary>
    Public Shared TransposeRows2Columns_Ary_CriteriaToTranspose As New Arraylist
    Public Shared TransposeRows2Columns_GroupBy As String = Nothing

    Public Shared RegisterShtName As String = Nothing
    Public Shared RegisterNameAsPerSelection As String = Nothing
    Public Shared SelectedFilterCellAddr As String = Nothing
    Public Shared Ary_SelectedMonthNames As New ArrayList
    Public Shared Ary_Vch_MonthList As New ArrayList
    Public Shared Vch_ConsolidateStatus As String = Nothing
    Public Shared Vch_AppendFilesStatus As String = Nothing
    Public Shared Vch_WrkbkSaveLocationStatus As String = Nothing
    Public Shared Vch_WrkbkSaveLocation As String = Nothing
    Public Shared Vch_WrkbkName As String = Nothing
    Public Shared Ary_SelectedMonthList As New ArrayList
    Public Shared DB_MonthWiseWBName As String = Nothing

    Public Shared XML2Excel_SummaryShtName As String = Nothing
    Public Shared AllGSTTransaction_DutiesAndTaxes As String = Nothing
    Public Shared AllGSTTransaction_SepWorkSheetStatus As String = Nothing
    Public Shared TCAAT_AuditSummaries_SalesRegLedgers_SepWS_Status As String = Nothing
    Public Shared TCAAT_AuditSummaries_Ary_SalesRegLedgers_SelLedgers As New ArrayList
    Public Shared TCAAT_AuditSummaries_PurcRegLedgers_SepWS_Status As String = Nothing
    Public Shared TCAAT_AuditSummaries_Ary_PurcRegLedgers_SelLedgers As New ArrayList
    Public Shared TCAAT_AuditSummariesSalesReg_Ledgers As String = Nothing
    Public Shared TCAAT_AuditSummariesPurcReg_Ledgers As String = Nothing
    Public Shared TCAAT_SalesRegisterLedgers As String = Nothing
    Public Shared TCAAT_PurchaseRegisterLedgers As String = Nothing

    Public Shared TallyNtOpen As String = Nothing
    Public Shared DB_OnlyOneParent As String = Nothing

    ''' <summary>
    ''' Despite their names, RT_CountValidationNo and RT_VarianceValidationNo are Strings. Comparing
    ''' them without converting to a number gives text ordering, where "10" &lt; "9" is True because
    ''' the first characters are compared first.
    ''' </summary>
    Public Shared RT_CountValidationStatus As String = Nothing
    Public Shared RT_CountValidationNo As String = Nothing
    Public Shared RT_VarianceValidationStatus As String = Nothing
    Public Shared RT_VarianceValidationNo As String = Nothing
    Public Shared RT_SelectedOptionsList As New ArrayList
    Public Shared RT_Sparkline2Display As String = Nothing

    Public Shared GSTCAAT_GSTPExcelStatus As String = Nothing
    Public Shared GSTCAAT_GSTPExcel_Path As String = Nothing

    Public Shared Ary_ListOfCC As New ArrayList
    Public Shared CombineSheet_IncludeColumnStatus As String = "False"
    Public Shared CombineSheet_ColName As String = Nothing

    Public Shared Identify_DuplicatesColumnName As New ArrayList
    Public Shared Identify_BlankStatus As String = Nothing

    ''' <summary>
    ''' Chk_MultipleInstanceStatus starts as "True", the next three as "No" and Auto_TCPro_Status as
    ''' "False". Each flag has its own vocabulary, so a check written for "False" never matches a
    ''' field that uses "No".
    ''' </summary>
    Public Shared Chk_MultipleInstanceStatus As String = "True"
    Public Shared Multiple_InstanceStatus As String = "No"
    Public Shared ExcelReplacedStatus As String = "No"
    Public Shared File_StoredInOneDrive As String = "No"
    Public Shared Auto_TCPro_Status As String = "False"
    Public Shared Ary_ComputeAndCompare As New ArrayList

    ''' <summary>
    ''' These two names differ only by the letter s, but they are separate variables. Setting one
    ''' leaves the other unchanged, so a caller that spells the name differently from the writer
    ''' reads a different value.
    ''' </summary>
    Public Shared QuadrantsAnalysis_Status As String = ""
    Public Shared QuadrantAnalysis_Status As String = ""
    Public Shared TCAAT_DayBook_ColumnarList As New ArrayList
    Public Shared TCAAT_PayRoll_Trans_DBLogic As String = "False"

    Public Shared TCAAT_TL4BaseColumn As String = Nothing
    Public Shared TCAAT_TL4BaseColumnOrder As String = Nothing
    Public Shared TCAAT_TL4Column As String = Nothing
    Public Shared TCAAT_TL4ColumnOrder As String = Nothing
    Public Shared TCAAT_TL4SelectConditions As String = Nothing
    Public Shared TCAAT_TL4DrCrSameSheet As String = Nothing
    Public Shared TCAAT_TL4Combine2InSingle As String = Nothing
    Public Shared TCAAT_TrendlineOptionStatus As String = Nothing

    Public Shared AppendFiles_IgnoreNoOfRows As Integer = 0
    Public Shared AppendFiles_NewLogicStatus As String = Nothing
    Public Shared AppendFiles_MatchedShtName As New ArrayList
    Public Shared AppendFiles_MatchedColumnName As New ArrayList

    Public Shared AppendFile_ShtNames As New ArrayList
    Public Shared AppendFileStatus As String = "False"
    Public Shared TC_CurrentActCompanyName As String = Nothing
    Public Shared Close_LoadingBox As String = ""
    Public Shared EC_ColumnStatisticsTab As String = Nothing
    Public Shared eCAATFamily_FuncName As String = Nothing

    ''' <summary>
    ''' Calling Clear on a shared DataTable removes its rows but keeps its columns. A later caller
    ''' that needs a different schema must also clear Columns or assign a new table.
    ''' </summary>
    Public Shared TopLast_Datatable As New DataTable
    Public Shared SamplingLoadFields As New ArrayList

    Public Shared RemoveSpecifiedChar_ExistingNewCol As String = Nothing
    Public Shared RemoveSpecifiedChar_NextLastCol As String = Nothing
    Public Shared Ary_Exception_NegativeStock As New ArrayList
    Public Shared Ary_Exception_NegativeLedger As New ArrayList

    Public Shared InventoryTrans_Category_List As New ArrayList
    Public Shared InventoryTrans_Parent_List As New ArrayList
    Public Shared InventoryTrans_Group_List As New ArrayList

    Public Shared TrimAndClean_WorkbookNames As New ArrayList
    Public Shared TrimAndClean_WorksheetNames As New ArrayList
    Public Shared TrimAndClean_Filepath As String = Nothing
    Public Shared ByFiles_CloseFormStatus As String = Nothing
    Public Shared ECP_eLambda_Status As String = Nothing
    Public Shared IdentifyDupShtName As String = Nothing

    ''' <summary>
    ''' The two SavedTemplate status flags start as the text "False", while the path, table,
    ''' function and result fields after them start as Nothing, so each group needs its own kind of
    ''' unset check.
    ''' </summary>
    Public Shared SavedTemplate_ModifiedStatus As String = "False"
    Public Shared SavedTemplate_UpdateStatus As String = "False"
    Public Shared SavedTemplate_UpdateFilePath As String = Nothing
    Public Shared SavedTemplate_UpdateTblName As String = Nothing
    Public Shared SavedTemplate_UpdateFuncName As String = Nothing
    Public Shared SavedTemplate_UpdateResults As String = Nothing
    Public Shared Ary_SavedTemplateFuncName As New Arraylist
    Public Shared Modify_SavedTemplateName As String = Nothing
    Public Shared Modify_SavedTemplateFunctionName As String = Nothing
    Public Shared Modify_SaveTemplate_FuncName As String = Nothing
    Public Shared eLambda_Status As String = Nothing
    Public Shared eLambda_WorkbookNames As New ArrayList
    Public Shared eLambda_WorksheetNames As New ArrayList
    Public Shared eLambda_Filepath As String = Nothing
    Public Shared eLambda_ActShtName As String = Nothing

    Public Shared Stratify_CountStatus As String = Nothing
    Public Shared Stratify_PercentageStatus As String = Nothing

    Public Shared SampleFunction_ShtName As String = Nothing

    Public Shared ConsolidateAppendStr As String = Nothing
    Public Shared ConsolidateAppendNum As New ArrayList
    Public Shared EmailIds_SheetName As String = Nothing
    Public Shared StartingYear As String = Nothing
    Public Shared EndingYear As String = Nothing
    Public Shared Monthly_ShtName As String = Nothing

    ''' <summary>
    ''' Of the twenty-one numbered DB_Trendline fields, 9, 14 and 19 are ArrayLists and the rest are
    ''' Strings. Code that treats them uniformly by number has to allow for the difference in type.
    ''' </summary>
    Public Shared DB_Trendline1 As String = Nothing
    Public Shared DB_Trendline2 As String = Nothing
    Public Shared DB_Trendline3 As String = Nothing
    Public Shared DB_Trendline4 As String = Nothing
    Public Shared DB_Trendline5 As String = Nothing
    Public Shared DB_Trendline6 As String = Nothing
    Public Shared DB_Trendline7 As String = Nothing
    Public Shared DB_Trendline8 As String = Nothing
    Public Shared DB_Trendline9 As New ArrayList
    Public Shared DB_Trendline10 As String = Nothing
    Public Shared DB_Trendline11 As String = Nothing
    Public Shared DB_Trendline12 As String = Nothing
    Public Shared DB_Trendline13 As String = Nothing
    Public Shared DB_Trendline14 As New ArrayList
    Public Shared DB_Trendline15 As String = Nothing
    Public Shared DB_Trendline16 As String = Nothing
    Public Shared DB_Trendline17 As String = Nothing
    Public Shared DB_Trendline18 As String = Nothing
    Public Shared DB_Trendline19 As New ArrayList
    Public Shared DB_Trendline20 As String = Nothing
    Public Shared DB_Trendline21 As String = Nothing
    Public Shared DB_Trendline_ParentStatus As String = Nothing
    Public Shared DB_Trendline_PrimaryGroupStatus As String = Nothing
    Public Shared DB_TrendLineStatus As String = Nothing

    Public Shared WNB_SaveLocation As String = Nothing
    Public Shared WNB_OpenWBookStatus As Boolean = False

    ''' <summary>
    ''' These three ActivityLog fields are separate from the ActLog fields declared earlier, despite
    ''' the similar names. A value written to one set is not visible through the other.
    ''' </summary>
    Public Shared ActivityLogWrkBkName As String = Nothing
    Public Shared ActivityLogWrkShtName As String = Nothing
    Public Shared ActivityLogFilePath As String = Nothing

    Public Shared StratifySumOfTwoFlds As String = Nothing

    Public Shared SSD_DetailsStatus As String = Nothing
    Public Shared SSD_ExtractDataType As String = Nothing
    Public Shared TopLastDistinct As String = Nothing
    Public Shared OutlierType As String = Nothing
    Public Shared SSD_PrimaryShtName As String = Nothing
    Public Shared ClassifyOrGroupBy As String = Nothing
    Public Shared MultipleClassifyShtName As String = Nothing
    Public Shared SSD_CommonName As String = Nothing
    Public Shared SSD_DisplayFlds As String = Nothing
    Public Shared SSD_DrillDown As New ArrayList
    Public Shared SSD_ShtName As String = Nothing
    Public Shared HarmoniseSheetStatus As String = Nothing
    Public Shared GrowthFactorStatus As String = Nothing

    Public Shared SelectedCol_Rng As String = Nothing
    Public Shared SelectedShtRowCount As String = Nothing

    Public Shared Ary_SelectedFields As New ArrayList
    Public Shared Retain_Sp_Char As String = Nothing

    Public Shared GroupByStatus As String = Nothing
    Public Shared CompareNColumn_Status As String = Nothing
    Public Shared Classify_CountPercentage As String = Nothing
    Public Shared CompareNColumn_Sts As String = Nothing
    Public Shared CompareNColumn_SecSheetName As String = Nothing
    Public Shared CompareNColumn_ThdSheetName As String = Nothing

    ''' <summary>
    ''' The mail settings start as literal text, and Mail_Port is a String. Any call that needs a
    ''' numeric port must convert it first; for example, CInt on "25" gives 25, and text that is not
    ''' a number throws InvalidCastException.
    ''' </summary>
    Public Shared Mail_Ids As New ArrayList
    Public Shared Mail_EmailId As String = ""
    Public Shared Mail_Password As String = ""
    Public Shared Mail_ServerName As String = ""
    Public Shared Mail_Port As String = ""
    Public Shared Mail_CertificateStatus As String = ""

    Public Shared Mailing_SelectdeFileContent As New ArrayList
    Public Shared SelectedFileContent As String = Nothing
    Public Shared Mailing_Name As String = Nothing
    Public Shared Mailing_Subject As String = Nothing
    Public Shared Mailing_GenericAddressName As String = Nothing
    Public Shared Mailing_GenericMailBody1 As String = Nothing
    Public Shared Mailing_GenericMailBody2 As String = Nothing
    Public Shared Mailing_GenericMailBody3 As String = Nothing
    Public Shared Mailing_GenericMailBody4 As String = Nothing
    Public Shared Mailing_Signature As String = Nothing
    Public Shared Mailing_Attachment As New ArrayList
    ''' <summary>
    ''' The eight numbered To/CC slots and the eight Bcc slots are fixed fields. The
    ''' Mailing_CCMailIDs and Mailing_BccMailIDs lists below can hold any number of entries, so code
    ''' that reads only the numbered slots is limited to eight of each.
    ''' </summary>
    Public Shared Mailing_ToAddCC1 As String = Nothing
    Public Shared Mailing_ToAddCC2 As String = Nothing
    Public Shared Mailing_ToAddCC3 As String = Nothing
    Public Shared Mailing_ToAddCC4 As String = Nothing
    Public Shared Mailing_ToAddCC5 As String = Nothing
    Public Shared Mailing_ToAddCC6 As String = Nothing
    Public Shared Mailing_ToAddCC7 As String = Nothing
    Public Shared Mailing_ToAddCC8 As String = Nothing

    Public Shared Mailing_ToAddCC_Bcc1 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc2 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc3 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc4 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc5 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc6 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc7 As String = Nothing
    Public Shared Mailing_ToAddCC_Bcc8 As String = Nothing

    Public Shared Mailing_CCStatus As String = Nothing
    Public Shared Mailing_BccStatus As String = Nothing
    Public Shared Mailing_CCMailIDs As New ArrayList
    Public Shared Mailing_BccMailIDs As New ArrayList

    Public Shared SplitSheetByMultipleCol_WSName As New ArrayList
    Public Shared SplitSheetByMultipleCol_Flds As New ArrayList

    Public Shared AutoOpenWithSpecifiedSheet As String = Nothing
    Public Shared AutoOpen_SelectedPath As String = Nothing
    Public Shared Ary_AutoOpenSelectedSheet As New ArrayList

    Public Shared MonthlyReportDateFld As String = Nothing
    Public Shared MonthlyReportCharFld As String = Nothing
    Public Shared MonthlyReportNumFld As String = Nothing
    Public Shared MonthlyReportRowTotal As String = Nothing
    Public Shared MonthlyReportColumnTotal As String = Nothing
    Public Shared MonthlyReportPivotResult As String = Nothing
    Public Shared MonthlyReportResultOption As String = Nothing
    Public Shared MonthlyReportSumOfDays As String = Nothing

    Public Shared SelectFlds2Display As String = Nothing
    Public Shared SelectFlds2GroupBy As String = Nothing
    Public Shared SelectedFldsCount As New ArrayList

    Public Shared ExcelSheetLoc_NewWB As String = Nothing
    Public Shared ExcelSheetLoc_WBLocation As String = Nothing
    Public Shared ExcelSheetLoc_WBName As String = Nothing
    Public Shared ComputeCompareFld As String = Nothing
    Public Shared Sparkline_Status_BasedOnValue As String = Nothing
    Public Shared Sparkline_Status_BasedOnDifference As String = Nothing
    Public Shared Sparkline_Status_BasedOnBoth As String = Nothing

    Public Shared ListToFind_Holidays As String = Nothing
    Public Shared Manual_CondPriSheets As New ArrayList
    Public Shared Manual_CondSecSheets As New ArrayList
    Public Shared Manual_Condition As New ArrayList

    Public Shared QuickTip As String = Nothing
    Public Shared AUTOeCAATProStatus As String = Nothing
    Public Shared AUTOTCAATProStatus As String = Nothing
    Public Shared IdentifyFormat As String = Nothing

    Public Shared ByBound_Cond As String = Nothing
    Public Shared ByBound_NotLike As String = Nothing
    Public Shared sCAAT_Cond As String = Nothing

    ''' <summary>
    ''' The four Cond fields and the six Condition fields are separate variables despite their
    ''' similar names. A value stored under TCAAT_ColWise_Cond1 is not readable as
    ''' TCAAT_ColWise_Condition1.
    ''' </summary>
    Public Shared TCAAT_ColWise_MaxLength As String = Nothing
    Public Shared TCAAT_ColWise_Cond1 As String = Nothing
    Public Shared TCAAT_ColWise_Cond2 As String = Nothing
    Public Shared TCAAT_ColWise_Cond3 As String = Nothing
    Public Shared TCAAT_ColWise_Cond4 As String = Nothing
    Public Shared TCAAT_ColWise_Condition1 As String = Nothing
    Public Shared TCAAT_ColWise_Condition2 As String = Nothing
    Public Shared TCAAT_ColWise_Condition3 As String = Nothing
    Public Shared TCAAT_ColWise_Condition4 As String = Nothing
    Public Shared TCAAT_ColWise_Condition5 As String = Nothing
    Public Shared TCAAT_ColWise_Condition6 As String = Nothing

    Public Shared TCAAT_ColWise_PriFlds As String = Nothing
    Public Shared TCAAT_ColWise_SecFlds As String = Nothing

    Public Shared TCAAT_Narration As String = Nothing
    Public Shared TCAAT_PartyName As String = Nothing
    Public Shared TCAAT_Parent As String = Nothing
    Public Shared TCAAT_PriGrp As String = Nothing
    Public Shared TCAAT_TransType As String = Nothing
    ''' <summary>
    ''' TCAAT_DisplayFldList and its twenty numbered siblings are twenty-one distinct ArrayLists,
    ''' each created once at type load. Code that picks one by number has to map the number to the
    ''' field itself.
    ''' </summary>
    Public Shared TCAAT_DisplayFldList As New ArrayList
    Public Shared TCAAT_DisplayFldList1 As New ArrayList
    Public Shared TCAAT_DisplayFldList2 As New ArrayList
    Public Shared TCAAT_DisplayFldList3 As New ArrayList
    Public Shared TCAAT_DisplayFldList4 As New ArrayList
    Public Shared TCAAT_DisplayFldList5 As New ArrayList
    Public Shared TCAAT_DisplayFldList6 As New ArrayList
    Public Shared TCAAT_DisplayFldList7 As New ArrayList
    Public Shared TCAAT_DisplayFldList8 As New ArrayList
    Public Shared TCAAT_DisplayFldList9 As New ArrayList
    Public Shared TCAAT_DisplayFldList10 As New ArrayList
    Public Shared TCAAT_DisplayFldList11 As New ArrayList
    Public Shared TCAAT_DisplayFldList12 As New ArrayList
    Public Shared TCAAT_DisplayFldList13 As New ArrayList
    Public Shared TCAAT_DisplayFldList14 As New ArrayList
    Public Shared TCAAT_DisplayFldList15 As New ArrayList
    Public Shared TCAAT_DisplayFldList16 As New ArrayList
    Public Shared TCAAT_DisplayFldList17 As New ArrayList
    Public Shared TCAAT_DisplayFldList18 As New ArrayList
    Public Shared TCAAT_DisplayFldList19 As New ArrayList
    Public Shared TCAAT_DisplayFldList20 As New ArrayList
    Public Shared TCAAT_DisplayFlds As String = Nothing

    Public Shared List_To_Delete As String = Nothing
    Public Shared Cls_Fld_Displays As New ArrayList

    Public Shared Fld_Displays As New ArrayList

    Public Shared GrpFld As String = Nothing
    Public Shared DisplayGroupByFlds As String = Nothing
    Public Shared DisplayFlds As String = Nothing
    Public Shared DisplayGrpFlds As String = Nothing
    Public Shared FunName As String = Nothing
    Public Shared Display_Condition As String = Nothing

    Public Shared FirstFld As String = Nothing
    Public Shared SecondaryFld As String = Nothing   'field through which selection is made
    Public Shared GroupFld As String = Nothing
    Public Shared Result_Form As String = Nothing

    Public Shared WB_Status As String = Nothing
    Public Shared WB_Location As String = Nothing
    Public Shared WB_Name As String = Nothing

    Public Shared CountAndPercentage As String = Nothing
    Public Shared OnlyPercentage As String = Nothing
    Public Shared OnlyCount As String = Nothing
    Public Shared ClassifyDiff As String = Nothing
    Public Shared Classify_CompareCond As String = Nothing
    Public Shared InOutFlow_StatementStatus As String = Nothing

    Public Shared Lst_SummarisedFld As New ArrayList

    Public Shared InOut_Statement As String = Nothing
    Public Shared DB_SaveLocation As String = Nothing
    Public Shared DB_TabPages As String = Nothing

    Public Shared JSON_E_ITC As String = Nothing
    Public Shared JSON_E_IGST As String = Nothing
    Public Shared JSON_E_CGST As String = Nothing
    Public Shared JSON_E_SGST As String = Nothing
    Public Shared JSON_E_Cess As String = Nothing

    Public Shared GSTR2_SelectFld As String = Nothing
    Public Shared GSTR2_PriSelectFld As New ArrayList
    Public Shared GSTR2_SecSelectFld As New ArrayList

    Public Shared HarmoniseSheet_SubTotal As String = Nothing
    Public Shared HarmoniseSheet_SubTotalName As String = Nothing
    Public Shared HarmoniseSheet_ArrayColNo As New ArrayList
    Public Shared CompareTB_Cond As String = Nothing
    Public Shared CompareTB_Cond_Consolidate As String = Nothing

    Public Shared GSTR2_Ary_DBName As New ArrayList
    Public Shared GSTR2_ServerName As String = Nothing
    Public Shared GSTR2_UserName As String = Nothing
    Public Shared GSTR2_Password As String = Nothing
    Public Shared GSTR2_Matching_DbName As String = Nothing
    Public Shared GSTR2_Matching_SQL As String = Nothing
    Public Shared RemoveFldName As String = Nothing
    Public Shared DetailsOrSummary As String = Nothing      'by this variable in two publicvariable functions adv find details and adv find summary.
    Public Shared TypeofValidation As String = Nothing   ' TransactionBasis or Table
    Public Shared SinglsheetOrMultipleSheet As String = Nothing  ' Single or Multiple sheet based on the field selection on what basis we are going to do errorchecking
    Public Shared ValidateSelFld As String = Nothing
    Public Shared resultform As Boolean = False

    ''' <summary>
    ''' Split_ByColumn_No_WS is a plain Integer, and the eight CommonCol slots are separate Strings.
    ''' Nothing here ties the Integer to how many slots are filled, so the writers must keep the two
    ''' consistent.
    ''' </summary>
    Public Shared Split_ByColumn_No_WS As Integer = 0
    Public Shared Split_ByColumn_CommonCol1 As String = Nothing
    Public Shared Split_ByColumn_CommonCol2 As String = Nothing
    Public Shared Split_ByColumn_CommonCol3 As String = Nothing
    Public Shared Split_ByColumn_CommonCol4 As String = Nothing
    Public Shared Split_ByColumn_CommonCol5 As String = Nothing
    Public Shared Split_ByColumn_CommonCol6 As String = Nothing
    Public Shared Split_ByColumn_CommonCol7 As String = Nothing
    Public Shared Split_ByColumn_CommonCol8 As String = Nothing

    Public Shared Split_ByColumn_WorkShtName As New List(Of String)

    ''' <summary>
    ''' Declaring As List(Of String) = New List(Of String) is the same as the As New List(Of String)
    ''' form used elsewhere. Both create the list during type initialisation.
    ''' </summary>
    Public Shared multiColList As List(Of String) = New List(Of String)
    Public Shared TwoSelected As Boolean = False

    Public Shared DB_Ledgers_Status As String = Nothing
    Public Shared DB_PriGrp_Status As String = Nothing
    Public Shared DB_PriGrp_Name As String = Nothing
    Public Shared DB_PriGrp_List As New ArrayList
    Public Shared TCAAT_GSTR2_PriFile As String = Nothing
    Public Shared TCAAT_GSTR2_SecFile As String = Nothing
    Public Shared TCAAT_GSTR2_PriFileFld As New ArrayList
    Public Shared TCAAT_GSTR2_SecFileFld As New ArrayList
    Public Shared TCAAT_GSTR2_PriFld As String = Nothing
    Public Shared TCAAT_GSTR2_SecFld As String = Nothing
    Public Shared TCAAT_GSTR2_JSONDIR As String = Nothing

    Public Shared TCAAT_TrendlineStatus As String = "False"
    Public Shared TCAAT_Trendline_Cond As String = Nothing
    Public Shared TCAAT_Trendline_BaseCol As String = Nothing
    Public Shared TCAAT_Trendline_SecCol As String = Nothing
    Public Shared TCAAT_Trendline_GrpCol As String = Nothing
    Public Shared ResultsheetName As String = Nothing
    Public Shared TCAAT_DutiesTaxes As String = Nothing
    Public Shared BG_TrendLine_Status As String = Nothing
    Public Shared BG_TrendLine_ResultTabNAme As String = Nothing
    Public Shared temp_TrenLine_Insert_Template_Datatable As New DataTable

    Public Shared Ary_LOV_Cond As New ArrayList
    Public Shared Ary_LOV_Cond1 As New ArrayList
    Public Shared Ary_LOV_Count As New ArrayList
    Public Shared Ary_LOV_Sum As New ArrayList
    Public Shared Ary_LOV_Avg As New ArrayList
    Public Shared Ary_LOV_Min As New ArrayList
    Public Shared Ary_LOV_Max As New ArrayList
    ''' <summary>
    ''' This field starts with fixed text instead of Nothing. A check for Nothing alone will not
    ''' treat it as unset; it has to compare against that exact text.
    ''' </summary>
    Public Shared TL_ExtractValue As String = "KA_Empty"
    Public Shared TrendLine_ListOfValues As String = Nothing
    Public Shared TL_Variance As String = Nothing
    ''' <summary>
    ''' TL_Variance is text, while TrendLine_Variance is an Integer. Converting the text with CInt
    ''' rounds halves to the even neighbour: in a culture that uses "." as the decimal separator,
    ''' CInt("2.5") is 2 and CInt("3.5") is 4.
    ''' </summary>
    Public Shared TrendLine_Variance As Integer = 0
    Public Shared TrendLineStatus As Boolean = False
    Public Shared TrendLinefunctionType As String = ""
    Public Shared TrendChartNewsheet As Boolean = False
    Public Shared TrendChartPositionBelow As Boolean = False
    Public Shared Data_Cluster As String = Nothing
    Public Shared Data_Pattern As String = Nothing
    Public Shared TrendChartDisplayForm As Boolean = False
    ''' <summary>
    ''' Calling DataSet.Clear removes every row from all of its tables but keeps the tables, columns
    ''' and relations. To drop the tables themselves, a caller must clear Tables as well.
    ''' </summary>
    Public Shared DrillDataSet As New DataSet
    Public Shared GSTR2_Matching As String = Nothing    ' mygstr2matching for summary version and gstr2compare for details version
    Public Shared GSTR2_PrimaryFile As String = Nothing    ' gstr
    Public Shared GSTR2_SecondaryFile As String = Nothing   ' e
    Public Shared BG_JoinFiles As String = Nothing      ' = gstractsal to display all the records of gstr
    Public Shared PrimaryTable As String = Nothing    ' my
    Public Shared GSTR2_Details_Summary As String = Nothing
    Public Shared AryLinkAnalysis As New ArrayList
    Public Shared Sum_PrimaryFields As New List(Of String)
    Public Shared Sum_SecondaryFields As New List(Of String)
    Public Shared PrimaryFields As New List(Of String)
    Public Shared SecondaryFields As New List(Of String)
    Public Shared ThdFields As New List(Of String)
    Public Shared LA_Matched As String = Nothing
    Public Shared LA_TwoFiles_Flds As String = Nothing
    Public Shared LA_ThreeFiles_Flds As String = Nothing
    Public Shared LA_MoreThree_Flds As String = Nothing
    Public Shared DB_FileName As String = Nothing
    Public Shared DB_FirstFld As String = Nothing
    Public Shared DB_SecondFld As String = Nothing
    Public Shared DB_CostCentreFld As String = Nothing
    Public Shared DB_DisplayResults As String = Nothing
    Public Shared DB_DisplayOptions As String = Nothing
    Public Shared SelectedFieldsToDisplay As New List(Of String)
    Public Shared ExtractFlds As New ArrayList
    Public Shared AryPrimarySummaryFlds As New ArrayList
    Public Shared ArySecondarySummaryFlds As New ArrayList
    Public Shared Count_PriFld As String = Nothing
    Public Shared Count_SecFld As String = Nothing
    Public Shared Check_Cond As String = Nothing
    Public Shared ToSelect_PrimaryFile As String = Nothing
    Public Shared ToSelect_SecondaryFile As String = Nothing
    Public Shared ToSelect_PrimaryFile1 As String = Nothing
    Public Shared ToSelect_SecondaryFile1 As String = Nothing
    Public Shared ToSelect_PrimaryFile2 As String = Nothing
    Public Shared ToSelect_SecondaryFile2 As String = Nothing
    Public Shared ToSelect_PrimaryFile3 As String = Nothing
    Public Shared ToSelect_SecondaryFile3 As String = Nothing

    Public Shared ToSelect_PriSecFile As String = Nothing
    Public Shared Ary_PrimaryFile_Flds As New ArrayList
    Public Shared Ary_SecondaryFile_Flds As New ArrayList
    Public Shared GSTR2_PriFileFlds As String = Nothing
    Public Shared GSTR2_SecFileFlds As String = Nothing

    Public Shared GSTR2_Condition1 As String = Nothing
    Public Shared GSTR2_Condition2 As String = Nothing
    Public Shared GSTR2_Condition3 As String = Nothing
    Public Shared GSTR2_Condition4 As String = Nothing
    Public Shared GSTR2_Condition5 As String = Nothing
    Public Shared GSTR2_Condition6 As String = Nothing
    Public Shared GSTR2_Condition7 As String = Nothing
    Public Shared GSTR2_Condition8 As String = Nothing
    Public Shared GSTR2_Condition9 As String = Nothing
    Public Shared GSTR2_Condition10 As String = Nothing

    ''' <summary>
    ''' The numbered table field strings are not symmetric: SecondaryTable_Flds runs up to 5 while
    ''' PrimaryTable_Flds stops at 3. Code that pairs them by number must handle secondary numbers
    ''' that have no primary partner.
    ''' </summary>
    Public Shared PrimaryTable_GSTR As String = Nothing
    Public Shared SecondaryTable_GSTR As String = Nothing
    Public Shared ThdTable_GSTR As String = Nothing
    Public Shared PrimaryTable_Flds As String = Nothing
    Public Shared SecondaryTable_Flds As String = Nothing
    Public Shared ThdTable_Flds As String = Nothing
    Public Shared PrimaryTable_Flds1 As String = Nothing
    Public Shared SecondaryTable_Flds1 As String = Nothing
    Public Shared PrimaryTable_Flds2 As String = Nothing
    Public Shared SecondaryTable_Flds2 As String = Nothing
    Public Shared PrimaryTable_Flds3 As String = Nothing
    Public Shared SecondaryTable_Flds3 As String = Nothing
    Public Shared SecondaryTable_Flds4 As String = Nothing
    Public Shared SecondaryTable_Flds5 As String = Nothing

    ''' <summary>
    ''' Once LA_TwoFiles_DT is added to LA_TwoFiles_DS, adding it to any other DataSet throws
    ''' ArgumentException until it is removed from this one. The same applies to any other DataTable
    ''' placed in this set.
    ''' </summary>
    Public Shared LA_TwoFiles_DT As New DataTable
    Public Shared LA_TwoFiles_DS As New DataSet
    Public Shared LA_TwoFiles As String = Nothing
    Public Shared LA_TwoFiles1 As String = Nothing
    Public Shared LA_ThreeFiles As String = Nothing
    Public Shared LA_ThreeFiles1 As String = Nothing
    Public Shared LA_GrThreeFiles As String = Nothing
    Public Shared LA_GrThreeFiles1 As String = Nothing
    Public Shared LA_GrThreeFilesNotIn As String = Nothing

    Public Shared Rnd_Top_Status As String = Nothing
    Public Shared ColStatistics_Status As String = Nothing
    Public Shared Ary_UnMatchedColumn As New ArrayList
    Public Shared Ary_UnMatchedCol_Delete As New ArrayList
    Public Shared AdditionalCols As New List(Of String)
    Public Shared gRePriFirstFld As String = Nothing
    Public Shared AppendNonMatchingSheetNames As String = Nothing
    Public Shared IndexSheet_Opt As String = Nothing

    Public Shared Ary_CompareFiles As New ArrayList
    Public Shared Ary_CompareFiles_Del As New ArrayList
    Public Shared Save_Location As String = Nothing
    Public Shared Assigned_Location_Path As String = Nothing      ' to hold the file path selected for creating bank statement.
    Public Shared Assigned_Location_FileName As String = Nothing      ' to hold the name when we want to create new excel file
    Public Shared Avl_In_Primary As String = Nothing
    Public Shared Avl_In_Secondary As String = Nothing
    Public Shared Inc_Primary_Dec_Secondary As String = Nothing
    Public Shared Inc_Secondary_Dec_Primary As String = Nothing
    Public Shared No_Change_Pri_Sec As String = Nothing
    Public Shared Consolidate_List As String = Nothing
    ''' <summary>
    ''' Each Boolean in this run holds its own True/False state. Nothing here stops several of them
    ''' from being True at once, so any rule that only one is set must be kept by the code that
    ''' writes them.
    ''' </summary>
    Public Shared eCAAT_BI_SelectState As Boolean = False
    Public Shared eCAAT_TS_SelectState As Boolean = False
    Public Shared SCAAT_SelectState As Boolean = False
    Public Shared SCAAT_SelectStateClassify As Boolean = False
    Public Shared eCAAT_Pro_SelectState As Boolean = False
    Public Shared TCAAT_Pro_SelectState As Boolean = False
    Public Shared TCAAT_Audit_SelectState As Boolean = False
    Public Shared TCAAT_SelectState As Boolean = False
    Public Shared GSTCAAT_SelectState As Boolean = False
    Public Shared GSTCAAT_SalesDetails As Boolean = False
    Public Shared AutoSCAAT_SelectState As Boolean = False
    Public Shared AutoTCAAT_SelectState As Boolean = False
    Public Shared TCAAT_CompanyNumber As String = Nothing
    Public Shared TCT_Check As String = Nothing
    Public Shared TCT_Condition_Chk As String = Nothing
    Public Shared TCT_Insert_Template_Datatable As New DataTable
    Public Shared TCTemp As String = Nothing
    Public Shared TCTemp_Pro As String = Nothing
    Public Shared SecondarySheetName As String = Nothing
    Public Shared AllGSTTrans_User As Boolean = False
    Public Shared StartPeriod As String = Nothing
    Public Shared EndPeriod As String = Nothing
    Public Shared AllGSTTrans_Custom As Boolean = False
    Public Shared RoundOffCheckedStatus As String = Nothing
    Public Shared LedgerSelectAll As String = Nothing
    Public Shared LedgerNameSelection As String = Nothing
    Public Shared SGSTEqual As String = Nothing
    Public Shared IGSTEqual As String = Nothing
    Public Shared CGSTEqual As String = Nothing
    Public Shared CessEqual As String = Nothing
    ''' <summary>
    ''' NoRecordsFound starts as True, unlike the Booleans around it, so any code that reads it
    ''' before a writer runs sees True.
    ''' </summary>
    Public Shared NoRecordsFound As Boolean = True
    Public Shared ArySelectLedgerName As New ArrayList
    ''' <summary>
    ''' No lock guards this shared table. If more than one thread writes to it, the callers must
    ''' order those writes themselves.
    ''' </summary>
    Public Shared Multithreaded_Datatable As New DataTable
    Public Shared TCAAT_WorkNBackGround As Boolean = False
    Public Shared Opt_Monthly As String = Nothing
    Public Shared eCPro_SearchRun As String = Nothing
    Public Shared TCAAT_SearchBtn As String = Nothing
    Public Shared TCAATPro_SearchBtn As String = Nothing
    Public Shared eCAATBI_SearchRun As String = Nothing
    Public Shared eCAATTS_SearchRun As String = Nothing
    Public Shared SCAAT_SearchRun As String = Nothing

    Public Shared CrushTally As String = Nothing
    ''' <summary>
    ''' Each _cDs field from here down to the Qty group is its own DataSet, created during type
    ''' initialisation whether or not any caller ever fills it. DataAdapter.Fill into a set that
    ''' already holds a table with the same name adds rows to that table, merging by primary key
    ''' when the table has one. Repeated runs therefore build up rows unless the caller clears the
    ''' set first.
    ''' </summary>
    Public Shared P_cDs1 As New DataSet
    Public Shared P_cDs2 As New DataSet

    Public Shared PS_cDs As New DataSet
    Public Shared ABC_cDs1 As New DataSet
    Public Shared ABC_cDs2 As New DataSet
    Public Shared ABC_cDs3 As New DataSet
    Public Shared ABCS_cDs As New DataSet
    Public Shared ABCD_cDs1 As New DataSet
    Public Shared ABCD_cDs2 As New DataSet
    Public Shared ABCD_cDs3 As New DataSet
    Public Shared ABCD_cDs4 As New DataSet

    Public Shared ABCDS_cDs As New DataSet

    Public Shared Q1_cDs As New DataSet
    Public Shared Q2_cDs As New DataSet
    Public Shared Q3_cDs As New DataSet
    Public Shared Q4_cDs As New DataSet

    Public Shared QA_cDs As New DataSet

    Public Shared QS_cDs As New DataSet

    Public Shared P1_cDs As New DataSet
    Public Shared P2_cDs As New DataSet
    Public Shared P3_cDs As New DataSet
    Public Shared P4_cDs As New DataSet
    Public Shared P5_cDs As New DataSet
    Public Shared P6_cDs As New DataSet
    Public Shared P7_cDs As New DataSet
    Public Shared P8_cDs As New DataSet
    Public Shared P9_cDs As New DataSet
    Public Shared P10_cDs As New DataSet

    Public Shared PercS_cDs As New DataSet

    Public Shared C1_cDs As New DataSet
    Public Shared C2_cDs As New DataSet
    Public Shared C3_cDs As New DataSet
    Public Shared C4_cDs As New DataSet
    Public Shared C5_cDs As New DataSet
    Public Shared C6_cDs As New DataSet
    Public Shared C7_cDs As New DataSet
    Public Shared C8_cDs As New DataSet
    Public Shared C9_cDs As New DataSet
    Public Shared CA_cDs As New DataSet

    Public Shared CS_cDs As New DataSet

    Public Shared PA1_cDs As New DataSet
    Public Shared PA2_cDs As New DataSet
    Public Shared PA3_cDs As New DataSet
    Public Shared PA4_cDs As New DataSet
    Public Shared PA5_cDs As New DataSet
    Public Shared PA6_cDs As New DataSet
    Public Shared PA7_cDs As New DataSet
    Public Shared PA8_cDs As New DataSet
    Public Shared PA9_cDs As New DataSet
    Public Shared PA_cDs As New DataSet

    ''' <summary>
    ''' The N, D, Char, A, DOW and Qty groups each run from 1 to 9 and then add an A set and an S
    ''' set. The Month group runs from 1 to 12 before its A and S sets, the P group stops at 10 with
    ''' PercS as its summary, and PA ends with PA_cDs, which has no S set.
    ''' </summary>
    Public Shared N1_cDs As New DataSet
    Public Shared N2_cDs As New DataSet
    Public Shared N3_cDs As New DataSet
    Public Shared N4_cDs As New DataSet
    Public Shared N5_cDs As New DataSet
    Public Shared N6_cDs As New DataSet
    Public Shared N7_cDs As New DataSet
    Public Shared N8_cDs As New DataSet
    Public Shared N9_cDs As New DataSet
    Public Shared NA_cDs As New DataSet
    Public Shared NS_cDs As New DataSet
    Public Shared D1_cDs As New DataSet
    Public Shared D2_cDs As New DataSet
    Public Shared D3_cDs As New DataSet
    Public Shared D4_cDs As New DataSet
    Public Shared D5_cDs As New DataSet
    Public Shared D6_cDs As New DataSet
    Public Shared D7_cDs As New DataSet
    Public Shared D8_cDs As New DataSet
    Public Shared D9_cDs As New DataSet
    Public Shared DA_cDs As New DataSet
    Public Shared DS_cDs As New DataSet
    Public Shared Char1_cDs As New DataSet
    Public Shared Char2_cDs As New DataSet
    Public Shared Char3_cDs As New DataSet
    Public Shared Char4_cDs As New DataSet
    Public Shared Char5_cDs As New DataSet
    Public Shared Char6_cDs As New DataSet
    Public Shared Char7_cDs As New DataSet
    Public Shared Char8_cDs As New DataSet
    Public Shared Char9_cDs As New DataSet
    Public Shared CharA_cDs As New DataSet
    Public Shared CharS_cDs As New DataSet
    Public Shared A1_cDs As New DataSet
    Public Shared A2_cDs As New DataSet
    Public Shared A3_cDs As New DataSet
    Public Shared A4_cDs As New DataSet
    Public Shared A5_cDs As New DataSet
    Public Shared A6_cDs As New DataSet
    Public Shared A7_cDs As New DataSet
    Public Shared A8_cDs As New DataSet
    Public Shared A9_cDs As New DataSet
    Public Shared AA_cDs As New DataSet
    Public Shared AS_cDs As New DataSet
    Public Shared DOW1_cDs As New DataSet
    Public Shared DOW2_cDs As New DataSet
    Public Shared DOW3_cDs As New DataSet
    Public Shared DOW4_cDs As New DataSet
    Public Shared DOW5_cDs As New DataSet
    Public Shared DOW6_cDs As New DataSet
    Public Shared DOW7_cDs As New DataSet
    Public Shared DOW8_cDs As New DataSet
    Public Shared DOW9_cDs As New DataSet
    Public Shared DOWA_cDs As New DataSet
    Public Shared DOWS_cDs As New DataSet
    Public Shared Month1_cDs As New DataSet
    Public Shared Month2_cDs As New DataSet
    Public Shared Month3_cDs As New DataSet
    Public Shared Month4_cDs As New DataSet
    Public Shared Month5_cDs As New DataSet
    Public Shared Month6_cDs As New DataSet
    Public Shared Month7_cDs As New DataSet
    Public Shared Month8_cDs As New DataSet
    Public Shared Month9_cDs As New DataSet
    Public Shared Month10_cDs As New DataSet
    Public Shared Month11_cDs As New DataSet
    Public Shared Month12_cDs As New DataSet
    Public Shared MonthA_cDs As New DataSet
    Public Shared MonthS_cDs As New DataSet
    Public Shared Qty1_cDs As New DataSet
    Public Shared Qty2_cDs As New DataSet
    Public Shared Qty3_cDs As New DataSet
    Public Shared Qty4_cDs As New DataSet
    Public Shared Qty5_cDs As New DataSet
    Public Shared Qty6_cDs As New DataSet
    Public Shared Qty7_cDs As New DataSet
    Public Shared Qty8_cDs As New DataSet
    Public Shared Qty9_cDs As New DataSet
    Public Shared QtyA_cDs As New DataSet
    Public Shared QtyS_cDs As New DataSet

    Public Shared ParetoStatistics As String = Nothing
    Public Shared ABCStatistics As String = Nothing
    Public Shared ABCDStatistics As String = Nothing
    Public Shared QuadrantStatistics As String = Nothing
    Public Shared PercStatistics As String = Nothing
    Public Shared D_PercStatistics As String = Nothing
    Public Shared ClusterStatistics As String = Nothing
    Public Shared D_ClusterStatistics As String = Nothing
    Public Shared PatternStatistics As String = Nothing
    Public Shared D_PatternStatistics As String = Nothing
    Public Shared NumStatistics As String = Nothing
    Public Shared DateStatistics As String = Nothing
    Public Shared CharStatistics As String = Nothing
    Public Shared AgingStatistics As String = Nothing
    Public Shared DayWeekStatistics As String = Nothing
    Public Shared QuarterStatistics As String = Nothing
    Public Shared MonthlyStatistics As String = Nothing
    Public Shared LastCellText As String = Nothing
    Public Shared AgingAryLst As New ArrayList
    Public Shared TopLastGrpBy As String = Nothing
    Public Shared TCAAT_Rerun_Status As String = Nothing
    Public Shared Pareto_Chart As String = Nothing
    Public Shared TB_FilePath As String = Nothing
    Public Shared TB_ShtName As String = Nothing
    ''' <summary>
    ''' Ds1 through Ds13 are thirteen independent DataSets. They are different objects from Ds,
    ''' Ds_All and cDs declared later, so filling one leaves the others unchanged.
    ''' </summary>
    Public Shared Ds1 As New DataSet
    Public Shared Ds2 As New DataSet
    Public Shared Ds3 As New DataSet
    Public Shared Ds4 As New DataSet
    Public Shared Ds5 As New DataSet
    Public Shared Ds6 As New DataSet
    Public Shared Ds7 As New DataSet
    Public Shared Ds8 As New DataSet
    Public Shared Ds9 As New DataSet
    Public Shared Ds10 As New DataSet
    Public Shared Ds11 As New DataSet
    Public Shared Ds12 As New DataSet
    Public Shared Ds13 As New DataSet
    Public Shared Activated_Formatted_DEMO_CUSTID As String = Nothing
    Public Shared Sampling_Status As Boolean = False
    Public Shared Sampling_TotCount As Boolean = False

    Public Shared MIS_Sort As String = Nothing
    Public Shared MISAsc_Desc As String = Nothing
    Public Shared gCFClusterOptions As String = Nothing
    Public Shared FilePath As String = Nothing
    Public Shared MainActWorkBook As String = Nothing
    Public Shared JsonFilePath As String = Nothing
    Public Shared Perc_Quadrant As String = Nothing
    Public Shared Perc_TotalTabs As String = Nothing
    ''' <summary>
    ''' Perc_IncPercentage, Perc_IncFinalVal and Perc_Result are Integers. When implicit conversion
    ''' is allowed, a fractional value assigned to one rounds halves to even (12.5 becomes 12, 13.5
    ''' becomes 14), and a value beyond 2,147,483,647 raises OverflowException.
    ''' </summary>
    Public Shared Perc_IncPercentage As Integer = 0
    Public Shared Perc_IncFinalVal As Integer = 0
    Public Shared Perc_Ary_StartVal As New ArrayList
    Public Shared Perc_Ary_EndVal As New ArrayList
    Public Shared Perc_Ary_StartVal1 As New ArrayList
    Public Shared Perc_Ary_EndVal1 As New ArrayList
    Public Shared Perc_Ary_MinVal1 As New ArrayList
    Public Shared Perc_Ary_MinVal As New ArrayList
    Public Shared Perc_Result As Integer = 0
    Public Shared Purchase_Active As String = Nothing
    Public Shared Purc_Custom_From As String = Nothing
    Public Shared Purc_Custom_To As String = Nothing

    Public Shared Clus_Result As String = Nothing
    Public Shared ArrayListWorkSheet As New ArrayList

    Public Shared Pattern_Result As String = Nothing
    Public Shared Pattern_Result_Sort As String = Nothing
    Public Shared Pub_Quadrant1 As String = Nothing
    Public Shared Pub_Quadrant2 As String = Nothing
    Public Shared Pub_Quadrant3 As String = Nothing
    Public Shared Pub_Quadrant4 As String = Nothing
    Public Shared Pub_Quadrant5 As String = Nothing

    Public Shared Ds As New DataSet
    Public Shared Ds_All As New DataSet
    Public Shared gCFPatternOptions As String = Nothing
    Public Shared Cond_Quadrant1 As String = Nothing
    Public Shared Cond_Quadrant2 As String = Nothing
    Public Shared Cond_Quadrant3 As String = Nothing
    Public Shared Cond_Quadrant4 As String = Nothing
    Public Shared Cond_Quadrant5 As String = Nothing
    Public Shared Act_SheetName As String = Nothing     '' To hold the active sheetname.
    Public Shared Mul_AppendTBlList As New ArrayList
    Public Shared Ary_Mul_AppendFile As New ArrayList
    Public Shared Ary_Mul_AppendFile_Del As New ArrayList
    Public Shared ShtName As String = Nothing
    Public Shared AryFileWorkbook As New ArrayList
    Public Shared AryLstWorksheets As New ArrayList
    Public Shared AryDelWorksheets As New ArrayList
    Public Shared AryConLstWorkSheets As New ArrayList
    Public Shared AryJoinWorkSheets As New ArrayList
    Public Shared temp_prim_Fld As String = Nothing
    Public Shared temp_sec_Fld As String = Nothing
    Public Shared temp_Groupby_Fld As String = Nothing
    Public Shared temp_Sel_Fld As String = Nothing
    Public Shared temp_Cond_Fld As String = Nothing
    Public Shared temp_GFunName As String = Nothing
    Public Shared temp_mysheetname As String = Nothing
    ''' <summary>
    ''' Assigning a new DataTable to temp_Datatable changes what later readers of the field see. A
    ''' caller that earlier copied the old reference into a local variable keeps working on the old
    ''' table, whereas clearing the table affects every holder of that reference.
    ''' </summary>
    Public Shared temp_Datatable As New DataTable
    Public Shared temp_sheetnames As New ArrayList
    ''' <summary>
    ''' temp_Insert_Template_Datatable, TCT_Insert_Template_Datatable and
    ''' temp_TrenLine_Insert_Template_Datatable are three separate tables, all empty at start. Rows
    ''' or columns added to one do not appear in the others.
    ''' </summary>
    Public Shared temp_Insert_Template_Datatable As New DataTable
    Public Shared Header_Test_Type As Integer = 0
    Public Shared Append_WS_Name As String = Nothing

    Public Shared PriName As String = Nothing
    Public Shared eCTemp As String = Nothing        ' To hold the template name use for creating validation template.
    Public Shared eCTempPro As String = Nothing
    Public Shared ClassifyFldName As String = Nothing
    Public Shared ArySelectSheet As New ArrayList       ' ' to hold the name of the sheets in which selected fields are available. By this firsts sheet to open logic is done.
    Public Shared AryClassifyFld As New ArrayList
    Public Shared AryClassifyDel As New ArrayList       ' to delete all the fiels that is not available in all the workbooks in classify validation report.
    Public Shared AryVerifyPattern As New ArrayList
    Public Shared AryVerifyPattern1 As New ArrayList
    Public Shared AryVerifyPattern2 As New ArrayList

    Public Shared DB_Monthly_Consolidate As String = Nothing
    Public Shared FinYearStart As String = Nothing
    Public Shared FinYearEnd As String = Nothing

    ''' <summary>
    ''' Twelve month fields, declared from Mon_Apr through Mon_Mar. They are plain Strings with no
    ''' ordering between them, so code that needs them in sequence must list them in that order
    ''' itself.
    ''' </summary>
    Public Shared Mon_Apr As String = Nothing
    Public Shared Mon_May As String = Nothing
    Public Shared Mon_June As String = Nothing
    Public Shared Mon_July As String = Nothing
    Public Shared Mon_Aug As String = Nothing
    Public Shared Mon_Sep As String = Nothing
    Public Shared Mon_Oct As String = Nothing
    Public Shared Mon_Nov As String = Nothing
    Public Shared Mon_Dec As String = Nothing
    Public Shared Mon_Jan As String = Nothing
    Public Shared Mon_Feb As String = Nothing
    Public Shared Mon_Mar As String = Nothing

    Public Shared Mon_Cancel As String = Nothing
    Public Shared Mon_Consolidate As String = Nothing
    Public Shared Mon_AppendSht2Delete As String = Nothing

    Public Shared Mon_WorkBookName As String = Nothing
    Public Shared Mon_UserLocation As String = Nothing
    Public Shared Mon_DefaultLocation As String = Nothing

    Public Shared SelectMultipleCol As New ArrayList
    Public Shared Mul_AppendSecTblList As New ArrayList
    Public Shared MulAryLstShtName As New ArrayList
    Public Shared DelSheet As String = Nothing
    Public Shared DelSheet1 As String = Nothing
    Public Shared DelSheet2 As String = Nothing
    Public Shared eCTempValidation As String = Nothing
    Public Shared eCTempValidation1 As String = Nothing
    Public Shared eCTempValidation2 As String = Nothing
    Public Shared Apd_DelSheet As String = Nothing
    Public Shared AryTrendAnalysis As New ArrayList

    Public Shared DateSequence As String = Nothing
    Public Shared ListOfFlds As New ArrayList
    Public Shared TextVal As String = Nothing
    Public Shared CellVal As New ArrayList
    Public Shared CellVal1 As New ArrayList
    Public Shared JoinFileOperation As String = Nothing
    Public Shared ArySample As New ArrayList       ' to hold the name of the file on which user is performing sampling on.
    Public Shared ArySample1 As New ArrayList
    Public Shared AryLstSecFile As New ArrayList
    Public Shared SecFldToDisplay As String = Nothing
    Public Shared MulWB As String = Nothing

    Public Shared SecTable As String = Nothing
    Public Shared ThdTable As String = Nothing
    Public Shared FourthTable As String = Nothing
    Public Shared ThdTableFlds As String = Nothing
    Public Shared FourthTableFlds As String = Nothing
    Public Shared StableFlds As String = Nothing
    Public Shared ShtNo As New ArrayList
    Public Shared ShtNoDel As New ArrayList

    Public Shared ColToTab As New DataTable

    Public Shared ActShtName As String = Nothing     ' to hold the active sheetname , on double click of sheetname it is being stored and accessed in some other windows form.
    Public Shared TANValidation As String = Nothing
    Public Shared TanSpecific As String = Nothing
    Public Shared GSTINStateCode As String = Nothing
    Public Shared OnlyCharacter As String = Nothing
    ' Inventory Valuation'
    Public Shared GetAvgMaxMin As String = Nothing
    Public Shared GetAvgMaxMinWithMaxVar As String = Nothing
    ' end
    Public Shared Align_Format As String = Nothing
    Public Shared Rowwise As String = Nothing

    Public Shared TallyMenu_Activation As Boolean = False
    Public Shared eC_TemplateMenu_Activation As Boolean = False
    Public Shared Tally_DataLocation As String = Nothing    ' to hold the data location of tally company
    Public Shared Tally_SelCompany As String = Nothing
    Public Shared Tally_SelCmpNumber As String = Nothing
    Public Shared Tally_UserName As String = Nothing
    Public Shared Tally_Password As String = Nothing
    Public Shared Qry As String = Nothing
    Public Shared Ext_Qry As String = Nothing
    Public Shared Input_Qry As String = Nothing
    Public Shared Consolidate_SelSecSht As New ArrayList
    Public Shared Consolidate_SelSumFld As New ArrayList
    Public Shared ShowTipOnStartUp As String = Nothing
    Public Shared UndoFileLocation As String = Nothing
    Public Shared UndoFileName As String = Nothing
    Public Shared GetGrpVal As New ArrayList
    Public Shared GetGrpValAvg As New ArrayList
    Public Shared GetGrpValStdevp As New ArrayList
    Public Shared Current_TabName As String = Nothing
    Public Shared Re_RunFunctionClick As Boolean = False
    Public Shared gcScType As Integer = 0
    Public Shared AdvancedFindFunName As String = Nothing
    Public Shared gREeCAATDemo As Boolean = False
    Public Shared gRESelFld_ToDis As New ArrayList
    Public Shared Ds_Export As New DataTable    ' it holds the actual report for export the result for current window in the result.
    Public Shared Occurrence_FindVal As String = Nothing
    Public Shared Occurrence_PositionNum As Integer = 0
    Public Shared ABCAnalysis_Rule As String = Nothing
    Public Shared ParatoRule As String = Nothing
    Public Shared AboutUs_Clicked As Boolean = False
    Public Shared Field_statistics_SelIndex As Integer = 0

    Public Shared gReRunTaskFilePath As String = Nothing
    Public Shared gReRunTaskFileName As String = Nothing
    Public Shared gReReRunStatus As Boolean = False

    Public Shared ConditionalSelectedAddress As String = Nothing
    Public Shared gReOrganizationName As String = Nothing
    Public Shared gReOrganizationAddress As String = Nothing

    ''' <summary>
    ''' The text is in OLE DB form, naming the ACE 12.0 provider with a Jet OLEDB database password
    ''' key. It suits an OleDbConnection rather than the SqlClient types imported at the top, and
    ''' opening it requires that provider to be registered for the bitness of the running process.
    ''' </summary>
    Public Shared GetConnectionStringAudit As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"


    Public Shared PrintProtect As Boolean = False
    Public Shared RightClickProtect As Boolean = False
    Public Shared SaveAsProtect As Boolean = False
    Public Shared EditProtect As Boolean = False
    ''' <summary>
    ''' ProtectOptions is an Integer kept beside the protect Booleans. Nothing here derives it from
    ''' them, so code that relies on both has to keep them in agreement.
    ''' </summary>
    Public Shared ProtectOptions As Integer = 0
    Public Shared FunProtect As Boolean = False
    Public Shared FindNthValue As String = Nothing
    ''' <summary>
    ''' Nothing assigned to a value type gives that type's default value. FindNthOccurrence
    ''' therefore starts at 0 and FindNthOccurrenceFlag at False, and neither can record "not yet
    ''' set" apart from those values.
    ''' </summary>
    Public Shared FindNthOccurrence As Integer = Nothing
    Public Shared FindNthOccurrenceFlag As Boolean = Nothing
    'License Declaration
    Public Shared ShowUpdates As Boolean = False

    Public Shared LatestVersionAvailable As Boolean = False
    ''' <summary>
    ''' CStr(7) stores the text "7", not a number. Numeric use needs a conversion such as CInt,
    ''' which gives 7 back.
    ''' </summary>
    Public Shared gLicNo_ReminderNodification As String = CStr(7)
    Public Shared IseCAATLicensed As Boolean = False

    ''' <summary>
    ''' cDs is another shared DataSet, separate from every prefixed _cDs set above despite the
    ''' shared suffix.
    ''' </summary>
    Public Shared cDs As New DataSet
    Public Shared AppField As New ArrayList
    Public Shared AvailableSheets As New ArrayList    ' to hold the available sheets in the file
    Public Shared gWinPwd As String = "YOUR_WORKBOOK_PASSWORD"
    Public Shared Values As New ArrayList
    Public Shared GrpBylst As New ArrayList    ' to hold the group by fields till grouping is done 
    Public Shared SelFlds_Corelation As New ArrayList
    Public Shared Xaxsis As New ArrayList    ' to hold the xaxis values.
    Public Shared Yaxsis As New ArrayList    ' to hold the yaxis values.
    Public Shared Rowlist As New ArrayList
    Public Shared RefListTrend As New ArrayList
    Public Shared SortQuery As String = Nothing
    Public Shared gHelpFile As String = Nothing
    Public Shared gHelpFile_BI As String = Nothing
    Public Shared gHelpFile_TS As String = Nothing
    Public Shared DrillQryString As String = Nothing  'For a specific cell link
    ''' <summary>
    ''' Color is a structure, so assigning one of these fields to a control's colour property copies
    ''' the value. Changing the field later does not recolour controls that already took the old
    ''' value.
    ''' </summary>
    Public Shared gOptionsMainGrid_BackColor As Color = Color.White
    Public Shared gOptionsMainGrid_ForeColor As Color = Color.Black
    ''' <summary>
    ''' Each New Font here is a single object created at type load and shared by every grid that is
    ''' given it. A Font is disposable, so disposing it through one user would leave all other
    ''' holders with a disposed font.
    ''' </summary>
    Public Shared gOptionsMainGrid_Font As Font = New Font("Tahoma", 8, FontStyle.Regular)
    Public Shared gOptionsMainGrid_GridLines As Single = 2
    Public Shared gOptionsMainGrid_SelectionBackColor As Color = Color.SkyBlue
    Public Shared gOptionsResultsGrid_BackColor As Color = Color.White
    Public Shared gOptionsResultsGrid_ForeColor As Color = Color.Black
    Public Shared gOptionsResultsGrid_Font As Font = New Font("Tahoma", 8, FontStyle.Regular)
    Public Shared gOptionsResultsGrid_GridLines As Single = 1
    Public Shared gOptionsResultsGrid_SelectionBackColor As Color = Color.SkyBlue
    Public Shared gOptionsResultsGrid_PercentageColor As Color = Color.LimeGreen
    ''' <summary>
    ''' In .NET custom numeric formats, each "#" is an optional digit and there is no decimal point
    ''' here, so 1234.56 displays as 1235 and a value of 0 displays no digits at all.
    ''' </summary>
    Public Shared gOptionsMainGrid_Numeric As String = "#########"
    Public Shared gOptionsMainGrid_Alignment As String = "Right"
    Public Shared ResultCreateTableQry As String = Nothing
    Public Shared DrillCreateTableQry As String = Nothing
    Public Shared DrillCreateTableQryResults As String = Nothing
    ''' <summary>
    ''' The single quotes make each hyphen a literal character in this .NET date format, so the 5th
    ''' of March shows as 05-03- followed by the four-digit year, with day and month always padded
    ''' to two digits.
    ''' </summary>
    Public Shared gOptionsMainGrid_Date As String = "dd'-'MM'-'yyyy"
    Public Shared gOptionsMainGrid_DateAlignment As String = "Right"
    Public Shared WhomToSave As Boolean = True
    Public Shared gOptionsMainGrid_StringAlignment As String = "Left"
    Public Shared gOptionsPrint_FooterMsg As String = "Report Printed by eCAAT"
    Public Shared gOptionsPrint_PageNos As Boolean = True
    Public Shared outofmaskQry As String = Nothing
    Public Shared TopLastRecordQry As String = Nothing
    Public Shared ExtractSampling As String = Nothing
    Public Shared BenfordFirstQuery As String = Nothing
    Public Shared BenfordSecondQuery As String = Nothing
    Public Shared BenfordsThirdQuery As String = Nothing
    Public Shared BenfordFourthQuery As String = Nothing
    Public Shared CheckVal As Integer = 0
    Public Shared ResultFormName As String = Nothing
    Public Shared TagResultValue As Integer = 0
    Public Shared SavaAsFilename As String = Nothing
    Public Shared SaveAsFileExt As String = Nothing
    Public Shared gREQryStr As String = Nothing
    Public Shared AppendSecTblList As New ArrayList
    Public Shared gCFStatsFldsNum As New ArrayList
    Public Shared gCFStatsFldsChar As New ArrayList
    Public Shared gCFStatsFldsDate As New ArrayList
    Public Shared gCFSelStatsFlds As New ArrayList
    Public Shared gCFSelStatsOptionNumeric As New ArrayList
    Public Shared gCFSelStatsOptionDate As New ArrayList
    Public Shared gCFSelStatsOptionCharacter As New ArrayList
    Public Shared IseCAATLicensed_New_Logic As Boolean = False
    Public Shared IsTCAATLicensed_New_Logic As Boolean = False
    Public Shared IseCTemplateLicensed_New_Logic As Boolean = False
    Public Shared IseCAATBILicensed_New_Logic As Boolean = False
    Public Shared IseCAATTSLicensed_New_Logic As Boolean = False
    Public Shared IsTCTemplateLicensed_New_Logic As Boolean = False

    'License value Changed
    Public Shared Check_for_Demo_Paid_License As Integer = 0
    Public Shared Demo_Customers_Serial_Key_Mst_Cust_ID As Integer = 0
    Public Shared UType_USer As String = Nothing

    Public Shared Returned_Value_From_Custom_Tab As Integer = 0
    Public Shared Feedback_serialkey As String = Nothing
    ''' <summary>
    ''' The string is built once during type initialisation, so the two environment variables are
    ''' read only at that moment; changing them later in the process has no effect. The two-argument
    ''' If uses its second operand only when the first is Nothing, which is what
    ''' GetEnvironmentVariable returns for an undefined variable. A defined variable's text is used
    ''' exactly as given.
    ''' </summary>
    Public Shared CRM_Connection_String As String = "Data Source=crm-db.example,1433;Initial Catalog=CustomerInfo_DB;User Id=" & If(Environment.GetEnvironmentVariable("CRM_DB_USER"), "admin") & ";Password=" & If(Environment.GetEnvironmentVariable("CRM_DB_PASSWORD"), "YOUR_DB_PASSWORD")
    Public Shared Time_2_add_For_server As Integer = 750
    Public Shared Time_2_add_For_Azure_server As Integer = 330
    Public Shared Mixpanel_TokenId As String = "YOUR_MIXPANEL_TOKEN"
    ''' <summary>
    ''' VB string literals do not treat the backslash as an escape character, so this value contains
    ''' two consecutive backslash characters, not one.
    ''' </summary>
    Public Shared Reg_Key As String = "TCAAT\\Java_e"
    Public Shared Template_ID As Integer = 0
    Public Shared Schedule_STatus As Boolean = False

    'Rerun Reminder Form
    Public Shared Temp_rerun_ALgReTblNo As String = Nothing
    Public Shared Temp_rerun_ALgReReviewNo As String = Nothing
    Public Shared Temp_rerun_ALgReTskno As String = Nothing
    Public Shared Temp_rerun_ALgRechkFunc As String = Nothing
    Public Shared Temp_rerun_ALgRetypofFunc As String = Nothing
    Public Shared Temp_rerun_ALgReFirstFld As String = Nothing
    Public Shared Temp_rerun_ALgReSecFld As String = Nothing
    Public Shared Temp_rerun_ALgReMinVal As String = Nothing
    Public Shared Temp_rerun_ALgReMaxVal As String = Nothing
    Public Shared Temp_rerun_ALgReIncrVal As String = Nothing
    Public Shared Temp_rerun_ALgReintFld As String = Nothing
    Public Shared Temp_rerun_ALgRePeriodType As String = Nothing
    Public Shared Temp_rerun_ALgReCondtoDisp As String = Nothing
    Public Shared Temp_rerun_ALgReActualcond As String = Nothing
    Public Shared Temp_rerun_ALgReRngFrom As String = Nothing
    Public Shared Temp_rerun_ALgReRngTo As String = Nothing
    Public Shared Temp_rerun_ALgReResultType As String = Nothing
    Public Shared Temp_rerun_ALgReTblName As String = Nothing
    Public Shared Temp_rerun_ALgReActualTblName As String = Nothing
    Public Shared Temp_rerun_ALgReActualFuncName As String = Nothing
    Public Shared Temp_rerun_ALgReTaskDate As String = Nothing
    Public Shared Temp_rerun_ALgLowerBound As String = Nothing
    Public Shared Temp_rerun_AlgUpperBound As String = Nothing
    Public Shared Temp_rerun_gRESelFld_ToDis As String = Nothing
    Public Shared Temp_rerun_gTopSummaryChk As String = Nothing
    Public Shared s As String = Nothing

    'Share
    Public Shared gSoAPAnalyticalFilter As String = ""     ''''To hold the filtered value based on the selected row.
    Public Shared gAnalyticalFieldName As String = ""    '' To hold field name for analytical result.
    Public Shared gReFirstFld As String = Nothing
    Public Shared gReSecFld As String = Nothing
    ''' <summary>
    ''' Declared as a Single even though it starts at the whole number 2. A Single keeps about seven
    ''' significant digits, and using it where an Integer is expected goes through a conversion; for
    ''' example, CInt of 2.0 gives 2.
    ''' </summary>
    Public Shared gpDecimalNumber As Single = 2
    Public Shared gReMinVal1 As String = Nothing
    Public Shared gReMaxVal As String = Nothing
    Public Shared gReMaxVal1 As String = Nothing
    Public Shared gRePeriodType As String = Nothing
    Public Shared gReHelpVal As Integer = 0  'added help variable 
    ''' <summary>
    ''' gLowerBound and gUpperBound are ArrayLists, while ALgLowerBound and AlgUpperBound near the
    ''' end of the class are Strings. Moving values between the two forms needs explicit splitting
    ''' or joining.
    ''' </summary>
    Public Shared gLowerBound As New ArrayList
    Public Shared gUpperBound As New ArrayList
    Public Shared gCFAllFields As New ArrayList
    Public Shared GCFSecFields As New ArrayList
    Public Shared gAvailIndex As New ArrayList
    Public Shared gCFStr As New ArrayList
    Public Shared gCFNum As New ArrayList
    Public Shared gCFMoney As New ArrayList
    Public Shared gCFDate As New ArrayList
    Public Shared gCFStatsFlds As New ArrayList
    Public Shared ApplicationName As String = "eCAAT"
    ''' <summary>
    ''' vbCrLf inserts a carriage return and a line feed, so the message displays on two lines, each
    ''' beginning with the space kept inside the quotes.
    ''' </summary>
    Public Shared PRISAREX_Err_Msg As String = " Task cannot be completed , " & vbCrLf & " Please Check your inputs."
    Public Shared gCFOrderFields As New ArrayList
    ''' <summary>
    ''' Every gStat flag from here through gStatCharEnd starts as True. A reader sees True for each
    ''' one until some caller sets it to False.
    ''' </summary>
    Public Shared gStatNumTotRows As Boolean = True
    Public Shared gStatNumAvgPos As Boolean = True
    Public Shared gStatNumNOOfNeg As Boolean = True
    Public Shared gStatNumNOOfPos As Boolean = True
    Public Shared gStatNumSumNeg As Boolean = True
    Public Shared gStatNumAVGNeg As Boolean = True
    Public Shared gStatNumNoOfZero As Boolean = True
    Public Shared gStatNumRecMax As Boolean = True
    Public Shared gStatNumRecMIN As Boolean = True
    Public Shared gStatNumNet As Boolean = True
    Public Shared gStatNumAbs As Boolean = True
    Public Shared gStatNumRange As Boolean = True
    Public Shared gStatNumVar As Boolean = True
    Public Shared gStatNumMax As Boolean = True
    Public Shared gStatNumMin As Boolean = True
    Public Shared gStatNumNoOfNull As Boolean = True
    Public Shared gStatNumSum As Boolean = True
    Public Shared gStatDateTot As Boolean = True
    Public Shared gStatDateJan As Boolean = True
    Public Shared gStatDateFeb As Boolean = True
    Public Shared gStatDateMar As Boolean = True
    Public Shared gStatDateApr As Boolean = True
    Public Shared gStatDateMay As Boolean = True
    Public Shared gStatDateJune As Boolean = True
    Public Shared gStatDateJuly As Boolean = True
    Public Shared gStatDateAug As Boolean = True
    Public Shared gStatDateSep As Boolean = True
    Public Shared gStatDateOct As Boolean = True
    Public Shared gStatDateNov As Boolean = True
    Public Shared gStatDateDec As Boolean = True
    Public Shared gStatDateNoOfNull As Boolean = True
    Public Shared gStatDateLatest As Boolean = True
    Public Shared gStatDateRecEarl As Boolean = True
    Public Shared gStatDateRecLate As Boolean = True
    Public Shared gStatDateEarl As Boolean = True
    Public Shared gStatCharTot As Boolean = True
    Public Shared gStatCharStart As Boolean = True
    Public Shared gStatCharNoOfNull As Boolean = True
    Public Shared gStatCharEnd As Boolean = True
    ''' <summary>
    ''' Pertype and the Integer counters after it all start at 0. Being Shared, they keep their
    ''' values across every form and call until a caller assigns them again. An Integer holds up to
    ''' 2,147,483,647, and converting larger text or numbers into one raises OverflowException.
    ''' </summary>
    Public Shared Pertype As Integer = 0
    Public Shared RCount As Integer = 0
    Public Shared WCount As Integer = 0
    Public Shared SCount As Integer = 0
    Public Shared HCCount As Integer = 0
    Public Shared OFMask As Integer = 0
    Public Shared SSCount As Integer = 0
    Public Shared QBFCount As Integer = 0
    Public Shared IndexCount As Integer = 0
    Public Shared SSBGCount As Integer = 0
    Public Shared count As Integer = 0
    Public Shared SNCount As Integer = 0
    Public Shared SCCount As Integer = 0 'sampling count
    Public Shared SDCount As Integer = 0
    Public Shared SKCount As Integer = 0
    Public Shared ACount As Integer = 0
    Public Shared MISCount As Integer = 0
    Public Shared QSCount As Integer = 0
    Public Shared KSCount As Integer = 0
    Public Shared total As Integer = 0
    Public Shared CumTotal As Integer = 0
    Public Shared CCount As Integer = 0
    Public Shared DICount As Integer = 0
    Public Shared UICount As Integer = 0
    Public Shared DNDICount As Integer = 0
    Public Shared DNDUCount As Integer = 0
    Public Shared SUMDupCount As Integer = 0
    Public Shared NGapsCount As Integer = 0
    Public Shared CGapCount As Integer = 0
    Public Shared DGapsCount As Integer = 0
    Public Shared SeqCount As Integer = 0
    Public Shared PerCount As Integer = 0
    Public Shared DDCount As Integer = 0
    Public Shared TLXCount As Integer = 0
    Public Shared JCount As Integer = 0
    Public Shared RBCount As Integer = 0
    Public Shared CFCount As Integer = 0
    Public Shared AFCount As Integer = 0
    Public Shared ACCount As Integer = 0
    Public Shared RSCount As Integer = 0 'rename sheet
    Public Shared CSheet As Integer = 0  'copy sheet and append sheet
    Public Shared SPColCount As Integer = 0  'split by column
    Public Shared CCCount As Integer = 0  'case change
    Public Shared RDCount As Integer = 0 ' remove the duplicate
    Public Shared SUMDCount As Integer = 0  ' sum of duplicates
    Public Shared BenCount1 As Integer = 0
    Public Shared BenCount2 As Integer = 0
    Public Shared BenCount3 As Integer = 0
    Public Shared BenCount4 As Integer = 0
    Public Shared BenCountF2 As Integer = 0
    Public Shared BenCountF3 As Integer = 0
    Public Shared StrRanNumeric As Integer = 0
    Public Shared StrRanDate As Integer = 0
    Public Shared StrRanChar As Integer = 0
    Public Shared IndexSheetCount As Integer = 0
    Public Shared Outliers As Integer = 0
    Public Shared DC As Integer = 0
    Public Shared SN As Integer = 0
    Public Shared SC As Integer = 0
    Public Shared SD As Integer = 0
    Public Shared DA As Integer = 0
    Public Shared DMIS As Integer = 0
    Public Shared DCount As Integer = 0
    Public Shared DTotal As Integer = 0
    Public Shared SUMQC As Integer = 0
    Public Shared SumKC As Integer = 0
    Public Shared DTopLastX As Integer = 0
    Public Shared DSummarizeDuplicatesSingle As Integer = 0
    Public Shared DSummarizeDuplicates As Integer = 0
    Public Shared SchemaTable1 As New DataTable   'for Comp column Count
    Public Shared SchemaTable2 As New DataTable   'for Comp column Count
    Public Shared ALgReTblNo As String = Nothing
    Public Shared ALgReReviewNo As String = Nothing
    Public Shared ALgReTskno As String = Nothing
    Public Shared ALgRechkFunc As String = Nothing
    Public Shared ALgRetypofFunc As String = Nothing
    Public Shared ALgReFirstFld As String = Nothing
    Public Shared ALgReSecFld As String = Nothing
    Public Shared ALgReMinVal As String = Nothing
    Public Shared ALgReMaxVal As String = Nothing
    Public Shared ALgReIncrVal As String = Nothing
    Public Shared ALgReintFld As String = Nothing
    Public Shared ALgRePeriodType As String = Nothing
    Public Shared ALgReCondtoDisp As String = Nothing
    Public Shared ALgReActualcond As String = Nothing
    Public Shared ALgReRngFrom As String = Nothing
    Public Shared ALgReRngTo As String = Nothing
    Public Shared ALgReResultType As String = Nothing
    Public Shared ALgReTblName As String = Nothing
    Public Shared ALgReActualTblName As String = Nothing
    Public Shared ALgReActualFuncName As String = Nothing
    Public Shared ALgReTaskDate As String = Nothing
    Public Shared ALgLowerBound As String = Nothing
    Public Shared AlgUpperBound As String = Nothing
    Public Shared ALgReGrowthFactorStatus As String = Nothing
    ''' <summary>
    ''' Private Shared members are visible to every partial part of GlobalVariable1 and to no other
    ''' type. ValidateQry and the private members below can only be read or changed by this class's
    ''' own code.
    ''' </summary>
    Private Shared ValidateQry As Boolean = True
    Public Shared TC_PanelStatus_Arry As New ArrayList  ' to hold the status of panels which are docked on main screen.
    Public Shared AutoOpenWorkbooks As New ArrayList
    ''' <summary>
    ''' A SqlConnection created with no connection string cannot be opened until its
    ''' ConnectionString is set. Because this connection and command are single shared instances,
    ''' every caller in the class works on the same objects and must finish using them before
    ''' another caller opens or reuses them.
    ''' </summary>
    Private Shared SQLDBConn As New SqlConnection
    Private Shared SQLCmd As New SqlCommand
    ''' <summary>
    ''' Declared with no initialiser, these two Strings start as Nothing, the same as the fields
    ''' above that are explicitly set to Nothing.
    ''' </summary>
    Private Shared gWinUn_CRM As String
    Private Shared gWinPwd_CRM As String


    ''' <summary>
    ''' The last field is a String that starts as Nothing. Whatever text is assigned to it is kept
    ''' exactly as given, since nothing here parses or checks it.
    ''' </summary>
    Public Shared RequestXML As String = Nothing    ' Appended 14_08_2025
End Class
