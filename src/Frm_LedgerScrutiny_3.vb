' Declares the controls and form-level fields of one part of a partial Windows Forms class; the
' DesignerGenerated attribute marks the class as maintained by the Windows Forms designer. It
' holds a set of option check boxes in group boxes, a pair of radio buttons, two rich text boxes,
' two data grids with text columns and a checked list box.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_LedgerScrutiny_3

   Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets any part of this partial class attach handlers with Handles clauses,
    ''' and assigning a new control to one of these fields moves those handlers from the old
    ''' instance to the new one.
    ''' </summary>
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Each check box keeps its own checked state, so any combination of these options can be on at
    ''' once.
    ''' </summary>
    Friend WithEvents Chk_CreditsCapitalAccountWithoutCash As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashTransUnderUnsecuredLoan As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IncomeReceivedCash As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_DebtorsHavingSmallBal As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_CreditorsHavingSmallBal As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_GSTLiabilityDuringYear As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_CashCrInCapitalAccount As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_ExpensesPaidThroughCash As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_PrepaidExpenses_BillWise As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_AdvanceFromCustomers As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_InvestmentAcctHavingCash As System.Windows.Forms.CheckBox
   Friend WithEvents Chk_FixedAssetHavingCash As System.Windows.Forms.CheckBox
   ''' <summary>
   ''' A group box is only a container; child controls placed in it move and show or hide with it.
   ''' </summary>
   Friend WithEvents Grp_MastersOptions As System.Windows.Forms.GroupBox
   Friend WithEvents Grp_TransactionsOptions As System.Windows.Forms.GroupBox
   Friend WithEvents Grp_LedgersOrVouchers As System.Windows.Forms.GroupBox
   ''' <summary>
   ''' Checking a radio button clears every other radio button in the same parent container, so only
   ''' one button in that container can be checked at a time.
   ''' </summary>
   Friend WithEvents Rb_Ledgers As System.Windows.Forms.RadioButton
   Friend WithEvents Rb_Vouchers As System.Windows.Forms.RadioButton
   Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
   ''' <summary>
   ''' A DataGridView shows only the columns added to its Columns collection; these column fields
   ''' exist apart from any grid until they are added.
   ''' </summary>
   Friend WithEvents DGV_LedVch_Summary As System.Windows.Forms.DataGridView
   Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn44 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn45 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DGV_LedVch_Summary1 As System.Windows.Forms.DataGridView
   Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn30 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn29 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn33 As System.Windows.Forms.DataGridViewTextBoxColumn
   Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
   ''' <summary>
   ''' A CheckedListBox keeps a check state per item, and its CheckedItems collection returns only
   ''' the checked ones.
   ''' </summary>
   Friend WithEvents Chk_SelectLedger1 As System.Windows.Forms.CheckedListBox
   Friend WithEvents RTxt_XML1 As System.Windows.Forms.RichTextBox



   ''' <summary>
   ''' Dim at class level declares a Private field, and a String field starts as Nothing until
   ''' something assigns it.
   ''' </summary>
   Dim Validation As String
   ''' <summary>
   ''' In VB a single As clause applies to every name in the list, so both of these are String.
   ''' </summary>
   Dim Org_SheetName, Ledger As String
   Dim ActShtName4GSTIN As String
   Dim SheetFileName, msoffice As String
   ''' <summary>
   ''' All four names here are String because they share the one As clause.
   ''' </summary>
   Dim StartDate1, EndDate1, LedgerName1, LedgerName2 As String
   ''' <summary>
   ''' An Integer field starts at 0 until it is assigned.
   ''' </summary>
   Dim End_hit_count As Integer
End Class
