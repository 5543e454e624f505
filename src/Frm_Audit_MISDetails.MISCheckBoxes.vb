' Keeps the audit MIS checkboxes on this form consistent with each other. Twelve report checkboxes
' each control a companion "Vch" checkbox: the companion is enabled only while its report box is
' ticked, and it is cleared when the report box is cleared. Chk_SelectAll4Vchrs can be used only
' while all twelve report boxes are ticked, and it ticks or clears all twelve companions at once.
' Ticking any companion while none of Rb_Vouchers, Rb_Ledgers and Rb_DailyBreakup is selected
' selects Rb_Vouchers. The handlers are chained together because CheckedChanged also fires when
' code assigns Checked, not only when the user clicks.
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever the periodic payments and receipts box changes, whether the user or code
    ''' changed it. It first syncs its own companion, then recomputes whether select-all may be
    ''' used. Each of the twelve report-box handlers follows this same two-step pattern.
    ''' </summary>
    Private Sub Chk_PeriodicPaymentsAndReceipts_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PeriodicPaymentsAndReceipts.CheckedChanged
        If Chk_PeriodicPaymentsAndReceipts.Checked = True Then
            ' Enabling does not tick the companion. The user, or select-all, still has to tick it.
            Chk_PeriodicPaymentsAndReceiptsVch.Enabled = True
        Else
            ' Disabling alone would leave a stale tick, so the companion is also cleared. An
            ' unticked report box therefore never keeps a ticked companion. The assignment raises
            ' the companion's CheckedChanged, which does nothing for an unticked box.
            Chk_PeriodicPaymentsAndReceiptsVch.Enabled = False
            Chk_PeriodicPaymentsAndReceiptsVch.Checked = False
        End If

        ' Select-all is usable only when every one of the twelve report boxes is ticked. VB's And
        ' evaluates all twelve operands rather than stopping at the first False. Example: with
        ' eleven boxes ticked, ticking the twelfth enables select-all here but leaves it unticked.
        ' The same condition is repeated in every report-box handler, so adding a report box means
        ' extending every copy.
        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' If select-all was ticked, this assignment raises Chk_SelectAll4Vchrs_CheckedChanged,
            ' which clears all twelve companions, not only the one for the box just unticked. If
            ' select-all was already unticked, no event fires and the other companions keep their
            ' ticks.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same two-step pattern for advances from customers: sync Chk_AdvancesFromCustomersVch, then
    ''' re-test the shared select-all condition.
    ''' </summary>
    Private Sub Chk_AdvancesFromCustomers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdvancesFromCustomers.CheckedChanged
        If Chk_AdvancesFromCustomers.Checked = True Then
            Chk_AdvancesFromCustomersVch.Enabled = True
        Else
            ' Same order as the other handlers: disable the companion, then untick it.
            Chk_AdvancesFromCustomersVch.Enabled = False
            Chk_AdvancesFromCustomersVch.Checked = False
        End If

        ' Every handler re-tests all twelve boxes from their current values, so the select-all
        ' state does not depend on the order in which the user clicked them.
        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for advances to staff. It behaves like the other report-box handlers and differs
    ''' only in the companion it touches.
    ''' </summary>
    Private Sub Chk_AdvancesToStaff_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdvancesToStaff.CheckedChanged
        If Chk_AdvancesToStaff.Checked = True Then
            Chk_AdvancesToStaffVch.Enabled = True
        Else
            Chk_AdvancesToStaffVch.Enabled = False
            Chk_AdvancesToStaffVch.Checked = False
        End If

        ' When this test fails while select-all is ticked, the whole set of companions is cleared
        ' through the select-all handler.
        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for advances to suppliers, following the shared sync-then-recheck pattern.
    ''' </summary>
    Private Sub Chk_AdvancesToSuppliers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdvancesToSuppliers.CheckedChanged
        If Chk_AdvancesToSuppliers.Checked = True Then
            Chk_AdvancesToSuppliersVch.Enabled = True
        Else
            Chk_AdvancesToSuppliersVch.Enabled = False
            Chk_AdvancesToSuppliersVch.Checked = False
        End If

        ' Enabling select-all never ticks it. Ticking it remains a separate user action.
        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for fixed asset additions during the year, with the same companion rules as the
    ''' others.
    ''' </summary>
    Private Sub Chk_FixedAssetAdditionsDuringYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetAdditionsDuringYear.CheckedChanged
        If Chk_FixedAssetAdditionsDuringYear.Checked = True Then
            Chk_FixedAssetAdditionsDuringYearVch.Enabled = True
        Else
            Chk_FixedAssetAdditionsDuringYearVch.Enabled = False
            Chk_FixedAssetAdditionsDuringYearVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for the fixed asset analysis box. Its companion is Chk_FixedAssetAnalysisVch.
    ''' </summary>
    Private Sub Chk_FixedAssetAnalysis_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetAnalysis.CheckedChanged
        If Chk_FixedAssetAnalysis.Checked = True Then
            Chk_FixedAssetAnalysisVch.Enabled = True
        Else
            Chk_FixedAssetAnalysisVch.Enabled = False
            Chk_FixedAssetAnalysisVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for fixed assets sold during the year, with the same rules.
    ''' </summary>
    Private Sub Chk_FixedAssetsSoldDuringYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetsSoldDuringYear.CheckedChanged
        If Chk_FixedAssetsSoldDuringYear.Checked = True Then
            Chk_FixedAssetsSoldDuringYearVch.Enabled = True
        Else
            Chk_FixedAssetsSoldDuringYearVch.Enabled = False
            Chk_FixedAssetsSoldDuringYearVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for loans repayments. Unticking it disables and clears Chk_LoansRepaymentsVch.
    ''' </summary>
    Private Sub Chk_LoansRepayments_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LoansRepayments.CheckedChanged
        If Chk_LoansRepayments.Checked = True Then
            Chk_LoansRepaymentsVch.Enabled = True
        Else
            Chk_LoansRepaymentsVch.Enabled = False
            Chk_LoansRepaymentsVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for pending advances, with the same companion and select-all rules.
    ''' </summary>
    Private Sub Chk_PendingAdvances_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PendingAdvances.CheckedChanged
        If Chk_PendingAdvances.Checked = True Then
            Chk_PendingAdvancesVch.Enabled = True
        Else
            Chk_PendingAdvancesVch.Enabled = False
            Chk_PendingAdvancesVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for the bad debts transaction box, following the shared pattern.
    ''' </summary>
    Private Sub Chk_TransInBadDebts_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInBadDebts.CheckedChanged
        If Chk_TransInBadDebts.Checked = True Then
            Chk_TransInBadDebtsVch.Enabled = True
        Else
            Chk_TransInBadDebtsVch.Enabled = False
            Chk_TransInBadDebtsVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for the interest and late fees box, following the shared pattern.
    ''' </summary>
    Private Sub Chk_TransInterestAndLatefees_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInterestAndLatefees.CheckedChanged
        If Chk_TransInterestAndLatefees.Checked = True Then
            Chk_TransInterestAndLatefeesVch.Enabled = True
        Else
            Chk_TransInterestAndLatefeesVch.Enabled = False
            Chk_TransInterestAndLatefeesVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handler for the salary payable box, which is the last of the twelve report boxes tested by
    ''' the select-all condition.
    ''' </summary>
    Private Sub Chk_TransInSalaryPayable_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInSalaryPayable.CheckedChanged
        If Chk_TransInSalaryPayable.Checked = True Then
            Chk_TransInSalaryPayableVch.Enabled = True
        Else
            Chk_TransInSalaryPayableVch.Enabled = False
            Chk_TransInSalaryPayableVch.Checked = False
        End If

        If Chk_PeriodicPaymentsAndReceipts.Checked = True And Chk_AdvancesFromCustomers.Checked = True And Chk_AdvancesToStaff.Checked = True And Chk_AdvancesToSuppliers.Checked = True And Chk_FixedAssetAdditionsDuringYear.Checked = True And Chk_FixedAssetAnalysis.Checked = True And Chk_FixedAssetsSoldDuringYear.Checked = True And Chk_LoansRepayments.Checked = True And Chk_PendingAdvances.Checked = True And Chk_TransInBadDebts.Checked = True And Chk_TransInterestAndLatefees.Checked = True And Chk_TransInSalaryPayable.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Fires for the periodic payments and receipts companion, both on user clicks and when
    ''' select-all or the report-box handler assigns it. Only a tick does anything; an untick leaves
    ''' the radio buttons unchanged.
    ''' </summary>
    Private Sub Chk_PeriodicPaymentsAndReceiptsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PeriodicPaymentsAndReceiptsVch.CheckedChanged
        If Chk_PeriodicPaymentsAndReceiptsVch.Checked = True Then
            ' Rb_Vouchers is picked as a default only when no output mode is chosen, so an
            ' existing choice is kept. Example: with Rb_Ledgers selected, ticking this box changes
            ' nothing.
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                ' The assignment raises Rb_Vouchers' own CheckedChanged, so any handler attached
                ' to it runs just as it would after a click.
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the advances-from-customers companion.
    ''' </summary>
    Private Sub Chk_AdvancesFromCustomersVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdvancesFromCustomersVch.CheckedChanged
        If Chk_AdvancesFromCustomersVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the advances-to-staff companion.
    ''' </summary>
    Private Sub Chk_AdvancesToStaffVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdvancesToStaffVch.CheckedChanged
        If Chk_AdvancesToStaffVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the advances-to-suppliers companion.
    ''' </summary>
    Private Sub Chk_AdvancesToSuppliersVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdvancesToSuppliersVch.CheckedChanged
        If Chk_AdvancesToSuppliersVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the fixed asset additions companion.
    ''' </summary>
    Private Sub Chk_FixedAssetAdditionsDuringYearVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetAdditionsDuringYearVch.CheckedChanged
        If Chk_FixedAssetAdditionsDuringYearVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the fixed asset analysis companion.
    ''' </summary>
    Private Sub Chk_FixedAssetAnalysisVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetAnalysisVch.CheckedChanged
        If Chk_FixedAssetAnalysisVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the fixed assets sold companion.
    ''' </summary>
    Private Sub Chk_FixedAssetsSoldDuringYearVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetsSoldDuringYearVch.CheckedChanged
        If Chk_FixedAssetsSoldDuringYearVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the loans repayments companion.
    ''' </summary>
    Private Sub Chk_LoansRepaymentsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LoansRepaymentsVch.CheckedChanged
        If Chk_LoansRepaymentsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the pending advances companion.
    ''' </summary>
    Private Sub Chk_PendingAdvancesVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PendingAdvancesVch.CheckedChanged
        If Chk_PendingAdvancesVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the bad debts companion.
    ''' </summary>
    Private Sub Chk_TransInBadDebtsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInBadDebtsVch.CheckedChanged
        If Chk_TransInBadDebtsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the interest and late fees companion.
    ''' </summary>
    Private Sub Chk_TransInterestAndLatefeesVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInterestAndLatefeesVch.CheckedChanged
        If Chk_TransInterestAndLatefeesVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the salary payable companion, the last of the twelve companions.
    ''' </summary>
    Private Sub Chk_TransInSalaryPayableVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInSalaryPayableVch.CheckedChanged
        If Chk_TransInSalaryPayableVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticks or clears all twelve companions at once. Each assignment that changes a value raises
    ''' that companion's CheckedChanged. So when select-all is ticked, the first companion's handler
    ''' selects Rb_Vouchers if no mode is chosen, and the remaining eleven find a mode already set.
    ''' </summary>
    Private Sub Chk_SelectAll4Vchrs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll4Vchrs.CheckedChanged
        ' A user can tick select-all only while it is enabled, which the report-box handlers allow
        ' only when all twelve report boxes are ticked. The companions ticked here are therefore
        ' all enabled in that case.
        If Chk_SelectAll4Vchrs.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Checked = True
            Chk_AdvancesFromCustomersVch.Checked = True
            Chk_AdvancesToStaffVch.Checked = True
            Chk_AdvancesToSuppliersVch.Checked = True
            Chk_FixedAssetAdditionsDuringYearVch.Checked = True
            Chk_FixedAssetAnalysisVch.Checked = True
            Chk_FixedAssetsSoldDuringYearVch.Checked = True
            Chk_LoansRepaymentsVch.Checked = True
            Chk_PendingAdvancesVch.Checked = True
            Chk_TransInBadDebtsVch.Checked = True
            Chk_TransInterestAndLatefeesVch.Checked = True
            Chk_TransInSalaryPayableVch.Checked = True
        ElseIf Chk_SelectAll4Vchrs.Checked = False Then
            ' Unticking a companion raises its handler, which ignores unticks, so the radio button
            ' selection stays as it was.
            Chk_PeriodicPaymentsAndReceiptsVch.Checked = False
            Chk_AdvancesFromCustomersVch.Checked = False
            Chk_AdvancesToStaffVch.Checked = False
            Chk_AdvancesToSuppliersVch.Checked = False
            Chk_FixedAssetAdditionsDuringYearVch.Checked = False
            Chk_FixedAssetAnalysisVch.Checked = False
            Chk_FixedAssetsSoldDuringYearVch.Checked = False
            Chk_LoansRepaymentsVch.Checked = False
            Chk_PendingAdvancesVch.Checked = False
            Chk_TransInBadDebtsVch.Checked = False
            Chk_TransInterestAndLatefeesVch.Checked = False
            Chk_TransInSalaryPayableVch.Checked = False
        End If
    End Sub
End Class
