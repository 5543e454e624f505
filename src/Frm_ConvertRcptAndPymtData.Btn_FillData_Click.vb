' Runs when the Fill Data button is clicked: it turns a bank or cash statement in the active Excel
' workbook into receipt and payment rows in dgv_SalesData. It optionally rounds amounts first,
' then checks the form's choices in a fixed order, and the first failed check ends the click.
' After that it gets the sheet name from ConvertTextFieldToNumeric, sizes the progress bar and
' hands off to one conversion routine, or to CheckForMultipleBankStatements when several sheets
' are chosen. Finally it deletes rows with no party or amounts, computes statistics, writes an
' activity-log entry through shared fields and reveals the result tabs.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks the choices one at a time and stops at the first one that fails, so the user sees a
    ''' single message or error marker per click. Only when every check passes does it convert the
    ''' data, prune empty rows, log the run and show the result tabs. An exception in the main block
    ''' ends the run with a message.
    ''' </summary>
    Private Sub Btn_FillData_Click(sender As System.Object, e As System.EventArgs) Handles btn_FillData.Click
        Try
            ' Round-off runs before any validation and needs a number of decimals. RoundingOff
            ' throws only when no amount column is chosen yet, which the checks below report.
            If Chk_RoundOff.Checked = True Then
                ' Any text that IsNumeric rejects, including an empty box, ends the click before
                ' any checks run.
                If Not IsNumeric(Txt_RoundOff.Text) Then
                    MessageBox.Show("Please enter round-off decimal value.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' RoundOff_Decimal is not declared here, so it carries the trimmed text to
                ' RoundingOff. Any exception from that call is swallowed by the empty Catch and
                ' the click carries on.
                RoundOff_Decimal = Trim(Txt_RoundOff.Text)
                'calling round off
                Call RoundingOff()
            End If
        Catch ex As Exception
        End Try
        ' Markers set by ErrorProvider1.SetError during the last click are cleared first, so only
        ' the field that fails this time is marked.
        ErrorProvider1.Clear()
        Try
            ' When cb_InstNo has no selection, SelectedItem.ToString throws. The empty Catch then
            ' skips this whole check and validation goes on.
            Dim s As String = cb_InstNo.SelectedItem.ToString
            ' Any one of these punctuation characters in the selected name rejects it. As the
            ' message says, underscore is the only special character allowed.
            If s.Contains("'") = True Or s.Contains("-") = True Or s.Contains(".") = True Or s.Contains(",") = True Or s.Contains("@") = True Or s.Contains("!") = True Or s.Contains("#") = True Or s.Contains("$") = True Or s.Contains("%") = True Or s.Contains("^") = True Or s.Contains("&") = True Or s.Contains("*") = True Or s.Contains("`") = True Or s.Contains("@") = True Or s.Contains("!") = True Or s.Contains("#") = True Or s.Contains("$") = True Or s.Contains("%") = True Or s.Contains("^") = True Or s.Contains("&") = True Or s.Contains("*") = True Or s.Contains("`") = True Or s.Contains("/") = True Or s.Contains("\") = True Then
                MessageBox.Show("Special character detected in one/ more column names. Please rename to continue. Allowed special characters is limited to underscore only", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            If rb_ImportBankStatement.Checked = True Then
                ' The path is only required when the import option is chosen.
                If txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the file to convert the data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' At least one voucher type must be ticked. Later steps rely on this, so one of the
            ' three conversion routines always runs in the single-sheet path.
            If chk_Payments.Checked = False And chk_Receipts.Checked = False Then
                MessageBox.Show("Please select the voucher type.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If chk_Payments.Checked = True Then
                ' If a voucher type is typed in, any non-empty text passes. If it is taken from a
                ' column, a real selection is needed, and the placeholder entry counts as no
                ' selection.
                If Rb_VchType.Checked = True Then
                    If Cbo_VchType4Pymt.Text = "" Or Cbo_VchType4Pymt.Text = Nothing Then
                        MessageBox.Show("Please enter the payment voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                ElseIf Rb_VchTypeColumn.Checked = True Then
                    If Cbo_VchType4Pymt.SelectedItem = Nothing Or Cbo_VchType4Pymt.SelectedItem = "----Select the column----" Then
                        MessageBox.Show("Please select the payment voucher Type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If
            If chk_Receipts.Checked = True Then
                ' Receipts accept any non-empty text, whichever voucher-type option is chosen.
                If Cbo_VchType4Rct.Text = "" Or Cbo_VchType4Rct.Text = Nothing Then
                    MessageBox.Show("Please enter the receipt voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If RB_Date_ColumnName.Checked = True Then
                ' A date column is only required when the date comes from a column.
                If cb_SelectDate.SelectedItem = Nothing Or cb_SelectDate.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf RB_Date.Checked = True Then
            End If
            ' The voucher number column is required in every case.
            If cb_VchNumber.SelectedItem = Nothing Or cb_VchNumber.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the voucher number column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If chk_Bank.Checked = False And chk_Cash.Checked = False Then
                MessageBox.Show("Please select the ledger type.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Two amount columns are only valid when both voucher types are ticked. Multiple
            ' credit with only payments or only receipts is rejected here.
            If chk_Payments.Checked = True And chk_Receipts.Checked = False Then
                If rb_MultipleCredit.Checked = True Then
                    MessageBox.Show("Please select the single column with payment amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            If chk_Payments.Checked = False And chk_Receipts.Checked = True Then
                If rb_MultipleCredit.Checked = True Then
                    MessageBox.Show("Please select the single column with receipt amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' In single-credit mode only cb_Amt1 is needed. Otherwise cb_Amt1 is the receipt
            ' amount and cb_Amt2 the payment amount, and both are required.
            If rb_SingleCredit.Checked = True Then
                If cb_Amt1.SelectedItem = Nothing Or cb_Amt1.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                If cb_Amt1.SelectedItem = Nothing Or cb_Amt1.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Receipt Amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If cb_Amt2.SelectedItem = Nothing Or cb_Amt2.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Payment Amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If chk_CostCentreDetails.Checked = True Then
                ' If all four cost-centre columns are unset, the user gets one message. If only
                ' some are unset, the first unset field gets an ErrorProvider marker instead. For
                ' example, with a category chosen but no cost centre, cb_CostCentre is marked and
                ' the click ends.
                If (cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----") And (cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----") And (cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----") And (cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----") Then
                    MessageBox.Show("Please select additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Category, "Select the Cost Category column name.")
                    Exit Sub
                End If

                If cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CostCentre, "Select the Cost Centre column name.")
                    Exit Sub
                End If

                If cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CCDebit, "Select the Cost Centre Debit column name.")
                    Exit Sub
                End If

                If cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CCCredit, "Select the Cost Centre Credit column name.")
                    Exit Sub
                End If
            End If

            If chk_BillWiseDetails.Checked = True Then
                ' Works like the cost-centre check but over five bill-wise columns. Only the first
                ' missing one, in the order below, is marked.
                If (cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----") And (cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----") And (cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----") And (cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----") And (cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----") Then
                    MessageBox.Show("Please provide additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BillType, "Select the Bill Type column name.")
                    Exit Sub
                End If

                If cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_RefName, "Select the Bill Ref Name column name.")
                    Exit Sub
                End If

                If cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BWDebit, "Select the Bill Wise Debit column name.")
                    Exit Sub
                End If

                If cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BWCredit, "Select the Bill Wise Credit column name.")
                    Exit Sub
                End If

                If cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CreditPeriod, "Select the Credit Period column name.")
                    Exit Sub
                End If
            End If

            Try
                ' The result tabs are taken away before converting, so they only come back after a
                ' run succeeds. The Catch ignores any failure to remove them.
                TabControl1.TabPages.Remove(TabPage2)
                TabControl1.TabPages.Remove(tab_Statistics)
            Catch ex As Exception
            End Try

            Dim ActiveSheetName As String = Nothing
            Try
                ' The returned sheet name is also logged. If this throws, the user is told and the
                ' conversion stops.
                ActiveSheetName = ConvertTextFieldToNumeric()
                ' Both the conversion and the sheet selection sit in this Try. A failure in either
                ' one shows its message and stops before the progress bar appears.
                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' llast holds the used-row count of the sheet just activated. pmax, which is not
            ' declared here, ends up as the total over all listed sheets.
            Dim llast As Integer = 0
            If RB_Multiple.Checked = True Then
                ProgressBar1.Visible = True
                ' Each Activate changes ActiveSheet, so the last listed sheet is active
                ' afterwards. pmax adds up the used rows of every listed sheet.
                For i As Integer = 0 To ListOfSelectedItems.Count - 1
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ListOfSelectedItems(i).ToString).Activate()
                    If i = 0 Then
                        llast = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        pmax = llast
                    Else
                        llast = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        pmax = pmax + llast
                    End If
                Next
                ' For example, listed sheets with 100 and 40 used rows give pmax 140 and a maximum
                ' of 190.
                ProgressBar1.Maximum = pmax + 50
                ProgressBar1.Value = ProgressBar1.Minimum
                CheckForMultipleBankStatements()
            Else
                ProgressBar1.Visible = True
                ' Only the active sheet is counted here. For example, 100 used rows give a maximum
                ' of 113.
                pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ProgressBar1.Maximum = pmax + 13
                ProgressBar1.Value = ProgressBar1.Minimum
                ' Exactly one routine is chosen, based on which voucher-type boxes are ticked. The
                ' earlier check rules out the case where neither is ticked.
                If chk_Receipts.Checked = True And chk_Payments.Checked = False Then
                    ConvertExcelToDataTable_receipts()
                ElseIf chk_Payments.Checked = True And chk_Receipts.Checked = False Then
                    ConvertExcelToDataTable_payments()
                ElseIf chk_Payments.Checked = True And chk_Receipts.Checked = True Then
                    ConvertExcelToDataTable_ReceiptAndpayments()
                End If
            End If


            Try
                ' Deletes the sheet named by copySheetName and then reselects the one named by
                ' ActivesheetSheetName. Both names come from outside this method, and failures at
                ' either step are ignored.
                Globals.ThisAddIn.Application.Worksheets(copySheetName).Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception
            End Try

            Try
                If dgv_SalesData.Rows.Count >= 1 Then
                    ' Going from the bottom up keeps RemoveAt from shifting rows that have not
                    ' been checked yet. For example, with empty rows at 3 and 4, row 4 is removed
                    ' and then row 3. Going top down, removing 3 would move 4 into index 3, and
                    ' that row would be skipped.
                    For i As Integer = dgv_SalesData.Rows.Count - 1 To 0 Step -1
                        ' A row is deleted only when PartyName, DebitAmt and CreditAmount are all
                        ' empty. A row with only a party name is kept.
                        If dgv_SalesData.Rows(i).Cells("PartyName").Value = Nothing And dgv_SalesData.Rows(i).Cells("DebitAmt").Value = Nothing And dgv_SalesData.Rows(i).Cells("CreditAmount").Value = Nothing Then
                            dgv_SalesData.Rows.RemoveAt(i)
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

            ' Statistics are computed after pruning, so empty rows are not counted.
            GetStatistics()

            ' If no rows are left, the run ends before logging. The result tabs stay removed and
            ' the fill button stays visible.
            If (Me.dgv_SalesData.Rows.Count = 0) Then
                ProgressBar1.Visible = False
                MessageBox.Show("No data available. Please select correct options to convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            'For Activity logs
            GFName = "Rct / Pymt"
            ' These shared fields are read by TCAAT_AddTo_Table. The company name is the first
            ' logged field and the second is left blank.
            ALgReFirstFld = txt_CompanyName.Text
            ALgReSecFld = ""
            ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ' The logged sheet is the one ConvertTextFieldToNumeric returned. It can differ from
            ' the sheet that is active now, while the workbook name and path come from the active
            ' workbook.
            ActLogWorkSheetName = ActiveSheetName
            ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Call TCAAT_AddTo_Table(1)

            ' The tabs are added back in this order, so Statistics comes after the data tab.
            TabControl1.TabPages.Add(TabPage2)
            TabControl1.TabPages.Add(tab_Statistics)
            ProgressBar1.Visible = False
            TabControl1.SelectedTab = TabPage2
            btn_DeleteUnwantedRows.Visible = True
            btn_FormView.Visible = True
            ' After a successful run the fill button is hidden, and the delete-rows and form-view
            ' buttons are shown.
            btn_FillData.Visible = False

            Me.Focus()

        Catch ex As Exception
            ' If an exception escapes after the progress bar was shown, the bar is hidden here so
            ' it is not left on screen with the error.
            ProgressBar1.Visible = False
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub


End Class
