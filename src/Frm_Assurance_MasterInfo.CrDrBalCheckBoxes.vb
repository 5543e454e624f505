' Holds two kinds of form logic: a cleanup routine that blanks error-text cells on the active
' Excel sheet through the add-in's application object, and a set of CheckedChanged handlers that
' keep a group of checkboxes consistent. Each handler pairs one parent checkbox with one dependent
' checkbox, enabling the dependent only while the parent is checked. It then re-evaluates the same
' twenty-parent condition to decide whether Chk_SelectAll4Vchrs may be used. The handlers share no
' fields; their only shared state is the Checked and Enabled properties of the form's controls, so
' the select-all state always reflects the parents' values at the moment the last handler ran.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Word = Microsoft.Office.Interop.Word
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_Tab.CustomTabControl
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits Form

    ''' <summary>
    ''' Runs three independent Replace passes over every cell of whichever sheet is active, blanking
    ''' cells whose whole content equals "#N/A", "#REF!" or "#VALUE!". Each pass has its own Try
    ''' block, so a failure in one pass does not stop the later ones, and any exception is discarded
    ''' without reaching the caller. It acts on the active sheet and changes the user's selection,
    ''' so the target sheet must be active before this is called.
    ''' </summary>
    Private Sub RemoveNotApplicable()

        ' Remove #N/A entries
        Try
            ' ActiveSheet is returned as an untyped object, so Cells.Select and the later calls
            ' are bound at run time; a missing or non-worksheet active sheet raises here and lands
            ' in the Catch.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            ' Excel.XlLookAt resolves through the Microsoft.Office.Interop import. xlWhole means
            ' only a cell whose entire content is "#N/A" is emptied; text such as "#N/A pending"
            ' is left alone. MatchCase False lets a lower-case "#n/a" match as well.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:= _
              Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
              SearchFormat:=False, ReplaceFormat:=False )

            ' Selecting A1 collapses the whole-sheet selection so the sheet is not left fully
            ' highlighted; if the Replace call throws, this line is skipped and the whole sheet
            ' stays selected.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
            ' Just skip if range is empty
        End Try

        ' Remove #REF! entries
        Try
            ' The whole sheet is reselected because the previous pass ended with only A1 selected,
            ' and Replace acts on the current Selection.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            ' Same whole-cell, case-insensitive, row-by-row replacement as the first pass, applied
            ' to "#REF!".
            Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:= _
              Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
              SearchFormat:=False, ReplaceFormat:=False )
            ' Restores the single-cell selection after the "#REF!" pass, with the same
            ' skip-on-exception behaviour as the first pass.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
            ' Just skip if range is empty
        End Try

        ' Remove #VALUE! entries
        Try
            ' Reselects every cell again, since Replace works on the Selection and the previous
            ' pass left only A1 selected.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            ' Third pass with identical options, emptying only cells whose whole content is
            ' "#VALUE!".
            Globals.ThisAddIn.Application.Selection.Replace(What:="#VALUE!", Replacement:="", LookAt:= _
              Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
              SearchFormat:=False, ReplaceFormat:=False )
            ' Leaves A1 as the final selection when the last pass succeeds.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
            ' Just skip if range is empty
        End Try
    End Sub
#Region "SelectAllVoucherChkBox"
  
 
    ''' <summary>
    ''' Keeps Chk_FixedAssets_CrBal tied to Chk_FixedAssetsCrBal, then recomputes whether the
    ''' select-all box may be used. Every other handler below follows the same two-step pattern with
    ''' its own pair of controls, so a change to the rule has to be repeated in each of them.
    ''' </summary>
    Private Sub Chk_FixedAssetsCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssetsCrBal.CheckedChanged
        ' Checking the parent only enables the dependent box; it does not check it, so a dependent
        ' cleared by an earlier uncheck stays unchecked until the user ticks it again.
        If Chk_FixedAssetsCrBal.Checked = True Then
            Chk_FixedAssets_CrBal.Enabled = True
        Else
            ' Disabling comes first so the user cannot interact with the dependent box while it is
            ' being reset.
            Chk_FixedAssets_CrBal.Enabled = False
            ' Clearing the dependent keeps the rule that a dependent box is never checked while
            ' its parent is unchecked. If it was checked, this raises the dependent box's own
            ' CheckedChanged event for anything listening to it.
            Chk_FixedAssets_CrBal.Checked = False
        End If
        ' VB's And does not short-circuit, so all twenty Checked values are read every time. The
        ' select-all box is usable only when all twenty are checked. Example: nineteen checked and
        ' Chk_RevenueLedgers unchecked gives False, so the Else branch runs.
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            ' Enabling does not check the box; the user still has to tick Chk_SelectAll4Vchrs
            ' after the last parent becomes checked.
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' The select-all box is unchecked before it is disabled, so it can never be left
            ' checked while any parent is off. This assignment raises its CheckedChanged event if
            ' it was previously checked.
            Chk_SelectAll4Vchrs.Checked = False
            ' Disabling stops the user from re-checking select-all until every parent is checked
            ' again.
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for Chk_InvestmentWithCrBal, which governs Chk_Investment_CrBal.
    ''' </summary>
    Private Sub Chk_InvestmentWithCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_InvestmentWithCrBal.CheckedChanged
        If Chk_InvestmentWithCrBal.Checked = True Then
            Chk_Investment_CrBal.Enabled = True
        Else
            Chk_Investment_CrBal.Enabled = False
            ' Resets the investment dependent so it cannot stay checked under an unchecked parent.
            Chk_Investment_CrBal.Checked = False
        End If
        ' The identical twenty-way condition is evaluated here, so unchecking the investment
        ' parent always disables select-all.
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' Unchecks select-all before disabling it, in the same order as the other handlers.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for Chk_CurrentAssetsCrBal and its dependent Chk_CurrentAssets_CrBal.
    ''' </summary>
    Private Sub Chk_CurrentAssetsCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CurrentAssetsCrBal.CheckedChanged
        If Chk_CurrentAssetsCrBal.Checked = True Then
            Chk_CurrentAssets_CrBal.Enabled = True
        Else
            Chk_CurrentAssets_CrBal.Enabled = False
            ' Clears the current-assets dependent whenever its parent is unchecked.
            Chk_CurrentAssets_CrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' Any unchecked parent, including this one, lands here and turns select-all off and
            ' disabled.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Chk_LoanAdvAssetsCrBal drives the dependent named Chk_LoadAdvAssets_CrBal; the two names
    ''' differ, so the pairing must be kept exactly as written.
    ''' </summary>
    Private Sub Chk_LoanAdvAssetsCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LoanAdvAssetsCrBal.CheckedChanged
        If Chk_LoanAdvAssetsCrBal.Checked = True Then
            Chk_LoadAdvAssets_CrBal.Enabled = True
        Else
            Chk_LoadAdvAssets_CrBal.Enabled = False
            ' Resets the dependent so that re-checking the parent later brings it back enabled but
            ' unchecked.
            Chk_LoadAdvAssets_CrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_SundryDebtorsCrBal controls Chk_SundryDeb_CrBal with the same enable-and-clear rule.
    ''' </summary>
    Private Sub Chk_SundryDebtorsCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SundryDebtorsCrBal.CheckedChanged
        If Chk_SundryDebtorsCrBal.Checked = True Then
            Chk_SundryDeb_CrBal.Enabled = True
        Else
            Chk_SundryDeb_CrBal.Enabled = False
            Chk_SundryDeb_CrBal.Checked = False
        End If
        ' Re-checking this parent enables select-all only if the other nineteen parents are
        ' already checked.
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_BankAccCrBal controls Chk_BankAccount_CrBal.
    ''' </summary>
    Private Sub Chk_BankAccCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_BankAccCrBal.CheckedChanged
        If Chk_BankAccCrBal.Checked = True Then
            Chk_BankAccount_CrBal.Enabled = True
        Else
            Chk_BankAccount_CrBal.Enabled = False
            ' Clears the bank dependent so its checked state never outlives its parent.
            Chk_BankAccount_CrBal.Checked = False
        End If

        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Chk_CapitalAccountWithDrBal controls Chk_CapitalAccount_DrBal.
    ''' </summary>
    Private Sub Chk_CapitalAccountWithDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CapitalAccountWithDrBal.CheckedChanged
        If Chk_CapitalAccountWithDrBal.Checked = True Then
            Chk_CapitalAccount_DrBal.Enabled = True
        Else
            Chk_CapitalAccount_DrBal.Enabled = False
            Chk_CapitalAccount_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' Unchecking the capital parent forces select-all off through this branch.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_LoadLiabtDrBal controls Chk_LoadLiab_DrBal.
    ''' </summary>
    Private Sub Chk_LoadLiabtDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LoadLiabtDrBal.CheckedChanged
        If Chk_LoadLiabtDrBal.Checked = True Then
            Chk_LoadLiab_DrBal.Enabled = True
        Else
            Chk_LoadLiab_DrBal.Enabled = False
            ' Clears the liability dependent when its parent is unchecked.
            Chk_LoadLiab_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_SecuredLoansWithDrBal controls Chk_SecuredLoans_DrBal.
    ''' </summary>
    Private Sub Chk_SecuredLoansWithDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SecuredLoansWithDrBal.CheckedChanged
        If Chk_SecuredLoansWithDrBal.Checked = True Then
            Chk_SecuredLoans_DrBal.Enabled = True
        Else
            Chk_SecuredLoans_DrBal.Enabled = False
            ' Clears the secured-loans dependent so it starts unchecked if the parent is
            ' re-checked.
            Chk_SecuredLoans_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_UnsecureLoadDrBal controls the dependent named Chk_UnsecuredLoan_DrBal.
    ''' </summary>
    Private Sub Chk_UnsecureLoadDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_UnsecureLoadDrBal.CheckedChanged
        If Chk_UnsecureLoadDrBal.Checked = True Then
            Chk_UnsecuredLoan_DrBal.Enabled = True
        Else
            Chk_UnsecuredLoan_DrBal.Enabled = False
            ' Clears the unsecured dependent in step with its parent.
            Chk_UnsecuredLoan_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_CurrLiatDrBal controls Chk_CurrLiab_DrBal.
    ''' </summary>
    Private Sub Chk_CurrLiatDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CurrLiatDrBal.CheckedChanged
        If Chk_CurrLiatDrBal.Checked = True Then
            Chk_CurrLiab_DrBal.Enabled = True
        Else
            Chk_CurrLiab_DrBal.Enabled = False
            ' Clears the current-liability dependent whenever the parent is off.
            Chk_CurrLiab_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_DutiesTaxesDrBal controls Chk_DutiesTaxesDrBalVch; this dependent uses a Vch suffix
    ''' rather than the underscore form used by most pairs.
    ''' </summary>
    Private Sub Chk_DutiesTaxesDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_DutiesTaxesDrBal.CheckedChanged
        If Chk_DutiesTaxesDrBal.Checked = True Then
            Chk_DutiesTaxesDrBalVch.Enabled = True
        Else
            Chk_DutiesTaxesDrBalVch.Enabled = False
            ' Clears the duties dependent when its parent is unchecked.
            Chk_DutiesTaxesDrBalVch.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_ProvisionsWithDrBal controls Chk_ProvisionsWithDrBalVch.
    ''' </summary>
    Private Sub Chk_ProvisionsWithDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ProvisionsWithDrBal.CheckedChanged
        If Chk_ProvisionsWithDrBal.Checked = True Then
            Chk_ProvisionsWithDrBalVch.Enabled = True
        Else
            Chk_ProvisionsWithDrBalVch.Enabled = False
            ' Clears the provisions dependent in step with its parent.
            Chk_ProvisionsWithDrBalVch.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_SundryCreditorsDrBal controls Chk_SundryCreditor_DrBal.
    ''' </summary>
    Private Sub Chk_SundryCreditorsDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SundryCreditorsDrBal.CheckedChanged
        If Chk_SundryCreditorsDrBal.Checked = True Then
            Chk_SundryCreditor_DrBal.Enabled = True
        Else
            Chk_SundryCreditor_DrBal.Enabled = False
            ' Clears the creditors dependent so it is never checked under an unchecked parent.
            Chk_SundryCreditor_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_Der_InDirIncomesDrBal controls Chk_DirInDirIncome_DrBal.
    ''' </summary>
    Private Sub Chk_Der_InDirIncomesDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Der_InDirIncomesDrBal.CheckedChanged
        If Chk_Der_InDirIncomesDrBal.Checked = True Then
            Chk_DirInDirIncome_DrBal.Enabled = True
        Else
            Chk_DirInDirIncome_DrBal.Enabled = False
            ' Clears the income dependent when its parent is turned off.
            Chk_DirInDirIncome_DrBal.Checked = False
        End If
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chk_Der_InDirExpensesDrBal controls Chk_DirInDirExp_CrBal, whose name carries CrBal even
    ''' though the parent's name carries DrBal; the pairing is as coded.
    ''' </summary>
    Private Sub Chk_Der_InDirExpensesDrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Der_InDirExpensesDrBal.CheckedChanged
        If Chk_Der_InDirExpensesDrBal.Checked = True Then
            Chk_DirInDirExp_CrBal.Enabled = True
        Else
            Chk_DirInDirExp_CrBal.Enabled = False
            ' Clears the expenses dependent when its parent is unchecked.
            Chk_DirInDirExp_CrBal.Checked = False
        End If
        ' Same twenty-way condition as in the other handlers; every copy must list the same
        ' controls, or select-all will be enabled under different rules depending on which box
        ' changed last.
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True _
            And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True _
            And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True _
            And Chk_Der_InDirExpensesDrBal.Checked = True And Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True _
            And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            ' Unchecks and then disables select-all, finishing the reset in the same order as the
            ' other handlers.
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub


#End Region


End Class
