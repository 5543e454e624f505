' Handles the OK button of the ledger scrutiny form by running each ticked report in one batch and
' then closing the form. Before any work starts, it checks a custom period and checks that at
' least one report is chosen. Most report blocks follow the same path: clear the shared ledger
' checklist and the grid that report fills, load the ledger names it needs, tick them all, run the
' extraction routine, then call HttpReplace. The blocks share form-level state such as
' Chk_SelectLedger, Selected_Item and, for cash reports, Ary_PaymentAndReceiptShtNames and
' CashInHandPymtRctShtName, so each block resets what it uses before it starts. An optional index
' sheet is built last, after all reports.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel
Imports System.Security.Cryptography
Imports PRISAREX_PF
Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every checked report one after another in this fixed order. Each report sits in its own
    ''' Try, so a failure in one ends the progress bar and the remaining reports still run.
    ''' Most exceptions are swallowed; a few failures are shown to the user.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click

        ' Screen updating and alerts stay off for the whole batch. They are turned back on at
        ' the end of the run below, or before the exit on a wrong period.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Only the Custom period option is validated here; other period choices pass straight
        ' through to the report checks.
        If Rb_Custom.Checked Then
            ' Dates are compared without their time part, so a start and end on the same day are
            ' accepted. A start of the 10th with an end of the 9th fails and stops the run.
            If Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Both Excel settings switched off above are restored here, because Exit Sub skips
                ' the restore at the end of the method.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
        End If

        ' All report checkboxes are joined with And, so every one must be unticked to reach the
        ' message. Chk_IndexSheet is not among them, so ticking only the index sheet also shows
        ' the message and runs nothing.
        If Chk_CustomerWithoutGSTNo.Checked = False And Chk_SellerWithoutGSTNo.Checked = False And Chk_ExpenseVchWithGST.Checked = False And Chk_ExpenseVchWithoutGST.Checked = False And Chk_IncomeVchwithGST.Checked = False And Chk_IncomeVchwithoutGST.Checked = False And Chk_ExpenseVchwithTDS.Checked = False And Chk_ExpenseVchwithoutTDS.Checked = False And Chk_CashRctGr10k.Checked = False And Chk_CashRctGr2L.Checked = False And Chk_CashPymtGr10k.Checked = False And Chk_CashPymtGr2L.Checked = False And Chk_AdvanceFromCustomer.Checked = False And Chk_AdvanceToSuppliers.Checked = False And Chk_AdvanceToStaff.Checked = False And
            Chk_CusSupWithDupGSTNo.Checked = False And
            Chk_Monthly_SalesBy_SalesType.Checked = False And
            Chk_Monthly_SalesBy_ProductType.Checked = False And
            Chk_Monthly_PurchaseBy_PurchaseType.Checked = False And
            Chk_Monthly_PurchaseBy_ProductType.Checked = False And
            Chk_Monthly_BreakupIncomeLedgers.Checked = False And
            Chk_Monthly_BreakupExpenseLedgers.Checked = False Then
            ' On this path the form is not closed, so the user can tick a report and press OK
            ' again.
            MessageBox.Show("Please select at least any one option to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' One progress display is started for the batch; the blocks below end it after each
            ' ledger, on failure, and once more at the very end.
            STartProgressBar()

            Try
                ' Reports run in this order, whatever order the checkboxes appear in on the form.
                If Chk_Monthly_BreakupExpenseLedgers.Checked Then 'Monthly Breakup of expenses Ledgers
                    ' Setup has its own Try, so a failure while loading or ticking ledgers is
                    ' ignored. The loop then runs over whatever ledgers were ticked before the
                    ' failure, which may be none.
                    Try
                        ' Clearing first keeps ledgers from an earlier block out of this report's
                        ' list, since every block shares Chk_SelectLedger.
                        Chk_SelectLedger.Items.Clear()
                        DGV_ExtractMonthly.Rows.Clear()
                        LoadLedgerNamesAsPerExpenses()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    ' With no ticked ledgers the range is 0 To -1 and the body never runs; with
                    ' three ticked ledgers B takes 0, 1 and 2.
                    For B = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                        ' Selected_Item is a form-level field set before each call, so the monthly
                        ' routine runs once per ledger with that ledger's name in Selected_Item.
                        Selected_Item = Chk_SelectLedger.CheckedItems(B).ToString()
                        ' The wait message names the ledger being extracted and is shown anew for
                        ' each ledger.
                        processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        MonthWise_ExpensesLedgers()
                        ' The progress display is ended after every ledger, pairing with the Show
                        ' call above.
                        EndProgressBar()
                    Next
                    ' HttpReplace runs once after all ledgers of this report. Its failure is
                    ' ignored, so it never reaches the outer handler below.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                ' The progress bar is ended and the failure is shown. Execution continues with the
                ' next report block.
                Call EndProgressBar()
                ' Only this first block reports its failure to the user; the later blocks end the
                ' progress bar without a message.
                MessageBox.Show("The report could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Try
                ' Same flow as the expense breakdown, but with income ledgers and the income
                ' monthly routine. DGV_ExtractMonthly is cleared again so rows from the earlier
                ' report are not carried in.
                If Chk_Monthly_BreakupIncomeLedgers.Checked Then 'Monthly Breakup of Income Ledgers
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_ExtractMonthly.Rows.Clear()
                        LoadLedgerNamesAsPerIncomes()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    ' With no income ledgers ticked, no monthly routine runs and only HttpReplace
                    ' is called.
                    For B = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                        Selected_Item = Chk_SelectLedger.CheckedItems(B).ToString()
                        processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        MonthWise_IncomeLedgers()
                        EndProgressBar()
                    Next
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                ' Unlike the first block, a failure here is not shown to the user.
                Call EndProgressBar()
            End Try

            Try
                ' Purchase by product type and purchase by purchase type both load the purchase
                ' account ledgers. The list is rebuilt in each block, because each block clears it
                ' first.
                If Chk_Monthly_PurchaseBy_ProductType.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_ExtractMonthly.Rows.Clear()
                        LoadLedgerNamesAsPerPurchaseAccount()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    For B = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                        Selected_Item = Chk_SelectLedger.CheckedItems(B).ToString()
                        processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        ' Product-type routine; the purchase-type block below calls the customer
                        ' variant over the same ledgers.
                        MonthWise_PurchaseAsPerPurchaseType_Product()
                        EndProgressBar()
                    Next
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_Monthly_PurchaseBy_PurchaseType.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_ExtractMonthly.Rows.Clear()
                        LoadLedgerNamesAsPerPurchaseAccount()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    For B = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                        Selected_Item = Chk_SelectLedger.CheckedItems(B).ToString()
                        processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        ' Customer variant of the purchase routine, run once per purchase account
                        ' ledger, like the block above.
                        MonthWise_PurchaseAsPerPurchaseType_Customer()
                        EndProgressBar()
                    Next
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' Sales by product type and sales by sales type mirror the two purchase blocks,
                ' and both load the sales account ledgers.
                If Chk_Monthly_SalesBy_ProductType.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_ExtractMonthly.Rows.Clear()
                        LoadLedgerNamesAsPerSalesAccount()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    For B = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                        Selected_Item = Chk_SelectLedger.CheckedItems(B).ToString()
                        processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        MonthWise_SalesAsPerSalesType_Product()
                        EndProgressBar()
                    Next
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_Monthly_SalesBy_SalesType.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_ExtractMonthly.Rows.Clear()
                        LoadLedgerNamesAsPerSalesAccount()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    For B = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                        Selected_Item = Chk_SelectLedger.CheckedItems(B).ToString()
                        processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        MonthWise_SalesAsPerSalesType_Customer()
                        EndProgressBar()
                    Next
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' This report needs no ledger list, so there is no setup step; its routine is
                ' called directly.
                If Chk_CusSupWithDupGSTNo.Checked Then
                    CustomerAndSupplierWithDuplicateGSTINNumbers()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            '...................Advances Staff...........................................

            Try
                ' Advance reports clear DGV_DisplayExt rather than the monthly grid. They call
                ' their routine once after all ledgers are ticked, instead of once per ledger
                ' through Selected_Item.
                If Chk_AdvanceToStaff.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsStaffAdvances()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    ' The routine is called even if setup failed, in which case the checklist may
                    ' be empty or only partly filled.
                    VouchersInLedgers_Advances2Staff()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try
            '...................Advances Suppliers...........................................
            Try
                ' Same flow for supplier advances, with its own ledger loader and routine.
                If Chk_AdvanceToSuppliers.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerAdvancesForSuppliers()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_Advances4Suppliers()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' Same flow for customer advances, with its own ledger loader and routine.
                If Chk_AdvanceFromCustomer.Checked Then
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerAdvancesForCustomer()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_Advances4Customers()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try


            Try
                ' The four cash blocks share CashInHandPymtRctShtName and
                ' Ary_PaymentAndReceiptShtNames. Each block resets both first, so names left by an
                ' earlier cash block are not deleted again.
                If Chk_CashPymtGr2L.Checked Then
                    Try
                        CashInHandPymtRctShtName = Nothing
                        Ary_PaymentAndReceiptShtNames.Clear()
                        Chk_SelectLedger.Items.Clear()
                        DGV_LedVch_Summary.Rows.Clear()
                        LoadLedgerNamesAsPerCashInHand()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    ' The Gr2L payment block calls the same extraction routine as the Gr10k block
                    ' below; the two differ only in the append routine that follows.
                    VouchersInLedgers_CashPaymentGr10k()

                    Try

                        ' A failure while appending is reported and the intermediate sheets are
                        ' kept.
                        AppendFiles_UsingMacro4PaymentGr2L()

                    Catch ex As Exception
                        ' After the message, Throw passes the error to the outer handler. That
                        ' handler ends the progress bar and skips the sheet deletion, the Select
                        ' and HttpReplace.
                        MessageBox.Show("The extracted sheets could not be appended: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Throw
                    End Try

                    ' Alerts are set off again right before deleting, since Excel asks for
                    ' confirmation on each sheet Delete when alerts are on.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The whole loop is in one Try, so the first sheet that cannot be deleted
                    ' stops the remaining deletions, and the error is ignored.
                    Try
                        ' With three names listed, G runs from 0 to 2 and each named sheet is
                        ' deleted; with none listed, the loop is skipped.
                        For G = 0 To Ary_PaymentAndReceiptShtNames.Count - 1 Step 1
                            Dim PaymentsheetName As String = Ary_PaymentAndReceiptShtNames(G).ToString()
                            Globals.ThisAddIn.Application.Sheets(PaymentsheetName).Delete
                        Next
                    Catch ex As Exception

                    End Try
                    ' The Select sits outside the deletion Try. If it fails, the outer handler
                    ' ends the progress bar and HttpReplace is skipped.
                    Globals.ThisAddIn.Application.Sheets(CashInHandPymtRctShtName).Select
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' Gr10k payment block: same steps as the Gr2L block above, but it appends with
                ' AppendFiles_UsingMacro4Payment.
                If Chk_CashPymtGr10k.Checked Then
                    Try
                        CashInHandPymtRctShtName = Nothing
                        Ary_PaymentAndReceiptShtNames.Clear()
                        Chk_SelectLedger.Items.Clear()
                        DGV_LedVch_Summary.Rows.Clear()
                        LoadLedgerNamesAsPerCashInHand()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_CashPaymentGr10k()

                    Try

                        AppendFiles_UsingMacro4Payment()

                    Catch ex As Exception
                        MessageBox.Show("The extracted sheets could not be appended: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Throw
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Try
                        For G = 0 To Ary_PaymentAndReceiptShtNames.Count - 1 Step 1
                            Dim PaymentsheetName As String = Ary_PaymentAndReceiptShtNames(G).ToString()
                            Globals.ThisAddIn.Application.Sheets(PaymentsheetName).Delete
                        Next
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.Sheets(CashInHandPymtRctShtName).Select
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' Receipt blocks follow the payment steps but handle an append failure
                ' differently.
                If Chk_CashRctGr2L.Checked Then
                    Try
                        CashInHandPymtRctShtName = Nothing
                        Ary_PaymentAndReceiptShtNames.Clear()
                        Chk_SelectLedger.Items.Clear()
                        DGV_LedVch_Summary.Rows.Clear()
                        LoadLedgerNamesAsPerCashInHand()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    ' The Gr2L receipt block uses the same extraction routine as the Gr10k receipt
                    ' block below.
                    VouchersInLedgers_CashReceiptGr10k()

                    Try

                        ' An append failure here is ignored without a message and is not rethrown,
                        ' so deletion of the listed sheets still runs.
                        AppendFiles_UsingMacro4ReceiptGr2L()

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Try
                        For G = 0 To Ary_PaymentAndReceiptShtNames.Count - 1 Step 1
                            Dim PaymentsheetName As String = Ary_PaymentAndReceiptShtNames(G).ToString()
                            Globals.ThisAddIn.Application.Sheets(PaymentsheetName).Delete
                        Next
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.Sheets(CashInHandPymtRctShtName).Select
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_CashRctGr10k.Checked Then
                    Try
                        CashInHandPymtRctShtName = Nothing
                        Ary_PaymentAndReceiptShtNames.Clear()
                        Chk_SelectLedger.Items.Clear()
                        DGV_LedVch_Summary.Rows.Clear()
                        LoadLedgerNamesAsPerCashInHand()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_CashReceiptGr10k()

                    Try

                        ' As in the Gr2L receipt block, an append failure is swallowed and the
                        ' deletion and Select that follow still run.
                        AppendFiles_UsingMacro4Receipt()

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Try
                        For G = 0 To Ary_PaymentAndReceiptShtNames.Count - 1 Step 1
                            Dim PaymentsheetName As String = Ary_PaymentAndReceiptShtNames(G).ToString()
                            Globals.ThisAddIn.Application.Sheets(PaymentsheetName).Delete
                        Next
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.Sheets(CashInHandPymtRctShtName).Select
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            '.......................................Expense Tagging.....................................................................
            Try
                ' Tagging reports clear DGV_DisplayExt and call their routine once, like the
                ' advance reports. All four expense tagging blocks load the same expense ledgers.
                If Chk_ExpenseVchwithoutTDS.Checked Then 'As per Expenses Without TDS Tagging
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerExpenses()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_ExpVchWithoutTDS()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_ExpenseVchwithTDS.Checked Then 'As per Expenses With TDS Tagging
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerExpenses()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_ExpVchWithTDS()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' Income tagging blocks load income ledgers, and the without-GST and with-GST
                ' blocks each rebuild the list.
                If Chk_IncomeVchwithoutGST.Checked Then 'As per Income Without GST Tagging
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerIncomes()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_IncomeVchWithoutGST()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_IncomeVchwithGST.Checked Then 'As per Income With GST Tagging
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerIncomes()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_IncomeVchWithGST()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_ExpenseVchWithoutGST.Checked Then 'As per Expenses Without GST Tagging
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerExpenses()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_ExpVchWithoutGST()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_ExpenseVchWithGST.Checked Then 'As per Expenses With GST Tagging
                    Try
                        Chk_SelectLedger.Items.Clear()
                        DGV_DisplayExt.Rows.Clear()
                        LoadLedgerNamesAsPerExpenses()
                        SelectAll(Chk_SelectLedger)
                    Catch ex As Exception

                    End Try

                    VouchersInLedgers_ExpVchWithGST()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' The seller and customer GST number reports, like the duplicate GSTIN report,
                ' have no ledger setup.
                If Chk_SellerWithoutGSTNo.Checked Then
                    SellersWithoutGSTNumbers()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                If Chk_CustomerWithoutGSTNo.Checked Then
                    CustomerWithoutGSTNumbers()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                Call EndProgressBar()
            End Try

            Try
                ' The index sheet is built only when its box is ticked and the active sheet is not
                ' named Sheet1.
                If Chk_IndexSheet.Checked Then

                    ' The name is read from whichever sheet is active after the reports ran, which
                    ' may be the sheet selected by the last cash block that ran.
                    Dim ActiveShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    If ActiveShtName = "Sheet1" Then
                        ' Jumping to the label only skips IndexSheet; the closing steps below run
                        ' the same either way.
                        GoTo SkipIndexFrm
                    Else
                        IndexSheet()
                    End If
                End If
            Catch ex As Exception
                ' Unlike most failures in this method, an index sheet failure is shown to the
                ' user, and the closing steps still run.
                MessageBox.Show("The index sheet could not be built: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try


' Every path that gets past the selection check reaches this label, whether or not the index sheet
' was built.
SkipIndexFrm:
            ' Close does not leave the method, so the progress bar is still ended and both Excel
            ' settings are restored after the form closes.
            Close()
            Call EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub
End Class
