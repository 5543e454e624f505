' Declares one part of a partial Windows Forms class: the controls and the private state fields
' that the rest of the class works with. The controls include several DataGridView grids and their
' text-box columns, check boxes, checked list boxes, two text boxes, a list box, buttons, a rich
' text box and an error provider. Every control field is Friend and WithEvents, so any method in
' the class that names one in a Handles clause is hooked to that control's events. The private
' strings and Int32 counters at the end start as Nothing and zero until code assigns them. The
' Imports apply to this file only; importing the types System.Math and CultureInfo lets their
' shared members be called without a prefix.
Imports System.Math
Imports Newtonsoft.Json
Imports System.IO.File
Imports System.Globalization.CultureInfo
Imports System.Net.Http
Imports ClsLibForMixPanel
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents turns each field into a property behind the scenes, so assigning a different
    ''' control unhooks every Handles-bound handler from the old instance and hooks it to the new
    ''' one, while assigning Nothing leaves the handlers attached to no control.
    ''' </summary>
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' An ErrorProvider shows its icon beside whichever control SetError was last called on with a
    ''' message, and the icon stays until that control's message is cleared.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' A DataGridViewColumn can belong to only one grid at a time, so each column field below must
    ''' be added to a single grid's Columns collection; adding it to a second grid throws
    ''' InvalidOperationException.
    ''' </summary>
    Friend WithEvents DGV_ExtractMonthly As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Grids declared here are independent controls, so rows written to one are not reflected in
    ''' another unless code copies them.
    ''' </summary>
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents Dgv_NoRecordLedger As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Rich text kept here is reachable both as plain Text and as formatted Rtf, and the two views
    ''' stay in sync when either one is set.
    ''' </summary>
    Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Text boxes hold only strings, so any period typed here must be parsed before it is used as a
    ''' date or number.
    ''' </summary>
    Friend WithEvents Txt_StartingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents DGV_ListOfLedgers As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column44 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column49 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column75 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column77 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column82 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column83 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column84 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' On a CheckedListBox, ItemCheck is raised before the checked state changes, so a handler that
    ''' reads CheckedItems during that event still sees the previous set.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_ListOfLedgers As System.Windows.Forms.CheckedListBox

    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents lb_ArrangeSheets As System.Windows.Forms.ListBox
    ''' <summary>
    ''' CheckedChanged is raised whether Checked is set by the user or by code, so a select-all box
    ''' that sets other boxes also raises their handlers once per changed box.
    ''' </summary>
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Setting Enabled to False on a GroupBox also disables every control placed inside it, even
    ''' though each child's own Enabled property keeps its value.
    ''' </summary>
    Friend WithEvents Grp_Verf_Chrt_AC As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_IncomeReceivedInCash As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ExpensesPaidThroughCash As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashReceiptsAccountedInPayment As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashTransInInvestmentAcsVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashTransInUnsecuredLoansVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashTransInFixedAssetsAcsVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IncomeReceivedInCashVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ExpensesPaidThroughCashVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashReceiptAccountedInPaymentsVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CashPaymentsAccountedInReceiptVch As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' This box is independent of Chk_SelectAll; the two are separate controls, and linking them
    ''' takes explicit handler code.
    ''' </summary>
    Friend WithEvents Chk_SelectAll4Vchrs As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CorrLedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DisplayExtParent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' The fields below are per-instance state, so two open copies of this form never share these
    ''' values.
    ''' </summary>
    Private ActualShtName As String
    ''' <summary>
    ''' An Int32 counter holds values up to 2,147,483,647; incrementing past that throws
    ''' OverflowException under default VB integer checking.
    ''' </summary>
    Private ActCnt As Int32
    Private CashInHandPymtRctShtName As String
    Private Selected_Item As String
    Private SelectedLedgerName As String
    Private Validation As String
    Private TblName As String
    Private msoffice As String
    Private Ledger As String
    Private Tr_Led As String
    Private Tr_Bal As String
    Private Org As String
    Private CurrentSheetName As String
    Private LedgerName1 As String
    Private LedgerName2 As String
    Private Act_ShtName As String
    ''' <summary>
    ''' Names kept as strings are compared as text, so "Sheet1" and "sheet1" are different values
    ''' under the default ordinal comparison.
    ''' </summary>
    Private SheetFileName As String
    Private Org_SheetName As String
    Private Deleted_ShtName As String
    Private Deleted_ShtName1 As String
    ''' <summary>
    ''' The default of zero means the count reads as empty until it is set.
    ''' </summary>
    Private LedgersCnt As Int32
    ''' <summary>
    ''' Period boundaries are stored as text, so comparing two of them as strings follows character
    ''' order rather than calendar order unless the format puts the year first, for example
    ''' "2023-04" sorting before "2023-11".
    ''' </summary>
    Private StartDate1 As String
    Private EndDate1 As String
    ''' <summary>
    ''' As with the period fields above, month and year kept together as text must be parsed before
    ''' being used in any date arithmetic.
    ''' </summary>
    Private Mon_Year As String
    Private Mon_YearEnd As String

End Class
