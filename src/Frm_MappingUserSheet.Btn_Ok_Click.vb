' Checks the column and ledger mappings chosen on this form when OK is clicked, then runs the
' conversion and records the action. Checks run top to bottom and stop at the first missing
' choice, marking that control with ErrorProvider1 and leaving the form open. Which checks run
' depends on the mode radio buttons and on the Inventory, Cost Centre and Bill Wise check boxes.
' Once every check passes, the form captures the active sheet's name, calls ConvertAccountingData,
' fills the activity-log globals, calls TCAAT_AddTo_Table(1), sets Excel's DisplayAlerts and
' ScreenUpdating back to True, and closes. If any step throws, those two Excel settings are still
' set to True and the message is shown.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Try
            ' Clearing first removes a marker left by an earlier click, so at most one control is
            ' flagged after each attempt.
            ErrorProvider1.Clear()
            ' SelectedItem is an Object, so this comparison is late-bound and an unselected combo
            ' (Nothing) compares equal to "", failing the check just like an empty entry.
            If cb_SelectDate.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_SelectDate, "Please select Date column.")
                Exit Sub
            ElseIf cb_VchType.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_VchType, "Please select Voucher Type column.")
                Exit Sub
            ElseIf cb_VchNumber.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_VchNumber, "Please select Voucher Number column.")
                Exit Sub
            End If
            ' Exactly one ledger mode applies: multiple ledgers, a fixed debit/credit ledger pair,
            ' or, by default, a single ledger-name column.
            If rb_Multiple.Checked = True Then
                ' OrElse tests for Nothing first so ToString is never called on a missing
                ' selection; comparing its text with Nothing also catches an empty string.
                If cb_PartyLedgerName.SelectedItem Is Nothing OrElse cb_PartyLedgerName.SelectedItem.ToString = Nothing Then
                    ErrorProvider1.SetError(cb_PartyLedgerName, "Please select party ledger name column.")
                    Exit Sub
                ElseIf chkl_OtherLedgers.CheckedItems.Count = 0 Then
                    ErrorProvider1.SetError(chkl_OtherLedgers, "Please select ledgers.")
                    Exit Sub
                End If
            ElseIf rb_DRCRLedger.Checked = True Then
                If cb_DebitLedger.SelectedItem Is Nothing OrElse cb_DebitLedger.SelectedItem.ToString = Nothing Then
                    ErrorProvider1.SetError(cb_DebitLedger, "Please select debit ledger.")
                    Exit Sub
                ElseIf cb_CRLedger.SelectedItem Is Nothing OrElse cb_CRLedger.SelectedItem.ToString = Nothing Then
                    ErrorProvider1.SetError(cb_CRLedger, "Please select credit ledger.")
                    Exit Sub
                End If
            Else
                If cb_LedgerName.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_LedgerName, "Please select Ledger Name column.")
                    Exit Sub
                End If
            End If
            ' The fixed-pair mode needs one amount column, while the other two modes use the
            ' cb_Debit and cb_Credit columns.
            If rb_DRCRLedger.Checked = True Then
                If cb_DRCRLedgerAmount.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_DRCRLedgerAmount, "Please select Amount column.")
                    Exit Sub
                End If
            Else
                If rb_OneColDrCr.Checked = True Then
                    ' In this mode cb_Credit holds the Dr/Cr indicator column and cb_Debit holds
                    ' the amount column.
                    If rb_DRCR.Checked = True Then
                        If cb_Credit.SelectedItem = "" Then
                            ErrorProvider1.SetError(cb_Credit, "Please select Dr/Cr column.")
                            Exit Sub
                        ElseIf cb_Debit.SelectedItem = "" Then
                            ErrorProvider1.SetError(cb_Debit, "Please select Amount column.")
                            Exit Sub
                        End If
                    Else
                        If cb_Debit.SelectedItem = "" Then
                            ErrorProvider1.SetError(cb_Debit, "Please select Amount column.")
                            Exit Sub
                        End If
                    End If
                Else
                    ' In two-column mode both are required and Debit is checked first, so if both
                    ' are blank only cb_Debit is flagged.
                    If cb_Debit.SelectedItem = "" Then
                        ErrorProvider1.SetError(cb_Debit, "Please select Debit column.")
                        Exit Sub
                    ElseIf cb_Credit.SelectedItem = "" Then
                        ErrorProvider1.SetError(cb_Credit, "Please select Credit column.")
                        Exit Sub
                    End If
                End If
            End If
            ' The optional sections are checked only when their box is ticked; for example, with
            ' Inventory ticked, an item name chosen and UOM blank, cb_UOM is flagged and nothing
            ' after it is checked.
            If chk_Inventory.Checked = True Then
                If cb_ItemName.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_ItemName, "Please select Item Name column.")
                    Exit Sub
                ElseIf cb_UOM.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_UOM, "Please select UOM column.")
                    Exit Sub
                ElseIf cb_Qty.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_Qty, "Please select Quantity column.")
                    Exit Sub
                ElseIf cb_Rate.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_Rate, "Please select Rate column.")
                    Exit Sub
                ElseIf cb_LedgerItem.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_LedgerItem, "Please select Ledger Name column.")
                    Exit Sub
                End If
            End If
            If chk_CostCentre.Checked = True Then
                If cb_Category.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_Category, "Please select Cost Category column.")
                    Exit Sub
                ElseIf cb_CostCentre.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_CostCentre, "Please select Cost Centre column.")
                    Exit Sub
                ElseIf cb_CCDebit.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_CCDebit, "Please select Cost Centre Debit column.")
                    Exit Sub
                ElseIf cb_CCCredit.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_CCCredit, "Please select Cost Centre Credit column.")
                    Exit Sub
                End If
            End If
            If chk_BillWise.Checked = True Then
                If cb_BillType.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_BillType, "Please select Bill type column.")
                    Exit Sub
                ElseIf cb_BWDebit.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_BWDebit, "Please select Bill Wise Debit column.")
                    Exit Sub
                ElseIf cb_BWCredit.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_BWCredit, "Please select Bill Wise Credit column.")
                    Exit Sub
                ElseIf cb_RefName.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_RefName, "Please select Reference Name column.")
                    Exit Sub
                ElseIf cb_CreditPeriod.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_CreditPeriod, "Please select Credit Period column.")
                    Exit Sub
                End If
            End If

            ' The name is read before ConvertAccountingData runs, so the log records the sheet
            ' that was active when OK was clicked even if that call changes the active sheet.
            Dim sMapSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ConvertAccountingData()

            ' These globals are filled just before TCAAT_AddTo_Table(1); the two fields are set to
            ' "" so no earlier action's values remain in them.
            GlobalVariable1.GFName = "Map Vouchers"
            GlobalVariable1.ALgReFirstFld = ""
            GlobalVariable1.ALgReSecFld = ""
            GlobalVariable1.ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            GlobalVariable1.ActLogWorkSheetName = sMapSheetName
            GlobalVariable1.ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            GlobalVariable1.TCAAT_AddTo_Table(1)

            ' Setting these here and again in the Catch block means both the success and the error
            ' paths leave Excel showing alerts and updating the screen.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' The form is not closed on error, so the user can adjust the mapping and try again.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

End Class
