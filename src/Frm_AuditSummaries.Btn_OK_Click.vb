' Produces the audit summary reports the user ticks, each as its own worksheet, from one button
' click. The click handler first checks that at least one report box is ticked and turns off Excel
' screen updating and alerts. It then builds the ledger list and calls each ticked report through
' RunSummary, which shows the report's message, runs the report and records the sheet the report
' leaves active in ShtArrangement. An error in one report is swallowed so the later reports still
' run. The list then sets the final sheet order, and DeleteSheet removes helper sheets.
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every ticked summary on its own sheet, as the Audit Summarise report does: the ledger
    ''' list sheet first (ListOfLedgers, for the parent and group lookups), then each report, its
    ''' sheet noted in ShtArrangement; the "Ledgers" summaries run on the voucher sheet their
    ''' voucher report has just made. At the end the lookup sheet goes, the sheets are put in
    ''' report order and the index sheet is added when asked for.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Clearing the list keeps sheets from an earlier click out of the reordering and the
        ' report list.
        ShtArrangement.Clear()
        Dim Reports() As CheckBox = {Chk_TransactionSummary, Chk_LedgerVoucherSummary, Chk_ExpenseLedgerVoucherSummary,
            Chk_ExpLedgerVoucherColumnar, Chk_LedgerVch_Revenue, Chk_LedgerVch_RevenueColumnar, Chk_LS_BankTransactions,
            Chk_BankTrans_Ledgers, Chk_LS_CashTransactions, Chk_CashTrans_Ledgers, Chk_LS_CashBankTransactions, Chk_CashBankTrans_Ledgers,
            Chk_LS_SalesRegisters, Chk_LS_SalesRegistersLedgers, Chk_LS_PurchaseRegisters, Chk_LS_PurchaseRegistersLedgers, Chk_LS_JournalRegisters,
            Chk_JournalRegisterColumnar}
        ' Only the report boxes count here; ticking only the MVF or index-sheet option still shows
        ' this message.
        If Not Reports.Any(Function(c) c.Checked) Then
            MessageBox.Show("Please select at least any one to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' With alerts off, the sheet deletions below run without a confirmation prompt; both
            ' settings are restored after Me.Close, even after an error.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()
            ListOfLedgers()

            If Chk_TransactionSummary.Checked = True Then
                WINCER_PF.processThread.Show("Loading Transactions Summary reports...Please Wait")
                Try
                    TransactionsSummary()
                    ' This report is called directly, not through RunSummary, because it can add
                    ' two sheets: the summary, and the extract sheet when A1 does not say "No
                    ' Records Found".
                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    ' CStr of an empty A1 gives an empty string, so extraction still runs.
                    If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value) <> "No Records Found" Then
                        If Chk_TS_MVF.Checked = True Then
                            Extract_TransactionSummaryWithMVF()
                            TransactionLogicWithMVF()
                        Else
                            Extract_TransactionSummary()
                        End If
                        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    End If
                Catch ex As Exception
                End Try
                ' The progress bar is closed whether the report succeeded or failed.
                EndProgressBar()
            End If
            If Chk_LedgerVoucherSummary.Checked = True Then
                RunSummary("Loading Ledger Voucher Summary reports...Please Wait", AddressOf LedgerVoucherSummary)
            End If
            If Chk_ExpenseLedgerVoucherSummary.Checked = True Then
                RunSummary("Loading Expense Ledger Voucher Summary reports...Please Wait", AddressOf LedgerVoucherSummary_Expenses)
            End If
            If Chk_ExpLedgerVoucherColumnar.Checked = True Then
                ' Sht2Delete is reset so DeleteSheet removes only a helper sheet that this report
                ' sets; if it sets none, DeleteSheet returns at its empty check.
                Sht2Delete = Nothing
                RunSummary("Loading Ledger Voucher Expense Summary Columnar reports...Please Wait", AddressOf ExtractTab_Code)
                DeleteSheet(Sht2Delete)
            End If
            If Chk_LedgerVch_Revenue.Checked = True Then
                RunSummary("Loading Revenue Ledger Voucher Summary reports...Please Wait", AddressOf LedgerVoucherSummary_Revenue)
            End If
            If Chk_LedgerVch_RevenueColumnar.Checked = True Then
                Sht2Delete = Nothing
                RunSummary("Loading Ledger Voucher Revenue Summary Columnar reports...Please Wait", AddressOf ExtractTab_Code4Revenue)
                DeleteSheet(Sht2Delete)
            End If
            ' The voucher report runs when either box is ticked because the Ledgers step works on
            ' its sheet. With only the Ledgers box ticked, both steps run and both sheets are
            ' recorded.
            If Chk_LS_BankTransactions.Checked = True Or Chk_BankTrans_Ledgers.Checked = True Then
                RunSummary("Loading Bank Transactions...Please Wait", AddressOf BankTransactions)
                If Chk_BankTrans_Ledgers.Checked = True Then RunSummary("Loading Bank Transactions - Ledgers...Please Wait", AddressOf Extract_BankTransactionSummary)
            End If
            If Chk_LS_CashTransactions.Checked = True Or Chk_CashTrans_Ledgers.Checked = True Then
                RunSummary("Loading Cash Transactions...Please Wait", AddressOf CashTransactions)
                If Chk_CashTrans_Ledgers.Checked = True Then RunSummary("Loading Cash Transactions - Ledgers...Please Wait", AddressOf Extract_CashTransactionSummary)
            End If
            If Chk_LS_CashBankTransactions.Checked = True Or Chk_CashBankTrans_Ledgers.Checked = True Then
                RunSummary("Loading Cash & Bank Transactions...Please Wait", AddressOf CashBankTransactions)
                If Chk_CashBankTrans_Ledgers.Checked = True Then RunSummary("Loading Cash & Bank Transactions - Ledgers...Please Wait", AddressOf Extract_CashBankTransactionSummary)
            End If
            If Chk_LS_SalesRegisters.Checked = True Or Chk_LS_SalesRegistersLedgers.Checked = True Then
                RunSummary("Loading Sales Register...Please Wait", AddressOf Sales_ExtractNewLogic)
                If Chk_LS_SalesRegistersLedgers.Checked = True Then RunSummary("Loading Sales Register - Ledgers...Please Wait", AddressOf Extract_OnlySales)
            End If
            If Chk_LS_PurchaseRegisters.Checked = True Or Chk_LS_PurchaseRegistersLedgers.Checked = True Then
                RunSummary("Loading Purchase Register...Please Wait", AddressOf Purchase_ExtractNewLogic)
                If Chk_LS_PurchaseRegistersLedgers.Checked = True Then RunSummary("Loading Purchase Register - Ledgers...Please Wait", AddressOf Extract_OnlyPurchase)
            End If
            ' One box runs both journal steps.
            If Chk_LS_JournalRegisters.Checked = True Then
                RunSummary("Loading Journal Register...Please Wait", AddressOf Journal_ExtractNewLogic)
                RunSummary("Loading Journal Register - Ledgers...Please Wait", AddressOf Extract_OnlyJournal)
            End If
            If Chk_JournalRegisterColumnar.Checked = True Then
                RunSummary("Loading Journal Register - Columnar...Please Wait", AddressOf JournalRegisterColumnar)
                RunSummary("Loading Journal Register - Columnar...Please Wait", AddressOf JournalReg_Columnar)
            End If

            ' An unset name makes DeleteSheet do nothing.
            DeleteSheet(Deleted_ShtName1)
            ' The sheets are moved to the front in the order the reports ran.
            For i As Integer = ShtArrangement.Count - 1 To 0 Step -1
                Try
                    ' Each sheet is moved to position 1, working from the last name to the first.
                    ' For [A, B, C], C moves first, then B goes before it, then A, which gives A,
                    ' B, C. A name whose sheet no longer exists throws and is skipped.
                    Globals.ThisAddIn.Application.Sheets(ShtArrangement(i).ToString).Move(Before:=Globals.ThisAddIn.Application.Sheets(1))
                Catch ex As Exception
                End Try
            Next
            ' A sheet named "Sheet1" is removed if one exists; otherwise the error is ignored.
            DeleteSheet("Sheet1")
            ShowReportsMade(ShtArrangement, Chk_IndexSheet.Checked, "Successfully Imported the Audit Summarise Records.")
        Catch ex As Exception
            ' An error here skips the remaining reports, but the form still closes and the Excel
            ' settings are restored below.
            EndProgressBar()
        End Try
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>One report of Btn_OK_Click: its message, the report, and its sheet noted in order.</summary>
    Private Sub RunSummary(ByVal Message As String, ByVal Report As Action)
        WINCER_PF.processThread.Show(Message)
        Try
            Report()
            Dim ShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Nothing is added if the report fails before creating its sheet, because the error
            ' skips this line. If the report leaves an already recorded sheet active, the Contains
            ' check prevents a duplicate entry.
            If Not ShtArrangement.Contains(ShtName) Then ShtArrangement.Add(ShtName)
        Catch ex As Exception
        End Try
        ' Runs after success or failure so the bar never stays open.
        EndProgressBar()
    End Sub

    ''' <summary>Deletes a helper sheet if there is one of that name.</summary>
    Private Sub DeleteSheet(ByVal ShtName As String)
        ' Callers may pass Sht2Delete or Deleted_ShtName1 unset.
        If String.IsNullOrEmpty(ShtName) Then Exit Sub
        Try
            ' Alerts are turned off again because a report may have switched them back on.
            ' Deleting a sheet that does not exist throws, and the error is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(ShtName).Delete()
        Catch ex As Exception
        End Try
    End Sub

End Class
