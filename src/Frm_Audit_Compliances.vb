' Declares the fields of a Windows Forms form: several DataGridView grids with their text columns,
' check boxes, radio buttons, list boxes, text boxes, a rich text box, a group box and buttons,
' followed by private String fields that hold period bounds and ledger, item and sheet names.
' Nothing here assigns a field, builds a control or runs a method, so each control field stays
' Nothing until code creates it. The controls use Friend WithEvents, so any code in the same
' assembly can reach them and Handles clauses can bind to them. The String fields use Dim, which
' makes them Private, so only code inside this class can read or set them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form's members are declared here as fields only. A field left unassigned holds its
    ''' type's default value: Nothing for reference types and 0 for Integer.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets a Handles clause bind to this field. Renaming or removing it breaks every
    ''' Handles clause that names it. Assigning a new instance moves those handlers to the new
    ''' object and detaches them from the old one.
    ''' </summary>
    Friend WithEvents DGV_ExtractMonthly As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Declaration order has no effect on grid layout. A column's position comes from the order it
    ''' is added to its grid and from its DisplayIndex. The number in a column's name says nothing
    ''' about where it appears.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn98 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Friend access makes these column fields visible to any code in the same assembly, not only
    ''' to this form, so renaming one can break callers outside the class.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn99 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A grid's columns are separate fields, and nothing in these declarations ties a column field
    ''' to a grid; the grid that owns a column is decided only when the column is added to that
    ''' grid's Columns collection.
    ''' </summary>
    Friend WithEvents DGV_LedVch_Summary As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' A control placed inside a GroupBox gets the group box as its Parent, so moving the group box
    ''' moves every control it contains.
    ''' </summary>
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' RadioButtons with AutoCheck on that share one container uncheck each other when one of them
    ''' is checked; these declarations do not decide which container the three buttons share.
    ''' </summary>
    Friend WithEvents Rb_DailyBreakup As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Vouchers As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_SelectAll4Vchrs As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' A RichTextBox exposes its content both as plain Text and as Rtf, and the two strings differ,
    ''' so code that reads this box must use the one it needs.
    ''' </summary>
    Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
    Friend WithEvents Dgv_NoRecordLedger As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A TextBox accepts any text, and nothing in its type limits input to a date or period, so
    ''' code that reads these period boxes must parse the text and handle input that does not parse.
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
    ''' <summary>
    ''' A CheckedListBox tracks checked state apart from selection, so CheckedItems and
    ''' SelectedItems can hold different entries, and code that reads choices from these lists must
    ''' use the collection it means.
    ''' </summary>
    Friend WithEvents Chk_ListOfLedgers As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    ''' <summary>
    ''' A ListBox keeps items in the order they were added unless Sorted is set, in which case it
    ''' reorders them by their text.
    ''' </summary>
    Friend WithEvents lb_ArrangeSheets As System.Windows.Forms.ListBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    ''' <summary>
    ''' Each of these check boxes has a partner whose name ends in Vch, but the two are independent
    ''' objects, and nothing declared here links their Checked states.
    ''' </summary>
    Friend WithEvents Chk_LS_NegativeLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LS_NegativeLedgersVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_NegativeStockVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_NegativeStock As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_NegativeBalanceInCashAcsVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_NegativeBalanceInCashAcs As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ListOfRelationTypeTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ListOfRelationTypeTransactionsVch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TransInSuspenseAcs As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TransInSuspenseAcsVch As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_NegativeLedgers As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Visual Basic is case-insensitive, so inside a Property Set block the implicit parameter
    ''' named value hides the column field Value declared just below; writing Me.Value reaches the
    ''' field there.
    ''' </summary>
    Friend WithEvents Quantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_NegativeStock As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The column fields below reuse words from other field names (PrimaryGroup beside
    ''' Chk_PrimaryGroup, Parent beside Chk_Parent), but they are distinct objects and changing one
    ''' has no effect on the other.
    ''' </summary>
    Friend WithEvents DisplayExtParent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CorrLedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_DisplayInvTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn63 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn64 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn67 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Identifiers are case-insensitive, so the Dgv_ and DGV_ prefixes count as the same text, and
    ''' a new field whose name differs from an existing one only in case would not compile.
    ''' </summary>
    Friend WithEvents Dgv_ResultsWithLedgers As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn96 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn97 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn104 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn105 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn106 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn107 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This field hides the Parent property inherited from Control. Inside this class, Parent
    ''' refers to this grid column. The control that contains the form is reached only through
    ''' MyBase.Parent.
    ''' </summary>
    Friend WithEvents Parent As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' The period bounds are stored as strings, so no date checking happens when they are set.
    ''' Whatever text is assigned is kept as it is.
    ''' </summary>
    Dim StartingDate As String
    ''' <summary>
    ''' Class-level Dim fields are Private, unlike the Friend control fields above, and an
    ''' unassigned String field holds Nothing, not an empty string.
    ''' </summary>
    Dim EndingDate As String
    Dim Selected_StockItem As String
    ''' <summary>
    ''' ActualShtName and Act_ShtName further down are two separate fields, so assigning one leaves
    ''' the other unchanged, and code must read the one it wrote.
    ''' </summary>
    Dim ActualShtName As String
    Dim Selected_Item As String
    Dim SelectedLedgerName As String
    ''' <summary>
    ''' Validation is a String, so a flag stored here is compared as text, and a test against "True"
    ''' is case-sensitive under the default Option Compare Binary.
    ''' </summary>
    Dim Validation As String
    Dim TblName As String
    Dim msoffice As String
    Dim Ledger As String
    ''' <summary>
    ''' These fields are Strings, so any number kept in them is text, and adding two of them with +
    ''' joins the text instead of summing when both operands are String.
    ''' </summary>
    Dim Tr_Led As String
    Dim Tr_Bal As String
    Dim Org As String
    ''' <summary>
    ''' CurrentSheetName is shared by every method of the form, so a value set in one call stays
    ''' until something overwrites it.
    ''' </summary>
    Dim CurrentSheetName As String
    ''' <summary>
    ''' In VB.NET one As clause applies to every name in the list, so both of these are String.
    ''' </summary>
    Dim LedgerName1, LedgerName2 As String
    ''' <summary>
    ''' Strings that compare as text order character by character, so "10" comes before "9"; any
    ''' ordering of the sheet or period values stored here follows this rule, not numeric order.
    ''' </summary>
    Dim Act_ShtName As String
    Dim SheetFileName As String
    Dim Org_SheetName As String
    ''' <summary>
    ''' Deleted_ShtName and Deleted_ShtName1 are independent fields, and setting one has no effect
    ''' on the other.
    ''' </summary>
    Dim Deleted_ShtName As String
    Dim Deleted_ShtName1 As String
    ''' <summary>
    ''' StartDate1 and EndDate1 are Strings, so comparing them with &lt; compares text: "10/01"
    ''' sorts before "9/01", even though as day values the first comes later.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
    ''' <summary>
    ''' Mon_Year and Mon_YearEnd hold text only, so each must be parsed before any calendar
    ''' arithmetic such as adding a month.
    ''' </summary>
    Dim Mon_Year As String
    Dim Mon_YearEnd As String
End Class
