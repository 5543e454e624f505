' These handlers run a daily-breakup extraction dialog in an Excel add-in. OK checks the period
' dates and the checked list for the chosen mode, then for each checked entry stores its text in
' the shared Selected_Item, shows a progress message and calls the ledger or stock-item extraction
' routine, ending progress after each call. Excel alerts and screen updating stay off for the
' whole run and are restored in a Finally block, and an index sheet can be added afterwards.
' Cancel closes the dialog and restores the settings, and the other two buttons show a tip dialog
' or a help topic.
Imports WINCER_PF

Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Both settings are switched off before any validation, so the Finally below must restore
        ' them on every path, including the early Exit Sub returns.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only one branch runs. If neither the ledger nor the stock-item option is checked,
            ' nothing is extracted, but the form still closes.
            If Rb_Ledgers.Checked = True Then
                Try
                    ' Only calendar days are compared, so a start and end on the same day pass
                    ' even when the times differ.
                    If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                        MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' Only the list for the checked sub-option is validated. If none of the three
                    ' sub-options is checked, validation passes and none of the loops below runs.
                    If Rb_Parent.Checked = True Then
                        If Chk_Grpledger.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one ledger to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    ElseIf Rb_Ledger.Checked = True Then
                        If Chk_SelectLedger.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one ledger to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    ElseIf Rb_Containing.Checked = True Then
                        If Chk_Containing.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one ledger to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If

                    ' The extraction call takes no arguments, so Selected_Item must be assigned
                    ' before each call. Changing that order would extract the previous item again.
                    If Rb_Parent.Checked = True Then
                        ' With three checked entries, x runs from 0 to 2, giving three
                        ' extractions, each followed by its own EndProgressBar.
                        For x = 0 To Chk_Grpledger.CheckedItems.Count - 1
                            Selected_Item = Chk_Grpledger.CheckedItems(x).ToString()
                            ' Chr(34) wraps the item name in double quotes within the progress
                            ' message.
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            LedgersWithDailyBreakUps()
                            ' Ending progress after every item lets the next Show start a new
                            ' message instead of stacking on the last one.
                            GlobalVariable1.EndProgressBar()
                        Next
                    ElseIf Rb_Ledger.Checked = True Then
                        For x = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                            Selected_Item = Chk_SelectLedger.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            LedgersWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    ElseIf Rb_Containing.Checked = True Then
                        For x = 0 To Chk_Containing.CheckedItems.Count - 1
                            Selected_Item = Chk_Containing.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            LedgersWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    End If
                    ' Errors from building the index sheet are swallowed, so a problem there does
                    ' not report the already finished extraction as failed.
                    Try
                        If Chk_IndexSheet.Checked Then
                            GlobalVariable1.IndexSheet()
                        End If
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' An exception leaves the loop, so entries after the failing one are not
                    ' extracted. The user sees one message with the exception text.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Daily BreakUp extraction could not be completed." & vbCrLf & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            ElseIf Rb_StockItem.Checked = True Then
                Try
                    ' The stock-item mode uses its own pair of date pickers, separate from the
                    ' ledger ones, with the same day-only comparison.
                    If Dtp_StartDate_Inv_New.Value.Date > Dtp_EndDate_Inv_New.Value.Date Then
                        MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' There are five selection lists here, and each one is checked only when its
                    ' own option is selected. The messages are identical, so the text does not
                    ' show which list was empty.
                    If Rb_Inv_Category_New.Checked = True Then
                        If Chlb_Inv_Category_New.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    ElseIf Rb_Inv_Group_New.Checked = True Then
                        If Chlb_Inv_Groups_New.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    ElseIf Rb_Inv_Parent_New.Checked = True Then
                        If Chlb_Inv_Parent_New.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    ElseIf Rb_Inv_StockItem_New.Checked = True Then
                        If Chlb_inv_StockItem_New.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    ElseIf Rb_Inv_Contains_New.Checked = True Then
                        If Chlb_Inv_Contains_New.CheckedItems.Count = 0 Then
                            MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If

                    ' This follows the same per-item pattern as the ledger loops, but calls
                    ' StockItemsWithDailyBreakUps. Selected_Item again has to be set before the
                    ' call.
                    If Rb_Inv_Category_New.Checked = True Then
                        For x = 0 To Chlb_Inv_Category_New.CheckedItems.Count - 1
                            Selected_Item = Chlb_Inv_Category_New.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            StockItemsWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    ElseIf Rb_Inv_Group_New.Checked = True Then
                        For x = 0 To Chlb_Inv_Groups_New.CheckedItems.Count - 1
                            Selected_Item = Chlb_Inv_Groups_New.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            StockItemsWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    ElseIf Rb_Inv_Parent_New.Checked = True Then
                        For x = 0 To Chlb_Inv_Parent_New.CheckedItems.Count - 1
                            Selected_Item = Chlb_Inv_Parent_New.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            StockItemsWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    ElseIf Rb_Inv_StockItem_New.Checked = True Then
                        For x = 0 To Chlb_inv_StockItem_New.CheckedItems.Count - 1
                            Selected_Item = Chlb_inv_StockItem_New.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            StockItemsWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    ElseIf Rb_Inv_Contains_New.Checked = True Then
                        For x = 0 To Chlb_Inv_Contains_New.CheckedItems.Count - 1
                            Selected_Item = Chlb_Inv_Contains_New.CheckedItems(x).ToString()
                            processThread.Show("Extracting " & Chr(34) & Selected_Item & Chr(34) & " Daily BreakUp Transactions...Please wait.")
                            StockItemsWithDailyBreakUps()
                            GlobalVariable1.EndProgressBar()
                        Next
                    End If

                    Try
                        ' The index sheet for stock items is controlled by a separate checkbox
                        ' from the ledger one.
                        If Chk_SI_IndexSheet.Checked Then
                            GlobalVariable1.IndexSheet()
                        End If
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Daily BreakUp extraction could not be completed." & vbCrLf & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Catch ex As Exception
            ' The outer handler only catches what escapes the inner blocks. It ends progress
            ' without showing a message.
            GlobalVariable1.EndProgressBar()
        Finally
            ' Also reached by the validation exits above, which leave the dialog open.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' This is reached after a completed or failed extraction. The validation exits return
        ' before it, so the user can correct the input.
        Me.Close()
        ' Ending the progress display again covers the paths where no loop ran, or where an
        ' exception skipped the per-item call. The Finally above has already restored Excel.
        GlobalVariable1.EndProgressBar()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' The dialog closes first and then both settings are set to True, whatever they were
        ' before the dialog opened.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' ShowDialog blocks until the tip form closes. The form is then disposed explicitly
        ' because a modal form is not disposed on close.
        Dim TipoftheDay = New Frm_TCAAT_TipOftheDay
        TipoftheDay.ShowDialog()
        TipoftheDay.Dispose()
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' The help file path comes from GlobalVariable1. Any failure to open the topic is
            ' ignored, so the dialog stays usable.
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Ledgerwithdailybreakups.html")
        Catch ex As Exception
        End Try
    End Sub
End Class
