Partial Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_AuditSummarise_Report))
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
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
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Chlb_EM_Ledgers = New System.Windows.Forms.CheckedListBox()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_TBLedgersWithGroups = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_CustomPeriod = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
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
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Chk_TS_MVF = New System.Windows.Forms.CheckBox()
        Me.Chk_TransactionSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_SummaryofBalances = New System.Windows.Forms.CheckBox()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Chk_TB_LedgersWithGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpLedgerVoucherColumnar = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseLedgerVoucherSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_LedgerVoucherSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chlb_Columnar = New System.Windows.Forms.CheckedListBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DGV_LedVch_Summary_2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chlb_EM_StockItem = New System.Windows.Forms.CheckedListBox()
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
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_TBLedgersWithGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_CustomPeriod.SuspendLayout()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly_Inv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.GroupBox1.Location = New System.Drawing.Point(7, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(603, 110)
        Me.GroupBox1.TabIndex = 57
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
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
        'DataGridViewTextBoxColumn99
        '
        Me.DataGridViewTextBoxColumn99.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        Me.DataGridViewTextBoxColumn99.ReadOnly = True
        Me.DataGridViewTextBoxColumn99.Width = 350
        '
        'DataGridViewTextBoxColumn100
        '
        Me.DataGridViewTextBoxColumn100.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100"
        Me.DataGridViewTextBoxColumn100.ReadOnly = True
        Me.DataGridViewTextBoxColumn100.Width = 150
        '
        'DataGridViewTextBoxColumn101
        '
        Me.DataGridViewTextBoxColumn101.HeaderText = "Perc_Debit"
        Me.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101"
        Me.DataGridViewTextBoxColumn101.ReadOnly = True
        '
        'Perc_Credit
        '
        Me.Perc_Credit.HeaderText = "Perc_Credit"
        Me.Perc_Credit.Name = "Perc_Credit"
        Me.Perc_Credit.ReadOnly = True
        '
        'DataGridViewTextBoxColumn102
        '
        Me.DataGridViewTextBoxColumn102.HeaderText = "CB_Debit"
        Me.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102"
        Me.DataGridViewTextBoxColumn102.ReadOnly = True
        '
        'DataGridViewTextBoxColumn103
        '
        Me.DataGridViewTextBoxColumn103.HeaderText = "CB_Credit"
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        Me.DataGridViewTextBoxColumn103.ReadOnly = True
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
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Primary_Group"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "Op_Debit"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Op_Credit"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "Trans_Debit"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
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
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Column2, Me.VchType, Me.VchNo, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(342, 121)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.Size = New System.Drawing.Size(32, 19)
        Me.DGV_Display.TabIndex = 72
        Me.DGV_Display.Visible = False
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Date"
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'VchType
        '
        Me.VchType.HeaderText = "VchType"
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        '
        'VchNo
        '
        Me.VchNo.HeaderText = "VchNo"
        Me.VchNo.Name = "VchNo"
        Me.VchNo.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(110, 250)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 56
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(4, 273)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Help.TabIndex = 55
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(535, 273)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Cancel.TabIndex = 54
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(85, 273)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 25)
        Me.Btn_QuickTip.TabIndex = 60
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(208, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "STEP 2:"
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(4, 250)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 58
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(454, 273)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 25)
        Me.Btn_OK.TabIndex = 53
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Chk_TS_MVF
        '
        Me.Chk_TS_MVF.AutoSize = True
        Me.Chk_TS_MVF.Enabled = False
        Me.Chk_TS_MVF.Location = New System.Drawing.Point(522, 25)
        Me.Chk_TS_MVF.Name = "Chk_TS_MVF"
        Me.Chk_TS_MVF.Size = New System.Drawing.Size(48, 17)
        Me.Chk_TS_MVF.TabIndex = 6
        Me.Chk_TS_MVF.Text = "MVF"
        Me.Chk_TS_MVF.UseVisualStyleBackColor = True
        '
        'Chk_TransactionSummary
        '
        Me.Chk_TransactionSummary.AutoSize = True
        Me.Chk_TransactionSummary.Location = New System.Drawing.Point(292, 25)
        Me.Chk_TransactionSummary.Name = "Chk_TransactionSummary"
        Me.Chk_TransactionSummary.Size = New System.Drawing.Size(202, 17)
        Me.Chk_TransactionSummary.TabIndex = 5
        Me.Chk_TransactionSummary.Text = "Summary of Transactions with Details"
        Me.Chk_TransactionSummary.UseVisualStyleBackColor = True
        '
        'Chk_SummaryofBalances
        '
        Me.Chk_SummaryofBalances.AutoSize = True
        Me.Chk_SummaryofBalances.Location = New System.Drawing.Point(8, 25)
        Me.Chk_SummaryofBalances.Name = "Chk_SummaryofBalances"
        Me.Chk_SummaryofBalances.Size = New System.Drawing.Size(128, 17)
        Me.Chk_SummaryofBalances.TabIndex = 0
        Me.Chk_SummaryofBalances.Text = "Summary of Balances"
        Me.Chk_SummaryofBalances.UseVisualStyleBackColor = True
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TB_LedgersWithGroup)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpLedgerVoucherColumnar)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseLedgerVoucherSummary)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LedgerVoucherSummary)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TS_MVF)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransactionSummary)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SummaryofBalances)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(4, 142)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(606, 102)
        Me.Grp_Verf_Chrt_AC.TabIndex = 52
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "Ledger Summaries :"
        '
        'Chk_TB_LedgersWithGroup
        '
        Me.Chk_TB_LedgersWithGroup.AutoSize = True
        Me.Chk_TB_LedgersWithGroup.Location = New System.Drawing.Point(292, 77)
        Me.Chk_TB_LedgersWithGroup.Name = "Chk_TB_LedgersWithGroup"
        Me.Chk_TB_LedgersWithGroup.Size = New System.Drawing.Size(146, 17)
        Me.Chk_TB_LedgersWithGroup.TabIndex = 166
        Me.Chk_TB_LedgersWithGroup.Text = "TB - Ledgers with Groups"
        Me.Chk_TB_LedgersWithGroup.UseVisualStyleBackColor = True
        '
        'Chk_ExpLedgerVoucherColumnar
        '
        Me.Chk_ExpLedgerVoucherColumnar.AutoSize = True
        Me.Chk_ExpLedgerVoucherColumnar.Location = New System.Drawing.Point(8, 77)
        Me.Chk_ExpLedgerVoucherColumnar.Name = "Chk_ExpLedgerVoucherColumnar"
        Me.Chk_ExpLedgerVoucherColumnar.Size = New System.Drawing.Size(262, 17)
        Me.Chk_ExpLedgerVoucherColumnar.TabIndex = 163
        Me.Chk_ExpLedgerVoucherColumnar.Text = "Summary of Ledger Vouchers - Expense Columnar"
        Me.Chk_ExpLedgerVoucherColumnar.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseLedgerVoucherSummary
        '
        Me.Chk_ExpenseLedgerVoucherSummary.AutoSize = True
        Me.Chk_ExpenseLedgerVoucherSummary.Location = New System.Drawing.Point(292, 51)
        Me.Chk_ExpenseLedgerVoucherSummary.Name = "Chk_ExpenseLedgerVoucherSummary"
        Me.Chk_ExpenseLedgerVoucherSummary.Size = New System.Drawing.Size(277, 17)
        Me.Chk_ExpenseLedgerVoucherSummary.TabIndex = 162
        Me.Chk_ExpenseLedgerVoucherSummary.Text = "Summary of Ledger Vouchers with Details - Expenses"
        Me.Chk_ExpenseLedgerVoucherSummary.UseVisualStyleBackColor = True
        '
        'Chk_LedgerVoucherSummary
        '
        Me.Chk_LedgerVoucherSummary.AutoSize = True
        Me.Chk_LedgerVoucherSummary.Location = New System.Drawing.Point(8, 51)
        Me.Chk_LedgerVoucherSummary.Name = "Chk_LedgerVoucherSummary"
        Me.Chk_LedgerVoucherSummary.Size = New System.Drawing.Size(242, 17)
        Me.Chk_LedgerVoucherSummary.TabIndex = 7
        Me.Chk_LedgerVoucherSummary.Text = "Summary of Ledger Vouchers with Details - All"
        Me.Chk_LedgerVoucherSummary.UseVisualStyleBackColor = True
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Checked = True
        Me.Chk_PrimaryGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(521, 250)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(89, 17)
        Me.Chk_PrimaryGroup.TabIndex = 62
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Checked = True
        Me.Chk_Parent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent.Location = New System.Drawing.Point(453, 250)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Parent.TabIndex = 61
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chlb_Columnar
        '
        Me.Chlb_Columnar.CheckOnClick = True
        Me.Chlb_Columnar.FormattingEnabled = True
        Me.Chlb_Columnar.HorizontalScrollbar = True
        Me.Chlb_Columnar.Location = New System.Drawing.Point(42, 97)
        Me.Chlb_Columnar.Name = "Chlb_Columnar"
        Me.Chlb_Columnar.Size = New System.Drawing.Size(32, 19)
        Me.Chlb_Columnar.TabIndex = 63
        Me.Chlb_Columnar.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(130, 124)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(25, 17)
        Me.DataGridView1.TabIndex = 174
        Me.DataGridView1.Visible = False
        '
        'DGV_LedVch_Summary_2
        '
        Me.DGV_LedVch_Summary_2.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary_2.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary_2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary_2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13})
        Me.DGV_LedVch_Summary_2.Location = New System.Drawing.Point(159, 124)
        Me.DGV_LedVch_Summary_2.Name = "DGV_LedVch_Summary_2"
        Me.DGV_LedVch_Summary_2.ReadOnly = True
        Me.DGV_LedVch_Summary_2.Size = New System.Drawing.Size(32, 17)
        Me.DGV_LedVch_Summary_2.TabIndex = 175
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
        'Chlb_EM_StockItem
        '
        Me.Chlb_EM_StockItem.CheckOnClick = True
        Me.Chlb_EM_StockItem.FormattingEnabled = True
        Me.Chlb_EM_StockItem.HorizontalScrollbar = True
        Me.Chlb_EM_StockItem.Location = New System.Drawing.Point(76, 123)
        Me.Chlb_EM_StockItem.Name = "Chlb_EM_StockItem"
        Me.Chlb_EM_StockItem.Size = New System.Drawing.Size(46, 19)
        Me.Chlb_EM_StockItem.TabIndex = 176
        Me.Chlb_EM_StockItem.Visible = False
        '
        'DGV_ExtractMonthly_Inv
        '
        Me.DGV_ExtractMonthly_Inv.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly_Inv.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly_Inv.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly_Inv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly_Inv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.Column13, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.Column14, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.Column15, Me.DataGridViewTextBoxColumn20})
        Me.DGV_ExtractMonthly_Inv.Location = New System.Drawing.Point(276, 121)
        Me.DGV_ExtractMonthly_Inv.Name = "DGV_ExtractMonthly_Inv"
        Me.DGV_ExtractMonthly_Inv.ReadOnly = True
        Me.DGV_ExtractMonthly_Inv.Size = New System.Drawing.Size(58, 24)
        Me.DGV_ExtractMonthly_Inv.TabIndex = 195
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
        'Frm_AuditSummarise_Report
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 301)
        Me.Controls.Add(Me.DGV_ExtractMonthly_Inv)
        Me.Controls.Add(Me.Chlb_EM_StockItem)
        Me.Controls.Add(Me.DGV_LedVch_Summary_2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Chlb_Columnar)
        Me.Controls.Add(Me.DGV_Display)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_AuditSummarise_Report"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ledger Summaries"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_TBLedgersWithGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_CustomPeriod.ResumeLayout(False)
        Me.Grp_CustomPeriod.PerformLayout()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly_Inv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
