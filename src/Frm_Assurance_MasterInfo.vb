' Declares the controls and working fields of a Windows Forms window as one part of a partial
' class, and the other parts of the class share every field here. Each control is held in a Friend
' WithEvents field, so a handler written with a Handles clause in any part attaches to whatever
' object the field currently refers to. Assigning a new object to such a field moves those
' handlers from the old object to the new one. The grids, their text columns, check boxes, radio
' buttons and text boxes are only declared here, so each field stays Nothing until something
' assigns it. The plain Dim fields at the end are private String state that every method of one
' form instance reads and writes in common.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Column fields are Friend, so code in the same assembly can reach a column through the form
    ''' instance directly, not only through its grid's Columns collection. Taking a column out of a
    ''' grid does not clear the field that refers to it.
    ''' </summary>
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
    ''' <summary>
    ''' A CheckedListBox keeps checked state apart from selection. CheckedItems and SelectedItems
    ''' can differ, so code that reads the chosen ledgers must use the collection that matches how
    ''' the user picks them.
    ''' </summary>
    Friend WithEvents Chk_ListOfLedgers As System.Windows.Forms.CheckedListBox
    ''' <summary>
    ''' Rows and cells of this grid are reached through its Rows collection. The field itself only
    ''' holds the grid control.
    ''' </summary>
    Friend WithEvents Dgv_NoRecordLedger As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_SelectAll4Vchrs As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' TextBox.Text is a String, so a period typed here reaches code as text. It must be parsed
    ''' before any date arithmetic or date comparison.
    ''' </summary>
    Friend WithEvents Txt_StartingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons with AutoCheck on uncheck each other only when they share the same parent
    ''' container. Whether Rb_Ledgers, Rb_Vouchers and Rb_DailyBreakup exclude one another therefore
    ''' depends on the parent each is placed in.
    ''' </summary>
    Friend WithEvents Rb_Ledgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Vouchers As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A RichTextBox exposes plain text through Text and formatted content through Rtf. Code that
    ''' loads or reads content here must use the same property on both sides, or the formatting
    ''' codes appear as text or are lost.
    ''' </summary>
    Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
    Friend WithEvents Chk_RevenueLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_DailyBreakup As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_ExtractMonthly As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Chk_Investment_CrBal and Chk_InvestmentWithCrBal are two separate controls. A handler or a
    ''' Checked test written for one does not see the other.
    ''' </summary>
    Friend WithEvents Chk_Investment_CrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvestmentWithCrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CapitalAccountWithDrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CapitalAccount_DrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SecuredLoans_DrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SecuredLoansWithDrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Chk_PrepaidExpensesOB and Chk_PrepaidExp_OBVch are distinct controls despite their similar
    ''' names, and each has its own Checked state.
    ''' </summary>
    Friend WithEvents Chk_PrepaidExpensesOB As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DutiesTaxesDrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ProvisionsWithDrBalVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DutiesTaxesDrBalVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ProvisionsWithDrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PrepaidExp_OBVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_RevenueLedgersOB As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DirInDirIncome_DrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SundryCreditor_DrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DirInDirExp_CrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PrepaidExpensesWithCrBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_StockOCBWithCrZeroBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_StockOCBWithCrZeroBalVch As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' From here on the types use short names. These lines compile only while System.Windows.Forms
    ''' is imported at project or file level. Removing that import breaks these declarations but not
    ''' the fully qualified ones above.
    ''' </summary>
    Friend WithEvents Chk_PrepaidExpensesWithCrBalVch As CheckBox
    ''' <summary>
    ''' This grid's columns are the DataGridViewTextBoxColumn fields declared after it, including
    ''' CorrLedgerName. A text column stores each cell value as an object and shows it as text.
    ''' </summary>
    Friend WithEvents DGV_LedVch_Summary As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn34 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As DataGridViewTextBoxColumn
    Friend WithEvents CorrLedgerName As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents Dgv_StockSummary As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_DisplayInvTransactions As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn63 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn64 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn67 As DataGridViewTextBoxColumn
    Friend WithEvents Column16 As DataGridViewTextBoxColumn
    Friend WithEvents Column17 As DataGridViewTextBoxColumn
    Friend WithEvents Column18 As DataGridViewTextBoxColumn
    Friend WithEvents Column19 As DataGridViewTextBoxColumn
    Friend WithEvents Column20 As DataGridViewTextBoxColumn
    Friend WithEvents Column21 As DataGridViewTextBoxColumn
    Friend WithEvents Column22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn36 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' DataGridViewParent and PrimaryGroup are ordinary text columns like the numbered ones above,
    ''' only with descriptive field names.
    ''' </summary>
    Friend WithEvents DataGridViewParent As DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Dim at class level makes these fields Private to the form class, yet they are visible in
    ''' every part of the partial class. Each form instance holds its own copy, and each String is
    ''' Nothing until assigned.
    ''' </summary>
    Dim Selected_Item As String
    Dim SelectedLedgerName As String
    Dim Validation As String
    Dim StartingDate As String
    Dim Selected_StockItem As String
    ''' <summary>
    ''' The same rule applies here, so TblName and msoffice are both String.
    ''' </summary>
    Dim TblName, msoffice As String
    Dim Ledger As String
    ''' <summary>
    ''' Tr_Led and Tr_Bal are both String, so a balance held in Tr_Bal is text until it is
    ''' converted.
    ''' </summary>
    Dim Tr_Led, Tr_Bal As String
    Dim Org As String
    Dim CurrentSheetName As String
    ''' <summary>
    ''' LedgerName1 and LedgerName2 are both String under the same declaration rule.
    ''' </summary>
    Dim LedgerName1, LedgerName2 As String
    ''' <summary>
    ''' All three names are String under the same declaration rule.
    ''' </summary>
    Dim Act_ShtName, SheetFileName, Org_SheetName As String
    ''' <summary>
    ''' Deleted_ShtName and Deleted_ShtName1 are both String and are private to each form instance.
    ''' </summary>
    Dim Deleted_ShtName, Deleted_ShtName1 As String
    ''' <summary>
    ''' All four are String, so a date held here is text. Comparing two of them orders them as text,
    ''' not as dates: for example, "10/1" sorts before "9/1" because the character "1" comes before
    ''' "9".
    ''' </summary>
    Dim StartDate1, EndDate1, Mon_Year, Mon_YearEnd As String

End Class
