''' <summary>
''' Lets the user tick which voucher-group fields to display and turns each ticked label into a
''' field expression of the form "$Field as [Alias]", appended to the shared TCAAT_DisplayFldList.
''' Load fills the checklist with fixed labels, OK maps every checked label to its expression and
''' closes, Cancel closes without touching the list, and the Select All box toggles every item
''' through the SelectAll and UnSelectAll helpers. The labels added on load must match, character
''' for character, the strings compared in the OK handler, or a ticked item is silently skipped.
''' </summary>
Public Class Frm_DisplayFields_VoucherGroup

    ''' <summary>
    ''' Clearing first keeps the checklist from collecting repeated labels if Load runs more than
    ''' once on the same instance.
    ''' </summary>
    Private Sub Frm_DisplayFields_VoucherGroup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The order of these Add calls sets the display order, and CheckedItems follows it, so
            ' it also sets the order in which expressions are appended.
            Chk_DisplayFlds.Items.Clear()
            Chk_DisplayFlds.Items.Add("Name")
            Chk_DisplayFlds.Items.Add("Parent")
            Chk_DisplayFlds.Items.Add("Primary Group")
            Chk_DisplayFlds.Items.Add("Grand Parent")
            Chk_DisplayFlds.Items.Add("Opening Balance")
            Chk_DisplayFlds.Items.Add("Closing Balance")
            Chk_DisplayFlds.Items.Add("Debit Opening Balance")
            Chk_DisplayFlds.Items.Add("Debit Totals")
            Chk_DisplayFlds.Items.Add("Debit Closing Balance")
            Chk_DisplayFlds.Items.Add("Credit Opening Balance")
            Chk_DisplayFlds.Items.Add("Credit Totals")
            Chk_DisplayFlds.Items.Add("Credit Closing Balance")
            Chk_DisplayFlds.Items.Add("Overdue Bills")
            Chk_DisplayFlds.Items.Add("Cash InFlow")
            Chk_DisplayFlds.Items.Add("Cash OutFlow")
            Chk_DisplayFlds.Items.Add("This Year Balance")
            Chk_DisplayFlds.Items.Add("Previous Year Balance")
            Chk_DisplayFlds.Items.Add("This Quarter Balance")
            Chk_DisplayFlds.Items.Add("Previous Quarter Balance")
            Chk_DisplayFlds.Items.Add("Created On")
            Chk_DisplayFlds.Items.Add("Created By")
            Chk_DisplayFlds.Items.Add("Altered On")
            Chk_DisplayFlds.Items.Add("Altered By")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' TCAAT_DisplayFldList is only appended to here, never cleared, so whatever it already held
    ''' stays ahead of the new entries.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Try
            ' Example: with "Parent" and "Debit Totals" ticked, the loop appends "$Parent as
            ' [Parent]" and then "$_DebitTotals as [Debit Totals]". With nothing ticked the loop
            ' does not run and the list is unchanged.
            For i As Integer = 0 To Me.Chk_DisplayFlds.CheckedItems.Count - 1
                ' Each branch compares against the exact label text added in Load, and a checked
                ' label that matches no branch adds nothing.
                If Chk_DisplayFlds.CheckedItems(i).ToString = "Name" Then
                    TCAAT_DisplayFldList.Add("$Name as [Name]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Parent" Then
                    TCAAT_DisplayFldList.Add("$Parent as [Parent]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Primary Group" Then
                    TCAAT_DisplayFldList.Add("$_PrimaryGroup as [Primary Group]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Grand Parent" Then
                    TCAAT_DisplayFldList.Add("$_GrandParent as [Grand Parent]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Opening Balance" Then
                    TCAAT_DisplayFldList.Add("$_OpeningBalance as [Opening Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Closing Balance" Then
                    TCAAT_DisplayFldList.Add("$_ClosingBalance as [Closing Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Debit Opening Balance" Then
                    TCAAT_DisplayFldList.Add("$_DebitOpeningBalance as [Debit Opening Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Debit Totals" Then
                    TCAAT_DisplayFldList.Add("$_DebitTotals as [Debit Totals]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Debit Closing Balance" Then
                    TCAAT_DisplayFldList.Add("$_DebitClosingBalance as [Debit Closing Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Credit Opening Balance" Then
                    TCAAT_DisplayFldList.Add("$_CreditOpeningBalance as [Credit Opening Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Credit Totals" Then
                    TCAAT_DisplayFldList.Add("$_CreditTotals as [Credit Totals]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Credit Closing Balance" Then
                    TCAAT_DisplayFldList.Add("$_CreditClosingBalance as [Credit Closing Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Overdue Bills" Then
                    TCAAT_DisplayFldList.Add("$_OverdueBills as [Overdue Bills]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Cash InFlow" Then
                    TCAAT_DisplayFldList.Add("$_CashInFlow as [Cash InFlow]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Cash OutFlow" Then
                    TCAAT_DisplayFldList.Add("$_CashOutFlow as [Cash OutFlow]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "This Year Balance" Then
                    TCAAT_DisplayFldList.Add("$_ThisYearBalance as [This Year Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Previous Year Balance" Then
                    TCAAT_DisplayFldList.Add("$_PrevYearBalance as [Previous Year Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "This Quarter Balance" Then
                    TCAAT_DisplayFldList.Add("$_ThisQuarterBalance as [This Quarter Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Previous Quarter Balance" Then
                    TCAAT_DisplayFldList.Add("$_PrevQuarterBalance as [Previous Quarter Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Created On" Then
                    TCAAT_DisplayFldList.Add("$CreatedDate as [CreatedDate]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Created By" Then
                    TCAAT_DisplayFldList.Add("$CreatedBy as [CreatedBy]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Altered On" Then
                    TCAAT_DisplayFldList.Add("$AlteredOn as [AlteredOn]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Altered By" Then
                    TCAAT_DisplayFldList.Add("$AlteredBy as [AlteredBy]")
                End If
            Next
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without reading the checklist, so the shared field list is left exactly as it was.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ticking the box applies SelectAll to the checklist and unticking it applies UnSelectAll;
    ''' this runs only when the box changes state, not when single items are checked by hand.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_DisplayFlds)
        Else
            UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub
End Class
