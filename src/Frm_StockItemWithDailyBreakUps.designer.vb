Partial Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_StockItemWithDailyBreakUps))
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
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.Rb_Inv_StockItem_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Contains_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Parent_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Group_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Category_New = New System.Windows.Forms.RadioButton()
        Me.Grp_inv_Category_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_CategorySelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Category_New = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_Inv_Category_New = New System.Windows.Forms.ComboBox()
        Me.Grp_Inv_Contains_New = New System.Windows.Forms.GroupBox()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Inv_Show_New = New System.Windows.Forms.Button()
        Me.Txt_Inv_Contains_New = New System.Windows.Forms.TextBox()
        Me.Chk_Inv_ContainsSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Contains_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_StockItem_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_StockItemSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_inv_StockItem_New = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_Inv_StockItem_New = New System.Windows.Forms.ComboBox()
        Me.Grp_Inv_Parent_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_ParentSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Parent_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_Group_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_GroupSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Groups_New = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_Inv_Group_New = New System.Windows.Forms.ComboBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_NegativeClsBalance = New System.Windows.Forms.CheckBox()
        Me.GroupBox19.SuspendLayout()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_CustomYr_New.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.Grp_inv_Category_New.SuspendLayout()
        Me.Grp_Inv_Contains_New.SuspendLayout()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Inv_StockItem_New.SuspendLayout()
        Me.Grp_Inv_Parent_New.SuspendLayout()
        Me.Grp_Inv_Group_New.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Dgv_StockSummary)
        Me.GroupBox19.Controls.Add(Me.Rb_Inv_ActiveFinYr_New)
        Me.GroupBox19.Controls.Add(Me.Grp_CustomYr_New)
        Me.GroupBox19.Controls.Add(Me.Rb_Inv_CustomYr_New)
        Me.GroupBox19.Location = New System.Drawing.Point(7, 8)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(398, 108)
        Me.GroupBox19.TabIndex = 183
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
        Me.Dgv_StockSummary.Location = New System.Drawing.Point(52, 72)
        Me.Dgv_StockSummary.Name = "Dgv_StockSummary"
        Me.Dgv_StockSummary.ReadOnly = True
        Me.Dgv_StockSummary.Size = New System.Drawing.Size(67, 29)
        Me.Dgv_StockSummary.TabIndex = 217
        Me.Dgv_StockSummary.Visible = False
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "AccName"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Qty"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 350
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 150
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        '
        'Column23
        '
        Me.Column23.HeaderText = "StockItemGroup"
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        '
        'Rb_Inv_ActiveFinYr_New
        '
        Me.Rb_Inv_ActiveFinYr_New.AutoSize = True
        Me.Rb_Inv_ActiveFinYr_New.Checked = True
        Me.Rb_Inv_ActiveFinYr_New.Location = New System.Drawing.Point(30, 19)
        Me.Rb_Inv_ActiveFinYr_New.Name = "Rb_Inv_ActiveFinYr_New"
        Me.Rb_Inv_ActiveFinYr_New.Size = New System.Drawing.Size(100, 17)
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
        Me.Grp_CustomYr_New.Location = New System.Drawing.Point(125, 38)
        Me.Grp_CustomYr_New.Name = "Grp_CustomYr_New"
        Me.Grp_CustomYr_New.Size = New System.Drawing.Size(254, 65)
        Me.Grp_CustomYr_New.TabIndex = 39
        Me.Grp_CustomYr_New.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(34, 39)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 13)
        Me.Label12.TabIndex = 31
        Me.Label12.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Inv_New
        '
        Me.Dtp_EndDate_Inv_New.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Inv_New.Location = New System.Drawing.Point(120, 39)
        Me.Dtp_EndDate_Inv_New.Name = "Dtp_EndDate_Inv_New"
        Me.Dtp_EndDate_Inv_New.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_EndDate_Inv_New.TabIndex = 30
        '
        'Dtp_StartDate_Inv_New
        '
        Me.Dtp_StartDate_Inv_New.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Inv_New.Location = New System.Drawing.Point(120, 13)
        Me.Dtp_StartDate_Inv_New.Name = "Dtp_StartDate_Inv_New"
        Me.Dtp_StartDate_Inv_New.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_StartDate_Inv_New.TabIndex = 29
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 13)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(105, 13)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Fin. Year Beginning :"
        '
        'Rb_Inv_CustomYr_New
        '
        Me.Rb_Inv_CustomYr_New.AutoSize = True
        Me.Rb_Inv_CustomYr_New.Location = New System.Drawing.Point(200, 19)
        Me.Rb_Inv_CustomYr_New.Name = "Rb_Inv_CustomYr_New"
        Me.Rb_Inv_CustomYr_New.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Inv_CustomYr_New.TabIndex = 38
        Me.Rb_Inv_CustomYr_New.Text = "Custom Period"
        Me.Rb_Inv_CustomYr_New.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_StockItem_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Contains_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Parent_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Group_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Category_New)
        Me.GroupBox20.Location = New System.Drawing.Point(6, 122)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(399, 71)
        Me.GroupBox20.TabIndex = 215
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Select Stock Item (s) :"
        '
        'Rb_Inv_StockItem_New
        '
        Me.Rb_Inv_StockItem_New.AutoSize = True
        Me.Rb_Inv_StockItem_New.Location = New System.Drawing.Point(31, 48)
        Me.Rb_Inv_StockItem_New.Name = "Rb_Inv_StockItem_New"
        Me.Rb_Inv_StockItem_New.Size = New System.Drawing.Size(90, 17)
        Me.Rb_Inv_StockItem_New.TabIndex = 4
        Me.Rb_Inv_StockItem_New.TabStop = True
        Me.Rb_Inv_StockItem_New.Text = "Stock Item (s)"
        Me.Rb_Inv_StockItem_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Contains_New
        '
        Me.Rb_Inv_Contains_New.AutoSize = True
        Me.Rb_Inv_Contains_New.Location = New System.Drawing.Point(163, 48)
        Me.Rb_Inv_Contains_New.Name = "Rb_Inv_Contains_New"
        Me.Rb_Inv_Contains_New.Size = New System.Drawing.Size(66, 17)
        Me.Rb_Inv_Contains_New.TabIndex = 3
        Me.Rb_Inv_Contains_New.TabStop = True
        Me.Rb_Inv_Contains_New.Text = "Contains"
        Me.Rb_Inv_Contains_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Parent_New
        '
        Me.Rb_Inv_Parent_New.AutoSize = True
        Me.Rb_Inv_Parent_New.Location = New System.Drawing.Point(283, 21)
        Me.Rb_Inv_Parent_New.Name = "Rb_Inv_Parent_New"
        Me.Rb_Inv_Parent_New.Size = New System.Drawing.Size(56, 17)
        Me.Rb_Inv_Parent_New.TabIndex = 2
        Me.Rb_Inv_Parent_New.TabStop = True
        Me.Rb_Inv_Parent_New.Text = "Parent"
        Me.Rb_Inv_Parent_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Group_New
        '
        Me.Rb_Inv_Group_New.AutoSize = True
        Me.Rb_Inv_Group_New.Location = New System.Drawing.Point(163, 21)
        Me.Rb_Inv_Group_New.Name = "Rb_Inv_Group_New"
        Me.Rb_Inv_Group_New.Size = New System.Drawing.Size(54, 17)
        Me.Rb_Inv_Group_New.TabIndex = 1
        Me.Rb_Inv_Group_New.TabStop = True
        Me.Rb_Inv_Group_New.Text = "Group"
        Me.Rb_Inv_Group_New.UseVisualStyleBackColor = True
        '
        'Rb_Inv_Category_New
        '
        Me.Rb_Inv_Category_New.AutoSize = True
        Me.Rb_Inv_Category_New.Location = New System.Drawing.Point(31, 21)
        Me.Rb_Inv_Category_New.Name = "Rb_Inv_Category_New"
        Me.Rb_Inv_Category_New.Size = New System.Drawing.Size(67, 17)
        Me.Rb_Inv_Category_New.TabIndex = 0
        Me.Rb_Inv_Category_New.TabStop = True
        Me.Rb_Inv_Category_New.Text = "Category"
        Me.Rb_Inv_Category_New.UseVisualStyleBackColor = True
        '
        'Grp_inv_Category_New
        '
        Me.Grp_inv_Category_New.Controls.Add(Me.Chk_Inv_CategorySelectAll_New)
        Me.Grp_inv_Category_New.Controls.Add(Me.Chlb_Inv_Category_New)
        Me.Grp_inv_Category_New.Controls.Add(Me.Cbo_Inv_Category_New)
        Me.Grp_inv_Category_New.Location = New System.Drawing.Point(7, 199)
        Me.Grp_inv_Category_New.Name = "Grp_inv_Category_New"
        Me.Grp_inv_Category_New.Size = New System.Drawing.Size(398, 201)
        Me.Grp_inv_Category_New.TabIndex = 219
        Me.Grp_inv_Category_New.TabStop = False
        Me.Grp_inv_Category_New.Text = "Category :"
        '
        'Chk_Inv_CategorySelectAll_New
        '
        Me.Chk_Inv_CategorySelectAll_New.AutoSize = True
        Me.Chk_Inv_CategorySelectAll_New.Location = New System.Drawing.Point(282, 168)
        Me.Chk_Inv_CategorySelectAll_New.Name = "Chk_Inv_CategorySelectAll_New"
        Me.Chk_Inv_CategorySelectAll_New.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Inv_CategorySelectAll_New.TabIndex = 54
        Me.Chk_Inv_CategorySelectAll_New.Text = "Select All"
        Me.Chk_Inv_CategorySelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Category_New
        '
        Me.Chlb_Inv_Category_New.CheckOnClick = True
        Me.Chlb_Inv_Category_New.FormattingEnabled = True
        Me.Chlb_Inv_Category_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Category_New.Location = New System.Drawing.Point(95, 46)
        Me.Chlb_Inv_Category_New.Name = "Chlb_Inv_Category_New"
        Me.Chlb_Inv_Category_New.Size = New System.Drawing.Size(183, 139)
        Me.Chlb_Inv_Category_New.TabIndex = 53
        '
        'Cbo_Inv_Category_New
        '
        Me.Cbo_Inv_Category_New.FormattingEnabled = True
        Me.Cbo_Inv_Category_New.Location = New System.Drawing.Point(95, 19)
        Me.Cbo_Inv_Category_New.Name = "Cbo_Inv_Category_New"
        Me.Cbo_Inv_Category_New.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_Inv_Category_New.TabIndex = 52
        '
        'Grp_Inv_Contains_New
        '
        Me.Grp_Inv_Contains_New.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Btn_Inv_Show_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Txt_Inv_Contains_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Chk_Inv_ContainsSelectAll_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Chlb_Inv_Contains_New)
        Me.Grp_Inv_Contains_New.Location = New System.Drawing.Point(7, 199)
        Me.Grp_Inv_Contains_New.Name = "Grp_Inv_Contains_New"
        Me.Grp_Inv_Contains_New.Size = New System.Drawing.Size(398, 201)
        Me.Grp_Inv_Contains_New.TabIndex = 218
        Me.Grp_Inv_Contains_New.TabStop = False
        Me.Grp_Inv_Contains_New.Text = "Containing :"
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103, Me.Column1, Me.Column2})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(6, 154)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(68, 35)
        Me.DGV_ExtractMonthly.TabIndex = 236
        Me.DGV_ExtractMonthly.Visible = False
        '
        'DataGridViewTextBoxColumn98
        '
        Me.DataGridViewTextBoxColumn98.HeaderText = "Daily"
        Me.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98"
        Me.DataGridViewTextBoxColumn98.ReadOnly = True
        '
        'DataGridViewTextBoxColumn99
        '
        Me.DataGridViewTextBoxColumn99.HeaderText = "Inwards_Quantity"
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        Me.DataGridViewTextBoxColumn99.ReadOnly = True
        Me.DataGridViewTextBoxColumn99.Width = 350
        '
        'DataGridViewTextBoxColumn100
        '
        Me.DataGridViewTextBoxColumn100.HeaderText = "Inwards_Value"
        Me.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100"
        Me.DataGridViewTextBoxColumn100.ReadOnly = True
        Me.DataGridViewTextBoxColumn100.Width = 150
        '
        'DataGridViewTextBoxColumn102
        '
        Me.DataGridViewTextBoxColumn102.HeaderText = "Outwards_Quantity"
        Me.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102"
        Me.DataGridViewTextBoxColumn102.ReadOnly = True
        '
        'DataGridViewTextBoxColumn103
        '
        Me.DataGridViewTextBoxColumn103.HeaderText = "Outwards_Value"
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        Me.DataGridViewTextBoxColumn103.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "CB_Quantity"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "CB_Value"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Btn_Inv_Show_New
        '
        Me.Btn_Inv_Show_New.Location = New System.Drawing.Point(299, 24)
        Me.Btn_Inv_Show_New.Name = "Btn_Inv_Show_New"
        Me.Btn_Inv_Show_New.Size = New System.Drawing.Size(61, 23)
        Me.Btn_Inv_Show_New.TabIndex = 3
        Me.Btn_Inv_Show_New.Text = "Show"
        Me.Btn_Inv_Show_New.UseVisualStyleBackColor = True
        '
        'Txt_Inv_Contains_New
        '
        Me.Txt_Inv_Contains_New.Location = New System.Drawing.Point(92, 24)
        Me.Txt_Inv_Contains_New.Name = "Txt_Inv_Contains_New"
        Me.Txt_Inv_Contains_New.Size = New System.Drawing.Size(201, 20)
        Me.Txt_Inv_Contains_New.TabIndex = 2
        '
        'Chk_Inv_ContainsSelectAll_New
        '
        Me.Chk_Inv_ContainsSelectAll_New.AutoSize = True
        Me.Chk_Inv_ContainsSelectAll_New.Location = New System.Drawing.Point(299, 172)
        Me.Chk_Inv_ContainsSelectAll_New.Name = "Chk_Inv_ContainsSelectAll_New"
        Me.Chk_Inv_ContainsSelectAll_New.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Inv_ContainsSelectAll_New.TabIndex = 1
        Me.Chk_Inv_ContainsSelectAll_New.Text = "Select All"
        Me.Chk_Inv_ContainsSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Contains_New
        '
        Me.Chlb_Inv_Contains_New.CheckOnClick = True
        Me.Chlb_Inv_Contains_New.FormattingEnabled = True
        Me.Chlb_Inv_Contains_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Contains_New.Location = New System.Drawing.Point(92, 50)
        Me.Chlb_Inv_Contains_New.Name = "Chlb_Inv_Contains_New"
        Me.Chlb_Inv_Contains_New.Size = New System.Drawing.Size(201, 139)
        Me.Chlb_Inv_Contains_New.TabIndex = 0
        '
        'Grp_Inv_StockItem_New
        '
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Chk_Inv_StockItemSelectAll_New)
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Chlb_inv_StockItem_New)
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Cbo_Inv_StockItem_New)
        Me.Grp_Inv_StockItem_New.Location = New System.Drawing.Point(7, 199)
        Me.Grp_Inv_StockItem_New.Name = "Grp_Inv_StockItem_New"
        Me.Grp_Inv_StockItem_New.Size = New System.Drawing.Size(398, 201)
        Me.Grp_Inv_StockItem_New.TabIndex = 217
        Me.Grp_Inv_StockItem_New.TabStop = False
        Me.Grp_Inv_StockItem_New.Text = "Stock Item :"
        '
        'Chk_Inv_StockItemSelectAll_New
        '
        Me.Chk_Inv_StockItemSelectAll_New.AutoSize = True
        Me.Chk_Inv_StockItemSelectAll_New.Location = New System.Drawing.Point(284, 172)
        Me.Chk_Inv_StockItemSelectAll_New.Name = "Chk_Inv_StockItemSelectAll_New"
        Me.Chk_Inv_StockItemSelectAll_New.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Inv_StockItemSelectAll_New.TabIndex = 54
        Me.Chk_Inv_StockItemSelectAll_New.Text = "Select All"
        Me.Chk_Inv_StockItemSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_inv_StockItem_New
        '
        Me.Chlb_inv_StockItem_New.CheckOnClick = True
        Me.Chlb_inv_StockItem_New.FormattingEnabled = True
        Me.Chlb_inv_StockItem_New.HorizontalScrollbar = True
        Me.Chlb_inv_StockItem_New.Location = New System.Drawing.Point(95, 50)
        Me.Chlb_inv_StockItem_New.Name = "Chlb_inv_StockItem_New"
        Me.Chlb_inv_StockItem_New.Size = New System.Drawing.Size(183, 139)
        Me.Chlb_inv_StockItem_New.TabIndex = 53
        '
        'Cbo_Inv_StockItem_New
        '
        Me.Cbo_Inv_StockItem_New.FormattingEnabled = True
        Me.Cbo_Inv_StockItem_New.Location = New System.Drawing.Point(95, 23)
        Me.Cbo_Inv_StockItem_New.Name = "Cbo_Inv_StockItem_New"
        Me.Cbo_Inv_StockItem_New.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_Inv_StockItem_New.TabIndex = 52
        '
        'Grp_Inv_Parent_New
        '
        Me.Grp_Inv_Parent_New.Controls.Add(Me.Chk_Inv_ParentSelectAll_New)
        Me.Grp_Inv_Parent_New.Controls.Add(Me.Chlb_Inv_Parent_New)
        Me.Grp_Inv_Parent_New.Location = New System.Drawing.Point(7, 199)
        Me.Grp_Inv_Parent_New.Name = "Grp_Inv_Parent_New"
        Me.Grp_Inv_Parent_New.Size = New System.Drawing.Size(398, 201)
        Me.Grp_Inv_Parent_New.TabIndex = 216
        Me.Grp_Inv_Parent_New.TabStop = False
        Me.Grp_Inv_Parent_New.Text = "Parent :"
        '
        'Chk_Inv_ParentSelectAll_New
        '
        Me.Chk_Inv_ParentSelectAll_New.AutoSize = True
        Me.Chk_Inv_ParentSelectAll_New.Location = New System.Drawing.Point(296, 169)
        Me.Chk_Inv_ParentSelectAll_New.Name = "Chk_Inv_ParentSelectAll_New"
        Me.Chk_Inv_ParentSelectAll_New.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Inv_ParentSelectAll_New.TabIndex = 76
        Me.Chk_Inv_ParentSelectAll_New.Text = "Select All"
        Me.Chk_Inv_ParentSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Parent_New
        '
        Me.Chlb_Inv_Parent_New.CheckOnClick = True
        Me.Chlb_Inv_Parent_New.FormattingEnabled = True
        Me.Chlb_Inv_Parent_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Parent_New.Location = New System.Drawing.Point(103, 32)
        Me.Chlb_Inv_Parent_New.Name = "Chlb_Inv_Parent_New"
        Me.Chlb_Inv_Parent_New.Size = New System.Drawing.Size(183, 154)
        Me.Chlb_Inv_Parent_New.TabIndex = 75
        '
        'Grp_Inv_Group_New
        '
        Me.Grp_Inv_Group_New.Controls.Add(Me.Chk_Inv_GroupSelectAll_New)
        Me.Grp_Inv_Group_New.Controls.Add(Me.Chlb_Inv_Groups_New)
        Me.Grp_Inv_Group_New.Controls.Add(Me.Cbo_Inv_Group_New)
        Me.Grp_Inv_Group_New.Location = New System.Drawing.Point(7, 198)
        Me.Grp_Inv_Group_New.Name = "Grp_Inv_Group_New"
        Me.Grp_Inv_Group_New.Size = New System.Drawing.Size(398, 201)
        Me.Grp_Inv_Group_New.TabIndex = 220
        Me.Grp_Inv_Group_New.TabStop = False
        Me.Grp_Inv_Group_New.Text = "Group :"
        '
        'Chk_Inv_GroupSelectAll_New
        '
        Me.Chk_Inv_GroupSelectAll_New.AutoSize = True
        Me.Chk_Inv_GroupSelectAll_New.Location = New System.Drawing.Point(288, 176)
        Me.Chk_Inv_GroupSelectAll_New.Name = "Chk_Inv_GroupSelectAll_New"
        Me.Chk_Inv_GroupSelectAll_New.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Inv_GroupSelectAll_New.TabIndex = 54
        Me.Chk_Inv_GroupSelectAll_New.Text = "Select All"
        Me.Chk_Inv_GroupSelectAll_New.UseVisualStyleBackColor = True
        '
        'Chlb_Inv_Groups_New
        '
        Me.Chlb_Inv_Groups_New.CheckOnClick = True
        Me.Chlb_Inv_Groups_New.FormattingEnabled = True
        Me.Chlb_Inv_Groups_New.HorizontalScrollbar = True
        Me.Chlb_Inv_Groups_New.Location = New System.Drawing.Point(99, 39)
        Me.Chlb_Inv_Groups_New.Name = "Chlb_Inv_Groups_New"
        Me.Chlb_Inv_Groups_New.Size = New System.Drawing.Size(183, 154)
        Me.Chlb_Inv_Groups_New.TabIndex = 53
        '
        'Cbo_Inv_Group_New
        '
        Me.Cbo_Inv_Group_New.FormattingEnabled = True
        Me.Cbo_Inv_Group_New.Location = New System.Drawing.Point(99, 15)
        Me.Cbo_Inv_Group_New.Name = "Cbo_Inv_Group_New"
        Me.Cbo_Inv_Group_New.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_Inv_Group_New.TabIndex = 52
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(164, 404)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 225
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(87, 426)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 27)
        Me.Btn_QuickTip.TabIndex = 224
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(252, 426)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 27)
        Me.Btn_OK.TabIndex = 222
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(6, 426)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 27)
        Me.Btn_Help.TabIndex = 221
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(330, 426)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 27)
        Me.Btn_Cancel.TabIndex = 223
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_NegativeClsBalance
        '
        Me.Chk_NegativeClsBalance.AutoSize = True
        Me.Chk_NegativeClsBalance.Location = New System.Drawing.Point(7, 404)
        Me.Chk_NegativeClsBalance.Name = "Chk_NegativeClsBalance"
        Me.Chk_NegativeClsBalance.Size = New System.Drawing.Size(148, 17)
        Me.Chk_NegativeClsBalance.TabIndex = 226
        Me.Chk_NegativeClsBalance.Text = "Negative Closing Balance"
        Me.Chk_NegativeClsBalance.UseVisualStyleBackColor = True
        '
        'Frm_StockItemWithDailyBreakUps
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 456)
        Me.Controls.Add(Me.Chk_NegativeClsBalance)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.GroupBox20)
        Me.Controls.Add(Me.GroupBox19)
        Me.Controls.Add(Me.Grp_Inv_Contains_New)
        Me.Controls.Add(Me.Grp_inv_Category_New)
        Me.Controls.Add(Me.Grp_Inv_Group_New)
        Me.Controls.Add(Me.Grp_Inv_Parent_New)
        Me.Controls.Add(Me.Grp_Inv_StockItem_New)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_StockItemWithDailyBreakUps"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stock Items With Daily BreakUps"
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_CustomYr_New.ResumeLayout(False)
        Me.Grp_CustomYr_New.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.Grp_inv_Category_New.ResumeLayout(False)
        Me.Grp_inv_Category_New.PerformLayout()
        Me.Grp_Inv_Contains_New.ResumeLayout(False)
        Me.Grp_Inv_Contains_New.PerformLayout()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Inv_StockItem_New.ResumeLayout(False)
        Me.Grp_Inv_StockItem_New.PerformLayout()
        Me.Grp_Inv_Parent_New.ResumeLayout(False)
        Me.Grp_Inv_Parent_New.PerformLayout()
        Me.Grp_Inv_Group_New.ResumeLayout(False)
        Me.Grp_Inv_Group_New.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
