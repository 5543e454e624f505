' Keeps the audit-exception option controls consistent with each other: twelve exception checks, a
' detail box paired with each check, a select-all box for the detail boxes, and three mode radios
' whose choice sets every detail caption. Control moves through chained CheckedChanged events. A
' check handler enables or clears its own detail box, then recomputes whether select-all may be
' used, and unticking select-all makes its handler clear all twelve detail boxes. Ticking a detail
' box while no mode is chosen ticks Rb_Vouchers, and that radio's handler relabels the detail
' boxes and the select-all box. The controls' own Checked, Enabled and Text properties are the
' only shared state, and every check handler rereads all twelve checks instead of keeping a count.
Imports System.Drawing.Text
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports WINCER_GRD
Imports WINCER_PF
Imports WINCER_Tab.CustomTabControl
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declaring these detail boxes WithEvents lets a method subscribe to their events through a
    ''' Handles clause.
    ''' </summary>
    Friend WithEvents Chk_AcsSquaredOffDuringYear_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TransactionsonHolidays_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VouchersCreditorsLedgersJVs_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VouchersDebtorsLedgersJVs_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VouchersWithNoNarrations_Vch As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' All twelve check handlers follow this pattern. First the detail box is kept in step with its
    ''' check, then the handler works out whether select-all may be used.
    ''' </summary>
    Private Sub Chk_TransInCapitalWIP_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInCapitalWIP.CheckedChanged
        ' WinForms raises CheckedChanged after the value has changed, so Checked already holds the
        ' new state the user just chose.
        If Chk_TransInCapitalWIP.Checked = True Then
            ' This only enables the detail box; it stays unticked until the user chooses it.
            Chk_TransInCapitalWIP_Vch.Enabled = True
        Else
            ' The detail box is cleared as well as disabled, so no detail request stays ticked
            ' after its check is dropped. Checked can still be set on a disabled box, so the clear
            ' takes effect.
            Chk_TransInCapitalWIP_Vch.Enabled = False
            ' Clearing a ticked detail box raises that box's own CheckedChanged. The detail
            ' handler acts only when the box becomes True, so clearing it never changes the mode
            ' radios.
            Chk_TransInCapitalWIP_Vch.Checked = False
        End If

        ' Select-all is allowed only when all twelve checks are ticked. The same list is repeated
        ' in every check handler, so adding or removing a check means editing each copy, the
        ' select-all handler and both radio handlers. VB And evaluates every operand, which costs
        ' little here because each is a property read.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            ' Enabling does not tick select-all; the user still decides.
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' WinForms raises CheckedChanged only when the value actually changes. If select-all
            ' was ticked, going to False raises the event, and Chk_SelectAll4Vchrs_CheckedChanged
            ' clears all twelve detail boxes, including any the user ticked one by one. If it was
            ' already unticked, no event fires.
            Chk_SelectAll4Vchrs.Checked = False
            ' Disabling comes after the clear, so select-all ends both unticked and unusable until
            ' all twelve checks are ticked again. Its caption is left alone; only the mode radios
            ' change it.
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This follows the same pattern as Chk_TransInCapitalWIP_CheckedChanged, but for the debtors
    ''' check and its own detail box.
    ''' </summary>
    Private Sub Chk_DebtorsLedgersBalancesLT1000_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_DebtorsLedgersBalancesLT1000.CheckedChanged
        If Chk_DebtorsLedgersBalancesLT1000.Checked = True Then
            Chk_DebtorsLedgersBalancesLT1000_Vch.Enabled = True
        Else
            Chk_DebtorsLedgersBalancesLT1000_Vch.Enabled = False
            ' This clear runs before the select-all test below. So if select-all is then unticked
            ' and clears every detail box, this one is already False and raises no second event.
            Chk_DebtorsLedgersBalancesLT1000_Vch.Checked = False
        End If
        ' Worked example: all twelve checks and select-all are ticked, and the user unticks this
        ' check. Its detail box clears, this test becomes False, select-all goes False and its
        ' handler clears the other eleven detail boxes, and then select-all is disabled.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the creditors check the same way: first its detail box, then the select-all
    ''' test.
    ''' </summary>
    Private Sub Chk_CreditorsLedgersBalancesLT1000_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CreditorsLedgersBalancesLT1000.CheckedChanged
        If Chk_CreditorsLedgersBalancesLT1000.Checked = True Then
            Chk_CreditorsLedgersBalancesLT1000_Vch.Enabled = True
        Else
            Chk_CreditorsLedgersBalancesLT1000_Vch.Enabled = False
            Chk_CreditorsLedgersBalancesLT1000_Vch.Checked = False
        End If
        ' Worked example: eleven checks are ticked and the user ticks this one as the twelfth. All
        ' twelve operands are now True, so select-all becomes enabled, but it and this check's
        ' detail box both stay unticked.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' If select-all was already unticked, this assignment changes nothing and raises no
            ' event; only the Enabled line below has any effect.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the fixed-asset check with the same two steps as the other check handlers.
    ''' </summary>
    Private Sub Chk_FixedAssetsPurchasedLT5000_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetsPurchasedLT5000.CheckedChanged
        If Chk_FixedAssetsPurchasedLT5000.Checked = True Then
            Chk_FixedAssetsPurchasedLT5000_Vch.Enabled = True
        Else
            Chk_FixedAssetsPurchasedLT5000_Vch.Enabled = False
            Chk_FixedAssetsPurchasedLT5000_Vch.Checked = False
        End If
        ' The test is rebuilt from all twelve boxes each time, not kept as a running count. So
        ' ticks and unticks in any order reach the same result, and a missed event cannot leave
        ' the total out of step.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the no-narration check with the same two steps as the other check handlers.
    ''' </summary>
    Private Sub Chk_VouchersWithNoNarrations_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_VouchersWithNoNarrations.CheckedChanged
        If Chk_VouchersWithNoNarrations.Checked = True Then
            Chk_VouchersWithNoNarrations_Vch.Enabled = True
        Else
            Chk_VouchersWithNoNarrations_Vch.Enabled = False
            Chk_VouchersWithNoNarrations_Vch.Checked = False
        End If
        ' The result depends only on the current state of the twelve checks, not on which one
        ' raised the event. So every copy of this test must name the same twelve controls.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the debtors-JV check with the same two steps as the other check handlers.
    ''' </summary>
    Private Sub Chk_VouchersDebtorsLedgersJVs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_VouchersDebtorsLedgersJVs.CheckedChanged
        If Chk_VouchersDebtorsLedgersJVs.Checked = True Then
            Chk_VouchersDebtorsLedgersJVs_Vch.Enabled = True
        Else
            Chk_VouchersDebtorsLedgersJVs_Vch.Enabled = False
            ' The detail box's Checked is reset even though it is disabled; a disabled CheckBox
            ' still accepts a value set in code.
            Chk_VouchersDebtorsLedgersJVs_Vch.Checked = False
        End If
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the creditors-JV check with the same two steps as the other check handlers.
    ''' </summary>
    Private Sub Chk_VouchersCreditorsLedgersJVs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_VouchersCreditorsLedgersJVs.CheckedChanged
        If Chk_VouchersCreditorsLedgersJVs.Checked = True Then
            Chk_VouchersCreditorsLedgersJVs_Vch.Enabled = True
        Else
            Chk_VouchersCreditorsLedgersJVs_Vch.Enabled = False
            Chk_VouchersCreditorsLedgersJVs_Vch.Checked = False
        End If
        ' When this check is ticked but any other check is still unticked, the Else branch runs
        ' and keeps select-all disabled and unticked.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the holiday-transactions check with the same two steps as the other check
    ''' handlers.
    ''' </summary>
    Private Sub Chk_TransactionsonHolidays_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransactionsonHolidays.CheckedChanged
        If Chk_TransactionsonHolidays.Checked = True Then
            ' Enabling does not tick the detail box. A detail box becomes ticked only through the
            ' user or through select-all.
            Chk_TransactionsonHolidays_Vch.Enabled = True
        Else
            Chk_TransactionsonHolidays_Vch.Enabled = False
            Chk_TransactionsonHolidays_Vch.Checked = False
        End If
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the squared-off-accounts check with the same two steps as the other check
    ''' handlers.
    ''' </summary>
    Private Sub Chk_AcsSquaredOffDuringYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AcsSquaredOffDuringYear.CheckedChanged
        If Chk_AcsSquaredOffDuringYear.Checked = True Then
            Chk_AcsSquaredOffDuringYear_Vch.Enabled = True
        Else
            Chk_AcsSquaredOffDuringYear_Vch.Enabled = False
            Chk_AcsSquaredOffDuringYear_Vch.Checked = False
        End If
        ' Any single unticked operand makes the whole And False, so select-all cannot be enabled
        ' while even one exception check is off.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the current-year-accounts check with the same two steps as the other check
    ''' handlers.
    ''' </summary>
    Private Sub Chk_AcsOnlyCurrentYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AcsOnlyCurrentYear.CheckedChanged
        If Chk_AcsOnlyCurrentYear.Checked = True Then
            Chk_AcsOnlyCurrentYear_Vch.Enabled = True
        Else
            Chk_AcsOnlyCurrentYear_Vch.Enabled = False
            Chk_AcsOnlyCurrentYear_Vch.Checked = False
        End If
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the stock-items check with the same two steps as the other check handlers.
    ''' </summary>
    Private Sub Chk_StockItemsUsedOnlyCurrentYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_StockItemsUsedOnlyCurrentYear.CheckedChanged
        If Chk_StockItemsUsedOnlyCurrentYear.Checked = True Then
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Enabled = True
        Else
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Enabled = False
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Checked = False
        End If
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles the sales-JV check, the last of the twelve, with the same two steps.
    ''' </summary>
    Private Sub Chk_SalesTransAccountedJVs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SalesTransAccountedJVs.CheckedChanged
        If Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SalesTransAccountedJVs_Vch.Enabled = True
        Else
            Chk_SalesTransAccountedJVs_Vch.Enabled = False
            Chk_SalesTransAccountedJVs_Vch.Checked = False
        End If
        ' The list in this test, the twelve detail assignments in
        ' Chk_SelectAll4Vchrs_CheckedChanged, and the caption lists in the radio handlers all
        ' cover the same twelve pairs.
        If Chk_TransInCapitalWIP.Checked = True And Chk_DebtorsLedgersBalancesLT1000.Checked = True And Chk_CreditorsLedgersBalancesLT1000.Checked = True And Chk_FixedAssetsPurchasedLT5000.Checked = True And Chk_VouchersWithNoNarrations.Checked = True And Chk_VouchersDebtorsLedgersJVs.Checked = True And Chk_VouchersCreditorsLedgersJVs.Checked = True And Chk_TransactionsonHolidays.Checked = True And Chk_AcsSquaredOffDuringYear.Checked = True And Chk_AcsOnlyCurrentYear.Checked = True And Chk_StockItemsUsedOnlyCurrentYear.Checked = True And Chk_SalesTransAccountedJVs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' All twelve detail handlers follow this pattern. Ticking a detail box while no mode is chosen
    ''' defaults the mode to Vouchers, so a detail request always has a mode. Unticking a detail box
    ''' never changes the mode.
    ''' </summary>
    Private Sub Chk_TransInCapitalWIP_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInCapitalWIP_Vch.CheckedChanged
        ' The handler acts only on a tick; when the box is unticked it falls through, so clearing
        ' a detail box leaves the chosen mode alone.
        If Chk_TransInCapitalWIP_Vch.Checked = True Then
            ' All three radios are tested together. If any one is ticked, a mode already exists,
            ' and the user's choice is kept rather than overwritten.
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                ' Setting Checked to True raises Rb_Vouchers.CheckedChanged;
                ' Rb_Vouchers_CheckedChanged is the routine that sets the Vouchers captions.
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This applies the same mode default for the debtors detail box.
    ''' </summary>
    Private Sub Chk_DebtorsLedgersBalancesLT1000_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_DebtorsLedgersBalancesLT1000_Vch.CheckedChanged
        If Chk_DebtorsLedgersBalancesLT1000_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                ' Only when none of the three modes is chosen does this line run, so it can change
                ' the mode at most from none to Vouchers.
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This applies the same mode default for the creditors detail box.
    ''' </summary>
    Private Sub Chk_CreditorsLedgersBalancesLT1000_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CreditorsLedgersBalancesLT1000_Vch.CheckedChanged
        If Chk_CreditorsLedgersBalancesLT1000_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This applies the same mode default for the fixed-asset detail box.
    ''' </summary>
    Private Sub Chk_FixedAssetsPurchasedLT5000_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetsPurchasedLT5000_Vch.CheckedChanged
        If Chk_FixedAssetsPurchasedLT5000_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When this method runs, it applies the same mode default for the no-narration detail box,
    ''' using its own Checked value.
    ''' </summary>
    Private Sub Chk_VouchersWithNoNarrations_Vch_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_VouchersWithNoNarrations_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When this method runs, it applies the same mode default for the debtors-JV detail box.
    ''' </summary>
    Private Sub Chk_VouchersDebtorsLedgersJVs_Vch_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_VouchersDebtorsLedgersJVs_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When this method runs, it applies the same mode default for the creditors-JV detail box.
    ''' </summary>
    Private Sub Chk_VouchersCreditorsLedgersJVs_Vch_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_VouchersCreditorsLedgersJVs_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When this method runs, it applies the same mode default for the holiday detail box.
    ''' </summary>
    Private Sub Chk_TransactionsonHolidays_Vch_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_TransactionsonHolidays_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When this method runs, it applies the same mode default for the squared-off detail box.
    ''' </summary>
    Private Sub Chk_AcsSquaredOffDuringYear_Vch_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_AcsSquaredOffDuringYear_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This applies the same mode default for the current-year-accounts detail box.
    ''' </summary>
    Private Sub Chk_AcsOnlyCurrentYear_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AcsOnlyCurrentYear_Vch.CheckedChanged
        If Chk_AcsOnlyCurrentYear_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_StockItemsUsedOnlyCurrentYear_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_StockItemsUsedOnlyCurrentYear_Vch.CheckedChanged
        If Chk_StockItemsUsedOnlyCurrentYear_Vch.Checked = True Then

            ' The body runs only while this detail box is ticked, and it leaves any mode that is
            ' already chosen unchanged.
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This applies the same mode default for the sales-JV detail box.
    ''' </summary>
    Private Sub Chk_SalesTransAccountedJVs_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SalesTransAccountedJVs_Vch.CheckedChanged
        If Chk_SalesTransAccountedJVs_Vch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Select-all can only be ticked while all twelve checks are ticked, so every detail box is
    ''' enabled when it is set here. Each assignment raises that box's CheckedChanged, so if no mode
    ''' is chosen, the first box defaults it to Vouchers.
    ''' </summary>
    Private Sub Chk_SelectAll4Vchrs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll4Vchrs.CheckedChanged
        ' Checked is Boolean, so the ElseIf below is the exact complement: every event runs one of
        ' the two blocks.
        If Chk_SelectAll4Vchrs.Checked = True Then
            ' Assigning True to a box that is already ticked raises no event, so detail boxes the
            ' user ticked earlier are left as they were. Only the newly ticked ones run their
            ' handlers.
            Chk_TransInCapitalWIP_Vch.Checked = True
            Chk_DebtorsLedgersBalancesLT1000_Vch.Checked = True
            Chk_CreditorsLedgersBalancesLT1000_Vch.Checked = True
            Chk_FixedAssetsPurchasedLT5000_Vch.Checked = True
            Chk_VouchersWithNoNarrations_Vch.Checked = True
            Chk_VouchersDebtorsLedgersJVs_Vch.Checked = True
            Chk_VouchersCreditorsLedgersJVs_Vch.Checked = True
            Chk_TransactionsonHolidays_Vch.Checked = True
            Chk_AcsSquaredOffDuringYear_Vch.Checked = True
            Chk_AcsOnlyCurrentYear_Vch.Checked = True
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Checked = True
            Chk_SalesTransAccountedJVs_Vch.Checked = True
        ElseIf Chk_SelectAll4Vchrs.Checked = False Then
            ' Unticking select-all clears all twelve detail boxes, including any the user ticked
            ' one by one. Each clear raises that box's handler, which does nothing on False, so
            ' the mode radios are kept.
            Chk_TransInCapitalWIP_Vch.Checked = False
            Chk_DebtorsLedgersBalancesLT1000_Vch.Checked = False
            Chk_CreditorsLedgersBalancesLT1000_Vch.Checked = False
            Chk_FixedAssetsPurchasedLT5000_Vch.Checked = False
            Chk_VouchersWithNoNarrations_Vch.Checked = False
            Chk_VouchersDebtorsLedgersJVs_Vch.Checked = False
            Chk_VouchersCreditorsLedgersJVs_Vch.Checked = False
            Chk_TransactionsonHolidays_Vch.Checked = False
            Chk_AcsSquaredOffDuringYear_Vch.Checked = False
            Chk_AcsOnlyCurrentYear_Vch.Checked = False
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Checked = False
            Chk_SalesTransAccountedJVs_Vch.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The captions depend only on which radio is checked, not on which radio raised the event. So
    ''' this runs correctly both when Rb_Vouchers turns on and when it turns off because another
    ''' mode took over. If no radio is checked, the captions stay as they were.
    ''' </summary>
    Private Sub Rb_Vouchers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Vouchers.CheckedChanged
        ' Rb_Vouchers is tested first because it raised the event. When it has just turned off,
        ' the ElseIf branches work out captions for whichever mode is now ticked.
        If Rb_Vouchers.Checked = True Then
            ' Each detail box gets the same caption, the name of the current mode, so all twelve
            ' always read alike.
            Chk_TransInCapitalWIP_Vch.Text = "Vouchers"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Vouchers"
            Chk_VouchersWithNoNarrations_Vch.Text = "Vouchers"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Vouchers"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Vouchers"
            Chk_TransactionsonHolidays_Vch.Text = "Vouchers"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Vouchers"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Vouchers"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Vouchers"
            Chk_SalesTransAccountedJVs_Vch.Text = "Vouchers"
            ' The select-all caption follows the mode too, so it shows which kind of detail it
            ' will tick.
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_Ledgers.Checked = True Then
            ' This branch runs when Vouchers has turned off and Ledgers is the ticked mode. It
            ' writes the same Ledgers captions that Rb_Ledgers_CheckedChanged writes.
            Chk_TransInCapitalWIP_Vch.Text = "Ledgers"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Ledgers"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Ledgers"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Ledgers"
            Chk_VouchersWithNoNarrations_Vch.Text = "Ledgers"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Ledgers"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Ledgers"
            Chk_TransactionsonHolidays_Vch.Text = "Ledgers"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Ledgers"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Ledgers"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Ledgers"
            Chk_SalesTransAccountedJVs_Vch.Text = "Ledgers"
            ' The select-all caption is updated with the detail captions so that both name the
            ' same mode.
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            ' This branch runs when Vouchers has turned off and Breakup is the ticked mode, so
            ' Breakup captions are written even though only the Vouchers and Ledgers events are
            ' handled in this file.
            Chk_TransInCapitalWIP_Vch.Text = "Breakup"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Breakup"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Breakup"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Breakup"
            Chk_VouchersWithNoNarrations_Vch.Text = "Breakup"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Breakup"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Breakup"
            Chk_TransactionsonHolidays_Vch.Text = "Breakup"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Breakup"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Breakup"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Breakup"
            Chk_SalesTransAccountedJVs_Vch.Text = "Breakup"
            ' Only captions change here. Which detail boxes are ticked, and whether select-all is
            ' enabled, stay as they were.
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub

    ''' <summary>
    ''' This uses the same caption table as Rb_Vouchers_CheckedChanged, but its branches test
    ''' Ledgers first where that routine tests Vouchers first. The caption strings in both routines
    ''' must stay identical.
    ''' </summary>
    Private Sub Rb_Ledgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledgers.CheckedChanged
        ' Ledgers is tested first because this radio raised the event. When it has just turned
        ' off, the ElseIf branches take the mode that is now ticked.
        If Rb_Ledgers.Checked = True Then
            Chk_TransInCapitalWIP_Vch.Text = "Ledgers"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Ledgers"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Ledgers"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Ledgers"
            Chk_VouchersWithNoNarrations_Vch.Text = "Ledgers"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Ledgers"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Ledgers"
            Chk_TransactionsonHolidays_Vch.Text = "Ledgers"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Ledgers"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Ledgers"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Ledgers"
            Chk_SalesTransAccountedJVs_Vch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            ' Worked example: the user moves from Ledgers to Breakup. This handler turns off
            ' Ledgers and reaches this branch, so all thirteen captions read Breakup.
            Chk_TransInCapitalWIP_Vch.Text = "Breakup"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Breakup"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Breakup"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Breakup"
            Chk_VouchersWithNoNarrations_Vch.Text = "Breakup"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Breakup"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Breakup"
            Chk_TransactionsonHolidays_Vch.Text = "Breakup"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Breakup"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Breakup"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Breakup"
            Chk_SalesTransAccountedJVs_Vch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        ElseIf Rb_Vouchers.Checked = True Then
            ' Worked example: the user moves from Ledgers to Vouchers. This handler writes
            ' Vouchers captions here, and Rb_Vouchers_CheckedChanged writes the same strings from
            ' its first branch, so the order in which the two events fire does not matter.
            Chk_TransInCapitalWIP_Vch.Text = "Vouchers"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Vouchers"
            Chk_VouchersWithNoNarrations_Vch.Text = "Vouchers"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Vouchers"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Vouchers"
            Chk_TransactionsonHolidays_Vch.Text = "Vouchers"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Vouchers"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Vouchers"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Vouchers"
            Chk_SalesTransAccountedJVs_Vch.Text = "Vouchers"
            ' If no radio is ticked, none of the branches runs and every caption keeps its
            ' previous text.
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        End If
    End Sub

End Class
