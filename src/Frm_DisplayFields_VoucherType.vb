''' <summary>
''' Lets the user choose which voucher type fields to show, and turns each chosen label into a field
''' expression of the form "$Field as [Label]". When the form loads, it fills a checked list with
''' thirteen fixed labels. OK walks the checked labels, appends the matching expressions to the
''' shared TCAAT_DisplayFldList, and then closes the form. Cancel closes without touching that list,
''' and the select-all checkbox passes the whole checked list to SelectAll or UnSelectAll. The
''' labels added on load must match the strings tested on OK character for character, because a
''' label with no matching branch adds nothing.
''' </summary>
Public Class Frm_DisplayFields_VoucherType

    Private Sub Frm_DisplayFields_VoucherType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Clearing first means the list holds only these labels, in this order, each time the
            ' form loads.
            Chk_DisplayFlds.Items.Clear()
            Chk_DisplayFlds.Items.Add("Name")
            Chk_DisplayFlds.Items.Add("Parent")
            Chk_DisplayFlds.Items.Add("Mailing Name")
            Chk_DisplayFlds.Items.Add("Numbering Method")
            Chk_DisplayFlds.Items.Add("Last Number")
            Chk_DisplayFlds.Items.Add("Affects Stock")
            Chk_DisplayFlds.Items.Add("As Mfg Journal")
            Chk_DisplayFlds.Items.Add("Is Tax Invoice")
            Chk_DisplayFlds.Items.Add("Use For Excise Trader Invoice")
            Chk_DisplayFlds.Items.Add("Use For Excise")
            Chk_DisplayFlds.Items.Add("Beginning Number")
            Chk_DisplayFlds.Items.Add("Total Vouchers")
            Chk_DisplayFlds.Items.Add("Cancelled Vouchers")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Try
            ' CheckedItems is read in list order, so expressions are appended in the order the
            ' labels appear. For example, checking "Last Number" and then "Name" still adds the
            ' Name expression first. The shared list is not cleared here, so entries already in it
            ' stay ahead of the new ones.
            For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                If Chk_DisplayFlds.CheckedItems(i).ToString = "Name" Then
                    TCAAT_DisplayFldList.Add("$Name as [Name]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Parent" Then
                    TCAAT_DisplayFldList.Add("$Parent as [Parent]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Mailing Name" Then
                    TCAAT_DisplayFldList.Add("$MailingName as [Mailing Name]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Numbering Method" Then
                    TCAAT_DisplayFldList.Add("$NumberingMethod as [Numbering Method]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Last Number" Then
                    TCAAT_DisplayFldList.Add("$LastNumber as [Last Number]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Affects Stock" Then
                    TCAAT_DisplayFldList.Add("$AffectsStock as [Affects Stock]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "As Mfg Journal" Then
                    TCAAT_DisplayFldList.Add("$AsMfgJrnl as [As Mfg Journal]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Is Tax Invoice" Then
                    TCAAT_DisplayFldList.Add("$IsTaxInvoice as [Is Tax Invoice]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Use For Excise Trader Invoice" Then
                    TCAAT_DisplayFldList.Add("$UseForExciseTraderInvoice as [Use For Excise Trader Invoice]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Use For Excise" Then
                    TCAAT_DisplayFldList.Add("$UseForExcise as [Use For Excise]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Beginning Number" Then
                    TCAAT_DisplayFldList.Add("$BeginningNumber as [Beginning Number]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Total Vouchers" Then
                    TCAAT_DisplayFldList.Add("$_TotalVouchers as [Total Vouchers]")
                ElseIf Chk_DisplayFlds.CheckedItems(i).ToString = "Cancelled Vouchers" Then
                    TCAAT_DisplayFldList.Add("$_CancelledVouchers as [Cancelled Vouchers]")

                End If
            Next
        Catch ex As Exception

        End Try

        ' This runs after the Try block, so the form closes even when the loop fails part way,
        ' keeping any expressions appended before the failure.
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_DisplayFlds)
        Else
            UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub
End Class
