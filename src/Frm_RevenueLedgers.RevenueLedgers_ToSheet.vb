' Builds Excel sheets of revenue ledgers from the accounting system when OK is pressed.
' Btn_OK_Click goes through the ticked boxes and calls RevenueLedgers_ToSheet once per box. Each
' call queries ListofAllLedgers with the revenue condition plus at most one comparison, puts the
' rows on a sheet, formats it and writes an activity-log entry. Screen updating and alerts stay
' off for the whole run and are restored in Finally. Every step after the query works on
' ActiveSheet, so it relies on the filled sheet being the active one.
Imports Microsoft.Office.Interop

Partial Public Class Frm_RevenueLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box, each holding the ledgers of the revenue groups (the condition set
    ''' in Load) whose amount compares with zero as the box says: "All Revenue Ledgers" lists them
    ''' all. The columns are those of Frm_MasterInfo's Revenue Ledgers, or the fields chosen under
    ''' Display Fields.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Box, ledger field, comparison with zero, sheet name part. The boxes are in the form's
        ' order: opening, closing, on account, credit limit, cash in and out, this and last year.
        Dim Choices As Object(,) = {{Chk_OpEqual, "$OpeningBalance", "=", "OpBal_Zero"}, {Chk_OpGreater, "$OpeningBalance", "<>", "OpBal_NonZero"},
                                    {Chk_OPGr0, "$OpeningBalance", ">", "OpBal_Positive"}, {Chk_OPLT0, "$OpeningBalance", "<", "OpBal_Negative"},
                                    {Chk_ClEqual, "$_ClosingBalance", "=", "ClBal_Zero"}, {Chk_ClGreater, "$_ClosingBalance", "<>", "ClBal_NonZero"},
                                    {Chk_CPGr0, "$_ClosingBalance", ">", "ClBal_Positive"}, {Chk_CPLT0, "$_ClosingBalance", "<", "ClBal_Negative"},
                                    {Chk_OAV_Equal, "$_OnAccountValue", "=", "OnAccount_Zero"}, {Chk_OAV_Greater, "$_OnAccountValue", "<>", "OnAccount_NonZero"},
                                    {Chk_CrL_Equal, "$CreditLimit", "=", "CreditLimit_Zero"}, {Chk_CrL_Greater, "$CreditLimit", "<>", "CreditLimit_NonZero"},
                                    {Chk_CIF_Equal, "$_CashInFlow", "=", "CashIn_Zero"}, {Chk_CIF_Greater, "$_CashInFlow", "<>", "CashIn_NonZero"},
                                    {Chk_COF_Equal, "$_CashOutFlow", "=", "CashOut_Zero"}, {Chk_COF_Greater, "$_CashOutFlow", "<>", "CashOut_NonZero"},
                                    {Chk_TYB_Equal, "$_ThisYearBalance", "=", "ThisYear_Zero"}, {Chk_TYB_Greater, "$_ThisYearBalance", "<>", "ThisYear_NonZero"},
                                    {Chk_PYB_Equal, "$_PrevYearBalance", "=", "PrevYear_Zero"}, {Chk_PYB_Greater, "$_PrevYearBalance", "<>", "PrevYear_NonZero"}}
        ' Counts the sheets produced. The count decides whether the "select at least one option"
        ' message appears and whether the form closes at the end.
        Dim SheetsMade As Integer = 0
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()
            If Chk_AllLedgers.Checked = True Then
                ' A False result means the accounting system could not be reached. Exit Sub still
                ' runs Finally but skips the closing line, so the form stays open and any sheets
                ' already made are kept.
                If RevenueLedgers_ToSheet(Nothing, "Revn_All_Ledgers") = False Then Exit Sub
                SheetsMade += 1
            End If
            ' Example: when Chk_ClGreater is ticked, its row builds the condition
            ' "$_ClosingBalance <> ?" and the sheet name "Revn_ClBal_NonZero".
            For i As Integer = 0 To Choices.GetUpperBound(0)
                If CType(Choices(i, 0), CheckBox).Checked = False Then Continue For
                ' The zero is passed as a parameter of the query.
                If RevenueLedgers_ToSheet(Choices(i, 1) & " " & Choices(i, 2) & " ?", "Revn_" & Choices(i, 3)) = False Then Exit Sub
                SheetsMade += 1
            Next
            ' No box was ticked, so nothing was loaded. Screen updating is turned back on before
            ' the message so Excel redraws. Exit Sub skips the index sheet and the close, so the
            ' user can pick again.
            If SheetsMade = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Errors from the index sheet are swallowed, so they cannot keep the form from
            ' closing.
            If Chk_IndexSheet.Checked = True Then
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ' SheetsMade keeps the count reached before the error, so the form still closes if
            ' earlier sheets were made.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Each RevenueLedgers_ToSheet call shows this progress window, but it is closed only
            ' here, once, after the last sheet.
            WINCER_PF.processThread.Close()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the revenue ledgers meeting Condition (all of them when Nothing, else one comparison
    ''' whose "?" takes zero) from the accounting system's ODBC source onto a new sheet. Returns
    ''' False when the accounting system cannot be reached.
    ''' </summary>
    Private Function RevenueLedgers_ToSheet(Condition As String, SheetName As String) As Boolean
        Dim fields As String = Nothing
        ' The fixed column list is used unless Display Fields is selected and its list has
        ' entries. The same flag later decides the header rewrite and the number styles.
        Dim ByDefault As Boolean = (Rb_Display_Flds.Checked = False Or TCAAT_DisplayFldList.Count = 0)
        If ByDefault = True Then
            fields = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group],$OpeningBalance as [Opening Balance], $_ClosingBalance as [Closing Balance],$_OnAccountValue as [On Account Value], $_CashInFlow as [Cash InFlow], $_CashOutFlow as [Cash OutFlow],$_ThisYearBalance as [This Year Balance], $_PrevYearBalance as [Previous Year Balance], $_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance], $AlteredOn as [Altered On],$AlteredBy,$CreditLimit as [Credit Limit],$CreatedDate,$CreatedOn,$$Alias,$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"
        Else
            ' Chosen fields are joined without aliases, so their headers stay the raw field names
            ' minus the "$" stripped from row 1.
            fields = String.Join(",", TCAAT_DisplayFldList.Cast(Of Object).Select(Function(f) f.ToString))
        End If
        WINCER_PF.processThread.Show("Loading Revenue Ledgers Results...Please Wait")
        GFName = "Revenue Ledgers"
        ' With "$_ClosingBalance <> ?" the query ends "Where <revenue condition> And
        ' $_ClosingBalance <> ?" and gets the parameter array {0}. With Nothing, or an empty
        ' string, which VB treats as equal to Nothing, there is no And clause and no parameters. A
        ' failed load returns before any formatting or logging.
        If Not QueryMaster_ToNewSheet("Select " & fields & " from ListofAllLedgers Where " & FinalCond4RevenueLedgers & If(Condition = Nothing, "", " And " & Condition),
                                      If(Condition = Nothing, {}, {CObj(0)}), SheetName) Then Return False

        Try
            ' Strips "$" from the field names in row 1, so "$$Alias" becomes "Alias".
            Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            If ByDefault = True Then
                ' These headers overwrite row 1 by position, so their order and count (24) must
                ' match the default field list above.
                Dim Headers As String() = {"Name", "Parent", "Primary Group", "Opening Balance", "Closing Balance", "On Account Value", "Cash InFlow", "Cash OutFlow", "This Year Balance", "Previous Year Balance", "This Quarter Balance", "Previous Quarter Balance", "Altered On", "Altered By", "Credit Limit", "Created On", "Created By", "Alias", "HSNDescription", "HSNCode", "IGST", "CGST", "SGST", "Cess"}
                For iCol As Integer = 0 To Headers.Length - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iCol + 1).Value = Headers(iCol)
                Next
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        ' Selecting row 2 before FreezePanes keeps header row 1 in view while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

        ' An empty A2 means the query returned no rows. The sheet's contents are replaced by a
        ' single message, and the filter, number styles and column renaming are skipped.
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
            Globals.ThisAddIn.Application.ActiveSheet.Cells.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
        Else
            If ByDefault = True Then
                Try
                    ' As on the Master Info sheet: D to L hold the balances and cash flows, O the
                    ' credit limit and U to X the tax rates.
                    For Each Cols As String In {"D:L", "O:O", "U:X"}
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Cols).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Cols).Style = "Comma"
                    Next
                Catch ex As Exception
                End Try
            End If
            Try
                ' AutoFilter on the selection at A1 covers the contiguous data block around it.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
        End If
        ' This runs whether or not rows were found, so the message column is sized too.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Try
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        'TCAAT Activity log code
        Try
            ' The shared log variables are cleared, then filled for this sheet and passed to
            ' TCAAT_AddTo_Table. Any failure is swallowed, so logging cannot stop the load from
            ' returning True.
            EmptyAuditLogVariables()
            GetCompanyName()
            GFName = "Revenue Ledgers"
            ALgReActualFuncName = "Revenue Ledgers"
            ALgReFirstFld = gReFirstFld
            ' The logged condition shows the placeholder filled in, e.g. "$_ClosingBalance <> ?"
            ' is logged as "$_ClosingBalance <> 0".
            ALgReCondtoDisp = If(Condition = Nothing, "All Revenue Ledgers", Condition.Replace("?", "0"))
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ' This is read after HormoniseWorksheetName, so the log gets the sheet's final name.
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "Revenue Ledgers"
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        ' True makes the caller count this sheet, even one showing "No Records Found".
        Return True
    End Function

End Class
