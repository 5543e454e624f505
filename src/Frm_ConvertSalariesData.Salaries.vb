' Validates the salary conversion options chosen on the form, converts the chosen worksheet data
' into the dgv_SalesData grid, and records the run. btn_FillData_Click is the entry point: it can
' apply round-off first and then calls Salaries. Salaries checks inputs in a fixed order and stops
' at the first problem. It then calls ConvertTextFieldToNumeric to pick the sheet, sizes
' ProgressBar1 from used-row counts, and hands off to a multi-sheet or single-sheet conversion
' routine. The results tabs are removed at the start and added back only when the grid ends up
' with rows.
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports System.Math

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    'Handles Salaries Ledger Columns Creation and Data Updation.
    Protected Sub Salaries()
        ' Clears marks left by an earlier attempt, so only the field that fails this run is
        ' flagged.
        ErrorProvider1.Clear()
        Try
            btn_AdditionalDetails.Visible = False
        Catch ex As Exception
        End Try
        Try
            ' A browsed file path is required only when importing a bank statement; other modes
            ' skip this check.
            If rb_ImportBankStatement.Checked = True Then
                If txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the file to convert the data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If RB_Date_ColumnName.Checked = True Then
                ' The placeholder text "----Select the column----" counts as no selection, here
                ' and in every combo box check below.
                If cb_SelectDate.SelectedItem = Nothing Or cb_SelectDate.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf RB_Date.Checked = True Then

            End If

            If chkl_SelectEarnings.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select the column for earning entries.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                For i As Integer = 0 To chkl_SelectEarnings.CheckedItems.Count - 1
                    ' This test ignores case: a checked column whose text contains "total" must be
                    ' the only one checked. For example, "Basic" plus "Total Earnings" (two items)
                    ' stops here, while "Total Earnings" alone passes.
                    If LCase(chkl_SelectEarnings.CheckedItems.Item(i).ToString).Contains(LCase("Total")) Then
                        If chkl_SelectEarnings.CheckedItems.Count > 1 Then
                            MessageBox.Show("The total earnings has been seleted.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Next
            End If
            If chkl_SelectDeductions.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select the column for deduction entries.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                For i As Integer = 0 To chkl_SelectDeductions.CheckedItems.Count - 1
                    ' Deductions follow the same rule: a total column cannot be combined with
                    ' individual deduction columns.
                    If LCase(chkl_SelectDeductions.CheckedItems.Item(i).ToString).Contains(LCase("Total")) Then
                        If chkl_SelectDeductions.CheckedItems.Count > 1 Then
                            MessageBox.Show("The total deductions has been seleted.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            If cb_SalaryPayable.SelectedItem = Nothing Or cb_SalaryPayable.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the Salary Payable column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Cost-centre selections are checked only while tab_selCC is shown. Column mode needs
            ' at least one grid row, and header mode needs at least one checked header.
            If TabControl1.TabPages.Contains(tab_selCC) Then
                If rb_ColumnAsCC.Checked = True Then
                    If dgv_CostCategoryCentres.Rows.Count = 0 Then
                        MessageBox.Show("Please select cost categories and their correspoding cost centres.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                ElseIf rb_HeaderAsCC.Checked = True Then
                    If chkl_CostCentresHeaders.CheckedItems.Count = 0 Then
                        MessageBox.Show("Please select cost centres.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If

            If chk_BillWiseDetails.Checked = True Then
                ' A message appears only when all five bill-wise columns are unset. If some are
                ' set, the first unset one, in the order bill type, ref name, debit, credit,
                ' credit period, gets an ErrorProvider mark instead.
                If (cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----") And (cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----") And (cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----") And (cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----") And (cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----") Then
                    MessageBox.Show("Please provide additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_BillType, "Select the Bill Type column name.")
                        Exit Sub
                    ElseIf cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_RefName, "Select the Bill Ref Name column name.")
                        Exit Sub
                    ElseIf cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_BWDebit, "Select the Bill Wise Debit column name.")
                        Exit Sub
                    ElseIf cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_BWCredit, "Select the Bill Wise Credit column name.")
                        Exit Sub
                    ElseIf cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_CreditPeriod, "Select the Credit Period column name.")
                        Exit Sub
                    End If

                End If
            End If
            Try
                ' Results tabs are hidden during conversion, and errors from removing them are
                ' ignored. They are added back only at the end of a run that produced rows, so an
                ' empty result or an exception leaves them removed.
                TabControl1.TabPages.Remove(TabPage2)
                TabControl1.TabPages.Remove(tab_Statistics)
            Catch ex As Exception

            End Try

            Dim ActiveSheetName As String = Nothing

            ' A failure here is shown and the conversion stops.
            Try
                ActiveSheetName = ConvertTextFieldToNumeric()
                ' This selects the sheet named by the returned string, before rows are counted
                ' below from the active sheet.
                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' This assumes the grid has at least ten columns. Any exception in this method reaches
            ' the outer Catch, which shows it and ends the conversion.
            dgv_SalesData.Columns(8).Visible = True
            dgv_SalesData.Columns(9).Visible = True
            Dim sheetRows As Integer = 0
            If RB_Multiple.Checked = True Then
                ProgressBar1.Visible = True
                ' Each selected sheet is activated to read its used-row count, and pmax sums the
                ' counts. For example, sheets of 100 and 50 rows give pmax 150 and a maximum of
                ' 225. The last sheet in the list stays active.
                For i As Integer = 0 To ListOfSelectedItems.Count - 1
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ListOfSelectedItems.Item(i).ToString).Activate()
                    If i = 0 Then
                        sheetRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        pmax = sheetRows
                    Else
                        sheetRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        pmax = pmax + sheetRows
                    End If
                Next
                ProgressBar1.Maximum = pmax + 75
                ProgressBar1.Value = ProgressBar1.Minimum

                ' The multi-sheet case converts here, while the single-sheet branch below picks a
                ' routine by rb_LedgerNames.
                CheckForMultipleBankStatements()
            Else
                ProgressBar1.Visible = True
                ' For a single sheet, the maximum is its used rows plus 13, so 200 rows give 213.
                pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ProgressBar1.Maximum = pmax + 13
                ProgressBar1.Value = ProgressBar1.Minimum

                ' Ledger-name mode and total mode fill the grid through different routines.
                If rb_LedgerNames.Checked = True Then
                    ConvertExcelToDataTable_Salaries_Ledgers()
                Else
                    ConvertExcelToDataTable_Salaries_Total()
                End If

                dgv_SalesData.Dock = DockStyle.Fill
            End If

            Try
                ' Deletes the sheet named by copySheetName and then reselects the one named by
                ' ActivesheetSheetName. Failures in either step are ignored, so the run continues.
                Globals.ThisAddIn.Application.Worksheets(copySheetName).Delete
            Catch ex As Exception
            Finally
            End Try
            Try
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception
            Finally
            End Try

            ' Statistics are gathered before the empty check, so they run even when no rows were
            ' produced.
            GetStatistics()

            ' With no rows the run ends here: the progress bar is hidden, no log entry is written,
            ' the tabs are not added back and the buttons stay unchanged.
            If dgv_SalesData.Rows.Count = 0 Then
                ProgressBar1.Visible = False
                MessageBox.Show("No data available. Please select correct options to convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            GFName = "Salaries"

            ' The activity log fields take the company name, an empty second field, the workbook
            ' name and path, and the sheet name returned by ConvertTextFieldToNumeric. All of them
            ' are assigned before TCAAT_AddTo_Table(1) is called.
            ALgReFirstFld = txt_CompanyName.Text
            ALgReSecFld = ""
            ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActLogWorkSheetName = ActiveSheetName
            ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            TCAAT_AddTo_Table(1)

            TabControl1.TabPages.Add(TabPage2)
            TabControl1.TabPages.Add(tab_Statistics)

            ProgressBar1.Visible = False
            TabControl1.SelectedTab = TabPage2
            ' After a successful run, the fill button is hidden and the row deletion and form view
            ' buttons are shown.
            btn_DeleteUnwantedRows.Visible = True
            btn_FormView.Visible = True
            btn_FillData.Visible = False

        Catch ex As Exception
            ' A failure after validation ends up here: the progress bar is hidden and the message
            ' shown, and the results tabs stay removed.
            ProgressBar1.Visible = False
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Applies optional round-off using the value in Txt_RoundOff, then runs the salary conversion
    ''' and returns focus to the form.
    ''' </summary>
    Private Sub btn_FillData_Click(sender As Object, e As EventArgs) Handles btn_FillData.Click
        Try
            ' A round-off value that is empty or not a number exits this handler, so Salaries is
            ' not called. RoundingOff catches its own errors; any other exception here is
            ' reported, and Salaries is not called.
            If Chk_RoundOff.Checked = True Then
                If Not IsNumeric(Txt_RoundOff.Text) Then
                    MessageBox.Show("Please enter round-off decimal value.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' The text is trimmed before it is stored in RoundOff_Decimal, which is set
                    ' ahead of the RoundingOff call.
                    RoundOff_Decimal = Trim(Txt_RoundOff.Text)
                    RoundingOff()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' This call sits outside the Try, so it runs after a successful round-off or when
        ' round-off is unchecked. Salaries reports its own errors through its outer Catch.
        Me.Salaries()
        Me.Focus()
    End Sub
End Class
