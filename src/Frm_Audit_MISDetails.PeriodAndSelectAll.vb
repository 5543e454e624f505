' Form event handlers for the period choice, the report checkbox list, the year field and help.
' The two radio buttons share GroupBox2: Rb_Custom calls GettingActiveFinYearStart and then shows
' the group, and Rb_TallyGateway hides it. Chk_SelectAll drives the report checkboxes. The year
' box is filtered as keys are typed and range-checked when focus leaves, with ErrorProvider1
' holding any message until a valid year clears it.
Imports WINCER_GRD
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' CheckedChanged fires on both the old and new radio button when the choice moves, so only
        ' the newly checked one acts; showing the group again is left to Rb_Custom.
        If Rb_TallyGateway.Checked = True Then
            GroupBox2.Visible = False
        End If

    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Called before the group becomes visible, so its fields are already filled when the
            ' user sees them.
            GettingActiveFinYearStart()
            GroupBox2.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Handling Click rather than CheckedChanged means only the user's own toggle fans out; setting
    ''' the child boxes below never raises this handler again.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As System.Object, e As System.EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then

            ' Both branches list the same 24 checkboxes, so a report box added to one list belongs
            ' in the other as well.
            Chk_FixedAssetAdditionsDuringYear.Checked = True
            Chk_FixedAssetsSoldDuringYear.Checked = True
            Chk_FixedAssetAnalysis.Checked = True
            Chk_SummaryBalancesGroup.Checked = True
            Chk_AdvancesFromCustomers.Checked = True
            Chk_AdvancesToSuppliers.Checked = True
            Chk_PendingAdvances.Checked = True
            Chk_AdvancesToStaff.Checked = True
            Chk_MonthwiseSalesAsPerSalesType.Checked = True
            Chk_MonthwiseSalesAsPerProductType.Checked = True
            Chk_MonthwisePurchasesAsPerPurchaseType.Checked = True
            Chk_MonthwisePurchasesAsPerProductType.Checked = True
            Chk_MonthwiseBreakupIncomeLedgers.Checked = True
            Chk_MonthwiseBreakupExpenseLedgers.Checked = True
            Chk_LoansRepayments.Checked = True
            Chk_TransInSalaryPayable.Checked = True
            Chk_TransInBadDebts.Checked = True
            Chk_TransInterestAndLatefees.Checked = True
            Chk_OverduePayables.Checked = True
            Chk_OutstandingNetPendingPayables.Checked = True
            Chk_OverdueReceivables.Checked = True
            Chk_OutstandingNetPendingReceivables.Checked = True
            Chk_PeriodicPaymentsAndReceipts.Checked = True
            Chk_RepeatedTransactionsAsperLedgerAcs.Checked = True
        Else
            Chk_FixedAssetAdditionsDuringYear.Checked = False
            Chk_FixedAssetsSoldDuringYear.Checked = False
            Chk_FixedAssetAnalysis.Checked = False
            Chk_SummaryBalancesGroup.Checked = False
            Chk_AdvancesFromCustomers.Checked = False
            Chk_AdvancesToSuppliers.Checked = False
            Chk_PendingAdvances.Checked = False
            Chk_AdvancesToStaff.Checked = False
            Chk_MonthwiseSalesAsPerSalesType.Checked = False
            Chk_MonthwiseSalesAsPerProductType.Checked = False
            Chk_MonthwisePurchasesAsPerPurchaseType.Checked = False
            Chk_MonthwisePurchasesAsPerProductType.Checked = False
            Chk_MonthwiseBreakupIncomeLedgers.Checked = False
            Chk_MonthwiseBreakupExpenseLedgers.Checked = False
            Chk_LoansRepayments.Checked = False
            Chk_TransInSalaryPayable.Checked = False
            Chk_TransInBadDebts.Checked = False
            Chk_TransInterestAndLatefees.Checked = False
            Chk_OverduePayables.Checked = False
            Chk_OutstandingNetPendingPayables.Checked = False
            Chk_OverdueReceivables.Checked = False
            Chk_OutstandingNetPendingReceivables.Checked = False
            Chk_PeriodicPaymentsAndReceipts.Checked = False
            Chk_RepeatedTransactionsAsperLedgerAcs.Checked = False

        End If
    End Sub

    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_YearBegin.KeyPress
        ' Code 8 is Backspace and 48 to 57 are the characters '0' to '9'; every other key is
        ' swallowed by setting Handled.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Txt_YearBegin_Leave(sender As Object, e As System.EventArgs) Handles Txt_YearBegin.Leave
        ' An empty box is skipped before CDbl and leaves any earlier error showing.
        If Txt_YearBegin.Text = "" Then Exit Sub
        ' Only 1901 to 2099 pass. For example, 2100 hits this branch and 1900 the next, both
        ' clearing the text, while 2024 reaches the last branch and removes the error.
        If CDbl(Txt_YearBegin.Text) >= 2100 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter a value less then 2100")
            Txt_YearBegin.Text = ""
        ElseIf CDbl(Txt_YearBegin.Text) <= 1900 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter a value greater then 1900")
            Txt_YearBegin.Text = ""
        ElseIf CDbl(Txt_YearBegin.Text) <= 2100 And CDbl(Txt_YearBegin.Text) >= 1900 Then
            ErrorProvider1.Clear()
        End If
    End Sub

    Private Sub Btn_Help_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Help.Click
        ' Any failure opening the help file is ignored, so the button simply does nothing.
        Try
            ' Opens the "Mis_details.html" topic in the help file named by TCAAT_gReHelpFile.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Mis_details.html")
        Catch ex As Exception
        End Try
    End Sub


End Class
