' Runs the audit exceptions export when OK is clicked. It first checks that at least one exception
' is ticked and a year is given, proves that Tally answers an ODBC query, and sets the shared year
' bounds. It then runs the block for each ticked exception in a fixed order: each block calls an
' extraction routine, freezes the header of the active sheet and appends that sheet's name to
' ShtArrangement. A ticked _Vch box adds voucher, ledger or daily breakup detail sheets, driven by
' GFName, Selected_Item and the Chk_ListOfLedgers list. AccountForHighOptions copies lookups from
' the Deleted_ShtName1 sheet as plain values, so they survive when the handler deletes that sheet,
' and Delete_ParentAndPrimaryGroup trims those columns. Finally the handler reorders tabs from
' ShtArrangement, removes Sheet1, can add an index sheet, saves and closes the form, with Excel
' alerts and screen updating off for most of the run and restored at the end.
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Win32
Imports System
Imports WINCER_PF


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole run happens inside this one handler. Every Exit Sub taken after Excel's display
    ''' settings are switched off restores them just before it. Any other path falls through to the
    ''' restore lines after Me.Close at the bottom.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles Btn_OK.Click
        ' ShtArrangement is cleared so that a second click on OK does not carry sheet names over
        ' from an earlier run. The order of the Add calls below sets the final tab order.
        ShtArrangement.Clear()

        ' This Try only guards the check box reads. Exit Sub inside it is not an exception, so it
        ' leaves the handler at once rather than being swallowed by the empty Catch.
        Try
            ' This list of main check boxes appears four times in this handler, at 26, 61, 1021
            ' and 1048. A new check has to be added to all four. The _Vch boxes are not counted,
            ' so ticking only a detail box is rejected here.
            If _
                Chk_CustomerBillWiseNo.Checked = True Or Chk_SuppliersBillWiseNo.Checked = True Or _
                Chk_DebtorsOBCashlnOutFlowZero.Checked = True Or Chk_CreditorsOBCashlnOutFlowZero.Checked = True Or _
                Chk_TransInCapitalWIP.Checked = True Or Chk_DebtorsLedgersBalancesLT1000.Checked = True Or _
                Chk_CreditorsLedgersBalancesLT1000.Checked = True Or Chk_FixedAssetsPurchasedLT5000.Checked = True Or _
                Chk_VouchersWithNoNarrations.Checked = True Or Chk_VouchersDebtorsLedgersJVs.Checked = True Or _
                Chk_VouchersCreditorsLedgersJVs.Checked = True Or Chk_LedgerAcsNotUsed.Checked = True Or _
                Chk_AcsWithNoTransactions.Checked = True Or Chk_TransactionsonHolidays.Checked = True Or _
                Chk_AcsSquaredOffDuringYear.Checked = True Or Chk_AcsOnlyCurrentYear.Checked = True Or _
                Chk_StockItemsNotUsedDuringYear.Checked = True Or Chk_StockItemsUsedOnlyCurrentYear.Checked = True Or _
                Chk_HightestAndLowestValueTrans.Checked = True Or Chk_SalesTransAccountedJVs.Checked = True Or _
                Chk_DebtorsBillWiseOSGr45Days.Checked = True Or Chk_DebtorsBillWiseOSLT180Days.Checked = True Or _
                Chk_CreditorsBillWiseOSGr45Days.Checked = True Or Chk_CreditorsBillWiseOSLT180Days.Checked = True Then

            Else
                ' Nothing has been switched off yet at this exit, so there is no display state to
                ' restore. The form stays open so the user can tick a check.
                MessageBox.Show("Please select at least any one to perform this function", "T-CAAT", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' In any other mode this blank test is skipped, but Txt_YearBegin.Text is still converted
        ' to a number further down on every run that gets past the Tally check.
        If Rb_Custom.Checked = True Then
            ' The year is required only in custom mode. An empty box keeps the form open with an
            ' error icon beside the text box.
            If Trim(Txt_YearBegin.Text) = "" Then
                ' No progress bar has been started by this handler yet when this exit is taken.
                EndProgressBar()
                ' Nothing in this handler clears this error. It stays beside the text box after
                ' the user types a year and clicks OK again.
                ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
                Exit Sub
            End If
        End If


        ' Holds the year after the typed beginning year. It is used only to fill gReMaxVal.
        Dim MaxYear As Integer
        ' A late-bound ADODB connection, declared outside the Try blocks so that the failure paths
        ' can still try to close it.
        Dim ConnectTally As Object

        ' This is the outer guard for the run. The extraction calls have their own Try blocks, so
        ' this Catch mostly receives failures from unguarded steps: the year conversion,
        ' FreezeHeaderRow, the post-processing calls and the sort in the highest and lowest block,
        ' and the ShtArrangement.Add lines.
        Try
            If _
                Chk_CustomerBillWiseNo.Checked = True Or Chk_SuppliersBillWiseNo.Checked = True Or _
                Chk_DebtorsOBCashlnOutFlowZero.Checked = True Or Chk_CreditorsOBCashlnOutFlowZero.Checked = True Or _
                Chk_TransInCapitalWIP.Checked = True Or Chk_DebtorsLedgersBalancesLT1000.Checked = True Or _
                Chk_CreditorsLedgersBalancesLT1000.Checked = True Or Chk_FixedAssetsPurchasedLT5000.Checked = True Or _
                Chk_VouchersWithNoNarrations.Checked = True Or Chk_VouchersDebtorsLedgersJVs.Checked = True Or _
                Chk_VouchersCreditorsLedgersJVs.Checked = True Or Chk_LedgerAcsNotUsed.Checked = True Or _
                Chk_AcsWithNoTransactions.Checked = True Or Chk_TransactionsonHolidays.Checked = True Or _
                Chk_AcsSquaredOffDuringYear.Checked = True Or Chk_AcsOnlyCurrentYear.Checked = True Or _
                Chk_StockItemsNotUsedDuringYear.Checked = True Or Chk_StockItemsUsedOnlyCurrentYear.Checked = True Or _
                Chk_HightestAndLowestValueTrans.Checked = True Or Chk_SalesTransAccountedJVs.Checked = True Or _
                Chk_DebtorsBillWiseOSGr45Days.Checked = True Or Chk_DebtorsBillWiseOSLT180Days.Checked = True Or _
                Chk_CreditorsBillWiseOSGr45Days.Checked = True Or Chk_CreditorsBillWiseOSLT180Days.Checked = True Then

            Else
                MessageBox.Show("Please select at least any one Assurance to display!", "T-CAAT", MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                Exit Sub
            End If

            ' From here on, every path restores screen updating before leaving: the two Tally
            ' failure exits do it themselves, and the outer Catch and the closing lines do it for
            ' the rest.
            Globals.ThisAddIn.Application.ScreenUpdating = False 'To Remove Flickering - DO NOT ENABLE WHOLE CODE THROUGH THIS, 
            ' Keeping alerts off stops Excel from prompting on the sheet deletes at 985 and 1015
            ' and on the Save at 1006.
            Globals.ThisAddIn.Application.DisplayAlerts = False 'To remove Salve File Overwrite Conformation Flickering
            STartProgressBar()

            ' A late-bound ADODB recordset used only for the test query. Its rows are never read,
            ' and it is closed before any worksheet is built.
            Dim RecordSellector As Object
            Dim Rws As Integer
            ' Together with LL_DisTable this forms the text "Select <fields> from <table>" for the
            ' test query below. The aliases in square brackets only name the returned columns.
            Dim LL_SearchItems As String
            Dim LL_DisTable As String
            Try

                LL_SearchItems = Nothing
                LL_DisTable = Nothing

                'Fields to Fetch
                LL_SearchItems = _
                    "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                'Table to Refer
                LL_DisTable = "IncomeTaxClassificationList"

                ' The progress bar is started a second time here, just before the Tally connection
                ' is attempted.
                STartProgressBar()

                ' The DSN is chosen by process bitness, as in BalanceInCWIP: a 4-byte pointer size
                ' uses the 32-bit DSN and an 8-byte size the 64-bit one. Any other size leaves
                ' ConnectTally unset, so the recordset open below fails and ends in the same
                ' "Cannot Connect" message.
                Try
                    'Connect to Default Path
                    If System.IntPtr.Size = 4 Then
                        ' Each branch creates its own connection object, so only the branch that
                        ' matches the process bitness ever opens a connection.
                        ConnectTally = CreateObject("ADODB.Connection")
                        ConnectTally.Open("DSN=TallyODBC_9000;")
                    ElseIf System.IntPtr.Size = 8 Then
                        ConnectTally = CreateObject("ADODB.Connection")
                        ConnectTally.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ed As Exception
                    ' A connection failure shows the message and closes the form without creating
                    ' any sheet. ScreenUpdating is turned back on first so Excel repaints behind
                    ' the message box.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The form is closed and the handler exits at once, so the restore lines at
                    ' the end of the handler are never reached. That is why alerts and screen
                    ' updating are turned back on just above.
                    Me.Close()
                    Exit Sub
                End Try
                Rws = 1
                Try
                    'Record set to connect Table in tally with Query
                    RecordSellector = CreateObject("ADODB.Recordset")
                    ' This is the same client-side cursor and Open argument pair that
                    ' BalanceInCWIP uses for its Tally query.
                    RecordSellector.CursorLocation = 3

                    ' A failing query is reported with the same message as a failing connection.
                    ' This select therefore checks that the company data can be read before any
                    ' sheet is built.
                    RecordSellector.Open("Select " & LL_SearchItems & " from  " & LL_DisTable & " ", ConnectTally, 1,
                                         3)
                    ' An error from HttpReplace after a successful query is ignored and extraction
                    ' goes on.
                    Try
                        HttpReplace()
                    Catch ad As Exception
                    End Try
                    Try
                        ' Both objects are closed straight after the test, so nothing later in
                        ' this handler reads through this connection. The extraction routines have
                        ' to reach Tally on their own, as BalanceInCWIP does.
                        RecordSellector.Close()
                        ConnectTally.Close()
                    Catch cl As Exception
                    End Try
                Catch ed As Exception
                    Try
                        ' The close has its own Try because ConnectTally may be unset or may
                        ' already have failed to open.
                        ConnectTally.Close()
                    Catch cl As Exception
                    End Try
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try
            Catch ed As Exception
            End Try

            ' gReMinVal and gReMaxVal are set here, once, before any extraction routine runs. A
            ' year text of "2023" gives gReMaxVal 2024.
            gReMinVal = Txt_YearBegin.Text 'MinVal  
            ' The check at 49 only rejects blank text. Non-numeric text throws here, the Catch at
            ' 1076 restores alerts and screen updating, and the form closes with no sheets.
            MaxYear = CInt(gReMinVal) + 1
            gReMaxVal = MaxYear 'Year2

            ' Runs once per click, after the year globals are set and before any check block.
            ' Whatever it prepares is therefore in place for all the blocks below.
            ListOfLedgers()


            ' The check blocks run in this fixed order, whatever order the boxes appear in or were
            ' ticked. That order decides when each sheet is created and, through ShtArrangement,
            ' the final order of the tabs.
            If Chk_CustomerBillWiseNo.Checked = True Then
                processThread.Show("Loading Customer where Bill Wise is not enabled Transactions...Please Wait")
                Try
                    ' A failure inside the routine is not reported to the user. The Catch ends the
                    ' progress bar and the run carries on with FreezeHeaderRow and the next ticked
                    ' check.
                    CustomerWithBillWiseNo()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ' The name recorded is whatever sheet is active after the extraction, so each
                ' extraction routine has to leave its own result sheet active. If the routine
                ' throws before creating that sheet, the Catch only ends the progress bar, and the
                ' previously active sheet is frozen and recorded again. The same pattern holds for
                ' every check below.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' Same plain pattern as the customer block: extract, freeze the header row, end the
            ' progress bar and record the active sheet's name. There is no detail view and no
            ' column trimming.
            If Chk_SuppliersBillWiseNo.Checked = True Then
                processThread.Show("Loading Supplier where Bill Wise is not enabled Transactions...Please Wait")
                Try
                    SupplierWithBillWiseNo()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' The debtor and creditor opening balance checks also use the plain pattern, so their
            ' sheets keep every column their routines write.
            If Chk_DebtorsOBCashlnOutFlowZero.Checked = True Then
                processThread.Show("Loading Debtors - OB/Cash lnflow/Out Flow is Zero Transactions...Please Wait")
                Try
                    Debtors_OpeningBalanceAndCashlnOutFlow()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_CreditorsOBCashlnOutFlowZero.Checked = True Then
                processThread.Show("Loading Creditors - OB/Cash lnflow/Out Flow is Zero Transactions...Please Wait")
                Try
                    Creditors_OpeningBalanceAndCashlnOutFlow()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' This block and the next one add post-processing. When the result has rows,
            ' AccountFor3Options4Acs runs on the sheet, and Delete_ParentAndPrimaryGroup then
            ' removes the Parent and PrimaryGroup columns whose check boxes are clear.
            If Chk_LedgerAcsNotUsed.Checked = True Then
                processThread.Show("Loading Ledger A/cs Not Used Transactions...Please Wait")
                Try
                    LedgerAccountNotUsed()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                ' The header row is frozen before the empty-result test, so a sheet holding only
                ' the "No Records Found" marker is frozen too.
                FreezeHeaderRow()
                ' A1 holding "No Records Found" marks an empty result. The post-processing runs
                ' only on a sheet that has rows.
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    ' Act_ShtName is set just before the post-processing calls, so it names the
                    ' sheet this check produced.
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AccountFor3Options4Acs()
                   
                    ' Delete_ParentAndPrimaryGroup finds its columns by their exact header text in
                    ' row 1. It must therefore run after whatever step writes the Parent and
                    ' PrimaryGroup headers. With both boxes ticked it deletes nothing and only
                    ' resets the filter.
                    Delete_ParentAndPrimaryGroup()
                End If
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

            End If

            ' Same post-processing as the unused ledger block, applied to the sheet that
            ' OnlyBalNotTrans leaves active.
            If Chk_AcsWithNoTransactions.Checked = True Then
                processThread.Show("Loading A/cs with No Transactions...Please Wait")
                Try
                    OnlyBalNotTrans()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AccountFor3Options4Acs()
                   
                    Delete_ParentAndPrimaryGroup()
                End If
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

            End If

            ' Plain pattern with no detail view. Stock item detail sheets are built only by the
            ' used-only-in-current-year check further down.
            If Chk_StockItemsNotUsedDuringYear.Checked = True Then
                processThread.Show("Loading Stock Items Not Used During Year Transactions...Please Wait")
                Try
                    StockItemNotUsedDuringYear()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            ' Here the result sheet gets Parent and PrimaryGroup filled into columns F and G by
            ' AccountForHighOptions. It is then sorted on column D, and the two columns are
            ' trimmed according to Chk_Parent and Chk_PrimaryGroup.
            If Chk_HightestAndLowestValueTrans.Checked = True Then
                processThread.Show("Loading Hightest & Lowest Value Transactions...Please Wait")
                Try
                    HighestLowestTransactions()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                Else
                    ' Act_ShtName must be set before AccountForHighOptions, which selects the
                    ' sheet by this name, and before the sort below, which reaches the sheet
                    ' through it.
                    Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' AccountForHighOptions has no Try of its own. If it throws, the error passes
                    ' through this block to the outer Catch, and the run ends without reordering
                    ' tabs, deleting helper sheets or saving.
                    AccountForHighOptions()
                    Dim GetLastRowNumber As Integer
                    ' The used row count equals the last row number only while the used range
                    ' starts at row 1, as it does with the header in A1. For a header plus 40 rows
                    ' it gives 41, so the key is D2:D41 and the range is A1:G41.
                    GetLastRowNumber = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    ' Sort fields stay on the worksheet's Sort object between sorts. Without
                    ' Clear, a key left from an earlier sort would remain and be applied first.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
                    ' Descending on column D puts the highest value first and the lowest last. The
                    ' key starts at row 2, so the header is never compared.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(
                        Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & GetLastRowNumber), SortOn:=XlSortOn.xlSortOnValues,
                        Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)

                    ' Worksheets(Act_ShtName) and ActiveSheet are the same sheet here, because
                    ' AccountForHighOptions selected Act_ShtName and leaves it active. The sort
                    ' object comes from the named sheet, while the key and range come from the
                    ' active one.
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort
                        ' The range includes the header row, and Header = xlYes keeps row 1 in
                        ' place. Any data right of column G would not move with its row.
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & GetLastRowNumber))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' On this sheet, the Parent and PrimaryGroup columns that may be deleted are
                    ' the F and G columns that AccountForHighOptions just filled and the sort just
                    ' moved with their rows.
                    Delete_ParentAndPrimaryGroup()
                End If
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            ' This and the next three overdue checks, for debtors and creditors at both ages,
            ' follow the plain pattern. This handler builds no detail view for any of them.
            If Chk_DebtorsBillWiseOSGr45Days.Checked = True Then
                processThread.Show("Loading Debtors - Bill Wise OS > 45 Days Transactions...Please Wait")
                Try
                    OverDue_DebtorsGreaterThen45Days()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_DebtorsBillWiseOSLT180Days.Checked = True Then
                processThread.Show("Loading Debtors - Bill Wise OS > 180 Days Transactions...Please Wait")
                Try
                    OverDue_DebtorsGreaterThen180Days()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_CreditorsBillWiseOSGr45Days.Checked = True Then
                processThread.Show("Loading Creditors - Bill Wise OS > 45 Days Transactions...Please Wait")
                Try
                    OverDue_CreditorsGreaterThen45Days()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_CreditorsBillWiseOSLT180Days.Checked = True Then
                processThread.Show("Loading Creditors - Bill Wise OS > 180 Days Transactions...Please Wait")
                Try
                    OverDue_CreditorsGreaterThen180Days()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If


            If Chk_TransInCapitalWIP.Checked = True Then
                processThread.Show("Loading Trans. in Capital Work in Progress Transactions...Please Wait")
                Try
                    ' BalanceInCWIP handles most of its own errors, shows its own wait message and
                    ' calls processThread.Close itself. When Tally is not open it shows a message
                    ' and returns without adding a sheet, so this Catch is rarely reached.
                    BalanceInCWIP()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                ' BalanceInCWIP already freezes the pane below row 1 of its sheet. FreezeHeaderRow
                ' is still called here, as in every block.
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    ' Detail sheets are built only when the check's _Vch box is ticked and its
                    ' result sheet has rows. ReadLedgerNameFromActiveSheet runs while that result
                    ' sheet is still active, right after its name is recorded, and before any
                    ' other sheet is activated.
                    If Chk_TransInCapitalWIP_Vch.Checked = True Then
                        ' A1's value is read into a String. An empty A1 does not equal the marker,
                        ' so the detail extraction still runs.
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        ' BalanceInCWIP writes this exact text into A1 after clearing the sheet
                        ' when its query returns no rows. This test and that routine must
                        ' therefore use the same wording.
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                ' Only one of the three view buttons applies. Each check and view
                                ' pair assigns its own GFName before calling the shared detail
                                ' routine.
                                If Rb_Vouchers.Checked = True Then 'Voucher
                                    ' GFName is set just before the detail routine and is not read
                                    ' anywhere in this handler. The TV_ prefix goes with the
                                    ' voucher view and LV_ with the ledger view, both on the same
                                    ' check suffix.
                                    GFName = "TV_TransInCapitalWIP"
                                    ListOfLedgersDetails4Vouchers()
                                    ' The detail sheet is recorded straight after its result
                                    ' sheet, so after the reorder its tab follows that result
                                    ' sheet.
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_TransInCapitalWIP"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        ' SelectAll ticks every listed ledger so that the loop
                                        ' below covers all of them. If it throws, the loop covers
                                        ' whatever was already ticked.
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    ' With no ticked ledgers the loop body never runs. Daily
                                    ' breakup sheets are not added to ShtArrangement, so the
                                    ' reorder at 999 does not place them.
                                    For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        ' Selected_Item is a shared value that is set before each
                                        ' call, one ledger at a time.
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                        ' The doubled quote marks in the literal each produce one
                                        ' quote character. For a ledger called Cash the message
                                        ' reads: Extracting "Cash" Daily BreakUp
                                        ' Transactions...Please wait.
                                        processThread.Show(
                                            "Extracting """ & Selected_Item &
                                            """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        ' EndProgressBar runs after each ledger, so every ledger
                                        ' gets its own wait message in turn.
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ac As Exception

                            End Try
                           
                        End If
                    End If
                Catch ac As Exception
                End Try
               
            End If

            ' Same result-then-detail pattern as the capital work in progress block, using the
            ' DebtLedgersBal1000 suffix for its detail sheet names.
            If Chk_DebtorsLedgersBalancesLT1000.Checked = True Then
                processThread.Show("Loading Debtors Ledgers having Balances <1000 Transactions...Please Wait")
                Try
                    DebtorLedgersHavingSmallBalances()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_DebtorsLedgersBalancesLT1000_Vch.Checked = True Then
                        ' CheckRec is a String, so any value in A1 is converted to text before the
                        ' comparison with the marker.
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then 'Voucher
                                    GFName = "TV_DebtLedgersBal1000"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_DebtLedgersBal1000"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                        processThread.Show(
                                            "Extracting """ & Selected_Item &
                                            """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ac As Exception
                            End Try
                        End If
                    End If
                Catch ac As Exception
                End Try

            End If


            ' Same result-then-detail pattern again, using the CredtLedgersBal1000 suffix.
            If Chk_CreditorsLedgersBalancesLT1000.Checked = True Then
                processThread.Show("Loading Creditors Ledgers having Balances <1000 Transactions...Please Wait")
                Try
                    CreditorLedgersHavingSmallBalances()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_CreditorsLedgersBalancesLT1000_Vch.Checked = True Then
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then 'Voucher
                                    GFName = "TV_CredtLedgersBal1000"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_CredtLedgersBal1000"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                        processThread.Show(
                                            "Extracting """ & Selected_Item &
                                            """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ac As Exception
                            End Try
                        End If
                    End If
                Catch ac As Exception
                End Try

            End If

            If Chk_FixedAssetsPurchasedLT5000.Checked = True Then
                processThread.Show("Loading Fixed Assets Purchased During Year < 5000 Transactions...Please Wait")
                Try
                    ' This check records no result sheet of its own. The ledgers it collects fill
                    ' Chk_ListOfLedgers, which the daily breakup loop below reads.
                    FixedAssetsPurchaseDuringYear4Ledgers()

                    Try
                        ' The list is cleared so that ledgers loaded by an earlier check in the
                        ' same run do not mix in. If the ledger array is empty the list stays
                        ' empty, and if it is Nothing, Count throws and the list also stays empty.
                        Chk_ListOfLedgers.Items.Clear()
                        For a As Integer = 0 To Ary_FixedAssetsPurchasedDuringYearLedgers.Count - 1
                            Chk_ListOfLedgers.Items.Add(Ary_FixedAssetsPurchasedDuringYearLedgers(a).ToString)
                        Next
                    Catch ex As Exception
                    End Try
                Catch aw As Exception
                    EndProgressBar()
                End Try
                ' EndProgressBar runs here whether or not the extraction failed. After a failure
                ' it has already run once inside the Catch.
                EndProgressBar()
                Try
                    ' Unlike the checks that read ledger names from a result sheet, this block has
                    ' no empty-result test. The detail routine runs whenever the _Vch box is
                    ' ticked, using whatever Chk_ListOfLedgers now holds.
                    If Chk_FixedAssetsPurchasedLT5000_Vch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then 'Voucher
                                GFName = "TV_FxdAssetsPurcDurYrLT5000"
                                ListOfLedgersDetails4VouchersFixedAssets()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ' Two names are recorded for this view: first the detail
                                    ' sheet, then the ledger list sheet named by ActualShtName.
                                    ' Their tabs follow in that order.
                                    ActualShtName = "LL_FxdAssetsPurcDurYrLT5000"
                                    ' DisplayListOfLedgers and FixedAssetsListOfLedgers share one
                                    ' Try. If the first throws, the second is skipped, and
                                    ' FreezeHeaderRow then works on whichever sheet is active,
                                    ' which may still be the detail sheet.
                                    DisplayListOfLedgers()
                                    FixedAssetsListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GFName = "LV_FxdAssetsPurcDurYrLT5000"
                                ListOfLedgersDetails4LedgersFixedAssets()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_FxdAssetsPurcDurYrLT5000"
                                    DisplayListOfLedgers()
                                    FixedAssetsListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then
                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception
                                End Try
                                ' The ledgers looped over here are the fixed-asset ledgers loaded
                                ' into the list above, not names read from a result sheet.
                                For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                    processThread.Show(
                                        "Extracting """ & Selected_Item &
                                        """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    EndProgressBar()
                                Next
                            End If
                        Catch ac As Exception
                        End Try

                    End If
                Catch ac As Exception
                End Try

            End If

            ' Nothing is produced unless the _Vch box is ticked. With Rb_DailyBreakup selected
            ' this check also adds no sheet.
            If Chk_VouchersWithNoNarrations.Checked = True Then
                ' The wait message is shown even when the _Vch box is clear, although nothing is
                ' built in that case.
                processThread.Show("Loading Vouchers With No Narrations Transactions...Please Wait")
                Try
                    If Chk_VouchersWithNoNarrations_Vch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then 'Voucher
                                GFName = "TV_VchrWithNoNarrations"
                                VouchersWithNoNarrations()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_VchrWithNoNarrations"
                                    ' Only DisplayListOfLedgers builds the ledger list sheet in
                                    ' this view. There is no companion list routine like the one
                                    ' in the fixed asset block.
                                    DisplayListOfLedgers()
                                Catch ex As Exception
                                End Try
                                ' If DisplayListOfLedgers throws, the detail sheet is still
                                ' active, so it is frozen and its name is recorded a second time.
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GFName = "LV_VchrWithNoNarrations"
                                VouchersWithNoNarrations4Ledgers()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_VchrWithNoNarrations"
                                    DisplayListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            End If
                        Catch ac As Exception
                        End Try

                    End If
                Catch ac As Exception
                End Try

            End If

            If Chk_VouchersDebtorsLedgersJVs.Checked = True Then
                processThread.Show("Loading Vouchers in Debtors ledgers having JV(s) Transactions...Please Wait")
                Try
                    ' If this throws, the clear and reload below is skipped. Chk_ListOfLedgers
                    ' then keeps the ledgers an earlier block loaded, and this check's detail
                    ' views read those.
                    SundryDebtors4Ledgers()

                    Try
                        ' The ledger list is cleared and reloaded with this check's debtor ledgers
                        ' before any detail view reads it.
                        Chk_ListOfLedgers.Items.Clear()
                        For a As Integer = 0 To Ary_SundryDebtorsLedgers.Count - 1
                            Chk_ListOfLedgers.Items.Add(Ary_SundryDebtorsLedgers(a).ToString)
                        Next
                    Catch ex As Exception
                    End Try
                Catch aw As Exception
                    EndProgressBar()
                End Try
                EndProgressBar()
                Try
                    If Chk_VouchersDebtorsLedgersJVs_Vch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then 'Voucher
                                GFName = "TV_VchDebtorsLedgersWithJVs"
                                ' The journal variants of the voucher and ledger detail routines
                                ' are used by three checks: the debtor JV, creditor JV and sales
                                ' JV checks. Each of these reloads Chk_ListOfLedgers from its own
                                ' array first.
                                ListOfLedgersDetails4VouchersWithJournal()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_VchDebtorsLedgersWithJVs"
                                    DisplayListOfLedgers()
                                    ' This runs only after DisplayListOfLedgers has returned
                                    ' without error, since both share one Try.
                                    SundryDebtorsListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GFName = "LV_VchDebtorsLedgersWithJVs"
                                ListOfLedgersDetails4LedgersWithJournal()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_VchDebtorsLedgersWithJVs"
                                    DisplayListOfLedgers()
                                    SundryDebtorsListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then
                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception
                                End Try
                                For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                    processThread.Show(
                                        "Extracting """ & Selected_Item &
                                        """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    EndProgressBar()
                                Next
                            End If
                        Catch ac As Exception
                        End Try

                    End If
                Catch ac As Exception
                End Try

            End If

            If Chk_VouchersCreditorsLedgersJVs.Checked = True Then
                processThread.Show("Loading Vouchers in Creditors ledgers having JV(s) Transactions...Please Wait")
                Try
                    ' Mirrors the debtor JV block. A failure here leaves the list as the previous
                    ' block loaded it, and the detail views below then read those ledgers.
                    SundryCreditors4Ledgers()
                    Try
                        ' The ledger list is cleared and reloaded with this check's creditor
                        ' ledgers before any detail view reads it.
                        Chk_ListOfLedgers.Items.Clear()
                        For a As Integer = 0 To Ary_SundryCreditorsLedgers.Count - 1
                            Chk_ListOfLedgers.Items.Add(Ary_SundryCreditorsLedgers(a).ToString)
                        Next
                    Catch ex As Exception
                    End Try
                Catch aw As Exception
                    EndProgressBar()
                End Try
                EndProgressBar()
                Try
                    If Chk_VouchersCreditorsLedgersJVs_Vch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then 'Voucher
                                GFName = "TV_VchCreditorsLedsWithJVs"
                                ListOfLedgersDetails4VouchersWithJournal()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_VchCreditorsLedsWithJVs"
                                    DisplayListOfLedgers()
                                    SundryCreditorsListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GFName = "LV_VchCreditorsLedsWithJVs"
                                ListOfLedgersDetails4LedgersWithJournal()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_VchCreditorsLedsWithJVs"
                                    DisplayListOfLedgers()
                                    SundryCreditorsListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then
                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception
                                End Try
                                For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                    processThread.Show(
                                        "Extracting """ & Selected_Item &
                                        """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    EndProgressBar()
                                Next
                            End If
                        Catch ac As Exception
                        End Try

                    End If
                Catch ac As Exception
                End Try
            End If

            ' The holidays check uses the generic voucher and ledger detail routines, like the
            ' capital work in progress and small-balance checks, and takes ledger names from its
            ' own result sheet.
            If Chk_TransactionsonHolidays.Checked = True Then
                processThread.Show("Loading Transactions on Holidays...Please Wait")
                Try
                    TransactionOnHoliday()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_TransactionsonHolidays_Vch.Checked = True Then
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then 'Voucher
                                    GFName = "TV_TransactionsOnHolidays"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_TransactionsOnHolidays"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                        processThread.Show(
                                            "Extracting """ & Selected_Item &
                                            """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ac As Exception
                            End Try
                        End If
                    End If
                Catch ac As Exception
                End Try

            End If

            ' The squared-off check and the current-year-only check after it follow the holidays
            ' pattern, each with its own GFName suffix.
            If Chk_AcsSquaredOffDuringYear.Checked = True Then
                processThread.Show("Loading A/cs Squared off during year Transactions...Please Wait")
                Try
                    AccountSquared()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_AcsSquaredOffDuringYear_Vch.Checked = True Then
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then 'Voucher
                                    GFName = "TV_AcsSquaredDuringYrs"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_AcsSquaredDuringYrs"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                        processThread.Show(
                                            "Extracting """ & Selected_Item &
                                            """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ac As Exception
                            End Try
                        End If
                    End If
                Catch ac As Exception
                End Try

            End If

            If Chk_AcsOnlyCurrentYear.Checked = True Then
                processThread.Show("Loading A/cs used only in Current Year Transactions...Please Wait")
                Try
                    UsedOnlyCurrentYear()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_AcsOnlyCurrentYear_Vch.Checked = True Then
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then 'Voucher
                                    GFName = "TV_AcsUsedOnlyCurrentYrs"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GFName = "LV_AcsUsedOnlyCurrentYrs"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                        processThread.Show(
                                            "Extracting """ & Selected_Item &
                                            """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        EndProgressBar()
                                    Next
                                End If
                            Catch ac As Exception
                            End Try
                        End If
                    End If
                Catch ac As Exception
                End Try
            End If

            ' Stock item detail works differently. It needs only the _Vch box, ignores the three
            ' view buttons, extracts every ticked item through StockItems4Vouchers and merges the
            ' results with CombineAllSheetIntoOne.
            If Chk_StockItemsUsedOnlyCurrentYear.Checked = True Then
                processThread.Show("Loading Stock Items Used Only in Current Year Transactions...Please Wait")
                Try
                    StockItemUsedOnlyDuringYear()
                Catch aw As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_StockItemsUsedOnlyCurrentYear_Vch.Checked = True Then
                        Dim CheckRec As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If CheckRec = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                SelectAll(Chk_ListOfLedgers)
                            Catch ex As Exception
                            End Try
                            ' CountOfStockItems takes the total item count, not the ticked count,
                            ' before the per-item loop runs.
                            CountOfStockItems = Chk_ListOfLedgers.Items.Count
                            For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                ' Selected_StockItem is a separate shared value from
                                ' Selected_Item. It is set before each StockItems4Vouchers call.
                                Selected_StockItem = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                processThread.Show(
                                    "Extracting """ & Selected_StockItem &
                                    """ Stock Item Transactions...Please wait.")
                                StockItems4Vouchers()

                            Next
                            ' Only the sheet active after CombineAllSheetIntoOne is recorded. The
                            ' per-item sheets from StockItems4Vouchers are not listed for
                            ' ordering.
                            CombineAllSheetIntoOne()

                            ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                        End If
                    End If
                Catch ac As Exception
                End Try

            End If

          
            ' The sales JV check mirrors the debtor and creditor JV checks: the routine runs,
            ' Ary_SalesAccountLedgers is copied into the list box, and the journal variants build
            ' the detail sheets.
            If Chk_SalesTransAccountedJVs.Checked = True Then
                processThread.Show("Loading Sales Trans Accounted as JV Transactions...Please Wait")
                Try
                    SalesTransAccountWithJournal4Ledgers()

                    Try
                        ' The ledger list is cleared and reloaded with this check's sales ledgers
                        ' before any detail view reads it.
                        Chk_ListOfLedgers.Items.Clear()
                        For a As Integer = 0 To Ary_SalesAccountLedgers.Count - 1
                            Chk_ListOfLedgers.Items.Add(Ary_SalesAccountLedgers(a).ToString)
                        Next
                    Catch ex As Exception
                    End Try
                Catch aw As Exception
                    EndProgressBar()
                End Try
                EndProgressBar()
                Try
                    If Chk_SalesTransAccountedJVs_Vch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then 'Voucher
                                GFName = "TV_SalesTransAcsAsJVs"
                                ListOfLedgersDetails4VouchersWithJournal()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_SalesTransAcsAsJVs"
                                    DisplayListOfLedgers()
                                    SalesAccountListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GFName = "LV_SalesTransAcsAsJVs"
                                ListOfLedgersDetails4LedgersWithJournal()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_SalesTransAcsAsJVs"
                                    DisplayListOfLedgers()
                                    SalesAccountListOfLedgers()
                                Catch ex As Exception
                                End Try
                                FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then
                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception
                                End Try
                                For x As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(x).ToString
                                    processThread.Show(
                                        "Extracting """ & Selected_Item &
                                        """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    EndProgressBar()
                                Next
                            End If
                        Catch ac As Exception
                        End Try

                    End If
                Catch ac As Exception
                End Try
               
            End If

            ' From here the workbook is tidied. Each remaining step has its own Try, so one
            ' failing does not stop the steps after it.
            EndProgressBar()

            ' The helper sheet is deleted only after every check has run, because lookup steps
            ' such as AccountForHighOptions read from it until then. They turn their results into
            ' plain values first, so the delete leaves no broken references.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deleted_ShtName1 is removed only if it exists; a missing sheet is ignored.
                ' Alerts are switched off again because Delete otherwise asks for confirmation.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
            Catch ae As Exception
            End Try

            Try
                ' The reorder loop reads from this list box, not from ShtArrangement, so the two
                ' must hold the same names in the same order.
                lb_ArrangeSheets.Items.Clear()

                For w As Integer = 0 To ShtArrangement.Count - 1
                    lb_ArrangeSheets.Items.Add(ShtArrangement(w).ToString)
                Next
            Catch ae As Exception
            End Try

            Try
                ' Each listed sheet is moved to the tab position just after the sheets already
                ' placed. For the list S0, S1, S2: a=0 puts S1 first, a=1 puts S2 second, and the
                ' move at 1009 then puts S0 in front, giving S0, S1, S2. With one entry this loop
                ' does not run, and only the move at 1009 applies.
                For a As Integer = 0 To lb_ArrangeSheets.Items.Count - 2
                    ' Each move has its own Try, so a name that no longer exists is skipped and
                    ' the rest are still placed. A name listed twice is moved twice and ends up
                    ' where its later entry puts it.
                    Try
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(a + 1)).Activate()
                        ' Sheets(a + 1) is a position, not a name. For a = 2 the entry is placed
                        ' before whatever sheet is third at that moment, which is the slot just
                        ' after the sheets already placed.
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(a + 1)).Move(Before:=Globals.ThisAddIn.Application.Sheets(a + 1))
                    Catch ex As Exception
                    End Try
                Next

                ' The first entry is placed last because moving it before Sheets(1) earlier would
                ' shift the positions the loop counts on. When ShtArrangement is empty, Items(0)
                ' throws and the Catch at 1010 skips placing it.
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Activate()
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Move(Before:=Globals.ThisAddIn.Application.Sheets(1))
            Catch ea As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The default "Sheet1" is removed when present. Excel refuses to delete the only
                ' sheet of a workbook, and that error is ignored.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            Catch ea As Exception
            End Try

            Try
                ' IndexSheet runs only after the reorder and the Sheet1 delete, so the tabs are
                ' already in their final order when it starts.
                If Chk_IndexSheet.Checked = True Then
                    If _
                        Chk_CustomerBillWiseNo.Checked = True Or Chk_SuppliersBillWiseNo.Checked = True Or _
                        Chk_DebtorsOBCashlnOutFlowZero.Checked = True Or Chk_CreditorsOBCashlnOutFlowZero.Checked = True Or _
                        Chk_TransInCapitalWIP.Checked = True Or Chk_DebtorsLedgersBalancesLT1000.Checked = True Or _
                        Chk_CreditorsLedgersBalancesLT1000.Checked = True Or Chk_FixedAssetsPurchasedLT5000.Checked = True Or _
                        Chk_VouchersWithNoNarrations.Checked = True Or Chk_VouchersDebtorsLedgersJVs.Checked = True Or _
                        Chk_VouchersCreditorsLedgersJVs.Checked = True Or Chk_LedgerAcsNotUsed.Checked = True Or _
                        Chk_AcsWithNoTransactions.Checked = True Or Chk_TransactionsonHolidays.Checked = True Or _
                        Chk_AcsSquaredOffDuringYear.Checked = True Or Chk_AcsOnlyCurrentYear.Checked = True Or _
                        Chk_StockItemsNotUsedDuringYear.Checked = True Or Chk_StockItemsUsedOnlyCurrentYear.Checked = True Or _
                        Chk_HightestAndLowestValueTrans.Checked = True Or Chk_SalesTransAccountedJVs.Checked = True Or _
                        Chk_DebtorsBillWiseOSGr45Days.Checked = True Or Chk_DebtorsBillWiseOSLT180Days.Checked = True Or _
                        Chk_CreditorsBillWiseOSGr45Days.Checked = True Or Chk_CreditorsBillWiseOSLT180Days.Checked = True Then
                        Dim CurrentSheetName As String = Nothing
                        ' Sheet1 can still be the active sheet here only if its delete above
                        ' failed, as it does when Sheet1 is the workbook's only sheet.
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' If "Sheet1" is still the active sheet, nothing was imported, so no index
                        ' sheet is added.
                        If CurrentSheetName = "Sheet1" Then
                        Else
                            IndexSheet()
                        End If
                    End If
                End If
            Catch ae As Exception
            End Try

            Try
                ' With alerts off, Excel shows no overwrite prompt during the save. Any error the
                ' save raises is ignored and the run goes on to the message.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ea As Exception
            End Try

            ' Screen updating is turned on before the success message is shown, so the imported
            ' sheets are drawn behind the dialog.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Try
                If _
                    Chk_CustomerBillWiseNo.Checked = True Or Chk_SuppliersBillWiseNo.Checked = True Or _
                    Chk_DebtorsOBCashlnOutFlowZero.Checked = True Or Chk_CreditorsOBCashlnOutFlowZero.Checked = True Or _
                    Chk_TransInCapitalWIP.Checked = True Or Chk_DebtorsLedgersBalancesLT1000.Checked = True Or _
                    Chk_CreditorsLedgersBalancesLT1000.Checked = True Or Chk_FixedAssetsPurchasedLT5000.Checked = True Or _
                    Chk_VouchersWithNoNarrations.Checked = True Or Chk_VouchersDebtorsLedgersJVs.Checked = True Or _
                    Chk_VouchersCreditorsLedgersJVs.Checked = True Or Chk_LedgerAcsNotUsed.Checked = True Or _
                    Chk_AcsWithNoTransactions.Checked = True Or Chk_TransactionsonHolidays.Checked = True Or _
                    Chk_AcsSquaredOffDuringYear.Checked = True Or Chk_AcsOnlyCurrentYear.Checked = True Or _
                    Chk_StockItemsNotUsedDuringYear.Checked = True Or Chk_StockItemsUsedOnlyCurrentYear.Checked = True Or _
                    Chk_HightestAndLowestValueTrans.Checked = True Or Chk_SalesTransAccountedJVs.Checked = True Or _
                    Chk_DebtorsBillWiseOSGr45Days.Checked = True Or Chk_DebtorsBillWiseOSLT180Days.Checked = True Or _
                    Chk_CreditorsBillWiseOSGr45Days.Checked = True Or Chk_CreditorsBillWiseOSLT180Days.Checked = True Then
                    Dim CurrentSheetName As String = Nothing
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The same "Sheet1" test suppresses the success message when nothing was
                    ' imported.
                    If CurrentSheetName = "Sheet1" Then
                    Else
                        MessageBox.Show("Successfully Imported the Exceptions related Reports.", "T-CAAT",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' These two lines restore Excel's settings only on the success path. The
                        ' lines after Me.Close restore them on every path that reaches the end of
                        ' the handler.
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End If
                End If
            Catch ea As Exception
            End Try

            EndProgressBar()

        Catch aw As Exception
            ' Any exception not caught inside ends here. The sheets are then neither reordered nor
            ' indexed, and no success message is shown.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

        ' Close does not end this handler, so the two lines below still run and restore alerts and
        ' screen updating on every path that reaches here.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


    ''' <summary>
    ''' Removes the Parent column when Chk_Parent is clear and the PrimaryGroup column when
    ''' Chk_PrimaryGroup is clear. Each column is found by its exact header text in row 1 of the
    ''' active sheet, so the routine works whatever letter the column has. Parent is handled first,
    ''' and deleting it moves later columns left, so PrimaryGroup is searched for afresh. If a
    ''' header is missing, Find returns Nothing, the Select on it throws, and the empty Catch ends
    ''' the routine with the remaining steps skipped.
    ''' </summary>
    Private Sub Delete_ParentAndPrimaryGroup()
        Try
            ' Holds the found cell's address, then the REMOVEALPHA result, which is used as both
            ' ends of the column range that is deleted.
            Dim Adr As String
            If Not Chk_Parent.Checked Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select() 'Reset
                ' Whole-cell matching finds only a cell whose entire text is Parent, so headers
                ' such as LN_Parent or CorrLN_Parent are not matched. The search starts after the
                ' active cell and wraps round the row, so the start matters only when the same
                ' header appears twice.
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                    Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase _
                    :=False, SearchFormat:=False).Select()
                ' Address returns an absolute A1-style reference, such as $F$1, for the header
                ' cell Find selected.
                Adr = Globals.ThisAddIn.Application.Selection.Address
                Adr = REMOVEALPHA(Adr)

                ' The whole column is deleted, data rows included, and the columns to its right
                ' move one place left.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(Adr & ":" & Adr).EntireColumn.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

                ' Calling AutoFilter twice switches the filter off and on again, or on and off.
                ' Its final state is unchanged, but a filter that was on is rebuilt over the
                ' columns that remain after the delete.
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            End If
            ' Runs after the Parent deletion, so when both boxes are clear the PrimaryGroup header
            ' is found at its new, shifted position.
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
            ' This final pair of toggles runs even when neither column was deleted, and it leaves
            ' A1 selected for the caller.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes Parent and PrimaryGroup columns into F and G of the sheet named by Act_ShtName. Each
    ''' row's column A is looked up, by exact match, in columns A to C of the Deleted_ShtName1
    ''' sheet. The results are then kept as plain values, so they survive the later deletion of that
    ''' sheet. Columns F and G are overwritten, not inserted. Act_ShtName, Deleted_ShtName1 and
    ''' LedgersCnt must all be set before the call.
    ''' </summary>
    Private Sub AccountForHighOptions()
        Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()
        Dim i As Integer
        ' The used row count serves as the last data row, which holds while the used range starts
        ' in row 1. With a header and 25 data rows, i is 26.
        i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' From column F, RC[-5] is column A of the same row. The lookup table runs from row 2 to
        ' row LedgersCnt over columns A to C, so with LedgersCnt at 150 it reads R2C1:R150C3.
        ' Index 2 returns the table's second column, B, and the final 0 asks for an exact match.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' From column G, RC[-6] is also column A, so both lookups use the same key. Index 3
        ' returns the table's third column, C.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        ' The relative references shift row by row as they fill down, so row 10 looks up A10. This
        ' call has no Try: with i of 2 or less there are no rows below row 2 to fill, and the
        ' error goes to the caller.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & i))

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & i & "").Select()
        ' The filled block is copied and pasted back onto itself as values. Each formula is
        ' replaced by its result, so the cells no longer depend on Deleted_ShtName1, which
        ' Btn_OK_Click deletes once all checks have run.
        Globals.ThisAddIn.Application.Selection.Copy()

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        ' Ends copy mode, so the moving border round the copied block goes away before anything
        ' else is selected.
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        ' Every column is autofitted after the values are in place, so the widths fit the
        ' looked-up names.
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()

        With Globals.ThisAddIn.Application.Selection
            ' Only columns F and G are left-aligned here. The header row is centred again just
            ' below.
            .HorizontalAlignment = Excel.Constants.xlLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        ' End(xlToRight) from A1 stops at the last filled cell before the first blank in row 1. A
        ' blank header cell therefore ends the centred run early.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlCenter
            .VerticalAlignment = Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        Try
            ' Alerts are switched off for the replace and left off afterwards. Btn_OK_Click turns
            ' them back on at the end of the run.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            ' After the value paste, any key with no match holds the #N/A error value. This
            ' whole-cell replace blanks those cells and leaves matched names untouched.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="",
                                                            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                                            ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        ' The sheet stays active with A1 selected, so the caller's sort and its ShtArrangement
        ' record both act on this sheet.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

End Class
