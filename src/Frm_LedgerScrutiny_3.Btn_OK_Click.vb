' Runs the ledger scrutiny reports the user ticked on this form, then closes it. The OK handler
' first validates the custom period and checks that at least one report is ticked. It then loads
' cash-in-hand ledger names from a local ODBC data source into Chk_SelectLedger and selects them
' all. After that it runs each ticked report in a fixed order. Each report sits in its own Try, so
' a failure only ends the progress bar and the next report still runs. Screen updating and alerts
' in the host application stay off throughout and are turned back on when the OK or Cancel handler
' finishes. GetNewXMLFile is a separate helper that writes an XML string to a fixed file after
' dropping every line that holds a UDF tag.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.Odbc
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Threading.Thread

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the OK click: validate, load the cash ledgers, run every ticked report in turn,
    ''' optionally build the index sheet, then close the form and restore the host settings.
    ''' </summary>
    Private Sub Btn_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_OK.Click
        ' Turning off redraws and alert prompts keeps the host application from repainting or
        ' asking questions while the reports write their output; both are set back to True near
        ' the end of this handler and in Btn_Cancel_Click.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The period dates are checked only when the custom period is chosen; for the other period
        ' choices the two pickers are ignored here.
        If Rb_Custom.Checked = True Then
            ' Comparing .Date drops the time of day. A start of 1 April and an end of 31 March the
            ' year before is rejected, while equal start and end dates pass.
            If Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        ' Every report checkbox must be unticked for this message to show. Chk_IndexSheet is not
        ' part of the test, so ticking only the index sheet still stops here.
        If Chk_CustomerWithBillWiseNo.Checked = False And Chk_SuppliersWithBillWiseNo.Checked = False And Chk_Debtors_OBAndCashInOutFlow.Checked = False And Chk_PrepaidExpensesOB.Checked = False And
            Chk_Balance_CapitalWorkPro.Checked = False And Chk_CreditorsBillWiseOutstanding.Checked = False And Chk_CreditorsPartyBillWiseOutstanding.Checked = False And Chk_CustomersSuppliersWithDuplicates.Checked = False And
           Chk_CashLedgerReceiptNature.Checked = False And Chk_CashLedgerPaymentNature.Checked = False And Chk_LongPendingStaffAdvances.Checked = False And Chk_LoansRepayments.Checked = False And
           Chk_InterestLatefee.Checked = False And Chk_TDSLiabilityDuringYear.Checked = False And Chk_VchrWithNoNarrations.Checked = False And Chk_FixedAssetsSoldDuringYear.Checked = False And
           Chk_FixedAssetsPurchasedDuringYear.Checked = False And Chk_LongPendingSalaryPayable.Checked = False And Chk_BadDebts.Checked = False And Chk_SalesTransAccteJV.Checked = False And
           Chk_VchHavingSuspenseAccount.Checked = False And Chk_FixedAssetAdditionsValue.Checked = False And Chk_Receipts_CashBankTrans.Checked = False And Chk_Payments_CashBankTrans.Checked = False And
           Chk_CreditsCapitalAccountWithoutCash.Checked = False And Chk_CashTransUnderUnsecuredLoan.Checked = False And Chk_IncomeReceivedCash.Checked = False And Chk_DebtorsHavingSmallBal.Checked = False And
           Chk_CreditorsHavingSmallBal.Checked = False And Chk_VchDebtorsHavingJvEntries.Checked = False And Chk_VchCreditorsHavingJvEntries.Checked = False And Chk_GSTLiabilityDuringYear.Checked = False And
           Chk_CashCrInCapitalAccount.Checked = False And Chk_FixedAssetHavingCash.Checked = False And Chk_InvestmentAcctHavingCash.Checked = False And Chk_AdvanceFromCustomers.Checked = False And
           Chk_PrepaidExpenses_BillWise.Checked = False And Chk_ExpensesPaidThroughCash.Checked = False Then
            MessageBox.Show("Please select at least any one option to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The progress bar is started only once validation has passed, so the early exits above
        ' never show it.
        STartProgressBar()
        Try
            '----------------Select Cash in Hand LEdgers UI Details------
            Chk_SelectLedger.Items.Clear()
            Dim ConTC As New OdbcConnection
            Dim dtTC As New DataTable
            Try
                ' IntPtr.Size is the pointer size of the running process: 4 in a 32-bit process
                ' and 8 in a 64-bit one. The DSN is picked to match, because an ODBC data source
                ' must match the bitness of the process that opens it.
                If IntPtr.Size = 4 Then ' Checking tally is 32 or 64 bit
                    ConTC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ConTC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim strTC As String = ""
            ' Asks for the name of every ledger whose primary group is 'Cash-in-hand'; the result
            ' has one column, which the loop below reads by index 0.
            strTC = "Select " & "$Name" & " From " & "Ledger Where $_PrimaryGroup = 'Cash-in-hand'"
            ' Any failure while opening, filling or closing falls through to the empty outer
            ' Catch. The list is then left empty or partly filled, and the reports below still
            ' run.
            ConTC.Open()
            Dim daTC As New OdbcDataAdapter(strTC, ConTC)
            daTC.Fill(dtTC)
            ConTC.Close()
            ' Each row's first column is the ledger name, which is added as a checklist item.
            For Each RowlnExtractXML As DataRow In dtTC.Rows
                Chk_SelectLedger.Items.Add(RowlnExtractXML.Item(0))
            Next
        Catch ex As Exception

        End Try
        ' Ticks every ledger just loaded. This runs even when the load failed, in which case the
        ' list is simply empty.
        SelectAll(Chk_SelectLedger)
        ' Every report block below follows the same pattern. An exception inside one report ends
        ' the progress bar and is otherwise dropped, and execution carries on with the next ticked
        ' report.
        Try
            If Chk_CustomerWithBillWiseNo.Checked = True Then
                CustomerWithBillWiseNo()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_SuppliersWithBillWiseNo.Checked = True Then
                SupplierWithBillWiseNo()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_PrepaidExpensesOB.Checked = True Then
                PrepaidExp_OBAndCashlnOutFlow()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_AdvanceFromCustomers.Checked = True Then
                AdvanceFromCustomers_New()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_Debtors_OBAndCashInOutFlow.Checked = True Then
                Debtors_OpeningBalanceAndCashlnOutFlow()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_Balance_CapitalWorkPro.Checked = True Then
                BalanceInCWIP()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_DebtorsHavingSmallBal.Checked = True Then
                DebtorLedgersHavingSmallBalances()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_CreditorsHavingSmallBal.Checked = True Then
                CreditorLedgersHavingSmallBalances()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CustomersSuppliersWithDuplicates.Checked = True Then
                DebtorsCreditors4DuplicateGSTIN()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CreditorsBillWiseOutstanding.Checked = True Then
                OverDue_PayablesGreaterThen45Days()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CreditorsPartyBillWiseOutstanding.Checked = True Then
                OverDue_PayablesGreaterThen180Days()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        ' For this and the later reports with two variants, Rb_Vouchers picks the voucher-level
        ' routine and Rb_Ledgers picks the ledger-level one. If neither button is checked, that
        ' report does nothing.
        Try
            If Chk_CashLedgerReceiptNature.Checked = True Then
                If Rb_Vouchers.Checked = True Then
                    CashLedgerWithReceiptNature()
                ElseIf Rb_Ledgers.Checked = True Then
                    CashLedgerWithReceiptNature4LedgerOptions()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CashLedgerPaymentNature.Checked = True Then
                If Rb_Vouchers.Checked = True Then
                    CashLedgerWithPaymentNature()
                ElseIf Rb_Ledgers.Checked = True Then
                    CashLedgerWithPaymentNature4LedgerOptions()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_LongPendingStaffAdvances.Checked = True Then
                ' The routine with the 4Ledgers suffix runs before the variant branch, whichever
                ' variant is chosen. If it throws, the Catch skips both variants of this report.
                LongPendingStaffAdvances4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    LongPendingStaffAdvances()
                ElseIf Rb_Ledgers.Checked = True Then
                    LongPendingStaffAdvances4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_LoansRepayments.Checked = True Then
                LoanRepayments4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    LoansRepayments()
                ElseIf Rb_Ledgers.Checked = True Then
                    LoansRepayments4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_InterestLatefee.Checked = True Then
                InterestLateFees4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    InterestAndLateFee()
                ElseIf Rb_Ledgers.Checked = True Then
                    InterestAndLateFee4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_TDSLiabilityDuringYear.Checked = True Then
                TDSLiabilityDuringYear4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    TDSLiabilityDuringYearLedgers()
                ElseIf Rb_Ledgers.Checked = True Then
                    TDSLiabilityDuringYearLedgers4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_VchrWithNoNarrations.Checked = True Then
                VouchersWithNoNarrations()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_FixedAssetsSoldDuringYear.Checked = True Then
                FixedAssetSoldDuringYear4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    FixedAssetsSoldDuringYear()
                ElseIf Rb_Ledgers.Checked = True Then
                    FixedAssetsSoldDuringYear4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_FixedAssetsPurchasedDuringYear.Checked = True Then
                FixedAssetsPurchaseDuringYear4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    FixedAssetsPurchasedDuringYear()
                ElseIf Rb_Ledgers.Checked = True Then
                    FixedAssetsPurchasedDuringYear4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_LongPendingSalaryPayable.Checked = True Then
                LongPendingSalaryPayable4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    LongPendingSalaryPayable()
                ElseIf Rb_Ledgers.Checked = True Then
                    LongPendingSalaryPayable4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_BadDebts.Checked = True Then
                BadDebts4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    BadDebtors()
                ElseIf Rb_Ledgers.Checked = True Then
                    BadDebtors4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_SalesTransAccteJV.Checked = True Then
                SalesTransAccountWithJournal4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    SalesTransactionsWithJournal()
                ElseIf Rb_Ledgers.Checked = True Then
                    SalesTransactionsWithJournal4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_VchHavingSuspenseAccount.Checked = True Then
                VchHavingSuspenseAccount4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    VouchersHavingSuspenseAccount()
                ElseIf Rb_Ledgers.Checked = True Then
                    VouchersHavingSuspenseAccount4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_FixedAssetAdditionsValue.Checked = True Then
                FixedAssets4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    FixedAssets4AdditionalValue()
                ElseIf Rb_Ledgers.Checked = True Then
                    FixedAssets4AdditionalValue4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_Receipts_CashBankTrans.Checked = True Then
                ' The same preparatory routine also serves the payments report below, so it runs
                ' twice when both receipts and payments are ticked.
                RcptPymtsCashBank4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    ReceiptsCashBankTransactions()
                ElseIf Rb_Ledgers.Checked = True Then
                    ReceiptsCashBankTransactions4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_Payments_CashBankTrans.Checked = True Then
                ' This is the same call as for receipts above, repeated so that payments can also
                ' run on its own.
                RcptPymtsCashBank4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    PaymentsCashBankTransactions()
                ElseIf Rb_Ledgers.Checked = True Then
                    PaymentsCashBankTransactions4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CreditsCapitalAccountWithoutCash.Checked = True Then
                CreditsCapitalAccountWithoutCash4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    CreditsCapitalAccountWithoutCash()
                ElseIf Rb_Ledgers.Checked = True Then
                    CreditsCapitalAccountWithoutCash4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CashTransUnderUnsecuredLoan.Checked = True Then
                CashTransUnsecuredLoan4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    CashTransUnsecuredLoans()
                ElseIf Rb_Ledgers.Checked = True Then
                    CashTransUnsecuredLoans4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_IncomeReceivedCash.Checked = True Then
                IncomeReceivedCash4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    IncomeReceivedCash()
                ElseIf Rb_Ledgers.Checked = True Then
                    IncomeReceivedCash4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_VchDebtorsHavingJvEntries.Checked = True Then
                SundryDebtors4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    SundryDebtorsWithJournal()
                ElseIf Rb_Ledgers.Checked = True Then
                    SundryDebtorsWithJournal4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_VchCreditorsHavingJvEntries.Checked = True Then
                SundryCreditors4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    SundryCreditorsWithJournal()
                ElseIf Rb_Ledgers.Checked = True Then
                    SundryCreditorsWithJournal4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_GSTLiabilityDuringYear.Checked = True Then
                GSTLiabilities4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    GSTLiabilitiesDuringYear()
                ElseIf Rb_Ledgers.Checked = True Then
                    GSTLiabilitiesDuringYear4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_CashCrInCapitalAccount.Checked = True Then
                ' This reuses the preparatory routine of the capital-credits-without-cash report,
                ' so ticking both runs it twice.
                CreditsCapitalAccountWithoutCash4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    CashCreditsInCapitalAccount()
                ElseIf Rb_Ledgers.Checked = True Then
                    CashCreditsInCapitalAccount4LedgerOptions()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_FixedAssetHavingCash.Checked = True Then
                ' This reuses the preparatory routine of the fixed-assets-sold report rather than
                ' one of its own.
                FixedAssetSoldDuringYear4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    FixedAssetsHavingCash()
                ElseIf Rb_Ledgers.Checked = True Then
                    FixedAssetsHavingCash4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_InvestmentAcctHavingCash.Checked = True Then
                InvestmentAccCash4Ledegrs()
                If Rb_Vouchers.Checked = True Then
                    InvestmentAccountsHavingCash()
                ElseIf Rb_Ledgers.Checked = True Then
                    InvestmentAccountsHavingCash4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_PrepaidExpenses_BillWise.Checked = True Then
                ' Like the first group of reports, bill-wise prepaid expenses has no preparatory
                ' call and no voucher/ledger variant.
                PrepaidExpensesBillWise()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_ExpensesPaidThroughCash.Checked = True Then
                ExpensesThroughCash4Ledgers()
                If Rb_Vouchers.Checked = True Then
                    ExpensesThroughCash()
                ElseIf Rb_Ledgers.Checked = True Then
                    ExpensesThroughCash4LedgerOption()
                End If
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        ' The bar is ended once every report has been attempted, before the optional index sheet
        ' is built.
        EndProgressBar()

        Try
            ' The index sheet is built only when its box is ticked and the active sheet is not
            ' named "Sheet1". If the active sheet is Sheet1, the empty branch means nothing is
            ' done, and any error here is dropped.
            If Chk_IndexSheet.Checked = True Then
                Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                If ActiveSheetName = "Sheet1" Then
                Else
                    IndexSheet()
                End If
            End If
        Catch ex As Exception

        End Try
        ' The form closes before the host settings are restored, so the restore lines below still
        ' run because the handler keeps going after Close.
        Me.Close()
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Closes the form without running any report and switches redraws and alerts back on in the
    ''' host application.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Shows the tip form modally, so this form waits until the tip is dismissed.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_QuickTip.Click
        Dim QuickTip As New Frm_TCAAT_TipOftheDay
        QuickTip.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the same topic page, LedgerScrutiny3.html, from one of two help files depending on
    ''' TCAAT_Pro_SelectState. Any error from a missing file or a bad path is swallowed.
    ''' </summary>
    Private Sub Btn_Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Help.Click
        Try
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "LedgerScrutiny3.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "LedgerScrutiny3.html")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes XmlStr to test_Db.XML under pfFolderPath after removing every line that contains an
    ''' opening or closing UDF tag.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)

        Try
            ' Removing any existing file first is not strictly required, since WriteAllLines below
            ' overwrites it; a failed delete is ignored and the write is still attempted.
            If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try


        Dim lines As String()
        ' The separators are tried in array order at each position, so a CR LF pair counts as one
        ' break rather than two. For "a" CR LF "b" the result is two lines, and
        ' StringSplitOptions.None keeps blank lines as empty entries.
        lines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
        ' This blocks the calling thread for three seconds before the filtering starts; when
        ' called from a form event, the UI does not respond during that time.
        System.Threading.Thread.Sleep(3000)
        Try
            Dim linesCol As List(Of String)
            linesCol = New List(Of String)(lines)
            ' Walking backwards means RemoveAt only shifts items that have already been checked.
            ' With five lines where indexes 1 and 3 hold UDF tags, index 3 is removed first and
            ' then index 1, which leaves three lines in their original order.
            For i As Integer = linesCol.Count - 1 To 0 Step -1
                ' The whole line is dropped if it contains either tag anywhere, including any
                ' other XML on the same line.
                If linesCol.Item(i).Contains("<UDF:") Or linesCol.Item(i).Contains("</UDF:") Then
                    linesCol.RemoveAt(i)
                End If
            Next
            ' WriteAllLines creates or overwrites the file and ends each line with a newline. Any
            ' error is swallowed, so the caller cannot tell whether the file was written.
            File.WriteAllLines(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", linesCol)
        Catch ex As Exception

        End Try
    End Sub

End Class
