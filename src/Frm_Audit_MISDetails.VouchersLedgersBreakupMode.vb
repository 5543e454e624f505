' Keeps the captions of a set of per-report checkboxes in step with three mutually chosen radio
' buttons: Rb_Vouchers, Rb_Ledgers and Rb_DailyBreakup. Each radio button's CheckedChanged handler
' rewrites the Text of twelve checkboxes and the select-all checkbox to "Vouchers", "Ledgers" or
' "Breakup". Every handler tests all three buttons, so the labels follow whichever one is checked
' at the moment the event runs, not which handler fired. The handlers change only captions, never
' the Checked state of any checkbox, so a user's ticks survive a change of mode.
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs both when Rb_Vouchers becomes checked and when it becomes unchecked. On unchecking, the
    ''' first branch is skipped and the ElseIf chain relabels for whichever sibling is now checked.
    ''' </summary>
    Private Sub Rb_Vouchers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Vouchers.CheckedChanged
        ' Vouchers mode: each of the twelve report checkboxes reads "Vouchers", and the select-all
        ' box names the same mode so both captions agree.
        If Rb_Vouchers.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Vouchers"
            Chk_AdvancesFromCustomersVch.Text = "Vouchers"
            Chk_AdvancesToStaffVch.Text = "Vouchers"
            Chk_AdvancesToSuppliersVch.Text = "Vouchers"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Vouchers"
            Chk_FixedAssetAnalysisVch.Text = "Vouchers"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Vouchers"
            Chk_LoansRepaymentsVch.Text = "Vouchers"
            Chk_PendingAdvancesVch.Text = "Vouchers"
            Chk_TransInBadDebtsVch.Text = "Vouchers"
            Chk_TransInterestAndLatefeesVch.Text = "Vouchers"
            Chk_TransInSalaryPayableVch.Text = "Vouchers"
            ' The select-all caption is the only one that carries a longer phrase; it is kept in
            ' line with the twelve per-report captions set above.
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"

        ElseIf Rb_Ledgers.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Ledgers"
            Chk_AdvancesFromCustomersVch.Text = "Ledgers"
            Chk_AdvancesToStaffVch.Text = "Ledgers"
            Chk_AdvancesToSuppliersVch.Text = "Ledgers"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Ledgers"
            Chk_FixedAssetAnalysisVch.Text = "Ledgers"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Ledgers"
            Chk_LoansRepaymentsVch.Text = "Ledgers"
            Chk_PendingAdvancesVch.Text = "Ledgers"
            Chk_TransInBadDebtsVch.Text = "Ledgers"
            Chk_TransInterestAndLatefeesVch.Text = "Ledgers"
            Chk_TransInSalaryPayableVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"

        ElseIf Rb_DailyBreakup.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Breakup"
            Chk_AdvancesFromCustomersVch.Text = "Breakup"
            Chk_AdvancesToStaffVch.Text = "Breakup"
            Chk_AdvancesToSuppliersVch.Text = "Breakup"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Breakup"
            Chk_FixedAssetAnalysisVch.Text = "Breakup"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Breakup"
            Chk_LoansRepaymentsVch.Text = "Breakup"
            Chk_PendingAdvancesVch.Text = "Breakup"
            Chk_TransInBadDebtsVch.Text = "Breakup"
            Chk_TransInterestAndLatefeesVch.Text = "Breakup"
            Chk_TransInSalaryPayableVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"

        End If
    End Sub

    ''' <summary>
    ''' Same relabelling as the Vouchers handler, but it tests Ledgers first. Because every branch
    ''' depends only on the current Checked values, the resulting captions are the same no matter
    ''' which of the three handlers runs.
    ''' </summary>
    Private Sub Rb_Ledgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledgers.CheckedChanged
        ' Ledgers mode: all twelve report checkboxes and the select-all caption switch to
        ' "Ledgers".
        If Rb_Ledgers.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Ledgers"
            Chk_AdvancesFromCustomersVch.Text = "Ledgers"
            Chk_AdvancesToStaffVch.Text = "Ledgers"
            Chk_AdvancesToSuppliersVch.Text = "Ledgers"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Ledgers"
            Chk_FixedAssetAnalysisVch.Text = "Ledgers"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Ledgers"
            Chk_LoansRepaymentsVch.Text = "Ledgers"
            Chk_PendingAdvancesVch.Text = "Ledgers"
            Chk_TransInBadDebtsVch.Text = "Ledgers"
            Chk_TransInterestAndLatefeesVch.Text = "Ledgers"
            Chk_TransInSalaryPayableVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"

        ElseIf Rb_Vouchers.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Vouchers"
            Chk_AdvancesFromCustomersVch.Text = "Vouchers"
            Chk_AdvancesToStaffVch.Text = "Vouchers"
            Chk_AdvancesToSuppliersVch.Text = "Vouchers"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Vouchers"
            Chk_FixedAssetAnalysisVch.Text = "Vouchers"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Vouchers"
            Chk_LoansRepaymentsVch.Text = "Vouchers"
            Chk_PendingAdvancesVch.Text = "Vouchers"
            Chk_TransInBadDebtsVch.Text = "Vouchers"
            Chk_TransInterestAndLatefeesVch.Text = "Vouchers"
            Chk_TransInSalaryPayableVch.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"

        ElseIf Rb_DailyBreakup.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Breakup"
            Chk_AdvancesFromCustomersVch.Text = "Breakup"
            Chk_AdvancesToStaffVch.Text = "Breakup"
            Chk_AdvancesToSuppliersVch.Text = "Breakup"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Breakup"
            Chk_FixedAssetAnalysisVch.Text = "Breakup"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Breakup"
            Chk_LoansRepaymentsVch.Text = "Breakup"
            Chk_PendingAdvancesVch.Text = "Breakup"
            Chk_TransInBadDebtsVch.Text = "Breakup"
            Chk_TransInterestAndLatefeesVch.Text = "Breakup"
            Chk_TransInSalaryPayableVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"

        End If
    End Sub

    ''' <summary>
    ''' Daily-breakup handler. Switching from Vouchers to Breakup can raise this event and the
    ''' Vouchers one, and both end with the "Breakup" captions shown.
    ''' </summary>
    Private Sub Rb_DailyBreakup_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DailyBreakup.CheckedChanged
        ' Breakup mode: the captions read "Breakup" and the select-all box reads "Select All for
        ' Breakup".
        If Rb_DailyBreakup.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Breakup"
            Chk_AdvancesFromCustomersVch.Text = "Breakup"
            Chk_AdvancesToStaffVch.Text = "Breakup"
            Chk_AdvancesToSuppliersVch.Text = "Breakup"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Breakup"
            Chk_FixedAssetAnalysisVch.Text = "Breakup"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Breakup"
            Chk_LoansRepaymentsVch.Text = "Breakup"
            Chk_PendingAdvancesVch.Text = "Breakup"
            Chk_TransInBadDebtsVch.Text = "Breakup"
            Chk_TransInterestAndLatefeesVch.Text = "Breakup"
            Chk_TransInSalaryPayableVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"

        ElseIf Rb_Vouchers.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Vouchers"
            Chk_AdvancesFromCustomersVch.Text = "Vouchers"
            Chk_AdvancesToStaffVch.Text = "Vouchers"
            Chk_AdvancesToSuppliersVch.Text = "Vouchers"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Vouchers"
            Chk_FixedAssetAnalysisVch.Text = "Vouchers"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Vouchers"
            Chk_LoansRepaymentsVch.Text = "Vouchers"
            Chk_PendingAdvancesVch.Text = "Vouchers"
            Chk_TransInBadDebtsVch.Text = "Vouchers"
            Chk_TransInterestAndLatefeesVch.Text = "Vouchers"
            Chk_TransInSalaryPayableVch.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"

        ElseIf Rb_Ledgers.Checked = True Then
            Chk_PeriodicPaymentsAndReceiptsVch.Text = "Ledgers"
            Chk_AdvancesFromCustomersVch.Text = "Ledgers"
            Chk_AdvancesToStaffVch.Text = "Ledgers"
            Chk_AdvancesToSuppliersVch.Text = "Ledgers"
            Chk_FixedAssetAdditionsDuringYearVch.Text = "Ledgers"
            Chk_FixedAssetAnalysisVch.Text = "Ledgers"
            Chk_FixedAssetsSoldDuringYearVch.Text = "Ledgers"
            Chk_LoansRepaymentsVch.Text = "Ledgers"
            Chk_PendingAdvancesVch.Text = "Ledgers"
            Chk_TransInBadDebtsVch.Text = "Ledgers"
            Chk_TransInterestAndLatefeesVch.Text = "Ledgers"
            Chk_TransInSalaryPayableVch.Text = "Ledgers"
            ' Ends the Ledgers branch with the select-all caption, matching the same last step in
            ' every other branch.
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"

        End If
    End Sub

End Class
