Imports System.Windows.Forms.DataVisualization.Charting
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, any method in the partial class can attach
    ''' to their events with a Handles clause. Assigning a different control to one of these fields
    ''' moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents lb_ArrangeSheets As ListBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' Windows Forms unchecks a RadioButton when another RadioButton in the same parent container
    ''' is checked, so these two buttons only act as an either-or choice if they share a parent.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Btn_Cancel As Button
    ''' <summary>
    ''' An ErrorProvider shows its icon beside a control after SetError is given a message for that
    ''' control. The icon stays there until SetError is called again for the same control to clear
    ''' it.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Btn_OK As Button
    Friend WithEvents Grp_Verf_Chrt_AC As GroupBox
    Friend WithEvents Chk_TS_MVF As CheckBox
    Friend WithEvents Chk_TransactionSummary As CheckBox
    Friend WithEvents Chk_SummaryofBalances As CheckBox
    Friend WithEvents Chk_PrimaryGroup As CheckBox
    Friend WithEvents Chk_Parent As CheckBox
    Friend WithEvents Chk_LedgerVoucherSummary As CheckBox
    ''' <summary>
    ''' Despite the Chk prefix, this is a CheckedListBox. Its ticked entries are read through
    ''' CheckedItems or GetItemChecked, not through a Checked property as on the CheckBox fields
    ''' around it.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger1 As CheckedListBox
    Friend WithEvents Grp_CustomPeriod As GroupBox
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' A DateTimePicker's Value carries a time of day as well as the date. Comparing it with a
    ''' date-only value can leave out the final day unless the comparison uses its Date part.
    ''' </summary>
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents RTxt_XML1 As RichTextBox
    Friend WithEvents DGV_LedVch_Summary1 As DataGridView
    ''' <summary>
    ''' The numbers in these column names say nothing about where the columns appear. On screen,
    ''' columns are ordered by their DisplayIndex, and cell lookups use the column's index or Name,
    ''' not the order of these declarations.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn33 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Like Chk_SelectLedger1, this is a CheckedListBox despite its prefix. The two lists keep
    ''' separate items and separate check states.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Chk_ExpenseLedgerVoucherSummary As CheckBox
    Friend WithEvents Chk_ExpLedgerVoucherColumnar As CheckBox
    Friend WithEvents Chk_TB_LedgersWithGroup As CheckBox
    Friend WithEvents Dgv_TBLedgersWithGroups As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_ExtractMonthly As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As DataGridViewTextBoxColumn
    Friend WithEvents Perc_Credit As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As DataGridViewTextBoxColumn
    Friend WithEvents Chlb_EM_Ledgers As CheckedListBox
    Friend WithEvents Chlb_Columnar As CheckedListBox
    Friend WithEvents DGV_LedVch_Summary As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn34 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn44 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Unlike the DateTimePickers, these TextBoxes accept free text. Any period read from them has
    ''' to be parsed, and parsing can fail on input that does not match the expected format.
    ''' </summary>
    Friend WithEvents Txt_EndingPeriod As TextBox
    Friend WithEvents Txt_StartingPeriod As TextBox
    Friend WithEvents DataGridView1 As DataGridView

    Friend WithEvents DGV_LedVch_Summary_2 As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents Chlb_EM_StockItem As CheckedListBox
    Friend WithEvents DGV_ExtractMonthly_Inv As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents Column14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents Column15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents Col_Date As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents VchType As DataGridViewTextBoxColumn
    Friend WithEvents VchNo As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn

    ''' <summary>
    ''' A Dim at class level declares a Private field of the form. String fields start as Nothing
    ''' until they are assigned.
    ''' </summary>
    Dim InvTrans_ShtName As String
    Dim ShtName2Delete_All As String
    Dim ShtName2Delete_Exp As String
    Dim MonthlyColumnarAllLedgerShtName As String
    Dim MonthlyColumnarExpLedgerShtName As String
    Dim Sht2Delete As String
    Dim SelectedLedgerName As String
    Dim Validation As String
    Dim TblName As String
    Dim Selected_Item As String
    Dim OpBalance As String
    Dim Ledger As String
    Dim LedgerName As String
    Dim LedgerVchSummary_Del As String
    Dim LedgerVchSummary As String
    Dim Act_ShtName As String
    Dim SheetFileName As String
    Dim Org_SheetName As String
    Dim Deleted_ShtName As String
    Dim Deleted_ShtName1 As String
    ''' <summary>
    ''' These dates are held as text, so comparing them compares characters, not calendar values.
    ''' For example, "10" sorts before "9" because "1" comes before "9". Converting them to Date
    ''' before any ordering or range check avoids this.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
    Dim Mon_Year As String
End Class
