Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports WINCER_PF

Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' This runs the selected reports in a fixed order: connection probe, ledger summaries,
    ''' columnar Nett and % reports for all and expense ledgers, then inventory closing balances. It
    ''' then orders the new sheets, removes "Sheet1" and optionally adds an index sheet.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click

        ' Cleared on every click so that sheet ordering reflects only the sheets made in this run.
        ShtArrangement.Clear()

        Try
            ' Only the eight report boxes count here. The sparkline, inventory and index boxes
            ' alone do not start a run.
            If Chk_MonthlySummaryAllLedgers.Checked = True Or _
                Chk_MonthlySummaryExpLedgers.Checked = True Or _
                Chk_MonthlyColPercAllLedgers.Checked = True Or _
                Chk_MonthlyColExpLedgers.Checked = True Or _
                Chk_MonthlyColNettTrans.Checked = True Or _
                Chk_MonthlyNettTransExpenses.Checked = True Or _
                Chk_InvTranCol_CBQty.Checked = True Or _
                Chk_InvTranCol_CBValue.Checked = True Then

            Else
                MessageBox.Show("Please select at least any one to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        Try
            With Globals.ThisAddIn.Application
                ' Alerts stay off so the sheet deletions below run without confirmation prompts.
                ' Both settings are restored after the form closes and in the outer Catch.
                .ScreenUpdating = False
                .DisplayAlerts = False

                STartProgressBar()

                Try
                    ''**Tally Connectivity - To Chk Tally is in Running State**

                    Dim strFields As String = Nothing
                    Dim strTable As String = Nothing

                    ' This query only proves that the data source answers. Its rows are never
                    ' read, and any failure to open it is reported as a connection failure.
                    strFields = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                    strTable = "IncomeTaxClassificationList"

                    STartProgressBar()

                    Dim connODBC As Object = Nothing
                    Dim RstADODB As Object = Nothing

                    Try
                        ' An ODBC DSN is registered per bitness, so a 32-bit Excel process
                        ' (pointer size 4) must use the 32-bit DSN and a 64-bit one (size 8) the
                        ' 64-bit DSN.
                        If IntPtr.Size = 4 Then
                            connODBC = CreateObject("ADODB.Connection")
                            connODBC.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            connODBC = CreateObject("ADODB.Connection")
                            connODBC.Open("DSN=TallyODBC64_9000;")
                        End If

                    Catch ex As Exception

                        ' Screen updating is turned back on before the message so the prompt is
                        ' visible. The form then closes without building any report.
                        HttpReplace()

                        EndProgressBar()

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End Try


                    Dim blnFetched As Integer = 1

                    Try
                        RstADODB = CreateObject("ADODB.Recordset")
                        ' The values 3, 1 and 3 are the ADODB constants for a client-side cursor,
                        ' a keyset cursor and optimistic locking.
                        RstADODB.CursorLocation = 3 'adUseClient
                        RstADODB.Open("Select " & strFields & " from  " & strTable & " ", connODBC, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try

                        RstADODB.Close()
                        connODBC.Close()


                    Catch ex As Exception

                        HttpReplace()

                        EndProgressBar()

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End Try


                Catch ex As Exception
                End Try

#Region "Monthly Summaries"
                'Monthly Summaries - All Ledgers "Summary by Ledgers"
                ListOfLedgers()

                If Chk_MonthlySummaryAllLedgers.Checked Then
                    Ary_MonthlyLedName.Clear()

                    processThread.Show("Loading Monthly Summary - All Ledgers reports...Please Wait")

                    MonthlySummaryAllLedgersList()

                    'Select All Ledgers
                    SelectAll(Chlb_EM_Ledgers)

                    'Load Summary all Ledgers 
                    MonthlySummary_AllLedgers()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                    ' This must be read straight after the report is built, while its sheet is
                    ' still the active one. A later step that activates another sheet would record
                    ' the wrong name.
                    MonthlyColumnarAllLedgerShtName = .ActiveSheet.Name
                End If


                'Monthly Columnar - All Ledgers (NETT Trans)


                If Chk_MonthlyColNettTrans.Checked Then
                    processThread.Show("Loading Monthly Columnar Nett Trans for All Ledgers...Please Wait")

                    'call to monthly column nett trans for all ledgers
                    MonthlyColumnar_NettTransAll()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                    Try
                        .DisplayAlerts = False
                        ' The working sheet named here is deleted once the columnar report is
                        ' done. The Nett and % blocks both delete the same name, so when both run,
                        ' the second delete raises and is ignored.
                        .Sheets(ShtName2Delete_All).Delete()
                    Catch ex As Exception

                    End Try

                End If


                'Monthly Columnar - All Ledgers (% Trans)

                If Chk_MonthlyColPercAllLedgers.Checked Then
                    processThread.Show("Loading Monthly Columnar %age for All Ledgers...Please Wait")

                    'call to monthly column perc for all ledgers
                    MonthlyColumnar_PercentageAll()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()
                    EndProgressBar()


                    Try
                        .DisplayAlerts = False
                        .Sheets(ShtName2Delete_All).Delete()
                    Catch ex As Exception

                    End Try

                End If

                'Monthly Summaries - Expense Ledgers "Summary by Ledgers"

                If Chk_MonthlySummaryExpLedgers.Checked Then
                    Ary_MonthlyLedNameExp.Clear()

                    processThread.Show("Loading Monthly Summary - Expense Ledgers reports...Please Wait")

                    MonthlySummaryExpenseLedgersList()

                    'Select All Ledgers
                    SelectAll(Chlb_EM_Ledgers)

                    'Load Summary Expense Ledgers 
                    MonthlySummary_ExpenseLedgers()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                    ' Read straight after the report is built, for the same reason as the
                    ' all-ledgers name.
                    MonthlyColumnarExpLedgerShtName = .ActiveSheet.Name

                End If

                'Monthly Columnar - Expense Ledgers (NETT Trans)

                If Chk_MonthlyNettTransExpenses.Checked Then
                    processThread.Show("Loading Monthly Columnar Nett Trans for Expenses Ledgers...Please Wait")

                    'call to monthly column nett trans for expenses ledgers
                    MonthlyColumnar_NettTransExp()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                    Try
                        .DisplayAlerts = False
                        .Sheets(ShtName2Delete_Exp).Delete()
                    Catch ex As Exception

                    End Try

                End If

                'Monthly Columnar - Expense Ledgers (% Trans)

                If Chk_MonthlyColExpLedgers.Checked Then
                    processThread.Show("Loading Monthly Columnar %age for Expense Ledgers...Please Wait")

                    'call to monthly column perc for expense ledgers
                    MonthlyColumnar_PercentageExp()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                    Try
                        .DisplayAlerts = False
                        .Sheets(ShtName2Delete_Exp).Delete()
                    Catch ex As Exception

                    End Try

                End If

#End Region

#Region "Inventory Movement"

                'Inventory Movement - Closing Balance - qty (Inventory Transaction Monthly Columnar)

                If Chk_InvTranCol_CBQty.Checked Or Chk_InvTranCol_CBValue.Checked Then
                    ' This pause lets the previous output finish before the stock items are
                    ' extracted.
                    Thread.Sleep(2000) 'Waiting for the file to be fully generated

                    Ary_SelectedWorkSheetNames.Clear()

                    Load_StockItems()

                    SelectAll(Chlb_EM_StockItem)

                    Try
                        ' The item name goes into a field instead of an argument, so it must be
                        ' set before each extraction call. An extraction error for one item is
                        ' reported and the loop goes on with the remaining items.
                        For cnt As Integer = 0 To Chlb_EM_StockItem.CheckedItems.Count - 1
                            Selected_Item = Chlb_EM_StockItem.CheckedItems.Item(cnt).ToString

                            processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")

                            'Extracting the transaction details (which state was not extracted earlier) for Chkd Stock Items
                            Try
                                Inv_Extract_Monthly_Reports()
                            Catch ex As Exception
                                EndProgressBar()
                                MessageBox.Show("Could not extract """ & Selected_Item & """ Transactions.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Continue For
                            End Try

                            EndProgressBar()

                        Next
                    Catch ex As Exception
                    End Try

                    'Combining the chkd stock items transaction details together
                    CombineAllSheetIntoOne_EM()

                    'Column, AutoFit Width for All Col in the Worksheet
                    Try
                        .ActiveSheet.Cells.Select
                        .ActiveSheet.Cells.EntireColumn.AutoFit

                        .ActiveSheet.Range("A1").Select
                    Catch ex As Exception
                    End Try

                    ' The combined inventory sheet is the only name this method adds to the
                    ' arrangement list, so it is the sheet the arrangement step places first.
                    InvTrans_ShtName = .ActiveSheet.Name

                    ShtArrangement.Add(.ActiveSheet.Name)

                End If

                'Inventory Movement - Closing Balance - qty (Inventory Transaction Monthly Columnar)

                If Chk_InvTranCol_CBQty.Checked Then
                    Ary_SelectedWorkSheetNames.Clear()

                    processThread.Show("Loading Inventory Trans Monthly Columnar CB Qty...Please Wait")

                    'Call to InventoryTrans_ColumnarCBQty for closing balance - qty
                    InventoryTrans_ColumnarCBQty()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                End If

                'Inventory Movement - Closing Balance - Value

                If Chk_InvTranCol_CBValue.Checked Then

                    Ary_SelectedWorkSheetNames.Clear()

                    processThread.Show("Loading Inventory Trans Monthly Columnar CB Value...Please Wait")


                    ' The CB Value report reloads and reselects the stock items itself, while the
                    ' CB Qty report relies on the list loaded above.
                    Load_StockItems()

                    SelectAll(Chlb_EM_StockItem)

                    'Call to InventoryTrans_ColumnarCBValue for closing balance - values
                    InventoryTrans_ColumnarCBValue()

                    'Delete Parent and Primary Group Col
                    Delete_ParentAndPrimaryGroup()

                    'Remove Dr & Cr Total for Which No Monthly Transactions Has Taken Place
                    RemoveNotApplicable()

                    EndProgressBar()

                End If


#End Region

                'Delete Inv_Trans_CB_All Sheets (if QtyCB is checked.)
                Try
                    .DisplayAlerts = False
                    ' This deletes a working sheet left by the inventory reports if one exists.
                    ' When the name is unset or the sheet is already gone, the error is ignored.
                    .Sheets(Deleted_ShtName1).Delete()
                Catch ex As Exception
                End Try

                'Arrange the Sheet as below

                Try
                    lb_ArrangeSheets.Items.Clear()

                    For i As Integer = 0 To ShtArrangement.Count - 1
                        lb_ArrangeSheets.Items.Add(ShtArrangement.Item(i).ToString)
                    Next

                Catch ex As Exception

                End Try

                Try

                    ' Each pass moves entry cnt+1 of the list in front of sheet position cnt+1,
                    ' and entry 0 is moved to the front after the loop. For example, list A, B, C
                    ' gives B first, then C second, then A before B, so the workbook starts A, B,
                    ' C. A failed move is skipped and the loop goes on.
                    For cnt As Integer = 0 To lb_ArrangeSheets.Items.Count - 2

                        Try

                            .Sheets(lb_ArrangeSheets.Items.Item(cnt + 1)).Activate
                            .Sheets(lb_ArrangeSheets.Items.Item(cnt + 1)).Move(Before:=.Sheets(cnt + 1))

                        Catch ex As Exception
                        End Try
                    Next

                    .ActiveWorkbook.Save()

                    ' An empty list makes this line raise, and the error is swallowed, so no sheet
                    ' is moved.
                    .Sheets(lb_ArrangeSheets.Items.Item(0).ToString).Activate
                    .Sheets(lb_ArrangeSheets.Items.Item(0).ToString).Move(Before:=.Sheets(1))

                Catch ex As Exception

                End Try

                'Delete Sheet Default Named "Sheet1"

                Try
                    .DisplayAlerts = False
                    ' Excel will not delete the last sheet in a workbook. If nothing else was
                    ' created, "Sheet1" stays, and the active-sheet checks below then suppress the
                    ' index sheet and the success message.
                    .Sheets("Sheet1").Delete()

                Catch ex As Exception

                End Try


                'Also if the CheckBox IndexSheet=TRUE then Create Index Sheet for all above sheets.

                Try


                    ' The index sheet is built only when at least one report was requested and a
                    ' report sheet, not "Sheet1", is active.
                    If Chk_IndexSheet.Checked = True Then

                        'Index Sheet should be created only when any one of the below will be Checked, else the Index Sheet will Create and will NOT Delete and will lead to Error.

                        If Chk_MonthlySummaryAllLedgers.Checked = True Or _
               Chk_MonthlySummaryExpLedgers.Checked = True Or _
               Chk_MonthlyColPercAllLedgers.Checked = True Or _
               Chk_MonthlyColExpLedgers.Checked = True Or _
               Chk_MonthlyColNettTrans.Checked = True Or _
               Chk_MonthlyNettTransExpenses.Checked = True Or _
               Chk_InvTranCol_CBQty.Checked = True Or _
               Chk_InvTranCol_CBValue.Checked = True Then

                            Dim Check_NAImport As String = Nothing

                            Check_NAImport = .ActiveSheet.Name

                            'If Sheet==>Sheet1 still exists then DO NOT CREATE INDEXSHEET.
                            If Check_NAImport = "Sheet1" Then

                            Else
                                IndexSheet()
                            End If

                        End If

                    End If

                Catch ex As Exception

                End Try

                .ScreenUpdating = True

                EndProgressBar()

                Try
                    ' The success message uses the same test as the index sheet, so it appears
                    ' only when a report sheet ended up active.
                    If Chk_MonthlySummaryAllLedgers.Checked = True Or _
               Chk_MonthlySummaryExpLedgers.Checked = True Or _
               Chk_MonthlyColPercAllLedgers.Checked = True Or _
               Chk_MonthlyColExpLedgers.Checked = True Or _
               Chk_MonthlyColNettTrans.Checked = True Or _
               Chk_MonthlyNettTransExpenses.Checked = True Or _
               Chk_InvTranCol_CBQty.Checked = True Or _
               Chk_InvTranCol_CBValue.Checked = True Then

                        Dim Check_NAImport As String = Nothing

                        Check_NAImport = .ActiveSheet.Name

                        'If Sheet==>Sheet1 still exists then DO NOT CREATE INDEXSHEET.
                        If Check_NAImport = "Sheet1" Then
                        Else

                            MessageBox.Show("Successfully Imported the Monthly Summaries Records.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            .DisplayAlerts = True
                            .ScreenUpdating = True

                        End If
                    End If
                Catch ex As Exception
                End Try


            End With

        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            MessageBox.Show("Could not complete the Monthly Summaries reports.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


        ' The form closes on every path that reaches here, including after a caught error. Excel
        ' alerts and screen updating are restored after it closes.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


    'Executes TALLY GATEWAY VISIBILITY
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            Grp_CustomPeriod.Visible = False
        End If

    End Sub

    'Executes CUSTOM PERIOD VISIBILITY
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        ' The financial-year start is fetched before the custom period group is shown.
        If Rb_Custom.Checked = True Then
            GettingActiveFinYearStart()
            Grp_CustomPeriod.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' This handles Click rather than CheckedChanged, so setting the boxes from code here does not
    ''' fire it again. It also sets the sparkline and inventory boxes, which the OK handler never
    ''' reads.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click

        If Chk_SelectAll.Checked = True Then

            Chk_MonthlySummaryAllLedgers.Checked = True
            Chk_MonthlySummaryExpLedgers.Checked = True
            Chk_MonthlyColPercAllLedgers.Checked = True
            Chk_MonthlyColExpLedgers.Checked = True
            Chk_MonthlyColNettTrans.Checked = True
            Chk_MonthlyNettTransExpenses.Checked = True
            Chk_InvTranCol_CBQty.Checked = True
            Chk_InvTranCol_CBValue.Checked = True
            Chk_PercAllSparkline.Checked = True
            Chk_PercExpSparkline.Checked = True
            Chk_NettAllSparkline.Checked = True
            Chk_NettExpSparkline.Checked = True
            Chk_Inv_CBQty.Checked = True
            Chk_Inv_CBValue.Checked = True
            Chk_SL_Line.Checked = True
            Chk_SL_Column.Checked = True
            Chk_SL_WinLoss.Checked = True

        Else

            Chk_MonthlySummaryAllLedgers.Checked = False
            Chk_MonthlySummaryExpLedgers.Checked = False
            Chk_MonthlyColPercAllLedgers.Checked = False
            Chk_MonthlyColExpLedgers.Checked = False
            Chk_MonthlyColNettTrans.Checked = False
            Chk_MonthlyNettTransExpenses.Checked = False
            Chk_InvTranCol_CBQty.Checked = False
            Chk_InvTranCol_CBValue.Checked = False
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False
            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
            Chk_SL_Line.Checked = False
            Chk_SL_Column.Checked = False
            Chk_SL_WinLoss.Checked = False

        End If
    End Sub

    Private Sub Frm_MonthlySummaries_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception
        End Try
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try


            ' The help file and topic depend on the Pro selection state. Any failure to open help
            ' is ignored.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "LedgerScrutiny.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Audit_Summaries.html")
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
