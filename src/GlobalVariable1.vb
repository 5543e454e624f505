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
    ''' <summary>Open grid windows; the font dialog of the Labelling ribbon needs one.</summary>
    Public Shared g_WindowCount As Integer = 0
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


    ''' <summary>
    ''' The data source names of the accounting program's ODBC server: tconnectionstr for a 64-bit
    ''' process, tconnectionstr1 for a 32-bit one.
    ''' </summary>
    Public Shared tconnectionstr As String = "TallyODBC64_9000"
    Public Shared tconnectionstr1 As String = "TallyODBC_9000"
    ''' <summary>
    ''' The password of Prisarex.mdb; the other openers of that file pass an empty one.
    ''' </summary>
    Public Shared pwd As String = ""
    Public Shared STATUSCODE As Integer

    ''' <summary>
    ''' Posts RequestXML to the accounting program on port 9000 and returns its reply. A failed
    ''' connection throws to the caller.
    ''' </summary>
    Public Shared Function Response_TallyRequest() As String
        TallyRequest = WebRequest.Create("http://localhost:9000")
        TallyRequest.Method = "POST"
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(RequestXML)
        TallyRequest.ContentType = "application/x-www-form-urlencoded"
        TallyRequest.ContentLength = CLng(bytes.Length)
        Using requestStream As IO.Stream = TallyRequest.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
        End Using
        Using webResponse As WebResponse = TallyRequest.GetResponse()
            Using responseReader As New IO.StreamReader(webResponse.GetResponseStream())
                Return responseReader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Drops the request just used, so the next call creates a fresh one.
    ''' </summary>
    Public Shared Sub HttpReplace()
        If TallyRequest IsNot Nothing Then TallyRequest.Abort()
        TallyRequest = Nothing
    End Sub

    ''' <summary>
    ''' Resets Excel's text-to-columns settings to tab-delimited, so that the next Paste of
    ''' tab-separated text fills one cell per field.
    ''' </summary>
    Public Shared Sub Delimiters()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").TextToColumns(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"), DataType:=Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited,
            TextQualifier:=Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote, ConsecutiveDelimiter:=False, Tab:=True,
            Semicolon:=False, Comma:=False, Space:=False, Other:=False)
    End Sub

    ''' <summary>
    ''' Lets Excel raise its events again before a command writes its sheets.
    ''' </summary>
    Public Shared Sub TCAAT_SetDoCmdRunEventToYes()
        Globals.ThisAddIn.Application.EnableEvents = True
    End Sub

    ''' <summary>
    ''' The harmonising of the active sheet's column names, under the name most callers use.
    ''' </summary>
    Public Shared Sub HormoniseColName()
        HarmoniseColumnName()
    End Sub

    ''' <summary>
    ''' The index sheet of the workbook, under the name the report forms use.
    ''' </summary>
    Public Shared Sub IndexSheet()
        eCAAT_IndexSheets()
    End Sub

    ''' <summary>
    ''' Keeps only ASCII letters, digits and underscores in the active sheet's name, as
    ''' HarmoniseColumnName does for its column names.
    ''' </summary>
    Public Shared Sub HormoniseWorksheetName()
        Dim sheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim harmonised As String = System.Text.RegularExpressions.Regex.Replace(sheetName, "[^A-Za-z0-9_]", "")
        If harmonised <> sheetName AndAlso harmonised <> "" Then Globals.ThisAddIn.Application.ActiveSheet.Name = harmonised
    End Sub

    ''' <summary>
    ''' Column number to column letters, 1 to 702 (A to ZZ); anything else gives "-".
    ''' </summary>
    Public Shared Function ConvertToLetter(ByVal num As Integer) As String
        num = num - 1
        If num < 0 Or num >= 702 Then Return "-"
        If (num < 26) Then
            Return Chr(num + 65)
        Else
            Return Chr(num \ 26 + 64) + Chr(num Mod 26 + 65)
        End If
    End Function

    ''' <summary>
    ''' The counterpart of EncryptJustMeBoth_Global. Its decryption is not part of this build, so
    ''' it throws, and every licence value read through it counts as missing.
    ''' </summary>
    Public Shared Function DecryprJustMeBoth_Global(ByRef gwinpwd As String, pTextToDecrypt As String) As String
        Throw New CryptographicException("The stored value cannot be decrypted.")
    End Function

    ''' <summary>
    ''' Clears the template variables set while a template is built or run.
    ''' </summary>
    Public Shared Sub Empty_Template_Variables()
        temp_prim_Fld = Nothing
        temp_sec_Fld = Nothing
        temp_Groupby_Fld = Nothing
        temp_Sel_Fld = Nothing
        temp_Cond_Fld = Nothing
        temp_GFunName = Nothing
        temp_mysheetname = Nothing
        temp_sheetnames.Clear()
    End Sub


    ''' <summary>
    ''' The settings of one scheduled task, as the add and modify forms of the task scheduler fill them.
    ''' </summary>
    Public Class Task_Scheduler
        Public Property Name As String
        Public Property Author As String
        Public Property Description As String
        Public Property TaskType As String
        Public Property Task_Repeat As Boolean
        Public Property Task_Repeat_Value As String
        Public Property Task_Repeat_Duration As String
        Public Property After_Task_Repeat_Duration As Boolean
        Public Property Random_Delay As Boolean
        Public Property Random_Delay_Value As String
        Public Property Trigger_Execution_TimeLimit_Status As Boolean
        Public Property Trigger_Execution_TimeLimit_Value As String
        Public Property EndBoundary_Status As Boolean
        Public Property EndBoundary_Value As String
        Public Property Trigger_Enabled As Boolean
        Public Property StartBoundary As String
        Public Property TriggerType As String
        Public Property Recur_value As String
        Public Property SCH_WeekDay_Names As String
        Public Property SCH_Month_Names As String
        Public Property SCH_Days As String
        Public Property Computer_is_on_AC_Power As Boolean
        Public Property Wakeup_Mode As String
        Public Property Computer_is_on_Battery_Power As Boolean
        Public Property Wake_the_Computer As Boolean
        Public Property Idle_Status As Boolean
        Public Property Computer_Idle_Value As String
        Public Property Computer_Wait_Idle_Value As String
        Public Property Ceases_To_be_Idle As Boolean
        Public Property Restart_idle_resumes As Boolean
        Public Property Allow_Demand As Boolean
        Public Property Allow_Hard_Terminate As Boolean
        Public Property Missed_Task_Run_As_Possible As Boolean
        Public Property Task_Fails_Restart_every_Status As Boolean
        Public Property Task_Fails_Restart_every_Time As String
        Public Property Task_Fails_Restart_every_Attempt As String
        Public Property Settings_Execution_Time_Limit_Status As Boolean
        Public Property Settings_Execution_Time_Limit As String
        Public Property Delete_task_After_Status As Boolean
        Public Property Delete_task_After_Value As String
        Public Property Multiple_Instance_Option As String
        Public Property Created_Date As Date
        Public Property Status As Boolean
        Public Property Action As String
        Public Property Program_or_Script As String
        Public Property Arguments As String
    End Class

    ''' <summary>
    ''' Clears the additional ledgers chosen for a conversion (names, amount columns and their kinds),
    ''' so the next dialog starts empty.
    ''' </summary>
    Public Shared Sub ClearAdditionalLedgerValues()
        ledgerName1 = Nothing : LedgerAmount1 = Nothing : ledgerAmountType1 = Nothing : LedgerNameType1 = Nothing
        ledgerName2 = Nothing : LedgerAmount2 = Nothing : ledgerAmountType2 = Nothing : LedgerNameType2 = Nothing
        ledgerName3 = Nothing : LedgerAmount3 = Nothing : ledgerAmountType3 = Nothing : LedgerNameType3 = Nothing
        ledgerName4 = Nothing : LedgerAmount4 = Nothing : ledgerAmountType4 = Nothing : LedgerNameType4 = Nothing
        ledgerName5 = Nothing : LedgerAmount5 = Nothing : ledgerAmountType5 = Nothing : LedgerNameType5 = Nothing
        ledgerName6 = Nothing : LedgerAmount6 = Nothing : ledgerAmountType6 = Nothing : LedgerNameType6 = Nothing
        ledgerName7 = Nothing : LedgerAmount7 = Nothing : ledgerAmountType7 = Nothing : LedgerNameType7 = Nothing
        ledgerName8 = Nothing : LedgerAmount8 = Nothing : ledgerAmountType8 = Nothing : LedgerNameType8 = Nothing
        ledgerName9 = Nothing : LedgerAmount9 = Nothing : ledgerAmountType9 = Nothing : LedgerNameType9 = Nothing
        ledgerName10 = Nothing : LedgerAmount10 = Nothing : ledgerAmountType10 = Nothing : LedgerNameType10 = Nothing
    End Sub

    ''' <summary>
    ''' The ten additional ledgers as the dialogs' OK stores them: amount column, "cr"/"dr", ledger
    ''' name and where the name comes from (LedgerNameTypeN).
    ''' </summary>
    Public Shared Function AdditionalLedgerSlots() As String()()
        Return {New String() {LedgerAmount1, ledgerAmountType1, ledgerName1, LedgerNameType1}, New String() {LedgerAmount2, ledgerAmountType2, ledgerName2, LedgerNameType2},
                New String() {LedgerAmount3, ledgerAmountType3, ledgerName3, LedgerNameType3}, New String() {LedgerAmount4, ledgerAmountType4, ledgerName4, LedgerNameType4},
                New String() {LedgerAmount5, ledgerAmountType5, ledgerName5, LedgerNameType5}, New String() {LedgerAmount6, ledgerAmountType6, ledgerName6, LedgerNameType6},
                New String() {LedgerAmount7, ledgerAmountType7, ledgerName7, LedgerNameType7}, New String() {LedgerAmount8, ledgerAmountType8, ledgerName8, LedgerNameType8},
                New String() {LedgerAmount9, ledgerAmountType9, ledgerName9, LedgerNameType9}, New String() {LedgerAmount10, ledgerAmountType10, ledgerName10, LedgerNameType10}}
    End Function

    ''' <summary>
    ''' Keeps CRM_Connection_String when its server answers; otherwise switches to the alternate
    ''' customer database, when one is set.
    ''' </summary>
    Public Shared Sub Check_for_Which_CRM_Connection_String_to_Use()
        Try
            Using cn As New SqlClient.SqlConnection(CRM_Connection_String)
                cn.Open()
            End Using
        Catch ex As Exception
            If Not String.IsNullOrEmpty(Alternate_Server_Connections.Alternate_CRM_Connection_String) Then CRM_Connection_String = Alternate_Server_Connections.Alternate_CRM_Connection_String
        End Try
    End Sub

    ''' <summary>
    ''' The trendline in the display form, for the report forms that offer it (DB_Trendline20 = "DisplayForm"): the rows of Dt are
    ''' grouped by the key column (DB_Trendline5), each key giving one row with its values of the
    ''' trend column (DB_Trendline7) across, as AddTrendLine lays out its TL_ sheet, with the same
    ''' "Variance" rule (keys whose spread exceeds DB_Trendline13 percent, or all at 0). The result
    ''' becomes cDs.Tables(0) and is shown in FrmNavigate, as Frm_Sparklines shows its chart.
    ''' </summary>
    Public Shared Sub addTrendlineNewlogic(ByVal Dt As DataTable)
        Dim KeyCol As Integer = If(Dt.Columns.Contains(DB_Trendline5), Dt.Columns.IndexOf(DB_Trendline5), 0)
        Dim ValCol As Integer = If(Dt.Columns.Contains(DB_Trendline7), Dt.Columns.IndexOf(DB_Trendline7), 1)
        Dim Keys As New List(Of String)
        Dim Values As New Dictionary(Of String, List(Of Double))
        For Each Row As DataRow In Dt.Rows
            Dim Key As String = Row(KeyCol).ToString
            If IsNumeric(Row(ValCol)) = False Then Continue For
            If Values.ContainsKey(Key) = False Then
                Keys.Add(Key)
                Values(Key) = New List(Of Double)
            End If
            Values(Key).Add(CDbl(Row(ValCol)))
        Next
        Dim Result As New DataTable
        Result.Columns.Add(DB_Trendline5)
        Dim MaxCount As Integer = 0
        For Each Key As String In Keys
            Dim Vals As List(Of Double) = Values(Key)
            If DB_Trendline12 = "Variance" Then
                ' The spread is the percentage by which the largest value exceeds the smallest.
                Dim Spread As Double = 0
                If Vals.Min() <> 0 Then Spread = ((Vals.Max() - Vals.Min()) * 100) / Vals.Min()
                If Not (Spread > CDbl(Val(DB_Trendline13)) Or CDbl(Val(DB_Trendline13)) = 0) Then Continue For
            End If
            Do While MaxCount < Vals.Count
                MaxCount += 1
                Result.Columns.Add(DB_Trendline7 & MaxCount, GetType(Double))
            Loop
            Dim NewRow As DataRow = Result.NewRow()
            NewRow(0) = Key
            For i As Integer = 0 To Vals.Count - 1
                NewRow(i + 1) = Vals(i)
            Next
            Result.Rows.Add(NewRow)
        Next
        cDs = New DataSet()
        cDs.Tables.Add(Result)
        EndPrb()
        If Result.Rows.Count = 0 Then
            MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Result.Columns.Count >= 255 Then
            MessageBox.Show("Results cannot be displayed in the Display Form.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim s As FrmNavigate = New FrmNavigate
        ExtensionMethods.ExtensionMethods.DoubleBuffered(s.DataGridView1, True)
        s.ShowDialog()
    End Sub
End Class
