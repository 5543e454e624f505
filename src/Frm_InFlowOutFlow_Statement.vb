<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets handlers in any part of this partial class attach through Handles
    ''' clauses. Assigning a new control to one of these fields detaches the handlers from the old
    ''' control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As Label
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents lblEnterQuery As Label
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn50 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn51 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents Label6 As Label
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents GrpBoxGroupOn As GroupBox
    Friend WithEvents Chk_Ext_Parent As CheckBox
    Friend WithEvents Chk_Ext_SelectAll As CheckBox
    Friend WithEvents Chk_CostCentre1 As CheckBox
    Friend WithEvents Chk_Ext_OBCB As CheckBox
    Friend WithEvents DGV_DisplayExt As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn36 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As DataGridViewTextBoxColumn
    Friend WithEvents Column32 As DataGridViewTextBoxColumn
    Friend WithEvents Column33 As DataGridViewTextBoxColumn
    Friend WithEvents Column34 As DataGridViewTextBoxColumn
    Friend WithEvents Column35 As DataGridViewTextBoxColumn
    Friend WithEvents Column36 As DataGridViewTextBoxColumn
    Friend WithEvents Column37 As DataGridViewTextBoxColumn
    Friend WithEvents Column38 As DataGridViewTextBoxColumn
    Friend WithEvents Column39 As DataGridViewTextBoxColumn
    Friend WithEvents Column40 As DataGridViewTextBoxColumn
    Friend WithEvents Column41 As DataGridViewTextBoxColumn
    Friend WithEvents Column42 As DataGridViewTextBoxColumn
    Friend WithEvents Column43 As DataGridViewTextBoxColumn
    Friend WithEvents Column44 As DataGridViewTextBoxColumn
    Friend WithEvents Column45 As DataGridViewTextBoxColumn
    Friend WithEvents Column46 As DataGridViewTextBoxColumn
    Friend WithEvents Column47 As DataGridViewTextBoxColumn
    Friend WithEvents Column48 As DataGridViewTextBoxColumn
    Friend WithEvents Column49 As DataGridViewTextBoxColumn
    Friend WithEvents Column50 As DataGridViewTextBoxColumn
    Friend WithEvents Column51 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As DataGridViewTextBoxColumn
    Friend WithEvents Column75 As DataGridViewTextBoxColumn
    Friend WithEvents Label14 As Label
    Friend WithEvents Chk_PartyName1 As CheckBox
    Friend WithEvents Chk_Narration1 As CheckBox
    ''' <summary>
    ''' In a CheckedListBox, the ticked items and the highlighted item are separate. CheckedItems
    ''' holds what the user ticked, and SelectedItem may be something else.
    ''' </summary>
    Friend WithEvents Chk_Ext_VchType As CheckedListBox
    Friend WithEvents Rb_Ext_Select As RadioButton
    Friend WithEvents Rb_Ext_All As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Ext_StrDate As DateTimePicker
    Friend WithEvents Ext_EndDate As DateTimePicker
    Friend WithEvents DataGridViewTextBoxColumn44 As DataGridViewTextBoxColumn
    Friend WithEvents Txt_StartingPeriod1 As TextBox
    Friend WithEvents Txt_EndingPeriod1 As TextBox
    Friend WithEvents GroupBox7 As GroupBox
    ''' <summary>
    ''' RadioButtons in the same container are mutually exclusive. As long as these four share one
    ''' parent, only one ledger mode (single, group, name text or all) can be checked at a time.
    ''' </summary>
    Friend WithEvents Rb_All_Ledgers As RadioButton
    Friend WithEvents Rb_Containing As RadioButton
    Friend WithEvents Rb_Group As RadioButton
    Friend WithEvents Rb_Ledger As RadioButton
    Friend WithEvents Grp_Equal As GroupBox
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Cbo_LedgerName As ComboBox
    Friend WithEvents Grp_Grouped As GroupBox
    Friend WithEvents Btn_Ext_Par_Clear As Button
    Friend WithEvents Chk_GrpSelectAll As CheckBox
    Friend WithEvents Chk_Grpledger As CheckedListBox
    Friend WithEvents Cbo_LoadGroup As ComboBox
    Friend WithEvents Grp_Containing As GroupBox
    Friend WithEvents Btn_LoadLedger As Button
    Friend WithEvents Txt_Containing As TextBox
    Friend WithEvents Chk_Con_SelectAll As CheckBox
    Friend WithEvents Chk_Containing As CheckedListBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As DataGridViewTextBoxColumn

    ''' <summary>
    ''' This single Dim declares both Mon_Year and TblName as String. Both stay Nothing until code
    ''' assigns them.
    ''' </summary>
    Dim Mon_Year, TblName As String
    Dim Tr_Bal As String
    Dim Tr_Led As String
    Dim LedgerName As String
    Dim Ledger As String
    ''' <summary>
    ''' These period bounds are text fields, kept apart from the Ext_StrDate and Ext_EndDate
    ''' pickers. Changing a picker does not update them unless code copies the value across.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
    Dim SheetFileName As String
    Dim VchType As String
    Dim ContainsLedger As String
End Class
