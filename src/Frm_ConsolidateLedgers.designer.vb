Partial Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Frm_ConsolidateLedgers))
        GroupBox3 = New GroupBox()
        chk_SelectAllCompanies = New CheckBox()
        Clb_ListOfCompanies = New CheckedListBox()
        Chk_Ext_SelectAll = New CheckBox()
        Chk_Ext_VchType = New CheckedListBox()
        Rb_Ext_Select = New RadioButton()
        Rb_Ext_All = New RadioButton()
        GroupBox1 = New GroupBox()
        GroupBox7 = New GroupBox()
        Rb_Revenue = New RadioButton()
        GroupBox9 = New GroupBox()
        Cb_PrimaryGroupList = New ComboBox()
        Chk_PrimaryGroup = New CheckBox()
        Rb_Exp_Ledgers = New RadioButton()
        Rb_All_Ledgers = New RadioButton()
        Grp_SelectBy = New GroupBox()
        Rb_Containing = New RadioButton()
        Rb_Group = New RadioButton()
        Rb_Ledger = New RadioButton()
        Grp_Equal = New GroupBox()
        Chk_SelectAll = New CheckBox()
        Chk_SelectLedger = New CheckedListBox()
        Cbo_LedgerName = New ComboBox()
        Grp_Grouped = New GroupBox()
        Btn_Ext_Par_Clear = New Button()
        Chk_GrpSelectAll = New CheckBox()
        Chk_Grpledger = New CheckedListBox()
        Cbo_LoadGroup = New ComboBox()
        Grp_Containing = New GroupBox()
        Btn_LoadLedger = New Button()
        Txt_Containing = New TextBox()
        Chk_Con_SelectAll = New CheckBox()
        Chk_Containing = New CheckedListBox()
        Btn_Cancel = New Button()
        Btn_Ok = New Button()
        Btn_Help = New Button()
        Btn_QuickTip = New Button()
        GroupBox8 = New GroupBox()
        Dgv_NoRecordLedger = New DataGridView()
        Column9 = New DataGridViewTextBoxColumn()
        DGV_DisplayExt = New DataGridView()
        DataGridViewTextBoxColumn36 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn37 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn38 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn39 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn40 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn41 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn43 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn53 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn54 = New DataGridViewTextBoxColumn()
        Chk_Ledgerwise = New CheckBox()
        GroupBox2 = New GroupBox()
        Chk_Ext_PriGrp = New CheckBox()
        Chk_IndexSheet = New CheckBox()
        Chk_Append = New CheckBox()
        Chk_Ext_Parent = New CheckBox()
        chk_Consolidate = New CheckBox()
        Grp_OrderBy = New GroupBox()
        DGV_LedVch_Summary = New DataGridView()
        DataGridViewTextBoxColumn34 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn44 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn35 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn45 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn46 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn47 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn48 = New DataGridViewTextBoxColumn()
        Column1 = New DataGridViewTextBoxColumn()
        Column2 = New DataGridViewTextBoxColumn()
        Column3 = New DataGridViewTextBoxColumn()
        Column4 = New DataGridViewTextBoxColumn()
        Cbo_OrderBy = New ComboBox()
        GroupBox4 = New GroupBox()
        rb_Ascending = New RadioButton()
        rb_Descending = New RadioButton()
        GroupBox5 = New GroupBox()
        RTxt_XML1 = New RichTextBox()
        RTxt_XML = New RichTextBox()
        Btn_Selectpath = New Button()
        Label6 = New Label()
        Txt_FolderPath = New TextBox()
        Txt_WorkBookName = New TextBox()
        Rb_ActiveWorkbook = New RadioButton()
        Rb_NewWorkbook = New RadioButton()
        ErrorProvider1 = New ErrorProvider(components)
        FolderBrowserDialog1 = New FolderBrowserDialog()
        GroupBox6 = New GroupBox()
        Input_EndDate = New DateTimePicker()
        Input_StrDate = New DateTimePicker()
        Rb_LedgerVoucher = New RadioButton()
        Rb_DayBookVouchers = New RadioButton()
        GroupBox3.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox7.SuspendLayout()
        GroupBox9.SuspendLayout()
        Grp_SelectBy.SuspendLayout()
        Grp_Equal.SuspendLayout()
        Grp_Grouped.SuspendLayout()
        Grp_Containing.SuspendLayout()
        GroupBox8.SuspendLayout()
        CType(Dgv_NoRecordLedger, ComponentModel.ISupportInitialize).BeginInit()
        CType(DGV_DisplayExt, ComponentModel.ISupportInitialize).BeginInit()
        Grp_OrderBy.SuspendLayout()
        CType(DGV_LedVch_Summary, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox5.SuspendLayout()
        CType(ErrorProvider1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox6.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(chk_SelectAllCompanies)
        GroupBox3.Controls.Add(Clb_ListOfCompanies)
        GroupBox3.Location = New Point(13, 34)
        GroupBox3.Margin = New Padding(4, 4, 4, 4)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(4, 4, 4, 4)
        GroupBox3.Size = New Size(337, 177)
        GroupBox3.TabIndex = 41
        GroupBox3.TabStop = False
        GroupBox3.Text = "List Of Companies :"
        ' 
        ' chk_SelectAllCompanies
        ' 
        chk_SelectAllCompanies.AutoSize = True
        chk_SelectAllCompanies.Location = New Point(31, 153)
        chk_SelectAllCompanies.Margin = New Padding(4, 4, 4, 4)
        chk_SelectAllCompanies.Name = "chk_SelectAllCompanies"
        chk_SelectAllCompanies.Size = New Size(85, 20)
        chk_SelectAllCompanies.TabIndex = 23
        chk_SelectAllCompanies.Text = "Select All"
        chk_SelectAllCompanies.UseVisualStyleBackColor = True
        ' 
        ' Clb_ListOfCompanies
        ' 
        Clb_ListOfCompanies.CheckOnClick = True
        Clb_ListOfCompanies.FormattingEnabled = True
        Clb_ListOfCompanies.Location = New Point(31, 28)
        Clb_ListOfCompanies.Margin = New Padding(4, 4, 4, 4)
        Clb_ListOfCompanies.Name = "Clb_ListOfCompanies"
        Clb_ListOfCompanies.Size = New Size(291, 106)
        Clb_ListOfCompanies.TabIndex = 22
        ' 
        ' Chk_Ext_SelectAll
        ' 
        Chk_Ext_SelectAll.AutoSize = True
        Chk_Ext_SelectAll.Location = New Point(31, 162)
        Chk_Ext_SelectAll.Margin = New Padding(4, 4, 4, 4)
        Chk_Ext_SelectAll.Name = "Chk_Ext_SelectAll"
        Chk_Ext_SelectAll.Size = New Size(85, 20)
        Chk_Ext_SelectAll.TabIndex = 188
        Chk_Ext_SelectAll.Text = "Select All"
        Chk_Ext_SelectAll.UseVisualStyleBackColor = True
        ' 
        ' Chk_Ext_VchType
        ' 
        Chk_Ext_VchType.CheckOnClick = True
        Chk_Ext_VchType.FormattingEnabled = True
        Chk_Ext_VchType.Location = New Point(31, 53)
        Chk_Ext_VchType.Margin = New Padding(4, 4, 4, 4)
        Chk_Ext_VchType.Name = "Chk_Ext_VchType"
        Chk_Ext_VchType.Size = New Size(264, 89)
        Chk_Ext_VchType.TabIndex = 185
        ' 
        ' Rb_Ext_Select
        ' 
        Rb_Ext_Select.AutoSize = True
        Rb_Ext_Select.Location = New Point(140, 26)
        Rb_Ext_Select.Margin = New Padding(4, 4, 4, 4)
        Rb_Ext_Select.Name = "Rb_Ext_Select"
        Rb_Ext_Select.Size = New Size(76, 20)
        Rb_Ext_Select.TabIndex = 187
        Rb_Ext_Select.Text = "Specific"
        Rb_Ext_Select.UseVisualStyleBackColor = True
        ' 
        ' Rb_Ext_All
        ' 
        Rb_Ext_All.AutoSize = True
        Rb_Ext_All.Checked = True
        Rb_Ext_All.Location = New Point(31, 26)
        Rb_Ext_All.Margin = New Padding(4, 4, 4, 4)
        Rb_Ext_All.Name = "Rb_Ext_All"
        Rb_Ext_All.Size = New Size(43, 20)
        Rb_Ext_All.TabIndex = 186
        Rb_Ext_All.TabStop = True
        Rb_Ext_All.Text = "All"
        Rb_Ext_All.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Rb_Ext_All)
        GroupBox1.Controls.Add(Chk_Ext_SelectAll)
        GroupBox1.Controls.Add(Rb_Ext_Select)
        GroupBox1.Controls.Add(Chk_Ext_VchType)
        GroupBox1.Location = New Point(13, 215)
        GroupBox1.Margin = New Padding(3, 2, 3, 2)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(3, 2, 3, 2)
        GroupBox1.Size = New Size(337, 190)
        GroupBox1.TabIndex = 189
        GroupBox1.TabStop = False
        GroupBox1.Text = "Select Voucher Type :"
        ' 
        ' GroupBox7
        ' 
        GroupBox7.Controls.Add(Rb_Revenue)
        GroupBox7.Controls.Add(GroupBox9)
        GroupBox7.Controls.Add(Rb_Exp_Ledgers)
        GroupBox7.Controls.Add(Rb_All_Ledgers)
        GroupBox7.Controls.Add(Grp_SelectBy)
        GroupBox7.Location = New Point(369, 34)
        GroupBox7.Margin = New Padding(4, 4, 4, 4)
        GroupBox7.Name = "GroupBox7"
        GroupBox7.Padding = New Padding(4, 4, 4, 4)
        GroupBox7.Size = New Size(305, 138)
        GroupBox7.TabIndex = 193
        GroupBox7.TabStop = False
        GroupBox7.Text = "Select Ledgers :"
        ' 
        ' Rb_Revenue
        ' 
        Rb_Revenue.AutoSize = True
        Rb_Revenue.Location = New Point(205, 22)
        Rb_Revenue.Margin = New Padding(4, 4, 4, 4)
        Rb_Revenue.Name = "Rb_Revenue"
        Rb_Revenue.Size = New Size(83, 20)
        Rb_Revenue.TabIndex = 82
        Rb_Revenue.Text = "Revenue"
        Rb_Revenue.UseVisualStyleBackColor = True
        ' 
        ' GroupBox9
        ' 
        GroupBox9.Controls.Add(Cb_PrimaryGroupList)
        GroupBox9.Controls.Add(Chk_PrimaryGroup)
        GroupBox9.Location = New Point(8, 44)
        GroupBox9.Margin = New Padding(4, 4, 4, 4)
        GroupBox9.Name = "GroupBox9"
        GroupBox9.Padding = New Padding(4, 4, 4, 4)
        GroupBox9.Size = New Size(289, 42)
        GroupBox9.TabIndex = 81
        GroupBox9.TabStop = False
        ' 
        ' Cb_PrimaryGroupList
        ' 
        Cb_PrimaryGroupList.FormattingEnabled = True
        Cb_PrimaryGroupList.Location = New Point(96, 11)
        Cb_PrimaryGroupList.Margin = New Padding(4, 4, 4, 4)
        Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Cb_PrimaryGroupList.Size = New Size(188, 24)
        Cb_PrimaryGroupList.TabIndex = 1
        Cb_PrimaryGroupList.Visible = False
        ' 
        ' Chk_PrimaryGroup
        ' 
        Chk_PrimaryGroup.AutoSize = True
        Chk_PrimaryGroup.Location = New Point(9, 14)
        Chk_PrimaryGroup.Margin = New Padding(4, 4, 4, 4)
        Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Chk_PrimaryGroup.Size = New Size(81, 20)
        Chk_PrimaryGroup.TabIndex = 0
        Chk_PrimaryGroup.Text = "Prm. Grp"
        Chk_PrimaryGroup.UseVisualStyleBackColor = True
        ' 
        ' Rb_Exp_Ledgers
        ' 
        Rb_Exp_Ledgers.AutoSize = True
        Rb_Exp_Ledgers.Location = New Point(100, 21)
        Rb_Exp_Ledgers.Margin = New Padding(4, 4, 4, 4)
        Rb_Exp_Ledgers.Name = "Rb_Exp_Ledgers"
        Rb_Exp_Ledgers.Size = New Size(81, 20)
        Rb_Exp_Ledgers.TabIndex = 1
        Rb_Exp_Ledgers.Text = "Expense"
        Rb_Exp_Ledgers.UseVisualStyleBackColor = True
        ' 
        ' Rb_All_Ledgers
        ' 
        Rb_All_Ledgers.AutoSize = True
        Rb_All_Ledgers.Checked = True
        Rb_All_Ledgers.Location = New Point(24, 22)
        Rb_All_Ledgers.Margin = New Padding(4, 4, 4, 4)
        Rb_All_Ledgers.Name = "Rb_All_Ledgers"
        Rb_All_Ledgers.Size = New Size(43, 20)
        Rb_All_Ledgers.TabIndex = 0
        Rb_All_Ledgers.TabStop = True
        Rb_All_Ledgers.Text = "All"
        Rb_All_Ledgers.UseVisualStyleBackColor = True
        ' 
        ' Grp_SelectBy
        ' 
        Grp_SelectBy.Controls.Add(Rb_Containing)
        Grp_SelectBy.Controls.Add(Rb_Group)
        Grp_SelectBy.Controls.Add(Rb_Ledger)
        Grp_SelectBy.Location = New Point(8, 87)
        Grp_SelectBy.Margin = New Padding(4, 4, 4, 4)
        Grp_SelectBy.Name = "Grp_SelectBy"
        Grp_SelectBy.Padding = New Padding(4, 4, 4, 4)
        Grp_SelectBy.Size = New Size(289, 42)
        Grp_SelectBy.TabIndex = 80
        Grp_SelectBy.TabStop = False
        ' 
        ' Rb_Containing
        ' 
        Rb_Containing.AutoSize = True
        Rb_Containing.Location = New Point(192, 14)
        Rb_Containing.Margin = New Padding(4, 4, 4, 4)
        Rb_Containing.Name = "Rb_Containing"
        Rb_Containing.Size = New Size(80, 20)
        Rb_Containing.TabIndex = 77
        Rb_Containing.TabStop = True
        Rb_Containing.Text = "Contains"
        Rb_Containing.UseVisualStyleBackColor = True
        ' 
        ' Rb_Group
        ' 
        Rb_Group.AutoSize = True
        Rb_Group.Location = New Point(16, 14)
        Rb_Group.Margin = New Padding(4, 4, 4, 4)
        Rb_Group.Name = "Rb_Group"
        Rb_Group.Size = New Size(67, 20)
        Rb_Group.TabIndex = 76
        Rb_Group.Text = "Parent"
        Rb_Group.UseVisualStyleBackColor = True
        ' 
        ' Rb_Ledger
        ' 
        Rb_Ledger.AutoSize = True
        Rb_Ledger.Location = New Point(100, 14)
        Rb_Ledger.Margin = New Padding(4, 4, 4, 4)
        Rb_Ledger.Name = "Rb_Ledger"
        Rb_Ledger.Size = New Size(78, 20)
        Rb_Ledger.TabIndex = 75
        Rb_Ledger.Text = "Ledgers"
        Rb_Ledger.UseVisualStyleBackColor = True
        ' 
        ' Grp_Equal
        ' 
        Grp_Equal.Controls.Add(Chk_SelectAll)
        Grp_Equal.Controls.Add(Chk_SelectLedger)
        Grp_Equal.Controls.Add(Cbo_LedgerName)
        Grp_Equal.Location = New Point(369, 180)
        Grp_Equal.Margin = New Padding(4, 4, 4, 4)
        Grp_Equal.Name = "Grp_Equal"
        Grp_Equal.Padding = New Padding(4, 4, 4, 4)
        Grp_Equal.Size = New Size(305, 225)
        Grp_Equal.TabIndex = 190
        Grp_Equal.TabStop = False
        Grp_Equal.Text = "Ledger :"
        ' 
        ' Chk_SelectAll
        ' 
        Chk_SelectAll.AutoSize = True
        Chk_SelectAll.Location = New Point(33, 255)
        Chk_SelectAll.Margin = New Padding(4, 4, 4, 4)
        Chk_SelectAll.Name = "Chk_SelectAll"
        Chk_SelectAll.Size = New Size(85, 20)
        Chk_SelectAll.TabIndex = 54
        Chk_SelectAll.Text = "Select All"
        Chk_SelectAll.UseVisualStyleBackColor = True
        ' 
        ' Chk_SelectLedger
        ' 
        Chk_SelectLedger.CheckOnClick = True
        Chk_SelectLedger.FormattingEnabled = True
        Chk_SelectLedger.HorizontalScrollbar = True
        Chk_SelectLedger.Location = New Point(33, 62)
        Chk_SelectLedger.Margin = New Padding(4, 4, 4, 4)
        Chk_SelectLedger.Name = "Chk_SelectLedger"
        Chk_SelectLedger.Size = New Size(243, 140)
        Chk_SelectLedger.TabIndex = 53
        ' 
        ' Cbo_LedgerName
        ' 
        Cbo_LedgerName.FormattingEnabled = True
        Cbo_LedgerName.Location = New Point(33, 32)
        Cbo_LedgerName.Margin = New Padding(4, 4, 4, 4)
        Cbo_LedgerName.Name = "Cbo_LedgerName"
        Cbo_LedgerName.Size = New Size(243, 24)
        Cbo_LedgerName.TabIndex = 52
        ' 
        ' Grp_Grouped
        ' 
        Grp_Grouped.Controls.Add(Btn_Ext_Par_Clear)
        Grp_Grouped.Controls.Add(Chk_GrpSelectAll)
        Grp_Grouped.Controls.Add(Chk_Grpledger)
        Grp_Grouped.Controls.Add(Cbo_LoadGroup)
        Grp_Grouped.Location = New Point(369, 180)
        Grp_Grouped.Margin = New Padding(4, 4, 4, 4)
        Grp_Grouped.Name = "Grp_Grouped"
        Grp_Grouped.Padding = New Padding(4, 4, 4, 4)
        Grp_Grouped.Size = New Size(305, 225)
        Grp_Grouped.TabIndex = 191
        Grp_Grouped.TabStop = False
        Grp_Grouped.Text = "Parent :"
        ' 
        ' Btn_Ext_Par_Clear
        ' 
        Btn_Ext_Par_Clear.Location = New Point(189, 190)
        Btn_Ext_Par_Clear.Margin = New Padding(4, 4, 4, 4)
        Btn_Ext_Par_Clear.Name = "Btn_Ext_Par_Clear"
        Btn_Ext_Par_Clear.Size = New Size(87, 28)
        Btn_Ext_Par_Clear.TabIndex = 80
        Btn_Ext_Par_Clear.Text = "Clear"
        Btn_Ext_Par_Clear.UseVisualStyleBackColor = True
        ' 
        ' Chk_GrpSelectAll
        ' 
        Chk_GrpSelectAll.AutoSize = True
        Chk_GrpSelectAll.Location = New Point(35, 191)
        Chk_GrpSelectAll.Margin = New Padding(4, 4, 4, 4)
        Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Chk_GrpSelectAll.Size = New Size(85, 20)
        Chk_GrpSelectAll.TabIndex = 76
        Chk_GrpSelectAll.Text = "Select All"
        Chk_GrpSelectAll.UseVisualStyleBackColor = True
        ' 
        ' Chk_Grpledger
        ' 
        Chk_Grpledger.CheckOnClick = True
        Chk_Grpledger.FormattingEnabled = True
        Chk_Grpledger.HorizontalScrollbar = True
        Chk_Grpledger.Location = New Point(35, 30)
        Chk_Grpledger.Margin = New Padding(4, 4, 4, 4)
        Chk_Grpledger.Name = "Chk_Grpledger"
        Chk_Grpledger.Size = New Size(243, 140)
        Chk_Grpledger.TabIndex = 75
        ' 
        ' Cbo_LoadGroup
        ' 
        Cbo_LoadGroup.FormattingEnabled = True
        Cbo_LoadGroup.Location = New Point(153, 196)
        Cbo_LoadGroup.Margin = New Padding(4, 4, 4, 4)
        Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Cbo_LoadGroup.Size = New Size(29, 24)
        Cbo_LoadGroup.TabIndex = 71
        Cbo_LoadGroup.Visible = False
        ' 
        ' Grp_Containing
        ' 
        Grp_Containing.Controls.Add(Btn_LoadLedger)
        Grp_Containing.Controls.Add(Txt_Containing)
        Grp_Containing.Controls.Add(Chk_Con_SelectAll)
        Grp_Containing.Controls.Add(Chk_Containing)
        Grp_Containing.Location = New Point(369, 180)
        Grp_Containing.Margin = New Padding(4, 4, 4, 4)
        Grp_Containing.Name = "Grp_Containing"
        Grp_Containing.Padding = New Padding(4, 4, 4, 4)
        Grp_Containing.Size = New Size(305, 225)
        Grp_Containing.TabIndex = 192
        Grp_Containing.TabStop = False
        Grp_Containing.Text = "Containing :"
        ' 
        ' Btn_LoadLedger
        ' 
        Btn_LoadLedger.Location = New Point(201, 30)
        Btn_LoadLedger.Margin = New Padding(4, 4, 4, 4)
        Btn_LoadLedger.Name = "Btn_LoadLedger"
        Btn_LoadLedger.Size = New Size(81, 28)
        Btn_LoadLedger.TabIndex = 3
        Btn_LoadLedger.Text = "Show"
        Btn_LoadLedger.UseVisualStyleBackColor = True
        ' 
        ' Txt_Containing
        ' 
        Txt_Containing.Location = New Point(27, 32)
        Txt_Containing.Margin = New Padding(4, 4, 4, 4)
        Txt_Containing.Name = "Txt_Containing"
        Txt_Containing.Size = New Size(164, 22)
        Txt_Containing.TabIndex = 2
        ' 
        ' Chk_Con_SelectAll
        ' 
        Chk_Con_SelectAll.AutoSize = True
        Chk_Con_SelectAll.Location = New Point(27, 255)
        Chk_Con_SelectAll.Margin = New Padding(4, 4, 4, 4)
        Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Chk_Con_SelectAll.Size = New Size(85, 20)
        Chk_Con_SelectAll.TabIndex = 1
        Chk_Con_SelectAll.Text = "Select All"
        Chk_Con_SelectAll.UseVisualStyleBackColor = True
        ' 
        ' Chk_Containing
        ' 
        Chk_Containing.CheckOnClick = True
        Chk_Containing.FormattingEnabled = True
        Chk_Containing.HorizontalScrollbar = True
        Chk_Containing.Location = New Point(27, 60)
        Chk_Containing.Margin = New Padding(4, 4, 4, 4)
        Chk_Containing.Name = "Chk_Containing"
        Chk_Containing.Size = New Size(255, 140)
        Chk_Containing.TabIndex = 0
        ' 
        ' Btn_Cancel
        ' 
        Btn_Cancel.Location = New Point(588, 620)
        Btn_Cancel.Margin = New Padding(3, 2, 3, 2)
        Btn_Cancel.Name = "Btn_Cancel"
        Btn_Cancel.Size = New Size(87, 32)
        Btn_Cancel.TabIndex = 194
        Btn_Cancel.Text = "Cancel"
        Btn_Cancel.UseVisualStyleBackColor = True
        ' 
        ' Btn_Ok
        ' 
        Btn_Ok.Location = New Point(495, 620)
        Btn_Ok.Margin = New Padding(3, 2, 3, 2)
        Btn_Ok.Name = "Btn_Ok"
        Btn_Ok.Size = New Size(87, 32)
        Btn_Ok.TabIndex = 195
        Btn_Ok.Text = "OK"
        Btn_Ok.UseVisualStyleBackColor = True
        ' 
        ' Btn_Help
        ' 
        Btn_Help.Location = New Point(13, 620)
        Btn_Help.Margin = New Padding(3, 2, 3, 2)
        Btn_Help.Name = "Btn_Help"
        Btn_Help.Size = New Size(87, 32)
        Btn_Help.TabIndex = 196
        Btn_Help.Text = "Help"
        Btn_Help.UseVisualStyleBackColor = True
        ' 
        ' Btn_QuickTip
        ' 
        Btn_QuickTip.Location = New Point(103, 620)
        Btn_QuickTip.Margin = New Padding(3, 2, 3, 2)
        Btn_QuickTip.Name = "Btn_QuickTip"
        Btn_QuickTip.Size = New Size(87, 32)
        Btn_QuickTip.TabIndex = 197
        Btn_QuickTip.Text = "QuickTip"
        Btn_QuickTip.UseVisualStyleBackColor = True
        ' 
        ' GroupBox8
        ' 
        GroupBox8.Controls.Add(Dgv_NoRecordLedger)
        GroupBox8.Controls.Add(DGV_DisplayExt)
        GroupBox8.Controls.Add(Chk_Ledgerwise)
        GroupBox8.Controls.Add(GroupBox2)
        GroupBox8.Controls.Add(Chk_Ext_PriGrp)
        GroupBox8.Controls.Add(Chk_IndexSheet)
        GroupBox8.Controls.Add(Chk_Append)
        GroupBox8.Controls.Add(Chk_Ext_Parent)
        GroupBox8.Controls.Add(chk_Consolidate)
        GroupBox8.Location = New Point(13, 409)
        GroupBox8.Margin = New Padding(4, 4, 4, 4)
        GroupBox8.Name = "GroupBox8"
        GroupBox8.Padding = New Padding(4, 4, 4, 4)
        GroupBox8.Size = New Size(661, 64)
        GroupBox8.TabIndex = 200
        GroupBox8.TabStop = False
        GroupBox8.Text = "Include :"
        ' 
        ' Dgv_NoRecordLedger
        ' 
        Dgv_NoRecordLedger.BackgroundColor = SystemColors.Control
        Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Dgv_NoRecordLedger.Columns.AddRange(New DataGridViewColumn() {Column9})
        Dgv_NoRecordLedger.Location = New Point(580, 33)
        Dgv_NoRecordLedger.Margin = New Padding(4, 4, 4, 4)
        Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Dgv_NoRecordLedger.RowHeadersWidth = 51
        Dgv_NoRecordLedger.Size = New Size(59, 26)
        Dgv_NoRecordLedger.TabIndex = 201
        Dgv_NoRecordLedger.Visible = False
        ' 
        ' Column9
        ' 
        Column9.HeaderText = "LedgerName"
        Column9.MinimumWidth = 6
        Column9.Name = "Column9"
        Column9.Width = 125
        ' 
        ' DGV_DisplayExt
        ' 
        DGV_DisplayExt.AllowUserToAddRows = False
        DGV_DisplayExt.AllowUserToDeleteRows = False
        DGV_DisplayExt.BackgroundColor = Color.White
        DGV_DisplayExt.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DGV_DisplayExt.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn36, DataGridViewTextBoxColumn37, DataGridViewTextBoxColumn38, DataGridViewTextBoxColumn39, DataGridViewTextBoxColumn40, DataGridViewTextBoxColumn41, DataGridViewTextBoxColumn43, DataGridViewTextBoxColumn53, DataGridViewTextBoxColumn54})
        DGV_DisplayExt.Location = New Point(509, 33)
        DGV_DisplayExt.Margin = New Padding(4, 4, 4, 4)
        DGV_DisplayExt.Name = "DGV_DisplayExt"
        DGV_DisplayExt.ReadOnly = True
        DGV_DisplayExt.RowHeadersWidth = 51
        DGV_DisplayExt.Size = New Size(65, 26)
        DGV_DisplayExt.TabIndex = 201
        DGV_DisplayExt.Visible = False
        ' 
        ' DataGridViewTextBoxColumn36
        ' 
        DataGridViewTextBoxColumn36.HeaderText = "Date"
        DataGridViewTextBoxColumn36.MinimumWidth = 6
        DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        DataGridViewTextBoxColumn36.ReadOnly = True
        DataGridViewTextBoxColumn36.Width = 125
        ' 
        ' DataGridViewTextBoxColumn37
        ' 
        DataGridViewTextBoxColumn37.HeaderText = "LedgerName"
        DataGridViewTextBoxColumn37.MinimumWidth = 6
        DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        DataGridViewTextBoxColumn37.ReadOnly = True
        DataGridViewTextBoxColumn37.Width = 350
        ' 
        ' DataGridViewTextBoxColumn38
        ' 
        DataGridViewTextBoxColumn38.HeaderText = "VchType"
        DataGridViewTextBoxColumn38.MinimumWidth = 6
        DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        DataGridViewTextBoxColumn38.ReadOnly = True
        DataGridViewTextBoxColumn38.Width = 150
        ' 
        ' DataGridViewTextBoxColumn39
        ' 
        DataGridViewTextBoxColumn39.HeaderText = "VchNumber"
        DataGridViewTextBoxColumn39.MinimumWidth = 6
        DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        DataGridViewTextBoxColumn39.ReadOnly = True
        DataGridViewTextBoxColumn39.Width = 125
        ' 
        ' DataGridViewTextBoxColumn40
        ' 
        DataGridViewTextBoxColumn40.HeaderText = "Debit"
        DataGridViewTextBoxColumn40.MinimumWidth = 6
        DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        DataGridViewTextBoxColumn40.ReadOnly = True
        DataGridViewTextBoxColumn40.Width = 125
        ' 
        ' DataGridViewTextBoxColumn41
        ' 
        DataGridViewTextBoxColumn41.HeaderText = "Credit"
        DataGridViewTextBoxColumn41.MinimumWidth = 6
        DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        DataGridViewTextBoxColumn41.ReadOnly = True
        DataGridViewTextBoxColumn41.Width = 125
        ' 
        ' DataGridViewTextBoxColumn43
        ' 
        DataGridViewTextBoxColumn43.HeaderText = "Narration"
        DataGridViewTextBoxColumn43.MinimumWidth = 6
        DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        DataGridViewTextBoxColumn43.ReadOnly = True
        DataGridViewTextBoxColumn43.Width = 125
        ' 
        ' DataGridViewTextBoxColumn53
        ' 
        DataGridViewTextBoxColumn53.HeaderText = "Parent"
        DataGridViewTextBoxColumn53.MinimumWidth = 6
        DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        DataGridViewTextBoxColumn53.ReadOnly = True
        DataGridViewTextBoxColumn53.Width = 125
        ' 
        ' DataGridViewTextBoxColumn54
        ' 
        DataGridViewTextBoxColumn54.HeaderText = "PrimaryGroup"
        DataGridViewTextBoxColumn54.MinimumWidth = 6
        DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        DataGridViewTextBoxColumn54.ReadOnly = True
        DataGridViewTextBoxColumn54.Width = 125
        ' 
        ' Chk_Ledgerwise
        ' 
        Chk_Ledgerwise.AutoSize = True
        Chk_Ledgerwise.Location = New Point(389, 15)
        Chk_Ledgerwise.Margin = New Padding(4, 4, 4, 4)
        Chk_Ledgerwise.Name = "Chk_Ledgerwise"
        Chk_Ledgerwise.Size = New Size(242, 20)
        Chk_Ledgerwise.TabIndex = 203
        Chk_Ledgerwise.Text = "Separate worksheet for each ledger"
        Chk_Ledgerwise.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Location = New Point(9, -128)
        GroupBox2.Margin = New Padding(4, 4, 4, 4)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4, 4, 4, 4)
        GroupBox2.Size = New Size(392, 118)
        GroupBox2.TabIndex = 36
        GroupBox2.TabStop = False
        GroupBox2.Text = "GroupBox2"
        ' 
        ' Chk_Ext_PriGrp
        ' 
        Chk_Ext_PriGrp.AutoSize = True
        Chk_Ext_PriGrp.Location = New Point(240, 15)
        Chk_Ext_PriGrp.Margin = New Padding(4, 4, 4, 4)
        Chk_Ext_PriGrp.Name = "Chk_Ext_PriGrp"
        Chk_Ext_PriGrp.Size = New Size(115, 20)
        Chk_Ext_PriGrp.TabIndex = 202
        Chk_Ext_PriGrp.Text = "Primary Group"
        Chk_Ext_PriGrp.UseVisualStyleBackColor = True
        ' 
        ' Chk_IndexSheet
        ' 
        Chk_IndexSheet.AutoSize = True
        Chk_IndexSheet.Checked = True
        Chk_IndexSheet.CheckState = CheckState.Checked
        Chk_IndexSheet.Location = New Point(391, 38)
        Chk_IndexSheet.Margin = New Padding(4, 4, 4, 4)
        Chk_IndexSheet.Name = "Chk_IndexSheet"
        Chk_IndexSheet.Size = New Size(99, 20)
        Chk_IndexSheet.TabIndex = 42
        Chk_IndexSheet.Text = "Index Sheet"
        Chk_IndexSheet.UseVisualStyleBackColor = True
        ' 
        ' Chk_Append
        ' 
        Chk_Append.AutoSize = True
        Chk_Append.Checked = True
        Chk_Append.CheckState = CheckState.Checked
        Chk_Append.Location = New Point(240, 38)
        Chk_Append.Margin = New Padding(4, 4, 4, 4)
        Chk_Append.Name = "Chk_Append"
        Chk_Append.Size = New Size(77, 20)
        Chk_Append.TabIndex = 43
        Chk_Append.Text = "Append"
        Chk_Append.UseVisualStyleBackColor = True
        ' 
        ' Chk_Ext_Parent
        ' 
        Chk_Ext_Parent.AutoSize = True
        Chk_Ext_Parent.Location = New Point(79, 15)
        Chk_Ext_Parent.Margin = New Padding(4, 4, 4, 4)
        Chk_Ext_Parent.Name = "Chk_Ext_Parent"
        Chk_Ext_Parent.Size = New Size(68, 20)
        Chk_Ext_Parent.TabIndex = 201
        Chk_Ext_Parent.Text = "Parent"
        Chk_Ext_Parent.UseVisualStyleBackColor = True
        ' 
        ' chk_Consolidate
        ' 
        chk_Consolidate.AutoSize = True
        chk_Consolidate.Checked = True
        chk_Consolidate.CheckState = CheckState.Checked
        chk_Consolidate.Location = New Point(79, 38)
        chk_Consolidate.Margin = New Padding(4, 4, 4, 4)
        chk_Consolidate.Name = "chk_Consolidate"
        chk_Consolidate.Size = New Size(101, 20)
        chk_Consolidate.TabIndex = 185
        chk_Consolidate.Text = "Consolidate"
        chk_Consolidate.UseVisualStyleBackColor = True
        ' 
        ' Grp_OrderBy
        ' 
        Grp_OrderBy.Controls.Add(DGV_LedVch_Summary)
        Grp_OrderBy.Controls.Add(Cbo_OrderBy)
        Grp_OrderBy.Controls.Add(GroupBox4)
        Grp_OrderBy.Controls.Add(rb_Ascending)
        Grp_OrderBy.Controls.Add(rb_Descending)
        Grp_OrderBy.Location = New Point(13, 476)
        Grp_OrderBy.Margin = New Padding(4, 4, 4, 4)
        Grp_OrderBy.Name = "Grp_OrderBy"
        Grp_OrderBy.Padding = New Padding(4, 4, 4, 4)
        Grp_OrderBy.Size = New Size(661, 44)
        Grp_OrderBy.TabIndex = 199
        Grp_OrderBy.TabStop = False
        Grp_OrderBy.Text = "Order By :"
        ' 
        ' DGV_LedVch_Summary
        ' 
        DGV_LedVch_Summary.AllowUserToAddRows = False
        DGV_LedVch_Summary.AllowUserToDeleteRows = False
        DGV_LedVch_Summary.BackgroundColor = Color.White
        DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DGV_LedVch_Summary.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn34, DataGridViewTextBoxColumn44, DataGridViewTextBoxColumn35, DataGridViewTextBoxColumn45, DataGridViewTextBoxColumn46, DataGridViewTextBoxColumn47, DataGridViewTextBoxColumn48, Column1, Column2, Column3, Column4})
        DGV_LedVch_Summary.Location = New Point(588, 15)
        DGV_LedVch_Summary.Margin = New Padding(4, 4, 4, 4)
        DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        DGV_LedVch_Summary.ReadOnly = True
        DGV_LedVch_Summary.RowHeadersWidth = 51
        DGV_LedVch_Summary.Size = New Size(53, 22)
        DGV_LedVch_Summary.TabIndex = 202
        DGV_LedVch_Summary.Visible = False
        ' 
        ' DataGridViewTextBoxColumn34
        ' 
        DataGridViewTextBoxColumn34.HeaderText = "Date"
        DataGridViewTextBoxColumn34.MinimumWidth = 6
        DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        DataGridViewTextBoxColumn34.ReadOnly = True
        DataGridViewTextBoxColumn34.Width = 350
        ' 
        ' DataGridViewTextBoxColumn44
        ' 
        DataGridViewTextBoxColumn44.HeaderText = "LedgerName"
        DataGridViewTextBoxColumn44.MinimumWidth = 6
        DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        DataGridViewTextBoxColumn44.ReadOnly = True
        DataGridViewTextBoxColumn44.Width = 350
        ' 
        ' DataGridViewTextBoxColumn35
        ' 
        DataGridViewTextBoxColumn35.HeaderText = "CorrLedgerName"
        DataGridViewTextBoxColumn35.MinimumWidth = 6
        DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        DataGridViewTextBoxColumn35.ReadOnly = True
        DataGridViewTextBoxColumn35.Width = 125
        ' 
        ' DataGridViewTextBoxColumn45
        ' 
        DataGridViewTextBoxColumn45.HeaderText = "VchType"
        DataGridViewTextBoxColumn45.MinimumWidth = 6
        DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        DataGridViewTextBoxColumn45.ReadOnly = True
        DataGridViewTextBoxColumn45.Width = 125
        ' 
        ' DataGridViewTextBoxColumn46
        ' 
        DataGridViewTextBoxColumn46.HeaderText = "VchNumber"
        DataGridViewTextBoxColumn46.MinimumWidth = 6
        DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        DataGridViewTextBoxColumn46.ReadOnly = True
        DataGridViewTextBoxColumn46.Width = 125
        ' 
        ' DataGridViewTextBoxColumn47
        ' 
        DataGridViewTextBoxColumn47.HeaderText = "Debit"
        DataGridViewTextBoxColumn47.MinimumWidth = 6
        DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        DataGridViewTextBoxColumn47.ReadOnly = True
        DataGridViewTextBoxColumn47.Width = 125
        ' 
        ' DataGridViewTextBoxColumn48
        ' 
        DataGridViewTextBoxColumn48.HeaderText = "Credit"
        DataGridViewTextBoxColumn48.MinimumWidth = 6
        DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        DataGridViewTextBoxColumn48.ReadOnly = True
        DataGridViewTextBoxColumn48.Width = 125
        ' 
        ' Column1
        ' 
        Column1.HeaderText = "Led_Parent"
        Column1.MinimumWidth = 6
        Column1.Name = "Column1"
        Column1.ReadOnly = True
        Column1.Width = 125
        ' 
        ' Column2
        ' 
        Column2.HeaderText = "Led_PrimaryGroup"
        Column2.MinimumWidth = 6
        Column2.Name = "Column2"
        Column2.ReadOnly = True
        Column2.Width = 125
        ' 
        ' Column3
        ' 
        Column3.HeaderText = "CorLed_Parent"
        Column3.MinimumWidth = 6
        Column3.Name = "Column3"
        Column3.ReadOnly = True
        Column3.Width = 125
        ' 
        ' Column4
        ' 
        Column4.HeaderText = "CorLed_PrimaryGroup"
        Column4.MinimumWidth = 6
        Column4.Name = "Column4"
        Column4.ReadOnly = True
        Column4.Width = 125
        ' 
        ' Cbo_OrderBy
        ' 
        Cbo_OrderBy.DropDownStyle = ComboBoxStyle.DropDownList
        Cbo_OrderBy.FormattingEnabled = True
        Cbo_OrderBy.Items.AddRange(New Object() {"LedgerName", "SumOfDebit", "SumOfCredit"})
        Cbo_OrderBy.Location = New Point(391, 15)
        Cbo_OrderBy.Margin = New Padding(4, 4, 4, 4)
        Cbo_OrderBy.Name = "Cbo_OrderBy"
        Cbo_OrderBy.Size = New Size(171, 24)
        Cbo_OrderBy.TabIndex = 40
        ' 
        ' GroupBox4
        ' 
        GroupBox4.Location = New Point(9, -128)
        GroupBox4.Margin = New Padding(4, 4, 4, 4)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Padding = New Padding(4, 4, 4, 4)
        GroupBox4.Size = New Size(392, 118)
        GroupBox4.TabIndex = 36
        GroupBox4.TabStop = False
        GroupBox4.Text = "GroupBox4"
        ' 
        ' rb_Ascending
        ' 
        rb_Ascending.AutoSize = True
        rb_Ascending.Checked = True
        rb_Ascending.Location = New Point(79, 15)
        rb_Ascending.Margin = New Padding(4, 4, 4, 4)
        rb_Ascending.Name = "rb_Ascending"
        rb_Ascending.Size = New Size(92, 20)
        rb_Ascending.TabIndex = 24
        rb_Ascending.TabStop = True
        rb_Ascending.Text = "Ascending"
        rb_Ascending.UseVisualStyleBackColor = True
        ' 
        ' rb_Descending
        ' 
        rb_Descending.AutoSize = True
        rb_Descending.Location = New Point(240, 15)
        rb_Descending.Margin = New Padding(4, 4, 4, 4)
        rb_Descending.Name = "rb_Descending"
        rb_Descending.Size = New Size(101, 20)
        rb_Descending.TabIndex = 23
        rb_Descending.Text = "Descending"
        rb_Descending.UseVisualStyleBackColor = True
        ' 
        ' GroupBox5
        ' 
        GroupBox5.Controls.Add(RTxt_XML1)
        GroupBox5.Controls.Add(RTxt_XML)
        GroupBox5.Controls.Add(Btn_Selectpath)
        GroupBox5.Controls.Add(Label6)
        GroupBox5.Controls.Add(Txt_FolderPath)
        GroupBox5.Controls.Add(Txt_WorkBookName)
        GroupBox5.Controls.Add(Rb_ActiveWorkbook)
        GroupBox5.Controls.Add(Rb_NewWorkbook)
        GroupBox5.Location = New Point(13, 526)
        GroupBox5.Margin = New Padding(4, 4, 4, 4)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Padding = New Padding(4, 4, 4, 4)
        GroupBox5.Size = New Size(661, 92)
        GroupBox5.TabIndex = 198
        GroupBox5.TabStop = False
        GroupBox5.Text = "Display Result :"
        ' 
        ' RTxt_XML1
        ' 
        RTxt_XML1.Location = New Point(463, 11)
        RTxt_XML1.Margin = New Padding(4, 4, 4, 4)
        RTxt_XML1.Name = "RTxt_XML1"
        RTxt_XML1.Size = New Size(65, 27)
        RTxt_XML1.TabIndex = 190
        RTxt_XML1.Text = ""
        RTxt_XML1.Visible = False
        ' 
        ' RTxt_XML
        ' 
        RTxt_XML.Location = New Point(532, 12)
        RTxt_XML.Margin = New Padding(4, 4, 4, 4)
        RTxt_XML.Name = "RTxt_XML"
        RTxt_XML.Size = New Size(56, 26)
        RTxt_XML.TabIndex = 189
        RTxt_XML.Text = ""
        RTxt_XML.Visible = False
        ' 
        ' Btn_Selectpath
        ' 
        Btn_Selectpath.Location = New Point(532, 41)
        Btn_Selectpath.Margin = New Padding(4, 4, 4, 4)
        Btn_Selectpath.Name = "Btn_Selectpath"
        Btn_Selectpath.Size = New Size(100, 27)
        Btn_Selectpath.TabIndex = 81
        Btn_Selectpath.Text = "Select path"
        Btn_Selectpath.UseVisualStyleBackColor = True
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(85, 68)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(116, 16)
        Label6.TabIndex = 80
        Label6.Text = "Workbook Name :"
        ' 
        ' Txt_FolderPath
        ' 
        Txt_FolderPath.Location = New Point(79, 41)
        Txt_FolderPath.Margin = New Padding(4, 4, 4, 4)
        Txt_FolderPath.Name = "Txt_FolderPath"
        Txt_FolderPath.Size = New Size(447, 22)
        Txt_FolderPath.TabIndex = 79
        ' 
        ' Txt_WorkBookName
        ' 
        Txt_WorkBookName.Location = New Point(216, 68)
        Txt_WorkBookName.Margin = New Padding(4, 4, 4, 4)
        Txt_WorkBookName.Name = "Txt_WorkBookName"
        Txt_WorkBookName.Size = New Size(309, 22)
        Txt_WorkBookName.TabIndex = 12
        ' 
        ' Rb_ActiveWorkbook
        ' 
        Rb_ActiveWorkbook.AutoSize = True
        Rb_ActiveWorkbook.Checked = True
        Rb_ActiveWorkbook.Location = New Point(80, 17)
        Rb_ActiveWorkbook.Margin = New Padding(4, 4, 4, 4)
        Rb_ActiveWorkbook.Name = "Rb_ActiveWorkbook"
        Rb_ActiveWorkbook.Size = New Size(131, 20)
        Rb_ActiveWorkbook.TabIndex = 12
        Rb_ActiveWorkbook.TabStop = True
        Rb_ActiveWorkbook.Text = "Active Workbook"
        Rb_ActiveWorkbook.UseVisualStyleBackColor = True
        ' 
        ' Rb_NewWorkbook
        ' 
        Rb_NewWorkbook.AutoSize = True
        Rb_NewWorkbook.Location = New Point(240, 17)
        Rb_NewWorkbook.Margin = New Padding(4, 4, 4, 4)
        Rb_NewWorkbook.Name = "Rb_NewWorkbook"
        Rb_NewWorkbook.Size = New Size(121, 20)
        Rb_NewWorkbook.TabIndex = 13
        Rb_NewWorkbook.Text = "New Workbook"
        Rb_NewWorkbook.UseVisualStyleBackColor = True
        ' 
        ' ErrorProvider1
        ' 
        ErrorProvider1.ContainerControl = Me
        ' 
        ' GroupBox6
        ' 
        GroupBox6.Controls.Add(Input_EndDate)
        GroupBox6.Controls.Add(Input_StrDate)
        GroupBox6.Controls.Add(Rb_LedgerVoucher)
        GroupBox6.Controls.Add(Rb_DayBookVouchers)
        GroupBox6.Location = New Point(13, 1)
        GroupBox6.Margin = New Padding(3, 2, 3, 2)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Padding = New Padding(3, 2, 3, 2)
        GroupBox6.Size = New Size(661, 31)
        GroupBox6.TabIndex = 201
        GroupBox6.TabStop = False
        GroupBox6.Text = "Select Option :"
        ' 
        ' Input_EndDate
        ' 
        Input_EndDate.Format = DateTimePickerFormat.[Short]
        Input_EndDate.Location = New Point(615, 9)
        Input_EndDate.Margin = New Padding(4, 4, 4, 4)
        Input_EndDate.Name = "Input_EndDate"
        Input_EndDate.Size = New Size(43, 22)
        Input_EndDate.TabIndex = 203
        Input_EndDate.Visible = False
        ' 
        ' Input_StrDate
        ' 
        Input_StrDate.Format = DateTimePickerFormat.[Short]
        Input_StrDate.Location = New Point(568, 9)
        Input_StrDate.Margin = New Padding(4, 4, 4, 4)
        Input_StrDate.Name = "Input_StrDate"
        Input_StrDate.Size = New Size(40, 22)
        Input_StrDate.TabIndex = 202
        Input_StrDate.Visible = False
        ' 
        ' Rb_LedgerVoucher
        ' 
        Rb_LedgerVoucher.AutoSize = True
        Rb_LedgerVoucher.Location = New Point(380, 9)
        Rb_LedgerVoucher.Margin = New Padding(4, 4, 4, 4)
        Rb_LedgerVoucher.Name = "Rb_LedgerVoucher"
        Rb_LedgerVoucher.Size = New Size(131, 20)
        Rb_LedgerVoucher.TabIndex = 2
        Rb_LedgerVoucher.Text = "Ledger Vouchers"
        Rb_LedgerVoucher.UseVisualStyleBackColor = True
        ' 
        ' Rb_DayBookVouchers
        ' 
        Rb_DayBookVouchers.AutoSize = True
        Rb_DayBookVouchers.Checked = True
        Rb_DayBookVouchers.Location = New Point(161, 9)
        Rb_DayBookVouchers.Margin = New Padding(4, 4, 4, 4)
        Rb_DayBookVouchers.Name = "Rb_DayBookVouchers"
        Rb_DayBookVouchers.Size = New Size(145, 20)
        Rb_DayBookVouchers.TabIndex = 1
        Rb_DayBookVouchers.TabStop = True
        Rb_DayBookVouchers.Text = "DayBook Vouchers"
        Rb_DayBookVouchers.UseVisualStyleBackColor = True
        ' 
        ' Frm_ConsolidateLedgers
        ' 
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        AutoScroll = True
        ClientSize = New Size(684, 655)
        Controls.Add(GroupBox6)
        Controls.Add(GroupBox8)
        Controls.Add(Grp_OrderBy)
        Controls.Add(GroupBox5)
        Controls.Add(Btn_QuickTip)
        Controls.Add(Btn_Help)
        Controls.Add(Btn_Ok)
        Controls.Add(Btn_Cancel)
        Controls.Add(GroupBox7)
        Controls.Add(GroupBox1)
        Controls.Add(GroupBox3)
        Controls.Add(Grp_Grouped)
        Controls.Add(Grp_Containing)
        Controls.Add(Grp_Equal)
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Margin = New Padding(3, 2, 3, 2)
        MaximizeBox = False
        Name = "Frm_ConsolidateLedgers"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Consolidate Ledgers"
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox7.ResumeLayout(False)
        GroupBox7.PerformLayout()
        GroupBox9.ResumeLayout(False)
        GroupBox9.PerformLayout()
        Grp_SelectBy.ResumeLayout(False)
        Grp_SelectBy.PerformLayout()
        Grp_Equal.ResumeLayout(False)
        Grp_Equal.PerformLayout()
        Grp_Grouped.ResumeLayout(False)
        Grp_Grouped.PerformLayout()
        Grp_Containing.ResumeLayout(False)
        Grp_Containing.PerformLayout()
        GroupBox8.ResumeLayout(False)
        GroupBox8.PerformLayout()
        CType(Dgv_NoRecordLedger, ComponentModel.ISupportInitialize).EndInit()
        CType(DGV_DisplayExt, ComponentModel.ISupportInitialize).EndInit()
        Grp_OrderBy.ResumeLayout(False)
        Grp_OrderBy.PerformLayout()
        CType(DGV_LedVch_Summary, ComponentModel.ISupportInitialize).EndInit()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        CType(ErrorProvider1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
