Partial Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Audit_Compliances))
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_DailyBreakup = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectAll4Vchrs = New System.Windows.Forms.CheckBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Parent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.DGV_ListOfLedgers = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.Column77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DGV_DisplayInvTransactions = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_PrepaidExpBillWise = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Deletion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClBal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_YearBegin = New System.Windows.Forms.TextBox()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Chk_TransInSuspenseAcsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInSuspenseAcs = New System.Windows.Forms.CheckBox()
        Me.Chk_ListOfRelationTypeTransactionsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ListOfRelationTypeTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_NegativeBalanceInCashAcsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_NegativeBalanceInCashAcs = New System.Windows.Forms.CheckBox()
        Me.Chk_NegativeStockVch = New System.Windows.Forms.CheckBox()
        Me.Chk_NegativeStock = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_NegativeLedgersVch = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_NegativeLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpenses_BillWiseVch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInDutiesTaxesAcsDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeVchwithGSTVch = New System.Windows.Forms.CheckBox()
        Me.Chk_TDSLiabilityDuringYearVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchwithoutTDSVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchWithGSTVch = New System.Windows.Forms.CheckBox()
        Me.Chk_SellerWithoutGSTNoVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchwithTDSVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CustomerWithoutGSTNoVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchWithoutGSTVch = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeVchwithoutGSTVch = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTLiabilityDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeVchwithGST = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpenses_BillWise = New System.Windows.Forms.CheckBox()
        Me.Chk_CusSupWithDupGSTNoVch = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Chk_ExpenseVchWithoutGST = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchWithGST = New System.Windows.Forms.CheckBox()
        Me.Chk_SellerWithoutGSTNo = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTLiabilityDuringYearVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CustomerWithoutGSTNo = New System.Windows.Forms.CheckBox()
        Me.Chk_TDSLiabilityDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeVchwithoutGST = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchwithTDS = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchwithoutTDS = New System.Windows.Forms.CheckBox()
        Me.Chk_CusSupWithDupGSTNo = New System.Windows.Forms.CheckBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DGV_NegativeLedgers = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_NegativeStock = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_ResultsWithLedgers = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn96 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn97 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn104 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn105 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn106 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn107 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_PrepaidExpBillWise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_NegativeLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_NegativeStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_ResultsWithLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(521, 437)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(57, 23)
        Me.DGV_ExtractMonthly.TabIndex = 260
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
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.CorrLedgerName, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(473, 468)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(53, 21)
        Me.DGV_LedVch_Summary.TabIndex = 259
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn34.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 350
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
        '
        'CorrLedgerName
        '
        Me.CorrLedgerName.HeaderText = "CorrLedgerName"
        Me.CorrLedgerName.MinimumWidth = 6
        Me.CorrLedgerName.Name = "CorrLedgerName"
        Me.CorrLedgerName.ReadOnly = True
        Me.CorrLedgerName.Width = 125
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 125
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 125
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn48.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.Width = 125
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Rb_DailyBreakup)
        Me.GroupBox3.Controls.Add(Me.Rb_Ledgers)
        Me.GroupBox3.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 89)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(905, 54)
        Me.GroupBox3.TabIndex = 257
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Vouchers / Balances :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(95, 23)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 16)
        Me.Label2.TabIndex = 237
        Me.Label2.Text = "(Optional)"
        '
        'Rb_DailyBreakup
        '
        Me.Rb_DailyBreakup.AutoSize = True
        Me.Rb_DailyBreakup.Location = New System.Drawing.Point(580, 21)
        Me.Rb_DailyBreakup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DailyBreakup.Name = "Rb_DailyBreakup"
        Me.Rb_DailyBreakup.Size = New System.Drawing.Size(144, 20)
        Me.Rb_DailyBreakup.TabIndex = 231
        Me.Rb_DailyBreakup.Text = "Daily Breakup (Bal)"
        Me.Rb_DailyBreakup.UseVisualStyleBackColor = True
        '
        'Rb_Ledgers
        '
        Me.Rb_Ledgers.AutoSize = True
        Me.Rb_Ledgers.Location = New System.Drawing.Point(372, 21)
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledgers.Name = "Rb_Ledgers"
        Me.Rb_Ledgers.Size = New System.Drawing.Size(131, 20)
        Me.Rb_Ledgers.TabIndex = 1
        Me.Rb_Ledgers.Text = "Ledger Vouchers"
        Me.Rb_Ledgers.UseVisualStyleBackColor = True
        '
        'Rb_Vouchers
        '
        Me.Rb_Vouchers.AutoSize = True
        Me.Rb_Vouchers.Location = New System.Drawing.Point(175, 21)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(123, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.Text = "Trans Vouchers"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll4Vchrs
        '
        Me.Chk_SelectAll4Vchrs.AutoSize = True
        Me.Chk_SelectAll4Vchrs.Enabled = False
        Me.Chk_SelectAll4Vchrs.Location = New System.Drawing.Point(244, 437)
        Me.Chk_SelectAll4Vchrs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll4Vchrs.Name = "Chk_SelectAll4Vchrs"
        Me.Chk_SelectAll4Vchrs.Size = New System.Drawing.Size(163, 20)
        Me.Chk_SelectAll4Vchrs.TabIndex = 254
        Me.Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        Me.Chk_SelectAll4Vchrs.UseVisualStyleBackColor = True
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.Parent, Me.PrimaryGroup})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(493, 437)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(57, 23)
        Me.DGV_DisplayExt.TabIndex = 250
        Me.DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 125
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn40.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.Width = 125
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn41.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.Width = 125
        '
        'Parent
        '
        Me.Parent.HeaderText = "Parent"
        Me.Parent.MinimumWidth = 6
        Me.Parent.Name = "Parent"
        Me.Parent.ReadOnly = True
        Me.Parent.Width = 125
        '
        'PrimaryGroup
        '
        Me.PrimaryGroup.HeaderText = "PrimaryGroup"
        Me.PrimaryGroup.MinimumWidth = 6
        Me.PrimaryGroup.Name = "PrimaryGroup"
        Me.PrimaryGroup.ReadOnly = True
        Me.PrimaryGroup.Width = 125
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(452, 437)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 24)
        Me.RTxt_XML.TabIndex = 258
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(415, 468)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(67, 21)
        Me.Dgv_NoRecordLedger.TabIndex = 253
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(248, 468)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod1.TabIndex = 255
        Me.Txt_StartingPeriod1.Visible = False
        '
        'DGV_ListOfLedgers
        '
        Me.DGV_ListOfLedgers.AllowUserToAddRows = False
        Me.DGV_ListOfLedgers.AllowUserToDeleteRows = False
        Me.DGV_ListOfLedgers.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ListOfLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ListOfLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39, Me.Column40, Me.Column41, Me.Column42, Me.Column43, Me.Column44, Me.Column45, Me.Column46, Me.Column47, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.Column75, Me.Column77, Me.Column82, Me.Column83, Me.Column84})
        Me.DGV_ListOfLedgers.Location = New System.Drawing.Point(355, 468)
        Me.DGV_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ListOfLedgers.Name = "DGV_ListOfLedgers"
        Me.DGV_ListOfLedgers.ReadOnly = True
        Me.DGV_ListOfLedgers.RowHeadersWidth = 51
        Me.DGV_ListOfLedgers.Size = New System.Drawing.Size(67, 21)
        Me.DGV_ListOfLedgers.TabIndex = 251
        Me.DGV_ListOfLedgers.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 125
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 125
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn43.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.Width = 125
        '
        'Column32
        '
        Me.Column32.HeaderText = "Category1"
        Me.Column32.MinimumWidth = 6
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        Me.Column32.Width = 125
        '
        'Column33
        '
        Me.Column33.HeaderText = "CostCentre1"
        Me.Column33.MinimumWidth = 6
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        Me.Column33.Width = 125
        '
        'Column34
        '
        Me.Column34.HeaderText = "Debit1"
        Me.Column34.MinimumWidth = 6
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        Me.Column34.Width = 125
        '
        'Column35
        '
        Me.Column35.HeaderText = "Credit1"
        Me.Column35.MinimumWidth = 6
        Me.Column35.Name = "Column35"
        Me.Column35.ReadOnly = True
        Me.Column35.Width = 125
        '
        'Column36
        '
        Me.Column36.HeaderText = "Category2"
        Me.Column36.MinimumWidth = 6
        Me.Column36.Name = "Column36"
        Me.Column36.ReadOnly = True
        Me.Column36.Width = 125
        '
        'Column37
        '
        Me.Column37.HeaderText = "CostCentre2"
        Me.Column37.MinimumWidth = 6
        Me.Column37.Name = "Column37"
        Me.Column37.ReadOnly = True
        Me.Column37.Width = 125
        '
        'Column38
        '
        Me.Column38.HeaderText = "Debit2"
        Me.Column38.MinimumWidth = 6
        Me.Column38.Name = "Column38"
        Me.Column38.ReadOnly = True
        Me.Column38.Width = 125
        '
        'Column39
        '
        Me.Column39.HeaderText = "Credit2"
        Me.Column39.MinimumWidth = 6
        Me.Column39.Name = "Column39"
        Me.Column39.ReadOnly = True
        Me.Column39.Width = 125
        '
        'Column40
        '
        Me.Column40.HeaderText = "Category3"
        Me.Column40.MinimumWidth = 6
        Me.Column40.Name = "Column40"
        Me.Column40.ReadOnly = True
        Me.Column40.Width = 125
        '
        'Column41
        '
        Me.Column41.HeaderText = "CostCentre3"
        Me.Column41.MinimumWidth = 6
        Me.Column41.Name = "Column41"
        Me.Column41.ReadOnly = True
        Me.Column41.Width = 125
        '
        'Column42
        '
        Me.Column42.HeaderText = "Debit3"
        Me.Column42.MinimumWidth = 6
        Me.Column42.Name = "Column42"
        Me.Column42.ReadOnly = True
        Me.Column42.Width = 125
        '
        'Column43
        '
        Me.Column43.HeaderText = "Credit3"
        Me.Column43.MinimumWidth = 6
        Me.Column43.Name = "Column43"
        Me.Column43.ReadOnly = True
        Me.Column43.Width = 125
        '
        'Column44
        '
        Me.Column44.HeaderText = "Category4"
        Me.Column44.MinimumWidth = 6
        Me.Column44.Name = "Column44"
        Me.Column44.ReadOnly = True
        Me.Column44.Width = 125
        '
        'Column45
        '
        Me.Column45.HeaderText = "CostCentre4"
        Me.Column45.MinimumWidth = 6
        Me.Column45.Name = "Column45"
        Me.Column45.ReadOnly = True
        Me.Column45.Width = 125
        '
        'Column46
        '
        Me.Column46.HeaderText = "Debit4"
        Me.Column46.MinimumWidth = 6
        Me.Column46.Name = "Column46"
        Me.Column46.ReadOnly = True
        Me.Column46.Width = 125
        '
        'Column47
        '
        Me.Column47.HeaderText = "Credit4"
        Me.Column47.MinimumWidth = 6
        Me.Column47.Name = "Column47"
        Me.Column47.ReadOnly = True
        Me.Column47.Width = 125
        '
        'Column48
        '
        Me.Column48.HeaderText = "Category5"
        Me.Column48.MinimumWidth = 6
        Me.Column48.Name = "Column48"
        Me.Column48.ReadOnly = True
        Me.Column48.Width = 125
        '
        'Column49
        '
        Me.Column49.HeaderText = "CostCentre5"
        Me.Column49.MinimumWidth = 6
        Me.Column49.Name = "Column49"
        Me.Column49.ReadOnly = True
        Me.Column49.Width = 125
        '
        'Column50
        '
        Me.Column50.HeaderText = "Debit5"
        Me.Column50.MinimumWidth = 6
        Me.Column50.Name = "Column50"
        Me.Column50.ReadOnly = True
        Me.Column50.Width = 125
        '
        'Column51
        '
        Me.Column51.HeaderText = "Credit5"
        Me.Column51.MinimumWidth = 6
        Me.Column51.Name = "Column51"
        Me.Column51.ReadOnly = True
        Me.Column51.Width = 125
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn54.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.Width = 125
        '
        'Column75
        '
        Me.Column75.HeaderText = "Trans_Type"
        Me.Column75.MinimumWidth = 6
        Me.Column75.Name = "Column75"
        Me.Column75.ReadOnly = True
        Me.Column75.Width = 125
        '
        'Column77
        '
        Me.Column77.HeaderText = "Ledgerwise_Narration"
        Me.Column77.MinimumWidth = 6
        Me.Column77.Name = "Column77"
        Me.Column77.ReadOnly = True
        Me.Column77.Width = 125
        '
        'Column82
        '
        Me.Column82.HeaderText = "ReferenceNo"
        Me.Column82.MinimumWidth = 6
        Me.Column82.Name = "Column82"
        Me.Column82.ReadOnly = True
        Me.Column82.Width = 125
        '
        'Column83
        '
        Me.Column83.HeaderText = "InstrumentNo"
        Me.Column83.MinimumWidth = 6
        Me.Column83.Name = "Column83"
        Me.Column83.ReadOnly = True
        Me.Column83.Width = 125
        '
        'Column84
        '
        Me.Column84.HeaderText = "Entered_By"
        Me.Column84.MinimumWidth = 6
        Me.Column84.Name = "Column84"
        Me.Column84.ReadOnly = True
        Me.Column84.Width = 125
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(551, 468)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(59, 21)
        Me.Chk_ListOfLedgers.TabIndex = 252
        Me.Chk_ListOfLedgers.Visible = False
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(588, 468)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(59, 21)
        Me.Chk_SelectLedger.TabIndex = 248
        Me.Chk_SelectLedger.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(229, 468)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_EndingPeriod1.TabIndex = 256
        Me.Txt_EndingPeriod1.Visible = False
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(295, 468)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(67, 21)
        Me.DGV_Display.TabIndex = 249
        Me.DGV_Display.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(776, 436)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 246
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Location = New System.Drawing.Point(679, 436)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 245
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(117, 465)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 244
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(523, 468)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(56, 20)
        Me.lb_ArrangeSheets.TabIndex = 247
        Me.lb_ArrangeSheets.Visible = False
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(13, 437)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 243
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(137, 437)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 241
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(9, 465)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 240
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(813, 464)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 239
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(704, 465)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 31)
        Me.Btn_OK.TabIndex = 238
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DGV_DisplayInvTransactions)
        Me.GroupBox1.Controls.Add(Me.DGV_PrepaidExpBillWise)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(905, 71)
        Me.GroupBox1.TabIndex = 242
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'DGV_DisplayInvTransactions
        '
        Me.DGV_DisplayInvTransactions.AllowUserToAddRows = False
        Me.DGV_DisplayInvTransactions.AllowUserToDeleteRows = False
        Me.DGV_DisplayInvTransactions.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayInvTransactions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayInvTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn70, Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.Column16, Me.Column17, Me.Column18, Me.Column19, Me.Column20, Me.Column21, Me.Column22})
        Me.DGV_DisplayInvTransactions.Location = New System.Drawing.Point(97, 27)
        Me.DGV_DisplayInvTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayInvTransactions.Name = "DGV_DisplayInvTransactions"
        Me.DGV_DisplayInvTransactions.ReadOnly = True
        Me.DGV_DisplayInvTransactions.RowHeadersWidth = 51
        Me.DGV_DisplayInvTransactions.Size = New System.Drawing.Size(67, 21)
        Me.DGV_DisplayInvTransactions.TabIndex = 296
        Me.DGV_DisplayInvTransactions.Visible = False
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 350
        '
        'DataGridViewTextBoxColumn70
        '
        Me.DataGridViewTextBoxColumn70.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn70.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn70.ReadOnly = True
        Me.DataGridViewTextBoxColumn70.Width = 150
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "Inwards_Qty"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "Inwards_Rate"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.ReadOnly = True
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'Column16
        '
        Me.Column16.HeaderText = "Inwards_Value"
        Me.Column16.MinimumWidth = 6
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Width = 125
        '
        'Column17
        '
        Me.Column17.HeaderText = "Outwards_Qty"
        Me.Column17.MinimumWidth = 6
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.Width = 125
        '
        'Column18
        '
        Me.Column18.HeaderText = "Outwards_Rate"
        Me.Column18.MinimumWidth = 6
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.Width = 125
        '
        'Column19
        '
        Me.Column19.HeaderText = "Outwards_Value"
        Me.Column19.MinimumWidth = 6
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.Width = 125
        '
        'Column20
        '
        Me.Column20.HeaderText = "Cls_Qty"
        Me.Column20.MinimumWidth = 6
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.Width = 125
        '
        'Column21
        '
        Me.Column21.HeaderText = "Cls_Rate"
        Me.Column21.MinimumWidth = 6
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Width = 125
        '
        'Column22
        '
        Me.Column22.HeaderText = "Cls_Value"
        Me.Column22.MinimumWidth = 6
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        Me.Column22.Width = 125
        '
        'DGV_PrepaidExpBillWise
        '
        Me.DGV_PrepaidExpBillWise.AllowUserToAddRows = False
        Me.DGV_PrepaidExpBillWise.AllowUserToDeleteRows = False
        Me.DGV_PrepaidExpBillWise.BackgroundColor = System.Drawing.Color.White
        Me.DGV_PrepaidExpBillWise.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_PrepaidExpBillWise.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.DataGridViewTextBoxColumn7, Me.Deletion, Me.ClBal, Me.Column1})
        Me.DGV_PrepaidExpBillWise.GridColor = System.Drawing.Color.Gray
        Me.DGV_PrepaidExpBillWise.Location = New System.Drawing.Point(21, 27)
        Me.DGV_PrepaidExpBillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_PrepaidExpBillWise.Name = "DGV_PrepaidExpBillWise"
        Me.DGV_PrepaidExpBillWise.ReadOnly = True
        Me.DGV_PrepaidExpBillWise.RowHeadersWidth = 51
        Me.DGV_PrepaidExpBillWise.Size = New System.Drawing.Size(77, 21)
        Me.DGV_PrepaidExpBillWise.TabIndex = 261
        Me.DGV_PrepaidExpBillWise.Visible = False
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Date"
        Me.Col_Date.MinimumWidth = 6
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        Me.Col_Date.Width = 125
        '
        'Col_LedgerName
        '
        Me.Col_LedgerName.HeaderText = "Ref_No"
        Me.Col_LedgerName.MinimumWidth = 6
        Me.Col_LedgerName.Name = "Col_LedgerName"
        Me.Col_LedgerName.ReadOnly = True
        Me.Col_LedgerName.Width = 125
        '
        'Col_VchType
        '
        Me.Col_VchType.HeaderText = "Name"
        Me.Col_VchType.MinimumWidth = 6
        Me.Col_VchType.Name = "Col_VchType"
        Me.Col_VchType.ReadOnly = True
        Me.Col_VchType.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Opening_Amount"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'Deletion
        '
        Me.Deletion.HeaderText = "Pending_Amount"
        Me.Deletion.MinimumWidth = 6
        Me.Deletion.Name = "Deletion"
        Me.Deletion.ReadOnly = True
        Me.Deletion.Width = 125
        '
        'ClBal
        '
        Me.ClBal.HeaderText = "Due_On"
        Me.ClBal.MinimumWidth = 6
        Me.ClBal.Name = "ClBal"
        Me.ClBal.ReadOnly = True
        Me.ClBal.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "OverdueByDays"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(175, 26)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(369, 26)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Txt_YearBegin)
        Me.GroupBox2.Location = New System.Drawing.Point(517, 11)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(289, 52)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 16)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Fin. Year Beginning :"
        '
        'Txt_YearBegin
        '
        Me.Txt_YearBegin.Location = New System.Drawing.Point(172, 16)
        Me.Txt_YearBegin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_YearBegin.MaxLength = 4
        Me.Txt_YearBegin.Name = "Txt_YearBegin"
        Me.Txt_YearBegin.Size = New System.Drawing.Size(105, 22)
        Me.Txt_YearBegin.TabIndex = 29
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInSuspenseAcsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInSuspenseAcs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ListOfRelationTypeTransactionsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ListOfRelationTypeTransactions)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegativeBalanceInCashAcsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegativeBalanceInCashAcs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegativeStockVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegativeStock)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_NegativeLedgersVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_NegativeLedgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInDutiesTaxesAcsDuringYearVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PrepaidExpenses_BillWiseVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInDutiesTaxesAcsDuringYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_IncomeVchwithGSTVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TDSLiabilityDuringYearVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchwithoutTDSVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchWithGSTVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SellerWithoutGSTNoVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchwithTDSVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CustomerWithoutGSTNoVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchWithoutGSTVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_IncomeVchwithoutGSTVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_GSTLiabilityDuringYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_IncomeVchwithGST)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PrepaidExpenses_BillWise)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CusSupWithDupGSTNoVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label6)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label5)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchWithoutGST)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchWithGST)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SellerWithoutGSTNo)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_GSTLiabilityDuringYearVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CustomerWithoutGSTNo)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TDSLiabilityDuringYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_IncomeVchwithoutGST)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchwithTDS)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseVchwithoutTDS)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CusSupWithDupGSTNo)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(9, 151)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(904, 277)
        Me.Grp_Verf_Chrt_AC.TabIndex = 237
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "List of Ledgers :"
        '
        'Chk_TransInSuspenseAcsVch
        '
        Me.Chk_TransInSuspenseAcsVch.AutoSize = True
        Me.Chk_TransInSuspenseAcsVch.Enabled = False
        Me.Chk_TransInSuspenseAcsVch.Location = New System.Drawing.Point(791, 247)
        Me.Chk_TransInSuspenseAcsVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransInSuspenseAcsVch.Name = "Chk_TransInSuspenseAcsVch"
        Me.Chk_TransInSuspenseAcsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInSuspenseAcsVch.TabIndex = 295
        Me.Chk_TransInSuspenseAcsVch.Text = "Vouchers"
        Me.Chk_TransInSuspenseAcsVch.UseVisualStyleBackColor = True
        '
        'Chk_TransInSuspenseAcs
        '
        Me.Chk_TransInSuspenseAcs.AutoSize = True
        Me.Chk_TransInSuspenseAcs.Location = New System.Drawing.Point(449, 247)
        Me.Chk_TransInSuspenseAcs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransInSuspenseAcs.Name = "Chk_TransInSuspenseAcs"
        Me.Chk_TransInSuspenseAcs.Size = New System.Drawing.Size(174, 20)
        Me.Chk_TransInSuspenseAcs.TabIndex = 294
        Me.Chk_TransInSuspenseAcs.Text = "Trans. In Suspense A/cs"
        Me.Chk_TransInSuspenseAcs.UseVisualStyleBackColor = True
        '
        'Chk_ListOfRelationTypeTransactionsVch
        '
        Me.Chk_ListOfRelationTypeTransactionsVch.AutoSize = True
        Me.Chk_ListOfRelationTypeTransactionsVch.Enabled = False
        Me.Chk_ListOfRelationTypeTransactionsVch.Location = New System.Drawing.Point(791, 220)
        Me.Chk_ListOfRelationTypeTransactionsVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ListOfRelationTypeTransactionsVch.Name = "Chk_ListOfRelationTypeTransactionsVch"
        Me.Chk_ListOfRelationTypeTransactionsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ListOfRelationTypeTransactionsVch.TabIndex = 293
        Me.Chk_ListOfRelationTypeTransactionsVch.Text = "Vouchers"
        Me.Chk_ListOfRelationTypeTransactionsVch.UseVisualStyleBackColor = True
        '
        'Chk_ListOfRelationTypeTransactions
        '
        Me.Chk_ListOfRelationTypeTransactions.AutoSize = True
        Me.Chk_ListOfRelationTypeTransactions.Location = New System.Drawing.Point(449, 220)
        Me.Chk_ListOfRelationTypeTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ListOfRelationTypeTransactions.Name = "Chk_ListOfRelationTypeTransactions"
        Me.Chk_ListOfRelationTypeTransactions.Size = New System.Drawing.Size(254, 20)
        Me.Chk_ListOfRelationTypeTransactions.TabIndex = 292
        Me.Chk_ListOfRelationTypeTransactions.Text = "List of RelationType with Transactions"
        Me.Chk_ListOfRelationTypeTransactions.UseVisualStyleBackColor = True
        '
        'Chk_NegativeBalanceInCashAcsVch
        '
        Me.Chk_NegativeBalanceInCashAcsVch.AutoSize = True
        Me.Chk_NegativeBalanceInCashAcsVch.Enabled = False
        Me.Chk_NegativeBalanceInCashAcsVch.Location = New System.Drawing.Point(791, 193)
        Me.Chk_NegativeBalanceInCashAcsVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NegativeBalanceInCashAcsVch.Name = "Chk_NegativeBalanceInCashAcsVch"
        Me.Chk_NegativeBalanceInCashAcsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_NegativeBalanceInCashAcsVch.TabIndex = 291
        Me.Chk_NegativeBalanceInCashAcsVch.Text = "Vouchers"
        Me.Chk_NegativeBalanceInCashAcsVch.UseVisualStyleBackColor = True
        '
        'Chk_NegativeBalanceInCashAcs
        '
        Me.Chk_NegativeBalanceInCashAcs.AutoSize = True
        Me.Chk_NegativeBalanceInCashAcs.Location = New System.Drawing.Point(449, 193)
        Me.Chk_NegativeBalanceInCashAcs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NegativeBalanceInCashAcs.Name = "Chk_NegativeBalanceInCashAcs"
        Me.Chk_NegativeBalanceInCashAcs.Size = New System.Drawing.Size(214, 20)
        Me.Chk_NegativeBalanceInCashAcs.TabIndex = 290
        Me.Chk_NegativeBalanceInCashAcs.Text = "Negative Balance in Cash A/cs"
        Me.Chk_NegativeBalanceInCashAcs.UseVisualStyleBackColor = True
        '
        'Chk_NegativeStockVch
        '
        Me.Chk_NegativeStockVch.AutoSize = True
        Me.Chk_NegativeStockVch.Enabled = False
        Me.Chk_NegativeStockVch.Location = New System.Drawing.Point(791, 166)
        Me.Chk_NegativeStockVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NegativeStockVch.Name = "Chk_NegativeStockVch"
        Me.Chk_NegativeStockVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_NegativeStockVch.TabIndex = 289
        Me.Chk_NegativeStockVch.Text = "Vouchers"
        Me.Chk_NegativeStockVch.UseVisualStyleBackColor = True
        '
        'Chk_NegativeStock
        '
        Me.Chk_NegativeStock.AutoSize = True
        Me.Chk_NegativeStock.Location = New System.Drawing.Point(449, 166)
        Me.Chk_NegativeStock.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NegativeStock.Name = "Chk_NegativeStock"
        Me.Chk_NegativeStock.Size = New System.Drawing.Size(121, 20)
        Me.Chk_NegativeStock.TabIndex = 288
        Me.Chk_NegativeStock.Text = "Negative Stock"
        Me.Chk_NegativeStock.UseVisualStyleBackColor = True
        '
        'Chk_LS_NegativeLedgersVch
        '
        Me.Chk_LS_NegativeLedgersVch.AutoSize = True
        Me.Chk_LS_NegativeLedgersVch.Enabled = False
        Me.Chk_LS_NegativeLedgersVch.Location = New System.Drawing.Point(791, 139)
        Me.Chk_LS_NegativeLedgersVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_NegativeLedgersVch.Name = "Chk_LS_NegativeLedgersVch"
        Me.Chk_LS_NegativeLedgersVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_LS_NegativeLedgersVch.TabIndex = 287
        Me.Chk_LS_NegativeLedgersVch.Text = "Vouchers"
        Me.Chk_LS_NegativeLedgersVch.UseVisualStyleBackColor = True
        '
        'Chk_LS_NegativeLedgers
        '
        Me.Chk_LS_NegativeLedgers.AutoSize = True
        Me.Chk_LS_NegativeLedgers.Location = New System.Drawing.Point(449, 139)
        Me.Chk_LS_NegativeLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_NegativeLedgers.Name = "Chk_LS_NegativeLedgers"
        Me.Chk_LS_NegativeLedgers.Size = New System.Drawing.Size(137, 20)
        Me.Chk_LS_NegativeLedgers.TabIndex = 286
        Me.Chk_LS_NegativeLedgers.Text = "Negative Ledgers"
        Me.Chk_LS_NegativeLedgers.UseVisualStyleBackColor = True
        '
        'Chk_TransInDutiesTaxesAcsDuringYearVch
        '
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.AutoSize = True
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.Enabled = False
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.Location = New System.Drawing.Point(325, 31)
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.Name = "Chk_TransInDutiesTaxesAcsDuringYearVch"
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.TabIndex = 285
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Vouchers"
        Me.Chk_TransInDutiesTaxesAcsDuringYearVch.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpenses_BillWiseVch
        '
        Me.Chk_PrepaidExpenses_BillWiseVch.AutoSize = True
        Me.Chk_PrepaidExpenses_BillWiseVch.Enabled = False
        Me.Chk_PrepaidExpenses_BillWiseVch.Location = New System.Drawing.Point(791, 112)
        Me.Chk_PrepaidExpenses_BillWiseVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrepaidExpenses_BillWiseVch.Name = "Chk_PrepaidExpenses_BillWiseVch"
        Me.Chk_PrepaidExpenses_BillWiseVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_PrepaidExpenses_BillWiseVch.TabIndex = 283
        Me.Chk_PrepaidExpenses_BillWiseVch.Text = "Vouchers"
        Me.Chk_PrepaidExpenses_BillWiseVch.UseVisualStyleBackColor = True
        '
        'Chk_TransInDutiesTaxesAcsDuringYear
        '
        Me.Chk_TransInDutiesTaxesAcsDuringYear.AutoSize = True
        Me.Chk_TransInDutiesTaxesAcsDuringYear.Location = New System.Drawing.Point(15, 31)
        Me.Chk_TransInDutiesTaxesAcsDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransInDutiesTaxesAcsDuringYear.Name = "Chk_TransInDutiesTaxesAcsDuringYear"
        Me.Chk_TransInDutiesTaxesAcsDuringYear.Size = New System.Drawing.Size(272, 20)
        Me.Chk_TransInDutiesTaxesAcsDuringYear.TabIndex = 284
        Me.Chk_TransInDutiesTaxesAcsDuringYear.Text = "Trans. In Duties&&Taxes A/cs During Year"
        Me.Chk_TransInDutiesTaxesAcsDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_IncomeVchwithGSTVch
        '
        Me.Chk_IncomeVchwithGSTVch.AutoSize = True
        Me.Chk_IncomeVchwithGSTVch.Enabled = False
        Me.Chk_IncomeVchwithGSTVch.Location = New System.Drawing.Point(325, 220)
        Me.Chk_IncomeVchwithGSTVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IncomeVchwithGSTVch.Name = "Chk_IncomeVchwithGSTVch"
        Me.Chk_IncomeVchwithGSTVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_IncomeVchwithGSTVch.TabIndex = 277
        Me.Chk_IncomeVchwithGSTVch.Text = "Vouchers"
        Me.Chk_IncomeVchwithGSTVch.UseVisualStyleBackColor = True
        '
        'Chk_TDSLiabilityDuringYearVch
        '
        Me.Chk_TDSLiabilityDuringYearVch.AutoSize = True
        Me.Chk_TDSLiabilityDuringYearVch.Enabled = False
        Me.Chk_TDSLiabilityDuringYearVch.Location = New System.Drawing.Point(325, 85)
        Me.Chk_TDSLiabilityDuringYearVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDSLiabilityDuringYearVch.Name = "Chk_TDSLiabilityDuringYearVch"
        Me.Chk_TDSLiabilityDuringYearVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TDSLiabilityDuringYearVch.TabIndex = 282
        Me.Chk_TDSLiabilityDuringYearVch.Text = "Vouchers"
        Me.Chk_TDSLiabilityDuringYearVch.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchwithoutTDSVch
        '
        Me.Chk_ExpenseVchwithoutTDSVch.AutoSize = True
        Me.Chk_ExpenseVchwithoutTDSVch.Enabled = False
        Me.Chk_ExpenseVchwithoutTDSVch.Location = New System.Drawing.Point(791, 58)
        Me.Chk_ExpenseVchwithoutTDSVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchwithoutTDSVch.Name = "Chk_ExpenseVchwithoutTDSVch"
        Me.Chk_ExpenseVchwithoutTDSVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ExpenseVchwithoutTDSVch.TabIndex = 281
        Me.Chk_ExpenseVchwithoutTDSVch.Text = "Vouchers"
        Me.Chk_ExpenseVchwithoutTDSVch.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchWithGSTVch
        '
        Me.Chk_ExpenseVchWithGSTVch.AutoSize = True
        Me.Chk_ExpenseVchWithGSTVch.Enabled = False
        Me.Chk_ExpenseVchWithGSTVch.Location = New System.Drawing.Point(325, 166)
        Me.Chk_ExpenseVchWithGSTVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchWithGSTVch.Name = "Chk_ExpenseVchWithGSTVch"
        Me.Chk_ExpenseVchWithGSTVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ExpenseVchWithGSTVch.TabIndex = 276
        Me.Chk_ExpenseVchWithGSTVch.Text = "Vouchers"
        Me.Chk_ExpenseVchWithGSTVch.UseVisualStyleBackColor = True
        '
        'Chk_SellerWithoutGSTNoVch
        '
        Me.Chk_SellerWithoutGSTNoVch.AutoSize = True
        Me.Chk_SellerWithoutGSTNoVch.Enabled = False
        Me.Chk_SellerWithoutGSTNoVch.Location = New System.Drawing.Point(325, 139)
        Me.Chk_SellerWithoutGSTNoVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SellerWithoutGSTNoVch.Name = "Chk_SellerWithoutGSTNoVch"
        Me.Chk_SellerWithoutGSTNoVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_SellerWithoutGSTNoVch.TabIndex = 275
        Me.Chk_SellerWithoutGSTNoVch.Text = "Vouchers"
        Me.Chk_SellerWithoutGSTNoVch.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchwithTDSVch
        '
        Me.Chk_ExpenseVchwithTDSVch.AutoSize = True
        Me.Chk_ExpenseVchwithTDSVch.Enabled = False
        Me.Chk_ExpenseVchwithTDSVch.Location = New System.Drawing.Point(791, 31)
        Me.Chk_ExpenseVchwithTDSVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchwithTDSVch.Name = "Chk_ExpenseVchwithTDSVch"
        Me.Chk_ExpenseVchwithTDSVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ExpenseVchwithTDSVch.TabIndex = 280
        Me.Chk_ExpenseVchwithTDSVch.Text = "Vouchers"
        Me.Chk_ExpenseVchwithTDSVch.UseVisualStyleBackColor = True
        '
        'Chk_CustomerWithoutGSTNoVch
        '
        Me.Chk_CustomerWithoutGSTNoVch.AutoSize = True
        Me.Chk_CustomerWithoutGSTNoVch.Enabled = False
        Me.Chk_CustomerWithoutGSTNoVch.Location = New System.Drawing.Point(325, 112)
        Me.Chk_CustomerWithoutGSTNoVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CustomerWithoutGSTNoVch.Name = "Chk_CustomerWithoutGSTNoVch"
        Me.Chk_CustomerWithoutGSTNoVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CustomerWithoutGSTNoVch.TabIndex = 274
        Me.Chk_CustomerWithoutGSTNoVch.Text = "Vouchers"
        Me.Chk_CustomerWithoutGSTNoVch.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchWithoutGSTVch
        '
        Me.Chk_ExpenseVchWithoutGSTVch.AutoSize = True
        Me.Chk_ExpenseVchWithoutGSTVch.Enabled = False
        Me.Chk_ExpenseVchWithoutGSTVch.Location = New System.Drawing.Point(325, 193)
        Me.Chk_ExpenseVchWithoutGSTVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchWithoutGSTVch.Name = "Chk_ExpenseVchWithoutGSTVch"
        Me.Chk_ExpenseVchWithoutGSTVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ExpenseVchWithoutGSTVch.TabIndex = 273
        Me.Chk_ExpenseVchWithoutGSTVch.Text = "Vouchers"
        Me.Chk_ExpenseVchWithoutGSTVch.UseVisualStyleBackColor = True
        '
        'Chk_IncomeVchwithoutGSTVch
        '
        Me.Chk_IncomeVchwithoutGSTVch.AutoSize = True
        Me.Chk_IncomeVchwithoutGSTVch.Enabled = False
        Me.Chk_IncomeVchwithoutGSTVch.Location = New System.Drawing.Point(325, 247)
        Me.Chk_IncomeVchwithoutGSTVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IncomeVchwithoutGSTVch.Name = "Chk_IncomeVchwithoutGSTVch"
        Me.Chk_IncomeVchwithoutGSTVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_IncomeVchwithoutGSTVch.TabIndex = 279
        Me.Chk_IncomeVchwithoutGSTVch.Text = "Vouchers"
        Me.Chk_IncomeVchwithoutGSTVch.UseVisualStyleBackColor = True
        '
        'Chk_GSTLiabilityDuringYear
        '
        Me.Chk_GSTLiabilityDuringYear.AutoSize = True
        Me.Chk_GSTLiabilityDuringYear.Location = New System.Drawing.Point(15, 58)
        Me.Chk_GSTLiabilityDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GSTLiabilityDuringYear.Name = "Chk_GSTLiabilityDuringYear"
        Me.Chk_GSTLiabilityDuringYear.Size = New System.Drawing.Size(215, 20)
        Me.Chk_GSTLiabilityDuringYear.TabIndex = 270
        Me.Chk_GSTLiabilityDuringYear.Text = "Trans. In GST A/cs During Year"
        Me.Chk_GSTLiabilityDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_IncomeVchwithGST
        '
        Me.Chk_IncomeVchwithGST.AutoSize = True
        Me.Chk_IncomeVchwithGST.Location = New System.Drawing.Point(15, 220)
        Me.Chk_IncomeVchwithGST.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IncomeVchwithGST.Name = "Chk_IncomeVchwithGST"
        Me.Chk_IncomeVchwithGST.Size = New System.Drawing.Size(189, 20)
        Me.Chk_IncomeVchwithGST.TabIndex = 269
        Me.Chk_IncomeVchwithGST.Text = "Income Vouchers with GST"
        Me.Chk_IncomeVchwithGST.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpenses_BillWise
        '
        Me.Chk_PrepaidExpenses_BillWise.AutoSize = True
        Me.Chk_PrepaidExpenses_BillWise.Location = New System.Drawing.Point(449, 112)
        Me.Chk_PrepaidExpenses_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrepaidExpenses_BillWise.Name = "Chk_PrepaidExpenses_BillWise"
        Me.Chk_PrepaidExpenses_BillWise.Size = New System.Drawing.Size(202, 20)
        Me.Chk_PrepaidExpenses_BillWise.TabIndex = 272
        Me.Chk_PrepaidExpenses_BillWise.Text = "Prepaid Expenses - Bill Wise"
        Me.Chk_PrepaidExpenses_BillWise.UseVisualStyleBackColor = True
        '
        'Chk_CusSupWithDupGSTNoVch
        '
        Me.Chk_CusSupWithDupGSTNoVch.AutoSize = True
        Me.Chk_CusSupWithDupGSTNoVch.Enabled = False
        Me.Chk_CusSupWithDupGSTNoVch.Location = New System.Drawing.Point(791, 85)
        Me.Chk_CusSupWithDupGSTNoVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CusSupWithDupGSTNoVch.Name = "Chk_CusSupWithDupGSTNoVch"
        Me.Chk_CusSupWithDupGSTNoVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CusSupWithDupGSTNoVch.TabIndex = 278
        Me.Chk_CusSupWithDupGSTNoVch.Text = "Vouchers"
        Me.Chk_CusSupWithDupGSTNoVch.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(801, -2)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 16)
        Me.Label6.TabIndex = 237
        Me.Label6.Text = "(Optional)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(336, -2)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 16)
        Me.Label5.TabIndex = 236
        Me.Label5.Text = "(Optional)"
        '
        'Chk_ExpenseVchWithoutGST
        '
        Me.Chk_ExpenseVchWithoutGST.AutoSize = True
        Me.Chk_ExpenseVchWithoutGST.Location = New System.Drawing.Point(15, 193)
        Me.Chk_ExpenseVchWithoutGST.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchWithoutGST.Name = "Chk_ExpenseVchWithoutGST"
        Me.Chk_ExpenseVchWithoutGST.Size = New System.Drawing.Size(216, 20)
        Me.Chk_ExpenseVchWithoutGST.TabIndex = 263
        Me.Chk_ExpenseVchWithoutGST.Text = "Expense Vouchers without GST"
        Me.Chk_ExpenseVchWithoutGST.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchWithGST
        '
        Me.Chk_ExpenseVchWithGST.AutoSize = True
        Me.Chk_ExpenseVchWithGST.Location = New System.Drawing.Point(15, 166)
        Me.Chk_ExpenseVchWithGST.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchWithGST.Name = "Chk_ExpenseVchWithGST"
        Me.Chk_ExpenseVchWithGST.Size = New System.Drawing.Size(198, 20)
        Me.Chk_ExpenseVchWithGST.TabIndex = 264
        Me.Chk_ExpenseVchWithGST.Text = "Expense Vouchers with GST"
        Me.Chk_ExpenseVchWithGST.UseVisualStyleBackColor = True
        '
        'Chk_SellerWithoutGSTNo
        '
        Me.Chk_SellerWithoutGSTNo.AutoSize = True
        Me.Chk_SellerWithoutGSTNo.Location = New System.Drawing.Point(15, 139)
        Me.Chk_SellerWithoutGSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SellerWithoutGSTNo.Name = "Chk_SellerWithoutGSTNo"
        Me.Chk_SellerWithoutGSTNo.Size = New System.Drawing.Size(173, 20)
        Me.Chk_SellerWithoutGSTNo.TabIndex = 262
        Me.Chk_SellerWithoutGSTNo.Text = "Sellers Without GST No."
        Me.Chk_SellerWithoutGSTNo.UseVisualStyleBackColor = True
        '
        'Chk_GSTLiabilityDuringYearVch
        '
        Me.Chk_GSTLiabilityDuringYearVch.AutoSize = True
        Me.Chk_GSTLiabilityDuringYearVch.Enabled = False
        Me.Chk_GSTLiabilityDuringYearVch.Location = New System.Drawing.Point(325, 58)
        Me.Chk_GSTLiabilityDuringYearVch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GSTLiabilityDuringYearVch.Name = "Chk_GSTLiabilityDuringYearVch"
        Me.Chk_GSTLiabilityDuringYearVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_GSTLiabilityDuringYearVch.TabIndex = 218
        Me.Chk_GSTLiabilityDuringYearVch.Text = "Vouchers"
        Me.Chk_GSTLiabilityDuringYearVch.UseVisualStyleBackColor = True
        '
        'Chk_CustomerWithoutGSTNo
        '
        Me.Chk_CustomerWithoutGSTNo.AutoSize = True
        Me.Chk_CustomerWithoutGSTNo.Location = New System.Drawing.Point(15, 112)
        Me.Chk_CustomerWithoutGSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CustomerWithoutGSTNo.Name = "Chk_CustomerWithoutGSTNo"
        Me.Chk_CustomerWithoutGSTNo.Size = New System.Drawing.Size(195, 20)
        Me.Chk_CustomerWithoutGSTNo.TabIndex = 261
        Me.Chk_CustomerWithoutGSTNo.Text = "Customers Without GST No."
        Me.Chk_CustomerWithoutGSTNo.UseVisualStyleBackColor = True
        '
        'Chk_TDSLiabilityDuringYear
        '
        Me.Chk_TDSLiabilityDuringYear.AutoSize = True
        Me.Chk_TDSLiabilityDuringYear.Location = New System.Drawing.Point(15, 85)
        Me.Chk_TDSLiabilityDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDSLiabilityDuringYear.Name = "Chk_TDSLiabilityDuringYear"
        Me.Chk_TDSLiabilityDuringYear.Size = New System.Drawing.Size(215, 20)
        Me.Chk_TDSLiabilityDuringYear.TabIndex = 271
        Me.Chk_TDSLiabilityDuringYear.Text = "Trans. In TDS A/cs During Year"
        Me.Chk_TDSLiabilityDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_IncomeVchwithoutGST
        '
        Me.Chk_IncomeVchwithoutGST.AutoSize = True
        Me.Chk_IncomeVchwithoutGST.Location = New System.Drawing.Point(15, 247)
        Me.Chk_IncomeVchwithoutGST.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IncomeVchwithoutGST.Name = "Chk_IncomeVchwithoutGST"
        Me.Chk_IncomeVchwithoutGST.Size = New System.Drawing.Size(207, 20)
        Me.Chk_IncomeVchwithoutGST.TabIndex = 265
        Me.Chk_IncomeVchwithoutGST.Text = "Income Vouchers without GST"
        Me.Chk_IncomeVchwithoutGST.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchwithTDS
        '
        Me.Chk_ExpenseVchwithTDS.AutoSize = True
        Me.Chk_ExpenseVchwithTDS.Location = New System.Drawing.Point(449, 31)
        Me.Chk_ExpenseVchwithTDS.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchwithTDS.Name = "Chk_ExpenseVchwithTDS"
        Me.Chk_ExpenseVchwithTDS.Size = New System.Drawing.Size(198, 20)
        Me.Chk_ExpenseVchwithTDS.TabIndex = 266
        Me.Chk_ExpenseVchwithTDS.Text = "Expense Vouchers with TDS"
        Me.Chk_ExpenseVchwithTDS.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchwithoutTDS
        '
        Me.Chk_ExpenseVchwithoutTDS.AutoSize = True
        Me.Chk_ExpenseVchwithoutTDS.Location = New System.Drawing.Point(449, 58)
        Me.Chk_ExpenseVchwithoutTDS.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseVchwithoutTDS.Name = "Chk_ExpenseVchwithoutTDS"
        Me.Chk_ExpenseVchwithoutTDS.Size = New System.Drawing.Size(216, 20)
        Me.Chk_ExpenseVchwithoutTDS.TabIndex = 267
        Me.Chk_ExpenseVchwithoutTDS.Text = "Expense Vouchers without TDS"
        Me.Chk_ExpenseVchwithoutTDS.UseVisualStyleBackColor = True
        '
        'Chk_CusSupWithDupGSTNo
        '
        Me.Chk_CusSupWithDupGSTNo.AutoSize = True
        Me.Chk_CusSupWithDupGSTNo.Location = New System.Drawing.Point(449, 85)
        Me.Chk_CusSupWithDupGSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CusSupWithDupGSTNo.Name = "Chk_CusSupWithDupGSTNo"
        Me.Chk_CusSupWithDupGSTNo.Size = New System.Drawing.Size(301, 20)
        Me.Chk_CusSupWithDupGSTNo.TabIndex = 268
        Me.Chk_CusSupWithDupGSTNo.Text = "Customers/Suppliers with Duplicate GST Nos."
        Me.Chk_CusSupWithDupGSTNo.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DGV_NegativeLedgers
        '
        Me.DGV_NegativeLedgers.AllowUserToAddRows = False
        Me.DGV_NegativeLedgers.AllowUserToDeleteRows = False
        Me.DGV_NegativeLedgers.BackgroundColor = System.Drawing.Color.White
        Me.DGV_NegativeLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_NegativeLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.Quantity, Me.Rate, Me.Value})
        Me.DGV_NegativeLedgers.GridColor = System.Drawing.Color.Gray
        Me.DGV_NegativeLedgers.Location = New System.Drawing.Point(549, 437)
        Me.DGV_NegativeLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_NegativeLedgers.Name = "DGV_NegativeLedgers"
        Me.DGV_NegativeLedgers.ReadOnly = True
        Me.DGV_NegativeLedgers.RowHeadersWidth = 51
        Me.DGV_NegativeLedgers.Size = New System.Drawing.Size(67, 23)
        Me.DGV_NegativeLedgers.TabIndex = 261
        Me.DGV_NegativeLedgers.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'Quantity
        '
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.MinimumWidth = 6
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.Width = 125
        '
        'Rate
        '
        Me.Rate.HeaderText = "Rate"
        Me.Rate.MinimumWidth = 6
        Me.Rate.Name = "Rate"
        Me.Rate.ReadOnly = True
        Me.Rate.Width = 125
        '
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.MinimumWidth = 6
        Me.Value.Name = "Value"
        Me.Value.ReadOnly = True
        Me.Value.Width = 125
        '
        'DGV_NegativeStock
        '
        Me.DGV_NegativeStock.AllowUserToAddRows = False
        Me.DGV_NegativeStock.AllowUserToDeleteRows = False
        Me.DGV_NegativeStock.BackgroundColor = System.Drawing.Color.White
        Me.DGV_NegativeStock.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_NegativeStock.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16})
        Me.DGV_NegativeStock.GridColor = System.Drawing.Color.Gray
        Me.DGV_NegativeStock.Location = New System.Drawing.Point(584, 437)
        Me.DGV_NegativeStock.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_NegativeStock.Name = "DGV_NegativeStock"
        Me.DGV_NegativeStock.ReadOnly = True
        Me.DGV_NegativeStock.RowHeadersWidth = 51
        Me.DGV_NegativeStock.Size = New System.Drawing.Size(67, 23)
        Me.DGV_NegativeStock.TabIndex = 262
        Me.DGV_NegativeStock.Visible = False
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Godown"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Total Vouchers"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'Dgv_ResultsWithLedgers
        '
        Me.Dgv_ResultsWithLedgers.AllowUserToAddRows = False
        Me.Dgv_ResultsWithLedgers.AllowUserToDeleteRows = False
        Me.Dgv_ResultsWithLedgers.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_ResultsWithLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_ResultsWithLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn96, Me.DataGridViewTextBoxColumn97, Me.DataGridViewTextBoxColumn104, Me.DataGridViewTextBoxColumn105, Me.DataGridViewTextBoxColumn106, Me.DataGridViewTextBoxColumn107})
        Me.Dgv_ResultsWithLedgers.Location = New System.Drawing.Point(605, 437)
        Me.Dgv_ResultsWithLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_ResultsWithLedgers.Name = "Dgv_ResultsWithLedgers"
        Me.Dgv_ResultsWithLedgers.ReadOnly = True
        Me.Dgv_ResultsWithLedgers.RowHeadersWidth = 51
        Me.Dgv_ResultsWithLedgers.Size = New System.Drawing.Size(67, 23)
        Me.Dgv_ResultsWithLedgers.TabIndex = 263
        Me.Dgv_ResultsWithLedgers.Visible = False
        '
        'DataGridViewTextBoxColumn96
        '
        Me.DataGridViewTextBoxColumn96.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn96.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn96.Name = "DataGridViewTextBoxColumn96"
        Me.DataGridViewTextBoxColumn96.ReadOnly = True
        Me.DataGridViewTextBoxColumn96.Width = 350
        '
        'DataGridViewTextBoxColumn97
        '
        Me.DataGridViewTextBoxColumn97.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn97.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn97.Name = "DataGridViewTextBoxColumn97"
        Me.DataGridViewTextBoxColumn97.ReadOnly = True
        Me.DataGridViewTextBoxColumn97.Width = 125
        '
        'DataGridViewTextBoxColumn104
        '
        Me.DataGridViewTextBoxColumn104.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn104.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn104.Name = "DataGridViewTextBoxColumn104"
        Me.DataGridViewTextBoxColumn104.ReadOnly = True
        Me.DataGridViewTextBoxColumn104.Width = 125
        '
        'DataGridViewTextBoxColumn105
        '
        Me.DataGridViewTextBoxColumn105.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn105.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn105.Name = "DataGridViewTextBoxColumn105"
        Me.DataGridViewTextBoxColumn105.ReadOnly = True
        Me.DataGridViewTextBoxColumn105.Width = 125
        '
        'DataGridViewTextBoxColumn106
        '
        Me.DataGridViewTextBoxColumn106.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn106.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn106.Name = "DataGridViewTextBoxColumn106"
        Me.DataGridViewTextBoxColumn106.ReadOnly = True
        Me.DataGridViewTextBoxColumn106.Width = 125
        '
        'DataGridViewTextBoxColumn107
        '
        Me.DataGridViewTextBoxColumn107.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn107.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn107.Name = "DataGridViewTextBoxColumn107"
        Me.DataGridViewTextBoxColumn107.ReadOnly = True
        Me.DataGridViewTextBoxColumn107.Width = 125
        '
        'Frm_Audit_Compliances
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(918, 500)
        Me.Controls.Add(Me.Dgv_ResultsWithLedgers)
        Me.Controls.Add(Me.DGV_NegativeStock)
        Me.Controls.Add(Me.DGV_NegativeLedgers)
        Me.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Chk_SelectAll4Vchrs)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.Controls.Add(Me.Txt_StartingPeriod1)
        Me.Controls.Add(Me.DGV_ListOfLedgers)
        Me.Controls.Add(Me.Chk_ListOfLedgers)
        Me.Controls.Add(Me.Chk_SelectLedger)
        Me.Controls.Add(Me.Txt_EndingPeriod1)
        Me.Controls.Add(Me.DGV_Display)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.lb_ArrangeSheets)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Audit_Compliances"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compliances"
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_PrepaidExpBillWise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_NegativeLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_NegativeStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_ResultsWithLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
