' Manages the period choice and the query selection on the audit exceptions form. Choosing the
' gateway period hides the custom-year group box, while choosing a custom year first calls
' GettingActiveFinYearStart and then shows that group. The select-all box copies its own state
' onto each of the 24 query check boxes it lists. The year-begin text box accepts only digits and
' backspace while typing, then range-checks the whole entry when focus leaves and reports problems
' through ErrorProvider1. A help button opens the exceptions topic of the configured help file.
Imports Microsoft.Office.Tools.Excel
Imports TALLYCAPTURELib
Imports T_CAAT.CustomTabControl
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.Principal
Imports Newtonsoft.Json
Imports Mixpanel
Imports system.Management
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_TallyGateway As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_YearBegin As System.Windows.Forms.TextBox

    '/// Radio Button for Tally Get Way Checked Changed 
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' CheckedChanged also fires when this button is cleared, and that case is ignored because
        ' the other radio button's handler is the one that reacts.
        If Rb_TallyGateway.Checked Then
            GroupBox2.Visible = False
        End If

    End Sub
    '/// Radio Button for Custom Year Checked Changed 
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked Then
            ' GettingActiveFinYearStart runs before the group becomes visible, so whatever it sets
            ' is already in place when the group appears.
            GettingActiveFinYearStart()
            GroupBox2.Visible = True
        End If


    End Sub
    '/// Check Box for Select All Queries Click 
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        ' By the time Click is raised the box has already toggled, so Checked holds the new state;
        ' setting the query boxes in code does not raise Click, so this handler never runs itself.
        If Chk_SelectAll.Checked = True Then

            Chk_CustomerBillWiseNo.Checked = True
            Chk_SuppliersBillWiseNo.Checked = True
            Chk_DebtorsOBCashlnOutFlowZero.Checked = True
            Chk_CreditorsOBCashlnOutFlowZero.Checked = True
            Chk_TransInCapitalWIP.Checked = True
            Chk_DebtorsLedgersBalancesLT1000.Checked = True
            Chk_CreditorsLedgersBalancesLT1000.Checked = True
            Chk_FixedAssetsPurchasedLT5000.Checked = True
            Chk_VouchersWithNoNarrations.Checked = True
            Chk_VouchersDebtorsLedgersJVs.Checked = True
            Chk_VouchersCreditorsLedgersJVs.Checked = True
            Chk_LedgerAcsNotUsed.Checked = True
            Chk_AcsWithNoTransactions.Checked = True
            Chk_TransactionsonHolidays.Checked = True
            Chk_AcsSquaredOffDuringYear.Checked = True
            Chk_AcsOnlyCurrentYear.Checked = True
            Chk_StockItemsNotUsedDuringYear.Checked = True
            Chk_StockItemsUsedOnlyCurrentYear.Checked = True
            Chk_HightestAndLowestValueTrans.Checked = True
            Chk_SalesTransAccountedJVs.Checked = True
            Chk_DebtorsBillWiseOSGr45Days.Checked = True
            Chk_DebtorsBillWiseOSLT180Days.Checked = True
            Chk_CreditorsBillWiseOSGr45Days.Checked = True
            Chk_CreditorsBillWiseOSLT180Days.Checked = True


        Else

            Chk_CustomerBillWiseNo.Checked = False
            Chk_SuppliersBillWiseNo.Checked = False
            Chk_DebtorsOBCashlnOutFlowZero.Checked = False
            Chk_CreditorsOBCashlnOutFlowZero.Checked = False
            Chk_TransInCapitalWIP.Checked = False
            Chk_DebtorsLedgersBalancesLT1000.Checked = False
            Chk_CreditorsLedgersBalancesLT1000.Checked = False
            Chk_FixedAssetsPurchasedLT5000.Checked = False
            Chk_VouchersWithNoNarrations.Checked = False
            Chk_VouchersDebtorsLedgersJVs.Checked = False
            Chk_VouchersCreditorsLedgersJVs.Checked = False
            Chk_LedgerAcsNotUsed.Checked = False
            Chk_AcsWithNoTransactions.Checked = False
            Chk_TransactionsonHolidays.Checked = False
            Chk_AcsSquaredOffDuringYear.Checked = False
            Chk_AcsOnlyCurrentYear.Checked = False
            Chk_StockItemsNotUsedDuringYear.Checked = False
            Chk_StockItemsUsedOnlyCurrentYear.Checked = False
            Chk_HightestAndLowestValueTrans.Checked = False
            Chk_SalesTransAccountedJVs.Checked = False
            Chk_DebtorsBillWiseOSGr45Days.Checked = False
            Chk_DebtorsBillWiseOSLT180Days.Checked = False
            Chk_CreditorsBillWiseOSGr45Days.Checked = False
            Chk_CreditorsBillWiseOSLT180Days.Checked = False
        End If

    End Sub
    '/// TextBox For YearBegin Key Press Function
    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_YearBegin.KeyPress
        ' Code 8 is backspace and 48 to 57 are the digits 0 to 9; for example typing "a" (97) sets
        ' Handled, so the character never reaches the box.
        If Not (Asc(e.KeyChar) = 8) Then
            If (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If

    End Sub
    '/// TextBox For YearBegin Leave Function
    Private Sub Txt_YearBegin_Leave(sender As Object, e As System.EventArgs) Handles Txt_YearBegin.Leave
        ' An empty box skips validation, so any error shown earlier stays visible.
        If Txt_YearBegin.Text = "" Then Exit Sub
        ' Both bounds are exclusive: 2100 fails here and 1900 fails the next test, so only 1901 to
        ' 2099 are accepted and the rejected text is cleared.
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
    '/// Button for Help
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Any exception from ShowHelp, such as one caused by an unusable help path, is caught
            ' and discarded, so the form keeps running without showing a message.
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Exceptions.html")
        Catch ex As Exception

        End Try
    End Sub
End Class
