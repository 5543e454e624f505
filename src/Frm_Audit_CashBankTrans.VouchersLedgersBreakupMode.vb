' Keeps one block of sixteen report checkboxes in step with two kinds of control on the audit
' form. A master checkbox ticks or clears all sixteen at once. Three radio buttons relabel the
' sixteen boxes and the master box with "Vouchers", "Ledgers" or "Breakup". Each radio handler
' gives the same labels for the same radio state, so the result does not depend on which handler
' runs or in what order. The two kinds of control act on different properties, Checked and Text,
' so neither undoes the other.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Net.Mime.MediaTypeNames
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    '*************************************
    'Select All Vouchers
    '*************************************
    Private Sub Chk_SelectAll4Vchrs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll4Vchrs.CheckedChanged
        ' The master box copies its own state onto every box in the block, so ticking it and
        ' clearing it again also clears any box the user had ticked by hand.
        If Chk_SelectAll4Vchrs.Checked = True Then
            ' The two boxes above the section comments belong to the same block, so the master box
            ' covers them along with the labelled groups.
            Chk_CashReceiptsVch.Checked = True
            Chk_CashPaymentsVch.Checked = True
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Checked = True
            Chk_CashReceiptsmorethan2LakhVch.Checked = True
            Chk_CashPaymentsmorethan10KVch.Checked = True
            Chk_CashPaymentsmorethan2LakhVch.Checked = True
            Chk_ContraTransactionsVch.Checked = True
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Checked = True
            Chk_TransInCapitalAcsotherthanCashVch.Checked = True
            Chk_CashTransInUnsecuredLoansVch.Checked = True
            Chk_CashTransInInvestmentAcsVch.Checked = True
            Chk_CashTransInFixedAssetsAcsVch.Checked = True
            ' The last four boxes sit under no section comment, but the master box still reaches
            ' them. A new box added to the block must be added to both branches here and to all
            ' nine label lists below, or it will drift out of step.
            Chk_CashPaymentsAccountedInReceiptVch.Checked = True
            Chk_CashReceiptAccountedInPaymentsVch.Checked = True
            Chk_ExpensesPaidThroughCashVch.Checked = True
            Chk_IncomeReceivedInCashVch.Checked = True
        ElseIf Chk_SelectAll4Vchrs.Checked = False Then
            ' Checked is a Boolean, so this branch runs exactly when the first one does not.
            ' Between them every change of the master box reaches all sixteen boxes.
            Chk_CashReceiptsVch.Checked = False
            Chk_CashPaymentsVch.Checked = False
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Checked = False
            Chk_CashReceiptsmorethan2LakhVch.Checked = False
            Chk_CashPaymentsmorethan10KVch.Checked = False
            Chk_CashPaymentsmorethan2LakhVch.Checked = False
            Chk_ContraTransactionsVch.Checked = False
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Checked = False
            Chk_TransInCapitalAcsotherthanCashVch.Checked = False
            Chk_CashTransInUnsecuredLoansVch.Checked = False
            Chk_CashTransInInvestmentAcsVch.Checked = False
            Chk_CashTransInFixedAssetsAcsVch.Checked = False
            Chk_CashPaymentsAccountedInReceiptVch.Checked = False
            Chk_CashReceiptAccountedInPaymentsVch.Checked = False
            Chk_ExpensesPaidThroughCashVch.Checked = False
            Chk_IncomeReceivedInCashVch.Checked = False
        End If
    End Sub

    '*************************************
    'Radio Buttons Vouchers
    '*************************************
    Private Sub Rb_Vouchers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Vouchers.CheckedChanged
        ' The handler reads the whole radio group, not just its own button. If Vouchers was just
        ' unchecked, it falls through to whichever of Ledgers or Breakup is now checked and writes
        ' that label. If none of the three is checked, no label changes.
        If Rb_Vouchers.Checked = True Then

            ' Only Text changes here; which boxes are ticked is left as it was, so switching mode
            ' keeps the user's selection.
            Chk_CashReceiptsVch.Text = "Vouchers"
            Chk_CashPaymentsVch.Text = "Vouchers"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Vouchers"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Vouchers"
            Chk_CashPaymentsmorethan10KVch.Text = "Vouchers"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Vouchers"
            Chk_ContraTransactionsVch.Text = "Vouchers"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Vouchers"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Vouchers"
            Chk_CashTransInUnsecuredLoansVch.Text = "Vouchers"
            Chk_CashTransInInvestmentAcsVch.Text = "Vouchers"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Vouchers"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Vouchers"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Vouchers"
            Chk_ExpensesPaidThroughCashVch.Text = "Vouchers"
            Chk_IncomeReceivedInCashVch.Text = "Vouchers"

            ' The master box is relabelled too, so its caption names the current mode, for example
            ' "Select All for Vouchers".
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"

        ElseIf Rb_Ledgers.Checked = True Then

            ' Reached when the Vouchers button has just been cleared and Ledgers holds the check.
            ' The list is the same sixteen boxes in the same order as the Vouchers branch.
            Chk_CashReceiptsVch.Text = "Ledgers"
            Chk_CashPaymentsVch.Text = "Ledgers"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Ledgers"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Ledgers"
            Chk_CashPaymentsmorethan10KVch.Text = "Ledgers"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Ledgers"
            Chk_ContraTransactionsVch.Text = "Ledgers"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Ledgers"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Ledgers"
            Chk_CashTransInUnsecuredLoansVch.Text = "Ledgers"
            Chk_CashTransInInvestmentAcsVch.Text = "Ledgers"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Ledgers"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Ledgers"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Ledgers"
            Chk_ExpensesPaidThroughCashVch.Text = "Ledgers"
            Chk_IncomeReceivedInCashVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            ' Reached when Breakup holds the check. This gives the same sixteen "Breakup" labels
            ' that the Breakup handler writes.
            Chk_CashReceiptsVch.Text = "Breakup"
            Chk_CashPaymentsVch.Text = "Breakup"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Breakup"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Breakup"
            Chk_CashPaymentsmorethan10KVch.Text = "Breakup"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Breakup"
            Chk_ContraTransactionsVch.Text = "Breakup"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Breakup"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Breakup"
            Chk_CashTransInUnsecuredLoansVch.Text = "Breakup"
            Chk_CashTransInInvestmentAcsVch.Text = "Breakup"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Breakup"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Breakup"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Breakup"
            Chk_ExpensesPaidThroughCashVch.Text = "Breakup"
            Chk_IncomeReceivedInCashVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub

    ''' <summary>
    ''' The Ledgers handler tests Ledgers first and then Vouchers and Breakup. For any radio state
    ''' it writes the same labels the other two handlers would write. For example, moving from
    ''' Ledgers to Breakup makes this handler run with Ledgers cleared, and it still writes
    ''' "Breakup".
    ''' </summary>
    Private Sub Rb_Ledgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledgers.CheckedChanged
        ' Checked on its own button means this event came from the button being selected, not
        ' cleared.
        If Rb_Ledgers.Checked = True Then

            ' The label set matches the Ledgers branch of the other two handlers word for word,
            ' which keeps the handlers interchangeable.
            Chk_CashReceiptsVch.Text = "Ledgers"
            Chk_CashPaymentsVch.Text = "Ledgers"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Ledgers"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Ledgers"
            Chk_CashPaymentsmorethan10KVch.Text = "Ledgers"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Ledgers"
            Chk_ContraTransactionsVch.Text = "Ledgers"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Ledgers"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Ledgers"
            Chk_CashTransInUnsecuredLoansVch.Text = "Ledgers"
            Chk_CashTransInInvestmentAcsVch.Text = "Ledgers"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Ledgers"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Ledgers"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Ledgers"
            Chk_ExpensesPaidThroughCashVch.Text = "Ledgers"
            Chk_IncomeReceivedInCashVch.Text = "Ledgers"

            ' The master caption follows the mode, so here it reads "Select All for Ledgers".
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_Vouchers.Checked = True Then
            ' This runs when Ledgers has just been cleared and Vouchers holds the check.
            Chk_CashReceiptsVch.Text = "Vouchers"
            Chk_CashPaymentsVch.Text = "Vouchers"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Vouchers"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Vouchers"
            Chk_CashPaymentsmorethan10KVch.Text = "Vouchers"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Vouchers"
            Chk_ContraTransactionsVch.Text = "Vouchers"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Vouchers"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Vouchers"
            Chk_CashTransInUnsecuredLoansVch.Text = "Vouchers"
            Chk_CashTransInInvestmentAcsVch.Text = "Vouchers"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Vouchers"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Vouchers"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Vouchers"
            Chk_ExpensesPaidThroughCashVch.Text = "Vouchers"
            Chk_IncomeReceivedInCashVch.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            ' This runs when Ledgers has just been cleared and Breakup holds the check.
            Chk_CashReceiptsVch.Text = "Breakup"
            Chk_CashPaymentsVch.Text = "Breakup"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Breakup"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Breakup"
            Chk_CashPaymentsmorethan10KVch.Text = "Breakup"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Breakup"
            Chk_ContraTransactionsVch.Text = "Breakup"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Breakup"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Breakup"
            Chk_CashTransInUnsecuredLoansVch.Text = "Breakup"
            Chk_CashTransInInvestmentAcsVch.Text = "Breakup"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Breakup"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Breakup"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Breakup"
            Chk_ExpensesPaidThroughCashVch.Text = "Breakup"
            Chk_IncomeReceivedInCashVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub

    ''' <summary>
    ''' The Breakup handler tests Breakup first, then Ledgers, then Vouchers. Like the other two, it
    ''' leaves every label unchanged when no button in the group is checked.
    ''' </summary>
    Private Sub Rb_DailyBreakup_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DailyBreakup.CheckedChanged
        ' Breakup itself has just been selected, so all seventeen captions switch to the breakup
        ' wording.
        If Rb_DailyBreakup.Checked = True Then
            Chk_CashReceiptsVch.Text = "Breakup"
            Chk_CashPaymentsVch.Text = "Breakup"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Breakup"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Breakup"
            Chk_CashPaymentsmorethan10KVch.Text = "Breakup"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Breakup"
            Chk_ContraTransactionsVch.Text = "Breakup"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Breakup"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Breakup"
            Chk_CashTransInUnsecuredLoansVch.Text = "Breakup"
            Chk_CashTransInInvestmentAcsVch.Text = "Breakup"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Breakup"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Breakup"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Breakup"
            Chk_ExpensesPaidThroughCashVch.Text = "Breakup"
            Chk_IncomeReceivedInCashVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        ElseIf Rb_Ledgers.Checked = True Then
            ' Breakup has just been cleared and Ledgers holds the check. The sixteen "Ledgers"
            ' labels and the master caption match what the Ledgers handler writes.
            Chk_CashReceiptsVch.Text = "Ledgers"
            Chk_CashPaymentsVch.Text = "Ledgers"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Ledgers"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Ledgers"
            Chk_CashPaymentsmorethan10KVch.Text = "Ledgers"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Ledgers"
            Chk_ContraTransactionsVch.Text = "Ledgers"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Ledgers"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Ledgers"
            Chk_CashTransInUnsecuredLoansVch.Text = "Ledgers"
            Chk_CashTransInInvestmentAcsVch.Text = "Ledgers"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Ledgers"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Ledgers"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Ledgers"
            Chk_ExpensesPaidThroughCashVch.Text = "Ledgers"
            Chk_IncomeReceivedInCashVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_Vouchers.Checked = True Then
            ' Breakup has just been cleared and Vouchers holds the check. Any change to a label
            ' text here must also be made in the Vouchers branches of the other two handlers, or
            ' the caption will depend on which event fired last.
            Chk_CashReceiptsVch.Text = "Vouchers"
            Chk_CashPaymentsVch.Text = "Vouchers"
            ' Cash/Bank Vouchers
            Chk_CashReceiptsmorethan10KVch.Text = "Vouchers"
            Chk_CashReceiptsmorethan2LakhVch.Text = "Vouchers"
            Chk_CashPaymentsmorethan10KVch.Text = "Vouchers"
            Chk_CashPaymentsmorethan2LakhVch.Text = "Vouchers"
            Chk_ContraTransactionsVch.Text = "Vouchers"
            ' Capital Vouchers
            Chk_CashTransInCapitalAcsVch.Text = "Vouchers"
            Chk_TransInCapitalAcsotherthanCashVch.Text = "Vouchers"
            Chk_CashTransInUnsecuredLoansVch.Text = "Vouchers"
            Chk_CashTransInInvestmentAcsVch.Text = "Vouchers"
            Chk_CashTransInFixedAssetsAcsVch.Text = "Vouchers"

            Chk_CashPaymentsAccountedInReceiptVch.Text = "Vouchers"
            Chk_CashReceiptAccountedInPaymentsVch.Text = "Vouchers"
            Chk_ExpensesPaidThroughCashVch.Text = "Vouchers"
            Chk_IncomeReceivedInCashVch.Text = "Vouchers"
            ' This is the final caption write; the master box ends with the same mode wording as
            ' the sixteen boxes.
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        End If
    End Sub

End Class
