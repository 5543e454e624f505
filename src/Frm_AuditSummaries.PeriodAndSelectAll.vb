' Handles the audit-summaries form's period choice, its select-all checkbox and its help button.
' Choosing a gateway period option hides the matching custom-period group. Choosing a custom
' option first calls GettingActiveFinYearStart and then shows its group. The select-all box copies
' its own checked state onto sixteen report checkboxes, and the help button opens one topic page
' from the help file named in global settings.
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_TallyGateway1 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' These register checkboxes are among the boxes that the select-all handler sets and clears.
    ''' </summary>
    Friend WithEvents Chk_LS_CashTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LS_BankTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LS_CashBankTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LS_PurchaseRegisters As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LS_SalesRegisters As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LS_JournalRegisters As System.Windows.Forms.CheckBox

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' The guard means this handler acts only when the button becomes checked, not when it is
        ' cleared.
        If Rb_TallyGateway.Checked = True Then
            Grp_CustomPeriod.Visible = False
        End If
    End Sub
    Private Sub Rb_TallyGateway1_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_TallyGateway1.Checked = True Then
            Grp_CustomPeriod1.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Called each time the custom option is chosen, before the custom-period group
            ' appears.
            GettingActiveFinYearStart()
            Grp_CustomPeriod.Visible = True
        End If
    End Sub
    Private Sub Rb_Custom1_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_Custom1.Checked = True Then
            GettingActiveFinYearStart()
            Grp_CustomPeriod1.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Handling Click rather than CheckedChanged means only a user click cascades. Setting
    ''' Chk_SelectAll.Checked in code changes none of the other boxes.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        ' Both branches set the same sixteen boxes, so each one ends up matching the select-all
        ' box.
        If Chk_SelectAll.Checked = True Then
            Chk_TransactionSummary.Checked = True
            Chk_LedgerVoucherSummary.Checked = True
            Chk_ExpenseLedgerVoucherSummary.Checked = True
            Chk_ExpLedgerVoucherColumnar.Checked = True

            Chk_LS_CashTransactions.Checked = True
            Chk_CashTrans_Ledgers.Checked = True
            Chk_LS_BankTransactions.Checked = True
            Chk_BankTrans_Ledgers.Checked = True
            Chk_LS_CashBankTransactions.Checked = True
            Chk_CashBankTrans_Ledgers.Checked = True

            Chk_LS_SalesRegisters.Checked = True
            Chk_LS_SalesRegistersLedgers.Checked = True
            Chk_LS_PurchaseRegisters.Checked = True
            Chk_LS_PurchaseRegistersLedgers.Checked = True
            Chk_LS_JournalRegisters.Checked = True
            Chk_JournalRegisterColumnar.Checked = True
        Else
            Chk_TransactionSummary.Checked = False
            Chk_LedgerVoucherSummary.Checked = False
            Chk_ExpenseLedgerVoucherSummary.Checked = False
            Chk_ExpLedgerVoucherColumnar.Checked = False

            Chk_LS_CashTransactions.Checked = False
            Chk_CashTrans_Ledgers.Checked = False
            Chk_LS_BankTransactions.Checked = False
            Chk_BankTrans_Ledgers.Checked = False
            Chk_LS_CashBankTransactions.Checked = False
            Chk_CashBankTrans_Ledgers.Checked = False

            Chk_LS_SalesRegisters.Checked = False
            Chk_LS_SalesRegistersLedgers.Checked = False
            Chk_LS_PurchaseRegisters.Checked = False
            Chk_LS_PurchaseRegistersLedgers.Checked = False
            Chk_LS_JournalRegisters.Checked = False
            Chk_JournalRegisterColumnar.Checked = False
        End If
    End Sub
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Any exception from opening the help file is caught and ignored, so the form stays
            ' open and no message is shown.
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "AuditSummaries.html")
        Catch ex As Exception

        End Try
    End Sub
End Class
