' Btn_OK_Click walks a table that pairs each check box with a ledger field, a comparison and a
' sheet name. For each ticked box it calls List_Of_Ledgers, which builds a SELECT on Ledger whose
' one "?" is bound to 0, loads it onto a new sheet, formats the amount columns and writes an
' activity-log entry. Columns are a fixed default list, or the entries in TCAAT_DisplayFldList
' when Display Fields is chosen. Screen updating and alerts stay off during the run and are
' restored in Finally. The form closes only when at least one sheet was made.
Imports Microsoft.Office.Interop

Partial Public Class Frm_Ledgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box: each box lists the ledgers whose field compares with 0 as its
    ''' label says (= 0, &lt;&gt; 0, &gt; 0, &lt; 0), and All List of Ledgers lists every ledger,
    ''' with the default columns or the ones chosen in Display Fields.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Box, field tested, comparison, sheet name.
        Dim Filters As Object(,) = {{Chk_OpEqual, "$OpeningBalance", "=", "Led_OpBal_Eq0"}, {Chk_OpGreater, "$OpeningBalance", "<>", "Led_OpBal_NotEq0"},
                                    {Chk_OPGr0, "$OpeningBalance", ">", "Led_OpBal_Gr0"}, {Chk_OPLT0, "$OpeningBalance", "<", "Led_OpBal_Ls0"},
                                    {Chk_ClEqual, "$_ClosingBalance", "=", "Led_ClBal_Eq0"}, {Chk_ClGreater, "$_ClosingBalance", "<>", "Led_ClBal_NotEq0"},
                                    {Chk_CPGr0, "$_ClosingBalance", ">", "Led_ClBal_Gr0"}, {Chk_CPLT0, "$_ClosingBalance", "<", "Led_ClBal_Ls0"},
                                    {Chk_OAV_Equal, "$_OnAccountValue", "=", "Led_OnAcc_Eq0"}, {Chk_OAV_Greater, "$_OnAccountValue", "<>", "Led_OnAcc_NotEq0"},
                                    {Chk_CrL_Equal, "$CreditLimit", "=", "Led_CrLimit_Eq0"}, {Chk_CrL_Greater, "$CreditLimit", "<>", "Led_CrLimit_NotEq0"},
                                    {Chk_CIF_Equal, "$_CashInFlow", "=", "Led_CashIn_Eq0"}, {Chk_CIF_Greater, "$_CashInFlow", "<>", "Led_CashIn_NotEq0"},
                                    {Chk_COF_Equal, "$_CashOutFlow", "=", "Led_CashOut_Eq0"}, {Chk_COF_Greater, "$_CashOutFlow", "<>", "Led_CashOut_NotEq0"},
                                    {Chk_TYB_Equal, "$_ThisYearBalance", "=", "Led_ThisYr_Eq0"}, {Chk_TYB_Greater, "$_ThisYearBalance", "<>", "Led_ThisYr_NotEq0"},
                                    {Chk_PYB_Equal, "$_PrevYearBalance", "=", "Led_PrevYr_Eq0"}, {Chk_PYB_Greater, "$_PrevYearBalance", "<>", "Led_PrevYr_NotEq0"},
                                    {Chk_AllLedgers, Nothing, Nothing, "Led_All"}}
        ' Counts the sheets made, so a count of zero after the loop means no box was ticked.
        Dim SheetsMade As Integer = 0
        ' Without this check, Display Fields with no chosen fields would build "Select  from
        ' Ledger".
        If Rb_Display_Flds.Checked = True AndAlso TCAAT_DisplayFldList.Count = 0 Then
            MessageBox.Show("Please select the fields to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Rows run in table order, so sheets are created in that order. GetUpperBound(0) is 20
            ' for the 21 rows.
            For i As Integer = 0 To Filters.GetUpperBound(0)
                If CType(Filters(i, 0), CheckBox).Checked = False Then Continue For
                Dim Condition As String = Nothing
                ' For example, the Chk_OPGr0 row gives "$OpeningBalance > ?". The Chk_AllLedgers
                ' row has Nothing as its field, so Condition stays Nothing and no WHERE clause is
                ' added.
                If Filters(i, 1) IsNot Nothing Then Condition = Filters(i, 1) & " " & Filters(i, 2) & " ?"
                ' A False result ends the whole run, and sheets made before it remain. Exit Sub
                ' inside Try still runs Finally but skips the Close below, so the form stays open.
                If List_Of_Ledgers(Condition, Filters(i, 3)) = False Then Exit Sub
                SheetsMade += 1
            Next
            If SheetsMade = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_IndexSheet.Checked = True Then
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' The zero-sheet and failed-load exits return before this line, so the form is left open
        ' for another try.
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the ledgers meeting Condition (all ledgers when Nothing; its one "?" is 0) from the
    ''' accounting system's ODBC source onto a new sheet named SheetName, balances in Comma style,
    ''' and logs the run. Returns False when the accounting system cannot be reached.
    ''' </summary>
    Private Function List_Of_Ledgers(Condition As String, SheetName As String) As Boolean
        Dim FieldDetails As String = Nothing
        If Rb_Display_Flds.Checked = True Then
            ' Each chosen entry is joined with commas and used as written as a select item.
            FieldDetails = String.Join(",", TCAAT_DisplayFldList.ToArray())
        Else
            FieldDetails = "$Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $OpeningBalance as [Opening Balance], " &
                           "$_ClosingBalance as [Closing Balance], $_OnAccountValue as [On Account Value], $_CashInFlow as [Cash InFlow], " &
                           "$_CashOutFlow as [Cash OutFlow], $_ThisYearBalance as [This Year Balance], $_PrevYearBalance as [Previous Year Balance], " &
                           "$_ThisQuarterBalance as [This Quarter Balance], $_PrevQuarterBalance as [Previous Quarter Balance], $CreditLimit as [Credit Limit], " &
                           "$CreatedDate as [Created On], $CreatedBy as [Created By], $AlteredOn as [Altered On], $AlteredBy as [Altered By]"
        End If
        STartProgressBar()
        ' With a condition, the one-element array binds 0 to the single "?". For example, a ticked
        ' Chk_CrL_Greater gives "... from Ledger where $CreditLimit <> ?" with 0 bound. Condition
        ' = Nothing is also True for an empty string, and in that case the array is empty.
        If Not QueryMaster_ToNewSheet("Select " & FieldDetails & " from Ledger" & If(Condition = Nothing, "", " where " & Condition),
                                      If(Condition = Nothing, {}, {CObj(0)}), SheetName) Then Return False
        ' Only the amount headers are passed. Name, group, date and user columns keep their loaded
        ' format.
        Format_QueryMasterSheet({"Opening Balance", "Closing Balance", "On Account Value", "Cash InFlow", "Cash OutFlow", "This Year Balance",
                                 "Previous Year Balance", "This Quarter Balance", "Previous Quarter Balance", "Credit Limit"})

        'TCAAT Activity log code
        Try
            EmptyAuditLogVariables()
            GFName = "List of Ledgers"
            GetCompanyName()
            ALgReActualFuncName = "List of Ledgers"
            ALgReFirstFld = gReFirstFld
            ' The log stores "All" or the condition with 0 put in for "?", e.g. "$_CashInFlow =
            ' 0".
            ALgReSecFld = If(Condition = Nothing, "All", Condition.Replace("?", "0"))
            ' Workbook and sheet names are read from whatever is active after the load and
            ' formatting.
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "List of Ledgers"
            ' Logging errors are swallowed, so a logging failure does not change the True result.
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        'log code ends
        Return True
    End Function

End Class
