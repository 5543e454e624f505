Partial Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_MonthlySummaries))
        Me.DGV_LedVch_Summary_2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Chlb_Columnar = New System.Windows.Forms.CheckedListBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Chk_Inv_CBValue = New System.Windows.Forms.CheckBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Chk_SL_Line = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthlySummaryAllLedgers = New System.Windows.Forms.CheckBox()
        Me.DGV_ExtractMonthly_Inv = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_NettExpSparkline = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthlySummaryExpLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthlyColPercAllLedgers = New System.Windows.Forms.CheckBox()
        Me.Grp_Sparkline = New System.Windows.Forms.GroupBox()
        Me.Chk_SL_WinLoss = New System.Windows.Forms.CheckBox()
        Me.Chk_SL_Column = New System.Windows.Forms.CheckBox()
        Me.Chk_PercExpSparkline = New System.Windows.Forms.CheckBox()
        Me.Grp_MonthlySummary = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_CBQty = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthlyColExpLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthlyColNettTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthlyNettTransExpenses = New System.Windows.Forms.CheckBox()
        Me.Chk_InvTranCol_CBValue = New System.Windows.Forms.CheckBox()
        Me.Chk_InvTranCol_CBQty = New System.Windows.Forms.CheckBox()
        Me.Chk_NettAllSparkline = New System.Windows.Forms.CheckBox()
        Me.Chk_PercAllSparkline = New System.Windows.Forms.CheckBox()
        Me.Chlb_EM_StockItem = New System.Windows.Forms.CheckedListBox()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Chlb_EM_Ledgers = New System.Windows.Forms.CheckedListBox()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_TBLedgersWithGroups = New System.Windows.Forms.DataGridView()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Grp_CustomPeriod = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.DGV_LedVch_Summary1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.VchNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV_LedVch_Summary_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly_Inv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Sparkline.SuspendLayout()
        Me.Grp_MonthlySummary.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_TBLedgersWithGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_CustomPeriod.SuspendLayout()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV_LedVch_Summary_2
        '
        Me.DGV_LedVch_Summary_2.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary_2.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary_2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary_2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13})
        Me.DGV_LedVch_Summary_2.Location = New System.Drawing.Point(159, 121)
        Me.DGV_LedVch_Summary_2.Name = "DGV_LedVch_Summary_2"
        Me.DGV_LedVch_Summary_2.ReadOnly = True
        Me.DGV_LedVch_Summary_2.Size = New System.Drawing.Size(32, 17)
        Me.DGV_LedVch_Summary_2.TabIndex = 212
        Me.DGV_LedVch_Summary_2.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 350
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 350
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(130, 121)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(25, 17)
        Me.DataGridView1.TabIndex = 211
        Me.DataGridView1.Visible = False
        '
        'Chlb_Columnar
        '
        Me.Chlb_Columnar.CheckOnClick = True
        Me.Chlb_Columnar.FormattingEnabled = True
        Me.Chlb_Columnar.HorizontalScrollbar = True
        Me.Chlb_Columnar.Location = New System.Drawing.Point(42, 94)
        Me.Chlb_Columnar.Name = "Chlb_Columnar"
        Me.Chlb_Columnar.Size = New System.Drawing.Size(32, 19)
        Me.Chlb_Columnar.TabIndex = 209
        Me.Chlb_Columnar.Visible = False
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Checked = True
        Me.Chk_PrimaryGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(521, 323)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(89, 17)
        Me.Chk_PrimaryGroup.TabIndex = 208
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Checked = True
        Me.Chk_Parent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent.Location = New System.Drawing.Point(453, 323)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Parent.TabIndex = 207
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(110, 323)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 202
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(4, 344)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Help.TabIndex = 201
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(535, 344)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Cancel.TabIndex = 200
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(85, 344)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 25)
        Me.Btn_QuickTip.TabIndex = 206
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(208, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 205
        Me.Label3.Text = "STEP 2:"
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(4, 323)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 204
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(454, 344)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 25)
        Me.Btn_OK.TabIndex = 199
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Chk_Inv_CBValue
        '
        Me.Chk_Inv_CBValue.AutoSize = True
        Me.Chk_Inv_CBValue.Location = New System.Drawing.Point(519, 105)
        Me.Chk_Inv_CBValue.Name = "Chk_Inv_CBValue"
        Me.Chk_Inv_CBValue.Size = New System.Drawing.Size(75, 17)
        Me.Chk_Inv_CBValue.TabIndex = 178
        Me.Chk_Inv_CBValue.Text = "Sparklines"
        Me.Chk_Inv_CBValue.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Chk_SL_Line
        '
        Me.Chk_SL_Line.AutoSize = True
        Me.Chk_SL_Line.Location = New System.Drawing.Point(106, 9)
        Me.Chk_SL_Line.Name = "Chk_SL_Line"
        Me.Chk_SL_Line.Size = New System.Drawing.Size(46, 17)
        Me.Chk_SL_Line.TabIndex = 0
        Me.Chk_SL_Line.Text = "Line"
        Me.Chk_SL_Line.UseVisualStyleBackColor = True
        '
        'Chk_MonthlySummaryAllLedgers
        '
        Me.Chk_MonthlySummaryAllLedgers.AutoSize = True
        Me.Chk_MonthlySummaryAllLedgers.Location = New System.Drawing.Point(9, 27)
        Me.Chk_MonthlySummaryAllLedgers.Name = "Chk_MonthlySummaryAllLedgers"
        Me.Chk_MonthlySummaryAllLedgers.Size = New System.Drawing.Size(78, 17)
        Me.Chk_MonthlySummaryAllLedgers.TabIndex = 164
        Me.Chk_MonthlySummaryAllLedgers.Text = "All Ledgers"
        Me.Chk_MonthlySummaryAllLedgers.UseVisualStyleBackColor = True
        '
        'DGV_ExtractMonthly_Inv
        '
        Me.DGV_ExtractMonthly_Inv.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly_Inv.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly_Inv.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly_Inv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly_Inv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.Column13, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.Column14, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.Column15, Me.DataGridViewTextBoxColumn20})
        Me.DGV_ExtractMonthly_Inv.Location = New System.Drawing.Point(276, 118)
        Me.DGV_ExtractMonthly_Inv.Name = "DGV_ExtractMonthly_Inv"
        Me.DGV_ExtractMonthly_Inv.ReadOnly = True
        Me.DGV_ExtractMonthly_Inv.Size = New System.Drawing.Size(58, 24)
        Me.DGV_ExtractMonthly_Inv.TabIndex = 214
        Me.DGV_ExtractMonthly_Inv.Visible = False
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Month"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Inwards_Qty"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 350
        '
        'Column13
        '
        Me.Column13.HeaderText = "Inwards_Rate"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Inwards_Value"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 150
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Outwards_Qty"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        '
        'Column14
        '
        Me.Column14.HeaderText = "Outwards_Rate"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Outwards_Value"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "CB_Qty"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        '
        'Column15
        '
        Me.Column15.HeaderText = "CB_Rate"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "CB_Value"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        '
        'Chk_NettExpSparkline
        '
        Me.Chk_NettExpSparkline.AutoSize = True
        Me.Chk_NettExpSparkline.Location = New System.Drawing.Point(519, 79)
        Me.Chk_NettExpSparkline.Name = "Chk_NettExpSparkline"
        Me.Chk_NettExpSparkline.Size = New System.Drawing.Size(75, 17)
        Me.Chk_NettExpSparkline.TabIndex = 176
        Me.Chk_NettExpSparkline.Text = "Sparklines"
        Me.Chk_NettExpSparkline.UseVisualStyleBackColor = True
        '
        'Chk_MonthlySummaryExpLedgers
        '
        Me.Chk_MonthlySummaryExpLedgers.AutoSize = True
        Me.Chk_MonthlySummaryExpLedgers.Location = New System.Drawing.Point(292, 27)
        Me.Chk_MonthlySummaryExpLedgers.Name = "Chk_MonthlySummaryExpLedgers"
        Me.Chk_MonthlySummaryExpLedgers.Size = New System.Drawing.Size(108, 17)
        Me.Chk_MonthlySummaryExpLedgers.TabIndex = 165
        Me.Chk_MonthlySummaryExpLedgers.Text = "Expense Ledgers"
        Me.Chk_MonthlySummaryExpLedgers.UseVisualStyleBackColor = True
        '
        'Chk_MonthlyColPercAllLedgers
        '
        Me.Chk_MonthlyColPercAllLedgers.AutoSize = True
        Me.Chk_MonthlyColPercAllLedgers.Location = New System.Drawing.Point(8, 53)
        Me.Chk_MonthlyColPercAllLedgers.Name = "Chk_MonthlyColPercAllLedgers"
        Me.Chk_MonthlyColPercAllLedgers.Size = New System.Drawing.Size(163, 17)
        Me.Chk_MonthlyColPercAllLedgers.TabIndex = 169
        Me.Chk_MonthlyColPercAllLedgers.Text = "Columnar - %age4All Ledgers"
        Me.Chk_MonthlyColPercAllLedgers.UseVisualStyleBackColor = True
        '
        'Grp_Sparkline
        '
        Me.Grp_Sparkline.Controls.Add(Me.Chk_SL_WinLoss)
        Me.Grp_Sparkline.Controls.Add(Me.Chk_SL_Column)
        Me.Grp_Sparkline.Controls.Add(Me.Chk_SL_Line)
        Me.Grp_Sparkline.Enabled = False
        Me.Grp_Sparkline.Location = New System.Drawing.Point(4, 287)
        Me.Grp_Sparkline.Name = "Grp_Sparkline"
        Me.Grp_Sparkline.Size = New System.Drawing.Size(606, 30)
        Me.Grp_Sparkline.TabIndex = 215
        Me.Grp_Sparkline.TabStop = False
        Me.Grp_Sparkline.Text = "Sparklines :"
        '
        'Chk_SL_WinLoss
        '
        Me.Chk_SL_WinLoss.AutoSize = True
        Me.Chk_SL_WinLoss.Location = New System.Drawing.Point(300, 9)
        Me.Chk_SL_WinLoss.Name = "Chk_SL_WinLoss"
        Me.Chk_SL_WinLoss.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SL_WinLoss.TabIndex = 2
        Me.Chk_SL_WinLoss.Text = "Win-Loss"
        Me.Chk_SL_WinLoss.UseVisualStyleBackColor = True
        '
        'Chk_SL_Column
        '
        Me.Chk_SL_Column.AutoSize = True
        Me.Chk_SL_Column.Location = New System.Drawing.Point(198, 9)
        Me.Chk_SL_Column.Name = "Chk_SL_Column"
        Me.Chk_SL_Column.Size = New System.Drawing.Size(61, 17)
        Me.Chk_SL_Column.TabIndex = 1
        Me.Chk_SL_Column.Text = "Column"
        Me.Chk_SL_Column.UseVisualStyleBackColor = True
        '
        'Chk_PercExpSparkline
        '
        Me.Chk_PercExpSparkline.AutoSize = True
        Me.Chk_PercExpSparkline.Location = New System.Drawing.Point(519, 53)
        Me.Chk_PercExpSparkline.Name = "Chk_PercExpSparkline"
        Me.Chk_PercExpSparkline.Size = New System.Drawing.Size(75, 17)
        Me.Chk_PercExpSparkline.TabIndex = 175
        Me.Chk_PercExpSparkline.Text = "Sparklines"
        Me.Chk_PercExpSparkline.UseVisualStyleBackColor = True
        '
        'Grp_MonthlySummary
        '
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_Inv_CBValue)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_MonthlySummaryAllLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_MonthlySummaryExpLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_NettExpSparkline)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_MonthlyColPercAllLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_PercExpSparkline)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_Inv_CBQty)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_MonthlyColExpLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_MonthlyColNettTrans)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_MonthlyNettTransExpenses)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_InvTranCol_CBValue)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_InvTranCol_CBQty)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_NettAllSparkline)
        Me.Grp_MonthlySummary.Controls.Add(Me.Chk_PercAllSparkline)
        Me.Grp_MonthlySummary.Location = New System.Drawing.Point(4, 151)
        Me.Grp_MonthlySummary.Name = "Grp_MonthlySummary"
        Me.Grp_MonthlySummary.Size = New System.Drawing.Size(606, 130)
        Me.Grp_MonthlySummary.TabIndex = 216
        Me.Grp_MonthlySummary.TabStop = False
        Me.Grp_MonthlySummary.Text = "Monthly Summaries :"
        '
        'Chk_Inv_CBQty
        '
        Me.Chk_Inv_CBQty.AutoSize = True
        Me.Chk_Inv_CBQty.Location = New System.Drawing.Point(204, 105)
        Me.Chk_Inv_CBQty.Name = "Chk_Inv_CBQty"
        Me.Chk_Inv_CBQty.Size = New System.Drawing.Size(75, 17)
        Me.Chk_Inv_CBQty.TabIndex = 177
        Me.Chk_Inv_CBQty.Text = "Sparklines"
        Me.Chk_Inv_CBQty.UseVisualStyleBackColor = True
        '
        'Chk_MonthlyColExpLedgers
        '
        Me.Chk_MonthlyColExpLedgers.AutoSize = True
        Me.Chk_MonthlyColExpLedgers.Location = New System.Drawing.Point(292, 53)
        Me.Chk_MonthlyColExpLedgers.Name = "Chk_MonthlyColExpLedgers"
        Me.Chk_MonthlyColExpLedgers.Size = New System.Drawing.Size(193, 17)
        Me.Chk_MonthlyColExpLedgers.TabIndex = 170
        Me.Chk_MonthlyColExpLedgers.Text = "Columnar - %age4Expense Ledgers"
        Me.Chk_MonthlyColExpLedgers.UseVisualStyleBackColor = True
        '
        'Chk_MonthlyColNettTrans
        '
        Me.Chk_MonthlyColNettTrans.AutoSize = True
        Me.Chk_MonthlyColNettTrans.Location = New System.Drawing.Point(8, 79)
        Me.Chk_MonthlyColNettTrans.Name = "Chk_MonthlyColNettTrans"
        Me.Chk_MonthlyColNettTrans.Size = New System.Drawing.Size(184, 17)
        Me.Chk_MonthlyColNettTrans.TabIndex = 167
        Me.Chk_MonthlyColNettTrans.Text = "Columnar - NettTrans4All Ledgers"
        Me.Chk_MonthlyColNettTrans.UseVisualStyleBackColor = True
        '
        'Chk_MonthlyNettTransExpenses
        '
        Me.Chk_MonthlyNettTransExpenses.AutoSize = True
        Me.Chk_MonthlyNettTransExpenses.Location = New System.Drawing.Point(292, 79)
        Me.Chk_MonthlyNettTransExpenses.Name = "Chk_MonthlyNettTransExpenses"
        Me.Chk_MonthlyNettTransExpenses.Size = New System.Drawing.Size(214, 17)
        Me.Chk_MonthlyNettTransExpenses.TabIndex = 168
        Me.Chk_MonthlyNettTransExpenses.Text = "Columnar - NettTrans4Expense Ledgers"
        Me.Chk_MonthlyNettTransExpenses.UseVisualStyleBackColor = True
        '
        'Chk_InvTranCol_CBValue
        '
        Me.Chk_InvTranCol_CBValue.AutoSize = True
        Me.Chk_InvTranCol_CBValue.Location = New System.Drawing.Point(292, 105)
        Me.Chk_InvTranCol_CBValue.Name = "Chk_InvTranCol_CBValue"
        Me.Chk_InvTranCol_CBValue.Size = New System.Drawing.Size(171, 17)
        Me.Chk_InvTranCol_CBValue.TabIndex = 172
        Me.Chk_InvTranCol_CBValue.Text = "Columnar - Invt.Trans CBValue"
        Me.Chk_InvTranCol_CBValue.UseVisualStyleBackColor = True
        '
        'Chk_InvTranCol_CBQty
        '
        Me.Chk_InvTranCol_CBQty.AutoSize = True
        Me.Chk_InvTranCol_CBQty.Location = New System.Drawing.Point(8, 105)
        Me.Chk_InvTranCol_CBQty.Name = "Chk_InvTranCol_CBQty"
        Me.Chk_InvTranCol_CBQty.Size = New System.Drawing.Size(160, 17)
        Me.Chk_InvTranCol_CBQty.TabIndex = 171
        Me.Chk_InvTranCol_CBQty.Text = "Columnar - Invt.Trans CBQty"
        Me.Chk_InvTranCol_CBQty.UseVisualStyleBackColor = True
        '
        'Chk_NettAllSparkline
        '
        Me.Chk_NettAllSparkline.AutoSize = True
        Me.Chk_NettAllSparkline.Location = New System.Drawing.Point(204, 79)
        Me.Chk_NettAllSparkline.Name = "Chk_NettAllSparkline"
        Me.Chk_NettAllSparkline.Size = New System.Drawing.Size(75, 17)
        Me.Chk_NettAllSparkline.TabIndex = 174
        Me.Chk_NettAllSparkline.Text = "Sparklines"
        Me.Chk_NettAllSparkline.UseVisualStyleBackColor = True
        '
        'Chk_PercAllSparkline
        '
        Me.Chk_PercAllSparkline.AutoSize = True
        Me.Chk_PercAllSparkline.Location = New System.Drawing.Point(204, 53)
        Me.Chk_PercAllSparkline.Name = "Chk_PercAllSparkline"
        Me.Chk_PercAllSparkline.Size = New System.Drawing.Size(75, 17)
        Me.Chk_PercAllSparkline.TabIndex = 173
        Me.Chk_PercAllSparkline.Text = "Sparklines"
        Me.Chk_PercAllSparkline.UseVisualStyleBackColor = True
        '
        'Chlb_EM_StockItem
        '
        Me.Chlb_EM_StockItem.CheckOnClick = True
        Me.Chlb_EM_StockItem.FormattingEnabled = True
        Me.Chlb_EM_StockItem.HorizontalScrollbar = True
        Me.Chlb_EM_StockItem.Location = New System.Drawing.Point(76, 120)
        Me.Chlb_EM_StockItem.Name = "Chlb_EM_StockItem"
        Me.Chlb_EM_StockItem.Size = New System.Drawing.Size(46, 19)
        Me.Chlb_EM_StockItem.TabIndex = 213
        Me.Chlb_EM_StockItem.Visible = False
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "Trans_Debit"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "Op_Debit"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(128, 88)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(16, 20)
        Me.Txt_EndingPeriod.TabIndex = 134
        Me.Txt_EndingPeriod.Visible = False
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(70, 89)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(32, 19)
        Me.DGV_LedVch_Summary.TabIndex = 154
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 350
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 350
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "CorrLedgerName"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Primary_Group"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn103
        '
        Me.DataGridViewTextBoxColumn103.HeaderText = "CB_Credit"
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        Me.DataGridViewTextBoxColumn103.ReadOnly = True
        '
        'DataGridViewTextBoxColumn102
        '
        Me.DataGridViewTextBoxColumn102.HeaderText = "CB_Debit"
        Me.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102"
        Me.DataGridViewTextBoxColumn102.ReadOnly = True
        '
        'Perc_Credit
        '
        Me.Perc_Credit.HeaderText = "Perc_Credit"
        Me.Perc_Credit.Name = "Perc_Credit"
        Me.Perc_Credit.ReadOnly = True
        '
        'DataGridViewTextBoxColumn101
        '
        Me.DataGridViewTextBoxColumn101.HeaderText = "Perc_Debit"
        Me.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101"
        Me.DataGridViewTextBoxColumn101.ReadOnly = True
        '
        'DataGridViewTextBoxColumn100
        '
        Me.DataGridViewTextBoxColumn100.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100"
        Me.DataGridViewTextBoxColumn100.ReadOnly = True
        Me.DataGridViewTextBoxColumn100.Width = 150
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(105, 88)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(19, 20)
        Me.Txt_StartingPeriod.TabIndex = 133
        Me.Txt_StartingPeriod.Visible = False
        '
        'Chlb_EM_Ledgers
        '
        Me.Chlb_EM_Ledgers.CheckOnClick = True
        Me.Chlb_EM_Ledgers.FormattingEnabled = True
        Me.Chlb_EM_Ledgers.HorizontalScrollbar = True
        Me.Chlb_EM_Ledgers.Location = New System.Drawing.Point(6, 89)
        Me.Chlb_EM_Ledgers.Name = "Chlb_EM_Ledgers"
        Me.Chlb_EM_Ledgers.Size = New System.Drawing.Size(24, 19)
        Me.Chlb_EM_Ledgers.TabIndex = 63
        Me.Chlb_EM_Ledgers.Visible = False
        '
        'DataGridViewTextBoxColumn99
        '
        Me.DataGridViewTextBoxColumn99.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        Me.DataGridViewTextBoxColumn99.ReadOnly = True
        Me.DataGridViewTextBoxColumn99.Width = 350
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn101, Me.Perc_Credit, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(105, 66)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(32, 19)
        Me.DGV_ExtractMonthly.TabIndex = 181
        Me.DGV_ExtractMonthly.Visible = False
        '
        'DataGridViewTextBoxColumn98
        '
        Me.DataGridViewTextBoxColumn98.HeaderText = "Month"
        Me.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98"
        Me.DataGridViewTextBoxColumn98.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Op_Credit"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'Dgv_TBLedgersWithGroups
        '
        Me.Dgv_TBLedgersWithGroups.AllowUserToAddRows = False
        Me.Dgv_TBLedgersWithGroups.AllowUserToDeleteRows = False
        Me.Dgv_TBLedgersWithGroups.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_TBLedgersWithGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_TBLedgersWithGroups.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.Column1, Me.DataGridViewTextBoxColumn4, Me.Column4, Me.Column10, Me.DataGridViewTextBoxColumn5, Me.Column11, Me.Column8, Me.Column9})
        Me.Dgv_TBLedgersWithGroups.Location = New System.Drawing.Point(70, 66)
        Me.Dgv_TBLedgersWithGroups.Name = "Dgv_TBLedgersWithGroups"
        Me.Dgv_TBLedgersWithGroups.ReadOnly = True
        Me.Dgv_TBLedgersWithGroups.Size = New System.Drawing.Size(32, 19)
        Me.Dgv_TBLedgersWithGroups.TabIndex = 162
        Me.Dgv_TBLedgersWithGroups.Visible = False
        '
        'Column10
        '
        Me.Column10.HeaderText = "Trans_Dr_Perc"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "Trans_Cr_Perc"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "Cls_Debit"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "Cls_Credit"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox1.Controls.Add(Me.DGV_LedVch_Summary)
        Me.GroupBox1.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox1.Controls.Add(Me.Chlb_EM_Ledgers)
        Me.GroupBox1.Controls.Add(Me.DGV_ExtractMonthly)
        Me.GroupBox1.Controls.Add(Me.Dgv_TBLedgersWithGroups)
        Me.GroupBox1.Controls.Add(Me.Grp_CustomPeriod)
        Me.GroupBox1.Controls.Add(Me.Chk_SelectLedger)
        Me.GroupBox1.Controls.Add(Me.lb_ArrangeSheets)
        Me.GroupBox1.Controls.Add(Me.DGV_LedVch_Summary1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.RTxt_XML1)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Chk_SelectLedger1)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(603, 110)
        Me.GroupBox1.TabIndex = 203
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'Grp_CustomPeriod
        '
        Me.Grp_CustomPeriod.Controls.Add(Me.Label1)
        Me.Grp_CustomPeriod.Controls.Add(Me.Dtp_EndDate)
        Me.Grp_CustomPeriod.Controls.Add(Me.Dtp_StartDate)
        Me.Grp_CustomPeriod.Controls.Add(Me.Label6)
        Me.Grp_CustomPeriod.Location = New System.Drawing.Point(235, 40)
        Me.Grp_CustomPeriod.Name = "Grp_CustomPeriod"
        Me.Grp_CustomPeriod.Size = New System.Drawing.Size(317, 66)
        Me.Grp_CustomPeriod.TabIndex = 64
        Me.Grp_CustomPeriod.TabStop = False
        Me.Grp_CustomPeriod.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(123, 38)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(164, 20)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(123, 13)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(164, 20)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(6, 65)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(24, 19)
        Me.Chk_SelectLedger.TabIndex = 161
        Me.Chk_SelectLedger.Visible = False
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(6, 42)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(24, 17)
        Me.lb_ArrangeSheets.TabIndex = 63
        Me.lb_ArrangeSheets.Visible = False
        '
        'DGV_LedVch_Summary1
        '
        Me.DGV_LedVch_Summary1.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary1.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn31, Me.Column7, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.Column3})
        Me.DGV_LedVch_Summary1.Location = New System.Drawing.Point(105, 43)
        Me.DGV_LedVch_Summary1.Name = "DGV_LedVch_Summary1"
        Me.DGV_LedVch_Summary1.ReadOnly = True
        Me.DGV_LedVch_Summary1.Size = New System.Drawing.Size(32, 17)
        Me.DGV_LedVch_Summary1.TabIndex = 160
        Me.DGV_LedVch_Summary1.Visible = False
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 350
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 350
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "Vch Number"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Narration"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(27, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "STEP 1:"
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(70, 42)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(32, 19)
        Me.RTxt_XML1.TabIndex = 159
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(90, 18)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(100, 17)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(34, 42)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(32, 19)
        Me.Chk_SelectLedger1.TabIndex = 158
        Me.Chk_SelectLedger1.Visible = False
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(234, 18)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'VchNo
        '
        Me.VchNo.HeaderText = "VchNo"
        Me.VchNo.Name = "VchNo"
        Me.VchNo.ReadOnly = True
        '
        'VchType
        '
        Me.VchType.HeaderText = "VchType"
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Date"
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Column2, Me.VchType, Me.VchNo, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(342, 118)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.Size = New System.Drawing.Size(32, 19)
        Me.DGV_Display.TabIndex = 210
        Me.DGV_Display.Visible = False
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Frm_MonthlySummaries
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 371)
        Me.Controls.Add(Me.DGV_LedVch_Summary_2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Chlb_Columnar)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.DGV_ExtractMonthly_Inv)
        Me.Controls.Add(Me.Grp_Sparkline)
        Me.Controls.Add(Me.Grp_MonthlySummary)
        Me.Controls.Add(Me.Chlb_EM_StockItem)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DGV_Display)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_MonthlySummaries"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Monthly Summaries"
        CType(Me.DGV_LedVch_Summary_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly_Inv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Sparkline.ResumeLayout(False)
        Me.Grp_Sparkline.PerformLayout()
        Me.Grp_MonthlySummary.ResumeLayout(False)
        Me.Grp_MonthlySummary.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_TBLedgersWithGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_CustomPeriod.ResumeLayout(False)
        Me.Grp_CustomPeriod.PerformLayout()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
