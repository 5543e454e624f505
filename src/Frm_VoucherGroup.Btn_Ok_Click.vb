' Btn_Ok_Click walks a table of check boxes. For each ticked row it builds a one-placeholder
' condition and calls Ledger_Groups, which queries the Groups table into a new sheet, formats the
' balance columns and writes an activity log entry. The display field list and the audit log
' variables are shared with the rest of the add-in. Each Ledger_Groups call starts the progress
' bar, and the caller's Finally ends it and restores Excel's screen updating and alerts.
Imports Microsoft.Office.Interop

Partial Public Class Frm_VoucherGroup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box: each box lists the ledger groups whose field compares with 0 as
    ''' its label says (= 0, &lt;&gt; 0, &gt; 0, &lt; 0), and All Ledger Groups lists every group,
    ''' with the default columns or the ones chosen in Display Fields.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Box, field tested, comparison, sheet name.
        Dim Filters As Object(,) = {{Chk_OpEqual, "$_OpeningBalance", "=", "Grp_OpBal_Eq0"}, {Chk_OpGreater, "$_OpeningBalance", "<>", "Grp_OpBal_NotEq0"},
                                    {Chk_OPGr0, "$_OpeningBalance", ">", "Grp_OpBal_Gr0"}, {Chk_OPLT0, "$_OpeningBalance", "<", "Grp_OpBal_Ls0"},
                                    {Chk_ClEqual, "$_ClosingBalance", "=", "Grp_ClBal_Eq0"}, {Chk_ClGreater, "$_ClosingBalance", "<>", "Grp_ClBal_NotEq0"},
                                    {Chk_CPGr0, "$_ClosingBalance", ">", "Grp_ClBal_Gr0"}, {Chk_CPLT0, "$_ClosingBalance", "<", "Grp_ClBal_Ls0"},
                                    {Chk_DOB_Equal, "$_DebitOpeningBalance", "=", "Grp_DrOpBal_Eq0"}, {Chk_DOB_Greater, "$_DebitOpeningBalance", "<>", "Grp_DrOpBal_NotEq0"},
                                    {Chk_DCB_Equal, "$_DebitClosingBalance", "=", "Grp_DrClBal_Eq0"}, {Chk_DCB_Greater, "$_DebitClosingBalance", "<>", "Grp_DrClBal_NotEq0"},
                                    {Chk_DR_Equal, "$_DebitTotals", "=", "Grp_DrTotals_Eq0"}, {Chk_DR_Greater, "$_DebitTotals", "<>", "Grp_DrTotals_NotEq0"},
                                    {Chk_Cr_Equal, "$_CreditTotals", "=", "Grp_CrTotals_Eq0"}, {Chk_Cr_Greater, "$_CreditTotals", "<>", "Grp_CrTotals_NotEq0"},
                                    {Chk_CrOpBal_Equal, "$_CreditOpeningBalance", "=", "Grp_CrOpBal_Eq0"}, {Chk_CrOpBal_Greater, "$_CreditOpeningBalance", "<>", "Grp_CrOpBal_NotEq0"},
                                    {Chk_CrClsBal_Equal, "$_CreditClosingBalance", "=", "Grp_CrClBal_Eq0"}, {Chk_CrClsBal_Greater, "$_CreditClosingBalance", "<>", "Grp_CrClBal_NotEq0"},
                                    {Chk_CashInflow_Equal, "$_CashInFlow", "=", "Grp_CashIn_Eq0"}, {Chk_CashInflow_greater, "$_CashInFlow", "<>", "Grp_CashIn_NotEq0"},
                                    {Chk_CashOutflow_Equal, "$_CashOutFlow", "=", "Grp_CashOut_Eq0"}, {Chk_CashOutflow_Gretaer, "$_CashOutFlow", "<>", "Grp_CashOut_NotEq0"},
                                    {Chk_Over_Equal, "$_OverdueBills", "=", "Grp_Overdue_Eq0"}, {Chk_Over_Greater, "$_OverdueBills", "<>", "Grp_Overdue_NotEq0"},
                                    {Chk_AllLedgerGroups, Nothing, Nothing, "Grp_All"}}
        ' Counts the sheets made. It decides both the "select at least one option" message and
        ' whether the form closes at the end.
        Dim SheetsMade As Integer = 0
        ' Checked before screen updating and alerts are switched off, so this early exit leaves
        ' Excel's settings untouched.
        If Rb_Display_Flds.Checked = True AndAlso TCAAT_DisplayFldList.Count = 0 Then
            MessageBox.Show("Please select the fields to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The table has 27 rows, so i runs from 0 to 26, and sheets are made in table order.
            For i As Integer = 0 To Filters.GetUpperBound(0)
                If CType(Filters(i, 0), CheckBox).Checked = False Then Continue For
                Dim Condition As String = Nothing
                ' Row 1, for example, gives "$_OpeningBalance <> ?". In the All Ledger Groups row
                ' column 1 is Nothing, so Condition stays Nothing and the query has no where
                ' clause.
                If Filters(i, 1) IsNot Nothing Then Condition = Filters(i, 1) & " " & Filters(i, 2) & " ?"
                ' Exit Sub still runs Finally, but it skips the Close after End Try. The form
                ' therefore stays open, and any sheets made earlier in the loop remain.
                If Ledger_Groups(Condition, Filters(i, 3)) = False Then Exit Sub
                SheetsMade += 1
            Next
            ' Screen updating is also restored in Finally, so setting it here only affects the
            ' time while the message box is shown.
            If SheetsMade = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_IndexSheet.Checked = True Then
                ' An error here is ignored, so the sheets already made still count and the form
                ' still closes.
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ' An error after at least one sheet has been made still leaves SheetsMade above zero,
            ' so the form closes after the message.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Finally runs on every exit path, including the Exit Sub calls inside the Try.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the ledger groups meeting Condition (all groups when Nothing; its one "?" is 0) from the
    ''' accounting system's ODBC source onto a new sheet named SheetName, balances in Comma style,
    ''' and logs the run. Returns False when the accounting system cannot be reached.
    ''' </summary>
    Private Function Ledger_Groups(Condition As String, SheetName As String) As Boolean
        Dim FieldDetails As String = Nothing
        If Rb_Display_Flds.Checked = True Then
            ' The chosen fields are joined with commas and go into the select list exactly as
            ' stored.
            FieldDetails = String.Join(",", TCAAT_DisplayFldList.ToArray())
        Else
            FieldDetails = "$Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_GrandParent as [Grand Parent], " &
                           "$_OpeningBalance as [Opening Balance], $_ClosingBalance as [Closing Balance], $_DebitOpeningBalance as [Debit Opening Balance], " &
                           "$_DebitTotals as [Debit Totals], $_DebitClosingBalance as [Debit Closing Balance], $_CreditOpeningBalance as [Credit Opening Balance], " &
                           "$_CreditTotals as [Credit Totals], $_CreditClosingBalance as [Credit Closing Balance], $_OverdueBills as [Overdue Bills], " &
                           "$_CashInFlow as [Cash InFlow], $_CashOutFlow as [Cash OutFlow], $_ThisYearBalance as [This Year Balance], " &
                           "$_PrevYearBalance as [Previous Year Balance], $_ThisQuarterBalance as [This Quarter Balance], $_PrevQuarterBalance as [Previous Quarter Balance], " &
                           "$CreatedDate as [Created On], $CreatedBy as [Created By], $AlteredOn as [Altered On], $AlteredBy as [Altered By]"
        End If
        STartProgressBar()
        ' The single "?" is bound to the one parameter, 0, and an empty array is passed when there
        ' is no condition. For example: "Select … from Groups where $_ClosingBalance > ?" with
        ' {0}.
        If Not QueryMaster_ToNewSheet("Select " & FieldDetails & " from Groups" & If(Condition = Nothing, "", " where " & Condition),
                                      If(Condition = Nothing, {}, {CObj(0)}), SheetName) Then Return False
        ' Passes the header texts of the balance columns. With Display Fields, only chosen columns
        ' whose aliases match these texts are among those named.
        Format_QueryMasterSheet({"Opening Balance", "Closing Balance", "Debit Opening Balance", "Debit Totals", "Debit Closing Balance",
                                 "Credit Opening Balance", "Credit Totals", "Credit Closing Balance", "Cash InFlow", "Cash OutFlow", "This Year Balance",
                                 "Previous Year Balance", "This Quarter Balance", "Previous Quarter Balance"})

        'TCAAT Activity log code
        Try
            ' Called before any log field is set, so every field it resets is then filled with
            ' this run's values.
            EmptyAuditLogVariables()
            GFName = "Ledger Groups"
            GetCompanyName()
            ALgReActualFuncName = "Ledger Groups"
            ALgReFirstFld = gReFirstFld
            ' Example: "$_OpeningBalance = ?" is logged as "$_OpeningBalance = 0", and no
            ' condition is logged as "All".
            ALgReSecFld = If(Condition = Nothing, "All", Condition.Replace("?", "0"))
            ' Read after the query call, so these record the workbook and sheet that are active at
            ' that point.
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "Ledger Groups"
            ' Logging errors are swallowed, so a failed log entry never changes the True result.
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        'log code ends
        Return True
    End Function

End Class
