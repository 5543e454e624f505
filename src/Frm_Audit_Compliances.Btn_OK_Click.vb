' Runs the selected audit compliance checks against Tally and lays their results out as sheets in
' the active workbook. Btn_OK_Click checks the selection and the year, tests the ODBC link and
' stores the year bounds. For each ticked check it then calls a loader and, if asked, a voucher,
' ledger or daily drill-down, recording sheet names in ShtArrangement for the final reordering.
' ListOfLedgersDetails4Vouchers builds one XML request per checked ledger, flattens the reply into
' DGV_DisplayExt and pastes it into a new sheet, while DisplayListOfLedgers and
' KeepLedgersUnderPrimaryGroups build and narrow a list of ledgers and NegativeLedger writes one
' report sheet. The steps share fields such as GFName, ActualShtName and Selected_Item, as well as
' the active sheet itself, so the order of the calls matters.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Data.Odbc
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Math
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic
Imports WINCER_PF
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every selected compliance check for the chosen year. Each check writes its own sheet,
    ''' and optional voucher, ledger or daily drill-down sheets can follow. The sheets that were
    ''' recorded are then reordered, the blank "Sheet1" is removed and an index can be built. Most
    ''' steps have empty Catch blocks, so one failing check does not stop the checks after it.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Each click starts a fresh ordering list, so sheets from an earlier run in the same
        ' session are not reordered by this one.
        ShtArrangement.Clear()
        Try
            ' With no check selected the handler stops here, before the year is read or Excel
            ' settings are changed. If evaluating this condition throws, the empty Catch lets
            ' processing go on.
            If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Or Chk_GSTLiabilityDuringYear.Checked = True Or Chk_TDSLiabilityDuringYear.Checked = True _
                Or Chk_CustomerWithoutGSTNo.Checked = True Or Chk_SellerWithoutGSTNo.Checked = True Or Chk_ExpenseVchWithGST.Checked = True _
                Or Chk_ExpenseVchWithoutGST.Checked = True Or Chk_IncomeVchwithGST.Checked = True Or Chk_IncomeVchwithoutGST.Checked = True _
                Or Chk_ExpenseVchwithTDS.Checked = True _
                Or Chk_ExpenseVchwithoutTDS.Checked = True Or Chk_CusSupWithDupGSTNo.Checked = True Or Chk_PrepaidExpenses_BillWise.Checked = True Or Chk_LS_NegativeLedgers.Checked = True _
                Or Chk_NegativeStock.Checked = True Or Chk_NegativeBalanceInCashAcs.Checked = True Or Chk_ListOfRelationTypeTransactions.Checked = True Or Chk_TransInSuspenseAcs.Checked = True Then

            Else
                MessageBox.Show("Please select at least any one to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' A custom year needs a non-empty start year. The ErrorProvider marks the text box, and
        ' nothing is loaded or changed in Excel.
        If Rb_Custom.Checked = True Then
            If Trim(Txt_YearBegin.Text) = "" Then
                EndProgressBar()
                ' Nothing in this handler clears this mark with an empty message, so it is still
                ' set on the text box if a later click gets past this test.
                ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
                Exit Sub
            End If

        End If
        ' The rest of the run sits in this Try. Any exception that is not caught inside ends in
        ' the Catch at the bottom, which turns alerts and screen updating back on.
        Try
            ' Repeats the selection test from the start, now inside the main Try. The first test
            ' normally leaves the handler when nothing is ticked, so this one matters only when
            ' evaluating the first test threw and its empty Catch let the run go on. A throw here
            ' instead lands in the outer Catch.
            If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Or Chk_GSTLiabilityDuringYear.Checked = True Or Chk_TDSLiabilityDuringYear.Checked = True _
                Or Chk_CustomerWithoutGSTNo.Checked = True Or Chk_SellerWithoutGSTNo.Checked = True Or Chk_ExpenseVchWithGST.Checked = True _
                Or Chk_ExpenseVchWithoutGST.Checked = True Or Chk_IncomeVchwithGST.Checked = True Or Chk_IncomeVchwithoutGST.Checked = True _
                Or Chk_ExpenseVchwithTDS.Checked = True _
                Or Chk_ExpenseVchwithoutTDS.Checked = True Or Chk_CusSupWithDupGSTNo.Checked = True Or Chk_PrepaidExpenses_BillWise.Checked = True Or Chk_LS_NegativeLedgers.Checked = True _
                Or Chk_NegativeStock.Checked = True Or Chk_NegativeBalanceInCashAcs.Checked = True Or Chk_ListOfRelationTypeTransactions.Checked = True Or Chk_TransInSuspenseAcs.Checked = True Then

            Else
                MessageBox.Show("Please select at least any one Assurance to display!", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Screen updating and alerts stay off for the whole batch. With alerts off, the sheet
            ' deletes below do not stop to ask for confirmation. Both settings are turned back on
            ' at the end and in the outer Catch.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The progress bar is started here and again just before the connection test. Both
            ' calls come before any check runs.
            GlobalVariable1.STartProgressBar()

            'DB Approach

            Dim i As Integer


            Dim ActualTblName As String = Nothing
            Dim ModifiedShtName As String = Nothing
            Try
                ActualTblName = Nothing
                ModifiedShtName = Nothing
                ' Column list and table name for the query below. The bracketed aliases become the
                ' recordset field names.
                ActualTblName = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                ModifiedShtName = "IncomeTaxClassificationList"
                GlobalVariable1.STartProgressBar()
                Dim Cn As Object = Nothing
                Dim rs As Object = Nothing
                Try

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the Excel process hosting the add-in.
                    If IntPtr.Size = 4 Then
                        ' Cn is declared As Object and built with CreateObject, so Open, Close and
                        ' the recordset calls on it are late-bound. A missing member fails only at
                        ' run time, inside these Try blocks. If IntPtr.Size were neither 4 nor 8,
                        ' Cn would stay Nothing and the recordset open below would throw, which
                        ' takes the same close-and-exit path.
                        Cn = CreateObject("ADODB.Connection")
                        Cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        Cn = CreateObject("ADODB.Connection")
                        Cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' If the connection fails, the progress bar is ended, screen updating is
                    ' restored and the form closes before any sheet is built. Exit Sub skips every
                    ' later step, including the restore lines at the end.
                    HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try
                Dim RowIndex As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset") 'Called Late Binding

                    ' 3 is the ADO client-side cursor location, so the rows are fetched into the
                    ' client.
                    rs.CursorLocation = 3


                    ' The cursor type and lock type are 1 and 3, keyset and optimistic in ADO
                    ' terms. A failure here takes the same close-and-exit path as a failed
                    ' connection.
                    rs.Open("Select " & ActualTblName & " from  " & ModifiedShtName & " ", Cn, 1, 3)

                    ' The recordset is opened and then closed at once, without reading any row.
                    ' Only whether the open succeeds decides if the run goes on, so the query
                    ' serves as a test that the data source answers.
                    Try

                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    ' Closing is guarded on its own, so a failure to close is not taken as a
                    ' connection failure and does not reach the Catch that ends the run.
                    Try
                        rs.Close()
                        Cn.Close()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    HttpReplace()
                    ' Cn may be Nothing or half-open at this point, so its Close sits in a nested
                    ' Try and the clean-up lines after it still run.
                    Try
                        Cn.Close()
                    Catch ex2 As Exception
                    End Try
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try

            Catch ex As Exception
            End Try
            ' The start year comes from the text box even when Rb_Custom is not checked. Text that
            ' is empty or not a whole number makes CInt throw, and the outer Catch ends the run.
            ' For example, "2023" stores 2023 in gReMinVal and 2024 in gReMaxVal.
            gReMinVal = Txt_YearBegin.Text
            i = CInt(gReMinVal) + 1
            ' gReMaxVal is copied from i here, before i is reused as a loop counter by the
            ' drill-down and ordering loops, so those loops do not change the stored end year.
            gReMaxVal = i
            ' Called once, after the year bounds are stored and before any check runs.
            ListOfLedgers()
            ' Pattern shared by the ledger-based checks: run the loader, freeze the header row on
            ' the sheet that is now active, then record that sheet's name for ordering. A failing
            ' loader only ends the progress bar. The freeze and the record still apply to
            ' whichever sheet is active.
            If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Then
                ' processThread.Show takes only the message text. Each check, and each item of a
                ' daily or stock loop, shows its own message before its work starts.
                processThread.Show("Loading Trans. In Duties & Taxes During Year Transactions...Please Wait")
                Try
                    DutiesAndTaxesDuringYear()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ' Only names added to ShtArrangement take part in the reordering and the final
                ' move to the front.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    ' Each check has a companion box whose name ends in Vch. Only when that box is
                    ' ticked does any drill-down run, and the three radio buttons below then
                    ' choose its kind.
                    If Chk_TransInDutiesTaxesAcsDuringYearVch.Checked = True Then
                        ' A1 is read from the check's own sheet, so this read must come before any
                        ' drill-down changes the active sheet.
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        ' When A1 holds "No Records Found" the check produced no rows and no
                        ' drill-down is made. An empty A1 gives Nothing here, which does not
                        ' match, so the drill-down goes ahead.
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ' Runs while the check's sheet is still active, before the drill-down
                            ' sheets are added.
                            ReadLedgerNameFromActiveSheet()
                            Try
                                ' Only one of the three drill-down modes runs. If none of the
                                ' radio buttons is checked, nothing is added.
                                If Rb_Vouchers.Checked = True Then
                                    ' GFName is set immediately before the detail call. Keep the
                                    ' two lines together when editing.
                                    GlobalVariable1.GFName = "TV_TransDutiesTaxesDurYear"
                                    ' ListOfLedgersDetails4Vouchers reads GlobalVariable1.GFName
                                    ' when it names its new sheet, which is "Vch_" followed by
                                    ' ListOfSheetNames(GFName). Each TV_ value set in this handler
                                    ' therefore gives its check a voucher sheet name of its own.
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_TransDutiesTaxesDurYear"
                                    ' The LV_ value is set for ListOfLedgersDetails4Ledgers, and
                                    ' the sheet that is active once that call returns is the one
                                    ' recorded next.
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        ' A failing SelectAll is ignored, and the loop then runs
                                        ' over whatever items are checked at that moment.
                                        SelectAll(Chk_ListOfLedgers)

                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        ' The loop passes no argument. The current ledger is left
                                        ' in Selected_Item for the call on the next lines.
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ' Daily breakup sheets are not added to ShtArrangement, so
                                        ' the reordering step below leaves them where they are.
                                        ListOfLedgersDetails4DailyBreakup()
                                        ' EndProgressBar runs after each daily breakup item, so
                                        ' the progress display is reset once per ledger, not once
                                        ' per check.
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            ' Same steps as the duties and taxes check, with GST-specific GFName values.
            If Chk_GSTLiabilityDuringYear.Checked = True Then
                processThread.Show("Loading GST Liability During Year Transactions...Please Wait")
                Try
                    GSTLiabilityDuringYear()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()

                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_GSTLiabilityDuringYearVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_GSTAcctDuringYear"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_GSTAcctDuringYear"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)

                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            ' TDS liability follows the ledger-based pattern: loader, freeze, record, then a
            ' drill-down gated by its Vch box and the A1 marker, with TDS-specific TV_ and LV_
            ' names.
            If Chk_TDSLiabilityDuringYear.Checked = True Then
                processThread.Show("Loading TDS Liability During the Year Transactions...Please Wait")
                Try
                    TDSLiabilityDuringTheYear()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_TDSLiabilityDuringYearVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_TDSAccountDuringYear"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_TDSAccountDuringYear"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)

                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            ' Customers without a GST number go through the same ledger-based steps, and their
            ' drill-down sheets get the CustWithOutGSTNo names.
            If Chk_CustomerWithoutGSTNo.Checked = True Then
                processThread.Show("Loading Customer Without GST Transactions...Please Wait")
                Try
                    CustomerWithoutGSTNo()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_CustomerWithoutGSTNoVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_CustWithOutGSTNo"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_CustWithOutGSTNo"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)

                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            ' Sellers without a GST number use the same ledger-based steps with the
            ' SellersWithOutGSTNo names.
            If Chk_SellerWithoutGSTNo.Checked = True Then
                processThread.Show("Loading Sellers Without GST Transactions...Please Wait")
                Try
                    SellersWithoutGSTNo()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_SellerWithoutGSTNoVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_SellersWithOutGSTNo"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_SellersWithOutGSTNo"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)

                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            ' Unlike the ledger-based checks, this group does not freeze or record the check's own
            ' sheet, and no "No Records Found" test gates the drill-down.
            If Chk_ExpenseVchWithGST.Checked = True Then
                processThread.Show("Loading Expense Vouchers With GST Transactions...Please Wait")
                Try
                    ExpenseVouchersWithGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.EndProgressBar()

                Try
                    If Chk_ExpenseVchWithGSTVch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then
                                GlobalVariable1.GFName = "TV_ExpensesVchWithGST"
                                ' The detail sheet is recorded first. Then ActualShtName is set
                                ' for DisplayListOfLedgers, and the list of ledgers becomes the
                                ' active sheet.
                                ListOfLedgersDetails4VouchersWithGST()
                                ' The detail sheet is recorded before DisplayListOfLedgers runs.
                                ' At that moment it is the active sheet, and DisplayListOfLedgers
                                ' groups the Name column of the active sheet. It then renames and
                                ' fills whatever sheet is active after its export step, and that
                                ' sheet is recorded second.
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ' ActualShtName must be set before DisplayListOfLedgers is
                                    ' called.
                                    ActualShtName = "LL_ExpensesVchWithGST"
                                    DisplayListOfLedgers()
                                    ' ExpensesListOfLedgers narrows that list to Direct and
                                    ' Indirect Expenses rows. It does nothing unless C1 of the
                                    ' active sheet reads PrimaryGroup, which DisplayListOfLedgers
                                    ' writes.
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                ' An error in the list step is swallowed, yet the freeze and the
                                ' record below still apply to whatever sheet ends up active.
                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_ExpensesVchWithGST"
                                ' Ledger mode builds its detail sheet with
                                ' ListOfLedgersDetails4LedgersWithGST and then makes the same
                                ' expense-filtered list of ledgers under the same LL_ name.
                                ListOfLedgersDetails4LedgersWithGST()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithGST"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then


                                Try
                                    SelectAll(Chk_ListOfLedgers)

                                Catch ex As Exception

                                End Try

                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            End If

                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            If Chk_ExpenseVchWithoutGST.Checked = True Then
                processThread.Show("Loading Expense Vouchers Without GST Transactions...Please Wait")
                Try
                    ExpenseVouchersWithGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.EndProgressBar()

                Try
                    If Chk_ExpenseVchWithoutGSTVch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then
                                GlobalVariable1.GFName = "TV_ExpensesVchWithoutGST"
                                ' The without-GST voucher detail comes from
                                ' ListOfLedgersDetails4VouchersWithOutGST and the list takes the
                                ' LL_ExpensesVchWithoutGST name. The other steps match the
                                ' with-GST block.
                                ListOfLedgersDetails4VouchersWithOutGST()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithoutGST"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_ExpensesVchWithoutGST"
                                ListOfLedgersDetails4LedgersWithOutGST()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithoutGST"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then


                                Try
                                    SelectAll(Chk_ListOfLedgers)

                                Catch ex As Exception

                                End Try

                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            End If

                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            ' Income variants follow the expense layout but call the income-specific detail and
            ' list routines.
            If Chk_IncomeVchwithGST.Checked = True Then
                processThread.Show("Loading Income Vouchers With GST Transactions...Please Wait")
                Try
                    IncomeVouchersWithGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.EndProgressBar()

                Try
                    If Chk_IncomeVchwithGSTVch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then
                                GlobalVariable1.GFName = "TV_IncomeVchWithGST"
                                ListOfLedgersDetails4VouchersWithGST4Income()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_IncomeVchWithGST"
                                    DisplayListOfLedgers()
                                    ' IncomeListOfLedgers keeps only the rows whose PrimaryGroup
                                    ' is exactly "Direct Incomes" or "Indirect Incomes". A list
                                    ' that ends up empty is cleared and marked "No Records Found".
                                    IncomeListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_IncomeVchWithGST"
                                ListOfLedgersDetails4LedgersWithGST4Income()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_IncomeVchWithGST"
                                    DisplayListOfLedgers()
                                    IncomeListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then


                                Try
                                    SelectAll(Chk_ListOfLedgers)

                                Catch ex As Exception

                                End Try

                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            End If

                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            If Chk_IncomeVchwithoutGST.Checked = True Then
                processThread.Show("Loading Income Vouchers Without GST Transactions...Please Wait")
                Try
                    IncomeVouchersWithGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.EndProgressBar()

                Try
                    If Chk_IncomeVchwithoutGSTVch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then
                                GlobalVariable1.GFName = "TV_IncomeVchWithoutGST"
                                ListOfLedgersDetails4VouchersWithOutGST4Income()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_IncomeVchWithoutGST"
                                    DisplayListOfLedgers()
                                    IncomeListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_IncomeVchWithoutGST"
                                ListOfLedgersDetails4LedgersWithOutGST4Income()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_IncomeVchWithoutGST"
                                    DisplayListOfLedgers()
                                    IncomeListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then


                                Try
                                    SelectAll(Chk_ListOfLedgers)

                                Catch ex As Exception

                                End Try

                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            End If

                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            If Chk_ExpenseVchwithTDS.Checked = True Then
                processThread.Show("Loading Expense Vouchers With TDS Transactions...Please Wait")
                Try
                    ExpenseVouchersWithGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.EndProgressBar()

                Try
                    If Chk_ExpenseVchwithTDSVch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then
                                GlobalVariable1.GFName = "TV_ExpensesVchWithTDS"
                                ' The TDS voucher and ledger detail routines are followed by
                                ' ExpensesListOfLedgers, so the list sheet here is filtered to
                                ' expense groups as well.
                                ListOfLedgersDetails4VouchersWithTDS()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithTDS"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_ExpensesVchWithTDS"
                                ListOfLedgersDetails4LedgersWithTDS()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithTDS"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then


                                Try
                                    SelectAll(Chk_ListOfLedgers)

                                Catch ex As Exception

                                End Try

                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            End If

                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            If Chk_ExpenseVchwithoutTDS.Checked = True Then
                processThread.Show("Loading Expense Vouchers Without TDS Transactions...Please Wait")
                Try
                    ExpenseVouchersWithGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.EndProgressBar()

                Try
                    If Chk_ExpenseVchwithoutTDSVch.Checked = True Then
                        Try
                            If Rb_Vouchers.Checked = True Then
                                GlobalVariable1.GFName = "TV_ExpensesVchWithoutTDS"
                                ListOfLedgersDetails4VouchersWithOutTDS()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithoutTDS"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_ExpensesVchWithoutTDS"
                                ListOfLedgersDetails4LedgersWithOutTDS()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ActualShtName = "LL_ExpensesVchWithoutTDS"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_DailyBreakup.Checked = True Then


                                Try
                                    SelectAll(Chk_ListOfLedgers)

                                Catch ex As Exception

                                End Try

                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ListOfLedgersDetails4DailyBreakup()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            End If

                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            ' The ledger-based pattern again, for customers and suppliers that share a GST number.
            If Chk_CusSupWithDupGSTNo.Checked = True Then
                processThread.Show("Loading Customers & Suppliers With Duplicate GST Transactions...Please Wait")
                Try
                    CustomerSellerWithDuplicateGST()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_CusSupWithDupGSTNoVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_CusSupWithDupGST"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_CusSupWithDupGST"

                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()
                                    Next

                                End If
                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception
                End Try

            End If

            ' Prepaid expenses, bill-wise, run the ledger-based steps with PrepaidExpBillWise in
            ' the TV_ and LV_ sheet names.
            If Chk_PrepaidExpenses_BillWise.Checked = True Then
                processThread.Show("Loading Prepaid Expenses - Bill Wise Transactions...Please Wait")
                Try
                    PrepaidExpensesBillWise()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_PrepaidExpenses_BillWiseVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_PrepaidExpBillWise"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_PrepaidExpBillWise"

                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()
                                    Next

                                End If
                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            If Chk_LS_NegativeLedgers.Checked = True Then
                processThread.Show("Loading Negative Ledgers Transactions...Please Wait")
                Try
                    ' NegativeLedger, defined below, returns without adding a sheet when the
                    ' request fails or the reply is empty, and FreezeHeaderRow and the record then
                    ' act on the sheet that was already active. When it adds a sheet with no rows,
                    ' A1 holds "No Records Found" and the drill-down is skipped.
                    NegativeLedger()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_LS_NegativeLedgersVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_NegativeLedgers"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_NegativeLedgers"
                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            If Chk_NegativeStock.Checked = True Then
                processThread.Show("Loading Negative Stock Transactions...Please Wait")
                Try
                    NegativeStock()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_NegativeStockVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                ' Negative stock has no mode choice. Each checked item is
                                ' processed, and the per-item sheets are then merged.
                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception

                                End Try
                                ' The full item count is stored before the loop, whether or not
                                ' SelectAll succeeded in checking every item.
                                CountOfStockItems = Chk_ListOfLedgers.Items.Count
                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    ' Stock items go through Selected_StockItem rather than
                                    ' Selected_Item.
                                    Selected_StockItem = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                                    ' Called once per checked item and given no argument, so
                                    ' Selected_StockItem must be set right before each call.
                                    StockItems4Vouchers()


                                Next
                                ' Only the sheet that is active after the merge is recorded below.
                                ' The per-item sheets are not added to ShtArrangement.
                                CombineAllSheetIntoOne()
                            Catch ex As Exception
                            End Try
                            ' This runs even when the loop or the merge threw, so the sheet that
                            ' was active at that point is recorded.
                            ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                        End If

                    End If
                Catch ex As Exception

                End Try
            End If

            If Chk_NegativeBalanceInCashAcs.Checked = True Then
                processThread.Show("Loading Negative Balances with Cash A/cs Transactions...Please Wait")

                Try
                    NegativeBalanceInCashAcs()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_NegativeBalanceInCashAcsVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try


                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception

                                End Try
                                ' Cleared once before the per-ledger loop and never inside it.
                                ' Anything added during the loop builds up across all ledgers of
                                ' this run, and nothing from an earlier click is carried over.
                                Ary_NegativeBal4Cash.Clear()
                                For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                    Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                    ' Called once per checked ledger, with the ledger left in
                                    ' Selected_Item.
                                    NegativeBalCashAcsWithDate()
                                    GlobalVariable1.EndProgressBar()


                                Next

                            Catch ex As Exception
                            End Try
                            ' The voucher and ledger steps run after every ledger has gone through
                            ' the dated pass above.
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_NegBalInCashAcs"
                                    NegativeBalInCash4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_NegBalInCashAcs"
                                    NegativeBalInCash4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    ' Daily breakup re-checks all items and loops a second time,
                                    ' this time with the general daily breakup routine.
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()


                                    Next

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If

            ' Relation-type transactions use the ledger-based steps with RelationTypeWithTrans in
            ' the sheet names.
            If Chk_ListOfRelationTypeTransactions.Checked = True Then
                processThread.Show("Loading List of Relation Type Transactions...Please Wait")
                Try
                    RelationTypeWithTransactions()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_ListOfRelationTypeTransactionsVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_RelationTypeWithTrans"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_RelationTypeWithTrans"

                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()
                                    Next

                                End If
                            Catch ex As Exception
                            End Try

                        End If

                    End If
                Catch ex As Exception

                End Try
            End If

            ' Suspense account transactions are the last check. After this block the run goes on
            ' to clean-up, ordering and the index.
            If Chk_TransInSuspenseAcs.Checked = True Then
                processThread.Show("Loading Suspense A/Cs Transactions...Please Wait")
                Try
                    TransactionsInSuspenseAccount()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
                GlobalVariable1.FreezeHeaderRow()
                GlobalVariable1.EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_TransInSuspenseAcsVch.Checked = True Then
                        Dim RtnTxt1 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If RtnTxt1 = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    GlobalVariable1.GFName = "TV_TransInSuspenseAcs"
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_TransInSuspenseAcs"

                                    ListOfLedgersDetails4Ledgers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try

                                    For I = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems(I).ToString
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ListOfLedgersDetails4DailyBreakup()
                                        GlobalVariable1.EndProgressBar()
                                    Next

                                End If

                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            ' All checks are done. The clean-up, ordering and index steps below each have their
            ' own Try, so one failure does not skip the others.
            GlobalVariable1.EndProgressBar()
            Try
                ' Alerts are turned off again right before the delete, whatever the checks left
                ' them at, so Excel asks for no confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Concatenating with "" makes the argument a String, so Sheets looks the sheet up
                ' by name, never by position. A missing sheet raises an error that the empty Catch
                ' swallows.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1 & "").Delete()
            Catch ex As Exception
            End Try

            Try
                ' The list box holds the order in which the sheets were recorded, and the moves
                ' below read from it.
                lb_ArrangeSheets.Items.Clear()
                For i = 0 To ShtArrangement.Count - 1
                    lb_ArrangeSheets.Items.Add(ShtArrangement(i).ToString)
                Next
            Catch ex As Exception

            End Try
            Try
                ' Moves items 1 to n-1 to positions 2 to n, then item 0 to position 1. For A, B,
                ' C: B goes before sheet 1, then C before sheet 2, giving B, C. After that A goes
                ' in front, giving A, B, C. With no recorded sheets, Items(0) throws and the last
                ' move is skipped. With one, only the last move runs.
                For i = 0 To lb_ArrangeSheets.Items.Count - 2
                    Try
                        ' A sheet name that no longer exists makes only that one move fail, and
                        ' the loop goes on.
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(i + 1)).Activate()
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(i + 1)).Move(Before:=Globals.ThisAddIn.Application.Sheets(i + 1))
                    Catch ex As Exception

                    End Try

                Next
                ' The save comes before the first recorded sheet is moved to the front, so the
                ' saved file does not yet have that sheet in first place.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                ' Items(0) is the first name recorded in this run. ToString is used because the
                ' list box holds its items as objects.
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Activate()
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Move(Before:=Globals.ThisAddIn.Application.Sheets(1))
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Removes the workbook's default blank sheet. Excel refuses to delete a workbook's
                ' only sheet, and that error is swallowed, so "Sheet1" stays when no report sheet
                ' was made.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            Catch ex As Exception

            End Try
            Try
                If Chk_IndexSheet.Checked = True Then
                    ' Tests the same boxes as the selection checks at the start of the run. The
                    ' index is built only when Chk_IndexSheet is ticked and this test holds.
                    If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Or Chk_GSTLiabilityDuringYear.Checked = True _
                    Or Chk_CustomerWithoutGSTNo.Checked = True Or Chk_SellerWithoutGSTNo.Checked = True Or Chk_ExpenseVchWithGST.Checked = True _
                    Or Chk_ExpenseVchWithoutGST.Checked = True Or Chk_IncomeVchwithGST.Checked = True Or Chk_IncomeVchwithoutGST.Checked = True _
                    Or Chk_ExpenseVchwithTDS.Checked = True _
                    Or Chk_ExpenseVchwithoutTDS.Checked = True Or Chk_CusSupWithDupGSTNo.Checked = True Or Chk_TDSLiabilityDuringYear.Checked = True _
                    Or Chk_PrepaidExpenses_BillWise.Checked = True Or Chk_LS_NegativeLedgers.Checked = True _
                    Or Chk_NegativeStock.Checked = True Or Chk_NegativeBalanceInCashAcs.Checked = True Or Chk_ListOfRelationTypeTransactions.Checked = True _
                    Or Chk_TransInSuspenseAcs.Checked = True Then
                        Dim ShtName As String = Nothing
                        ' The sheet activated for the last move stays active unless a later step
                        ' changes it, so this name is usually the first recorded sheet.
                        ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                        ' Sheet1 still being active is taken to mean that no report sheet exists,
                        ' so no index is built.
                        If ShtName = "Sheet1" Then
                        Else
                            ' IndexSheet is called only after the ordering and the Sheet1 delete
                            ' have run.
                            GlobalVariable1.IndexSheet()

                        End If
                    End If
                End If

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()


            Try
                If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Or Chk_GSTLiabilityDuringYear.Checked = True Or Chk_CustomerWithoutGSTNo.Checked = True Or Chk_SellerWithoutGSTNo.Checked = True _
                    Or Chk_ExpenseVchWithGST.Checked = True Or Chk_ExpenseVchWithoutGST.Checked = True Or Chk_IncomeVchwithGST.Checked = True Or Chk_IncomeVchwithoutGST.Checked = True _
                    Or Chk_ExpenseVchwithTDS.Checked = True Or Chk_ExpenseVchwithoutTDS.Checked = True Or Chk_CusSupWithDupGSTNo.Checked = True Or Chk_TDSLiabilityDuringYear.Checked = True _
                    Or Chk_PrepaidExpenses_BillWise.Checked = True Or Chk_LS_NegativeLedgers.Checked = True Or Chk_NegativeStock.Checked = True Or Chk_NegativeBalanceInCashAcs.Checked = True _
                    Or Chk_ListOfRelationTypeTransactions.Checked = True Or Chk_TransInSuspenseAcs.Checked = True Then
                    Dim SheetName As String = Nothing
                    SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                    ' The same test decides whether the success message is shown. A run that left
                    ' only Sheet1 finishes without any message.
                    If SheetName = "Sheet1" Then
                    Else
                        MessageBox.Show("Successfully Imported the Compliances related Reports.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Alerts come back on inside the success branch. On the Sheet1 branch they
                        ' stay off until the lines after Me.Close.
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                    End If
                End If
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Any exception that escapes the main body still turns alerts and screen updating back
            ' on before the form closes.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        Me.Close()
        ' Close does not end this handler, so these lines still run after the form closes on every
        ' path that reaches the end.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Builds a list of the distinct names in the active sheet's Name column, with each name's
    ''' parent, primary group and closing balance looked up from the master ledger sheet. It stops
    ''' at once when A1 of the active sheet reads "No Records Found". The sheet left active by the
    ''' FrmNavigate export is renamed "Vch_" plus the ListOfSheetNames entry for ActualShtName, so
    ''' callers must set ActualShtName first. The lookups are pasted as values, so the list keeps no
    ''' link to the master sheet.
    ''' </summary>
    Private Sub DisplayListOfLedgers()
        Try


            ' A1 is read as a String. An empty cell gives Nothing, which does not equal the
            ' marker, so processing goes on, and a read that throws is ignored the same way.
            Dim LineName As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
            If LineName = "No Records Found" Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' Alerts and screen updating are turned off here and again after the query. This
            ' method never turns them back on and leaves that to its caller.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Call STartProgressBar()

            ' The name is taken before anything changes the active sheet, because the query has to
            ' name the sheet whose rows are grouped.
            Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' The worksheet is named as a table by its name with a trailing $ inside brackets, and
            ' Group By [Name] gives one row per distinct name. For a sheet called Vch_Expenses the
            ' text is "Select [Name] From [Vch_Expenses$] Group By [Name]".
            gREQryStr = "Select [Name] From [" & ActiveSheetName & "$] Group By [Name]"
            Dim xSheetName As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            With New FrmNavigate
                ' FrmResultsEarlyBinding takes no arguments, so GFName, gREQryStr and s, set
                ' above, are the values in place when it runs. When it returns True, the rows are
                ' read from cDs. When it returns False, the export is skipped and the steps below
                ' act on the sheet that is already active.
                If FrmResultsEarlyBinding() Then

                    ' With no grouped names there is nothing to list, so the method ends here with
                    ' the active sheet unchanged.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        Call EndProgressBar()
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    ' LoadClassify and ExportToExcel are called on the same FrmNavigate instance,
                    ' in that order, and the sheet active afterwards is the one the rest of the
                    ' method fills.
                    .LoadClassify()
                    .ExportToExcel()

                    xSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                End If
            End With

            ' ActualShtName is the list name the caller set, such as LL_ExpensesVchWithGST, and
            ' ListOfSheetNames gives the text placed after "Vch_". If the lookup or the rename
            ' throws, the sheet keeps its current name and the method goes on.
            Dim ShtName As String = ActualShtName
            Try
                SheetFileName = ListOfSheetNames(ShtName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Add_Filter()
            Dim LastRow As Integer
            ' With a header and 40 names, LastRow is 41 and the lookups below are filled down to
            ' B41:D41.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ClosingBalance"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' All three lookups key on column A, because the offsets -1, -2 and -3 from B, C
                ' and D each land on A. Table columns 2, 3 and 4 of the master range fill Parent,
                ' PrimaryGroup and ClosingBalance.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"


                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,4,0)"


                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                ' If AutoFill throws, only row 2 holds formulas. The copy and value paste below
                ' still run over B2 to D and the last row.
                Try
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D" & LastRow))
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D" & LastRow).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' Pasting values cuts the link to the master sheet. Btn_OK_Click deletes that
                ' sheet by name once every check is done, and formulas left in place would then
                ' lose their source.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The first header is set to "Name" whatever the export wrote there.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Name"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                ' Only the closing balance column takes the Comma style, and parent and primary
                ' group stay as text.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").Select()
                    ' VLOOKUP gives #N/A for a name that is not in the master range. This replace
                    ' over B:D blanks that text, so an unknown ledger shows an empty parent, group
                    ' and balance. xlPart matches the text anywhere in a cell.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                           MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Fetches the vouchers of every checked ledger in Chk_ListOfLedgers, one XML request per
    ''' ledger, for 1 April of gReMinVal to 31 March of gReMaxVal, and flattens them into
    ''' DGV_DisplayExt with one row per ledger entry. Parent and primary group can be added from an
    ''' ODBC query, and the amounts are cut down to digits and points. The grid is pasted through
    ''' the clipboard into a new sheet after the active one, named "Vch_" plus
    ''' ListOfSheetNames(GFName), so GFName must be set before the call. With no rows, the sheet
    ''' holds only "No Records Found".
    ''' </summary>
    Private Sub ListOfLedgersDetails4Vouchers()
        ' Screen updating and alerts stay off for the whole extraction. Only the request-failure
        ' path turns screen updating back on, and the caller restores both at the end of its run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' SelectAll runs on the ledger list before the loop reads CheckedItems. If it throws,
            ' only the items already checked are fetched.
            Call GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' The grid is emptied once, before the loop, so rows from every checked ledger collect in
        ' it and end up on one sheet.
        Me.DGV_DisplayExt.Rows.Clear()
        Me.DGV_DisplayExt.DataSource = Nothing

        Dim Response_Trans As String
        Try
            GlobalVariable1.StartProgressBar1()

            Response_Trans = Nothing
            GlobalVariable1.RequestXML = Nothing

            For Each itemChecked As Object In Me.Chk_ListOfLedgers.CheckedItems
                ' Tr_Led keeps the name as listed, while Ledger is rewritten below into the form
                ' sent in the request.
                Ledger = itemChecked.ToString()
                Tr_Led = Ledger
                If Ledger.Contains("&") Then
                    Try
                        ' & is escaped first. The replacements after this one insert references
                        ' that begin with &, and escaping & after them would turn &#194; into
                        ' &amp;#194;.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are dropped rather than escaped, because the name is later
                        ' placed between quote marks inside CHILDOF. A name such as 5" Pipe is
                        ' sent as 5 Pipe.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Each accented letter in this chain is swapped for its decimal XML
                        ' character reference. Â becomes &#194;, and the same holds for the
                        ' upper-case letters that follow and then the lower-case ones.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each If in this chain is tested on its own, so a name holding several of these
                ' letters has every one of them replaced.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger
                End If

                Try
                    ' The gateway and custom branches build the same envelope. If neither button
                    ' is checked, RequestXML keeps its previous value, which is Nothing for the
                    ' first ledger because it is cleared before the loop.
                    If Rb_TallyGateway.Checked = True Then
                        ' Asks for a VOUCHERS:LEDGER collection that is a child of the quoted
                        ' ledger name, with the listed fields fetched. The dates are written
                        ' inside quote marks within the elements. For gReMinVal 2023 and gReMaxVal
                        ' 2024 they read "01/04/2023" and "31/03/2024".
                        GlobalVariable1.RequestXML = "<ENVELOPE>" +
                                                     "<HEADER>" +
                                                     "<VERSION>1</VERSION>" +
                                                     "<TALLYREQUEST>Export</TALLYREQUEST>" +
                                                     "<TYPE>Collection</TYPE>" +
                                                     "<ID>Vouchers of Party</ID>" +
                                                     "</HEADER>" +
                                                     "<BODY>" +
                                                     "<DESC>" +
                                                     "<STATICVARIABLES>" +
                                                     "<EXPLODEFLAG>Yes</EXPLODEFLAG>" +
                                                     "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                                                     "<SVFROMDATE TYPE=" + """Date""" + ">" + """" + "01/04/" + GlobalVariable1.gReMinVal + """" + "</SVFROMDATE>" +
                                                     "<SVTODATE TYPE=" + """Date""" + ">" + """" + "31/03/" + GlobalVariable1.gReMaxVal + """" + "</SVTODATE>" +
                                                     "</STATICVARIABLES>" +
                                                     "<TDL>" +
                                                     "<TDLMESSAGE>" +
                                                     "<COLLECTION NAME=" + """Vouchers of Party""" + " ISMODIFY=" + """No""" + ">" +
                                                     "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                                                     "<CHILDOF>" + """" + Ledger + """" + "</CHILDOF>" +
                                                     "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION," +
                                                             "INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                                                     "</COLLECTION>" +
                                                     "</TDLMESSAGE>" +
                                                     "</TDL>" +
                                                     "</DESC>" +
                                                     "</BODY>" +
                                                     "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE>" +
                                                     "<HEADER>" +
                                                     "<VERSION>1</VERSION>" +
                                                     "<TALLYREQUEST>Export</TALLYREQUEST>" +
                                                     "<TYPE>Collection</TYPE>" +
                                                     "<ID>Vouchers of Party</ID>" +
                                                     "</HEADER>" +
                                                     "<BODY>" +
                                                     "<DESC>" +
                                                     "<STATICVARIABLES>" +
                                                     "<EXPLODEFLAG>Yes</EXPLODEFLAG>" +
                                                     "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                                                     "<SVFROMDATE TYPE=" + """Date""" + ">" + """" + "01/04/" + GlobalVariable1.gReMinVal + """" + "</SVFROMDATE>" +
                                                     "<SVTODATE TYPE=" + """Date""" + ">" + """" + "31/03/" + GlobalVariable1.gReMaxVal + """" + "</SVTODATE>" +
                                                     "</STATICVARIABLES>" +
                                                     "<TDL>" +
                                                     "<TDLMESSAGE>" +
                                                     "<COLLECTION NAME=" + """Vouchers of Party""" + " ISMODIFY=" + """No""" + ">" +
                                                     "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                                                     "<CHILDOF>" + """" + Ledger + """" + "</CHILDOF>" +
                                                     "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION," +
                                                             "INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                                                     "</COLLECTION>" +
                                                     "</TDLMESSAGE>" +
                                                     "</TDL>" +
                                                     "</DESC>" +
                                                     "</BODY>" +
                                                     "</ENVELOPE>"
                    End If
                    Response_Trans = Nothing
                    ' The call passes no argument. The envelope just stored in
                    ' GlobalVariable1.RequestXML is the request in place when it runs.
                    Response_Trans = GlobalVariable1.Response_TallyRequest()

                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Response_Trans = Response_Trans.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Response_Trans = Response_Trans.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            Response_Trans = Response_Trans.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace runs after the reply is received and again after this Try.
                        ' Both calls are guarded, so a failure in them does not stop the ledger.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole method. The
                    ' remaining ledgers are not fetched, no sheet is written, and only screen
                    ' updating is turned back on.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                GlobalVariable1.EndProgressBar()
                ' The message carries the escaped name, so a ledger with & in its name shows &amp;
                ' here.
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic, comparing a String with Nothing by = is also true for an empty
                ' string, so an empty reply skips this ledger too.
                If Response_Trans = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                Try
                    Dim inputGst As String = Response_Trans
                    ' Encoded line breaks and &quot; entities are removed before parsing, so text
                    ' fields lose their line breaks and quote marks.
                    Dim objRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim selectedGst As String = objRegex.Replace(inputGst, "")
                    Response_Trans = selectedGst
                Catch ex As Exception
                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, and it would
                    ' make the parse fail, so it is swapped for a space.
                    Response_Trans = Response_Trans.Replace(ChrW(5).ToString(), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim GroupTB As XmlDocument = New XmlDocument()
                    Try
                        ' If parsing the string fails, GetNewXMLFile is given the reply and the
                        ' document is loaded from test_Db.XML under pfFolderPath, the file deleted
                        ' once the sheet is written. A failure there as well ends this ledger
                        ' through the Catch around the voucher loop.
                        GroupTB.Load(New StringReader(Response_Trans))
                    Catch ex As Exception
                        GetNewXMLFile(Response_Trans)
                        GroupTB.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' Vouchers are read only from ENVELOPE/BODY/DATA/COLLECTION, so a reply with
                    ' another shape gives no rows for this ledger.
                    Dim Vch_Nodes As XmlNodeList = GroupTB.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each Vch_Node As XmlNode In Vch_Nodes
                        Dim VchDate As String = ""
                        Dim VchType As String = ""
                        Dim VchNo_1 As String = ""
                        Dim VchDate_New As String = Nothing
                        ' isOptional starts as "NO", so a voucher whose ISOPTIONAL node cannot be
                        ' read gets no Optional mark.
                        Dim isOptional As String = "NO"

                        ' The four fields are read in order inside one Try, so a missing node
                        ' stops the reads at that point. A voucher without VOUCHERNUMBER keeps an
                        ' empty number and no mark, and one without DATE also keeps an empty type
                        ' and skips the Attendance test.
                        Try
                            VchDate = Vch_Node.SelectSingleNode("DATE").InnerText
                            VchType = Vch_Node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                If VchType = ("Attendance") Then
                                    ' Continue For moves to the next voucher, because the voucher
                                    ' loop is the innermost For around it, so Attendance vouchers
                                    ' add no row.
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            VchNo_1 = Vch_Node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            isOptional = Vch_Node.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(isOptional) = LCase("Yes") Then
                                ' Optional vouchers are kept but marked in the number column, so
                                ' number 17 becomes "(Optional) 17".
                                VchNo_1 = "(Optional) " & VchNo_1
                            End If
                        Catch ex As Exception

                        End Try
                        Try

                            If VchDate IsNot Nothing AndAlso VchDate <> "" Then
                                ' DATE is taken as YYYYMMDD, so "20230415" gives day 15, month 04
                                ' and year 2023. CDate only tests that "15/04/2023" is a date,
                                ' since its result is overwritten at once by day, month name and
                                ' year. The Catch builds the same text if CDate throws, but a DATE
                                ' shorter than eight characters throws there too and ends this
                                ' ledger's voucher loop.
                                VchDate_New = CStr(CDate(VchDate.Substring(6, 2) & "/" & VchDate.Substring(4, 2) & "/" & VchDate.Substring(0, 4)))
                                VchDate_New = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            VchDate_New = VchDate.Substring(6, 2) & " " & getMonthName(VchDate.Substring(4, 2)) & " " & VchDate.Substring(0, 4)
                        End Try

                        Try
                            Me.DGV_DisplayExt.Refresh()
                            ' ColumnCount is set to 8 before each new row. Indexes 0 to 7 hold
                            ' date, ledger, voucher type, voucher number, minus-sign amount, other
                            ' amount, parent and primary group.
                            Me.DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' Each voucher starts with one row holding its date, type and number. Its
                        ' first entry fills that row, and each later entry adds a row that repeats
                        ' the three values.
                        Me.DGV_DisplayExt.Rows.Add()
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1
                        Dim ledgers_List As XmlNodeList
                        ' id counts a voucher's entries across all three lists and is not reset
                        ' between them, so whichever list has the first entry fills the first row.
                        Dim id As Integer = 0
                        ' LEDGERENTRIES.LIST is the first of three places entries come from.
                        ' ALLLEDGERENTRIES.LIST and the accounting allocations under
                        ' ALLINVENTORYENTRIES.LIST follow.
                        ledgers_List = Vch_Node.SelectNodes("LEDGERENTRIES.LIST")
                        For Each ledger_Node As XmlNode In ledgers_List
                            If id = 0 Then
                                Dim Ledger_Name As String = ""
                                Dim Ledger_Amt As String = ""
                                Try
                                    Ledger_Name = ledger_Node.SelectSingleNode("LEDGERNAME").InnerText
                                    ' If LEDGERNAME or AMOUNT is missing, the reads stop there and
                                    ' the empty strings stay, so the row is still written with a
                                    ' blank name or amount.
                                    Ledger_Amt = ledger_Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                ' Amounts with a minus sign go to column 4 and all others to
                                ' column 5. An amount with "=" keeps only the part after the first
                                ' "=". For "X = -₹ 800.00" that part is " -₹ 800.00", and removing
                                ' "-₹ " leaves " 800.00", which the clean-up after the ledger loop
                                ' trims to "800.00".
                                If Ledger_Amt.Contains("-") Then
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", only the minus signs are removed, so
                                        ' "-1500.00" becomes "1500.00".
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                    Else
                                        ' Other amounts are stored as received, and any symbol or
                                        ' space in them is stripped by the clean-up after the
                                        ' ledger loop.
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                    End If
                                End If

                            Else
                                Try
                                    Me.DGV_DisplayExt.Refresh()
                                    Me.DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                Me.DGV_DisplayExt.Rows.Add()
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1

                                Dim Ledger_Name As String = ""
                                Dim Ledger_Amt As String = ""
                                Try
                                    Ledger_Name = ledger_Node.SelectSingleNode("LEDGERNAME").InnerText
                                    Ledger_Amt = ledger_Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                If Ledger_Amt.Contains("-") Then
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Ledger_Amt.Contains("=") Then
                                        Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                    Else
                                        Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                    End If
                                End If

                            End If
                            id = id + 1
                        Next

                        Try
                            Dim ledgers_List_1 As XmlNodeList
                            ' ALLLEDGERENTRIES.LIST entries follow the same row rules. This list
                            ' has its own Try, so a failure here drops the rest of this list but
                            ' keeps the voucher and the list after it.
                            ledgers_List_1 = Vch_Node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each ledger_Node_1 As XmlNode In ledgers_List_1

                                If id = 0 Then
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_1.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                Else
                                    Try
                                        Me.DGV_DisplayExt.Refresh()
                                        Me.DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1

                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_1.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                End If
                                id = id + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            Dim ledgers_List_2 As XmlNodeList
                            ' Here the entries are the accounting allocations inside each
                            ' ALLINVENTORYENTRIES.LIST node, added with the same row rules.
                            ledgers_List_2 = Vch_Node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each ledger_Node_2 As XmlNode In ledgers_List_2

                                If id = 0 Then
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_2.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                Else
                                    Try
                                        Me.DGV_DisplayExt.Refresh()
                                        Me.DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows.Add()
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate_New
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo_1

                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amt As String = ""
                                    Try
                                        Ledger_Name = ledger_Node_2.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amt = ledger_Node_2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledger_Name
                                    If Ledger_Amt.Contains("-") Then
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Dedit_Creadit(1).Replace("-₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ledger_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amt.Contains("=") Then
                                            Dim Dedit_Creadit() As String = Ledger_Amt.Split("=")
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Dedit_Creadit(1).Replace(" ₹ ", "")
                                        Else
                                            Me.DGV_DisplayExt.Rows(Me.DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ledger_Amt
                                        End If
                                    End If

                                End If
                                id = id + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception
                End Try

            Next
            ' When neither box is ticked, columns 6 and 7 stay empty, and the sheet steps near the
            ' end delete them.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim Objconnection As New OdbcConnection
                    Dim Dt_GetData As New DataTable
                    Dim Req_Parent As String

                    Try
                        ' The DSN again follows the process bitness. If IntPtr.Size were neither
                        ' value, the connection would have no connection string and Open would
                        ' throw, leaving both columns empty.
                        If IntPtr.Size = 4 Then     ' 32-bit
                            Objconnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then ' 64-bit
                            Objconnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Req_Parent = ""
                    Req_Parent = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    Objconnection.Open()
                    Dim Ledg_Parent As OdbcDataAdapter = New OdbcDataAdapter(Req_Parent, Objconnection)
                    Ledg_Parent.Fill(Dt_GetData)
                    ' All rows are in Dt_GetData once Fill returns, so the connection is closed
                    ' before the matching loop.
                    Objconnection.Close()

                    ' Each ledger row is compared with every grid row, so 300 ledgers against
                    ' 2,000 grid rows means 600,000 comparisons. The comparison ignores case, and
                    ' a later matching ledger overwrites an earlier one.
                    For Each Ledg As DataRow In Dt_GetData.Rows
                        For GV_R = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(Ledg(0)) = LCase(Me.DGV_DisplayExt.Rows(GV_R).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(GV_R).Cells(6).Value = Ledg(1)
                                DGV_DisplayExt.Rows(GV_R).Cells(7).Value = Ledg(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try

            End If
            Try
                ' Both amount columns are cut down to digits and decimal points, so "₹ 1,250.00"
                ' becomes "1250.00". Commas, spaces and currency signs are removed, and column 4
                ' first has its minus signs removed.
                For GV_R = 0 To DGV_DisplayExt.Rows.Count - 1
                    If Not Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value Is Nothing Then
                        Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value = Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value.ToString.Replace("-", "")
                        Dim cellText As String = DGV_DisplayExt.Rows(GV_R).Cells(4).Value
                        ' This comparison treats an empty string as Nothing, so an empty cell
                        ' skips the character pass and is written back as it was.
                        If Not cellText = Nothing Then
                            ' For Each walks the string as it was when the loop began, even though
                            ' cellText is reassigned inside it, and each Replace removes every
                            ' copy of that character at once.
                            For Each ch As Char In cellText
                                Select Case ch
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case Else
                                        cellText = cellText.Replace(ch, String.Empty)
                                End Select
                            Next

                        End If
                        Me.DGV_DisplayExt.Rows(GV_R).Cells(4).Value = cellText
                    End If
                    If Not Me.DGV_DisplayExt.Rows(GV_R).Cells(5).Value Is Nothing Then
                        Dim cellText As String = DGV_DisplayExt.Rows(GV_R).Cells(5).Value
                        If Not cellText = Nothing Then
                            For Each ch As Char In cellText
                                Select Case ch
                                    Case "0"
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case Else
                                        cellText = cellText.Replace(ch, String.Empty)
                                End Select
                            Next

                        End If
                        Me.DGV_DisplayExt.Rows(GV_R).Cells(5).Value = cellText
                    End If
                Next
            Catch ex As Exception
            End Try
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With no rows for any ledger, a sheet is still added, so the caller finds a new sheet
            ' active to record, and its A1 holds the marker in bold. This exit skips the temporary
            ' file delete and the formatting below.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' With the active sheet as the After argument, the new sheet is placed right after
                ' it and becomes the active sheet.
                Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing,
                                                   Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim gfname As String = GlobalVariable1.GFName
                Try
                    SheetFileName = GlobalVariable1.ListOfSheetNames(gfname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                Exit Sub
            End If
            Tr_Bal = "No"
            Dim NewSheet_1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing,
                                                   Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim gfname_1 As String = GlobalVariable1.GFName
            Try
                ' If the lookup or the rename throws, the sheet keeps the name Excel gave it and
                ' the data is still written.
                SheetFileName = GlobalVariable1.ListOfSheetNames(gfname_1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            For Col_Len = 0 To Me.DGV_DisplayExt.Columns.Count - 1
                ' Row 1 gets the grid's header text, one cell per column, and the data starts at
                ' A2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col_Len + 1) = Me.DGV_DisplayExt.Columns(Col_Len).HeaderText().ToString()
            Next
            Dim ActSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With ActSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as tab-separated Unicode text without headers and pasted at
                ' A2, so Excel splits it into cells. This replaces whatever the user had on the
                ' clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.DGV_DisplayExt.SelectAll()
                Dim contents As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(contents, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With

            releaseObject1(ActSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected before FreezePanes is set, so everything above it, the header row,
            ' stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            For K As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, K + 1).entirecolumn.select
                ' Any column wider than 80 after AutoFit is capped at 80 and set to wrap, so long
                ' text does not stretch the sheet.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, K + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, K + 1).select
            Next

            Try
                ' Application.Cells refers to the active sheet. Column A (date) and columns D to F
                ' (number and amounts) are right-aligned, and G and H (parent and primary group)
                ' are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                ' Comma style goes on the two amount columns, E and F.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' H is deleted before G. If G went first, the primary group would move into G and
                ' the delete of H would miss it.
                If Chk_PrimaryGroup.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                End If
            Catch ex As Exception

            End Try
            Try
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()


            Try
                ' Removes the fallback file written when a reply could not be parsed from the
                ' string.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            GlobalVariable1.FreezeHeaderRow()

            Try
                ' EmpCol and HormoniseColName share one Try, so a throw in EmpCol skips
                ' HormoniseColName.
                EmpCol()
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter arrows on the region around A1, so a
            ' sheet that already had a filter would lose it.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception
        End Try
        ' EndProgressBar runs on every path that reaches the end, including after an exception
        ' swallowed by the outer Catch.
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' Keeps, on the list made by DisplayListOfLedgers (Name, Parent, PrimaryGroup,
    ''' ClosingBalance), only the expense ledgers: those whose primary group is Direct or Indirect
    ''' Expenses, the groups ExpenseVouchersWithGST takes its ledgers from.
    ''' </summary>
    Private Sub ExpensesListOfLedgers()
        KeepLedgersUnderPrimaryGroups("Direct Expenses", "Indirect Expenses")
    End Sub

    ''' <summary>
    ''' Keeps only the income ledgers (Direct or Indirect Incomes) on the list of ledgers.
    ''' </summary>
    Private Sub IncomeListOfLedgers()
        KeepLedgersUnderPrimaryGroups("Direct Incomes", "Indirect Incomes")
    End Sub

    ''' <summary>
    ''' Deletes every data row whose column C value is not one of the given group names. The match
    ''' is exact and case-sensitive, and a blank cell counts as "". When no data row is left, the
    ''' sheet's contents are replaced by the "No Records Found" marker, so the sheet reads like any
    ''' other empty result.
    ''' </summary>
    Private Sub KeepLedgersUnderPrimaryGroups(ParamArray PrimaryGroups() As String)
        Try
            Dim LineName As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
            If LineName = "No Records Found" Then
                Exit Sub
            End If
            ' Only the list sheet carries this header; any other active sheet is left alone.
            Dim GroupHeader As String = Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Value
            If GroupHeader <> "PrimaryGroup" Then
                Exit Sub
            End If
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' With 41 used rows, the loop reads rows 41 down to 2, in that order.
            Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Rows are deleted from the bottom up, so the rows still to be read keep their numbers.
            For r As Integer = LastRow To 2 Step -1
                ' Concatenating with "" turns an empty cell into "", which no group name equals,
                ' so rows without a group are removed. Array.IndexOf needs the whole text to
                ' match, so "indirect expenses" in lower case would also be removed.
                Dim PrimaryGroup As String = "" & Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 3).Value
                If Array.IndexOf(PrimaryGroups, PrimaryGroup) < 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(r).Delete()
                End If
            Next
            ' An empty A2 after the loop means every data row was deleted. The whole sheet is then
            ' cleared, headers included, and A1 gets the marker that Btn_OK_Click and
            ' DisplayListOfLedgers test for.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lists the ledgers of the Negative Ledgers report (name, debit and credit closing amounts,
    ''' signs dropped) on a new "NegativeLedgers" sheet after the active one, as the Negative Ledger
    ''' form does; the names also go to Ary_Exception_NegativeLedger. A reply without ledgers gives
    ''' a sheet holding only "No Records Found".
    ''' </summary>
    Private Sub NegativeLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The name list is cleared first, so after the call it holds only the ledgers of this
        ' reply.
        Ary_Exception_NegativeLedger.Clear()
        Dim response As String = Nothing
        Try
            ' The envelope asks for the report named "Negative Ledgers" with no date variables,
            ' unlike the voucher requests, so the year entered on the form plays no part in it.
            RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Negative Ledgers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Negative Ledgers"" ISMODIFY=""Yes"">" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
            ' A copy of the request is also left in gReSecFld before the call.
            gReSecFld = RequestXML
            response = Response_TallyRequest()
            Try
                ' Every "?" is removed from the reply before parsing. Unlike the voucher
                ' extraction, no letters are restored here.
                response = response.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' A failed request ends the method before any sheet is added. The error message is
            ' shown and screen updating is turned back on.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' An empty or missing reply also ends the method, with no sheet and no message.
        If response = Nothing Then
            EndProgressBar()
            Exit Sub
        End If
        Dim Rows As New List(Of String())
        Try
            ' The same line-break and &quot; removal as in the voucher extraction. Character 5 is
            ' not replaced here.
            response = New Regex("&#13;&#10;|&#10;|&#13;|&quot;").Replace(response, "")
            Dim XmlDoc As New XmlDocument
            Try
                XmlDoc.Load(New StringReader(response))
            Catch ex As Exception
                GetNewXMLFile(response)
                XmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            ' Each DSPACCNAME is paired by position with the DSPACCINFO that follows it.
            Dim Names As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE/DSPACCNAME")
            Dim Infos As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE/DSPACCINFO")
            ' If there are fewer DSPACCINFO nodes than names, Infos(k) is Nothing for the extra
            ' names. Their amounts stay blank, but the names are still listed.
            For k As Integer = 0 To Names.Count - 1
                Dim LedName As String = "", DrAmt As String = "", CrAmt As String = ""
                Try
                    LedName = Names(k).SelectSingleNode("DSPDISPNAME").InnerText
                    ' A name is added to Ary_Exception_NegativeLedger only when DSPDISPNAME is
                    ' read. The sheet row is added either way, with a blank name if needed.
                    Ary_Exception_NegativeLedger.Add(LedName)
                Catch ex As Exception
                End Try
                Try
                    ' Minus signs are removed, so "-2500.00" becomes "2500.00".
                    DrAmt = Infos(k).SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText.Replace("-", "")
                Catch ex As Exception
                End Try
                Try
                    CrAmt = Infos(k).SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText.Replace("-", "")
                Catch ex As Exception
                End Try
                Rows.Add(New String() {LedName, DrAmt, CrAmt})
            Next
        Catch ex As Exception
            EndProgressBar()
        End Try
        GFName = "NegativeLedgers"
        ' The empty first argument leaves Before out, so the new sheet goes after the active sheet
        ' and becomes active.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Try
            ' Unlike the drill-down sheets, this name has no "Vch_" prefix.
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(GFName)
        Catch ex As Exception
        End Try
        ' No rows gives the same marker layout as other empty results, which Btn_OK_Click reads
        ' from A1 to skip the drill-down.
        If Rows.Count = 0 Then
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
            EndProgressBar()
            Exit Sub
        End If
        Try
            Delimiters()
        Catch ex As Exception
        End Try
        ' "Name" is the header ReadLedgerNameFromActiveSheet reads the ledgers from.
        Dim Headers() As String = {"Name", "Debit", "Credit"}
        For c As Integer = 0 To 2
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c + 1).Value = Headers(c)
        Next
        ' Cells are written one at a time, with list row r going to sheet row r+2 below the
        ' header, so three names fill rows 2 to 4.
        For r As Integer = 0 To Rows.Count - 1
            For c As Integer = 0 To 2
                Globals.ThisAddIn.Application.ActiveSheet.Cells(r + 2, c + 1).Value = Rows(r)(c)
            Next
        Next
        With Globals.ThisAddIn.Application.ActiveSheet
            .Tab.ColorIndex = 33
            .Cells(1, 1).EntireRow.Font.Bold = True
            .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .Columns("B:C").Style = "Comma"
            .Columns("B:C").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            .Columns.AutoFit()
        End With
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
        Try
            ' HormoniseColName and HormoniseWorksheetName share one Try, so a failure in the first
            ' skips the second.
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' On the normal path, the screen updating turned off at the start is left off here.
        ' Btn_OK_Click turns it back on after all checks.
        EndProgressBar()
    End Sub
End Class
