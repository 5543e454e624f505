' Keeps the form's report option check boxes in step with the select-all box, so one click ticks
' or clears all 24 of them. The handler copies the select-all box's new Checked value onto each
' option box, one assignment per box in each branch. Setting Checked from code raises no Click
' event on those boxes.
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets a handler bind to these boxes' events through a Handles clause; both boxes
    ''' are also driven by the select-all handler below.
    ''' </summary>
    Friend WithEvents Chk_Stock_Group As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_RevenueLedgers As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' With the default AutoCheck, the box has already toggled when Click fires, so Checked holds
    ''' the state the user just chose.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            ' Each option box is named explicitly, so a box added to the form follows select-all
            ' only if it is added to both branches.
            Chk_Acc_Ledgers.Checked = True
            Chk_Acc_Groups.Checked = True
            Chk_Acc_Voucher.Checked = True
            Chk_Acc_GroupSummary.Checked = True
            Chk_Acc_ExpenseLedgers.Checked = True
            Chk_GST_RelatedLedgers.Checked = True
            Chk_RevenueLedgers.Checked = True
            Chk_Inv_Godowns.Checked = True
            Chk_Inv_StackItems.Checked = True
            Chk_Inv_ItemMovementAnalysis.Checked = True
            Chk_Inv_PriceList.Checked = True
            Chk_Inv_CategoryAnalysis.Checked = True
            Chk_Inv_GrpSummary.Checked = True
            Chk_Inv_StockGroupItem.Checked = True
            Chk_Stock_Group.Checked = True
            Chk_Cost_CostBreakup.Checked = True
            Chk_Cost_LedgerCostBreakup.Checked = True
            Chk_Cost_CostCategory.Checked = True
            Chk_Cost_CategorySum.Checked = True
            Chk_Compli_ITClassification.Checked = True
            Chk_Compli_TDSRates.Checked = True
            Chk_Payroll_PTComputation.Checked = True
            Chk_Payroll_Employee.Checked = True
            Chk_Payroll_PayInfo.Checked = True

        Else
            ' This list matches the ticking branch one for one and in the same order, so clearing
            ' undoes exactly what ticking set.
            Chk_Acc_Ledgers.Checked = False
            Chk_Acc_Groups.Checked = False
            Chk_Acc_Voucher.Checked = False
            Chk_Acc_GroupSummary.Checked = False
            Chk_Acc_ExpenseLedgers.Checked = False
            Chk_GST_RelatedLedgers.Checked = False
            Chk_RevenueLedgers.Checked = False
            Chk_Inv_Godowns.Checked = False
            Chk_Inv_StackItems.Checked = False
            Chk_Inv_ItemMovementAnalysis.Checked = False
            Chk_Inv_PriceList.Checked = False
            Chk_Inv_CategoryAnalysis.Checked = False
            Chk_Inv_GrpSummary.Checked = False
            Chk_Inv_StockGroupItem.Checked = False
            Chk_Stock_Group.Checked = False
            Chk_Cost_CostBreakup.Checked = False
            Chk_Cost_LedgerCostBreakup.Checked = False
            Chk_Cost_CostCategory.Checked = False
            Chk_Cost_CategorySum.Checked = False
            Chk_Compli_ITClassification.Checked = False
            Chk_Compli_TDSRates.Checked = False
            Chk_Payroll_PTComputation.Checked = False
            Chk_Payroll_Employee.Checked = False
            Chk_Payroll_PayInfo.Checked = False
        End If
    End Sub

End Class
