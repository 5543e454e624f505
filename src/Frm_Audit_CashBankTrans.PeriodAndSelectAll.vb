' Drives the period and report-selection controls of a cash and bank transaction audit form.
' Choosing the custom period shows GroupBox2 after calling GettingActiveFinYearStart, and choosing
' the Tally option hides it again. The select-all box pushes its state onto all sixteen report
' check boxes. The year-begin box accepts only digits and backspace while typing, and is
' range-checked when focus leaves it. A help button opens the cash transactions topic.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckedChanged also fires when this button is unchecked, so the test limits the hide to the
    ''' moment it becomes selected.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked Then
            GroupBox2.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked Then
            ' The call runs each time the custom period is chosen, before the group becomes
            ' visible.
            Call GettingActiveFinYearStart()
            GroupBox2.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Click is handled rather than CheckedChanged, so setting the individual boxes in code never
    ''' fires this handler. Checked already holds the state the click produced.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_CashReceipts.Checked = True
            Chk_CashPayments.Checked = True
            Chk_CashReceiptsMoreThan10K.Checked = True
            Chk_CashReceiptsMoreThan2Lakh.Checked = True
            Chk_CashPaymentsMoreThan10K.Checked = True
            Chk_CashPaymentsMoreThan2Lakh.Checked = True
            Chk_ContraTransactions.Checked = True
            Chk_CashTransInCapitalAcs.Checked = True
            Chk_TransInCapitalAcsOtherThanCash.Checked = True
            Chk_CashTransInUnsecuredLoans.Checked = True
            Chk_CashTransInInvestmentAcs.Checked = True
            Chk_CashTransInFixedAssetAcs.Checked = True
            Chk_CashPaymentsAccountedInReceipt.Checked = True
            Chk_CashReceiptsAccountedInPayment.Checked = True
            Chk_ExpensesPaidThroughCash.Checked = True
            Chk_IncomeReceivedInCash.Checked = True
        Else
            Chk_CashReceipts.Checked = False
            Chk_CashPayments.Checked = False
            Chk_CashReceiptsMoreThan10K.Checked = False
            Chk_CashReceiptsMoreThan2Lakh.Checked = False
            Chk_CashPaymentsMoreThan10K.Checked = False
            Chk_CashPaymentsMoreThan2Lakh.Checked = False
            Chk_ContraTransactions.Checked = False
            Chk_CashTransInCapitalAcs.Checked = False
            Chk_TransInCapitalAcsOtherThanCash.Checked = False
            Chk_CashTransInUnsecuredLoans.Checked = False
            Chk_CashTransInInvestmentAcs.Checked = False
            Chk_CashTransInFixedAssetAcs.Checked = False
            Chk_CashPaymentsAccountedInReceipt.Checked = False
            Chk_CashReceiptsAccountedInPayment.Checked = False
            Chk_ExpensesPaidThroughCash.Checked = False
            Chk_IncomeReceivedInCash.Checked = False
        End If
    End Sub
    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_YearBegin.KeyPress
        'Checking for Numeric Data in Year Textbox
        If Asc(e.KeyChar) <> 8 Then
            ' Key code 8 is backspace and 48 to 57 are the digits 0 to 9. Setting Handled drops
            ' any other key.
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If

    End Sub
    Private Sub Txt_YearBegin_Leave(sender As Object, e As EventArgs) Handles Txt_YearBegin.Leave
        'To check Year Begin Validation
        If Not IsNumeric(Txt_YearBegin.Text) Then Exit Sub
        ' The text is converted to a number for these comparisons. Only 1901 to 2099 passes: 2100
        ' fails here and 1900 fails below, and in both cases the box is cleared.
        If Txt_YearBegin.Text >= 2100 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter a value less then 2100")
            Txt_YearBegin.Text = ""
        ElseIf Txt_YearBegin.Text <= 1900 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter a value greater then 1900")
            Txt_YearBegin.Text = ""
        ElseIf Txt_YearBegin.Text <= 2100 And Txt_YearBegin.Text >= 1900 Then
            ErrorProvider1.Clear()
        End If
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Any exception from opening the help file is caught, so the click always returns
            ' normally.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Cash_Transactions.html")
        Catch ex As Exception

        End Try
    End Sub

End Class
