Imports System
Imports System.Data.OleDb
Imports ADODB
Imports System.Security.Cryptography
Imports Mixpanel
Imports System.IO.Compression
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Net
Imports Microsoft.VisualBasic

Partial Public Class GlobalVariable1


    Public Shared gReHelpFile_Pro As String
    Public Shared Property IsitForSampling As Boolean
    Public Shared Temp_ID As Integer
    Public Shared ParetoPercentage As Double
    Public Shared CelValue As Object
    Public Shared CelValue1 As Object
    Public Shared temp_CompressedFilename As String
    Public Shared temp_function_Log As String
    Public Shared TempName As String
    Public Shared Temp_Visible_SamplingButton As Integer
    Public Shared temp_Edit_Template As Boolean
    Public Shared temp_row_Index As Integer

    Public Shared gCurrentFileName As String
    Public Shared T_ID As String
    Public Shared AID As String
    Public Shared Test_ID As String

    Public Shared ACond As Object, ACond1 As Object, AItem As Object
    Public Shared AItem1 As Object, AItem2 As Object, AItem3 As Object
    Public Shared AItem4 As Object, AItem5 As Object, AItem6 As Object
    Public Shared AItem7 As Object, AItem8 As Object, AItem9 As Object
    Public Shared AItem10 As Object, AItem11 As Object, AItem12 As Object
    Public Shared AItem13 As Object, AItem_Console As Object
    Public Shared pfFolderPath As String
    Public Shared myVersion As String, LatestVersion As String
    Public Shared gLicCLient As String, gLicSerial As String, gLicNoofDays As String
    Public Shared eCAATPath As String
    Public Shared rowrange As Integer
    Public Shared WBName As String
    Public Shared listindex As Integer
    Public Shared gReHelpPath As String, gReHelpFile As String
    Public Shared gReHelpFile_BI As String, gReHelpFile_TS As String, TCAAT_gReHelpFile As String
    Public Shared TCAATAudit_gReHelpFile As String, sCAAT_gReHelpFile As String
    Public Shared Auto_sCAAT_gReHelpFile As String, gReHelpFile_eCPro As String, gReHelpFile_TCPro As String
    Public Shared gReHelpFile_AutoeCPro As String
    Public Shared gReHelpFile_AutoTCPro As String
    Public Shared eCTgReHelpFile As String
    Public Shared TCTgReHelpFile As String
    Public Shared GSTCAAT_gReHelpFile As String
    Public Shared gSelDBFormat As String
    Public Shared MaxForecast As Integer
    Public Shared CountNo As Long
    Public Shared gDGVcurrentValueGroupBy As String
    ''' <summary>
    ''' Declared without an object, so it stays Nothing until assigned; Handles clauses on it need
    ''' Shared handlers, and assigning a new object moves the handlers to it.
    ''' </summary>
    Friend Shared WithEvents HelpProvider1 As HelpProvider
    Public Shared FrmResultDataSet As DataSet
    Public Shared SamplingDataAdapter As DataTable
    Public Shared ResultRecordSet As Recordset
    Public Shared ResultDrillDownRecordSet As Recordset
    Public Shared SoftCAAT_AnalyticalFunctions As String
    Public Shared gOptionsMainGrid_Case As String
    Public Shared New_SerialNo_Enable_Plans_For_Activation As String
    Public Shared Original_Global_WPPS_For_Activation As String
    Public Shared Login_Check_WPPS As String

    'Global Variables for Excel Operations
    Public Shared objExcel As Object
    ''' <summary>
    ''' The Excel objects are typed as Object, so calls through them are late-bound and checked only
    ''' at run time.
    ''' </summary>
    Public Shared objWorkBook As Object
    Public Shared tabname As String
    Public Shared setabname As String
    Public Shared resultqry As Object
    Public Shared AVSheet As String
    Public Shared AVSIndex As Integer
    Public Shared DrilFileName As String
    Public Shared DrilFunctionName As String
    Public Shared DrilColName As String
    Public Shared DrilValue As Object
    '' For Dynamic Filter
    Public Shared gpAnalytiCalFilterLevel As Integer
    ''' <summary>
    ''' In VB.NET every name in a list before As String takes that type, so gmin and gmax are both
    ''' String; the same holds for the lists below.
    ''' </summary>
    Public Shared gmin, gmax As String
    Public Shared minval, maxval As String
    Public Shared gReMinVal, gReIncrVal, gReActualcond As String
    ''' <summary>
    ''' gReTblNo is an Integer, while the two names before it are String.
    ''' </summary>
    Public Shared gReRngFrom, gReRngTo As String, gReTblNo As Integer
    Public Shared gCurrentFileNo As Integer, gCFTotalRows As Integer, gCFSelRows As Integer
    Public Shared dummy As String, gReCondtoDisp As String, gReintFld As String
    Public Shared gTopSummaryChk As String
    Public Shared gReGroupBy, gReGroupByQry, gReGroupCmd, gReComma As String
    Public Shared gCFTopLastOptions As String
    Public Shared GFName As String
    Public Shared TopLastQry As String
    Public Shared gReSSDSel As String


    'Stored Script Data
    Private Shared QryString As String
    ''' <summary>
    ''' One reader for the whole class; while it is open its connection stays busy, so it must be
    ''' closed before that connection runs another command.
    ''' </summary>
    Private Shared SQLDr As SqlDataReader

    ''' <summary>
    ''' A WebRequest carries a single request, so a fresh one is needed for each call.
    ''' </summary>
    Public Shared TallyRequest As WebRequest


End Class
