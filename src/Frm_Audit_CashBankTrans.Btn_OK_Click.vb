' Runs the cash and bank audit reports for every ticked check, each through RunCashReport, which
' writes the report sheet and, when asked, that report's vouchers. Each report's ledger list is
' filled just before its RunCashReport call, and the cash-limit and accounted-in reports share one
' list taken from the cash-in-hand ledgers. CashAbove builds the above-limit reports from
' per-ledger sheets that it deletes afterwards. Every sheet made is noted in ShtArrangement, and
' ShowReportsMade uses that list at the end.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the report of every ticked check, as the sibling audit forms do: its ledgers, its report
    ''' sheet and, when its Vouchers box is ticked, the vouchers of those ledgers as Trans Vouchers,
    ''' Ledger Vouchers or daily break-ups. Each sheet is noted in ShtArrangement; the ledger list
    ''' sheet the lookups read is made first and removed at the end, and the index sheet is added
    ''' when asked for.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Cleared first so that only this run's sheets are listed for ShowReportsMade.
        ShtArrangement.Clear()
        ' The sixteen report check boxes. This array serves only the test below.
        Dim Checks() As CheckBox = {Chk_CashReceipts, Chk_CashPayments, Chk_CashReceiptsMoreThan10K, Chk_CashReceiptsMoreThan2Lakh,
            Chk_CashPaymentsMoreThan10K, Chk_CashPaymentsMoreThan2Lakh, Chk_ContraTransactions, Chk_CashTransInCapitalAcs,
            Chk_TransInCapitalAcsOtherThanCash, Chk_CashTransInUnsecuredLoans, Chk_CashTransInInvestmentAcs, Chk_CashTransInFixedAssetAcs,
            Chk_CashPaymentsAccountedInReceipt, Chk_CashReceiptsAccountedInPayment, Chk_ExpensesPaidThroughCash, Chk_IncomeReceivedInCash}
        If Not Checks.Any(Function(c) c.Checked) Then
            MessageBox.Show("Please select at least any one to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Only the Custom source requires the year box to be filled; the other sources go on with
        ' whatever it holds.
        If Rb_Custom.Checked = True AndAlso Trim(Txt_YearBegin.Text) = "" Then
            ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
            Exit Sub
        End If
        Try
            ' Both settings stay off for the whole run and are turned back on after Me.Close on
            ' every path.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            gReMinVal = Txt_YearBegin.Text
            ' A year such as "2022" gives gReMaxVal 2023. Text that is not a whole number makes
            ' CInt throw, and the outer Catch then ends the run.
            gReMaxVal = CInt(gReMinVal) + 1
            STartProgressBar()
            ListOfLedgers()

            ' Cash is filled by the lambda below and stays Nothing unless one of the six reports
            ' that use it is ticked.
            Dim Cash As ArrayList = Nothing
            Dim CashInHand = Sub()
                                 LoadLedgerNamesAsPerCashInHand()
                                 SelectAll(Chk_SelectLedger)
                                 ' Copies the ticked items, so later changes to Chk_SelectLedger
                                 ' do not alter Cash.
                                 Cash = New ArrayList(Chk_SelectLedger.Items)
                             End Sub
            ' Runs before the first two RunCashReport calls because both pass
            ' Ary_RcptPymtsCashBankLedgers as their ledger list.
            If Chk_CashReceipts.Checked Or Chk_CashPayments.Checked Then RcptPymtsCashBank4Ledgers()
            RunCashReport(Chk_CashReceipts, Chk_CashReceiptsVch, "CashReceipts", Ary_RcptPymtsCashBankLedgers, AddressOf ReceiptsCashBankTransactions,
                          AddressOf ListOfLedgersDetails4VouchersWithReceipt, AddressOf ListOfLedgersDetails4LedgersWithReceipt)
            RunCashReport(Chk_CashPayments, Chk_CashPaymentsVch, "CashPayments", Ary_RcptPymtsCashBankLedgers, AddressOf PaymentsCashBankTransactions,
                          AddressOf ListOfLedgersDetails4VouchersWithPayments, AddressOf ListOfLedgersDetails4LedgersWithPayment)
            ' The six reports that take their ledgers from Cash, so the cash-in-hand list is
            ' loaded only once for all of them.
            If Chk_CashReceiptsMoreThan10K.Checked Or Chk_CashReceiptsMoreThan2Lakh.Checked Or Chk_CashPaymentsMoreThan10K.Checked Or Chk_CashPaymentsMoreThan2Lakh.Checked Or
                Chk_CashPaymentsAccountedInReceipt.Checked Or Chk_CashReceiptsAccountedInPayment.Checked Then CashInHand()
            ' The 10K and 2 Lakh receipt reports share one voucher routine and differ only in the
            ' append macro. The payment pair works the same way.
            RunCashReport(Chk_CashReceiptsMoreThan10K, Chk_CashReceiptsmorethan10KVch, "CashRctGr10000", Cash,
                          Sub() CashAbove(AddressOf VouchersInLedgers_CashReceiptGr10k, AddressOf AppendFiles_UsingMacro4Receipt),
                          AddressOf ListOfLedgersDetails4VouchersWithReceipt, AddressOf ListOfLedgersDetails4LedgersWithReceipt)
            RunCashReport(Chk_CashReceiptsMoreThan2Lakh, Chk_CashReceiptsmorethan2LakhVch, "CashRctGr2L", Cash,
                          Sub() CashAbove(AddressOf VouchersInLedgers_CashReceiptGr10k, AddressOf AppendFiles_UsingMacro4ReceiptGr2L),
                          AddressOf ListOfLedgersDetails4VouchersWithReceipt, AddressOf ListOfLedgersDetails4LedgersWithReceipt)
            RunCashReport(Chk_CashPaymentsMoreThan10K, Chk_CashPaymentsmorethan10KVch, "CashPymtGr10000", Cash,
                          Sub() CashAbove(AddressOf VouchersInLedgers_CashPaymentGr10k, AddressOf AppendFiles_UsingMacro4Payment),
                          AddressOf ListOfLedgersDetails4VouchersWithPayments, AddressOf ListOfLedgersDetails4LedgersWithPayment)
            RunCashReport(Chk_CashPaymentsMoreThan2Lakh, Chk_CashPaymentsmorethan2LakhVch, "CashPymtGr2L", Cash,
                          Sub() CashAbove(AddressOf VouchersInLedgers_CashPaymentGr10k, AddressOf AppendFiles_UsingMacro4PaymentGr2L),
                          AddressOf ListOfLedgersDetails4VouchersWithPayments, AddressOf ListOfLedgersDetails4LedgersWithPayment)
            If Chk_ContraTransactions.Checked Then ContraTrans4Ledgers()
            ' Passing Nothing as Report means no report sheet is made, so this option yields only
            ' the vouchers of the contra ledgers.
            RunCashReport(Chk_ContraTransactions, Chk_ContraTransactionsVch, "ContraTrans", Ary_ContraTransLedgers, Nothing,
                          AddressOf ListOfLedgersDetails4VouchersWithContraTrans, AddressOf ListOfLedgersDetails4LedgersWithContraTrans)
            ' Fills the ledger list used by both capital-account reports.
            ' CashCreditsInCapitalAccount reads this list directly.
            If Chk_CashTransInCapitalAcs.Checked Or Chk_TransInCapitalAcsOtherThanCash.Checked Then CreditsCapitalAccountWithoutCash4Ledgers()
            RunCashReport(Chk_CashTransInCapitalAcs, Chk_CashTransInCapitalAcsVch, "CashInCapitalAcs", Ary_CrCapitalAcct4Ledegrs, AddressOf CashCreditsInCapitalAccount,
                          AddressOf ListOfLedgersDetails4VouchersOnlyCash, AddressOf ListOfLedgersDetails4LedgersOnlyCash)
            RunCashReport(Chk_TransInCapitalAcsOtherThanCash, Chk_TransInCapitalAcsotherthanCashVch, "NonCashInCapitalAcs", Ary_CrCapitalAcct4Ledegrs, AddressOf CreditsCapitalAccountWithoutCash,
                          AddressOf ListOfLedgersDetails4VouchersOtherThenCash, AddressOf ListOfLedgersDetails4LedgersOtherThenCash)
            If Chk_CashTransInUnsecuredLoans.Checked Then CashTransUnsecuredLoan4Ledgers()
            RunCashReport(Chk_CashTransInUnsecuredLoans, Chk_CashTransInUnsecuredLoansVch, "CashInUnsecuredLoans", Ary_CashTransUnsecuredLoan4Ledgers, Nothing,
                          AddressOf ListOfLedgersDetails4VouchersOnlyCash, AddressOf ListOfLedgersDetails4LedgersOnlyCash)
            If Chk_CashTransInInvestmentAcs.Checked Then CashTransInvestmentAcs4Ledgers()
            RunCashReport(Chk_CashTransInInvestmentAcs, Chk_CashTransInInvestmentAcsVch, "CashInInvestmentAcs", Ary_CashTransInvestment4Ledgers, Nothing,
                          AddressOf ListOfLedgersDetails4VouchersOnlyCash, AddressOf ListOfLedgersDetails4LedgersOnlyCash)
            If Chk_CashTransInFixedAssetAcs.Checked Then FixedAssetSoldDuringYear4Ledgers()
            RunCashReport(Chk_CashTransInFixedAssetAcs, Chk_CashTransInFixedAssetsAcsVch, "CashInFixedAssetAcs", Ary_FixedAssetsSoldDuringYearLedgers, AddressOf FixedAssetsHavingCash,
                          AddressOf ListOfLedgersDetails4VouchersOnlyCash, AddressOf ListOfLedgersDetails4LedgersOnlyCash)
            ' Cash credited in a Receipt voucher is a payment accounted in a receipt, and the reverse.
            RunCashReport(Chk_CashPaymentsAccountedInReceipt, Chk_CashPaymentsAccountedInReceiptVch, "CashPymtAcsInRcpt", Cash,
                          Sub()
                              ' This step makes its own sheet first, which is noted here.
                              ' RunCashReport then notes the sheet that is active after
                              ' CashLedgerWithPaymentNature, so this report can add two entries.
                              CashPymtAcInRcpt4Ledgers()
                              ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                              CashLedgerWithPaymentNature()
                          End Sub,
                          AddressOf ListOfLedgersDetails4VouchersPymtAcsInRcpt, AddressOf ListOfLedgersDetails4LedgersPymtAcsInRcpt)
            RunCashReport(Chk_CashReceiptsAccountedInPayment, Chk_CashReceiptAccountedInPaymentsVch, "CashRcptAcsInPymt", Cash,
                          Sub()
                              CashRcptAcInPymt4Ledgers()
                              ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                              CashLedgerWithReceiptNature()
                          End Sub,
                          AddressOf ListOfLedgersDetails4VouchersWithPayments, AddressOf ListOfLedgersDetails4LedgersRcptAcsInPymt)
            If Chk_ExpensesPaidThroughCash.Checked Then ExpensesThroughCash4Ledgers()
            RunCashReport(Chk_ExpensesPaidThroughCash, Chk_ExpensesPaidThroughCashVch, "ExpensesPaidInCash", Ary_ExpensesThroughCash4Ledgers, Nothing,
                          AddressOf ListOfLedgersDetails4VouchersOnlyCash, AddressOf ListOfLedgersDetails4LedgersOnlyCash)
            If Chk_IncomeReceivedInCash.Checked Then IncomeReceivedCash4Ledgers()
            RunCashReport(Chk_IncomeReceivedInCash, Chk_IncomeReceivedInCashVch, "IncomeReceivedInCash", Ary_IncomeReceivedCash4Ledgers, AddressOf IncomeReceivedCash,
                          AddressOf ListOfLedgersDetails4VouchersOnlyCash, AddressOf ListOfLedgersDetails4LedgersOnlyCash)

            Try
                ' Turned off again so that Excel does not ask before deleting.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Removes the sheet named by Deleted_ShtName1. A failure here, such as the sheet
                ' being absent, is ignored.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
            Catch ex As Exception
            End Try
            ShowReportsMade(ShtArrangement, Chk_IndexSheet.Checked, "Successfully Imported the Cash Transactions related Reports.")
        Catch ex As Exception
            ' Any exception that reaches here only ends the progress display; no message is shown,
            ' and the form still closes.
            EndProgressBar()
        End Try
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' One ticked report of Btn_OK_Click: its report sheet (when it has one) and, when its Vouchers
    ''' box is ticked, the vouchers of its ledgers in the view the option buttons choose.
    ''' </summary>
    Private Sub RunCashReport(ByVal Check As CheckBox, ByVal Vouchers As CheckBox, ByVal ShtName As String, ByVal Ledgers As ArrayList,
                              ByVal Report As Action, ByVal TransVouchers As Action, ByVal LedgerVouchers As Action)
        ' An unticked report does nothing, even when its Vouchers box is ticked.
        If Check.Checked = False Then Exit Sub
        WINCER_PF.processThread.Show("Loading " & Check.Text & " Transactions...Please Wait")
        If Report IsNot Nothing Then
            Try
                ' The report method names its new sheet from GFName. CashCreditsInCapitalAccount,
                ' for example, names it "Vch_" followed by what ListOfSheetNames returns.
                GFName = ShtName
                Report()
                FreezeHeaderRow()
                ' This relies on the report leaving its new sheet active. If the report throws,
                ' nothing is noted and the voucher step below still runs.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Catch ex As Exception
            End Try
        End If
        EndProgressBar()
        ' With a Nothing list, such as Cash when it was never loaded, no vouchers are produced.
        If Vouchers.Checked = False Or Ledgers Is Nothing Then Exit Sub
        Try
            ' Rebuilt from Ledgers as strings so that it holds only this report's ledgers.
            Chk_ListOfLedgers.Items.Clear()
            For Each Item In Ledgers
                Chk_ListOfLedgers.Items.Add(Item.ToString)
            Next
            If Rb_Vouchers.Checked = True Then
                ' The prefix keeps the voucher sheet name apart from the report's own. For
                ' example, "CashReceipts" gives "TV_CashReceipts".
                GFName = "TV_" & ShtName
                TransVouchers()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ElseIf Rb_Ledgers.Checked = True Then
                GFName = "LV_" & ShtName
                LedgerVouchers()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ElseIf Rb_DailyBreakup.Checked = True Then
                ' Runs once for each ledger, with Selected_Item set before each call. These sheets
                ' are not added to ShtArrangement.
                For Each Item In Ledgers
                    Selected_Item = Item.ToString
                    WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    ListOfLedgersDetails4DailyBreakup()
                    EndProgressBar()
                Next
            End If
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' A cash receipts or payments report above a limit, as Frm_LedgerScrutiny_2 runs it: the vouchers
    ''' of each cash ledger on their own sheets, appended into one report sheet, those sheets then
    ''' deleted and the report sheet left active.
    ''' </summary>
    Private Sub CashAbove(ByVal VouchersInLedgers As Action, ByVal AppendFiles As Action)
        ' Reset so that a name left from an earlier report cannot be selected at the end.
        CashInHandPymtRctShtName = Nothing
        ' Collects the names of the per-ledger sheets, which are deleted after appending.
        Ary_PaymentAndReceiptShtNames.Clear()
        DGV_LedVch_Summary.Rows.Clear()
        VouchersInLedgers()
        Try
            ' If appending fails, the per-ledger sheets are still deleted below.
            AppendFiles()
        Catch ex As Exception
        End Try
        ' Turned off so that Delete does not ask for confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' One Try covers the whole loop, so the first failed delete leaves the rest of the sheets
        ' in place.
        Try
            For Each PaymentsheetName In Ary_PaymentAndReceiptShtNames
                Globals.ThisAddIn.Application.Sheets(PaymentsheetName.ToString).Delete()
            Next
        Catch ex As Exception
        End Try
        ' Leaves the report sheet active so that RunCashReport notes its name. If no name was set,
        ' this line throws, and RunCashReport's Catch skips the noting.
        Globals.ThisAddIn.Application.Sheets(CashInHandPymtRctShtName).Select()
    End Sub

End Class
