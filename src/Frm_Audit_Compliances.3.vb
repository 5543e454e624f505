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
                ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
                Exit Sub
            End If

        End If
        ' The rest of the run sits in this Try. Any exception that is not caught inside ends in
        ' the Catch at the bottom, which turns alerts and screen updating back on.
        Try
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

                    Try

                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    GlobalVariable1.EndProgressBar()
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
            gReMaxVal = i
            ' Called once, after the year bounds are stored and before any check runs.
            ListOfLedgers()
            ' Pattern shared by the ledger-based checks: run the loader, freeze the header row on
            ' the sheet that is now active, then record that sheet's name for ordering. A failing
            ' loader only ends the progress bar. The freeze and the record still apply to
            ' whichever sheet is active.
            If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Then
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
                                    ListOfLedgersDetails4Vouchers()
                                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                ElseIf Rb_Ledgers.Checked = True Then
                                    GlobalVariable1.GFName = "LV_TransDutiesTaxesDurYear"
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
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                                Try
                                    ' ActualShtName must be set before DisplayListOfLedgers is
                                    ' called.
                                    ActualShtName = "LL_ExpensesVchWithGST"
                                    DisplayListOfLedgers()
                                    ExpensesListOfLedgers()
                                Catch ex As Exception
                                End Try


                                ' An error in the list step is swallowed, yet the freeze and the
                                ' record below still apply to whatever sheet ends up active.
                                GlobalVariable1.FreezeHeaderRow()
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            ElseIf Rb_Ledgers.Checked = True Then
                                GlobalVariable1.GFName = "LV_ExpensesVchWithGST"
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
                    If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Or Chk_GSTLiabilityDuringYear.Checked = True _
                    Or Chk_CustomerWithoutGSTNo.Checked = True Or Chk_SellerWithoutGSTNo.Checked = True Or Chk_ExpenseVchWithGST.Checked = True _
                    Or Chk_ExpenseVchWithoutGST.Checked = True Or Chk_IncomeVchwithGST.Checked = True Or Chk_IncomeVchwithoutGST.Checked = True _
                    Or Chk_ExpenseVchwithTDS.Checked = True _
                    Or Chk_ExpenseVchwithoutTDS.Checked = True Or Chk_CusSupWithDupGSTNo.Checked = True Or Chk_TDSLiabilityDuringYear.Checked = True _
                    Or Chk_PrepaidExpenses_BillWise.Checked = True Or Chk_LS_NegativeLedgers.Checked = True _
                    Or Chk_NegativeStock.Checked = True Or Chk_NegativeBalanceInCashAcs.Checked = True Or Chk_ListOfRelationTypeTransactions.Checked = True _
                    Or Chk_TransInSuspenseAcs.Checked = True Then
                        Dim ShtName As String = Nothing
                        ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                        ' Sheet1 still being active is taken to mean that no report sheet exists,
                        ' so no index is built.
                        If ShtName = "Sheet1" Then
                        Else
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
End Class
