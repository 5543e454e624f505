' Validates the user's column-mapping choices on the form, converts the chosen worksheet data into
' the dgv_SalesData grid, records the run in a log table, and then shows the result tabs. The
' click handler runs its steps in a fixed order: it applies the optional round-off, checks each
' required mapping, removes the result tabs, calls ConvertTextFieldToNumeric, runs a conversion
' routine with a progress bar, removes the temporary sheet, gathers statistics and writes the log.
' It uses values kept on the partial class, such as RoundOff_Decimal, pmax, ListOfSelectedItems,
' copySheetName and ActivesheetSheetName, along with the log fields.
' MakeColumnsVisibleBasedOnCountOfValues hides grid columns that have no non-empty cells, but
' keeps the cost-centre and bill-wise columns shown when those options are checked.
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports System.IO
Imports System.Security.Cryptography


Partial Public Class Frm_ServicesConvertData
    ''' <summary>
    ''' Any failed check exits at once with a message box or an ErrorProvider mark, so no conversion
    ''' runs on an incomplete mapping. After the round-off step, any exception is shown to the user
    ''' and the progress bar is hidden.
    ''' </summary>
    Private Sub btn_FillData_Click(sender As Object, e As EventArgs) Handles btn_FillData.Click
        ' The round-off step has its own Try that swallows errors, so a failure inside RoundingOff
        ' does not stop the rest of the conversion.
        Try
            If Chk_RoundOff.Checked = True Then
                ' A value such as "2" passes, while an empty box or text such as "two" stops the
                ' click before any other validation runs.
                If Not IsNumeric(Txt_RoundOff.Text) Then
                    MessageBox.Show("Please enter round-off decimal value.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' The trimmed value is stored before RoundingOff is called on the next line.
                    RoundOff_Decimal = Trim(Txt_RoundOff.Text)
                    RoundingOff()
                End If
            End If
        Catch ex As Exception

        End Try
        ' Clears marks left from an earlier click, so only the check that fails this time is
        ' flagged.
        ErrorProvider1.Clear()
        Try
            If rb_ImportBankStatement.Checked = True Then
                ' Only bank-statement mode needs a browsed file path. Other modes skip this check.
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
                ' The placeholder text "----Select the column----" counts as no selection, the
                ' same as having no item selected.
                If cb_SelectJVDate.SelectedItem = Nothing Or cb_SelectJVDate.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf RB_Date.Checked = True Then

            End If
            If RB_VoucherType.Checked = True Then
                If Cbo_Conect2TallyVchType.Text = Nothing Or Cbo_Conect2TallyVchType.Text = "" Then
                    MessageBox.Show("Please enter the voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf RB_VoucherType_Column.Checked = True Then
                If cb_vchType.SelectedItem = Nothing Or cb_vchType.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' Runs only when the voucher type is entered directly.
            If RB_VoucherType.Checked = True AndAlso Cbo_Conect2TallyVchType.Text = Nothing Then
                MessageBox.Show("Please select the voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' In single-debit mode both the party and the amount columns are required, and the
            ' party column is checked first.
            If rb_SingleDebit.Checked = True Then
                If cb_DrPartyName.SelectedItem = Nothing Or cb_DrPartyName.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Debit party name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf cb_DrAmt.SelectedItem = Nothing Or cb_DrAmt.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Debit Amount column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                ' In multi-debit mode the two blocks with empty first branches raise a message
                ' only when exactly one of the party and amount columns is chosen. With the party
                ' set and the amount unset, the first block reports the amount. With the amount
                ' set and the party unset, the second block reports the party. With both set, or
                ' neither, the code goes on to the checklist test.
                If cb_DrPartyName.SelectedItem = Nothing Or cb_DrPartyName.SelectedItem = "----Select the column----" Then
                ElseIf cb_DrAmt.SelectedItem = Nothing Or cb_DrAmt.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Debit Amount column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If cb_DrAmt.SelectedItem = Nothing Or cb_DrAmt.SelectedItem = "----Select the column----" Then
                ElseIf cb_DrPartyName.SelectedItem = Nothing Or cb_DrPartyName.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Debit party name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Whatever the two combos hold, multi-debit mode still needs at least one checked
                ' item in chkl_AdditionalDetails.
                If chkl_AdditionalDetails.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select the Debit Amount columns.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If rb_SingleCredit.Checked = True Then
                If cb_CrPartyName.SelectedItem = Nothing Or cb_CrPartyName.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Credit party name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf cb_CrAmt.SelectedItem = Nothing Or cb_CrAmt.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Credit Amount column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                ' The credit side uses the same exactly-one-chosen pattern as the debit side, and
                ' then needs at least one checked item in chkl_DrOrCr.
                If cb_CrPartyName.SelectedItem = Nothing Or cb_CrPartyName.SelectedItem = "----Select the column----" Then
                ElseIf cb_CrAmt.SelectedItem = Nothing Or cb_CrAmt.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Credit Amount column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If cb_CrAmt.SelectedItem = Nothing Or cb_CrAmt.SelectedItem = "----Select the column----" Then
                ElseIf cb_CrPartyName.SelectedItem = Nothing Or cb_CrPartyName.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Credit party name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If chkl_DrOrCr.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select the Credit Amount columns.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' The cost-centre columns are checked in the order shown. The first missing one gets
            ' an ErrorProvider mark instead of a message box, so only one field is flagged per
            ' click.
            If chk_SelectCostCentres.Checked = True Then
                If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Category, "Select the Cost Category column name.")
                    Exit Sub
                ElseIf cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CostCentre, "Select the Cost Centre column name.")
                    Exit Sub
                ElseIf cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CCDebit, "Select the Cost Centre Debit column name.")
                    Exit Sub
                ElseIf cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CCCredit, "Select the Cost Centre Credit column name.")
                    Exit Sub
                ElseIf Cbo_CC_LedgerName.SelectedItem = Nothing Or Cbo_CC_LedgerName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(Cbo_CC_LedgerName, "Select the CC Ledger.")
                    Exit Sub
                End If
            End If

            ' Bill-wise columns follow the same first-missing-is-flagged rule.
            If chk_BillWiseDetails.Checked = True Then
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

            ' Inventory columns follow the same rule, ending with the ledger column for the item.
            If chk_InventoriesDetails.Checked = True Then
                If cb_ItemName.SelectedItem = Nothing Or cb_ItemName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_ItemName, "Select the Item Name column name.")
                    Exit Sub
                ElseIf cb_Qty.SelectedItem = Nothing Or cb_Qty.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Qty, "Select the Quantity column name.")
                    Exit Sub
                ElseIf cb_UOM.SelectedItem = Nothing Or cb_UOM.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_UOM, "Select the UOM column name.")
                    Exit Sub
                ElseIf cb_Rate.SelectedItem = Nothing Or cb_Rate.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Rate, "Select the Rate column name.")
                    Exit Sub
                ElseIf cb_LedgerItem.SelectedItem = Nothing Or cb_LedgerItem.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_LedgerItem, "Select the Ledger for the item column name.")
                    Exit Sub
                End If
            End If

            Try
                ' The result tabs stay hidden during conversion and are added back only on
                ' success. Errors from removing them are ignored.
                TabControl1.TabPages.Remove(TabPage2)
                TabControl1.TabPages.Remove(tab_Statistics)
            Catch ex As Exception

            End Try

            ' The sheet name is kept for the activity log written at the end.
            Dim sheet_tab_name As String = Nothing
            Try
                ' If this fails, the user is told and the conversion stops.
                sheet_tab_name = ConvertTextFieldToNumeric()
                ' The worksheet named by the helper's result is selected. If either call throws,
                ' its message is shown and the conversion stops.
                Globals.ThisAddIn.Application.Worksheets(sheet_tab_name).Select()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            Dim count As Integer = 0
            ' In multiple-sheet mode the used-range row counts of every selected sheet are added
            ' up. For example, sheets with 100 and 40 used rows give pmax 140 and a progress
            ' maximum of 190. Each sheet is activated in turn to read its count.
            If RB_Multiple.Checked = True Then
                ProgressBar1.Visible = True
                For i As Integer = 0 To ListOfSelectedItems.Count - 1
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ListOfSelectedItems(i).ToString).Activate()
                    ' The first sheet sets pmax instead of adding to it, so a total from an
                    ' earlier click is not carried over.
                    If i = 0 Then
                        count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        pmax = count
                    Else
                        count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        pmax = pmax + count
                    End If
                Next
                ProgressBar1.Maximum = pmax + 50 '+50 for grid fill
                ProgressBar1.Value = ProgressBar1.Minimum
                CheckForMultipleBankStatements()
            Else
                ProgressBar1.Visible = True
                ' In single-sheet mode only the active sheet counts. For example, 250 used rows
                ' give a progress maximum of 263.
                pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ProgressBar1.Maximum = pmax + 13 '+13 for grid fill
                ProgressBar1.Value = ProgressBar1.Minimum
                ' The cost-centre option chooses between the two conversion routines.
                If chk_SelectCostCentres.Checked = True Then
                    ConvertExcelToDataTable()
                Else
                    ConvertExcelToDataTable_WithoutCC()
                End If
            End If
            Try
                ' Errors from deleting the temporary sheet are ignored, so a missing sheet does
                ' not stop the finishing steps.
                Globals.ThisAddIn.Application.Worksheets(copySheetName).Delete()
            Catch ex As Exception

            End Try
            Try
                ' Selects the sheet stored in ActivesheetSheetName, ignoring any error.
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception

            End Try
            ' Statistics are gathered before the empty-grid test, so they are refreshed even when
            ' nothing was converted.
            GetStatistics() 'get statistics and update the datagrid statistics

            ' On an empty grid the result tabs stay removed, the Fill Data button stays visible
            ' and no log entry is written.
            If dgv_SalesData.Rows.Count = 0 Then
                ProgressBar1.Visible = False
                MessageBox.Show("No data available. Please select correct options to convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            GFName = "Services / JV(s)" 'this name of the function, with add to log table
            ALgReFirstFld = txt_CompanyName.Text
            ALgReSecFld = ""
            ' The workbook name and full path come from whichever workbook is active at this
            ' point, after the sheet reselection above.
            ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActLogWorkSheetName = sheet_tab_name
            ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            TCAAT_AddTo_Table(1)  'add to log table

            ' The result tabs are added back in the same order they were removed. The Fill Data
            ' button is then hidden, and the follow-up buttons are shown.
            TabControl1.TabPages.Add(TabPage2)
            TabControl1.TabPages.Add(tab_Statistics)
            ProgressBar1.Visible = False
            TabControl1.SelectedTab = TabPage2
            btn_DeleteUnwantedRows.Visible = True
            btn_FormView.Visible = True
            btn_FillData.Visible = False
            Me.Focus()
        Catch ex As Exception
            ProgressBar1.Visible = False
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' For each grid column, counts the rows whose cell value, converted with Convert.ToString, is
    ''' not an empty string. A null value converts to "", so it counts as empty. A count above zero
    ''' makes the column visible.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            For i As Integer = 0 To dgv_SalesData.Columns.Count - 1
                Dim count As Integer = 0
                ' The column index is copied into a local variable, and the lambda below reads it
                ' to pick the cell.
                Dim columnName = i
                Try
                    ' If counting throws, count stays 0 and the column is treated as empty and
                    ' hidden.
                    count = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Count(Function(r) Convert.ToString(r.Cells(columnName).Value) <> "")
                Catch ex As Exception

                End Try
                If count > 0 Then
                    dgv_SalesData.Columns(i).Visible = True
                Else
                    dgv_SalesData.Columns(i).Visible = False
                    ' With cost centres checked, the CostCentre, CCDebit and CCCredit columns are
                    ' kept visible even when they are empty.
                    If chk_SelectCostCentres.Checked = True Then
                        If dgv_SalesData.Columns(i).Name = "CostCentre" Or dgv_SalesData.Columns(i).Name = "CostCentre" Or dgv_SalesData.Columns(i).Name = "CCDebit" Or dgv_SalesData.Columns(i).Name = "CCCredit" Then
                            dgv_SalesData.Columns(i).Visible = True
                        End If
                    End If
                    ' With bill-wise details checked, the BillType, BillRefName, BWDebit, BWCredit
                    ' and BillCreditPeriod columns are kept visible even when they are empty.
                    If chk_BillWiseDetails.Checked = True Then
                        If dgv_SalesData.Columns(i).Name = "BillType" Or dgv_SalesData.Columns(i).Name = "BillRefName" Or dgv_SalesData.Columns(i).Name = "BWDebit" Or dgv_SalesData.Columns(i).Name = "BWCredit" Or dgv_SalesData.Columns(i).Name = "BillCreditPeriod" Then
                            dgv_SalesData.Columns(i).Visible = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
