' Builds a fixed-size, centred dialog for an inflow/outflow statement. It offers a period with two
' date pickers, an All or Specific voucher-type choice, a ledger-selection mode, display options,
' and Help, OK and Cancel buttons. InitializeComponent must run before any control field is used.
' It creates every control, suspends layout on each container, sets properties and nests the
' controls, then resumes layout so positions are computed once. The Parent, Containing and Ledger
' panels share one location and size, and all start visible.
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
    ''' <summary>
    ''' This label and Label4 and Label6 are added straight to the form after TableLayoutPanel1 and
    ''' have empty text, so they take no visible space.
    ''' </summary>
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
    ''' <summary>
    ''' The ErrorProvider is created with the components container, so it is disposed along with it.
    ''' Its ContainerControl is the form.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As ErrorProvider
    ''' <summary>
    ''' The outer layout has two rows: a percent row for the tab control and a fixed 48-pixel row
    ''' for the buttons. Resizing the form only grows the tab area.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    ''' <summary>
    ''' The columns are 80, 100%, 80 and 80 pixels, with Help in column 0, OK in column 2 and Cancel
    ''' in column 3. At a width of 623, the stretching column takes about 383 pixels, which puts
    ''' Cancel at 3 + 80 + 383 + 80 = 546.
    ''' </summary>
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    ''' <summary>
    ''' DialogResult.Cancel makes a click close the form when it is shown modally, returning Cancel
    ''' without any handler.
    ''' </summary>
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    ''' <summary>
    ''' No DialogResult is set on OK, so a click does nothing unless a handler acts on it.
    ''' </summary>
    Friend WithEvents cmdOK As Button
    ''' <summary>
    ''' The tab control holds a single tab, Input, which hosts every input control through
    ''' GrpBoxGroupOn.
    ''' </summary>
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents GrpBoxGroupOn As GroupBox
    Friend WithEvents Chk_Ext_Parent As CheckBox
    Friend WithEvents Chk_Ext_SelectAll As CheckBox
    Friend WithEvents Chk_CostCentre1 As CheckBox
    Friend WithEvents Chk_Ext_OBCB As CheckBox
    ''' <summary>
    ''' The grid is hidden, 54 by 20 pixels and read-only, and users cannot add or delete rows. Its
    ''' 31 columns are in a fixed order: eight voucher columns, then five
    ''' Category/CostCentre/Debit/Credit groups, then Parent, PrimaryGroup and Trans_Type.
    ''' </summary>
    Friend WithEvents DGV_DisplayExt As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn36 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Category1 is column index 8 in DGV_DisplayExt. Each later cost-centre group starts four
    ''' columns further on, so Category3 is at index 16.
    ''' </summary>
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
    ''' <summary>
    ''' This label heads the display options: Narrations, Party Ledger Names, Parent and OB/CB.
    ''' </summary>
    Friend WithEvents Label14 As Label
    ''' <summary>
    ''' Party Ledger Names and Narrations both start checked.
    ''' </summary>
    Friend WithEvents Chk_PartyName1 As CheckBox
    Friend WithEvents Chk_Narration1 As CheckBox
    ''' <summary>
    ''' In a CheckedListBox, the ticked items and the highlighted item are separate. CheckedItems
    ''' holds what the user ticked, and SelectedItem may be something else.
    ''' </summary>
    Friend WithEvents Chk_Ext_VchType As CheckedListBox
    ''' <summary>
    ''' Rb_Ext_Select and Rb_Ext_All are the only radio buttons placed directly in GrpBoxGroupOn, so
    ''' they exclude each other. All starts checked.
    ''' </summary>
    Friend WithEvents Rb_Ext_Select As RadioButton
    Friend WithEvents Rb_Ext_All As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    ''' <summary>
    ''' Neither picker's Value, MinDate nor MaxDate is set here. Both start at the control default
    ''' and use the short date format.
    ''' </summary>
    Friend WithEvents Ext_StrDate As DateTimePicker
    Friend WithEvents Ext_EndDate As DateTimePicker
    Friend WithEvents DataGridViewTextBoxColumn44 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Both period text boxes are read-only and hidden, so only code can fill them.
    ''' </summary>
    Friend WithEvents Txt_StartingPeriod1 As TextBox
    Friend WithEvents Txt_EndingPeriod1 As TextBox
    Friend WithEvents GroupBox7 As GroupBox
    ''' <summary>
    ''' RadioButtons in the same container are mutually exclusive. As long as these four share one
    ''' parent, only one ledger mode (single, group, name text or all) can be checked at a time.
    ''' </summary>
    Friend WithEvents Rb_All_Ledgers As RadioButton
    ''' <summary>
    ''' Rb_Group, Rb_Ledger and Rb_Containing share GroupBox7, and none of them starts checked.
    ''' Rb_All_Ledgers sits alone in the hidden GroupBox1 and starts checked, so exclusivity applies
    ''' within each box separately.
    ''' </summary>
    Friend WithEvents Rb_Containing As RadioButton
    Friend WithEvents Rb_Group As RadioButton
    Friend WithEvents Rb_Ledger As RadioButton
    ''' <summary>
    ''' Grp_Equal, Grp_Containing and Grp_Grouped all sit at (380, 106) with size 229 by 270. Which
    ''' one is seen depends on z-order unless Visible is changed.
    ''' </summary>
    Friend WithEvents Grp_Equal As GroupBox
    Friend WithEvents Chk_SelectAll As CheckBox
    ''' <summary>
    ''' CheckOnClick is set on this list and on Chk_Grpledger, Chk_Containing and Chk_Ext_VchType. A
    ''' single click toggles an item's check instead of first selecting it.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Cbo_LedgerName As ComboBox
    Friend WithEvents Grp_Grouped As GroupBox
    Friend WithEvents Btn_Ext_Par_Clear As Button
    Friend WithEvents Chk_GrpSelectAll As CheckBox
    Friend WithEvents Chk_Grpledger As CheckedListBox
    ''' <summary>
    ''' This combo box is hidden and only 23 pixels wide, overlapping the Clear button's left edge.
    ''' </summary>
    Friend WithEvents Cbo_LoadGroup As ComboBox
    Friend WithEvents Grp_Containing As GroupBox
    Friend WithEvents Btn_LoadLedger As Button
    ''' <summary>
    ''' The filter text sits beside the Show button. No property here ties typing in the box to
    ''' loading the list.
    ''' </summary>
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
    ''' <summary>
    ''' None of the form-level strings declared here is assigned in InitializeComponent.
    ''' </summary>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GrpBoxGroupOn = New System.Windows.Forms.GroupBox()
        Me.Chk_CostCentre1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_All_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Chk_Ext_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_Ext_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Rb_Group = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Chk_Ext_OBCB = New System.Windows.Forms.CheckBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Chk_PartyName1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Ext_VchType = New System.Windows.Forms.CheckedListBox()
        Me.Rb_Ext_Select = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_All = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Ext_StrDate = New System.Windows.Forms.DateTimePicker()
        Me.Ext_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.Btn_Ext_Par_Clear = New System.Windows.Forms.Button()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup = New System.Windows.Forms.ComboBox()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblEnterQuery = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GrpBoxGroupOn.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        Me.Grp_Containing.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party LedgerName"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(546, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(3, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(74, 36)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(466, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 427)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(623, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(25, 244)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(25, 53)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(183, 184)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(629, 472)
        Me.TableLayoutPanel1.TabIndex = 85
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1.0!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.ItemSize = New System.Drawing.Size(105, 22)
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(623, 418)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Window
        Me.Input.Controls.Add(Me.GrpBoxGroupOn)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Size = New System.Drawing.Size(615, 387)
        Me.Input.TabIndex = 2
        Me.Input.Text = "Input"
        '
        'GrpBoxGroupOn
        '
        Me.GrpBoxGroupOn.BackColor = System.Drawing.SystemColors.Control
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_CostCentre1)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Txt_StartingPeriod1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Txt_EndingPeriod1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ext_Parent)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ext_SelectAll)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox7)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ext_OBCB)
        Me.GrpBoxGroupOn.Controls.Add(Me.DGV_DisplayExt)
        Me.GrpBoxGroupOn.Controls.Add(Me.Label14)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_PartyName1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Narration1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ext_VchType)
        Me.GrpBoxGroupOn.Controls.Add(Me.Rb_Ext_Select)
        Me.GrpBoxGroupOn.Controls.Add(Me.Rb_Ext_All)
        Me.GrpBoxGroupOn.Controls.Add(Me.Label9)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox2)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Grouped)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Containing)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Equal)
        Me.GrpBoxGroupOn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxGroupOn.Location = New System.Drawing.Point(0, 0)
        Me.GrpBoxGroupOn.Name = "GrpBoxGroupOn"
        Me.GrpBoxGroupOn.Size = New System.Drawing.Size(615, 387)
        Me.GrpBoxGroupOn.TabIndex = 2
        Me.GrpBoxGroupOn.TabStop = False
        '
        '
        '
        '
        '
        '
        '
        '
        'Chk_CostCentre1
        '
        Me.Chk_CostCentre1.AutoSize = True
        Me.Chk_CostCentre1.Location = New System.Drawing.Point(28, 254)
        Me.Chk_CostCentre1.Name = "Chk_CostCentre1"
        Me.Chk_CostCentre1.Size = New System.Drawing.Size(128, 17)
        Me.Chk_CostCentre1.TabIndex = 178
        Me.Chk_CostCentre1.Text = "Cost Centre Conditions"
        Me.Chk_CostCentre1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_All_Ledgers)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 177)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(81, 45)
        Me.GroupBox1.TabIndex = 177
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        Me.GroupBox1.Visible = False
        '
        'Rb_All_Ledgers
        '
        Me.Rb_All_Ledgers.AutoSize = True
        Me.Rb_All_Ledgers.Checked = True
        Me.Rb_All_Ledgers.Location = New System.Drawing.Point(30, 18)
        Me.Rb_All_Ledgers.Name = "Rb_All_Ledgers"
        Me.Rb_All_Ledgers.Size = New System.Drawing.Size(36, 17)
        Me.Rb_All_Ledgers.TabIndex = 0
        Me.Rb_All_Ledgers.TabStop = True
        Me.Rb_All_Ledgers.Text = "All"
        Me.Rb_All_Ledgers.UseVisualStyleBackColor = True
        Me.Rb_All_Ledgers.Visible = False
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(88, 125)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(45, 20)
        Me.Txt_StartingPeriod1.TabIndex = 175
        Me.Txt_StartingPeriod1.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(28, 151)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(54, 20)
        Me.Txt_EndingPeriod1.TabIndex = 176
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Chk_Ext_Parent
        '
        Me.Chk_Ext_Parent.AutoSize = True
        Me.Chk_Ext_Parent.Location = New System.Drawing.Point(283, 346)
        Me.Chk_Ext_Parent.Name = "Chk_Ext_Parent"
        Me.Chk_Ext_Parent.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Ext_Parent.TabIndex = 172
        Me.Chk_Ext_Parent.Text = "Parent"
        Me.Chk_Ext_Parent.UseVisualStyleBackColor = True
        '
        'Chk_Ext_SelectAll
        '
        Me.Chk_Ext_SelectAll.AutoSize = True
        Me.Chk_Ext_SelectAll.Location = New System.Drawing.Point(153, 240)
        Me.Chk_Ext_SelectAll.Name = "Chk_Ext_SelectAll"
        Me.Chk_Ext_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Ext_SelectAll.TabIndex = 107
        Me.Chk_Ext_SelectAll.Text = "Select All"
        Me.Chk_Ext_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Rb_Containing)
        Me.GroupBox7.Controls.Add(Me.Rb_Group)
        Me.GroupBox7.Controls.Add(Me.Rb_Ledger)
        Me.GroupBox7.Location = New System.Drawing.Point(380, 14)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(229, 77)
        Me.GroupBox7.TabIndex = 105
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Select Ledgers :"
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(157, 32)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(66, 17)
        Me.Rb_Containing.TabIndex = 77
        Me.Rb_Containing.TabStop = True
        Me.Rb_Containing.Text = "Contains"
        Me.Rb_Containing.UseVisualStyleBackColor = True
        '
        'Rb_Group
        '
        Me.Rb_Group.AutoSize = True
        Me.Rb_Group.Location = New System.Drawing.Point(20, 32)
        Me.Rb_Group.Name = "Rb_Group"
        Me.Rb_Group.Size = New System.Drawing.Size(56, 17)
        Me.Rb_Group.TabIndex = 76
        Me.Rb_Group.Text = "Parent"
        Me.Rb_Group.UseVisualStyleBackColor = True
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(86, 32)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(63, 17)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Chk_Ext_OBCB
        '
        Me.Chk_Ext_OBCB.AutoSize = True
        Me.Chk_Ext_OBCB.Location = New System.Drawing.Point(283, 364)
        Me.Chk_Ext_OBCB.Name = "Chk_Ext_OBCB"
        Me.Chk_Ext_OBCB.Size = New System.Drawing.Size(60, 17)
        Me.Chk_Ext_OBCB.TabIndex = 101
        Me.Chk_Ext_OBCB.Text = "OB/CB"
        Me.Chk_Ext_OBCB.UseVisualStyleBackColor = True
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39, Me.Column40, Me.Column41, Me.Column42, Me.Column43, Me.Column44, Me.Column45, Me.Column46, Me.Column47, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.Column75})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(28, 125)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(54, 20)
        Me.DGV_DisplayExt.TabIndex = 96
        Me.DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        '
        'Column32
        '
        Me.Column32.HeaderText = "Category1"
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        '
        'Column33
        '
        Me.Column33.HeaderText = "CostCentre1"
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        '
        'Column34
        '
        Me.Column34.HeaderText = "Debit1"
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        '
        'Column35
        '
        Me.Column35.HeaderText = "Credit1"
        Me.Column35.Name = "Column35"
        Me.Column35.ReadOnly = True
        '
        'Column36
        '
        Me.Column36.HeaderText = "Category2"
        Me.Column36.Name = "Column36"
        Me.Column36.ReadOnly = True
        '
        'Column37
        '
        Me.Column37.HeaderText = "CostCentre2"
        Me.Column37.Name = "Column37"
        Me.Column37.ReadOnly = True
        '
        'Column38
        '
        Me.Column38.HeaderText = "Debit2"
        Me.Column38.Name = "Column38"
        Me.Column38.ReadOnly = True
        '
        'Column39
        '
        Me.Column39.HeaderText = "Credit2"
        Me.Column39.Name = "Column39"
        Me.Column39.ReadOnly = True
        '
        'Column40
        '
        Me.Column40.HeaderText = "Category3"
        Me.Column40.Name = "Column40"
        Me.Column40.ReadOnly = True
        '
        'Column41
        '
        Me.Column41.HeaderText = "CostCentre3"
        Me.Column41.Name = "Column41"
        Me.Column41.ReadOnly = True
        '
        'Column42
        '
        Me.Column42.HeaderText = "Debit3"
        Me.Column42.Name = "Column42"
        Me.Column42.ReadOnly = True
        '
        'Column43
        '
        Me.Column43.HeaderText = "Credit3"
        Me.Column43.Name = "Column43"
        Me.Column43.ReadOnly = True
        '
        'Column44
        '
        Me.Column44.HeaderText = "Category4"
        Me.Column44.Name = "Column44"
        Me.Column44.ReadOnly = True
        '
        'Column45
        '
        Me.Column45.HeaderText = "CostCentre4"
        Me.Column45.Name = "Column45"
        Me.Column45.ReadOnly = True
        '
        'Column46
        '
        Me.Column46.HeaderText = "Debit4"
        Me.Column46.Name = "Column46"
        Me.Column46.ReadOnly = True
        '
        'Column47
        '
        Me.Column47.HeaderText = "Credit4"
        Me.Column47.Name = "Column47"
        Me.Column47.ReadOnly = True
        '
        'Column48
        '
        Me.Column48.HeaderText = "Category5"
        Me.Column48.Name = "Column48"
        Me.Column48.ReadOnly = True
        '
        'Column49
        '
        Me.Column49.HeaderText = "CostCentre5"
        Me.Column49.Name = "Column49"
        Me.Column49.ReadOnly = True
        '
        'Column50
        '
        Me.Column50.HeaderText = "Debit5"
        Me.Column50.Name = "Column50"
        Me.Column50.ReadOnly = True
        '
        'Column51
        '
        Me.Column51.HeaderText = "Credit5"
        Me.Column51.Name = "Column51"
        Me.Column51.ReadOnly = True
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        '
        'Column75
        '
        Me.Column75.HeaderText = "Trans_Type"
        Me.Column75.Name = "Column75"
        Me.Column75.ReadOnly = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(54, 346)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 92
        Me.Label14.Text = "Include (Show) :"
        '
        'Chk_PartyName1
        '
        Me.Chk_PartyName1.AutoSize = True
        Me.Chk_PartyName1.Checked = True
        Me.Chk_PartyName1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyName1.Location = New System.Drawing.Point(153, 364)
        Me.Chk_PartyName1.Name = "Chk_PartyName1"
        Me.Chk_PartyName1.Size = New System.Drawing.Size(122, 17)
        Me.Chk_PartyName1.TabIndex = 91
        Me.Chk_PartyName1.Text = "Party Ledger Names"
        Me.Chk_PartyName1.UseVisualStyleBackColor = True
        '
        'Chk_Narration1
        '
        Me.Chk_Narration1.AutoSize = True
        Me.Chk_Narration1.Checked = True
        Me.Chk_Narration1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration1.Location = New System.Drawing.Point(153, 346)
        Me.Chk_Narration1.Name = "Chk_Narration1"
        Me.Chk_Narration1.Size = New System.Drawing.Size(74, 17)
        Me.Chk_Narration1.TabIndex = 90
        Me.Chk_Narration1.Text = "Narrations"
        Me.Chk_Narration1.UseVisualStyleBackColor = True
        '
        'Chk_Ext_VchType
        '
        Me.Chk_Ext_VchType.CheckOnClick = True
        Me.Chk_Ext_VchType.FormattingEnabled = True
        Me.Chk_Ext_VchType.Location = New System.Drawing.Point(153, 125)
        Me.Chk_Ext_VchType.Name = "Chk_Ext_VchType"
        Me.Chk_Ext_VchType.Size = New System.Drawing.Size(199, 109)
        Me.Chk_Ext_VchType.TabIndex = 68
        '
        'Rb_Ext_Select
        '
        Me.Rb_Ext_Select.AutoSize = True
        Me.Rb_Ext_Select.Location = New System.Drawing.Point(210, 100)
        Me.Rb_Ext_Select.Name = "Rb_Ext_Select"
        Me.Rb_Ext_Select.Size = New System.Drawing.Size(63, 17)
        Me.Rb_Ext_Select.TabIndex = 70
        Me.Rb_Ext_Select.Text = "Specific"
        Me.Rb_Ext_Select.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All
        '
        Me.Rb_Ext_All.AutoSize = True
        Me.Rb_Ext_All.Checked = True
        Me.Rb_Ext_All.Location = New System.Drawing.Point(153, 100)
        Me.Rb_Ext_All.Name = "Rb_Ext_All"
        Me.Rb_Ext_All.Size = New System.Drawing.Size(36, 17)
        Me.Rb_Ext_All.TabIndex = 69
        Me.Rb_Ext_All.TabStop = True
        Me.Rb_Ext_All.Text = "All"
        Me.Rb_Ext_All.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(25, 100)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(113, 13)
        Me.Label9.TabIndex = 67
        Me.Label9.Text = "Select Voucher Type :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Ext_StrDate)
        Me.GroupBox2.Controls.Add(Me.Ext_EndDate)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 77)
        Me.GroupBox2.TabIndex = 49
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Period"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(55, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Fin. Year End :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Fin. Year Beginning :"
        '
        'Ext_StrDate
        '
        Me.Ext_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_StrDate.Location = New System.Drawing.Point(147, 19)
        Me.Ext_StrDate.Name = "Ext_StrDate"
        Me.Ext_StrDate.Size = New System.Drawing.Size(199, 20)
        Me.Ext_StrDate.TabIndex = 29
        '
        'Ext_EndDate
        '
        Me.Ext_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_EndDate.Location = New System.Drawing.Point(147, 48)
        Me.Ext_EndDate.Name = "Ext_EndDate"
        Me.Ext_EndDate.Size = New System.Drawing.Size(199, 20)
        Me.Ext_EndDate.TabIndex = 30
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.Btn_Ext_Par_Clear)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Location = New System.Drawing.Point(380, 106)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Size = New System.Drawing.Size(229, 270)
        Me.Grp_Grouped.TabIndex = 79
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'Btn_Ext_Par_Clear
        '
        Me.Btn_Ext_Par_Clear.Location = New System.Drawing.Point(144, 235)
        Me.Btn_Ext_Par_Clear.Name = "Btn_Ext_Par_Clear"
        Me.Btn_Ext_Par_Clear.Size = New System.Drawing.Size(65, 23)
        Me.Btn_Ext_Par_Clear.TabIndex = 80
        Me.Btn_Ext_Par_Clear.Text = "Clear"
        Me.Btn_Ext_Par_Clear.UseVisualStyleBackColor = True
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(26, 233)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_GrpSelectAll.TabIndex = 76
        Me.Chk_GrpSelectAll.Text = "Select All"
        Me.Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.HorizontalScrollbar = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(26, 28)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(183, 199)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.FormattingEnabled = True
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(121, 236)
        Me.Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Me.Cbo_LoadGroup.Size = New System.Drawing.Size(23, 21)
        Me.Cbo_LoadGroup.TabIndex = 71
        Me.Cbo_LoadGroup.Visible = False
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Location = New System.Drawing.Point(380, 106)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Size = New System.Drawing.Size(229, 270)
        Me.Grp_Containing.TabIndex = 100
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(151, 24)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(61, 23)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(20, 26)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(124, 20)
        Me.Txt_Containing.TabIndex = 2
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(20, 243)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Con_SelectAll.TabIndex = 1
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.HorizontalScrollbar = True
        Me.Chk_Containing.Location = New System.Drawing.Point(20, 53)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(192, 184)
        Me.Chk_Containing.TabIndex = 0
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(380, 106)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Size = New System.Drawing.Size(229, 270)
        Me.Grp_Equal.TabIndex = 78
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(25, 26)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 150
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 350
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Trans_Type"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Credit5"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 150
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 350
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 350
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 150
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 150
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 350
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 150
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Sum"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 150
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Count"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 350
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Type of Voucher"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Party LedgerName"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 150
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 350
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 150
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 150
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'lblEnterQuery
        '
        Me.lblEnterQuery.AutoSize = True
        Me.lblEnterQuery.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEnterQuery.Location = New System.Drawing.Point(306, 96)
        Me.lblEnterQuery.Name = "lblEnterQuery"
        Me.lblEnterQuery.Size = New System.Drawing.Size(0, 13)
        Me.lblEnterQuery.TabIndex = 84
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(42, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 86
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(70, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 87
        '
        'Frm_InFlowOutFlow_Statement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(629, 472)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblEnterQuery)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_InFlowOutFlow_Statement"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inflow/Outflow Statement"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GrpBoxGroupOn.ResumeLayout(False)
        Me.GrpBoxGroupOn.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
