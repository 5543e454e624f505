' Keeps the purchase register report options in line with the chosen layout. Column-wise output
' turns on the supplier, quantity, rate and item value options and unlocks them and the
' accounting/inventory group. Row-wise output clears and locks the item-level options.
' Selected-ledgers output clears details and locks the group.
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_SelectedLedgers As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_AccountingInventory As System.Windows.Forms.GroupBox

    Private Sub Rb_Details_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Rb_ColumnWise_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_ColumnWise.Checked = True Then
            ' Column-wise output needs inventory data, so it is refused when
            ' InventoryEnabledStatus is exactly "No".
            If InventoryEnabledStatus = "No" Then
                MessageBox.Show("Active tally company does not have inventory related details. Please select Accounting option to generate report without inventory.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Falls back to row-wise so that no inventory layout stays selected.
                Rb_RowWise.Checked = True
            Else
                Rb_Details.Checked = True
                Chk_SupplierName.Checked = True
                Chk_QuantityDetails.Checked = True
                Chk_QuantityDetails.Enabled = True
                Chk_RateDetails.Checked = True
                Chk_RateDetails.Enabled = True
                Chk_ItemValue.Checked = True
                Chk_ItemValue.Enabled = True
                Grp_AccountingInventory.Enabled = True
            End If
        ElseIf Rb_RowWise.Checked = True Then
            ' Row-wise output keeps details on but clears and locks quantity, rate and value, so
            ' they cannot be requested here.
            Rb_Details.Checked = True
            Chk_QuantityDetails.Checked = False
            Chk_QuantityDetails.Enabled = False
            Chk_RateDetails.Checked = False
            Chk_RateDetails.Enabled = False
            Chk_ItemValue.Checked = False
            Chk_ItemValue.Enabled = False
            Grp_AccountingInventory.Enabled = False
        ElseIf Rb_SelectedLedgers.Checked = True Then
            ' Selected-ledgers output turns details off instead.
            Rb_Details.Checked = False
            Grp_AccountingInventory.Enabled = False
        End If
    End Sub
End Class
