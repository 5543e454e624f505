''' <summary>
''' Lets the user pick group columns from a checklist and, on OK, appends one field expression per
''' checked label to the shared TCAAT_DisplayFldList, aliasing each with the label text in square
''' brackets. Load supplies the labels, the OK handler maps them back by exact string match, and the
''' select-all box hands the checklist to SelectAll or UnSelectAll. Cancel closes with the shared
''' list untouched.
''' </summary>
Public Class Frm_DisplayFields_GroupConfig

    Private Sub Frm_DisplayFields_GroupConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Clearing before adding keeps the thirteen labels from doubling; a failure while
            ' filling is caught and ignored, leaving a partial checklist.
            Chk_DisplayFlds.Items.Clear()
            ' Each text here must equal a string tested in Btn_OK_Click, character for character,
            ' including the differing capitalisation of "Is Bill-Wise On" and "Has Bill-wise".
            Chk_DisplayFlds.Items.Add("Name")
            Chk_DisplayFlds.Items.Add("Parent")
            Chk_DisplayFlds.Items.Add("Primary Group")
            Chk_DisplayFlds.Items.Add("Is Bill-Wise On")
            Chk_DisplayFlds.Items.Add("Is Cost Centres On")
            Chk_DisplayFlds.Items.Add("Is Sub-Ledger")
            Chk_DisplayFlds.Items.Add("Is Revenue")
            Chk_DisplayFlds.Items.Add("Affects Gross Profit")
            Chk_DisplayFlds.Items.Add("Is Deemed Positive")
            Chk_DisplayFlds.Items.Add("Track Negative Balances")
            Chk_DisplayFlds.Items.Add("Is Reserved")
            Chk_DisplayFlds.Items.Add("Has Bill-wise")
            Chk_DisplayFlds.Items.Add("Has Cost Centres")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Try
            ' Checked items are visited in checklist order and appended after anything already in
            ' TCAAT_DisplayFldList; checking Is Revenue and Name adds "$Name as [Name]" then
            ' "$IsRevenue as [Is Revenue]".
            For i = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                ' Only the first matching branch runs, so each checked label contributes at most
                ' one expression, and an unmatched label contributes none.
                If Chk_DisplayFlds.CheckedItems(i).ToString = "Name" Then
                    TCAAT_DisplayFldList.Add("$Name as [Name]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Parent" Then
                    TCAAT_DisplayFldList.Add("$Parent as [Parent]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Primary Group" Then
                    TCAAT_DisplayFldList.Add("$_PrimaryGroup as [Primary Group]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Bill-Wise On" Then
                    TCAAT_DisplayFldList.Add("$IsBillWiseOn as [Is Bill-Wise On]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Cost Centres On" Then
                    TCAAT_DisplayFldList.Add("$IsCostCentresOn as [Is Cost Centres On]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Sub-Ledger" Then
                    TCAAT_DisplayFldList.Add("$IsSubLedger as [Is Sub-Ledger]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Revenue" Then
                    TCAAT_DisplayFldList.Add("$IsRevenue as [Is Revenue]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Affects Gross Profit" Then
                    TCAAT_DisplayFldList.Add("$AffectsGrossProfit as [Affects Gross Profit]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Deemed Positive" Then
                    TCAAT_DisplayFldList.Add("$IsDeemedPositive as [Is Deemed Positive]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Track Negative Balances" Then
                    TCAAT_DisplayFldList.Add("$TrackNegativeBalances as [Track Negative Balances]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Reserved" Then
                    TCAAT_DisplayFldList.Add("$_IsReserved as [Is Reserved]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Has Bill-wise" Then
                    TCAAT_DisplayFldList.Add("$_HasBillwise as [Has Bill-wise]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Has Cost Centres" Then
                    TCAAT_DisplayFldList.Add("$_HasCostCentres as [Has Cost Centres]")
                End If
            Next
        Catch ex As Exception

        End Try
        ' Closes whether or not the loop finished, keeping any expressions already added.
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        ' Adds nothing to TCAAT_DisplayFldList.
        Me.Close()
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' Both branches act on the entire checklist; which helper runs follows only the box's
        ' state after the change.
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_DisplayFlds)
        Else
            UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub

End Class
