' Declares the controls of a Windows Forms dialog as designer-generated fields, together with a
' few private string fields that other code in this partial class can read and set. The controls
' include a tab control, several checked lists and check boxes for picking items, radio buttons
' that switch between modes, two date pickers and two period text boxes, a data grid with many
' text columns, OK, Cancel and Help buttons, an error provider and a folder browser. None of these
' fields is given a value here. Events raised by any of the controls reach handlers only through
' the WithEvents fields. The OleDb namespace is imported, but nothing in this part of the class
' refers to an OleDb type.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets any code in this assembly reach these controls. WithEvents binds each Handles
    ''' clause to the field rather than to one control, so assigning another control to the field
    ''' moves those handlers onto the new instance and off the old one.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn51 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' These column fields are declared in descending number order. Declaration order has no effect
    ''' on where a column appears in a grid, because that order comes from the order the columns are
    ''' added to the grid's Columns collection.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' The type is written as System.Windows.Forms.CustomTabControl, so this line compiles only if
    ''' the type that defines it is placed in that namespace.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents GrpBoxGroupOn As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' WinForms makes radio buttons that share one parent container mutually exclusive. Which
    ''' buttons exclude this one therefore depends on the container it is added to, not on where it
    ''' is declared.
    ''' </summary>
    Friend WithEvents Rb_All_Ledgers As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Text box values are strings, so a period typed here has to be parsed before it can be
    ''' compared with a date picker's DateTime value.
    ''' </summary>
    Friend WithEvents Txt_StartingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Chk_Ext_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CostCentre1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Containing As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Group As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledger As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_Ext_OBCB As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This grid and the DataGridViewTextBoxColumn fields are separate objects. A column field is
    ''' shown only after it is added to a grid's Columns collection.
    ''' </summary>
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' From here on, type names are not qualified. The file has no Imports line for
    ''' System.Windows.Forms, so the compiler must find these names through a namespace imported at
    ''' project level.
    ''' </summary>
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
    ''' A CheckedListBox shows its checked entries through CheckedItems, which is separate from the
    ''' single highlighted SelectedItem. Code that reads the user's choices should read
    ''' CheckedItems.
    ''' </summary>
    Friend WithEvents Chk_Ext_VchType As CheckedListBox
    Friend WithEvents Rb_Ext_Select As RadioButton
    Friend WithEvents Rb_Ext_All As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    ''' <summary>
    ''' The Value property of a DateTimePicker is a DateTime, and StartDate1 and EndDate1 below are
    ''' strings. Moving a date between them therefore needs an explicit conversion and a fixed
    ''' format.
    ''' </summary>
    Friend WithEvents Ext_StrDate As DateTimePicker
    Friend WithEvents Ext_EndDate As DateTimePicker
    Friend WithEvents Grp_Grouped As GroupBox
    Friend WithEvents Btn_Ext_Par_Clear As Button
    Friend WithEvents Chk_GrpSelectAll As CheckBox
    Friend WithEvents Chk_Grpledger As CheckedListBox
    ''' <summary>
    ''' The combo box's Text property can hold typed text that matches none of its items, so a name
    ''' read from Text is not guaranteed to exist in the list.
    ''' </summary>
    Friend WithEvents Cbo_LoadGroup As ComboBox
    Friend WithEvents Grp_Containing As GroupBox
    Friend WithEvents Btn_LoadLedger As Button
    Friend WithEvents Txt_Containing As TextBox
    Friend WithEvents Chk_Con_SelectAll As CheckBox
    Friend WithEvents Chk_Containing As CheckedListBox
    Friend WithEvents Grp_Equal As GroupBox
    Friend WithEvents Cbo_LedgerName As ComboBox
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn44 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn50 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' An ErrorProvider shows an icon next to a control for each message set with SetError. The
    ''' message stays until it is replaced or cleared for that control.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents lblEnterQuery As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label4 As Label
    ''' <summary>
    ''' SelectedPath is meaningful only after ShowDialog returns DialogResult.OK. If the user
    ''' cancels, the path keeps whatever value it had before.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog

    ''' <summary>
    ''' A Dim at class level declares a Private field, so Mon_Year has the same access as the
    ''' Private fields below it.
    ''' </summary>
    Dim Mon_Year As String

    ''' <summary>
    ''' Like every string field here, this starts as Nothing. Calling an instance method such as
    ''' Trim on it before it is assigned throws a NullReferenceException.
    ''' </summary>
    Private Ledger As String
    ''' <summary>
    ''' Holding the dates as strings means that comparing or ordering them only works if every
    ''' writer uses one format in which text order matches date order.
    ''' </summary>
    Private StartDate1 As String
    Private EndDate1 As String

    ''' <summary>
    ''' Nothing in this part of the class assigns this field, so code that reads it depends on an
    ''' earlier call having set it.
    ''' </summary>
    Private SheetFileName As String
    Private VchType As String

    ''' <summary>
    ''' This is a separate field from the Txt_Containing control, so it keeps its value after that
    ''' text box is edited until code copies the new text across.
    ''' </summary>
    Private ContainsLedger As String
End Class
