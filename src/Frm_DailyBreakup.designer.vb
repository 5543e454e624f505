Partial Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_DailyBreakup))
        Me.Grp_SelectDailyBreakups = New System.Windows.Forms.GroupBox()
        Me.Rb_StockItem = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Grp_Ledgers = New System.Windows.Forms.GroupBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomPeriod = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Grp_SelectBy = New System.Windows.Forms.GroupBox()
        Me.Cb_PrimaryGroupList = New System.Windows.Forms.ComboBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Rb_Parent = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Grp_StockItem = New System.Windows.Forms.GroupBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.Rb_Inv_StockItem_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Contains_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Parent_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Group_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Category_New = New System.Windows.Forms.RadioButton()
        Me.Chk_NegativeClsBalance = New System.Windows.Forms.CheckBox()
        Me.Chk_SI_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.Dgv_StockSummary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Inv_ActiveFinYr_New = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomYr_New = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Inv_New = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Inv_New = New System.Windows.Forms.DateTimePicker()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Rb_Inv_CustomYr_New = New System.Windows.Forms.RadioButton()
        Me.Grp_inv_Category_New = New System.Windows.Forms.GroupBox()
        Me.DGV_StockItem_Extract = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Inv_CategorySelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Category_New = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_Inv_Category_New = New System.Windows.Forms.ComboBox()
        Me.Grp_Inv_Group_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_GroupSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Groups_New = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_Inv_Group_New = New System.Windows.Forms.ComboBox()
        Me.Grp_Inv_Parent_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_ParentSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Parent_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_StockItem_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_StockItemSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_inv_StockItem_New = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_Inv_StockItem_New = New System.Windows.Forms.ComboBox()
        Me.Grp_Inv_Contains_New = New System.Windows.Forms.GroupBox()
        Me.Btn_Inv_Show_New = New System.Windows.Forms.Button()
        Me.Txt_Inv_Contains_New = New System.Windows.Forms.TextBox()
        Me.Chk_Inv_ContainsSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Contains_New = New System.Windows.Forms.CheckedListBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Grp_SelectDailyBreakups.SuspendLayout()
        Me.Grp_Ledgers.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Grp_CustomPeriod.SuspendLayout()
        Me.Grp_SelectBy.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Containing.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        Me.Grp_StockItem.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_CustomYr_New.SuspendLayout()
        Me.Grp_inv_Category_New.SuspendLayout()
        CType(Me.DGV_StockItem_Extract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Inv_Group_New.SuspendLayout()
        Me.Grp_Inv_Parent_New.SuspendLayout()
        Me.Grp_Inv_StockItem_New.SuspendLayout()
        Me.Grp_Inv_Contains_New.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grp_SelectDailyBreakups
        '
        Me.Grp_SelectDailyBreakups.Controls.Add(Me.Rb_StockItem)
        Me.Grp_SelectDailyBreakups.Controls.Add(Me.Rb_Ledgers)
        Me.Grp_SelectDailyBreakups.Location = New System.Drawing.Point(7, 9)
        Me.Grp_SelectDailyBreakups.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectDailyBreakups.Name = "Grp_SelectDailyBreakups"
        Me.Grp_SelectDailyBreakups.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectDailyBreakups.Size = New System.Drawing.Size(540, 57)
        Me.Grp_SelectDailyBreakups.TabIndex = 0
        Me.Grp_SelectDailyBreakups.TabStop = False
        Me.Grp_SelectDailyBreakups.Text = "Select Options :"
        '
        'Rb_StockItem
        '
        Me.Rb_StockItem.AutoSize = True
        Me.Rb_StockItem.Location = New System.Drawing.Point(316, 25)
        Me.Rb_StockItem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_StockItem.Name = "Rb_StockItem"
        Me.Rb_StockItem.Size = New System.Drawing.Size(97, 20)
        Me.Rb_StockItem.TabIndex = 1
        Me.Rb_StockItem.Text = "Stock Items"
        Me.Rb_StockItem.UseVisualStyleBackColor = True
        '
        'Rb_Ledgers
        '
        Me.Rb_Ledgers.AutoSize = True
        Me.Rb_Ledgers.Checked = True
        Me.Rb_Ledgers.Location = New System.Drawing.Point(103, 25)
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledgers.Name = "Rb_Ledgers"
        Me.Rb_Ledgers.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledgers.TabIndex = 0
        Me.Rb_Ledgers.TabStop = True
        Me.Rb_Ledgers.Text = "Ledgers"
        Me.Rb_Ledgers.UseVisualStyleBackColor = True
        '
        'Grp_Ledgers
        '
        Me.Grp_Ledgers.Controls.Add(Me.Chk_IndexSheet)
        Me.Grp_Ledgers.Controls.Add(Me.GroupBox3)
        Me.Grp_Ledgers.Controls.Add(Me.Grp_SelectBy)
        Me.Grp_Ledgers.Controls.Add(Me.Grp_Grouped)
        Me.Grp_Ledgers.Controls.Add(Me.Grp_Containing)
        Me.Grp_Ledgers.Controls.Add(Me.Grp_Equal)
        Me.Grp_Ledgers.Location = New System.Drawing.Point(7, 71)
        Me.Grp_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Ledgers.Name = "Grp_Ledgers"
        Me.Grp_Ledgers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Ledgers.Size = New System.Drawing.Size(540, 548)
        Me.Grp_Ledgers.TabIndex = 1
        Me.Grp_Ledgers.TabStop = False
        Me.Grp_Ledgers.Text = "Ledgers :"
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(33, 519)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 126
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox3.Controls.Add(Me.Grp_CustomPeriod)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom)
        Me.GroupBox3.Location = New System.Drawing.Point(33, 23)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(473, 126)
        Me.GroupBox3.TabIndex = 125
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period :"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(69, 17)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'Grp_CustomPeriod
        '
        Me.Grp_CustomPeriod.Controls.Add(Me.Label2)
        Me.Grp_CustomPeriod.Controls.Add(Me.Dtp_EndDate)
        Me.Grp_CustomPeriod.Controls.Add(Me.Dtp_StartDate)
        Me.Grp_CustomPeriod.Controls.Add(Me.Label6)
        Me.Grp_CustomPeriod.Location = New System.Drawing.Point(123, 41)
        Me.Grp_CustomPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomPeriod.Name = "Grp_CustomPeriod"
        Me.Grp_CustomPeriod.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomPeriod.Size = New System.Drawing.Size(339, 80)
        Me.Grp_CustomPeriod.TabIndex = 39
        Me.Grp_CustomPeriod.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 48)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(160, 48)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(284, 17)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Cb_PrimaryGroupList)
        Me.Grp_SelectBy.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Parent)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(33, 155)
        Me.Grp_SelectBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Size = New System.Drawing.Size(473, 98)
        Me.Grp_SelectBy.TabIndex = 123
        Me.Grp_SelectBy.TabStop = False
        Me.Grp_SelectBy.Text = "Select By :"
        '
        'Cb_PrimaryGroupList
        '
        Me.Cb_PrimaryGroupList.Enabled = False
        Me.Cb_PrimaryGroupList.FormattingEnabled = True
        Me.Cb_PrimaryGroupList.Location = New System.Drawing.Point(212, 27)
        Me.Cb_PrimaryGroupList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Me.Cb_PrimaryGroupList.Size = New System.Drawing.Size(248, 24)
        Me.Cb_PrimaryGroupList.TabIndex = 1
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(84, 27)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PrimaryGroup.TabIndex = 0
        Me.Chk_PrimaryGroup.Text = "Primary Group"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(373, 65)
        Me.Rb_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Containing.TabIndex = 77
        Me.Rb_Containing.TabStop = True
        Me.Rb_Containing.Text = "Contains"
        Me.Rb_Containing.UseVisualStyleBackColor = True
        '
        'Rb_Parent
        '
        Me.Rb_Parent.AutoSize = True
        Me.Rb_Parent.Location = New System.Drawing.Point(84, 65)
        Me.Rb_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Parent.Name = "Rb_Parent"
        Me.Rb_Parent.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Parent.TabIndex = 76
        Me.Rb_Parent.Text = "Parent"
        Me.Rb_Parent.UseVisualStyleBackColor = True
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(227, 65)
        Me.Rb_Ledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Location = New System.Drawing.Point(33, 261)
        Me.Grp_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Size = New System.Drawing.Size(473, 255)
        Me.Grp_Grouped.TabIndex = 122
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(8, 183)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(68, 31)
        Me.DGV_ExtractMonthly.TabIndex = 235
        Me.DGV_ExtractMonthly.Visible = False
        '
        'DataGridViewTextBoxColumn98
        '
        Me.DataGridViewTextBoxColumn98.HeaderText = "Daily"
        Me.DataGridViewTextBoxColumn98.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98"
        Me.DataGridViewTextBoxColumn98.ReadOnly = True
        Me.DataGridViewTextBoxColumn98.Width = 125
        '
        'DataGridViewTextBoxColumn99
        '
        Me.DataGridViewTextBoxColumn99.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn99.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        Me.DataGridViewTextBoxColumn99.ReadOnly = True
        Me.DataGridViewTextBoxColumn99.Width = 350
        '
        'DataGridViewTextBoxColumn100
        '
        Me.DataGridViewTextBoxColumn100.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn100.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100"
        Me.DataGridViewTextBoxColumn100.ReadOnly = True
        Me.DataGridViewTextBoxColumn100.Width = 150
        '
        'DataGridViewTextBoxColumn102
        '
        Me.DataGridViewTextBoxColumn102.HeaderText = "CB_Debit"
        Me.DataGridViewTextBoxColumn102.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102"
        Me.DataGridViewTextBoxColumn102.ReadOnly = True
        Me.DataGridViewTextBoxColumn102.Width = 125
        '
        'DataGridViewTextBoxColumn103
        '
        Me.DataGridViewTextBoxColumn103.HeaderText = "CB_Credit"
        Me.DataGridViewTextBoxColumn103.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        Me.DataGridViewTextBoxColumn103.ReadOnly = True
        Me.DataGridViewTextBoxColumn103.Width = 125
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(84, 223)
        Me.Chk_GrpSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_GrpSelectAll.TabIndex = 76
        Me.Chk_GrpSelectAll.Text = "Select All"
        Me.Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(84, 25)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(315, 174)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Location = New System.Drawing.Point(33, 260)
        Me.Grp_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Size = New System.Drawing.Size(473, 255)
        Me.Grp_Containing.TabIndex = 124
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(319, 20)
        Me.Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(84, 22)
        Me.Txt_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(225, 22)
        Me.Txt_Containing.TabIndex = 2
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(84, 226)
        Me.Chk_Con_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Con_SelectAll.TabIndex = 1
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.Location = New System.Drawing.Point(84, 50)
        Me.Chk_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(315, 157)
        Me.Chk_Containing.TabIndex = 0
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(33, 261)
        Me.Grp_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Size = New System.Drawing.Size(473, 254)
        Me.Grp_Equal.TabIndex = 121
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(84, 228)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(84, 52)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(315, 157)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(84, 17)
        Me.Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(315, 24)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'Grp_StockItem
        '
        Me.Grp_StockItem.Controls.Add(Me.GroupBox20)
        Me.Grp_StockItem.Controls.Add(Me.Chk_NegativeClsBalance)
        Me.Grp_StockItem.Controls.Add(Me.Chk_SI_IndexSheet)
        Me.Grp_StockItem.Controls.Add(Me.GroupBox19)
        Me.Grp_StockItem.Controls.Add(Me.Grp_inv_Category_New)
        Me.Grp_StockItem.Controls.Add(Me.Grp_Inv_Group_New)
        Me.Grp_StockItem.Controls.Add(Me.Grp_Inv_Parent_New)
        Me.Grp_StockItem.Controls.Add(Me.Grp_Inv_StockItem_New)
        Me.Grp_StockItem.Controls.Add(Me.Grp_Inv_Contains_New)
        Me.Grp_StockItem.Location = New System.Drawing.Point(7, 71)
        Me.Grp_StockItem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_StockItem.Name = "Grp_StockItem"
        Me.Grp_StockItem.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_StockItem.Size = New System.Drawing.Size(540, 548)
        Me.Grp_StockItem.TabIndex = 2
        Me.Grp_StockItem.TabStop = False
        Me.Grp_StockItem.Text = "Stock Item :"
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_StockItem_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Contains_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Parent_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Group_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Category_New)
        Me.GroupBox20.Location = New System.Drawing.Point(4, 167)
        Me.GroupBox20.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox20.Size = New System.Drawing.Size(532, 87)
        Me.GroupBox20.TabIndex = 228
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Select Stock Item (s) :"
        '
        'Rb_Inv_StockItem_New
        '
        Me.Rb_Inv_StockItem_New.AutoSize = True
        Me.Rb_Inv_StockItem_New.Location = New System.Drawing.Point(41, 59)
        Me.Rb_Inv_StockItem_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_StockItem_New.Name = "Rb_Inv_StockItem_New"
        Me.Rb_Inv_StockItem_New.Size = New System.Drawing.Size(97, 20)
        Me.Rb_Inv_StockItem_New.TabIndex = 4
        Me.Rb_Inv_StockItem_New.TabStop = True
        Me.Rb_Inv_StockItem_New.Text = "Stock Items"
        Me.Rb_Inv_StockItem_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Contains_New
        '
        Me.Rb_Inv_Contains_New.AutoSize = True
        Me.Rb_Inv_Contains_New.Location = New System.Drawing.Point(217, 59)
        Me.Rb_Inv_Contains_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_Contains_New.Name = "Rb_Inv_Contains_New"
        Me.Rb_Inv_Contains_New.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Inv_Contains_New.TabIndex = 3
        Me.Rb_Inv_Contains_New.TabStop = True
        Me.Rb_Inv_Contains_New.Text = "Contains"
        Me.Rb_Inv_Contains_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Parent_New
        '
        Me.Rb_Inv_Parent_New.AutoSize = True
        Me.Rb_Inv_Parent_New.Location = New System.Drawing.Point(377, 26)
        Me.Rb_Inv_Parent_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_Parent_New.Name = "Rb_Inv_Parent_New"
        Me.Rb_Inv_Parent_New.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Inv_Parent_New.TabIndex = 2
        Me.Rb_Inv_Parent_New.TabStop = True
        Me.Rb_Inv_Parent_New.Text = "Parent"
        Me.Rb_Inv_Parent_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Group_New
        '
        Me.Rb_Inv_Group_New.AutoSize = True
        Me.Rb_Inv_Group_New.Location = New System.Drawing.Point(217, 26)
        Me.Rb_Inv_Group_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_Group_New.Name = "Rb_Inv_Group_New"
        Me.Rb_Inv_Group_New.Size = New System.Drawing.Size(65, 20)
        Me.Rb_Inv_Group_New.TabIndex = 1
        Me.Rb_Inv_Group_New.TabStop = True
        Me.Rb_Inv_Group_New.Text = "Group"
        Me.Rb_Inv_Group_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Category_New
        '
        Me.Rb_Inv_Category_New.AutoSize = True
        Me.Rb_Inv_Category_New.Location = New System.Drawing.Point(41, 26)
        Me.Rb_Inv_Category_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_Category_New.Name = "Rb_Inv_Category_New"
        Me.Rb_Inv_Category_New.Size = New System.Drawing.Size(83, 20)
        Me.Rb_Inv_Category_New.TabIndex = 0
        Me.Rb_Inv_Category_New.TabStop = True
        Me.Rb_Inv_Category_New.Text = "Category"
        Me.Rb_Inv_Category_New.UseVisualStyleBackColor = True
        '
        'Chk_NegativeClsBalance
        '
        Me.Chk_NegativeClsBalance.AutoSize = True
        Me.Chk_NegativeClsBalance.Location = New System.Drawing.Point(5, 517)
        Me.Chk_NegativeClsBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NegativeClsBalance.Name = "Chk_NegativeClsBalance"
        Me.Chk_NegativeClsBalance.Size = New System.Drawing.Size(185, 20)
        Me.Chk_NegativeClsBalance.TabIndex = 235
        Me.Chk_NegativeClsBalance.Text = "Negative Closing Balance"
        Me.Chk_NegativeClsBalance.UseVisualStyleBackColor = True
        '
        'Chk_SI_IndexSheet
        '
        Me.Chk_SI_IndexSheet.AutoSize = True
        Me.Chk_SI_IndexSheet.Location = New System.Drawing.Point(215, 517)
        Me.Chk_SI_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SI_IndexSheet.Name = "Chk_SI_IndexSheet"
        Me.Chk_SI_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_SI_IndexSheet.TabIndex = 234
        Me.Chk_SI_IndexSheet.Text = "Index Sheet"
        Me.Chk_SI_IndexSheet.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Dgv_StockSummary)
        Me.GroupBox19.Controls.Add(Me.Rb_Inv_ActiveFinYr_New)
        Me.GroupBox19.Controls.Add(Me.Grp_CustomYr_New)
        Me.GroupBox19.Controls.Add(Me.Rb_Inv_CustomYr_New)
        Me.GroupBox19.Location = New System.Drawing.Point(5, 27)
        Me.GroupBox19.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox19.Size = New System.Drawing.Size(531, 133)
        Me.GroupBox19.TabIndex = 227
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Period"
        '
        'Dgv_StockSummary
        '
        Me.Dgv_StockSummary.AllowUserToAddRows = False
        Me.Dgv_StockSummary.AllowUserToDeleteRows = False
        Me.Dgv_StockSummary.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_StockSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_StockSummary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.Column23})
        Me.Dgv_StockSummary.Location = New System.Drawing.Point(69, 89)
        Me.Dgv_StockSummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_StockSummary.Name = "Dgv_StockSummary"
        Me.Dgv_StockSummary.ReadOnly = True
        Me.Dgv_StockSummary.RowHeadersWidth = 51
        Me.Dgv_StockSummary.Size = New System.Drawing.Size(89, 36)
        Me.Dgv_StockSummary.TabIndex = 217
        Me.Dgv_StockSummary.Visible = False
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "AccName"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Qty"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 350
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 150
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 125
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'Column23
        '
        Me.Column23.HeaderText = "StockItemGroup"
        Me.Column23.MinimumWidth = 6
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        Me.Column23.Width = 125
        '
        'Rb_Inv_ActiveFinYr_New
        '
        Me.Rb_Inv_ActiveFinYr_New.AutoSize = True
        Me.Rb_Inv_ActiveFinYr_New.Checked = True
        Me.Rb_Inv_ActiveFinYr_New.Location = New System.Drawing.Point(40, 23)
        Me.Rb_Inv_ActiveFinYr_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_ActiveFinYr_New.Name = "Rb_Inv_ActiveFinYr_New"
        Me.Rb_Inv_ActiveFinYr_New.Size = New System.Drawing.Size(121, 20)
        Me.Rb_Inv_ActiveFinYr_New.TabIndex = 37
        Me.Rb_Inv_ActiveFinYr_New.TabStop = True
        Me.Rb_Inv_ActiveFinYr_New.Text = "Active Fin. Year"
        Me.Rb_Inv_ActiveFinYr_New.UseVisualStyleBackColor = True
        '
        'Grp_CustomYr_New
        '
        Me.Grp_CustomYr_New.Controls.Add(Me.Label12)
        Me.Grp_CustomYr_New.Controls.Add(Me.Dtp_EndDate_Inv_New)
        Me.Grp_CustomYr_New.Controls.Add(Me.Dtp_StartDate_Inv_New)
        Me.Grp_CustomYr_New.Controls.Add(Me.Label15)
        Me.Grp_CustomYr_New.Location = New System.Drawing.Point(167, 47)
        Me.Grp_CustomYr_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomYr_New.Name = "Grp_CustomYr_New"
        Me.Grp_CustomYr_New.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomYr_New.Size = New System.Drawing.Size(339, 80)
        Me.Grp_CustomYr_New.TabIndex = 39
        Me.Grp_CustomYr_New.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(45, 48)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(93, 16)
        Me.Label12.TabIndex = 31
        Me.Label12.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Inv_New
        '
        Me.Dtp_EndDate_Inv_New.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Inv_New.Location = New System.Drawing.Point(160, 48)
        Me.Dtp_EndDate_Inv_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate_Inv_New.Name = "Dtp_EndDate_Inv_New"
        Me.Dtp_EndDate_Inv_New.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate_Inv_New.TabIndex = 30
        '
        'Dtp_StartDate_Inv_New
        '
        Me.Dtp_StartDate_Inv_New.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Inv_New.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate_Inv_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate_Inv_New.Name = "Dtp_StartDate_Inv_New"
        Me.Dtp_StartDate_Inv_New.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate_Inv_New.TabIndex = 29
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 16)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(129, 16)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Fin. Year Beginning :"
        '
        'Rb_Inv_CustomYr_New
        '
        Me.Rb_Inv_CustomYr_New.AutoSize = True
        Me.Rb_Inv_CustomYr_New.Location = New System.Drawing.Point(267, 23)
        Me.Rb_Inv_CustomYr_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Inv_CustomYr_New.Name = "Rb_Inv_CustomYr_New"
        Me.Rb_Inv_CustomYr_New.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Inv_CustomYr_New.TabIndex = 38
        Me.Rb_Inv_CustomYr_New.Text = "Custom Period"
        Me.Rb_Inv_CustomYr_New.UseVisualStyleBackColor = True
        '
        'Grp_inv_Category_New
        '
        Me.Grp_inv_Category_New.Controls.Add(Me.DGV_StockItem_Extract)
        Me.Grp_inv_Category_New.Controls.Add(Me.Chk_Inv_CategorySelectAll_New)
        Me.Grp_inv_Category_New.Controls.Add(Me.Chlb_Inv_Category_New)
        Me.Grp_inv_Category_New.Controls.Add(Me.Cbo_Inv_Category_New)
        Me.Grp_inv_Category_New.Location = New System.Drawing.Point(5, 262)
        Me.Grp_inv_Category_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_inv_Category_New.Name = "Grp_inv_Category_New"
        Me.Grp_inv_Category_New.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_inv_Category_New.Size = New System.Drawing.Size(531, 247)
        Me.Grp_inv_Category_New.TabIndex = 232
        Me.Grp_inv_Category_New.TabStop = False
        Me.Grp_inv_Category_New.Text = "Category :"
        '
        'DGV_StockItem_Extract
        '
        Me.DGV_StockItem_Extract.AllowUserToAddRows = False
        Me.DGV_StockItem_Extract.AllowUserToDeleteRows = False
        Me.DGV_StockItem_Extract.BackgroundColor = System.Drawing.Color.White
        Me.DGV_StockItem_Extract.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_StockItem_Extract.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.Column1, Me.Column2})
        Me.DGV_StockItem_Extract.Location = New System.Drawing.Point(28, 57)
        Me.DGV_StockItem_Extract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_StockItem_Extract.Name = "DGV_StockItem_Extract"
        Me.DGV_StockItem_Extract.ReadOnly = True
        Me.DGV_StockItem_Extract.RowHeadersWidth = 51
        Me.DGV_StockItem_Extract.Size = New System.Drawing.Size(91, 43)
        Me.DGV_StockItem_Extract.TabIndex = 236
        Me.DGV_StockItem_Extract.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Daily"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 125
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Inwards_Quantity"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Inwards_Value"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Outwards_Quantity"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Outwards_Value"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "CB_Quantity"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "CB_Value"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 125
        '
        'Chk_Inv_CategorySelectAll_New
        '
        Me.Chk_Inv_CategorySelectAll_New.AutoSize = True
        Me.Chk_Inv_CategorySelectAll_New.Location = New System.Drawing.Point(376, 207)
        Me.Chk_Inv_CategorySelectAll_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_CategorySelectAll_New.Name = "Chk_Inv_CategorySelectAll_New"
        Me.Chk_Inv_CategorySelectAll_New.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Inv_CategorySelectAll_New.TabIndex = 54
        Me.Chk_Inv_CategorySelectAll_New.Text = "Select All"
        Me.Chk_Inv_CategorySelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Category_New
        '
        Me.Chlb_Inv_Category_New.CheckOnClick = True
        Me.Chlb_Inv_Category_New.FormattingEnabled = True
        Me.Chlb_Inv_Category_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Category_New.Location = New System.Drawing.Point(127, 57)
        Me.Chlb_Inv_Category_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_Inv_Category_New.Name = "Chlb_Inv_Category_New"
        Me.Chlb_Inv_Category_New.Size = New System.Drawing.Size(243, 157)
        Me.Chlb_Inv_Category_New.TabIndex = 53
        '
        'Cbo_Inv_Category_New
        '
        Me.Cbo_Inv_Category_New.FormattingEnabled = True
        Me.Cbo_Inv_Category_New.Location = New System.Drawing.Point(127, 23)
        Me.Cbo_Inv_Category_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_Inv_Category_New.Name = "Cbo_Inv_Category_New"
        Me.Cbo_Inv_Category_New.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_Inv_Category_New.TabIndex = 52
        '
        'Grp_Inv_Group_New
        '
        Me.Grp_Inv_Group_New.Controls.Add(Me.Chk_Inv_GroupSelectAll_New)
        Me.Grp_Inv_Group_New.Controls.Add(Me.Chlb_Inv_Groups_New)
        Me.Grp_Inv_Group_New.Controls.Add(Me.Cbo_Inv_Group_New)
        Me.Grp_Inv_Group_New.Location = New System.Drawing.Point(5, 261)
        Me.Grp_Inv_Group_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_Group_New.Name = "Grp_Inv_Group_New"
        Me.Grp_Inv_Group_New.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_Group_New.Size = New System.Drawing.Size(531, 247)
        Me.Grp_Inv_Group_New.TabIndex = 233
        Me.Grp_Inv_Group_New.TabStop = False
        Me.Grp_Inv_Group_New.Text = "Group :"
        '
        'Chk_Inv_GroupSelectAll_New
        '
        Me.Chk_Inv_GroupSelectAll_New.AutoSize = True
        Me.Chk_Inv_GroupSelectAll_New.Location = New System.Drawing.Point(384, 217)
        Me.Chk_Inv_GroupSelectAll_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_GroupSelectAll_New.Name = "Chk_Inv_GroupSelectAll_New"
        Me.Chk_Inv_GroupSelectAll_New.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Inv_GroupSelectAll_New.TabIndex = 54
        Me.Chk_Inv_GroupSelectAll_New.Text = "Select All"
        Me.Chk_Inv_GroupSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Groups_New
        '
        Me.Chlb_Inv_Groups_New.CheckOnClick = True
        Me.Chlb_Inv_Groups_New.FormattingEnabled = True
        Me.Chlb_Inv_Groups_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Groups_New.Location = New System.Drawing.Point(132, 48)
        Me.Chlb_Inv_Groups_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_Inv_Groups_New.Name = "Chlb_Inv_Groups_New"
        Me.Chlb_Inv_Groups_New.Size = New System.Drawing.Size(243, 174)
        Me.Chlb_Inv_Groups_New.TabIndex = 53
        '
        'Cbo_Inv_Group_New
        '
        Me.Cbo_Inv_Group_New.FormattingEnabled = True
        Me.Cbo_Inv_Group_New.Location = New System.Drawing.Point(132, 18)
        Me.Cbo_Inv_Group_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_Inv_Group_New.Name = "Cbo_Inv_Group_New"
        Me.Cbo_Inv_Group_New.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_Inv_Group_New.TabIndex = 52
        '
        'Grp_Inv_Parent_New
        '
        Me.Grp_Inv_Parent_New.Controls.Add(Me.Chk_Inv_ParentSelectAll_New)
        Me.Grp_Inv_Parent_New.Controls.Add(Me.Chlb_Inv_Parent_New)
        Me.Grp_Inv_Parent_New.Location = New System.Drawing.Point(5, 262)
        Me.Grp_Inv_Parent_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_Parent_New.Name = "Grp_Inv_Parent_New"
        Me.Grp_Inv_Parent_New.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_Parent_New.Size = New System.Drawing.Size(531, 247)
        Me.Grp_Inv_Parent_New.TabIndex = 229
        Me.Grp_Inv_Parent_New.TabStop = False
        Me.Grp_Inv_Parent_New.Text = "Parent :"
        '
        'Chk_Inv_ParentSelectAll_New
        '
        Me.Chk_Inv_ParentSelectAll_New.AutoSize = True
        Me.Chk_Inv_ParentSelectAll_New.Location = New System.Drawing.Point(395, 208)
        Me.Chk_Inv_ParentSelectAll_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_ParentSelectAll_New.Name = "Chk_Inv_ParentSelectAll_New"
        Me.Chk_Inv_ParentSelectAll_New.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Inv_ParentSelectAll_New.TabIndex = 76
        Me.Chk_Inv_ParentSelectAll_New.Text = "Select All"
        Me.Chk_Inv_ParentSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Parent_New
        '
        Me.Chlb_Inv_Parent_New.CheckOnClick = True
        Me.Chlb_Inv_Parent_New.FormattingEnabled = True
        Me.Chlb_Inv_Parent_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Parent_New.Location = New System.Drawing.Point(137, 39)
        Me.Chlb_Inv_Parent_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_Inv_Parent_New.Name = "Chlb_Inv_Parent_New"
        Me.Chlb_Inv_Parent_New.Size = New System.Drawing.Size(243, 174)
        Me.Chlb_Inv_Parent_New.TabIndex = 75
        '
        'Grp_Inv_StockItem_New
        '
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Chk_Inv_StockItemSelectAll_New)
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Chlb_inv_StockItem_New)
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Cbo_Inv_StockItem_New)
        Me.Grp_Inv_StockItem_New.Location = New System.Drawing.Point(5, 262)
        Me.Grp_Inv_StockItem_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_StockItem_New.Name = "Grp_Inv_StockItem_New"
        Me.Grp_Inv_StockItem_New.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_StockItem_New.Size = New System.Drawing.Size(531, 247)
        Me.Grp_Inv_StockItem_New.TabIndex = 230
        Me.Grp_Inv_StockItem_New.TabStop = False
        Me.Grp_Inv_StockItem_New.Text = "Stock Item :"
        '
        'Chk_Inv_StockItemSelectAll_New
        '
        Me.Chk_Inv_StockItemSelectAll_New.AutoSize = True
        Me.Chk_Inv_StockItemSelectAll_New.Location = New System.Drawing.Point(379, 212)
        Me.Chk_Inv_StockItemSelectAll_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_StockItemSelectAll_New.Name = "Chk_Inv_StockItemSelectAll_New"
        Me.Chk_Inv_StockItemSelectAll_New.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Inv_StockItemSelectAll_New.TabIndex = 54
        Me.Chk_Inv_StockItemSelectAll_New.Text = "Select All"
        Me.Chk_Inv_StockItemSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_inv_StockItem_New
        '
        Me.Chlb_inv_StockItem_New.CheckOnClick = True
        Me.Chlb_inv_StockItem_New.FormattingEnabled = True
        Me.Chlb_inv_StockItem_New.HorizontalScrollbar = True
        Me.Chlb_inv_StockItem_New.Location = New System.Drawing.Point(127, 62)
        Me.Chlb_inv_StockItem_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_inv_StockItem_New.Name = "Chlb_inv_StockItem_New"
        Me.Chlb_inv_StockItem_New.Size = New System.Drawing.Size(243, 157)
        Me.Chlb_inv_StockItem_New.TabIndex = 53
        '
        'Cbo_Inv_StockItem_New
        '
        Me.Cbo_Inv_StockItem_New.FormattingEnabled = True
        Me.Cbo_Inv_StockItem_New.Location = New System.Drawing.Point(127, 28)
        Me.Cbo_Inv_StockItem_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_Inv_StockItem_New.Name = "Cbo_Inv_StockItem_New"
        Me.Cbo_Inv_StockItem_New.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_Inv_StockItem_New.TabIndex = 52
        '
        'Grp_Inv_Contains_New
        '
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Btn_Inv_Show_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Txt_Inv_Contains_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Chk_Inv_ContainsSelectAll_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Chlb_Inv_Contains_New)
        Me.Grp_Inv_Contains_New.Location = New System.Drawing.Point(5, 262)
        Me.Grp_Inv_Contains_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_Contains_New.Name = "Grp_Inv_Contains_New"
        Me.Grp_Inv_Contains_New.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inv_Contains_New.Size = New System.Drawing.Size(531, 247)
        Me.Grp_Inv_Contains_New.TabIndex = 231
        Me.Grp_Inv_Contains_New.TabStop = False
        Me.Grp_Inv_Contains_New.Text = "Containing :"
        '
        'Btn_Inv_Show_New
        '
        Me.Btn_Inv_Show_New.Location = New System.Drawing.Point(399, 30)
        Me.Btn_Inv_Show_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Inv_Show_New.Name = "Btn_Inv_Show_New"
        Me.Btn_Inv_Show_New.Size = New System.Drawing.Size(81, 28)
        Me.Btn_Inv_Show_New.TabIndex = 3
        Me.Btn_Inv_Show_New.Text = "Show"
        Me.Btn_Inv_Show_New.UseVisualStyleBackColor = True
        '
        'Txt_Inv_Contains_New
        '
        Me.Txt_Inv_Contains_New.Location = New System.Drawing.Point(123, 30)
        Me.Txt_Inv_Contains_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_Inv_Contains_New.Name = "Txt_Inv_Contains_New"
        Me.Txt_Inv_Contains_New.Size = New System.Drawing.Size(267, 22)
        Me.Txt_Inv_Contains_New.TabIndex = 2
        '
        'Chk_Inv_ContainsSelectAll_New
        '
        Me.Chk_Inv_ContainsSelectAll_New.AutoSize = True
        Me.Chk_Inv_ContainsSelectAll_New.Location = New System.Drawing.Point(399, 212)
        Me.Chk_Inv_ContainsSelectAll_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_ContainsSelectAll_New.Name = "Chk_Inv_ContainsSelectAll_New"
        Me.Chk_Inv_ContainsSelectAll_New.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Inv_ContainsSelectAll_New.TabIndex = 1
        Me.Chk_Inv_ContainsSelectAll_New.Text = "Select All"
        Me.Chk_Inv_ContainsSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Contains_New
        '
        Me.Chlb_Inv_Contains_New.CheckOnClick = True
        Me.Chlb_Inv_Contains_New.FormattingEnabled = True
        Me.Chlb_Inv_Contains_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Contains_New.Location = New System.Drawing.Point(123, 62)
        Me.Chlb_Inv_Contains_New.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_Inv_Contains_New.Name = "Chlb_Inv_Contains_New"
        Me.Chlb_Inv_Contains_New.Size = New System.Drawing.Size(267, 157)
        Me.Chlb_Inv_Contains_New.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(115, 624)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 33)
        Me.Btn_QuickTip.TabIndex = 228
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(340, 624)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 33)
        Me.Btn_OK.TabIndex = 226
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 624)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Help.TabIndex = 225
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(447, 624)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Cancel.TabIndex = 227
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_DailyBreakup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(557, 662)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Grp_SelectDailyBreakups)
        Me.Controls.Add(Me.Grp_Ledgers)
        Me.Controls.Add(Me.Grp_StockItem)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_DailyBreakup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Daily Breakup"
        Me.Grp_SelectDailyBreakups.ResumeLayout(False)
        Me.Grp_SelectDailyBreakups.PerformLayout()
        Me.Grp_Ledgers.ResumeLayout(False)
        Me.Grp_Ledgers.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Grp_CustomPeriod.ResumeLayout(False)
        Me.Grp_CustomPeriod.PerformLayout()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.Grp_StockItem.ResumeLayout(False)
        Me.Grp_StockItem.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_CustomYr_New.ResumeLayout(False)
        Me.Grp_CustomYr_New.PerformLayout()
        Me.Grp_inv_Category_New.ResumeLayout(False)
        Me.Grp_inv_Category_New.PerformLayout()
        CType(Me.DGV_StockItem_Extract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Inv_Group_New.ResumeLayout(False)
        Me.Grp_Inv_Group_New.PerformLayout()
        Me.Grp_Inv_Parent_New.ResumeLayout(False)
        Me.Grp_Inv_Parent_New.PerformLayout()
        Me.Grp_Inv_StockItem_New.ResumeLayout(False)
        Me.Grp_Inv_StockItem_New.PerformLayout()
        Me.Grp_Inv_Contains_New.ResumeLayout(False)
        Me.Grp_Inv_Contains_New.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
