' Runs the chosen MIS reports into the active Excel workbook when OK is pressed, then puts the
' resulting sheets in order. The handler checks the report boxes and the year, confirms through a
' late-bound ADODB query that the ODBC data source answers, and derives the closing year from the
' opening one. It then calls each checked report routine in a fixed sequence, after setting shared
' fields such as Selected_Item, GFName and Act_ShtName, and appends the name of the sheet left
' active after each routine to ShtArrangement. Afterwards the recorded sheets are moved to the
' front in that order, leftover sheets are deleted, the index is built on request, Excel's alert
' and screen settings are restored and the form closes. Delete_ParentAndPrimaryGroup removes the
' Parent and PrimaryGroup header columns from the active sheet once a sort is done.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.Math
Imports Microsoft.Win32
Imports PRISAREX_PF

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Checks the input and the ODBC connection, then runs every checked report in a fixed order
    ''' and records each output sheet's name. Those sheets are then moved to the front in run order,
    ''' leftover sheets are deleted, the index is built if asked for, and the form closes.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles Btn_OK.Click
        ' Only sheets made in this run are recorded, so the list is emptied first.
        ShtArrangement.Clear()
        ' Or evaluates every operand, so all 24 report boxes are read. The Then branch is empty,
        ' and only the Else does anything; it is taken when none of them is checked. An error
        ' while reading the boxes is swallowed and the run carries on to the year check.
        Try
            'Check if all main check box are unchecked then show message as select atleast one to perform this function
            If (Chk_FixedAssetAdditionsDuringYear.Checked _
                Or Chk_FixedAssetsSoldDuringYear.Checked Or Chk_FixedAssetAnalysis.Checked Or Chk_SummaryBalancesGroup.Checked _
                 Or Chk_AdvancesFromCustomers.Checked Or Chk_AdvancesToSuppliers.Checked Or Chk_PendingAdvances.Checked _
                 Or Chk_AdvancesToStaff.Checked Or Chk_MonthwiseSalesAsPerSalesType.Checked Or Chk_MonthwiseSalesAsPerProductType.Checked Or Chk_MonthwisePurchasesAsPerPurchaseType.Checked Or Chk_MonthwisePurchasesAsPerProductType.Checked _
                 Or Chk_MonthwiseBreakupIncomeLedgers.Checked Or Chk_MonthwiseBreakupExpenseLedgers.Checked Or Chk_LoansRepayments.Checked _
                 Or Chk_TransInSalaryPayable.Checked Or Chk_TransInBadDebts.Checked Or Chk_TransInterestAndLatefees.Checked _
                 Or Chk_OverduePayables.Checked Or Chk_OutstandingNetPendingPayables.Checked Or Chk_OverdueReceivables.Checked Or Chk_OutstandingNetPendingReceivables.Checked _
                 Or Chk_PeriodicPaymentsAndReceipts.Checked Or Chk_RepeatedTransactionsAsperLedgerAcs.Checked) Then
            Else
                ' This check comes before the progress bar starts and before any Excel setting
                ' changes, so nothing has to be undone when it fails.
                MessageBox.Show("Please select at least any one to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Leaving here skips the Me.Close at the end of the method, so the form stays open
                ' and the user can tick a report and press OK again.
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' Only the custom option demands a year here. Trim makes a blank or all-space entry count
        ' as empty. The year is still parsed further down whichever option is chosen.
        If Rb_Custom.Checked = True Then
            If Trim(Txt_YearBegin.Text) = "" Then
                ' The progress bar is ended before leaving, and the form stays open with the error
                ' shown beside the year box.
                EndProgressBar()
                ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
                ' As with the empty-selection check, returning here skips the closing lines, so
                ' the form stays open for the year to be filled in.
                Exit Sub
            End If

        End If
        ' This Try spans the rest of the run, and its Catch and the lines after End Try close the
        ' form. Every Exit Sub inside it bypasses those lines, so each one either closes the form
        ' itself or leaves it open.
        Try
            If (Chk_FixedAssetAdditionsDuringYear.Checked _
                   Or Chk_FixedAssetsSoldDuringYear.Checked Or Chk_FixedAssetAnalysis.Checked Or Chk_SummaryBalancesGroup.Checked Or Chk_AdvancesFromCustomers.Checked _
                    Or Chk_AdvancesToSuppliers.Checked Or Chk_PendingAdvances.Checked Or Chk_AdvancesToStaff.Checked Or Chk_MonthwiseSalesAsPerSalesType.Checked Or Chk_MonthwiseSalesAsPerProductType.Checked Or Chk_MonthwisePurchasesAsPerPurchaseType.Checked Or Chk_MonthwisePurchasesAsPerProductType.Checked _
                    Or Chk_MonthwiseBreakupIncomeLedgers.Checked Or Chk_MonthwiseBreakupExpenseLedgers.Checked Or Chk_LoansRepayments.Checked Or Chk_TransInSalaryPayable.Checked Or Chk_TransInBadDebts.Checked Or Chk_TransInterestAndLatefees.Checked _
                    Or Chk_OverduePayables.Checked Or Chk_OutstandingNetPendingPayables.Checked Or Chk_OverdueReceivables.Checked Or Chk_OutstandingNetPendingReceivables.Checked _
                    Or Chk_PeriodicPaymentsAndReceipts.Checked Or Chk_RepeatedTransactionsAsperLedgerAcs.Checked) Then
            Else
                ' This check runs before any Excel setting is changed, so leaving here keeps Excel
                ' as it was.
                MessageBox.Show("Please select at least any one Assurance to display!", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' This return also skips the Me.Close at the end, so the form stays open, as it
                ' does after the first check.
                Exit Sub
            End If
            ' Both settings are turned off for the whole run and turned back on at the end and in
            ' the outer Catch.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()

            ' Errors not handled by the two inner blocks are swallowed here, and the run goes on
            ' to the reports.
            Try


                Dim gSQLString As String = Nothing
                Dim gCollectionName As String = Nothing
                ' The column list and the collection name are joined into one Select statement
                ' when the recordset is opened. The fields carry a $ prefix, and several are given
                ' bracketed aliases such as [Tax Type].
                gSQLString = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                gCollectionName = "IncomeTaxClassificationList"
                STartProgressBar()
                ' Both objects are created with CreateObject and held As Object, so every call
                ' made on them is late-bound and resolved through COM at run time. A misspelt
                ' member fails only when it is reached.
                Dim gTallyObjApp As Object = Nothing
                Dim rset As Object = Nothing
                Try
                    ' ODBC data sources are registered separately for 32-bit and 64-bit processes.
                    ' The DSN is therefore chosen from the pointer size of the running process: 4
                    ' bytes for 32-bit, 8 for 64-bit.
                    If IntPtr.Size = 4 Then
                        ' The same ADODB connection class serves both branches; only the DSN name
                        ' passed to Open differs with the process bitness.
                        gTallyObjApp = CreateObject("ADODB.Connection")
                        ' Opening by DSN alone leaves everything else to the data source's
                        ' registered settings, whereas BadDebts4Ledgers also spells out the port,
                        ' driver and server in its connection string.
                        gTallyObjApp.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        gTallyObjApp = CreateObject("ADODB.Connection")
                        gTallyObjApp.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    ' The Exit Sub below bypasses the restoring lines at the end of the method, so
                    ' alerts and screen updating are switched back on here first.
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The form is closed here because the Exit Sub that follows skips the Me.Close
                    ' placed after the outer Try.
                    Me.Close()
                    Exit Sub
                End Try
                Dim dispflg As Integer = 1
                Try
                    ' The query below is opened and then closed without any of its rows being
                    ' read. Its only effect on the run is to confirm, before any report starts,
                    ' that the connection can answer a query.
                    rset = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient. In Open, 1 is adOpenKeyset and 3 is adLockOptimistic.
                    rset.CursorLocation = 3
                    ' A failure opening this query ends the run the same way as a failed
                    ' connection: the user is told and the form closes before any report runs.
                    rset.Open("Select " & gSQLString & " from  " & gCollectionName & " ", gTallyObjApp, 1, 3)
                    ' HttpReplace gets its own Try so that an error from it is not taken by the
                    ' Catch below as a failed query, which would end the run.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' This path runs when the connection opened but the query failed, so unlike
                    ' the connection failure path it also closes the connection before the form
                    ' closes.
                    HttpReplace()
                    EndProgressBar()
                    ' The connection is closed in a Try of its own, so a failure to close does not
                    ' stop the settings from being restored or the message from showing.
                    Try
                        gTallyObjApp.Close()
                    Catch ex2 As Exception

                    End Try
                    ' The settings are restored here for the same reason as on the connection
                    ' failure path: the Exit Sub below skips the end of the method.
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try
                ' The recordset is closed before the connection it was opened on. An error from
                ' either is swallowed, and the run continues to the year values.
                Try
                    rset.Close()
                    gTallyObjApp.Close()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ' gReMinVal is not declared in this method, so the opening year is kept outside it as
            ' the text typed in the box, without Trim, next to the closing year set below.
            gReMinVal = Txt_YearBegin.Text
            Dim gReMaxVal1 As Integer

            ' The closing year is one more than the opening year, kept as a string: "2023" gives
            ' "2024". If the text is not a number, CInt throws. The outer handler then restores
            ' alerts and screen updating, and the form closes without a message.
            gReMaxVal1 = CInt(gReMinVal) + 1
            ' The closing year is stored back as text, so both year values are strings by the time
            ' the report routines are called.
            gReMaxVal = CStr(gReMaxVal1)
            ' ListOfLedgers is called once, after both year values are set and before the first
            ' report block. It sits in no inner Try, so an error from it goes to the outer Catch
            ' and no report is produced.
            ListOfLedgers()

            ' The reports run in a fixed order, and that order becomes the tab order set at the
            ' end.
            If Chk_MonthwiseBreakupExpenseLedgers.Checked Then
                processThread.Show("Loading Month-wise Breakup Expenses Ledgers Transactions...Please Wait")
                Try

                    ' Both are emptied first so that names and rows left from the previous report
                    ' do not carry into this one. Errors while loading are swallowed, leaving
                    ' whatever the list then holds.
                    Chk_SelectLedger.Items.Clear()
                    DGV_ExtractMonthly.Rows.Clear()
                    LoadLedgerNamesAsPerExpenses()
                    SelectAll(Chk_SelectLedger)
                Catch ex As Exception

                End Try

                ' CheckedItems is read after SelectAll, so every loaded ledger is extracted. If
                ' loading failed and the list is empty, cnt is -1 and the loop does not run.
                Dim cnt As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For k As Integer = 0 To cnt
                    ' Selected_Item is set to the current ledger name before each extraction call,
                    ' one call per checked ledger.
                    Selected_Item = Chk_SelectLedger.CheckedItems(k).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                    ' This call is in no inner Try. An error while extracting one ledger jumps to
                    ' the outer Catch, so the remaining ledgers and every later report are skipped
                    ' and the form closes.
                    MonthWise_ExpensesLedgers()
                    EndProgressBar()
                Next

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' FreezeHeaderRow is called once, after the last ledger, so it acts only on the
                ' sheet active at that moment, not once per ledger.
                FreezeHeaderRow()
                EndProgressBar()
                ' ShtArrangement takes whatever sheet is active at this point, so each extraction
                ' has to leave its own output sheet active. Otherwise another sheet is recorded
                ' and later moved in its place.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If
            ' The income block repeats the expense block step for step, with its own loader and
            ' extraction call. Its loop is likewise outside any inner Try, so a failed extraction
            ' ends the run.
            If Chk_MonthwiseBreakupIncomeLedgers.Checked Then
                processThread.Show("Loading Month-wise Breakup Income Ledgers Transactions...Please Wait")
                Try

                    Chk_SelectLedger.Items.Clear()
                    DGV_ExtractMonthly.Rows.Clear()
                    LoadLedgerNamesAsPerIncomes()
                    SelectAll(Chk_SelectLedger)
                Catch ex As Exception

                End Try

                Dim cnt As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For k As Integer = 0 To cnt
                    Selected_Item = Chk_SelectLedger.CheckedItems(k).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                    MonthWise_IncomeLedgers()
                    EndProgressBar()
                Next

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ' When both month-wise ledger reports are ticked, this name follows the expense
                ' sheet's name in ShtArrangement, and the final tabs keep that order.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            ' This report and the next fill the ledger list from the same loader; they differ only
            ' in the extraction call made for each ledger.
            If Chk_MonthwisePurchasesAsPerProductType.Checked Then
                processThread.Show("Loading Month-wise Purchases As Per Product Type Transactions...Please Wait")
                Try
                    Chk_SelectLedger.Items.Clear()
                    DGV_ExtractMonthly.Rows.Clear()
                    ' The same purchase loader runs again in the next block. Each purchase report
                    ' therefore starts from a freshly loaded and fully ticked list, and neither
                    ' depends on the other having run.
                    LoadLedgerNamesAsPerPurchaseAccount()
                    SelectAll(Chk_SelectLedger)
                Catch ex As Exception

                End Try
                Dim cnt As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For k As Integer = 0 To cnt
                    Selected_Item = Chk_SelectLedger.CheckedItems(k).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                    ' Only this call differs from the purchase-type block below. Like the
                    ' month-wise loops above, it runs outside any inner Try.
                    MonthWise_PurchaseAsPerPurchaseType_Product()

                    EndProgressBar()
                Next

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' Purchases by purchase type come after purchases by product type, so with both ticked
            ' the product-type sheet is arranged first.
            If Chk_MonthwisePurchasesAsPerPurchaseType.Checked Then
                processThread.Show("Loading Month-wise Purchases As Per Purchase Type Transactions...Please Wait")
                Try
                    Chk_SelectLedger.Items.Clear()
                    DGV_ExtractMonthly.Rows.Clear()
                    LoadLedgerNamesAsPerPurchaseAccount()
                    SelectAll(Chk_SelectLedger)
                Catch ex As Exception

                End Try
                Dim cnt As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For k As Integer = 0 To cnt
                    Selected_Item = Chk_SelectLedger.CheckedItems(k).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                    MonthWise_PurchaseAsPerPurchaseType_Customer()
                    EndProgressBar()
                Next

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If
            ' This report and the next share the sales loader; only the per-ledger extraction call
            ' differs.
            If Chk_MonthwiseSalesAsPerProductType.Checked Then
                processThread.Show("Loading Month-wise Sales As Per Product Type Transactions...Please Wait")
                Try
                    Chk_SelectLedger.Items.Clear()
                    DGV_ExtractMonthly.Rows.Clear()
                    ' As with purchases, the sales list is reloaded in each of the two sales
                    ' blocks, so unticking one of them does not change what the other extracts.
                    LoadLedgerNamesAsPerSalesAccount()
                    SelectAll(Chk_SelectLedger)
                Catch ex As Exception

                End Try
                Dim cnt As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For k As Integer = 0 To cnt
                    Selected_Item = Chk_SelectLedger.CheckedItems(k).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                    MonthWise_SalesAsPerSalesType_Product()
                    EndProgressBar()
                Next
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' The sales pair runs product type first and sales type second, mirroring the purchase
            ' pair, and their sheets are arranged in that order.
            If Chk_MonthwiseSalesAsPerSalesType.Checked Then
                processThread.Show("Loading Month-wise Sales As Per Sales Type Transactions...Please Wait")
                Try
                    Chk_SelectLedger.Items.Clear()
                    DGV_ExtractMonthly.Rows.Clear()
                    LoadLedgerNamesAsPerSalesAccount()
                    SelectAll(Chk_SelectLedger)
                Catch ex As Exception

                End Try
                Dim cnt As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For k As Integer = 0 To cnt
                    Selected_Item = Chk_SelectLedger.CheckedItems(k).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                    MonthWise_SalesAsPerSalesType_Customer()
                    EndProgressBar()
                Next
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            ' Of all the report blocks, only the two outstanding blocks and the two overdue blocks
            ' sort their sheet and call Delete_ParentAndPrimaryGroup before recording it.
            If Chk_OutstandingNetPendingPayables.Checked Then
                processThread.Show("Loading Outstanding Net Panding Payable Transactions...Please Wait")
                Try
                    ' Only the report call is guarded. If it throws, the block still freezes,
                    ' tests A1, sorts and records whatever sheet is active afterwards, which can
                    ' be the previous report's sheet.
                    OutStandingPayable()

                Catch ex As Exception
                    EndProgressBar()
                End Try
                ' The header row is frozen before the A1 test, so a sheet with no records gets it
                ' too.
                FreezeHeaderRow()
                ' A sheet whose A1 reads "No Records Found" is left unsorted, but it is still
                ' recorded further down.
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    ' The sort below reaches the worksheet through this name but takes its key
                    ' range from ActiveSheet. Both must still refer to the same sheet after
                    ' AccountForNext3Options runs.
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AccountForNext3Options()
                    ' UsedRange counts rows from the first used row, so this equals the last row
                    ' only while the data starts in row 1. With a header and 40 data rows it is
                    ' 41, which gives the key D2:D41.
                    Dim RowsCount As Integer =
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    'Selct range
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & RowsCount & "").Select
                    ' The selection and the active cell do not steer the sort, which works on the
                    ' explicit ranges set below. The overdue blocks leave out these two lines
                    ' altogether.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Activate
                    ' Clearing first keeps sort fields left from any earlier sort on this sheet
                    ' from being applied along with column D.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
                    ' The key is column D, rows 2 to RowsCount, sorted in descending order, so
                    ' header row 1 stays out of the key.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & RowsCount & ""), SortOn:=XlSortOn.xlSortOnValues,
                                    Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
                    ' None of the sort steps are in an inner Try, so an Excel error while building
                    ' or applying the sort ends the run through the outer Catch.
                    With Globals.ThisAddIn.Application.ActiveWorkbook _
                            .Worksheets(Act_ShtName).Sort
                        ' Columns A to G form the block whose rows move together, so only data
                        ' within those seven columns stays aligned with its row after the sort.
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & RowsCount & ""))

                        ' With Header set to xlYes, row 1 stays in place as titles even though it
                        ' lies inside the set range.
                        .Header = XlYesNoGuess.xlYes
                        ' Text in the key column is compared without regard to case.
                        .MatchCase = False
                        ' Constants.xlBoth has the value 1, the same as xlSortColumns, so rows are
                        ' reordered top to bottom.
                        .Orientation = Constants.xlBoth
                        ' xlPinYin changes only the ordering of Chinese text; other values sort as
                        ' usual.
                        .SortMethod = XlSortMethod.xlPinYin

                        ' Apply sorts rows 2 onward of A1:G by column D, largest first. For
                        ' example, values 5, 20 and 12 in column D become 20, 12 and 5, and each
                        ' value takes its whole row with it.
                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' The columns are removed only after the sort has used column D. Deleting a
                    ' column to the left of D first would move the key to a different column.
                    Delete_ParentAndPrimaryGroup()
                End If
                ' The sheet is recorded even when it holds no records, so empty report sheets are
                ' still put in order with the rest.
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            If Chk_OutstandingNetPendingReceivables.Checked Then
                processThread.Show("Loading Outstanding Net Panding Receivable Transactions...Please Wait")
                Try
                    ' The routine name is used as it stands. Its errors are handled as in the
                    ' payables block: the progress bar is ended and the steps below run on
                    ' whatever sheet is active.
                    OutStandingReceiable()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    ' As in the payables block, the sort addresses the sheet by this name and the
                    ' key range by ActiveSheet, so the two must match.
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AccountForNext3Options()
                    ' UsedRange is read again for this sheet, and its count sets the last row of
                    ' both the D2:D key and the A1:G block below.
                    Dim RowsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    'Selct range
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & RowsCount & "").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Activate
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & RowsCount & ""), SortOn:=XlSortOn.xlSortOnValues,
                                Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook _
                        .Worksheets(Act_ShtName).Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & RowsCount & ""))

                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin

                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' As with payables, the Parent and PrimaryGroup columns go only after the
                    ' sort, and only for whichever of the two boxes the user left unticked.
                    Delete_ParentAndPrimaryGroup()
                End If
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            ' Overdue payables runs after both outstanding reports. With all four ticked, the tab
            ' order is outstanding payables, outstanding receivables, overdue payables and then
            ' overdue receivables.
            If Chk_OverduePayables.Checked Then
                processThread.Show("Loading Overdue Payable Transactions...Please Wait")
                Try
                    Overdue_Payables()

                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The overdue blocks call AccountFor3Options where the outstanding blocks call
                    ' AccountForNext3Options. They also build the sort without first selecting the
                    ' range or activating D2.
                    AccountFor3Options()
                    ' This count sets the last row of both the key and the nine-column block. With
                    ' a header and 15 overdue rows it is 16, giving D2:D16 and A1:I16.
                    Dim RowsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & RowsCount & ""), SortOn:=XlSortOn.xlSortOnValues,
                                    Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook _
                            .Worksheets(Act_ShtName).Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:I" & RowsCount & ""))

                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin

                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Delete_ParentAndPrimaryGroup()
                End If
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_OverdueReceivables.Checked Then
                processThread.Show("Loading Overdue Receiveable Transactions...Please Wait")
                Try
                    Overdue_Receiables()

                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' As in the outstanding blocks, the sheet name and ActiveSheet must still
                    ' refer to the same sheet when the sort is built.
                    AccountFor3Options()
                    Dim RowsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & RowsCount & ""), SortOn:=XlSortOn.xlSortOnValues,
                                Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook _
                        .Worksheets(Act_ShtName).Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:I" & RowsCount & ""))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin

                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' As in the overdue payables block, the unwanted group columns are removed
                    ' only once the nine-column sort is done.
                    Delete_ParentAndPrimaryGroup()
                End If
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' Repeated transactions are recorded without a No Records Found test, a sort or any
            ' detail step. The sheet is frozen and named in ShtArrangement as the routine leaves
            ' it.
            If Chk_RepeatedTransactionsAsperLedgerAcs.Checked Then
                processThread.Show("Loading Repeated Transactions As Per Ledger Accounts...Please Wait")
                Try

                    RepeatedTransactionsAsPerLedgers()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            ' Summary of balances, like repeated transactions, is recorded without a sort, a No
            ' Records Found test or any detail step.
            If Chk_SummaryBalancesGroup.Checked Then
                processThread.Show("Loading Summary Balance Group Transactions...Please Wait")
                Try

                    SummaryOfBalance()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            ' Periodic payments and receipts is the first block with an optional detail step. The
            ' voucher or ledger detail sheet it adds is recorded right after the report sheet, but
            ' daily breakup sheets are not recorded.
            If Chk_PeriodicPaymentsAndReceipts.Checked Then
                processThread.Show("Loading Periodic Payments and Receipts Transactions...Please Wait")
                Try
                    PeriodicPaymentReceipt()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ' The report sheet is recorded before any detail sheet, so in the final tab order
                ' its detail sheet follows it.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

                Try
                    ' Detail is added only when it is asked for and the report sheet has records.
                    ' The three radio buttons decide the kind; if none is set, nothing more is
                    ' added.
                    If Chk_PeriodicPaymentsAndReceiptsVch.Checked = True Then
                        ' If A1 is empty, its value is Nothing, and VB compares Nothing as an
                        ' empty string, so detail is still added. Only the exact marker text skips
                        ' it.
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ' This runs while the report sheet just recorded is still the active
                            ' sheet.
                            ReadLedgerNameFromActiveSheet()
                            Try
                                ' The radio buttons are tested in the order vouchers, ledgers,
                                ' daily breakup, so at most one kind of detail is added for each
                                ' report.
                                If Rb_Vouchers.Checked = True Then
                                    ' GFName is assigned before each detail call. TV_ values go
                                    ' with the voucher branch and LV_ values with the ledger
                                    ' branch.
                                    GFName = "TV_PeriodicPymtRcpt"
                                    ' The detail call starts while the periodic report sheet is
                                    ' still active, and whatever sheet is active when it returns
                                    ' is the one recorded next.
                                    ListOfLedgersDetails4Vouchers()
                                    ' This block freezes the header of its voucher and ledger
                                    ' detail sheets. The detail branches in the blocks below
                                    ' record their sheets without that call.
                                    FreezeHeaderRow()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_PeriodicPymtRcpt"
                                    ListOfLedgersDetails4Ledgers()
                                    FreezeHeaderRow()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        ' If ticking the ledgers fails, the error is ignored and
                                        ' the loop extracts only those that ended up checked. With
                                        ' none checked, cnt is -1 and nothing runs.
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    ' Daily breakup sheets are not added to ShtArrangement, so the
                                    ' reorder step leaves them where they are created. Every
                                    ' ledger in Chk_ListOfLedgers is checked first, so all of them
                                    ' are extracted.
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ' An error in one ledger's breakup is caught by the Try
                                        ' around the branch. That stops the remaining ledgers of
                                        ' this report, but the next report block still runs.
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If

            ' Advances from customers follows the periodic pattern: the report, the frozen header
            ' and the recorded name, then optional detail gated by its own Vch box and chosen by
            ' the radio buttons.
            If Chk_AdvancesFromCustomers.Checked Then
                processThread.Show("Loading Advance From Customers Transactions...Please Wait")
                Try
                    AdvanceFromCustomers()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()

                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

                Try
                    If Chk_AdvancesFromCustomersVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ' The ledger names are read from the advances sheet recorded just
                            ' above, which is still the active sheet.
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    ' The TV_ value tags voucher detail for this report. Each
                                    ' block below sets its own pair of TV_ and LV_ names before
                                    ' the detail calls.
                                    GFName = "TV_AdvanceFromCustomer"
                                    ' No FreezeHeaderRow follows the detail call here, unlike in
                                    ' the periodic block, so the detail sheet is recorded as the
                                    ' call leaves it.
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_AdvanceFromCustomer"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If


            ' Advances to staff repeats the customer advances steps, with its own report routine,
            ' Vch box and GFName values.
            If Chk_AdvancesToStaff.Checked Then
                processThread.Show("Loading Advances To Staff Transactions...Please Wait")
                Try
                    ' A failure here is caught and the block continues, so the staff Vch test
                    ' reads A1 of whichever sheet is then active.
                    AdvanceToStaffTrans()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()

                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_AdvancesToStaffVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_AdvanceToStaff"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_AdvanceToStaff"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If


            ' The three advance blocks run in the order customers, staff, suppliers, and their
            ' sheets are arranged in that order.
            If Chk_AdvancesToSuppliers.Checked Then
                processThread.Show("Loading Advances To Suppliers Transactions...Please Wait")
                Try
                    AdvanceToSuppliers()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()

                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_AdvancesToSuppliersVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_AdvancesToSuppliers"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_AdvancesToSuppliers"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If



            ' The fixed asset blocks run additions, then analysis, then sold, and that is also
            ' their final tab order.
            If Chk_FixedAssetAdditionsDuringYear.Checked Then
                processThread.Show("Loading Fixed Assets - Additionals During the Year Transactions...Please Wait")
                Try
                    FixedAssets_AdditionsDuringYear()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_FixedAssetAdditionsDuringYearVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_FixedAssetsAddtDuringYr"
                                    ' The additions report uses its own voucher and ledger detail
                                    ' calls; only the daily breakup branch uses the shared one.
                                    ListOfLedgersDetails4VouchersFSAdditionDuringYear()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_FixedAssetsAddtDuringYr"
                                    ListOfLedgersDetails4LedgersFSAdditionDuringYear()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            If Chk_FixedAssetAnalysis.Checked Then
                processThread.Show("Loading Fixed Assets Analysis Transactions...Please Wait")
                Try
                    FixedAssetsAnalysis()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_FixedAssetAnalysisVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_FixedAssetsAnalysis"
                                    ' Fixed asset analysis uses the shared voucher and ledger
                                    ' detail calls, unlike the additions and sold reports on
                                    ' either side of it.
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_FixedAssetsAnalysis"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            If Chk_FixedAssetsSoldDuringYear.Checked Then
                processThread.Show("Loading Fixed Assets - Sold During the Year Transactions...Please Wait")
                Try
                    FixedAssets_SoldDuringYear()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_FixedAssetsSoldDuringYearVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_FixedAssetsSoldDuringYr"
                                    ' The sold-during-year report likewise has its own voucher and
                                    ' ledger detail calls.
                                    ListOfLedgersDetails4VouchersFSSoldDuringYear()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_FixedAssetsSoldDuringYr"
                                    ListOfLedgersDetails4LedgersFSSoldDuringYear()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If


            If Chk_LoansRepayments.Checked Then
                processThread.Show("Loading Loan Repayments Transactions...Please Wait")
                Try
                    ' LoansRepayments4Ledgers is guarded like the other report calls: an error
                    ' ends the progress bar, and the freeze, the recording and the detail step
                    ' still run.
                    LoansRepayments4Ledgers()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()

                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_LoansRepaymentsVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_LoansRepayments"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_LoansRepayments"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            If Chk_PendingAdvances.Checked Then
                processThread.Show("Loading Pending Advances Transactions...Please Wait")
                Try
                    PendingAdvances()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                ' No FreezeHeaderRow call follows this report, so the pending advances sheet is
                ' recorded with its header row as the routine left it.
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_PendingAdvancesVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_PendingAdvances"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_PendingAdvances"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            If Chk_TransInBadDebts.Checked Then
                processThread.Show("Loading Transactions In Bed Debts...Please Wait")
                Try
                    TransactionsInBadDebts()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_TransInBadDebtsVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_TransInBadDebts"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_TransInBadDebts"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If


            If Chk_TransInterestAndLatefees.Checked Then
                processThread.Show("Loading Transactions Interest And Late Fees...Please Wait")
                Try
                    TransInterestAndLateFees()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_TransInterestAndLatefeesVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_TransInterestAndLateFees"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_TransInterestAndLateFees"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Salary payable is the last report block, so its sheet, or its last voucher or ledger
            ' detail sheet, is the last name in ShtArrangement and lands last among the arranged
            ' tabs.
            If Chk_TransInSalaryPayable.Checked Then
                processThread.Show("Loading Transactions In Salary Payable...Please Wait")
                Try
                    TransInSalaryPayable()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_TransInSalaryPayableVch.Checked = True Then
                        Dim VchNoFound As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If VchNoFound = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GFName = "TV_TransInSalaryPayable"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_TransInSalaryPayable"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    Dim cnt As Integer = Chk_ListOfLedgers.CheckedItems.Count - 1
                                    For k As Integer = 0 To cnt
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(k).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Every report block has finished by this point unless an unguarded step, such as a
            ' month-wise extraction or a sort, sent control to the outer Catch.
            EndProgressBar()

            ' The sheet named by Deleted_ShtName1 is removed only after every report has run. This
            ' method reads that name but does not set it.
            Try
                ' Alerts are turned off again so Excel deletes the sheet without asking. If
                ' Deleted_ShtName1 names no sheet, the error is swallowed.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
            Catch ex As Exception

            End Try

            Try
                ' The list box is cleared and refilled from ShtArrangement, and the reorder below
                ' reads the names from the list box, not from ShtArrangement.
                lb_ArrangeSheets.Items.Clear()
                ' If a report leaves an earlier report's sheet active, that name is recorded twice
                ' and listed twice here. The loop below then moves that sheet twice, and the later
                ' move decides where it ends up.
                For shName As Integer = 0 To ShtArrangement.Count - 1
                    lb_ArrangeSheets.Items.Add(ShtArrangement(shName).ToString)
                Next
            Catch ex As Exception

            End Try
            Try
                ' Each pass moves recorded sheet i+1 to tab position i+1, counting tabs from 1.
                ' With recorded order A, B, C: pass 0 puts B first and pass 1 puts C second,
                ' giving B, C and then the rest. The move of A further down then puts it before
                ' them, ending with A, B, C at the front.
                For i As Integer = 0 To lb_ArrangeSheets.Items.Count - 2
                    ' A recorded name that matches no sheet fails only its own move, and the loop
                    ' goes on with the next one.
                    Try
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(i + 1)).Activate()
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(i + 1)).Move(Before:=Globals.ThisAddIn.Application.Sheets(i + 1))
                    Catch ex As Exception

                    End Try

                Next
                ' Save runs between the loop and the move of the first recorded sheet, so the
                ' saved file holds the order from before that last move. An error from Save also
                ' skips that move.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                ' The first recorded sheet is moved last, to tab position 1, ahead of the sheets
                ' the loop placed. With an empty list the loop does nothing and Items(0) throws
                ' here, so the catch ends this step after the save.
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Activate()
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Move(Before:=Globals.ThisAddIn.Application.Sheets(1))
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' A missing Sheet1 raises an error, and so does deleting the only visible sheet;
                ' both are swallowed.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            Catch ex As Exception

            End Try
            Try
                ' The index is built only when Chk_IndexSheet is ticked and at least one of the 24
                ' report boxes is too. An error from IndexSheet is swallowed, and the success
                ' message below still follows.
                If Chk_IndexSheet.Checked = True Then
                    If (Chk_FixedAssetAdditionsDuringYear.Checked Or Chk_FixedAssetsSoldDuringYear.Checked Or Chk_FixedAssetAnalysis.Checked Or Chk_SummaryBalancesGroup.Checked _
                        Or Chk_AdvancesFromCustomers.Checked Or Chk_AdvancesToSuppliers.Checked Or Chk_PendingAdvances.Checked _
                        Or Chk_AdvancesToStaff.Checked Or Chk_MonthwiseSalesAsPerSalesType.Checked Or Chk_MonthwiseSalesAsPerProductType.Checked Or Chk_MonthwisePurchasesAsPerPurchaseType.Checked Or Chk_MonthwisePurchasesAsPerProductType.Checked _
                        Or Chk_MonthwiseBreakupIncomeLedgers.Checked Or Chk_MonthwiseBreakupExpenseLedgers.Checked Or Chk_LoansRepayments.Checked _
                        Or Chk_TransInSalaryPayable.Checked Or Chk_TransInBadDebts.Checked Or Chk_TransInterestAndLatefees.Checked _
                        Or Chk_OverduePayables.Checked Or Chk_OutstandingNetPendingPayables.Checked Or Chk_OverdueReceivables.Checked Or Chk_OutstandingNetPendingReceivables.Checked _
                        Or Chk_PeriodicPaymentsAndReceipts.Checked Or Chk_RepeatedTransactionsAsperLedgerAcs.Checked) Then
                        Dim VchNoFound As String = Nothing
                        VchNoFound = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' If Sheet1 is still active, its delete did not happen, and that is taken
                        ' here to mean no report sheet was made. No index is built in that case.
                        If VchNoFound = "Sheet1" Then
                        Else
                            IndexSheet()
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            ' Screen updating comes back on before the success message, so the finished workbook
            ' can be redrawn while the message is shown.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Try
                If (Chk_FixedAssetAdditionsDuringYear.Checked Or Chk_FixedAssetsSoldDuringYear.Checked Or Chk_FixedAssetAnalysis.Checked Or Chk_SummaryBalancesGroup.Checked _
               Or Chk_AdvancesFromCustomers.Checked Or Chk_AdvancesToSuppliers.Checked Or Chk_PendingAdvances.Checked _
                Or Chk_AdvancesToStaff.Checked Or Chk_MonthwiseSalesAsPerSalesType.Checked Or Chk_MonthwiseSalesAsPerProductType.Checked Or Chk_MonthwisePurchasesAsPerPurchaseType.Checked Or Chk_MonthwisePurchasesAsPerProductType.Checked _
                Or Chk_MonthwiseBreakupIncomeLedgers.Checked Or Chk_MonthwiseBreakupExpenseLedgers.Checked Or Chk_LoansRepayments.Checked _
                Or Chk_TransInSalaryPayable.Checked Or Chk_TransInBadDebts.Checked Or Chk_TransInterestAndLatefees.Checked _
                Or Chk_OverduePayables.Checked Or Chk_OutstandingNetPendingPayables.Checked Or Chk_OverdueReceivables.Checked Or Chk_OutstandingNetPendingReceivables.Checked _
                Or Chk_PeriodicPaymentsAndReceipts.Checked Or Chk_RepeatedTransactionsAsperLedgerAcs.Checked) Then

                    Dim VchNoFound As String = Nothing
                    VchNoFound = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' This is the same Sheet1 test as above. The success message is skipped when
                    ' Sheet1 is still active, but alerts and screen updating are still restored at
                    ' the end of the method.
                    If VchNoFound = "Sheet1" Then
                    Else
                        MessageBox.Show("Successfully Imported the MIS Details related Reports.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' These restores sit inside the success branch. When that branch is
                        ' skipped, the lines after the outer Try restore both settings instead.
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End If

                End If
            Catch ex As Exception

            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Any failure not caught further in lands here. Alerts and screen updating are
            ' restored without a message, and the form still closes.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' Every path that reaches this line closes the form. Alerts and screen updating are turned
        ' on again after Close as well.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


    ''' <summary>
    ''' Removes the Parent column when Chk_Parent is unticked and the PrimaryGroup column when
    ''' Chk_PrimaryGroup is unticked, working on the active sheet through the selection. Each header
    ''' is found in row 1 by an exact, case-insensitive match, and its address is passed through
    ''' REMOVEALPHA to form the column reference that is deleted. The AutoFilter is then toggled
    ''' twice. Any error, including a header that is not there, ends the method silently.
    ''' </summary>
    Private Sub Delete_ParentAndPrimaryGroup()
        ' A single Try covers both removals and the final reset, so an error in the Parent step
        ' also skips the PrimaryGroup step and the closing reset.
        Try
            Dim Adr As String
            If Not Chk_Parent.Checked Then
                ' Selecting row 1 limits the Find below to the header row and makes A1 the active
                ' cell that Find starts from.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select() 'Reset
                ' Find searches the cells after the active cell first and wraps round, so A1 is
                ' checked last. LookAt xlWhole means a header must equal Parent exactly, apart
                ' from case, so PrimaryGroup or ParentGroup would not match. With no match, Find
                ' returns Nothing, and calling Select on it raises the error that ends the method.
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                    Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase _
                    :=False, SearchFormat:=False).Select()
                ' The selection is now the found header cell, so Address gives its absolute
                ' reference, such as $C$1 for a header in column C.
                Adr = Globals.ThisAddIn.Application.Selection.Address
                ' REMOVEALPHA's result is used unchanged as both ends of the Columns reference on
                ' the next line, so it has to be a form that Columns accepts.
                Adr = REMOVEALPHA(Adr)

                ' Deleting the whole column shifts every column to its right one place left, so
                ' any header found later sits one column further left than before.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(Adr & ":" & Adr).EntireColumn.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

                ' AutoFilter with no arguments toggles the filter on the current region. Calling
                ' it twice leaves the on or off state as it was, and a filter that was on is
                ' rebuilt over the region as it now stands.
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            End If
            ' The PrimaryGroup header is searched for afresh rather than taken from any earlier
            ' address, because removing Parent may already have shifted it one column left.
            If Not Chk_PrimaryGroup.Checked Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select() 'Reset
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                    Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase _
                    :=False, SearchFormat:=False).Select()
                Adr = Globals.ThisAddIn.Application.Selection.Address
                Adr = REMOVEALPHA(Adr)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(Adr & ":" & Adr).EntireColumn.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            End If
            ' The final reset runs even when both boxes are ticked and nothing was deleted, so the
            ' filter is toggled twice more and A1 is left selected.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset
        Catch ex As Exception

        End Try
    End Sub

End Class
