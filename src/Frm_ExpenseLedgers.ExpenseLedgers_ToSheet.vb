' Btn_OK_Click walks a table of check boxes and calls ExpenseLedgers_ToSheet once for each ticked
' box, plus one unfiltered call for the all-ledgers box. The function builds a SELECT with "?"
' marks and passes it and its values to QueryMaster_ToNewSheet. It then works on whatever sheet is
' active, so every formatting step depends on that call leaving the new sheet active. Excel
' redraws and alerts stay off for the whole run and are restored in the Finally block. Globals
' such as GFName and the activity-log fields are set again for each sheet.
Imports Microsoft.Office.Interop

Partial Public Class Frm_ExpenseLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box, each holding the ledgers under the expense groups
    ''' (LedgerUnderExpensesGroup) that meet the box: a balance compared with zero, or a setting that
    ''' is Yes, No or either ("Both"). "All Expense Ledgers" lists them all. The columns are those of
    ''' Frm_MasterInfo's Expense Ledgers, or the fields chosen under Display Fields.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Box, condition, its values, sheet name part, in the form's order.
        Dim Choices As Object(,) = {{Chk_OpEqual, "$OpeningBalance = ?", New Object() {0}, "OpBal_Zero"}, {Chk_OpGreater, "$OpeningBalance <> ?", New Object() {0}, "OpBal_NonZero"},
                                    {Chk_OPGr0, "$OpeningBalance > ?", New Object() {0}, "OpBal_Positive"}, {Chk_OPLT0, "$OpeningBalance < ?", New Object() {0}, "OpBal_Negative"},
                                    {Chk_ClEqual, "$_ClosingBalance = ?", New Object() {0}, "ClBal_Zero"}, {Chk_ClGreater, "$_ClosingBalance <> ?", New Object() {0}, "ClBal_NonZero"},
                                    {Chk_CPGr0, "$_ClosingBalance > ?", New Object() {0}, "ClBal_Positive"}, {Chk_CPLT0, "$_ClosingBalance < ?", New Object() {0}, "ClBal_Negative"},
                                    {Chk_TYB_Equal, "$_ThisYearBalance = ?", New Object() {0}, "ThisYear_Zero"}, {Chk_TYB_Greater, "$_ThisYearBalance <> ?", New Object() {0}, "ThisYear_NonZero"},
                                    {Chk_QB_Equal, "$_ThisQuarterBalance = ?", New Object() {0}, "ThisQtr_Zero"}, {Chk_QB_Greater, "$_ThisQuarterBalance <> ?", New Object() {0}, "ThisQtr_NonZero"},
                                    {Chk_BW_Yes, "$IsBillWiseOn = ?", New Object() {"Yes"}, "BillWise_Yes"}, {Chk_BW_No, "$IsBillWiseOn = ?", New Object() {"No"}, "BillWise_No"},
                                    {Chk_BW_Both, "($IsBillWiseOn = ? Or $IsBillWiseOn = ?)", New Object() {"Yes", "No"}, "BillWise_Both"},
                                    {Chk_CC_Yes, "$IsCostCentresOn = ?", New Object() {"Yes"}, "CostCentre_Yes"}, {Chk_CC_No, "$IsCostCentresOn = ?", New Object() {"No"}, "CostCentre_No"},
                                    {Chk_CC_Both, "($IsCostCentresOn = ? Or $IsCostCentresOn = ?)", New Object() {"Yes", "No"}, "CostCentre_Both"},
                                    {Chk_TDS_Yes, "$IsTDSExpense = ?", New Object() {"Yes"}, "TDSExpense_Yes"}, {Chk_TDS_No, "$IsTDSExpense = ?", New Object() {"No"}, "TDSExpense_No"},
                                    {Chk_TDS_Both, "($IsTDSExpense = ? Or $IsTDSExpense = ?)", New Object() {"Yes", "No"}, "TDSExpense_Both"}}
        ' Counts the sheets made; it decides between the "select an option" message and closing
        ' the form.
        Dim SheetsMade As Integer = 0
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()
            If Chk_AllExpenseLedgers.Checked = True Then
                ' A False return ends the whole run through Exit Sub. Finally still restores
                ' Excel, but the form stays open.
                If ExpenseLedgers_ToSheet(Nothing, Nothing, "Exp_Led_All") = False Then Exit Sub
                SheetsMade += 1
            End If
            ' Choices has 21 rows, so GetUpperBound(0) is 20.
            For i As Integer = 0 To Choices.GetUpperBound(0)
                If CType(Choices(i, 0), CheckBox).Checked = False Then Continue For
                ' For the Chk_BW_Both row this passes "($IsBillWiseOn = ? Or $IsBillWiseOn = ?)",
                ' {"Yes", "No"} and the name "Exp_Led_BillWise_Both".
                If ExpenseLedgers_ToSheet(CStr(Choices(i, 1)), CType(Choices(i, 2), Object()), "Exp_Led_" & Choices(i, 3)) = False Then Exit Sub
                SheetsMade += 1
            Next
            If SheetsMade = 0 Then
                ' Redraws are turned on before the message box so Excel repaints behind it.
                ' Finally sets the value again anyway.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_IndexSheet.Checked = True Then
                Try
                    ' Runs only after all result sheets exist. Its errors are ignored so they
                    ' don't discard the sheets already made.
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ' Any other exception stops the loop where it occurred, and sheets made before it
            ' remain.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            WINCER_PF.processThread.Close()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' This line is also reached after the Catch above, so the form closes if any sheet was
        ' made before an error. The Exit Sub paths skip it.
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the expense ledgers meeting Condition (all of them when Nothing), whose "?" marks take
    ''' Values in order, from the accounting system's ODBC source onto a new sheet. Returns False
    ''' when the accounting system cannot be reached.
    ''' </summary>
    Private Function ExpenseLedgers_ToSheet(Condition As String, Values As Object(), SheetName As String) As Boolean
        Dim StrExpFlds As String = Nothing
        ' Or evaluates both sides, so TCAAT_DisplayFldList must be non-null even when Default is
        ' chosen. ByDefault gates every later step that assumes the fixed 20-column layout.
        Dim ByDefault As Boolean = (Rb_Display_Flds.Checked = False Or TCAAT_DisplayFldList.Count = 0)
        If ByDefault = True Then
            ' Position matters: field 4, $OpeningBalance, is column D, and field 9,
            ' $_PrevQuarterBalance, is I. Fields 11 to 13 (the three Is… settings) are K to M, and
            ' fields 17 to 20 (the tax aliases) are Q to T. These match the Headers array and the
            ' ranges used below.
            StrExpFlds = "$Name,$Parent,$_PrimaryGroup,$OpeningBalance,$_ClosingBalance,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$AlteredOn,$IsBillWiseOn,$IsCostCentresOn,$IsTDSExpense,$$Alias,$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"
        Else
            ' Items are joined in list order with no spaces; for example {"$Name", "$Parent"}
            ' gives "$Name,$Parent".
            StrExpFlds = String.Join(",", TCAAT_DisplayFldList.Cast(Of Object).Select(Function(f) f.ToString))
        End If
        WINCER_PF.processThread.Show("Loading Expense Ledgers Results...Please Wait")
        GFName = "Expense Ledgers"
        ' In VB an empty string equals Nothing, so "" also means no where clause and no values.
        ' Opening balance non-zero gives "… from LedgerUnderExpensesGroup where $OpeningBalance <>
        ' ?" with {0}.
        If Not QueryMaster_ToNewSheet("Select " & StrExpFlds & " from LedgerUnderExpensesGroup" & If(Condition = Nothing, "", " where " & Condition),
                                      If(Condition = Nothing, {}, Values), SheetName) Then Return False

        Try
            ' Strips "$" from the field names in row 1, so "$$Alias" becomes "Alias".
            Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            If ByDefault = True Then
                Dim Headers As String() = {"Ledger Name", "Parent Group", "Primary Group", "Opening Balance", "Closing Balance", "This Year Balance", "Prev. Year Balance", "This Quarter Balance", "Prev. Quarter Balance", "Altered On", "Is Bill-Wise On", "Is CostCentres On", "Is TDS Expense", "Alias", "HSNDescription", "HSNCode", "IGST", "CGST", "SGST", "Cess"}
                For iCol As Integer = 0 To Headers.Length - 1
                    ' With the default fields these labels overwrite row 1 by position, so the "$"
                    ' stripping above only shows on Display Fields sheets.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iCol + 1).Value = Headers(iCol)
                Next
                ' Settings that come back as logical numbers read Yes or No, as on the Master Info
                ' sheet: K to M hold the three settings.
                For Each Pair As String() In {New String() {"1", "Yes"}, New String() {"-1", "Yes"}, New String() {"0", "No"}}
                    ' Whole-cell matching changes only cells that are exactly 1, -1 or 0. Row
                    ' 1048576 is the last row of a worksheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("K2:M1048576").Replace(What:=Pair(0), Replacement:=Pair(1), LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Next
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        ' Selecting row 2 before freezing keeps row 1 in view while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

        ' Only A2 is tested. When it is empty the sheet keeps just the message, and number
        ' formats, the filter and column renaming are skipped.
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
            Globals.ThisAddIn.Application.ActiveSheet.Cells.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
        Else
            If ByDefault = True Then
                Try
                    ' As on the Master Info sheet: D to I hold the balances, Q to T the tax rates.
                    For Each Cols As String In {"D:I", "Q:T"}
                        ' Applied only to the fixed layout, because chosen display fields can put
                        ' other data in these columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Cols).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Cols).Style = "Comma"
                    Next
                Catch ex As Exception
                End Try
            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
        End If
        ' Runs after values and styles are final, so widths fit the finished text, including "No
        ' Records Found".
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Try
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        'TCAAT Activity log code
        Try
            Dim ConditionToDisplay As String = "All Expense Ledgers"
            If Condition <> Nothing Then
                ConditionToDisplay = Condition
                For Each Value As Object In Values
                    ' Each value fills the first remaining "?". Strings are quoted and numbers are
                    ' not, so {"Yes", "No"} turns the Both condition into "($IsBillWiseOn = 'Yes'
                    ' Or $IsBillWiseOn = 'No')".
                    Dim Mark As Integer = ConditionToDisplay.IndexOf("?")
                    ConditionToDisplay = ConditionToDisplay.Substring(0, Mark) & If(TypeOf Value Is String, "'" & CStr(Value) & "'", CStr(Value)) & ConditionToDisplay.Substring(Mark + 1)
                Next
            End If
            ' The log globals are set after these two calls and before TCAAT_AddTo_Table(1), which
            ' runs once per sheet made.
            EmptyAuditLogVariables()
            GetCompanyName()
            GFName = "Expense Ledgers"
            ALgReActualFuncName = "Expense Ledgers"
            ALgReFirstFld = gReFirstFld
            ALgReCondtoDisp = ConditionToDisplay
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "Expense Ledgers"
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        ' True is returned even when a wrapped step failed. An exception from an unwrapped
        ' formatting line instead reaches Btn_OK_Click's Catch.
        Return True
    End Function

End Class
