''' <summary>
''' Offers a checklist of group columns and, on OK, turns each checked label into a field expression
''' aliased by that same label, appending it to the shared TCAAT_DisplayFldList before the form
''' closes. Load fills the checklist, the OK handler reads the checked labels back by their exact
''' text, and the select-all box passes the whole checklist to SelectAll or UnSelectAll. Cancel
''' closes without touching the shared list, so the caller sees no new entries.
''' </summary>
Public Class Frm_DisplayFields_ExpLedger

    Private Sub Frm_DisplayFields_ExpLedger_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Clearing first keeps the checklist at exactly these thirteen labels even if loading
            ' runs again; any error while filling is swallowed, which can leave only part of the
            ' list shown.
            Chk_DisplayFlds.Items.Clear()
            ' These label texts are the keys Btn_OK_Click compares against, so a label changed
            ' here needs the same change there, or the item still shows but adds nothing.
            Chk_DisplayFlds.Items.Add("Ledger Name")
            Chk_DisplayFlds.Items.Add("Parent Group")
            Chk_DisplayFlds.Items.Add("Primary Group")
            Chk_DisplayFlds.Items.Add("Opening Balance")
            Chk_DisplayFlds.Items.Add("Closing Balance")
            Chk_DisplayFlds.Items.Add("This Year Balance")
            Chk_DisplayFlds.Items.Add("Prev. Year Balance")
            Chk_DisplayFlds.Items.Add("This Quarter Balance")
            Chk_DisplayFlds.Items.Add("Prev. Quarter Balance")
            Chk_DisplayFlds.Items.Add("Altered On")
            Chk_DisplayFlds.Items.Add("Is Bill-Wise On")
            Chk_DisplayFlds.Items.Add("Is CostCentres On")
            Chk_DisplayFlds.Items.Add("Is TDS Expense")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Try
            ' CheckedItems follows the items' order in the checklist rather than click order, and
            ' nothing clears TCAAT_DisplayFldList first, so earlier entries stay ahead; checking
            ' Closing Balance and then Ledger Name appends "$Name as [Ledger Name]" before
            ' "$_ClosingBalance as [Closing Balance]".
            For i = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                ' Each checked label matches at most one branch; a label with no branch falls
                ' through and adds nothing.
                If Chk_DisplayFlds.CheckedItems(i).ToString = "Ledger Name" Then
                    TCAAT_DisplayFldList.Add("$Name as [Ledger Name]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Parent Group" Then
                    TCAAT_DisplayFldList.Add("$Parent as [Parent Group]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Primary Group" Then
                    TCAAT_DisplayFldList.Add("$_PrimaryGroup as [Primary Group]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Opening Balance" Then
                    TCAAT_DisplayFldList.Add("$OpeningBalance as [Opening Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Closing Balance" Then
                    TCAAT_DisplayFldList.Add("$_ClosingBalance as [Closing Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "This Year Balance" Then
                    TCAAT_DisplayFldList.Add("$_ThisYearBalance as [This Year Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Prev. Year Balance" Then
                    TCAAT_DisplayFldList.Add("$_PrevYearBalance as [Prev. Year Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "This Quarter Balance" Then
                    TCAAT_DisplayFldList.Add("$_ThisQuarterBalance as [This Quarter Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Prev. Quarter Balance" Then
                    TCAAT_DisplayFldList.Add("$_PrevQuarterBalance as [Prev. Quarter Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Altered On" Then
                    TCAAT_DisplayFldList.Add("$AlteredOn as [Altered On]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Bill-Wise On" Then
                    TCAAT_DisplayFldList.Add("$IsBillWiseOn as [Is Bill-Wise On]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is CostCentres On" Then
                    TCAAT_DisplayFldList.Add("$IsCostCentresOn as [Is CostCentres On]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is TDS Expense" Then
                    TCAAT_DisplayFldList.Add("$IsTDSExpense as [Is TDS Expense]")
                End If
            Next
        Catch ex As Exception

        End Try
        ' Reached even after a swallowed error, so whatever expressions were appended before the
        ' failure stay in the shared list.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaves TCAAT_DisplayFldList as it was.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' The helper chosen depends only on the box's new state, and both receive the whole
        ' checklist.
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_DisplayFlds)
        Else
            UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub

End Class
