' Validates a bank-statement column-mapping form and checks the active Excel sheet's data before
' converting it, then shows the result and statistics tabs and writes an action-log entry. Control
' runs in order: reset the form, validate the form fields, check the mapped date and amount
' columns in the sheet, size the progress bar, convert (single-sheet mode only), compute
' statistics, delete any leftover file named by NewFileName, and log. Every failed check shows a
' message and leaves the handler at once. Form state such as pmax and NewFileName, and the shared
' fields of GlobalVariable1, carry data between this handler and the methods it calls.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.SqlClient
Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    Private Sub btn_FillData_Click(sender As Object, e As EventArgs) Handles btn_FillData.Click

        Try
            ' The grid is emptied and the two output tabs are taken off so that a second run
            ' starts clean; both tabs are added back near the end only when processing gets that
            ' far.
            dgv_BankStatementTemplateStructure.Rows.Clear()
            Me.TabControl1.TabPages.Remove(TabPage2)

            ProgressBar1.Visible = True
            ProgressBar1.Enabled = True

        Catch ex As Exception

        End Try

        Try
            dgv_BankStatementTemplateStructure.Rows.Clear()
            Me.TabControl1.TabPages.Remove(tab_Statistics)
        Catch ex As Exception

        End Try

        ' Clears error icons left on controls by an earlier failed attempt, so only the problem
        ' found in this run is marked.
        ErrorProvider1.Clear()

        '#############Validation part #Start ############################

        If txt_BankName.Text = "" Then


            ' Validation stops at the first missing field, so at most one control is marked per
            ' click.
            ErrorProvider1.SetError(txt_BankName, "Enter/Select the Bank Name.")
            Exit Sub
        End If

        If txt_CellAddress.Text = "" Then
            ErrorProvider1.SetError(txt_CellAddress, "Enter the Starting cell address of the data.")
            Exit Sub
        End If

        If txt_EndRow.Text = "" Then
            ErrorProvider1.SetError(txt_EndRow, "Enter the Ending cell address of the data.")
            Exit Sub
        End If

        ' A corresponding ledger name is required only when the add-ledger box is ticked, and the
        ' error icon is placed on the column combo box, not on the text box being checked.
        If chk_AddCorrLedger.Checked = True Then
            If txt_CorrLedger.Text = "" Then
                ErrorProvider1.SetError(cb_CorrLedgerColumn, "Select select/enter the corresponding Ledger Name.")
                Exit Sub
            End If
        End If
        If rb_CorrespondingColumn.Checked = True Then
            ' A combo box counts as unset when nothing is selected or when its placeholder item is
            ' selected; the same test is repeated for every column selector below.
            If cb_CorrLedgerColumn.SelectedItem = Nothing Or cb_CorrLedgerColumn.SelectedItem = "----Select the column----" Then
                ErrorProvider1.SetError(cb_CorrLedgerColumn, "Select the corresponding Ledger column name.")
                Exit Sub
            End If
        End If

        If cb_SelectDate.SelectedItem = Nothing Or cb_SelectDate.SelectedItem = "----Select the column----" Then
            ErrorProvider1.SetError(cb_SelectDate, "Select the Date column name.")
            Exit Sub
        End If

        ' The two amount combo boxes change meaning with the radio button. In two-column mode
        ' cb_CreAmt and cb_DebAmt are the credit and debit columns. Otherwise cb_CreAmt is the
        ' DR/CR type column and cb_DebAmt is the single amount column.
        If rb_TwoColDrCr.Checked = True Then
            If cb_CreAmt.SelectedItem = Nothing Or cb_CreAmt.SelectedItem = "----Select the column----" Then
                ErrorProvider1.SetError(cb_CreAmt, "Select the Credit amount column name.")
                Exit Sub
            End If
            If cb_DebAmt.SelectedItem = Nothing Or cb_DebAmt.SelectedItem = "----Select the column----" Then
                ErrorProvider1.SetError(cb_DebAmt, "Select the Debit amount column name.")
                Exit Sub
            End If
        Else
            If cb_CreAmt.SelectedItem = Nothing Or cb_CreAmt.SelectedItem = "----Select the column----" Then
                ErrorProvider1.SetError(cb_CreAmt, "Select the DR/CR Type column name.")
                Exit Sub
            End If
            If cb_DebAmt.SelectedItem = Nothing Or cb_DebAmt.SelectedItem = "----Select the column----" Then
                ErrorProvider1.SetError(cb_DebAmt, "Select the Amount column name.")
                Exit Sub
            End If
        End If

        If ch_SelectCostCentre.Checked = True Then
            ' If none of the four cost-centre columns is chosen, one general message is shown.
            ' Otherwise each one is checked in turn. These checks use only message boxes and set
            ' no error icon.
            If (cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----") And (cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----") And (cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----") And (cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----") Then
                MessageBox.Show("Please select additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Cost Category column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Cost Centre column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Cost Centre Debit column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Cost Centre Credit column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If

        If chk_BillWise.Checked = True Then
            ' This works the same way as the cost-centre block, over five bill-wise columns,
            ' except that each single-field failure also sets an error icon on its combo box.
            If (cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----") And (cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----") And (cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----") And (cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----") And (cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----") Then
                MessageBox.Show("Please provide additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Bill Type column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ErrorProvider1.SetError(cb_BillType, "Select the Bill Type column name.")
                Exit Sub
            End If
            If cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Bill Ref Name column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ErrorProvider1.SetError(cb_RefName, "Select the Bill Ref Name column name.")
                Exit Sub
            End If
            If cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Bill Wise Debit column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ErrorProvider1.SetError(cb_BWDebit, "Select the Bill Wise Debit column name.")
                Exit Sub
            End If
            If cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Bill Wise Credit column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ErrorProvider1.SetError(cb_BWCredit, "Select the Bill Wise Credit column name.")
                Exit Sub
            End If
            If cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Select the Credit Period column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ErrorProvider1.SetError(cb_CreditPeriod, "Select the Credit Period column name.")
                Exit Sub
            End If
        End If

        '#############Validation part #End ############################

        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The sheet name is read before any processing and is used only for the action log at the
        ' end.
        Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        ' Any exception while reading the addresses or checking columns ends up here and is
        ' ignored. An address that Excel cannot parse, for example, skips every data check, and
        ' the handler goes on to conversion.
        Try
            ' The start cell gives the header row and first column. The end cell gives only the
            ' last data row. For example, start "B5" and end "B40" give header row 5, data rows 6
            ' to 40, and columns 2 to the last used column.
            Dim RB_Address As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Column


            ' The start cell's row is the header row; data checks begin on the row after it.
            Dim RM_Address As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Row
            ' The last used column is the last column number scanned when looking for the
            ' selected headers.
            Dim SH_Address As Integer = Globals.ThisAddIn.Application.ActiveSheet.USedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.USedRange.Columns.Count - 1
            ' Only the row of the end cell is used; its column is ignored.
            Dim XS_Address As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_EndRow.Text).Row

            '############## Date column #Start ##############
            Try

                ' Scans each header cell from the first mapped column to the last used column,
                ' looking for the header text chosen as the date column. An empty header cell has
                ' a null Value, so ToString throws and the outer Catch ends the scan quietly.
                For r As Integer = RB_Address To SH_Address
                    Dim DateColFromSelectedFile As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(RM_Address, r).Value.ToString

                    If DateColFromSelectedFile = cb_SelectDate.SelectedItem.ToString Then
                        Try
                            ' Only the first data row is tried as a date. With header row 5, row 6
                            ' alone is converted, so a later bad date is not caught here.
                            Dim SelectDateFromSelectedFile As DateTime = Convert.ToDateTime(Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RM_Address + 1, r).Value))


                        Catch ex As Exception
                            ' A non-date first value aborts the whole handler, not just this scan.
                            MessageBox.Show("The selected date column does not have data in the correct format. Please select Date column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try


                    End If

                Next
            Catch ex As Exception

            End Try
            '############## Date column #End ##############


            '############## Debit amount #Start ##############

            Try

                ' Rescans the header row for the amount columns, then checks every data row from
                ' the row below the header down to the end row.
                For r As Integer = RB_Address To SH_Address

                    Dim DebitColumnFromSelectedFile As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(RM_Address, r).Value.ToString

                    If rb_TwoColDrCr.Checked = True Then
                        If DebitColumnFromSelectedFile = cb_DebAmt.SelectedItem.ToString Then
                            For k As Integer = RM_Address + 1 To XS_Address
                                Try

                                    ' Trim turns the cell value into text, so an empty cell gives
                                    ' an empty string and is skipped by the test below.
                                    Dim DebitAmount As String = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(k, r).Value)

                                    Dim decimalValue As Double = 0.0
                                    Dim ggg As String = DebitAmount.Trim()
                                    ' Blank cells and cells holding only a dash are accepted as
                                    ' having no amount. Any other text must parse as a Double in
                                    ' the current culture. For example, "250.75" passes and
                                    ' "12abc" fails with a message.
                                    If Not DebitAmount = "" Then
                                        If Not ggg = "-" Then
                                            If Not Double.TryParse(DebitAmount, decimalValue) Then

                                                MessageBox.Show("The selected Debit amount column is not in the numeric format. Please change the format of the column or select the correct column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Exit Sub
                                            End If
                                        End If
                                    End If

                                Catch ex As Exception
                                    MessageBox.Show("The selected Debit amount column is not in the numeric format. Please change the format of the column or select the correct column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try


                            Next
                        End If
                        ' The credit column gets the same checks. A column whose header matches
                        ' both selections is checked twice.
                        If DebitColumnFromSelectedFile = cb_CreAmt.SelectedItem.ToString Then
                            For k As Integer = RM_Address + 1 To XS_Address
                                Try
                                    Dim CreditAmount As String = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(k, r).Value)
                                    Dim decimalValue As Double = 0.0
                                    Dim ggg As String = CreditAmount.Trim()
                                    If Not CreditAmount = "" Then
                                        If Not ggg = "-" Then
                                            If Not Double.TryParse(CreditAmount, decimalValue) Then

                                                MessageBox.Show("The selected Credit amount column is not in the numeric format. Please change the format of the column or select the correct column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Exit Sub
                                            End If
                                        End If
                                    End If

                                Catch ex As Exception
                                    MessageBox.Show("The selected Credit amount column is not in the numeric format. Please change the format of the column or select the correct column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub

                                End Try


                            Next
                        End If
                    Else
                        ' In single-amount mode only the amount column is parsed. The DR/CR type
                        ' column chosen in cb_CreAmt gets no numeric check.
                        If DebitColumnFromSelectedFile = cb_DebAmt.SelectedItem.ToString Then
                            For k As Integer = RM_Address + 1 To XS_Address
                                Try

                                    Dim Amount As String = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(k, r).Value)
                                    Dim decimalValue As Double = 0.0
                                    Dim ggg As String = Amount.Trim()
                                    If Not Amount = "" Then
                                        If Not ggg = "-" Then
                                            If Not Double.TryParse(Amount, decimalValue) Then

                                                MessageBox.Show("The selected amount column is not in the numeric format. Please change the format of the column or select the correct column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    MessageBox.Show("The selected amount column is not in the numeric format. Please change the format of the column or select the correct column to perform the function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                            Next
                        End If
                    End If

                Next
            Catch ex As Exception

            End Try

            '############## Debit amount #End ##############

        Catch ex As Exception

        End Try

        ' An exception anywhere in this block is caught and ignored, so every step after the
        ' failing one is skipped, including turning screen updating back on.
        Try

            ' In multiple mode the progress budget is the active sheet's used-row count times the
            ' number of selected items. When MultipleType is "Workbook" the worksheet count is
            ' used instead. With 100 used rows and 4 items, pmax is 400 and the bar maximum is
            ' 1200. This branch only sets up the bar and calls no row removal or conversion.
            If Rb_Multiple.Checked = True Then
                ProgressBar1.Visible = True
                If Not GlobalVariable1.MultipleType = "Workbook" Then
                    pmax = (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count * GlobalVariable1.ListOfSelectedItems.Count)
                Else
                    pmax = (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count * GlobalVariable1.worksheetcount)
                End If
                ' The maximum is three times pmax, one pmax for each pass that may advance the
                ' bar.
                ProgressBar1.Maximum = pmax + pmax + pmax
                ProgressBar1.Value = ProgressBar1.Minimum
            Else
                ProgressBar1.Visible = True
                ' In single-sheet mode pmax is the used-row count, so 50 used rows give a maximum
                ' of 150.
                pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ProgressBar1.Maximum = pmax + pmax + pmax
                ProgressBar1.Value = ProgressBar1.Minimum
                ' Row removal, when chosen, runs before ConvertExcelToDataTable, so the conversion
                ' reads the sheet after removal.
                If chk_RemoveUnwantedRows.Checked = True Then
                    Remove_Empty_Rows()
                Else

                End If
                ConvertExcelToDataTable()
            End If

            '######## Statistics part #########
            GetStatistics()
            '####################################


            ProgressBar1.Visible = False
            GlobalVariable1.EndPrb()
            ' Adds back the two tabs removed at the start. Setting the selected index to 2 selects
            ' the third page in the control's current order.
            Me.TabControl1.TabPages.Add(TabPage2)
            Me.TabControl1.TabPages.Add(tab_Statistics)
            Me.TabControl1.SelectedIndex = 2
            btn_DeleteUnwantedRows.Visible = True
            btn_FormView.Visible = True
            ' If a file named by NewFileName exists in the user's BankStatements folder under
            ' pfFolderPath, it is closed in Excel and then deleted. Workbooks is looked up by file
            ' name alone.
            If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\BankStatements\" & NewFileName) Then
                Try

                    ' With alerts off, Close does not stop to ask about saving. Alerts are
                    ' switched back on only when Close succeeds.
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    CType(Globals.ThisAddIn.Application.Workbooks(Path.GetFileName(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\BankStatements\" & NewFileName)), Microsoft.Office.Interop.Excel._Workbook).Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception

                End Try
                ' The delete has its own Try so that it is still attempted when the close fails,
                ' for example when the workbook is not open.
                Try

                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\BankStatements\" & NewFileName)

                Catch ex As Exception

                End Try

            End If


            ProgressBar1.Visible = False

            ' Once the button is hidden, the handler cannot be run again from this form unless
            ' other code shows the button.
            btn_FillData.Visible = False
            Globals.ThisAddIn.Application.ScreenUpdating = True

            '############ Action Log #Start ################
            GlobalVariable1.GFName = "Bank Stmt"
            ' The action-log fields are shared state and are all assigned before
            ' TCAAT_AddTo_Table(1) is called. Setting the second field to an empty string clears
            ' any value left from an earlier action.
            GlobalVariable1.ALgReFirstFld = txt_BankName.Text
            GlobalVariable1.ALgReSecFld = ""
            GlobalVariable1.ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ' Uses the sheet name captured before processing rather than the sheet that is active
            ' now.
            GlobalVariable1.ActLogWorkSheetName = ActiveSheetName
            GlobalVariable1.ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            GlobalVariable1.TCAAT_AddTo_Table(1)
            '############ Action Log #End ################

            Me.BringToFront()

        Catch ex As Exception

        End Try

    End Sub
End Class
