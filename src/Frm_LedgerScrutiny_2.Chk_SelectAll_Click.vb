' One checkbox acts as a master switch over a fixed set of twenty-two report-option checkboxes on
' this form. Its single click handler copies the master's new checked state onto every one of them
' and changes nothing else.
Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bound to Click rather than CheckedChanged, so this runs on a user click or PerformClick. By
    ''' then the box has already toggled, so Checked holds the new state.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        ' Checking the master sets all twenty-two boxes true, and the Else branch clears the same
        ' twenty-two, so a box added to one branch must also be added to the other.
        If Chk_SelectAll.Checked = True Then
            Chk_CustomerWithoutGSTNo.Checked = True
            Chk_SellerWithoutGSTNo.Checked = True
            Chk_ExpenseVchWithGST.Checked = True
            Chk_ExpenseVchWithoutGST.Checked = True
            Chk_IncomeVchwithGST.Checked = True
            Chk_IncomeVchwithoutGST.Checked = True

            Chk_ExpenseVchwithTDS.Checked = True
            Chk_ExpenseVchwithoutTDS.Checked = True

            Chk_CashRctGr10k.Checked = True
            Chk_CashRctGr2L.Checked = True
            Chk_CashPymtGr10k.Checked = True
            Chk_CashPymtGr2L.Checked = True

            Chk_AdvanceFromCustomer.Checked = True
            Chk_AdvanceToSuppliers.Checked = True
            Chk_AdvanceToStaff.Checked = True
            Chk_CusSupWithDupGSTNo.Checked = True

            Chk_Monthly_SalesBy_SalesType.Checked = True
            Chk_Monthly_SalesBy_ProductType.Checked = True
            Chk_Monthly_PurchaseBy_PurchaseType.Checked = True
            Chk_Monthly_PurchaseBy_ProductType.Checked = True
            Chk_Monthly_BreakupIncomeLedgers.Checked = True
            Chk_Monthly_BreakupExpenseLedgers.Checked = True
        Else
            ' Setting Checked in code raises each box's CheckedChanged event but not its Click
            ' event, so this handler does not re-enter through the child boxes.
            Chk_CustomerWithoutGSTNo.Checked = False
            Chk_SellerWithoutGSTNo.Checked = False
            Chk_ExpenseVchWithGST.Checked = False
            Chk_ExpenseVchWithoutGST.Checked = False
            Chk_IncomeVchwithGST.Checked = False
            Chk_IncomeVchwithoutGST.Checked = False

            Chk_ExpenseVchwithTDS.Checked = False
            Chk_ExpenseVchwithoutTDS.Checked = False
            Chk_CashRctGr10k.Checked = False
            Chk_CashRctGr2L.Checked = False
            Chk_CashPymtGr10k.Checked = False
            Chk_CashPymtGr2L.Checked = False

            Chk_AdvanceFromCustomer.Checked = False
            Chk_AdvanceToSuppliers.Checked = False
            Chk_AdvanceToStaff.Checked = False
            Chk_CusSupWithDupGSTNo.Checked = False

            Chk_Monthly_SalesBy_SalesType.Checked = False
            Chk_Monthly_SalesBy_ProductType.Checked = False
            Chk_Monthly_PurchaseBy_PurchaseType.Checked = False
            Chk_Monthly_PurchaseBy_ProductType.Checked = False
            Chk_Monthly_BreakupIncomeLedgers.Checked = False
            Chk_Monthly_BreakupExpenseLedgers.Checked = False
        End If
    End Sub

End Class
