' Keeps the report-selection checkboxes on this form in step with the master Chk_SelectAll box.
' Its click handler reads the master's state after the click has flipped it, then copies that
' state to every listed box. One click therefore ticks or clears the whole set. Boxes not named in
' the handler keep whatever state they had.
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handler is wired to Click rather than CheckedChanged, so the cascade runs only on a user
    ''' click or PerformClick. Assigning Chk_SelectAll.Checked in code does not raise Click, so it
    ''' leaves the other boxes untouched. By the time Click fires, an auto-checking box has already
    ''' toggled, so Checked holds the new state.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.Click
        ' Both branches must name the same boxes. A box added only to the True list would be
        ' ticked by select-all but never cleared by deselect-all. As written, each branch sets the
        ' same 38 boxes.
        If Chk_SelectAll.Checked = True Then
            ' Each assignment raises that box's CheckedChanged event only if its value actually
            ' changes. Setting Checked from code does not raise the box's own Click event.
            Chk_CustomerWithBillWiseNo.Checked = True
            Chk_SuppliersWithBillWiseNo.Checked = True
            Chk_Debtors_OBAndCashInOutFlow.Checked = True
            Chk_PrepaidExpensesOB.Checked = True
            Chk_Balance_CapitalWorkPro.Checked = True
            Chk_CreditorsBillWiseOutstanding.Checked = True
            Chk_CreditorsPartyBillWiseOutstanding.Checked = True
            Chk_CustomersSuppliersWithDuplicates.Checked = True
            Chk_CashLedgerReceiptNature.Checked = True
            Chk_CashLedgerPaymentNature.Checked = True
            Chk_LongPendingStaffAdvances.Checked = True
            Chk_LoansRepayments.Checked = True
            Chk_InterestLatefee.Checked = True
            Chk_TDSLiabilityDuringYear.Checked = True
            Chk_VchrWithNoNarrations.Checked = True
            Chk_FixedAssetsSoldDuringYear.Checked = True
            Chk_FixedAssetsPurchasedDuringYear.Checked = True
            Chk_LongPendingSalaryPayable.Checked = True
            Chk_BadDebts.Checked = True
            Chk_SalesTransAccteJV.Checked = True
            Chk_VchHavingSuspenseAccount.Checked = True
            Chk_FixedAssetAdditionsValue.Checked = True
            Chk_Receipts_CashBankTrans.Checked = True
            Chk_Payments_CashBankTrans.Checked = True
            Chk_CreditsCapitalAccountWithoutCash.Checked = True
            Chk_CashTransUnderUnsecuredLoan.Checked = True
            Chk_IncomeReceivedCash.Checked = True
            Chk_DebtorsHavingSmallBal.Checked = True
            Chk_CreditorsHavingSmallBal.Checked = True
            Chk_VchDebtorsHavingJvEntries.Checked = True
            Chk_VchCreditorsHavingJvEntries.Checked = True
            Chk_GSTLiabilityDuringYear.Checked = True
            Chk_CashCrInCapitalAccount.Checked = True
            Chk_FixedAssetHavingCash.Checked = True
            Chk_InvestmentAcctHavingCash.Checked = True
            Chk_AdvanceFromCustomers.Checked = True
            Chk_PrepaidExpenses_BillWise.Checked = True
            Chk_ExpensesPaidThroughCash.Checked = True
        Else
            Chk_CustomerWithBillWiseNo.Checked = False
            Chk_SuppliersWithBillWiseNo.Checked = False
            Chk_Debtors_OBAndCashInOutFlow.Checked = False
            Chk_PrepaidExpensesOB.Checked = False
            Chk_Balance_CapitalWorkPro.Checked = False
            Chk_CreditorsBillWiseOutstanding.Checked = False
            Chk_CreditorsPartyBillWiseOutstanding.Checked = False
            Chk_CustomersSuppliersWithDuplicates.Checked = False
            Chk_CashLedgerReceiptNature.Checked = False
            Chk_CashLedgerPaymentNature.Checked = False
            Chk_LongPendingStaffAdvances.Checked = False
            Chk_LoansRepayments.Checked = False
            Chk_InterestLatefee.Checked = False
            Chk_TDSLiabilityDuringYear.Checked = False
            Chk_VchrWithNoNarrations.Checked = False
            Chk_FixedAssetsSoldDuringYear.Checked = False
            Chk_FixedAssetsPurchasedDuringYear.Checked = False
            Chk_LongPendingSalaryPayable.Checked = False
            Chk_BadDebts.Checked = False
            Chk_SalesTransAccteJV.Checked = False
            Chk_VchHavingSuspenseAccount.Checked = False
            Chk_FixedAssetAdditionsValue.Checked = False
            Chk_Receipts_CashBankTrans.Checked = False
            Chk_Payments_CashBankTrans.Checked = False
            Chk_CreditsCapitalAccountWithoutCash.Checked = False
            Chk_CashTransUnderUnsecuredLoan.Checked = False
            Chk_IncomeReceivedCash.Checked = False
            Chk_DebtorsHavingSmallBal.Checked = False
            Chk_CreditorsHavingSmallBal.Checked = False
            Chk_VchDebtorsHavingJvEntries.Checked = False
            Chk_VchCreditorsHavingJvEntries.Checked = False
            Chk_GSTLiabilityDuringYear.Checked = False
            Chk_CashCrInCapitalAccount.Checked = False
            Chk_FixedAssetHavingCash.Checked = False
            Chk_InvestmentAcctHavingCash.Checked = False
            Chk_AdvanceFromCustomers.Checked = False
            Chk_PrepaidExpenses_BillWise.Checked = False
            Chk_ExpensesPaidThroughCash.Checked = False
        End If
    End Sub

End Class
