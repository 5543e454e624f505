' Handles the period choice and select-all behaviour on the verification form. Choosing the
' gateway option hides the custom-period group, while choosing the custom option runs
' GettingActiveFinYearStart and then shows that group. A select-all box copies its state to twenty
' report checkboxes. The year-begin textbox accepts only digits and backspace as keys, then
' range-checks its value when focus leaves.
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' CheckedChanged fires on both checking and unchecking, so this handler acts only when the
        ' option is checked; showing the group again is left to the custom option's handler.
        If Rb_TallyGateway.Checked = True Then
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' The call runs before the group is made visible, so anything it sets is already in
            ' place when the group appears.
            GettingActiveFinYearStart()
            GroupBox2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' This handles Click rather than CheckedChanged, so setting the child boxes here does not call
    ''' back into it. Ticking a child box by hand does not change this box.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_Negativeledger.Checked = True
            Chk_NegativeStock.Checked = True
            Chk_Acs_Squard_year.Checked = True
            Chk_Acs_NotUsed.Checked = True
            Chk_Acs_Withonly_Bal.Checked = True
            Chk_Acs_only_Cur_Year.Checked = True
            Chk_InterBankTrans.Checked = True
            Chk_SummaryofBalances.Checked = True
            Chk_StockItemsNotUsedDuringYear.Checked = True
            Chk_StockItemsUsedCurrentYear.Checked = True
            Chk_FixedAssets.Checked = True
            Chk_Overdue_Receivables_Sum.Checked = True
            Chk_Overdue_Payables_Sum.Checked = True
            Chk_HighLowTrans.Checked = True
            Chk_PendingAdvances.Checked = True
            Chk_RelatedParty.Checked = True
            Chk_Payable.Checked = True
            Chk_Receivables.Checked = True
            Chk_Periodic_Payment.Checked = True
            Chk_InterBankTrans1.Checked = True
        Else
            Chk_Negativeledger.Checked = False
            Chk_NegativeStock.Checked = False
            Chk_Acs_Squard_year.Checked = False
            Chk_Acs_NotUsed.Checked = False
            Chk_Acs_Withonly_Bal.Checked = False
            Chk_Acs_only_Cur_Year.Checked = False
            Chk_InterBankTrans.Checked = False
            Chk_SummaryofBalances.Checked = False
            Chk_StockItemsNotUsedDuringYear.Checked = False
            Chk_StockItemsUsedCurrentYear.Checked = False
            Chk_FixedAssets.Checked = False
            Chk_Overdue_Receivables_Sum.Checked = False
            Chk_Overdue_Payables_Sum.Checked = False
            Chk_HighLowTrans.Checked = False
            Chk_PendingAdvances.Checked = False
            Chk_RelatedParty.Checked = False
            Chk_Payable.Checked = False
            Chk_Receivables.Checked = False
            Chk_Periodic_Payment.Checked = False
            Chk_InterBankTrans1.Checked = False
        End If
    End Sub

    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_YearBegin.KeyPress
        ' Code 8 is backspace and codes 48–57 are the digits '0'–'9'. Pasted text skips this
        ' filter, which is why the Leave handler checks again with IsNumeric.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Txt_YearBegin_Leave(sender As Object, e As EventArgs) Handles Txt_YearBegin.Leave
        ' Empty or non-numeric text is left in place and no error is shown.
        If Not IsNumeric(Txt_YearBegin.Text) Then
            Exit Sub
        End If
        ' Only 1901 to 2099 is accepted. For example, 2100 or 1900 clears the text and sets an
        ' error, while 1950 reaches Clear.
        If CDbl(Txt_YearBegin.Text) >= 2100 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter the value less then 2100")
            Txt_YearBegin.Text = ""
        ElseIf CDbl(Txt_YearBegin.Text) <= 1900 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter the value greater then 1900")
            Txt_YearBegin.Text = ""
        Else
            If CDbl(Txt_YearBegin.Text) <= 2100 And CDbl(Txt_YearBegin.Text) >= 1900 Then
                ' ErrorProvider.Clear removes the errors this provider has set on every control,
                ' not only on this textbox.
                ErrorProvider1.Clear()
            End If
        End If
    End Sub

End Class
