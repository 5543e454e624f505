' Rows 4 to 8 of the day book filter each have a field, condition and value dropdown. When a row's
' field changes, its handler rebuilds that row's condition list and value list in a fixed order:
' clear the conditions, blank their text, add the conditions, clear the values, blank their text,
' then call a loader if the field has one. Text fields get eight conditions and Amount gets four
' comparisons. LedgerName, GroupName and VoucherTypeName call a loader, and Amount, Narration and
' PartyName leave the value list empty. The group option is shared by all five rows and is read
' only when a LedgerName field is picked. Every handler turns Excel's screen updating and alerts
' off at the start and back on at the end.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever row 4's field changes and rebuilds that row's condition and value lists to
    ''' suit the new field. It expects an item to be selected, because the field text is read
    ''' through SelectedItem. Field 5 to 8 handlers follow the same pattern for their own row.
    ''' </summary>
    Private Sub CboField4_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField4.SelectedIndexChanged
        ' Excel screen updating and alerts are off for the whole rebuild and are turned back on
        ' only at the end of this handler. Keep the two restore lines last, and keep them paired
        ' with these two.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' No Try block wraps the rebuild, so an exception from SelectedItem or from a loader
        ' leaves the handler before the restore lines, with both Excel settings still off.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Field texts not matched by any branch leave the condition and value lists exactly as
        ' they were.
        If CboField4.SelectedItem.ToString() = "LedgerName" Then
            ' Clearing first keeps the list to one set of conditions. Picking LedgerName twice in
            ' a row without this would leave 16 entries, each condition listed twice.
            CboFilter4.Items.Clear()
            ' Items.Clear does not reset text already shown in the box, so the old condition is
            ' blanked explicitly. Without this, a condition from the previous field could stay
            ' visible.
            CboFilter4.Text = ""
            ' All text fields (LedgerName, GroupName, VoucherTypeName, Narration, PartyName) get
            ' the same eight conditions: four positive tests and their negations. Keep the list
            ' and its order the same in every branch of rows 4 to 8.
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")
            ' The value list is emptied in every branch, so a loader always starts from an empty
            ' list. Switching row 4 from LedgerName to Amount therefore leaves no ledger names
            ' behind.
            CboValue4.Items.Clear()
            ' The value is blanked before the list is refilled, so a name picked under the
            ' previous field is not carried over to the new one.
            CboValue4.Text = ""

            ' With the group option checked, a LedgerName field is offered group names instead of
            ' ledger names. The value list therefore depends on the option's state at the moment
            ' the field is picked.
            If Rb_CondGroup.Checked = True Then
                ' Each loader call is the last step of its branch, after both lists of the row
                ' have been emptied. Whatever it adds is then the whole value list.
                LoadGroupName4()
            Else
                LoadLedgerName4()
            End If

        ElseIf CboField4.SelectedItem.ToString() = "GroupName" Then

            ' GroupName always gets group names, because this branch never reads Rb_CondGroup.
            ' Only the LedgerName branch depends on the option.
            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")
            CboValue4.Items.Clear()
            CboValue4.Text = ""

            LoadGroupName4()

        ElseIf CboField4.SelectedItem.ToString() = "VoucherTypeName" Then

            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")
            CboValue4.Items.Clear()
            CboValue4.Text = ""

            ' Voucher types load through LoadVoucherType3 in row 4, while the group and ledger
            ' loaders here carry the row's own number 4. Each row keeps this offset: row 5 uses
            ' LoadVoucherType4, and so on.
            LoadVoucherType3()

        ElseIf CboField4.SelectedItem.ToString() = "Amount" Then
            ' Amount gets only the four comparison conditions. No value list is loaded, so the
            ' amount is typed into the value box.
            CboFilter4.Items.Clear()
            ' Blanking matters most here. A text condition such as "Starting With" is not among
            ' these four items, so without this line it would stay shown with no matching entry in
            ' the list.
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Greater Than")
            CboFilter4.Items.Add("Lesser Than")
            ' After this line the value list stays empty. Amount, Narration and PartyName are the
            ' three fields whose branch calls no loader.
            CboValue4.Items.Clear()
            CboValue4.Text = ""
        ElseIf CboField4.SelectedItem.ToString() = "Narration" Then

            ' Narration loads no value list either, because its value is free text typed by the
            ' user.
            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")
            CboValue4.Items.Clear()
            CboValue4.Text = ""

        ElseIf CboField4.SelectedItem.ToString() = "PartyName" Then

            ' PartyName offers no value list, so the party text is typed by the user.
            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")
            CboValue4.Items.Clear()
            CboValue4.Text = ""

        End If

        ' Every branch falls through to here, including a field text that matched no branch,
        ' because the If chain has no early exit.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Row 5 version of the field handler. The group option decides between LoadGroupName5 and
    ''' LoadLedgerName5, and voucher types load through LoadVoucherType4.
    ''' </summary>
    Private Sub CboField5_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField5.SelectedIndexChanged
        ' Both settings belong to the whole Excel application, not to one workbook, so they affect
        ' every open workbook until the lines at the end of this handler turn them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The field text is read again for each ElseIf. A text matching none of the six names
        ' makes six reads and changes neither list.
        If CboField5.SelectedItem.ToString() = "LedgerName" Then

            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")
            CboValue5.Items.Clear()
            CboValue5.Text = ""
            ' The option is read only here, when the field is picked. Checking or unchecking it
            ' later runs only LoadGroup through the CheckedChanged handler, so row 5's value list
            ' is not rebuilt until its field is picked again.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName5()
            Else
                LoadLedgerName5()
            End If

        ElseIf CboField5.SelectedItem.ToString() = "GroupName" Then

            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")
            CboValue5.Items.Clear()
            CboValue5.Text = ""
            ' As in row 4, GroupName loads group names whatever the option's state.
            LoadGroupName5()

        ElseIf CboField5.SelectedItem.ToString() = "VoucherTypeName" Then

            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")
            CboValue5.Items.Clear()
            CboValue5.Text = ""

            ' VoucherTypeName is the only text field besides LedgerName and GroupName that has a
            ' value list loaded for it.
            LoadVoucherType4()

        ElseIf CboField5.SelectedItem.ToString() = "Amount" Then

            ' "Greater Than" and "Lesser Than" appear only in the Amount branch. If row 5 changes
            ' from Amount to a text field, the rebuild removes them again.
            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Greater Than")
            CboFilter5.Items.Add("Lesser Than")
            CboValue5.Items.Clear()
            CboValue5.Text = ""
        ElseIf CboField5.SelectedItem.ToString() = "Narration" Then

            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")
            CboValue5.Items.Clear()
            CboValue5.Text = ""
        ElseIf CboField5.SelectedItem.ToString() = "PartyName" Then

            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")
            CboValue5.Items.Clear()
            CboValue5.Text = ""

        End If

        ' These are the only restore lines in the row 5 handler, so a field text that matches no
        ' branch still reaches them.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Row 6 version of the field handler. Voucher types load through LoadVoucherType5.
    ''' </summary>
    Private Sub CboField6_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField6.SelectedIndexChanged
        ' Row 6 starts from the same state as rows 4 and 5: Excel updating and alerts off until
        ' the handler ends.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        If CboField6.SelectedItem.ToString() = "LedgerName" Then

            CboFilter6.Items.Clear()
            CboFilter6.Text = ""
            CboFilter6.Items.Add("Equals")
            CboFilter6.Items.Add("Containing")
            CboFilter6.Items.Add("Starting With")
            CboFilter6.Items.Add("Ending With")
            CboFilter6.Items.Add("Not Equals")
            CboFilter6.Items.Add("Not Containing")
            CboFilter6.Items.Add("Not Starting With")
            CboFilter6.Items.Add("Not Ending With")
            CboValue6.Items.Clear()
            CboValue6.Text = ""
            ' The option is read when the field is picked. A LedgerName row picked while it was
            ' checked keeps its group names after it is unchecked, until the field is picked
            ' again.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName6()
            Else
                LoadLedgerName6()
            End If

        ElseIf CboField6.SelectedItem.ToString() = "GroupName" Then

            CboFilter6.Items.Clear()
            CboFilter6.Text = ""
            CboFilter6.Items.Add("Equals")
            CboFilter6.Items.Add("Containing")
            CboFilter6.Items.Add("Starting With")
            CboFilter6.Items.Add("Ending With")
            CboFilter6.Items.Add("Not Equals")
            CboFilter6.Items.Add("Not Containing")
            CboFilter6.Items.Add("Not Starting With")
            CboFilter6.Items.Add("Not Ending With")
            CboValue6.Items.Clear()
            CboValue6.Text = ""
            ' GroupName ignores the option here too, so row 6 shows group names under either
            ' state.
            LoadGroupName6()

        ElseIf CboField6.SelectedItem.ToString() = "VoucherTypeName" Then

            CboFilter6.Items.Clear()
            CboFilter6.Text = ""
            CboFilter6.Items.Add("Equals")
            CboFilter6.Items.Add("Containing")
            CboFilter6.Items.Add("Starting With")
            CboFilter6.Items.Add("Ending With")
            CboFilter6.Items.Add("Not Equals")
            CboFilter6.Items.Add("Not Containing")
            CboFilter6.Items.Add("Not Starting With")
            CboFilter6.Items.Add("Not Ending With")
            CboValue6.Items.Clear()
            CboValue6.Text = ""
            LoadVoucherType5()

        ElseIf CboField6.SelectedItem.ToString() = "Amount" Then
            ' Clearing before adding keeps the Amount list at exactly four items, even when row 6
            ' had the eight text conditions a moment earlier.
            CboFilter6.Items.Clear()
            CboFilter6.Text = ""
            CboFilter6.Items.Add("Equals")
            CboFilter6.Items.Add("Not Equals")
            CboFilter6.Items.Add("Greater Than")
            CboFilter6.Items.Add("Lesser Than")
            CboValue6.Items.Clear()
            CboValue6.Text = ""
        ElseIf CboField6.SelectedItem.ToString() = "Narration" Then

            CboFilter6.Items.Clear()
            CboFilter6.Text = ""
            CboFilter6.Items.Add("Equals")
            CboFilter6.Items.Add("Containing")
            CboFilter6.Items.Add("Starting With")
            CboFilter6.Items.Add("Ending With")
            CboFilter6.Items.Add("Not Equals")
            CboFilter6.Items.Add("Not Containing")
            CboFilter6.Items.Add("Not Starting With")
            CboFilter6.Items.Add("Not Ending With")
            CboValue6.Items.Clear()
            CboValue6.Text = ""

        ElseIf CboField6.SelectedItem.ToString() = "PartyName" Then

            CboFilter6.Items.Clear()
            CboFilter6.Text = ""
            CboFilter6.Items.Add("Equals")
            CboFilter6.Items.Add("Containing")
            CboFilter6.Items.Add("Starting With")
            CboFilter6.Items.Add("Ending With")
            CboFilter6.Items.Add("Not Equals")
            CboFilter6.Items.Add("Not Containing")
            CboFilter6.Items.Add("Not Starting With")
            CboFilter6.Items.Add("Not Ending With")
            CboValue6.Items.Clear()
            CboValue6.Text = ""

        End If

        ' A rebuild that finished normally always ends here with both settings back on.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Row 7 version of the field handler. Voucher types load through LoadVoucherType6.
    ''' </summary>
    Private Sub CboField7_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField7.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Row 7 follows the same order of steps as the other rows, so its condition text and value
        ' text are blank after any of the six known fields is picked.
        If CboField7.SelectedItem.ToString() = "LedgerName" Then

            CboFilter7.Items.Clear()
            CboFilter7.Text = ""
            CboFilter7.Items.Add("Equals")
            CboFilter7.Items.Add("Containing")
            CboFilter7.Items.Add("Starting With")
            CboFilter7.Items.Add("Ending With")
            CboFilter7.Items.Add("Not Equals")
            CboFilter7.Items.Add("Not Containing")
            CboFilter7.Items.Add("Not Starting With")
            CboFilter7.Items.Add("Not Ending With")
            CboValue7.Items.Clear()
            CboValue7.Text = ""
            ' LoadGroupName7 and LoadLedgerName7 both fill CboValue7, so the row shows one kind of
            ' name or the other, never both.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName7()
            Else
                LoadLedgerName7()
            End If

        ElseIf CboField7.SelectedItem.ToString() = "GroupName" Then

            CboFilter7.Items.Clear()
            CboFilter7.Text = ""
            CboFilter7.Items.Add("Equals")
            CboFilter7.Items.Add("Containing")
            CboFilter7.Items.Add("Starting With")
            CboFilter7.Items.Add("Ending With")
            CboFilter7.Items.Add("Not Equals")
            CboFilter7.Items.Add("Not Containing")
            CboFilter7.Items.Add("Not Starting With")
            CboFilter7.Items.Add("Not Ending With")
            CboValue7.Items.Clear()
            CboValue7.Text = ""
            LoadGroupName7()

        ElseIf CboField7.SelectedItem.ToString() = "VoucherTypeName" Then

            CboFilter7.Items.Clear()
            CboFilter7.Text = ""
            CboFilter7.Items.Add("Equals")
            CboFilter7.Items.Add("Containing")
            CboFilter7.Items.Add("Starting With")
            CboFilter7.Items.Add("Ending With")
            CboFilter7.Items.Add("Not Equals")
            CboFilter7.Items.Add("Not Containing")
            CboFilter7.Items.Add("Not Starting With")
            CboFilter7.Items.Add("Not Ending With")
            CboValue7.Items.Clear()
            CboValue7.Text = ""

            LoadVoucherType6()

        ElseIf CboField7.SelectedItem.ToString() = "Amount" Then

            ' Switching row 7 to Amount drops any ledger, group or voucher-type names, because the
            ' value list is cleared and nothing is loaded.
            CboFilter7.Items.Clear()
            CboFilter7.Text = ""
            CboFilter7.Items.Add("Equals")
            CboFilter7.Items.Add("Not Equals")
            CboFilter7.Items.Add("Greater Than")
            CboFilter7.Items.Add("Lesser Than")
            CboValue7.Items.Clear()
            CboValue7.Text = ""
        ElseIf CboField7.SelectedItem.ToString() = "Narration" Then

            CboFilter7.Items.Clear()
            CboFilter7.Text = ""
            CboFilter7.Items.Add("Equals")
            CboFilter7.Items.Add("Containing")
            CboFilter7.Items.Add("Starting With")
            CboFilter7.Items.Add("Ending With")
            CboFilter7.Items.Add("Not Equals")
            CboFilter7.Items.Add("Not Containing")
            CboFilter7.Items.Add("Not Starting With")
            CboFilter7.Items.Add("Not Ending With")
            CboValue7.Items.Clear()
            CboValue7.Text = ""
        ElseIf CboField7.SelectedItem.ToString() = "PartyName" Then

            CboFilter7.Items.Clear()
            CboFilter7.Text = ""
            CboFilter7.Items.Add("Equals")
            CboFilter7.Items.Add("Containing")
            CboFilter7.Items.Add("Starting With")
            CboFilter7.Items.Add("Ending With")
            CboFilter7.Items.Add("Not Equals")
            CboFilter7.Items.Add("Not Containing")
            CboFilter7.Items.Add("Not Starting With")
            CboFilter7.Items.Add("Not Ending With")
            CboValue7.Items.Clear()
            CboValue7.Text = ""

        End If

        ' The restore order is the reverse of the order used at the start. Both settings are on
        ' again before the handler returns.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Row 8 version of the field handler. Voucher types load through LoadVoucherType7.
    ''' </summary>
    Private Sub CboField8_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField8.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Row 8 is the last of the five field handlers and matches on the same six field names as
        ' rows 4 to 7.
        If CboField8.SelectedItem.ToString() = "LedgerName" Then
            CboFilter8.Items.Clear()
            CboFilter8.Text = ""
            CboFilter8.Items.Add("Equals")
            CboFilter8.Items.Add("Containing")
            CboFilter8.Items.Add("Starting With")
            CboFilter8.Items.Add("Ending With")
            CboFilter8.Items.Add("Not Equals")
            CboFilter8.Items.Add("Not Containing")
            CboFilter8.Items.Add("Not Starting With")
            CboFilter8.Items.Add("Not Ending With")
            CboValue8.Items.Clear()
            CboValue8.Text = ""
            ' With the option checked, a LedgerName field in row 8 is offered group names from
            ' LoadGroupName8, the same loader used by the GroupName branch below.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName8()
            Else
                LoadLedgerName8()
            End If

        ElseIf CboField8.SelectedItem.ToString() = "GroupName" Then

            CboFilter8.Items.Clear()
            CboFilter8.Text = ""
            CboFilter8.Items.Add("Equals")
            CboFilter8.Items.Add("Containing")
            CboFilter8.Items.Add("Starting With")
            CboFilter8.Items.Add("Ending With")
            CboFilter8.Items.Add("Not Equals")
            CboFilter8.Items.Add("Not Containing")
            CboFilter8.Items.Add("Not Starting With")
            CboFilter8.Items.Add("Not Ending With")
            CboValue8.Items.Clear()
            CboValue8.Text = ""
            ' GroupName in row 8 always calls LoadGroupName8, whatever the option's state.
            LoadGroupName8()

        ElseIf CboField8.SelectedItem.ToString() = "VoucherTypeName" Then

            CboFilter8.Items.Clear()
            CboFilter8.Text = ""
            CboFilter8.Items.Add("Equals")
            CboFilter8.Items.Add("Containing")
            CboFilter8.Items.Add("Starting With")
            CboFilter8.Items.Add("Ending With")
            CboFilter8.Items.Add("Not Equals")
            CboFilter8.Items.Add("Not Containing")
            CboFilter8.Items.Add("Not Starting With")
            CboFilter8.Items.Add("Not Ending With")
            CboValue8.Items.Clear()
            CboValue8.Text = ""

            LoadVoucherType7()

        ElseIf CboField8.SelectedItem.ToString() = "Amount" Then

            ' Row 8 gets the same four comparisons as the other rows, in the same order, so every
            ' Amount row lists its conditions alike.
            CboFilter8.Items.Clear()
            CboFilter8.Text = ""
            CboFilter8.Items.Add("Equals")
            CboFilter8.Items.Add("Not Equals")
            CboFilter8.Items.Add("Greater Than")
            CboFilter8.Items.Add("Lesser Than")
            CboValue8.Items.Clear()
            CboValue8.Text = ""
        ElseIf CboField8.SelectedItem.ToString() = "Narration" Then

            CboFilter8.Items.Clear()
            CboFilter8.Text = ""
            CboFilter8.Items.Add("Equals")
            CboFilter8.Items.Add("Containing")
            CboFilter8.Items.Add("Starting With")
            CboFilter8.Items.Add("Ending With")
            CboFilter8.Items.Add("Not Equals")
            CboFilter8.Items.Add("Not Containing")
            CboFilter8.Items.Add("Not Starting With")
            CboFilter8.Items.Add("Not Ending With")
            CboValue8.Items.Clear()
            CboValue8.Text = ""
        ElseIf CboField8.SelectedItem.ToString() = "PartyName" Then

            CboFilter8.Items.Clear()
            CboFilter8.Text = ""
            CboFilter8.Items.Add("Equals")
            CboFilter8.Items.Add("Containing")
            CboFilter8.Items.Add("Starting With")
            CboFilter8.Items.Add("Ending With")
            CboFilter8.Items.Add("Not Equals")
            CboFilter8.Items.Add("Not Containing")
            CboFilter8.Items.Add("Not Starting With")
            CboFilter8.Items.Add("Not Ending With")
            CboValue8.Items.Clear()
            CboValue8.Text = ""
        End If

        ' Reached on every branch that finishes without an exception, including a field text that
        ' matched no branch.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so LoadGroup runs for each. Any
    ''' exception it raises is caught here and shown in a message box.
    ''' </summary>
    Private Sub Rb_CondGroup_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_CondGroup.CheckedChanged
        Try
            ' Whatever LoadGroup does runs once for each change of the option, so one click that
            ' checks it runs it once.
            LoadGroup()
        Catch ex As Exception
            ' Only the message text is shown. The option keeps its new checked state even when
            ' LoadGroup fails.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel closes the dialog and empties the shared query string, so no filter built here is
    ''' left in GlobalVariable1.Qry.
    ''' </summary>
    Private Sub buttonCancel_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles buttonCancel.Click
        ' Qry is emptied however the dialog was closed by this button, so code that reads it
        ' afterwards finds an empty string.
        Me.Close()
        ' The assignment still runs after Close, because Close does not end this handler.
        GlobalVariable1.Qry = ""
    End Sub
End Class
