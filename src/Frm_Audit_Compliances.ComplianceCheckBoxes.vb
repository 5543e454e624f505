' Keeps the audit compliance checkboxes consistent with each other. Each of eighteen top-level
' compliance checkboxes controls a companion checkbox whose name ends in Vch, and together the
' eighteen control Chk_SelectAll4Vchrs. Every handler does two steps in the same order. First it
' enables its own companion, or disables and clears it. Then it re-tests all eighteen top-level
' boxes and enables Chk_SelectAll4Vchrs only when every one is checked; otherwise it clears and
' disables it. No fields are kept: the controls' Checked and Enabled properties are the only
' shared state, so the outcome depends on the boxes' current values, not on click order.
Imports Microsoft.Win32
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever Chk_TransInDutiesTaxesAcsDuringYear changes its Checked value, whether the
    ''' user clicks it or code assigns the property; WinForms raises CheckedChanged in both cases.
    ''' The Handles clause wires this at compile time, which requires the designer field to be
    ''' declared WithEvents. The seventeen handlers below copy this body with only the box names
    ''' changed.
    ''' </summary>
    Private Sub Chk_TransInDutiesTaxesAcsDuringYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInDutiesTaxesAcsDuringYear.CheckedChanged
        ' A companion Vch box is usable only while its top-level check is selected, so its Enabled
        ' state simply mirrors this box's Checked state.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Enabled = True
        Else
            ' Disabling alone would leave a companion that was ticked earlier still Checked,
            ' because Enabled and Checked are independent in WinForms. Clearing it as well keeps
            ' the rule that a companion is never checked while its top-level box is unchecked, as
            ' far as these handlers control it.
            Chk_TransInDutiesTaxesAcsDuringYearVch.Enabled = False
            Chk_TransInDutiesTaxesAcsDuringYearVch.Checked = False
        End If
        ' All eighteen terms are joined with VB And, which evaluates every operand instead of
        ' stopping at the first False. Each operand is a plain property read, so the result equals
        ' what AndAlso would give. The same eighteen names appear in every handler. Adding or
        ' removing a compliance check therefore means editing this condition in all handlers and
        ' adding a matching handler.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            ' Only enabling happens here; the select-all box is left unchecked for the user to
            ' tick. Example: with seventeen boxes already checked, ticking this last one makes the
            ' condition true. The select-all box becomes clickable but stays clear.
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' The select-all box is cleared before it is disabled, so it never sits disabled yet
            ' still checked. Example: all eighteen are checked and the user has ticked select-all.
            ' Unticking this box makes the condition false, so select-all loses its tick even
            ' though the user set it.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same two steps for Chk_GSTLiabilityDuringYear and its companion
    ''' Chk_GSTLiabilityDuringYearVch. The handler reads controls by name and ignores sender. If
    ''' another control's event were ever added to this Handles clause, it would still act on this
    ''' GST box, not on the control that fired.
    ''' </summary>
    Private Sub Chk_GSTLiabilityDuringYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTLiabilityDuringYear.CheckedChanged
        If Chk_GSTLiabilityDuringYear.Checked = True Then
            Chk_GSTLiabilityDuringYearVch.Enabled = True
        Else
            ' Assigning False to Checked raises the companion's own CheckedChanged only if it was
            ' checked before. An already clear companion is left as it is.
            Chk_GSTLiabilityDuringYearVch.Enabled = False
            Chk_GSTLiabilityDuringYearVch.Checked = False
        End If
        ' This box is itself one of the eighteen terms. Unchecking it is therefore enough to make
        ' the test fail, whatever the other seventeen boxes hold.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_CustomerWithoutGSTNo with Chk_CustomerWithoutGSTNoVch using the same
    ''' enable-or-clear rule.
    ''' </summary>
    Private Sub Chk_CustomerWithoutGSTNo_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CustomerWithoutGSTNo.CheckedChanged
        If Chk_CustomerWithoutGSTNo.Checked = True Then
            Chk_CustomerWithoutGSTNoVch.Enabled = True
        Else
            ' The companion is disabled before it is cleared, the reverse of the select-all order
            ' below. Either order leaves the same final state, since both properties are set
            ' before the handler returns.
            Chk_CustomerWithoutGSTNoVch.Enabled = False
            Chk_CustomerWithoutGSTNoVch.Checked = False
        End If
        ' Worked case: sixteen boxes are checked, this box is checked, and Chk_SellerWithoutGSTNo
        ' is not. The And chain yields False, so select-all stays disabled and clear. Ticking the
        ' seller box later re-runs this same test from that box's own handler.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for Chk_SellerWithoutGSTNo and its companion Chk_SellerWithoutGSTNoVch.
    ''' </summary>
    Private Sub Chk_SellerWithoutGSTNo_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SellerWithoutGSTNo.CheckedChanged
        If Chk_SellerWithoutGSTNo.Checked = True Then
            Chk_SellerWithoutGSTNoVch.Enabled = True
        Else
            Chk_SellerWithoutGSTNoVch.Enabled = False
            Chk_SellerWithoutGSTNoVch.Checked = False
        End If
        ' The select-all box reflects all eighteen boxes at once, so each handler must test boxes
        ' it does not own. Testing only the box that changed would leave select-all enabled after
        ' some other box had been cleared.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The top-level box here already has Vch in its name, and its companion adds a second Vch.
    ''' Only Chk_ExpenseVchWithGSTVch is enabled or cleared by this handler.
    ''' </summary>
    Private Sub Chk_ExpenseVchWithGST_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchWithGST.CheckedChanged
        If Chk_ExpenseVchWithGST.Checked = True Then
            Chk_ExpenseVchWithGSTVch.Enabled = True
        Else
            Chk_ExpenseVchWithGSTVch.Enabled = False
            Chk_ExpenseVchWithGSTVch.Checked = False
        End If
        ' Here all eighteen boxes checked gives True, and the select-all box is enabled. Any
        ' single box unchecked gives False, and it is cleared and disabled. There is no partial
        ' state in between.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_ExpenseVchWithoutGST with Chk_ExpenseVchWithoutGSTVch. The user can tick both this
    ''' and the with-GST box; nothing here makes them mutually exclusive.
    ''' </summary>
    Private Sub Chk_ExpenseVchWithoutGST_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchWithoutGST.CheckedChanged
        If Chk_ExpenseVchWithoutGST.Checked = True Then
            Chk_ExpenseVchWithoutGSTVch.Enabled = True
        Else
            Chk_ExpenseVchWithoutGSTVch.Enabled = False
            Chk_ExpenseVchWithoutGSTVch.Checked = False
        End If
        ' Recomputed in full on every change, so the select-all state stays correct even if
        ' several boxes are toggled by code one after another.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_IncomeVchwithGST with Chk_IncomeVchwithGSTVch. The mixed with/With casing across
    ''' these names has no effect, because VB identifiers are case-insensitive.
    ''' </summary>
    Private Sub Chk_IncomeVchwithGST_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IncomeVchwithGST.CheckedChanged
        If Chk_IncomeVchwithGST.Checked = True Then
            Chk_IncomeVchwithGSTVch.Enabled = True
        Else
            Chk_IncomeVchwithGSTVch.Enabled = False
            Chk_IncomeVchwithGSTVch.Checked = False
        End If
        ' Until one of the eighteen handlers runs, Chk_SelectAll4Vchrs keeps whatever Enabled and
        ' Checked values the designer gave it. The rule tested here only takes effect after a
        ' first CheckedChanged event.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_IncomeVchwithoutGST with Chk_IncomeVchwithoutGSTVch, mirroring the income-with-GST
    ''' handler above.
    ''' </summary>
    Private Sub Chk_IncomeVchwithoutGST_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IncomeVchwithoutGST.CheckedChanged
        If Chk_IncomeVchwithoutGST.Checked = True Then
            Chk_IncomeVchwithoutGSTVch.Enabled = True
        Else
            Chk_IncomeVchwithoutGSTVch.Enabled = False
            Chk_IncomeVchwithoutGSTVch.Checked = False
        End If
        ' Comparing Checked with True is the same as testing Checked directly, since Checked is a
        ' Boolean property.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_ExpenseVchwithTDS with Chk_ExpenseVchwithTDSVch.
    ''' </summary>
    Private Sub Chk_ExpenseVchwithTDS_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchwithTDS.CheckedChanged
        If Chk_ExpenseVchwithTDS.Checked = True Then
            Chk_ExpenseVchwithTDSVch.Enabled = True
        Else
            Chk_ExpenseVchwithTDSVch.Enabled = False
            ' Clearing here is what stops a hidden companion selection from staying in effect
            ' after its check is turned off.
            Chk_ExpenseVchwithTDSVch.Checked = False
        End If
        ' Example: the user ticks all eighteen boxes, then ticks select-all, then unticks this TDS
        ' box. The TDS companion is disabled and cleared, and select-all is cleared and disabled
        ' in the same event.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_ExpenseVchwithoutTDS with Chk_ExpenseVchwithoutTDSVch.
    ''' </summary>
    Private Sub Chk_ExpenseVchwithoutTDS_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchwithoutTDS.CheckedChanged
        If Chk_ExpenseVchwithoutTDS.Checked = True Then
            Chk_ExpenseVchwithoutTDSVch.Enabled = True
        Else
            Chk_ExpenseVchwithoutTDSVch.Enabled = False
            Chk_ExpenseVchwithoutTDSVch.Checked = False
        End If
        ' A handler can run twice in a row with the same result, for example if code reassigns a
        ' value and then reassigns it back. Each run recomputes from scratch, so repeats do no
        ' harm.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_CusSupWithDupGSTNo with Chk_CusSupWithDupGSTNoVch.
    ''' </summary>
    Private Sub Chk_CusSupWithDupGSTNo_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CusSupWithDupGSTNo.CheckedChanged
        If Chk_CusSupWithDupGSTNo.Checked = True Then
            Chk_CusSupWithDupGSTNoVch.Enabled = True
        Else
            Chk_CusSupWithDupGSTNoVch.Enabled = False
            Chk_CusSupWithDupGSTNoVch.Checked = False
        End If
        ' The term order in this condition does not matter for the result. It lists the boxes in
        ' the same order as the handlers in this file, which makes it easier to check that none is
        ' missing.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_TDSLiabilityDuringYear with Chk_TDSLiabilityDuringYearVch.
    ''' </summary>
    Private Sub Chk_TDSLiabilityDuringYear_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TDSLiabilityDuringYear.CheckedChanged
        If Chk_TDSLiabilityDuringYear.Checked = True Then
            Chk_TDSLiabilityDuringYearVch.Enabled = True
        Else
            Chk_TDSLiabilityDuringYearVch.Enabled = False
            Chk_TDSLiabilityDuringYearVch.Checked = False
        End If
        ' Unchecking any one of the eighteen boxes, this one included, is the only way these
        ' handlers disable the select-all box. Checking the final missing box is the only way they
        ' enable it.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_PrepaidExpenses_BillWise with Chk_PrepaidExpenses_BillWiseVch.
    ''' </summary>
    Private Sub Chk_PrepaidExpenses_BillWise_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrepaidExpenses_BillWise.CheckedChanged
        If Chk_PrepaidExpenses_BillWise.Checked = True Then
            Chk_PrepaidExpenses_BillWiseVch.Enabled = True
        Else
            Chk_PrepaidExpenses_BillWiseVch.Enabled = False
            Chk_PrepaidExpenses_BillWiseVch.Checked = False
        End If
        ' Example: the user unticks this box while select-all is already disabled and clear.
        ' Clearing and disabling it again changes nothing, and no CheckedChanged fires for
        ' select-all because its value does not change.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_LS_NegativeLedgers with Chk_LS_NegativeLedgersVch under the same rule.
    ''' </summary>
    Private Sub Chk_LS_NegativeLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LS_NegativeLedgers.CheckedChanged
        If Chk_LS_NegativeLedgers.Checked = True Then
            Chk_LS_NegativeLedgersVch.Enabled = True
        Else
            Chk_LS_NegativeLedgersVch.Enabled = False
            Chk_LS_NegativeLedgersVch.Checked = False
        End If
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_NegativeStock with Chk_NegativeStockVch.
    ''' </summary>
    Private Sub Chk_NegativeStock_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NegativeStock.CheckedChanged
        If Chk_NegativeStock.Checked = True Then
            Chk_NegativeStockVch.Enabled = True
        Else
            Chk_NegativeStockVch.Enabled = False
            Chk_NegativeStockVch.Checked = False
        End If
        ' This block is the same across all eighteen handlers. A change to the select-all rule
        ' must be made in each copy, or the result will depend on which box fired last.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Pairs Chk_NegativeBalanceInCashAcs with Chk_NegativeBalanceInCashAcsVch.
    ''' </summary>
    Private Sub Chk_NegativeBalanceInCashAcs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NegativeBalanceInCashAcs.CheckedChanged
        If Chk_NegativeBalanceInCashAcs.Checked = True Then
            Chk_NegativeBalanceInCashAcsVch.Enabled = True
        Else
            Chk_NegativeBalanceInCashAcsVch.Enabled = False
            ' After this line the companion is both disabled and clear. Re-checking the top-level
            ' box only enables it again; the user has to tick it once more.
            Chk_NegativeBalanceInCashAcsVch.Checked = False
        End If
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_ListOfRelationTypeTransactions with Chk_ListOfRelationTypeTransactionsVch.
    ''' </summary>
    Private Sub Chk_ListOfRelationTypeTransactions_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ListOfRelationTypeTransactions.CheckedChanged
        If Chk_ListOfRelationTypeTransactions.Checked = True Then
            Chk_ListOfRelationTypeTransactionsVch.Enabled = True
        Else
            Chk_ListOfRelationTypeTransactionsVch.Enabled = False
            Chk_ListOfRelationTypeTransactionsVch.Checked = False
        End If
        ' Example: eighteen boxes are checked and select-all is enabled. Unticking this box and
        ' ticking it again first disables select-all and then enables it again, but leaves it
        ' unchecked.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pairs Chk_TransInSuspenseAcs with Chk_TransInSuspenseAcsVch. It is the last of the eighteen
    ''' top-level boxes and the final term in each select-all condition.
    ''' </summary>
    Private Sub Chk_TransInSuspenseAcs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInSuspenseAcs.CheckedChanged
        If Chk_TransInSuspenseAcs.Checked = True Then
            Chk_TransInSuspenseAcsVch.Enabled = True
        Else
            Chk_TransInSuspenseAcsVch.Enabled = False
            Chk_TransInSuspenseAcsVch.Checked = False
        End If
        ' Example: the user works down the list and this box is the last one still clear. Ticking
        ' it completes all eighteen terms, so select-all becomes available for the first time.
        If Chk_TransInDutiesTaxesAcsDuringYear.Checked = True And Chk_GSTLiabilityDuringYear.Checked = True And Chk_CustomerWithoutGSTNo.Checked = True And Chk_SellerWithoutGSTNo.Checked = True And Chk_ExpenseVchWithGST.Checked = True And Chk_ExpenseVchWithoutGST.Checked = True And Chk_IncomeVchwithGST.Checked = True And Chk_IncomeVchwithoutGST.Checked = True And Chk_ExpenseVchwithTDS.Checked = True And Chk_ExpenseVchwithoutTDS.Checked = True And Chk_CusSupWithDupGSTNo.Checked = True And Chk_TDSLiabilityDuringYear.Checked = True And Chk_PrepaidExpenses_BillWise.Checked = True And Chk_LS_NegativeLedgers.Checked = True And Chk_NegativeStock.Checked = True And Chk_NegativeBalanceInCashAcs.Checked = True And Chk_ListOfRelationTypeTransactions.Checked = True And Chk_TransInSuspenseAcs.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub


End Class
