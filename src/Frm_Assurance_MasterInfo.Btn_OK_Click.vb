' Runs the contra-balance review for the form's OK button, writing one worksheet per checked
' report group into the active Excel workbook, with optional per-ledger or per-stock-item detail
' sheets after it. Control passes through two input checks, a single ODBC query that only confirms
' a connection can be made, and the storing of the year range in shared fields. Twenty group
' blocks then run in a fixed order. The group and detail routines take their inputs from shared
' fields (gReMinVal, gReMaxVal, gFName, Selected_Item, Selected_StockItem) and from the active
' sheet, so each field must be set, or the sheet activated, before the call. The sheet names
' recorded in ShtArrangement along the way decide the final tab order, after which leftover sheets
' are deleted, an index may be added, the workbook is saved and the form closes.
Imports System.Runtime.InteropServices
Imports WINCER_PF
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This runs every checked contra-balance report, one sheet per group, and optionally adds
    ''' voucher, ledger, daily or stock detail. It then reorders the recorded sheets, removes
    ''' leftover sheets, adds an index if asked, and closes the form.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' The list is cleared so that the final sheet order reflects only this run.
        ShtArrangement.Clear()
        ' A failure while reading the boxes is swallowed by the empty Catch, so the handler goes
        ' on to the year check instead of stopping. The second copy of this test, inside the outer
        ' Try, then decides whether the run continues.
        Try
            ' An empty Then branch means at least one group is checked. The same list of boxes
            ' appears at 42, 1014 and 1036, so a new group must be added to all four.
            If Chk_FixedAssetsCrBal.Checked = True Or Chk_InvestmentWithCrBal.Checked = True Or Chk_CurrentAssetsCrBal.Checked = True _
                    Or Chk_LoanAdvAssetsCrBal.Checked = True Or Chk_SundryDebtorsCrBal.Checked = True _
            Or Chk_BankAccCrBal.Checked = True Or Chk_CapitalAccountWithDrBal.Checked = True Or Chk_LoadLiabtDrBal.Checked = True Or Chk_SecuredLoansWithDrBal.Checked = True _
            Or Chk_UnsecureLoadDrBal.Checked = True Or Chk_CurrLiatDrBal.Checked = True Or Chk_DutiesTaxesDrBal.Checked = True _
            Or Chk_ProvisionsWithDrBal.Checked = True Or Chk_SundryCreditorsDrBal.Checked = True Or Chk_Der_InDirIncomesDrBal.Checked = True _
            Or Chk_Der_InDirExpensesDrBal.Checked = True Or Chk_PrepaidExpensesWithCrBal.Checked = True Or Chk_StockOCBWithCrZeroBal.Checked = True _
            Or Chk_PrepaidExpensesOB.Checked Or Chk_RevenueLedgers.Checked Then
            Else
                ' On this path nothing has been changed in Excel yet and the form stays open, so
                ' the user can tick a group and press OK again.
                System.Windows.Forms.MessageBox.Show("Please select at least any one to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' A custom year range needs a year-begin value. This check runs before screen updating is
        ' turned off, so returning here leaves Excel as it was.
        If Rb_Custom.Checked = True Then
            ' Trim makes a box that holds only spaces count as empty. Without Rb_Custom this test
            ' is skipped, but the same text is still converted to an integer further down, so a
            ' blank value then ends in the outer Catch instead of at this message.
            If Trim(Txt_YearBegin.Text) = "" Then
                EndProgressBar()
                ' The message appears beside the year box through ErrorProvider1, and the handler
                ' returns with the form still open so the user can enter a value.
                ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
                Exit Sub
            End If
        End If
        ' This outer Try covers the whole run. Its Catch switches Excel's alert and screen flags
        ' back on and shows the error text, but most steps below have their own empty Catch, so
        ' few errors reach it.
        Try

            ' Or, unlike OrElse, evaluates all twenty operands even when the first is true. The
            ' earlier test reads the same boxes and nothing in between changes them, so this one
            ' passes whenever execution gets here, unless the earlier test threw.
            If Chk_FixedAssetsCrBal.Checked = True Or Chk_InvestmentWithCrBal.Checked = True Or Chk_CurrentAssetsCrBal.Checked = True _
                Or Chk_LoanAdvAssetsCrBal.Checked = True Or Chk_SundryDebtorsCrBal.Checked = True _
           Or Chk_BankAccCrBal.Checked = True Or Chk_CapitalAccountWithDrBal.Checked = True Or Chk_LoadLiabtDrBal.Checked = True Or Chk_SecuredLoansWithDrBal.Checked = True _
           Or Chk_UnsecureLoadDrBal.Checked = True Or Chk_CurrLiatDrBal.Checked = True Or Chk_DutiesTaxesDrBal.Checked = True _
           Or Chk_ProvisionsWithDrBal.Checked = True Or Chk_SundryCreditorsDrBal.Checked = True Or Chk_Der_InDirIncomesDrBal.Checked = True _
           Or Chk_Der_InDirExpensesDrBal.Checked = True Or Chk_PrepaidExpensesWithCrBal.Checked = True Or Chk_StockOCBWithCrZeroBal.Checked = True _
           Or Chk_PrepaidExpensesOB.Checked Or Chk_RevenueLedgers.Checked Then
            Else
                ' This return also happens before the Excel flags are changed, so there is nothing
                ' to restore.
                System.Windows.Forms.MessageBox.Show("Please select at least any one Assurance to display!", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Screen updating and alerts stay off for the whole run and are switched back on after
            ' Me.Close at the end. The empty-year check above returns before this, so nothing
            ' needs restoring on that path.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' STartProgressBar is called here and again just before the connection probe. Each
            ' group block below then pairs its own processThread.Show with EndProgressBar calls.
            STartProgressBar()

            ' FinYearBeginning holds the year after the entered one and is used only to derive
            ' gReMaxVal.
            Dim FinYearBeginning As Integer
            Dim FieldName As String
            Dim TableName As String
            ' These are typed as Object and filled by CreateObject, so the ADO calls are late
            ' bound and resolved at run time. This needs Option Strict Off.
            Dim cnAdoCon As Object
            ' The recordset is opened only to prove that the query succeeds. It is closed again
            ' without reading any rows, and neither handle is passed to the report routines.
            Dim rsAdoRes As Object
            Dim cnt As Integer
            ' This Try wraps the connection probe. An error in the final Close calls is absorbed
            ' here, and the run carries on as if the probe had succeeded.
            Try
                FieldName = Nothing
                TableName = Nothing
                ' The $-prefixed column list is joined straight into the SELECT text. The aliases
                ' that contain spaces are wrapped in square brackets so the query parses.
                FieldName = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                ' With these values the query reads Select $Name,$Category,... from
                ' IncomeTaxClassificationList, with two spaces before the table name and one after
                ' it, both coming from the concatenation below.
                TableName = "IncomeTaxClassificationList"


                STartProgressBar()

                cnAdoCon = Nothing
                rsAdoRes = Nothing
                ' A failure in either CreateObject or Open lands in the Catch below, so a missing
                ' ADO provider and an unreachable DSN produce the same message.
                Try
                    ' An ODBC DSN is registered separately for 32-bit and 64-bit processes. The
                    ' DSN is therefore picked by pointer size, which is 4 bytes in a 32-bit
                    ' process and 8 in a 64-bit one.
                    If IntPtr.Size = 4 Then
                        'Create ADO connection object for 32 bit.
                        cnAdoCon = CreateObject("ADODB.Connection")
                        ' The DSN name is the only connection setting given here. The server, port
                        ' and any credentials come from the DSN's own configuration on the
                        ' machine.
                        cnAdoCon.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then
                        'Create ADO connection object for 64 bit.
                        cnAdoCon = CreateObject("ADODB.Connection")
                        ' On a pointer size other than 4 or 8, neither branch runs and cnAdoCon
                        ' stays Nothing. The recordset Open below then fails and shows the same
                        ' connection message.
                        cnAdoCon.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Exit Sub skips the restore lines at the end of the method, so this path
                    ' switches ScreenUpdating and DisplayAlerts back on itself before closing the
                    ' form.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' The run ends here without any report. Me.Close is called before Exit Sub, so
                    ' the form is dismissed as well.
                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try
                cnt = 1

                Try
                    ' CreateObject resolves the ProgID at run time, so this method compiles
                    ' without a reference to the ADO library.
                    rsAdoRes = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient, so the whole result is fetched to the client. At 99, 1 is
                    ' adOpenKeyset and 3 is adLockOptimistic.
                    rsAdoRes.CursorLocation = 3
                    ' If this query fails to open, it is treated as a failed connection: the same
                    ' message is shown and the form closes.
                    rsAdoRes.Open("Select " & FieldName & " from  " & TableName & " ", cnAdoCon, 1, 3)
                    ' HttpReplace is also called on the success path, inside its own Try, so an
                    ' error from it cannot reach the Catch below and be reported as a failed
                    ' connection.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This path matches the failed-connection path above step for step, so a query
                    ' error looks the same to the user as a connection error.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try
                ' The recordset is closed before its connection. Both are local to this handler
                ' and are not reused by the group routines that follow.
                rsAdoRes.Close()
                cnAdoCon.Close()
            Catch ex As Exception
            End Try
            ' The year text is read whether or not Rb_Custom is checked. For example, "2023" gives
            ' a minimum of "2023" and a maximum of 2024. A non-numeric value makes CInt throw into
            ' the outer Catch at the end, which restores alerts and screen updating.
            gReMinVal = Txt_YearBegin.Text
            ' VB checks integer arithmetic for overflow, so a year text of 2147483647 overflows on
            ' the +1. Like non-numeric text, it then ends in the outer Catch with the flags
            ' restored.
            FinYearBeginning = CInt(gReMinVal) + 1
            gReMaxVal = FinYearBeginning
            ' gReMinVal and gReMaxVal are set above before this call and before the group routines
            ' below run.
            ListOfLedgers()

            ' Each group block follows the same steps. The group routine must leave its new sheet
            ' active, because FreezeHeaderRow, the A1 check and the name added to ShtArrangement
            ' all act on ActiveSheet. The freeze and the name are recorded whether or not the
            ' routine threw.
            If Chk_FixedAssetsCrBal.Checked = True Then
                ' Each group block starts by showing its own progress text. EndProgressBar clears
                ' it after FreezeHeaderRow, or earlier in the Catch if the group routine throws.
                processThread.Show("Loading Fixed Assets with Credit Balances Transactions...Please Wait")
                Try
                    ' If FixedAssetsCrBal throws before creating its sheet, the freeze, the name
                    ' recording and the A1 test that follow all act on whichever sheet was already
                    ' active, which can be the workbook's starting sheet.
                    FixedAssetsCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                ' FreezeHeaderRow sits outside any inner Try. An error from it therefore goes
                ' straight to the outer Catch, which skips all the remaining groups and the final
                ' arrangement.
                FreezeHeaderRow()
                EndProgressBar()
                ' ShtArrangement keeps the order the group sheets were produced in, and that order
                ' drives the tab order at the end. A name added twice refers to the same sheet,
                ' which is then moved twice; the later move decides its place.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    ' The detail pass for this group has its own box, Chk_FixedAssets_CrBal,
                    ' separate from Chk_FixedAssetsCrBal, which produced the group sheet. The
                    ' group sheet is built even when the detail box is clear.
                    If Chk_FixedAssets_CrBal.Checked = True Then
                        ' "No Records Found" in A1 marks a group sheet with no rows, and then no
                        ' detail is built. An empty A1 reads as Nothing, which compares as an
                        ' empty string, so that sheet is treated as having records.
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        ' If A1 holds a number or a date, the String assignment converts it to
                        ' text, so that sheet also counts as having records.
                        If chkSheet = "No Records Found" Then
                        Else
                            ' This reads from the group sheet while it is still active. It must
                            ' stay ahead of the detail calls, which may change the active sheet.
                            ReadLedgerNameFromActiveSheet()
                            Try
                                ' If none of the three radio buttons is checked, no detail routine
                                ' runs, although ReadLedgerNameFromActiveSheet has already been
                                ' called.
                                If Rb_Vouchers.Checked = True Then
                                    ' The detail routine is picked by the radio buttons, and
                                    ' gFName is set just before it runs. The TV_ name goes with
                                    ' the voucher routine and the LV_ name with the ledger
                                    ' routine. Each group uses the same suffix in both, so keep
                                    ' them paired when adding a group.
                                    gFName = "TV_FixedAssetsWithCrBal"
                                    ' The voucher and ledger routines are each called once for the
                                    ' whole group, whereas the daily breakup branch calls its
                                    ' routine once per ledger.
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    ' gFName is never reset between groups. Every voucher and
                                    ' ledger branch assigns it just before its call, so a value
                                    ' left over from an earlier group cannot reach these routines.
                                    gFName = "LV_FixedAssetsWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        ' All items are checked so that the daily loop covers
                                        ' every ledger in the list. If SelectAll throws, the error
                                        ' is ignored and the loop covers only the items that were
                                        ' already checked.
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    ' Selected_Item is set once per ledger before each
                                    ' daily-breakup call, so the calls must stay one at a time and
                                    ' in this order. These per-ledger sheets are not added to
                                    ' ShtArrangement.
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        ' For example, with ledgers A, B and C checked, i runs 0,
                                        ' 1, 2 and Selected_Item becomes A, then B, then C. After
                                        ' the loop it still holds C.
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
                                        ' A doubled quote inside a VB string literal is one quote
                                        ' character, so a ledger named Cash shows as Extracting
                                        ' "Cash" Daily BreakUp Transactions...Please wait.
                                        processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                                        ' An error in one ledger's call leaves the For loop
                                        ' through the surrounding Catch, so the remaining ledgers
                                        ' of this group are not processed.
                                        ListOfLedgersDetails4DailyBreakup()
                                        ' Each ledger's progress text, shown just above, is closed
                                        ' here before the next ledger starts.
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

            ' Blocks run in source order. When both are checked, this group's sheet is recorded
            ' after the fixed assets sheet and ends up after it in the tab order.
            If Chk_InvestmentWithCrBal.Checked = True Then
                processThread.Show("Loading investments with Credit Balances Transactions...Please Wait")
                Try
                    ' InvestmentCrBal builds this group's sheet. Its detail pass is controlled by
                    ' Chk_Investment_CrBal, and the TV_/LV_ pair ends in InvestmentsWithCrBal.
                    InvestmentCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_Investment_CrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_InvestmentsWithCrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_InvestmentsWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    ' After a successful SelectAll, the loop bound equals the
                                    ' total number of ledgers in the list. It is fixed once, when
                                    ' the For starts.
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' CurrentAssetsCrBal builds this sheet. With Chk_CurrentAssets_CrBal also checked, the
            ' names read from the sheet feed the detail branch chosen below.
            If Chk_CurrentAssetsCrBal.Checked = True Then
                processThread.Show("Loading Current Assets with Credit Balances Transactions...Please Wait")
                Try
                    CurrentAssetsCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_CurrentAssets_CrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    ' Only the voucher path sets the TV_ name. The ledger path
                                    ' sets LV_CurrentAssetsWithCrBal instead, and the daily path
                                    ' sets neither, since it works through Selected_Item.
                                    gFName = "TV_CurrentAssetsWithCrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_CurrentAssetsWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' The group routine here is LoanAdvAssetsCrBal and the detail box is
            ' Chk_LoadAdvAssets_CrBal. Both names must be used exactly as they stand when this
            ' block is edited.
            If Chk_LoanAdvAssetsCrBal.Checked = True Then
                processThread.Show("Loading Loans & Advances (Asset) with Credit Balances Transactions...Please Wait")
                Try
                    LoanAdvAssetsCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    ' When this box is clear, the block ends after recording the sheet name, so no
                    ' ledger names are read from the group sheet.
                    If Chk_LoadAdvAssets_CrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_LoanAdvAssetsWithCrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_LoanAdvAssetsWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' SundryDebtorsCrBal builds the sundry debtors sheet, and Chk_SundryDeb_CrBal controls
            ' whether its ledgers get a detail pass.
            If Chk_SundryDebtorsCrBal.Checked = True Then
                processThread.Show("Loading Sundry Debtors with Credit Balances Transactions...Please Wait")
                Try
                    SundryDebtorsCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_SundryDeb_CrBal.Checked = True Then
                        ' The A1 test reads the active sheet, so it must come after the group
                        ' routine and before any detail call that might activate another sheet.
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_SundryDebtorsWithCrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_SundryDebtorsWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        ' Selected_Item is a shared field rather than an argument,
                                        ' so it has to be set in the loop body before
                                        ' ListOfLedgersDetails4DailyBreakup runs for that ledger.
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' BankAccCrBal builds the bank accounts sheet, and Chk_BankAccount_CrBal gates its
            ' detail pass.
            If Chk_BankAccCrBal.Checked = True Then
                processThread.Show("Loading Bank Accounts with Credit Balances Transactions...Please Wait")
                Try
                    BankAccCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

                Try
                    If Chk_BankAccount_CrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    ' The suffix BankAccountWithCrBal is shared by the TV_ and LV_
                                    ' names, so the voucher and ledger outputs for this group
                                    ' carry the same ending.
                                    gFName = "TV_BankAccountWithCrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_BankAccountWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' This block and the eight after it report debit balances. The routine here is
            ' CapitalAccountDrBal, and Chk_CapitalAccount_DrBal gates its detail pass.
            If Chk_CapitalAccountWithDrBal.Checked = True Then
                processThread.Show("Loading Capital Account with Debit Balances Transactions...Please Wait")
                Try
                    CapitalAccountDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_CapitalAccount_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    ' The TV_/LV_ suffix here is CapitalAcsWithDrBal rather than
                                    ' the box name, so trace this group's detail output by that
                                    ' suffix.
                                    gFName = "TV_CapitalAcsWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_CapitalAcsWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' LoadLiabtDrBal builds the loans (liability) sheet named in the progress text, and
            ' Chk_LoadLiab_DrBal gates its detail pass.
            If Chk_LoadLiabtDrBal.Checked = True Then
                processThread.Show("Loading Loans (Liability) with Debit Balances Transactions...Please Wait")
                Try
                    LoadLiabtDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_LoadLiab_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    ' The suffix LoadLiabilityWithDrBal is used for both the
                                    ' voucher and the ledger names in this group.
                                    gFName = "TV_LoadLiabilityWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_LoadLiabilityWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' The group box is Chk_SecuredLoansWithDrBal, but the routine it calls is
            ' SecureLoadDrBal. The detail box is Chk_SecuredLoans_DrBal and the TV_/LV_ suffix is
            ' SecuredLoansWithDrBal.
            If Chk_SecuredLoansWithDrBal.Checked = True Then
                processThread.Show("Loading Secured Loans with Debit Balances Transactions...Please Wait")
                Try
                    SecureLoadDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_SecuredLoans_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_SecuredLoansWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_SecuredLoansWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' UnsecureLoadDrBal pairs with the detail box Chk_UnsecuredLoan_DrBal and the suffix
            ' UnsecuredLoansWithDrBal.
            If Chk_UnsecureLoadDrBal.Checked = True Then
                processThread.Show("Loading Unsecured Loans with Debit Balances Transactions...Please Wait")
                Try
                    UnsecureLoadDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_UnsecuredLoan_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_UnsecuredLoansWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_UnsecuredLoansWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' CurrLiatDrBal builds this sheet. Chk_CurrLiab_DrBal gates its detail, and
            ' CurrLiabilityWithDrBal is the TV_/LV_ suffix.
            If Chk_CurrLiatDrBal.Checked = True Then
                processThread.Show("Loading Current Liabilities with Debit Balances Transactions...Please Wait")
                Try
                    CurrLiatDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_CurrLiab_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_CurrLiabilityWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_CurrLiabilityWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' For duties and taxes, the group routine is DutiesAndTaxesWithDrBal and the detail
            ' box Chk_DutiesTaxesDrBalVch, which ends in Vch unlike the detail boxes above.
            If Chk_DutiesTaxesDrBal.Checked = True Then
                processThread.Show("Loading Duties and Taxes with Debit Balances Transactions...Please Wait")
                Try
                    DutiesAndTaxesWithDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_DutiesTaxesDrBalVch.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_DutiesTaxesWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_DutiesTaxesWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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

            ' ProvisionsWithDrBal is both the routine name and the TV_/LV_ suffix. The detail box
            ' is Chk_ProvisionsWithDrBalVch.
            If Chk_ProvisionsWithDrBal.Checked = True Then
                processThread.Show("Loading Provisions with Debit Balances Transactions...Please Wait")
                Try
                    ProvisionsWithDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_ProvisionsWithDrBalVch.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_ProvisionsWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_ProvisionsWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' SundryCreditorsDrBal builds this sheet, and Chk_SundryCreditor_DrBal, in the
            ' singular, gates its detail pass.
            If Chk_SundryCreditorsDrBal.Checked = True Then
                processThread.Show("Loading Sundry Creditors with Debit Balances Transactions...Please Wait")
                Try
                    SundryCreditorsDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_SundryCreditor_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_SundryCreditorsWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_SundryCreditorsWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' The group box is Chk_Der_InDirIncomesDrBal and the routine is Dir_InDirIncomesDrBal.
            ' Detail is gated by Chk_DirInDirIncome_DrBal, and the suffix is
            ' DirIndirIncomeWithDrBal.
            If Chk_Der_InDirIncomesDrBal.Checked = True Then
                processThread.Show("Loading Direct/Indirect Incomes with Debit Balances Transactions...Please Wait")
                Try
                    Dir_InDirIncomesDrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_DirInDirIncome_DrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_DirIndirIncomeWithDrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_DirIndirIncomeWithDrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            If Chk_Der_InDirExpensesDrBal.Checked = True Then
                ' Checking this box produces the direct and indirect expenses report with credit
                ' balances, as the routine and the progress text show.
                processThread.Show("Loading Direct/Indirect Expenses with Credit Balances Transactions...Please Wait")
                Try
                    ' The detail box Chk_DirInDirExp_CrBal and the TV_/LV_ suffix
                    ' DirIndirExpenseWithCrBal also carry the credit-balance wording.
                    Dir_InDirExpensesCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_DirInDirExp_CrBal.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_DirIndirExpenseWithCrBal"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_DirIndirExpenseWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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



            ' This group covers prepaid expenses with credit balances. The detail box is
            ' Chk_PrepaidExpensesWithCrBalVch and the suffix is PrepaidExpWithCrBal.
            If Chk_PrepaidExpensesWithCrBal.Checked = True Then
                processThread.Show("Loading Prepaid Expenses with Credit Balances Transactions...Please Wait")
                Try
                    PrepaidExpensesWithCrBal()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_PrepaidExpensesWithCrBalVch.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_PrepaidExpWithCrBal"
                                    ListOfLedgersDetails4Vouchers()

                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_PrepaidExpWithCrBal"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception
                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' The stock block ignores the voucher, ledger and daily radio buttons. It always
            ' extracts per stock item and then combines the results into one sheet.
            If Chk_StockOCBWithCrZeroBal.Checked = True Then
                processThread.Show("Loading Stock (OB/CB) with Credit Balances Transactions...Please Wait")
                Try
                    ' StockOBCBWithZeroBalances builds the stock sheet whose A1 is tested below.
                    ' Its name differs from the box Chk_StockOCBWithCrZeroBal, which triggers it.
                    StockOBCBWithZeroBalances()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    ' Chk_StockOCBWithCrZeroBalVch turns on the per-item pass. When it is clear,
                    ' only the stock group sheet is recorded.
                    If Chk_StockOCBWithCrZeroBalVch.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ' ReadLedgerNameFromActiveSheet is used here as well, and the loop
                            ' below takes its stock item names from Chk_ListOfLedgers.
                            ReadLedgerNameFromActiveSheet()
                            Try
                                Try
                                    SelectAll(Chk_ListOfLedgers)
                                Catch ex As Exception
                                End Try
                                ' This counts every item, checked or not. It equals the checked
                                ' count only when SelectAll above succeeded.
                                CountOfStockItems = Chk_ListOfLedgers.Items.Count
                                ' No EndProgressBar runs between stock items. Each pass only shows
                                ' a new text before calling StockItems4Vouchers.
                                For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                    ' Selected_StockItem is read by StockItems4Vouchers, so it is
                                    ' set before each call.
                                    Selected_StockItem = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
                                    processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                                    ' Each stock item's extraction runs while its progress text is
                                    ' shown.
                                    StockItems4Vouchers()
                                Next
                                ' The combined sheet is expected to be active after
                                ' CombineAllSheetIntoOne. Its name is recorded right after the
                                ' stock group sheet, so the two end up next to each other.
                                CombineAllSheetIntoOne()
                                ' CombineAllSheetIntoOne and this Add share one Try. If combining
                                ' throws, the combined sheet's name is not recorded, and only the
                                ' stock group sheet takes part in the arrangement.
                                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            ' Per its progress text, this group works with opening balances rather than a credit
            ' or debit filter. Its detail is gated by Chk_PrepaidExp_OBVch.
            If Chk_PrepaidExpensesOB.Checked = True Then
                processThread.Show("Loading Prepaid Expenses with OB Transactions...Please Wait")
                Try
                    PrepaidExpensesWithOB()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_PrepaidExp_OBVch.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_PrepaidExpensesWithOB"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_PrepaidExpensesWithOB"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' RevenueLedgers is the last group block, so its sheet name is added after all the
            ' others and it lands last among the recorded sheets. Chk_RevenueLedgersOB gates its
            ' detail pass.
            If Chk_RevenueLedgers.Checked = True Then
                processThread.Show("Loading Revenue Ledgers with OB Transactions...Please Wait")
                Try
                    RevenueLedgers()
                Catch ex As Exception
                    EndProgressBar()
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Try
                    If Chk_RevenueLedgersOB.Checked = True Then
                        Dim chkSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
                        If chkSheet = "No Records Found" Then
                        Else
                            ReadLedgerNameFromActiveSheet()
                            Try
                                If Rb_Vouchers.Checked = True Then
                                    gFName = "TV_RevenueLedgersWithOB"
                                    ListOfLedgersDetails4Vouchers()
                                ElseIf Rb_Ledgers.Checked = True Then
                                    gFName = "LV_RevenueLedgersWithOB"
                                    ListOfLedgersDetails4Ledgers()
                                ElseIf Rb_DailyBreakup.Checked = True Then
                                    Try
                                        SelectAll(Chk_ListOfLedgers)
                                    Catch ex As Exception

                                    End Try
                                    For i As Integer = 0 To Chk_ListOfLedgers.CheckedItems.Count - 1 Step +1
                                        Selected_Item = Chk_ListOfLedgers.CheckedItems.Item(i).ToString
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
            ' This call clears any progress text still shown, such as the last stock item's
            ' message when no later group has run.
            EndProgressBar()
            Try
                ' Alerts are off so Excel does not ask for confirmation before deleting the sheet.
                ' If the sheet is absent, the error is ignored.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deleted_ShtName1 is read here but not assigned anywhere in this handler, so the
                ' sheet removed is whatever name the field holds when this step runs.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete
            Catch ex As Exception
            End Try
            Try
                ' The list box is filled as an ordered copy of ShtArrangement, and the moves below
                ' read their names from it.
                lb_ArrangeSheets.Items.Clear()
                For i As Integer = 0 To ShtArrangement.Count - 1 Step +1
                    ' ToString stores each entry as text, and the Sheets lookups below use that
                    ' text as a sheet name.
                    lb_ArrangeSheets.Items.Add(ShtArrangement.Item(i).ToString)
                Next
            Catch ex As Exception

            End Try
            Try
                ' The loop puts the recorded sheets at the front of the workbook in run order.
                ' Entry i+1 moves to tab position i+1, for i from 0 to Count-2. Entry 0 then moves
                ' to position 1 at 1004, which shifts the rest one place right. For example, with
                ' [A, B, C], B goes to position 1 and C to position 2, then A goes to the front,
                ' giving A, B, C. Sheets not in the list, such as per-ledger detail sheets, end up
                ' behind them.
                For i As Integer = 0 To lb_ArrangeSheets.Items.Count - 2 Step +1
                    Try
                        ' When a recorded name does not match any sheet, Activate throws first and
                        ' the Catch moves on to the next name.
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items.Item(i + 1)).Activate
                        ' A move that fails for one name is skipped, and the remaining names are
                        ' still moved.
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items.Item(i + 1)).Move(Before:=Globals.ThisAddIn.Application.Sheets(i + 1))
                    Catch ex As Exception
                    End Try
                Next
                ' With an empty list, the Item(0) on the next line throws into the Catch. With one
                ' entry, the loop above does nothing.
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items.Item(0).ToString).Activate
                ' The Excel Sheets collection is indexed from 1, so Sheets(1) is the first tab.
                ' Activating this sheet first leaves it as the active sheet that the index and
                ' message checks below read.
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items.Item(0).ToString).Move(Before:=Globals.ThisAddIn.Application.Sheets(1))
            Catch ex As Exception
            End Try
            Try
                ' Alerts are turned off again here as well, so this delete does not depend on the
                ' DisplayAlerts state the routines above left behind.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The workbook's default blank sheet is removed if it exists; otherwise the error
                ' is ignored.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
            Catch ex As Exception
            End Try
            Try
                ' The index is built only when Chk_IndexSheet is checked and the group test below,
                ' on the same twenty boxes as at the start, is still true.
                If Chk_IndexSheet.Checked Then
                    If Chk_FixedAssetsCrBal.Checked = True Or Chk_InvestmentWithCrBal.Checked = True Or Chk_CurrentAssetsCrBal.Checked = True _
                            Or Chk_LoanAdvAssetsCrBal.Checked = True Or Chk_SundryDebtorsCrBal.Checked = True _
                            Or Chk_BankAccCrBal.Checked = True Or Chk_CapitalAccountWithDrBal.Checked = True Or Chk_LoadLiabtDrBal.Checked = True Or Chk_SecuredLoansWithDrBal.Checked = True _
                            Or Chk_UnsecureLoadDrBal.Checked = True Or Chk_CurrLiatDrBal.Checked = True Or Chk_DutiesTaxesDrBal.Checked = True _
                            Or Chk_ProvisionsWithDrBal.Checked = True Or Chk_SundryCreditorsDrBal.Checked = True Or Chk_Der_InDirIncomesDrBal.Checked = True _
                            Or Chk_Der_InDirExpensesDrBal.Checked = True Or Chk_PrepaidExpensesWithCrBal.Checked = True Or Chk_StockOCBWithCrZeroBal.Checked = True _
                            Or Chk_PrepaidExpensesOB.Checked = True Or Chk_RevenueLedgers.Checked = True Then
                        Dim chkSheet As String
                        chkSheet = Nothing
                        ' After a successful arrangement, the active sheet is the first recorded
                        ' one, because it was activated just before its final move. If that move
                        ' failed, it is whatever sheet was active last.
                        chkSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' If the active sheet is still named Sheet1, no report sheet was brought
                        ' forward, so no index is built.
                        If chkSheet = "Sheet1" Then
                        Else
                            ' IndexSheet runs after the sheets are in their final order and before
                            ' the save, so the saved file includes the index.
                            IndexSheet()
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                ' The workbook is saved once, after all groups and the index. If saving fails, the
                ' error is ignored and the success message can still appear.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception
            End Try

            ' Screen updating comes back before the message, so the finished workbook is visible
            ' behind it. Alerts stay off until the success branch or the lines after Me.Close.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Try
                ' The same twenty-box group test runs once more, here to decide whether the
                ' success message is shown.
                If Chk_FixedAssetsCrBal.Checked = True Or Chk_InvestmentWithCrBal.Checked = True Or Chk_CurrentAssetsCrBal.Checked = True _
                            Or Chk_LoanAdvAssetsCrBal.Checked = True Or Chk_SundryDebtorsCrBal.Checked = True _
                            Or Chk_BankAccCrBal.Checked = True Or Chk_CapitalAccountWithDrBal.Checked = True Or Chk_LoadLiabtDrBal.Checked = True Or Chk_SecuredLoansWithDrBal.Checked = True _
                            Or Chk_UnsecureLoadDrBal.Checked = True Or Chk_CurrLiatDrBal.Checked = True Or Chk_DutiesTaxesDrBal.Checked = True _
                            Or Chk_ProvisionsWithDrBal.Checked = True Or Chk_SundryCreditorsDrBal.Checked = True Or Chk_Der_InDirIncomesDrBal.Checked = True _
                            Or Chk_Der_InDirExpensesDrBal.Checked = True Or Chk_PrepaidExpensesWithCrBal.Checked = True Or Chk_StockOCBWithCrZeroBal.Checked = True _
                            Or Chk_PrepaidExpensesOB.Checked = True Or Chk_RevenueLedgers.Checked = True Then
                    Dim chkSheet As String
                    chkSheet = Nothing
                    chkSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The success message is shown only when a report sheet, not Sheet1, ended up
                    ' active.
                    If chkSheet = "Sheet1" Then
                    Else
                        EndProgressBar()
                        ' The message appears only when a report sheet is active. If Sheet1 is
                        ' still active, no message appears and the form closes without one.
                        System.Windows.Forms.MessageBox.Show("Successfully Imported the Contra Balances related Reports.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' These two restores run only on the success path. The lines after
                        ' Me.Close restore both flags on every path that reaches them.
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End If
                End If
            Catch ex As Exception
            End Try
            ' A final EndProgressBar runs before leaving the outer Try, after any message has been
            ' dismissed.
            EndProgressBar()

        Catch ex As Exception
            ' Any unexpected error lands here, Excel's display flags are switched back on, and
            ' the error is shown before the form closes.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            ' Only ex.Message is shown. The exception is not rethrown, so execution continues to
            ' Me.Close and the flag restores that follow it.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Close does not end the method, so the two lines after it still run and restore alerts
        ' and screen updating.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
