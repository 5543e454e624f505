''' <summary>
''' Offers ledger fields as a checklist. When OK is pressed, each checked field becomes a field
''' expression with a bracketed display name, appended to the shared TCAAT_DisplayFldList. Load
''' fills the checklist, the Select All box changes all its checks together, and the OK handler
''' translates the checked items in the order they appear. OK and Cancel both close the form, but
''' only OK adds entries. Nothing here clears the shared list, so new entries follow whatever it
''' already holds.
''' </summary>
Public Class Frm_DisplayFields_ListOfLedgers
    ''' <summary>
    ''' Each label added here must match a string literal compared in Btn_OK_Click exactly, since a
    ''' checked label with no matching branch adds nothing.
    ''' </summary>
    Private Sub Frm_DisplayFields_ListOfLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Clearing first means the checklist holds only the seventeen labels below, whatever
            ' items it held before.
            Chk_DisplayFlds.Items.Clear()
            Chk_DisplayFlds.Items.Add("Name")
            Chk_DisplayFlds.Items.Add("Parent")
            Chk_DisplayFlds.Items.Add("Primary Group")
            Chk_DisplayFlds.Items.Add("Opening Balance")
            Chk_DisplayFlds.Items.Add("Closing Balance")
            Chk_DisplayFlds.Items.Add("On Account Value")
            Chk_DisplayFlds.Items.Add("Cash InFlow")
            Chk_DisplayFlds.Items.Add("Cash OutFlow")
            Chk_DisplayFlds.Items.Add("This Year Balance")
            Chk_DisplayFlds.Items.Add("Previous Year Balance")
            Chk_DisplayFlds.Items.Add("This Quarter Balance")
            Chk_DisplayFlds.Items.Add("Previous Quarter Balance")
            Chk_DisplayFlds.Items.Add("Altered On")
            Chk_DisplayFlds.Items.Add("Altered By")
            Chk_DisplayFlds.Items.Add("Credit Limit")
            Chk_DisplayFlds.Items.Add("Created On")
            Chk_DisplayFlds.Items.Add("Created By")

        Catch ex As Exception

        End Try
    End Sub


    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Try
            ' CheckedItems holds only the checked entries, in list order. For example, checking
            ' Parent and Credit Limit appends "$Parent as [Parent]" and then "$CreditLimit as
            ' [Credit Limit]".
            For i = 0 To Chk_DisplayFlds.CheckedItems.Count - 1 Step 1
                If Chk_DisplayFlds.CheckedItems(i).ToString = "Name" Then
                    ' Each entry is a field expression, then "as", then a bracketed display name.
                    ' The bracketed name is written separately from the checkbox label, so Created
                    ' On yields [Create Date].
                    TCAAT_DisplayFldList.Add("$Name as [Name]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Parent" Then
                    TCAAT_DisplayFldList.Add("$Parent as [Parent]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Primary Group" Then
                    TCAAT_DisplayFldList.Add("$_PrimaryGroup as [Primary Group]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Opening Balance" Then
                    TCAAT_DisplayFldList.Add("$OpeningBalance as [Opening Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Closing Balance" Then
                    TCAAT_DisplayFldList.Add("$_ClosingBalance as [Closing Balance]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "On Account Value" Then
                    TCAAT_DisplayFldList.Add("$_OnAccountValue as [On Account Value]")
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
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Altered On" Then
                    TCAAT_DisplayFldList.Add("$AlteredOn as [Altered On]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Altered By" Then
                    TCAAT_DisplayFldList.Add("$AlteredBy as [Alter By]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Credit Limit" Then
                    TCAAT_DisplayFldList.Add("$CreditLimit as [Credit Limit]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Created On" Then
                    TCAAT_DisplayFldList.Add("$CreatedDate as [Create Date]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Created By" Then
                    TCAAT_DisplayFldList.Add("$CreatedBy as [Created By]")
                End If
            Next
        Catch ex As Exception

        End Try
        ' The close sits after the Try block, so the form closes even if an exception ends the
        ' loop early. Any entries appended before that point stay in the list.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing here leaves TCAAT_DisplayFldList as it was.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' The checklist follows the Select All box: checking it calls SelectAll on
        ' Chk_DisplayFlds, and unchecking it calls UnSelectAll.
        If Chk_SelectAll.Checked Then
            Call SelectAll(Chk_DisplayFlds)
        Else
            Call UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub
End Class
