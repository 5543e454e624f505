' Keeps the cash and bank audit form's selection checkboxes in step with each other and with the
' report-mode radio buttons. Each of sixteen main checkboxes drives a paired voucher checkbox:
' ticking the main box enables and ticks the voucher box, and clearing it disables and clears the
' voucher box. Each main handler then re-tests whether Chk_SelectAll4Vchrs may be used. That box
' stays enabled only while at least one fixed group of four main boxes is fully ticked; otherwise
' it is cleared and disabled. Ticking a voucher box, by hand or through its main box, raises that
' box's own handler, which selects Rb_Vouchers when none of Rb_Vouchers, Rb_Ledgers and
' Rb_DailyBreakup is selected.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ties Chk_CashReceiptsVch to this box, so the voucher box can only be changed by the user
    ''' while this box is ticked. Setting the voucher box's Checked raises its own CheckedChanged
    ''' handler only when the value actually changes, and that handler may then select Rb_Vouchers.
    ''' </summary>
    Private Sub Chk_CashReceipts_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceipts.CheckedChanged
        If Chk_CashReceipts.Checked = True Then
            Chk_CashReceiptsVch.Enabled = True
            Chk_CashReceiptsVch.Checked = True
        Else
            ' Clearing the voucher box leaves the radio buttons as they are, because the voucher
            ' handlers react only to a tick and never to a clear.
            Chk_CashReceiptsVch.Enabled = False
            Chk_CashReceiptsVch.Checked = False
        End If

        ' Enables Chk_SelectAll4Vchrs only when some group of four main boxes is fully ticked;
        ' this box, Chk_CashPayments and the two receipt threshold boxes make up the first group.
        ' VB's And and Or evaluate every operand here, which is harmless because reading Checked
        ' has no side effect. Example: group one fully ticked except Chk_CashPayments, with no
        ' other group complete, gives False, so the box is cleared and disabled.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' The box is cleared before it is disabled, so this handler never leaves it ticked
            ' while disabled. When the test passes, its current tick is kept rather than set.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pairing rule as the receipts box, applied to Chk_CashPayments and Chk_CashPaymentsVch.
    ''' </summary>
    Private Sub Chk_CashPayments_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPayments.CheckedChanged
        If Chk_CashPayments.Checked = True Then
            Chk_CashPaymentsVch.Enabled = True
            Chk_CashPaymentsVch.Checked = True
        Else
            Chk_CashPaymentsVch.Enabled = False
            Chk_CashPaymentsVch.Checked = False
        End If

        ' This is the same four-group test as in every other main handler. A change to the
        ' grouping has to be made in all sixteen copies; otherwise the state of
        ' Chk_SelectAll4Vchrs would depend on which box was clicked last.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the receipts-above-10K box with Chk_CashReceiptsmorethan10KVch, enabling and ticking
    ''' it on a tick and disabling and clearing it on a clear.
    ''' </summary>
    Private Sub Chk_CashReceiptsMoreThan10K_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptsMoreThan10K.CheckedChanged
        If Chk_CashReceiptsMoreThan10K.Checked = True Then
            Chk_CashReceiptsmorethan10KVch.Enabled = True
            Chk_CashReceiptsmorethan10KVch.Checked = True
        Else
            Chk_CashReceiptsmorethan10KVch.Enabled = False
            Chk_CashReceiptsmorethan10KVch.Checked = False
        End If

        ' This box is the third member of group one. If it is the last box of that group to be
        ' ticked, the test turns True and Chk_SelectAll4Vchrs becomes enabled but stays unticked
        ' until the user ticks it.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the receipts-above-2-lakh box with Chk_CashReceiptsmorethan2LakhVch in the same way as
    ''' the other main boxes.
    ''' </summary>
    Private Sub Chk_CashReceiptsMoreThan2Lakh_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptsMoreThan2Lakh.CheckedChanged
        If Chk_CashReceiptsMoreThan2Lakh.Checked = True Then
            Chk_CashReceiptsmorethan2LakhVch.Enabled = True
            Chk_CashReceiptsmorethan2LakhVch.Checked = True
        Else
            Chk_CashReceiptsmorethan2LakhVch.Enabled = False
            Chk_CashReceiptsmorethan2LakhVch.Checked = False
        End If

        ' This box completes group one. Example: if group one was the only complete group,
        ' clearing this box makes all four bracketed terms False, so Chk_SelectAll4Vchrs is
        ' cleared and disabled even though the other three boxes of the group are still ticked.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the payments-above-10K box with Chk_CashPaymentsmorethan10KVch; the voucher box
    ''' follows this box's tick both ways.
    ''' </summary>
    Private Sub Chk_CashPaymentsMoreThan10K_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsMoreThan10K.CheckedChanged
        If Chk_CashPaymentsMoreThan10K.Checked = True Then
            Chk_CashPaymentsmorethan10KVch.Enabled = True
            Chk_CashPaymentsmorethan10KVch.Checked = True
        Else
            Chk_CashPaymentsmorethan10KVch.Enabled = False
            Chk_CashPaymentsmorethan10KVch.Checked = False
        End If

        ' This box opens group two. Example: group two fully ticked while group one lacks
        ' Chk_CashReceipts still gives True, because any single complete group is enough to enable
        ' Chk_SelectAll4Vchrs.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Pairs the payments-above-2-lakh box with Chk_CashPaymentsmorethan2LakhVch and then re-tests
    ''' the four groups.
    ''' </summary>
    Private Sub Chk_CashPaymentsMoreThan2Lakh_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsMoreThan2Lakh.CheckedChanged
        If Chk_CashPaymentsMoreThan2Lakh.Checked = True Then
            Chk_CashPaymentsmorethan2LakhVch.Enabled = True
            Chk_CashPaymentsmorethan2LakhVch.Checked = True
        Else
            Chk_CashPaymentsmorethan2LakhVch.Enabled = False
            Chk_CashPaymentsmorethan2LakhVch.Checked = False
        End If

        ' This box is the second member of group two. Ticking it cannot disable
        ' Chk_SelectAll4Vchrs; only clearing a box can turn a True test False.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_ContraTransactions with Chk_ContraTransactionsVch. The nested voucher handler runs
    ''' inside this one, before the group test below is evaluated.
    ''' </summary>
    Private Sub Chk_ContraTransactions_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ContraTransactions.CheckedChanged
        If Chk_ContraTransactions.Checked = True Then
            Chk_ContraTransactionsVch.Enabled = True
            Chk_ContraTransactionsVch.Checked = True
        Else
            Chk_ContraTransactionsVch.Enabled = False
            Chk_ContraTransactionsVch.Checked = False
        End If

        ' This box is the third member of group two, alongside the two payment threshold boxes and
        ' Chk_CashTransInCapitalAcs.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the cash-in-capital-accounts box with Chk_CashTransInCapitalAcsVch.
    ''' </summary>
    Private Sub Chk_CashTransInCapitalAcs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInCapitalAcs.CheckedChanged
        If Chk_CashTransInCapitalAcs.Checked = True Then
            Chk_CashTransInCapitalAcsVch.Enabled = True
            Chk_CashTransInCapitalAcsVch.Checked = True
        Else
            Chk_CashTransInCapitalAcsVch.Enabled = False
            Chk_CashTransInCapitalAcsVch.Checked = False
        End If

        ' This box closes group two, not group three. Its near namesake
        ' Chk_TransInCapitalAcsOtherThanCash opens group three, so ticking both does not by itself
        ' complete either group.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_TransInCapitalAcsOtherThanCash with Chk_TransInCapitalAcsotherthanCashVch,
    ''' following the same enable-and-tick rule.
    ''' </summary>
    Private Sub Chk_TransInCapitalAcsOtherThanCash_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInCapitalAcsOtherThanCash.CheckedChanged
        If Chk_TransInCapitalAcsOtherThanCash.Checked = True Then
            Chk_TransInCapitalAcsotherthanCashVch.Enabled = True
            Chk_TransInCapitalAcsotherthanCashVch.Checked = True
        Else
            Chk_TransInCapitalAcsotherthanCashVch.Enabled = False
            Chk_TransInCapitalAcsotherthanCashVch.Checked = False
        End If

        ' This box opens group three, together with the unsecured loan, investment and fixed asset
        ' boxes. All four must be ticked for that group to count.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the unsecured loans box with Chk_CashTransInUnsecuredLoansVch.
    ''' </summary>
    Private Sub Chk_CashTransInUnsecuredLoans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInUnsecuredLoans.CheckedChanged
        If Chk_CashTransInUnsecuredLoans.Checked = True Then
            Chk_CashTransInUnsecuredLoansVch.Enabled = True
            Chk_CashTransInUnsecuredLoansVch.Checked = True
        Else
            Chk_CashTransInUnsecuredLoansVch.Enabled = False
            Chk_CashTransInUnsecuredLoansVch.Checked = False
        End If

        ' This box is the second member of group three. Clearing it disables Chk_SelectAll4Vchrs
        ' unless group one, two or four is still complete.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the investment accounts box with Chk_CashTransInInvestmentAcsVch.
    ''' </summary>
    Private Sub Chk_CashTransInInvestmentAcs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInInvestmentAcs.CheckedChanged
        If Chk_CashTransInInvestmentAcs.Checked = True Then
            Chk_CashTransInInvestmentAcsVch.Enabled = True
            Chk_CashTransInInvestmentAcsVch.Checked = True
        Else
            Chk_CashTransInInvestmentAcsVch.Enabled = False
            Chk_CashTransInInvestmentAcsVch.Checked = False
        End If

        ' This box is the third member of group three. The result is recomputed from all sixteen
        ' main boxes each time, so the order in which they are ticked does not matter.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_CashTransInFixedAssetAcs with Chk_CashTransInFixedAssetsAcsVch; the voucher box's
    ''' name uses the plural form.
    ''' </summary>
    Private Sub Chk_CashTransInFixedAssetAcs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInFixedAssetAcs.CheckedChanged
        If Chk_CashTransInFixedAssetAcs.Checked = True Then
            Chk_CashTransInFixedAssetsAcsVch.Enabled = True
            Chk_CashTransInFixedAssetsAcsVch.Checked = True
        Else
            Chk_CashTransInFixedAssetsAcsVch.Enabled = False
            Chk_CashTransInFixedAssetsAcsVch.Checked = False
        End If

        ' This box closes group three. Example: the other three members ticked and this one ticked
        ' last gives True, which enables Chk_SelectAll4Vchrs.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the payments-accounted-in-receipt box with Chk_CashPaymentsAccountedInReceiptVch.
    ''' </summary>
    Private Sub Chk_CashPaymentsAccountedInReceipt_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsAccountedInReceipt.CheckedChanged
        If Chk_CashPaymentsAccountedInReceipt.Checked = True Then
            Chk_CashPaymentsAccountedInReceiptVch.Enabled = True
            Chk_CashPaymentsAccountedInReceiptVch.Checked = True
        Else
            Chk_CashPaymentsAccountedInReceiptVch.Enabled = False
            Chk_CashPaymentsAccountedInReceiptVch.Checked = False
        End If

        ' This box opens group four, the last group, which also holds the
        ' receipts-accounted-in-payment, expenses and income boxes.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_CashReceiptsAccountedInPayment with Chk_CashReceiptAccountedInPaymentsVch; the
    ''' voucher box's name has singular Receipt and plural Payments.
    ''' </summary>
    Private Sub Chk_CashReceiptsAccountedInPayment_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptsAccountedInPayment.CheckedChanged
        If Chk_CashReceiptsAccountedInPayment.Checked = True Then
            Chk_CashReceiptAccountedInPaymentsVch.Enabled = True
            Chk_CashReceiptAccountedInPaymentsVch.Checked = True
        Else
            Chk_CashReceiptAccountedInPaymentsVch.Enabled = False
            Chk_CashReceiptAccountedInPaymentsVch.Checked = False
        End If

        ' This box is the second member of group four. As in every handler, a False result
        ' overrides any tick the user had placed on Chk_SelectAll4Vchrs.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the expenses-paid-through-cash box with Chk_ExpensesPaidThroughCashVch.
    ''' </summary>
    Private Sub Chk_ExpensesPaidThroughCash_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpensesPaidThroughCash.CheckedChanged
        If Chk_ExpensesPaidThroughCash.Checked = True Then
            Chk_ExpensesPaidThroughCashVch.Enabled = True
            Chk_ExpensesPaidThroughCashVch.Checked = True
        Else
            Chk_ExpensesPaidThroughCashVch.Enabled = False
            Chk_ExpensesPaidThroughCashVch.Checked = False
        End If

        ' This box is the third member of group four. Only the four bracketed groups count;
        ' ticking any four main boxes that span different groups leaves the test False.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs the income-received-in-cash box with Chk_IncomeReceivedInCashVch, the last of the
    ''' sixteen pairings.
    ''' </summary>
    Private Sub Chk_IncomeReceivedInCash_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IncomeReceivedInCash.CheckedChanged
        If Chk_IncomeReceivedInCash.Checked = True Then
            Chk_IncomeReceivedInCashVch.Enabled = True
            Chk_IncomeReceivedInCashVch.Checked = True
        Else
            Chk_IncomeReceivedInCashVch.Enabled = False
            Chk_IncomeReceivedInCashVch.Checked = False
        End If

        ' This box closes group four. Example: with all sixteen main boxes ticked every term is
        ' True, and clearing any one box still leaves three complete groups, so the button stays
        ' enabled.
        If (Chk_CashReceipts.Checked And Chk_CashPayments.Checked And Chk_CashReceiptsMoreThan10K.Checked And Chk_CashReceiptsMoreThan2Lakh.Checked) Or (Chk_CashPaymentsMoreThan10K.Checked And Chk_CashPaymentsMoreThan2Lakh.Checked And Chk_ContraTransactions.Checked And Chk_CashTransInCapitalAcs.Checked) Or (Chk_TransInCapitalAcsOtherThanCash.Checked And Chk_CashTransInUnsecuredLoans.Checked And Chk_CashTransInInvestmentAcs.Checked And Chk_CashTransInFixedAssetAcs.Checked) Or (Chk_CashPaymentsAccountedInReceipt.Checked And Chk_CashReceiptsAccountedInPayment.Checked And Chk_ExpensesPaidThroughCash.Checked And Chk_IncomeReceivedInCash.Checked) Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When this voucher box becomes ticked and no report mode is selected, selects Rb_Vouchers as
    ''' the default. A mode the user has already picked, such as Rb_Ledgers, is left alone.
    ''' </summary>
    Private Sub Chk_CashReceiptsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptsVch.CheckedChanged
        If Chk_CashReceiptsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default-mode rule for the cash payments voucher box. Clearing the box does nothing
    ''' here, so the chosen mode survives.
    ''' </summary>
    Private Sub Chk_CashPaymentsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsVch.CheckedChanged
        If Chk_CashPaymentsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defaults to Rb_Vouchers only when all three mode buttons are unselected; this runs both on a
    ''' user tick and on the tick made by the receipts-above-10K handler.
    ''' </summary>
    Private Sub Chk_CashReceiptsmorethan10KVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptsmorethan10KVch.CheckedChanged
        If Chk_CashReceiptsmorethan10KVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the receipts-above-2-lakh voucher box, which is ticked automatically
    ''' whenever its main box is ticked.
    ''' </summary>
    Private Sub Chk_CashReceiptsmorethan2LakhVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptsmorethan2LakhVch.CheckedChanged
        If Chk_CashReceiptsmorethan2LakhVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the payments-above-10K voucher box. If a mode is already selected, the
    ''' nested test fails and nothing changes.
    ''' </summary>
    Private Sub Chk_CashPaymentsmorethan10KVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsmorethan10KVch.CheckedChanged
        If Chk_CashPaymentsmorethan10KVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the payments-above-2-lakh voucher box.
    ''' </summary>
    Private Sub Chk_CashPaymentsmorethan2LakhVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsmorethan2LakhVch.CheckedChanged
        If Chk_CashPaymentsmorethan2LakhVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the contra voucher box. Because And evaluates all three radio tests,
    ''' this only checks state and changes nothing unless all three are unselected.
    ''' </summary>
    Private Sub Chk_ContraTransactionsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ContraTransactionsVch.CheckedChanged
        If Chk_ContraTransactionsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the cash-in-capital-accounts voucher box.
    ''' </summary>
    Private Sub Chk_CashTransInCapitalAcsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInCapitalAcsVch.CheckedChanged
        If Chk_CashTransInCapitalAcsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the voucher box paired with Chk_TransInCapitalAcsOtherThanCash.
    ''' </summary>
    Private Sub Chk_TransInCapitalAcsotherthanCashVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInCapitalAcsotherthanCashVch.CheckedChanged
        If Chk_TransInCapitalAcsotherthanCashVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the unsecured loans voucher box.
    ''' </summary>
    Private Sub Chk_CashTransInUnsecuredLoansVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInUnsecuredLoansVch.CheckedChanged
        If Chk_CashTransInUnsecuredLoansVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the investment accounts voucher box.
    ''' </summary>
    Private Sub Chk_CashTransInInvestmentAcsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInInvestmentAcsVch.CheckedChanged
        If Chk_CashTransInInvestmentAcsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the fixed assets voucher box, whose handler name uses the plural
    ''' FixedAssets spelling.
    ''' </summary>
    Private Sub Chk_CashTransInFixedAssetsAcsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashTransInFixedAssetsAcsVch.CheckedChanged
        If Chk_CashTransInFixedAssetsAcsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the payments-accounted-in-receipt voucher box.
    ''' </summary>
    Private Sub Chk_CashPaymentsAccountedInReceiptVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashPaymentsAccountedInReceiptVch.CheckedChanged
        If Chk_CashPaymentsAccountedInReceiptVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the receipts-accounted-in-payments voucher box.
    ''' </summary>
    Private Sub Chk_CashReceiptAccountedInPaymentsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CashReceiptAccountedInPaymentsVch.CheckedChanged
        If Chk_CashReceiptAccountedInPaymentsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the expenses-paid-through-cash voucher box.
    ''' </summary>
    Private Sub Chk_ExpensesPaidThroughCashVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpensesPaidThroughCashVch.CheckedChanged
        If Chk_ExpensesPaidThroughCashVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default-mode rule for the income-received-in-cash voucher box; like the other fifteen, it
    ''' only sets Rb_Vouchers and never clears a radio button.
    ''' </summary>
    Private Sub Chk_IncomeReceivedInCashVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IncomeReceivedInCashVch.CheckedChanged
        If Chk_IncomeReceivedInCashVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

End Class
