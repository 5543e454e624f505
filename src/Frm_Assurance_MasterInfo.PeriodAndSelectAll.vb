' Event handlers for this form pick the source of the reporting period, toggle twenty check boxes
' together, check the year-begin entry and open a help topic. Choosing the custom radio button
' calls GettingActiveFinYearStart and then shows GroupBox2, and choosing the gateway radio button
' hides it again. Txt_YearBegin is checked in two steps: KeyPress filters keystrokes, and Leave
' checks the range and reports problems through ErrorProvider1.
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged

        ' Only the newly checked button acts; the uncheck of the other button is ignored, so
        ' GroupBox2 follows whichever option is selected.
        If Rb_TallyGateway.Checked = True Then

            GroupBox2.Visible = False


        End If

    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged

        If Rb_Custom.Checked = True Then

            ' Runs before GroupBox2 is shown.
            GettingActiveFinYearStart()
            GroupBox2.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Click fires after the check box toggles its own state, so Checked already holds the new
    ''' value; each of the twenty boxes is then set to match it.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click

        If Chk_SelectAll.Checked = True Then

            Chk_FixedAssetsCrBal.Checked = True
            Chk_InvestmentWithCrBal.Checked = True
            Chk_CurrentAssetsCrBal.Checked = True
            Chk_LoanAdvAssetsCrBal.Checked = True
            Chk_SundryDebtorsCrBal.Checked = True
            Chk_BankAccCrBal.Checked = True
            Chk_CapitalAccountWithDrBal.Checked = True
            Chk_LoadLiabtDrBal.Checked = True
            Chk_SecuredLoansWithDrBal.Checked = True
            Chk_UnsecureLoadDrBal.Checked = True
            Chk_CurrLiatDrBal.Checked = True
            Chk_DutiesTaxesDrBal.Checked = True
            Chk_ProvisionsWithDrBal.Checked = True
            Chk_SundryCreditorsDrBal.Checked = True
            Chk_Der_InDirIncomesDrBal.Checked = True
            Chk_Der_InDirExpensesDrBal.Checked = True
            Chk_PrepaidExpensesWithCrBal.Checked = True
            Chk_StockOCBWithCrZeroBal.Checked = True
            Chk_PrepaidExpensesOB.Checked = True
            Chk_RevenueLedgers.Checked = True

        Else

            Chk_FixedAssetsCrBal.Checked = False
            Chk_InvestmentWithCrBal.Checked = False
            Chk_CurrentAssetsCrBal.Checked = False
            Chk_LoanAdvAssetsCrBal.Checked = False
            Chk_SundryDebtorsCrBal.Checked = False
            Chk_BankAccCrBal.Checked = False
            Chk_CapitalAccountWithDrBal.Checked = False
            Chk_LoadLiabtDrBal.Checked = False
            Chk_SecuredLoansWithDrBal.Checked = False
            Chk_UnsecureLoadDrBal.Checked = False
            Chk_CurrLiatDrBal.Checked = False
            Chk_DutiesTaxesDrBal.Checked = False
            Chk_ProvisionsWithDrBal.Checked = False
            Chk_SundryCreditorsDrBal.Checked = False
            Chk_Der_InDirIncomesDrBal.Checked = False
            Chk_Der_InDirExpensesDrBal.Checked = False
            Chk_PrepaidExpensesWithCrBal.Checked = False
            Chk_StockOCBWithCrZeroBal.Checked = False
            Chk_PrepaidExpensesOB.Checked = False
            Chk_RevenueLedgers.Checked = False

        End If

    End Sub

    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_YearBegin.KeyPress

        ' Backspace (8) is always let through; any other key outside '0' to '9' (48 to 57) is
        ' swallowed by setting Handled.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then e.Handled = True
        End If

    End Sub

    Private Sub Txt_YearBegin_Leave(sender As Object, e As EventArgs) Handles Txt_YearBegin.Leave

        ' An empty or non-numeric entry returns at once, leaving any earlier error on display.
        If Not IsNumeric(Txt_YearBegin.Text) Then Exit Sub

        ' For example, 2100 is rejected here and 1900 in the next branch, while 1950 falls through
        ' to the last branch and clears the error.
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

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click

        Try
            ' Opens the Contra_Balance.html topic; any exception is swallowed so the form keeps
            ' running.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Contra_Balance.html")
        Catch ex As System.Exception
        End Try

    End Sub

End Class
