Partial Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Audit_CashBankTrans))
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DisplayExtParent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.DGV_ListOfLedgers = New System.Windows.Forms.DataGridView()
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
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.DGV_Greater = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn150 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn151 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn152 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn153 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn154 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn155 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceipts = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPayments = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceiptsMoreThan10K = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceiptsMoreThan2Lakh = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsMoreThan10K = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsMoreThan2Lakh = New System.Windows.Forms.CheckBox()
        Me.Chk_ContraTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInCapitalAcs = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInCapitalAcsOtherThanCash = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInUnsecuredLoans = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInInvestmentAcs = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInFixedAssetAcs = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsAccountedInReceipt = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceiptsAccountedInPayment = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpensesPaidThroughCash = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeReceivedInCash = New System.Windows.Forms.CheckBox()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Chk_IncomeReceivedInCashVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpensesPaidThroughCashVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceiptAccountedInPaymentsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsAccountedInReceiptVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInFixedAssetsAcsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInInvestmentAcsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInUnsecuredLoansVch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInCapitalAcsotherthanCashVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTransInCapitalAcsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ContraTransactionsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsmorethan10KVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceiptsmorethan2LakhVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashReceiptsmorethan10KVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsVch = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_CashReceiptsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPaymentsmorethan2LakhVch = New System.Windows.Forms.CheckBox()
        Me.DGV_CashDetails = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_YearBegin = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_DailyBreakup = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectAll4Vchrs = New System.Windows.Forms.CheckBox()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Greater, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DGV_CashDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(445, 448)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(57, 23)
        Me.DGV_ExtractMonthly.TabIndex = 286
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
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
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
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 125
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DisplayExtParent, Me.PrimaryGroup})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(417, 448)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(57, 23)
        Me.DGV_DisplayExt.TabIndex = 276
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
        'DisplayExtParent
        '
        Me.DisplayExtParent.HeaderText = "Parent"
        Me.DisplayExtParent.MinimumWidth = 6
        Me.DisplayExtParent.Name = "DisplayExtParent"
        Me.DisplayExtParent.ReadOnly = True
        Me.DisplayExtParent.Width = 125
        '
        'PrimaryGroup
        '
        Me.PrimaryGroup.HeaderText = "PrimaryGroup"
        Me.PrimaryGroup.MinimumWidth = 6
        Me.PrimaryGroup.Name = "PrimaryGroup"
        Me.PrimaryGroup.ReadOnly = True
        Me.PrimaryGroup.Width = 125
        '
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(57, 28)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(57, 23)
        Me.Dgv_NoRecordLedger.TabIndex = 279
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(376, 448)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 24)
        Me.RTxt_XML.TabIndex = 284
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(316, 447)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod1.TabIndex = 281
        Me.Txt_StartingPeriod1.Visible = False
        '
        'DGV_ListOfLedgers
        '
        Me.DGV_ListOfLedgers.AllowUserToAddRows = False
        Me.DGV_ListOfLedgers.AllowUserToDeleteRows = False
        Me.DGV_ListOfLedgers.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ListOfLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ListOfLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39, Me.Column40, Me.Column41, Me.Column42, Me.Column43, Me.Column44, Me.Column45, Me.Column46, Me.Column47, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.Column75, Me.Column77, Me.Column82, Me.Column83, Me.Column84})
        Me.DGV_ListOfLedgers.Location = New System.Drawing.Point(21, 28)
        Me.DGV_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_ListOfLedgers.Name = "DGV_ListOfLedgers"
        Me.DGV_ListOfLedgers.ReadOnly = True
        Me.DGV_ListOfLedgers.RowHeadersWidth = 51
        Me.DGV_ListOfLedgers.Size = New System.Drawing.Size(57, 23)
        Me.DGV_ListOfLedgers.TabIndex = 277
        Me.DGV_ListOfLedgers.Visible = False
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
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(757, 414)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 272
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(536, 416)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(59, 21)
        Me.Chk_SelectLedger.TabIndex = 274
        Me.Chk_SelectLedger.Visible = False
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(499, 416)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(59, 21)
        Me.Chk_ListOfLedgers.TabIndex = 278
        Me.Chk_ListOfLedgers.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(284, 447)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_EndingPeriod1.TabIndex = 282
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(115, 442)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 270
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(471, 416)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(56, 20)
        Me.lb_ArrangeSheets.TabIndex = 273
        Me.lb_ArrangeSheets.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(139, 414)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 267
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 442)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 266
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(780, 442)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 265
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(672, 442)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 31)
        Me.Btn_OK.TabIndex = 264
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'DGV_Greater
        '
        Me.DGV_Greater.AllowUserToAddRows = False
        Me.DGV_Greater.AllowUserToDeleteRows = False
        Me.DGV_Greater.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Greater.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Greater.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn150, Me.DataGridViewTextBoxColumn151, Me.DataGridViewTextBoxColumn152, Me.DataGridViewTextBoxColumn153, Me.DataGridViewTextBoxColumn154, Me.DataGridViewTextBoxColumn155, Me.Narration, Me.Column85, Me.Column86, Me.Column87, Me.Column88})
        Me.DGV_Greater.Location = New System.Drawing.Point(473, 448)
        Me.DGV_Greater.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Greater.Name = "DGV_Greater"
        Me.DGV_Greater.ReadOnly = True
        Me.DGV_Greater.RowHeadersWidth = 51
        Me.DGV_Greater.Size = New System.Drawing.Size(57, 23)
        Me.DGV_Greater.TabIndex = 316
        Me.DGV_Greater.Visible = False
        '
        'DataGridViewTextBoxColumn150
        '
        Me.DataGridViewTextBoxColumn150.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn150.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn150.Name = "DataGridViewTextBoxColumn150"
        Me.DataGridViewTextBoxColumn150.ReadOnly = True
        Me.DataGridViewTextBoxColumn150.Width = 350
        '
        'DataGridViewTextBoxColumn151
        '
        Me.DataGridViewTextBoxColumn151.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn151.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn151.Name = "DataGridViewTextBoxColumn151"
        Me.DataGridViewTextBoxColumn151.ReadOnly = True
        Me.DataGridViewTextBoxColumn151.Width = 125
        '
        'DataGridViewTextBoxColumn152
        '
        Me.DataGridViewTextBoxColumn152.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn152.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152"
        Me.DataGridViewTextBoxColumn152.ReadOnly = True
        Me.DataGridViewTextBoxColumn152.Width = 125
        '
        'DataGridViewTextBoxColumn153
        '
        Me.DataGridViewTextBoxColumn153.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn153.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153"
        Me.DataGridViewTextBoxColumn153.ReadOnly = True
        Me.DataGridViewTextBoxColumn153.Width = 125
        '
        'DataGridViewTextBoxColumn154
        '
        Me.DataGridViewTextBoxColumn154.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn154.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn154.Name = "DataGridViewTextBoxColumn154"
        Me.DataGridViewTextBoxColumn154.ReadOnly = True
        Me.DataGridViewTextBoxColumn154.Width = 125
        '
        'DataGridViewTextBoxColumn155
        '
        Me.DataGridViewTextBoxColumn155.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn155.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn155.Name = "DataGridViewTextBoxColumn155"
        Me.DataGridViewTextBoxColumn155.ReadOnly = True
        Me.DataGridViewTextBoxColumn155.Width = 125
        '
        'Narration
        '
        Me.Narration.HeaderText = "Narration"
        Me.Narration.MinimumWidth = 6
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        Me.Narration.Width = 125
        '
        'Column85
        '
        Me.Column85.HeaderText = "CumTotal"
        Me.Column85.MinimumWidth = 6
        Me.Column85.Name = "Column85"
        Me.Column85.ReadOnly = True
        Me.Column85.Width = 125
        '
        'Column86
        '
        Me.Column86.HeaderText = "Parent"
        Me.Column86.MinimumWidth = 6
        Me.Column86.Name = "Column86"
        Me.Column86.ReadOnly = True
        Me.Column86.Width = 125
        '
        'Column87
        '
        Me.Column87.HeaderText = "PrimaryGroup"
        Me.Column87.MinimumWidth = 6
        Me.Column87.Name = "Column87"
        Me.Column87.ReadOnly = True
        Me.Column87.Width = 125
        '
        'Column88
        '
        Me.Column88.HeaderText = "DisplayNarration"
        Me.Column88.MinimumWidth = 6
        Me.Column88.Name = "Column88"
        Me.Column88.ReadOnly = True
        Me.Column88.Width = 125
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(40, 28)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(57, 23)
        Me.DGV_Display.TabIndex = 275
        Me.DGV_Display.Visible = False
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Location = New System.Drawing.Point(665, 414)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 271
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(11, 414)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 269
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_CashReceipts
        '
        Me.Chk_CashReceipts.AutoSize = True
        Me.Chk_CashReceipts.Location = New System.Drawing.Point(19, 31)
        Me.Chk_CashReceipts.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceipts.Name = "Chk_CashReceipts"
        Me.Chk_CashReceipts.Size = New System.Drawing.Size(117, 20)
        Me.Chk_CashReceipts.TabIndex = 286
        Me.Chk_CashReceipts.Text = "Cash Receipts"
        Me.Chk_CashReceipts.UseVisualStyleBackColor = True
        '
        'Chk_CashPayments
        '
        Me.Chk_CashPayments.AutoSize = True
        Me.Chk_CashPayments.Location = New System.Drawing.Point(19, 58)
        Me.Chk_CashPayments.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPayments.Name = "Chk_CashPayments"
        Me.Chk_CashPayments.Size = New System.Drawing.Size(123, 20)
        Me.Chk_CashPayments.TabIndex = 287
        Me.Chk_CashPayments.Text = "Cash Payments"
        Me.Chk_CashPayments.UseVisualStyleBackColor = True
        '
        'Chk_CashReceiptsMoreThan10K
        '
        Me.Chk_CashReceiptsMoreThan10K.AutoSize = True
        Me.Chk_CashReceiptsMoreThan10K.Location = New System.Drawing.Point(19, 85)
        Me.Chk_CashReceiptsMoreThan10K.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptsMoreThan10K.Name = "Chk_CashReceiptsMoreThan10K"
        Me.Chk_CashReceiptsMoreThan10K.Size = New System.Drawing.Size(220, 20)
        Me.Chk_CashReceiptsMoreThan10K.TabIndex = 289
        Me.Chk_CashReceiptsMoreThan10K.Text = "Cash Receipts more than 10,000"
        Me.Chk_CashReceiptsMoreThan10K.UseVisualStyleBackColor = True
        '
        'Chk_CashReceiptsMoreThan2Lakh
        '
        Me.Chk_CashReceiptsMoreThan2Lakh.AutoSize = True
        Me.Chk_CashReceiptsMoreThan2Lakh.Location = New System.Drawing.Point(19, 112)
        Me.Chk_CashReceiptsMoreThan2Lakh.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptsMoreThan2Lakh.Name = "Chk_CashReceiptsMoreThan2Lakh"
        Me.Chk_CashReceiptsMoreThan2Lakh.Size = New System.Drawing.Size(230, 20)
        Me.Chk_CashReceiptsMoreThan2Lakh.TabIndex = 291
        Me.Chk_CashReceiptsMoreThan2Lakh.Text = "Cash Receipts more than 2,00,000"
        Me.Chk_CashReceiptsMoreThan2Lakh.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsMoreThan10K
        '
        Me.Chk_CashPaymentsMoreThan10K.AutoSize = True
        Me.Chk_CashPaymentsMoreThan10K.Location = New System.Drawing.Point(19, 139)
        Me.Chk_CashPaymentsMoreThan10K.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsMoreThan10K.Name = "Chk_CashPaymentsMoreThan10K"
        Me.Chk_CashPaymentsMoreThan10K.Size = New System.Drawing.Size(226, 20)
        Me.Chk_CashPaymentsMoreThan10K.TabIndex = 293
        Me.Chk_CashPaymentsMoreThan10K.Text = "Cash Payments more than 10,000"
        Me.Chk_CashPaymentsMoreThan10K.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsMoreThan2Lakh
        '
        Me.Chk_CashPaymentsMoreThan2Lakh.AutoSize = True
        Me.Chk_CashPaymentsMoreThan2Lakh.Location = New System.Drawing.Point(19, 166)
        Me.Chk_CashPaymentsMoreThan2Lakh.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsMoreThan2Lakh.Name = "Chk_CashPaymentsMoreThan2Lakh"
        Me.Chk_CashPaymentsMoreThan2Lakh.Size = New System.Drawing.Size(236, 20)
        Me.Chk_CashPaymentsMoreThan2Lakh.TabIndex = 295
        Me.Chk_CashPaymentsMoreThan2Lakh.Text = "Cash Payments more than 2,00,000"
        Me.Chk_CashPaymentsMoreThan2Lakh.UseVisualStyleBackColor = True
        '
        'Chk_ContraTransactions
        '
        Me.Chk_ContraTransactions.AutoSize = True
        Me.Chk_ContraTransactions.Location = New System.Drawing.Point(19, 193)
        Me.Chk_ContraTransactions.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ContraTransactions.Name = "Chk_ContraTransactions"
        Me.Chk_ContraTransactions.Size = New System.Drawing.Size(149, 20)
        Me.Chk_ContraTransactions.TabIndex = 297
        Me.Chk_ContraTransactions.Text = "Contra Transactions"
        Me.Chk_ContraTransactions.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInCapitalAcs
        '
        Me.Chk_CashTransInCapitalAcs.AutoSize = True
        Me.Chk_CashTransInCapitalAcs.Location = New System.Drawing.Point(19, 220)
        Me.Chk_CashTransInCapitalAcs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInCapitalAcs.Name = "Chk_CashTransInCapitalAcs"
        Me.Chk_CashTransInCapitalAcs.Size = New System.Drawing.Size(186, 20)
        Me.Chk_CashTransInCapitalAcs.TabIndex = 299
        Me.Chk_CashTransInCapitalAcs.Text = "Cash Trans In Capital A/cs"
        Me.Chk_CashTransInCapitalAcs.UseVisualStyleBackColor = True
        '
        'Chk_TransInCapitalAcsOtherThanCash
        '
        Me.Chk_TransInCapitalAcsOtherThanCash.AutoSize = True
        Me.Chk_TransInCapitalAcsOtherThanCash.Location = New System.Drawing.Point(448, 31)
        Me.Chk_TransInCapitalAcsOtherThanCash.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInCapitalAcsOtherThanCash.Name = "Chk_TransInCapitalAcsOtherThanCash"
        Me.Chk_TransInCapitalAcsOtherThanCash.Size = New System.Drawing.Size(250, 20)
        Me.Chk_TransInCapitalAcsOtherThanCash.TabIndex = 301
        Me.Chk_TransInCapitalAcsOtherThanCash.Text = "Trans. in Capital A/cs other than Cash"
        Me.Chk_TransInCapitalAcsOtherThanCash.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInUnsecuredLoans
        '
        Me.Chk_CashTransInUnsecuredLoans.AutoSize = True
        Me.Chk_CashTransInUnsecuredLoans.Location = New System.Drawing.Point(448, 58)
        Me.Chk_CashTransInUnsecuredLoans.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInUnsecuredLoans.Name = "Chk_CashTransInUnsecuredLoans"
        Me.Chk_CashTransInUnsecuredLoans.Size = New System.Drawing.Size(223, 20)
        Me.Chk_CashTransInUnsecuredLoans.TabIndex = 302
        Me.Chk_CashTransInUnsecuredLoans.Text = "Cash Trans. in Unsecured Loans"
        Me.Chk_CashTransInUnsecuredLoans.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInInvestmentAcs
        '
        Me.Chk_CashTransInInvestmentAcs.AutoSize = True
        Me.Chk_CashTransInInvestmentAcs.Location = New System.Drawing.Point(448, 85)
        Me.Chk_CashTransInInvestmentAcs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInInvestmentAcs.Name = "Chk_CashTransInInvestmentAcs"
        Me.Chk_CashTransInInvestmentAcs.Size = New System.Drawing.Size(211, 20)
        Me.Chk_CashTransInInvestmentAcs.TabIndex = 304
        Me.Chk_CashTransInInvestmentAcs.Text = "Cash Trans. In Investment A/cs"
        Me.Chk_CashTransInInvestmentAcs.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInFixedAssetAcs
        '
        Me.Chk_CashTransInFixedAssetAcs.AutoSize = True
        Me.Chk_CashTransInFixedAssetAcs.Location = New System.Drawing.Point(448, 112)
        Me.Chk_CashTransInFixedAssetAcs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInFixedAssetAcs.Name = "Chk_CashTransInFixedAssetAcs"
        Me.Chk_CashTransInFixedAssetAcs.Size = New System.Drawing.Size(217, 20)
        Me.Chk_CashTransInFixedAssetAcs.TabIndex = 306
        Me.Chk_CashTransInFixedAssetAcs.Text = "Cash Trans. In Fixed Asset A/cs"
        Me.Chk_CashTransInFixedAssetAcs.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsAccountedInReceipt
        '
        Me.Chk_CashPaymentsAccountedInReceipt.AutoSize = True
        Me.Chk_CashPaymentsAccountedInReceipt.Location = New System.Drawing.Point(448, 139)
        Me.Chk_CashPaymentsAccountedInReceipt.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsAccountedInReceipt.Name = "Chk_CashPaymentsAccountedInReceipt"
        Me.Chk_CashPaymentsAccountedInReceipt.Size = New System.Drawing.Size(253, 20)
        Me.Chk_CashPaymentsAccountedInReceipt.TabIndex = 308
        Me.Chk_CashPaymentsAccountedInReceipt.Text = "Cash Payments Accounted in Receipt"
        Me.Chk_CashPaymentsAccountedInReceipt.UseVisualStyleBackColor = True
        '
        'Chk_CashReceiptsAccountedInPayment
        '
        Me.Chk_CashReceiptsAccountedInPayment.AutoSize = True
        Me.Chk_CashReceiptsAccountedInPayment.Location = New System.Drawing.Point(448, 166)
        Me.Chk_CashReceiptsAccountedInPayment.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptsAccountedInPayment.Name = "Chk_CashReceiptsAccountedInPayment"
        Me.Chk_CashReceiptsAccountedInPayment.Size = New System.Drawing.Size(253, 20)
        Me.Chk_CashReceiptsAccountedInPayment.TabIndex = 310
        Me.Chk_CashReceiptsAccountedInPayment.Text = "Cash Receipts Accounted in Payment"
        Me.Chk_CashReceiptsAccountedInPayment.UseVisualStyleBackColor = True
        '
        'Chk_ExpensesPaidThroughCash
        '
        Me.Chk_ExpensesPaidThroughCash.AutoSize = True
        Me.Chk_ExpensesPaidThroughCash.Location = New System.Drawing.Point(448, 193)
        Me.Chk_ExpensesPaidThroughCash.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ExpensesPaidThroughCash.Name = "Chk_ExpensesPaidThroughCash"
        Me.Chk_ExpensesPaidThroughCash.Size = New System.Drawing.Size(207, 20)
        Me.Chk_ExpensesPaidThroughCash.TabIndex = 312
        Me.Chk_ExpensesPaidThroughCash.Text = "Expenses Paid Through Cash"
        Me.Chk_ExpensesPaidThroughCash.UseVisualStyleBackColor = True
        '
        'Chk_IncomeReceivedInCash
        '
        Me.Chk_IncomeReceivedInCash.AutoSize = True
        Me.Chk_IncomeReceivedInCash.Location = New System.Drawing.Point(448, 220)
        Me.Chk_IncomeReceivedInCash.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IncomeReceivedInCash.Name = "Chk_IncomeReceivedInCash"
        Me.Chk_IncomeReceivedInCash.Size = New System.Drawing.Size(182, 20)
        Me.Chk_IncomeReceivedInCash.TabIndex = 314
        Me.Chk_IncomeReceivedInCash.Text = "Income Received In Cash"
        Me.Chk_IncomeReceivedInCash.UseVisualStyleBackColor = True
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label4)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_IncomeReceivedInCashVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpensesPaidThroughCashVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptAccountedInPaymentsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsAccountedInReceiptVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInFixedAssetsAcsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInInvestmentAcsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInUnsecuredLoansVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInCapitalAcsotherthanCashVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInCapitalAcsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ContraTransactionsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsmorethan10KVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptsmorethan2LakhVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptsmorethan10KVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label3)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptsVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsmorethan2LakhVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_IncomeReceivedInCash)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpensesPaidThroughCash)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptsAccountedInPayment)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsAccountedInReceipt)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInFixedAssetAcs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInInvestmentAcs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInUnsecuredLoans)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInCapitalAcsOtherThanCash)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTransInCapitalAcs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ContraTransactions)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsMoreThan2Lakh)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPaymentsMoreThan10K)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptsMoreThan2Lakh)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceiptsMoreThan10K)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashPayments)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashReceipts)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(7, 154)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(873, 252)
        Me.Grp_Verf_Chrt_AC.TabIndex = 263
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "List of Ledgers :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(772, -1)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 16)
        Me.Label4.TabIndex = 332
        Me.Label4.Text = "(Optional)"
        '
        'Chk_IncomeReceivedInCashVch
        '
        Me.Chk_IncomeReceivedInCashVch.AutoSize = True
        Me.Chk_IncomeReceivedInCashVch.Enabled = False
        Me.Chk_IncomeReceivedInCashVch.Location = New System.Drawing.Point(759, 220)
        Me.Chk_IncomeReceivedInCashVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IncomeReceivedInCashVch.Name = "Chk_IncomeReceivedInCashVch"
        Me.Chk_IncomeReceivedInCashVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_IncomeReceivedInCashVch.TabIndex = 331
        Me.Chk_IncomeReceivedInCashVch.Text = "Vouchers"
        Me.Chk_IncomeReceivedInCashVch.UseVisualStyleBackColor = True
        '
        'Chk_ExpensesPaidThroughCashVch
        '
        Me.Chk_ExpensesPaidThroughCashVch.AutoSize = True
        Me.Chk_ExpensesPaidThroughCashVch.Enabled = False
        Me.Chk_ExpensesPaidThroughCashVch.Location = New System.Drawing.Point(759, 193)
        Me.Chk_ExpensesPaidThroughCashVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ExpensesPaidThroughCashVch.Name = "Chk_ExpensesPaidThroughCashVch"
        Me.Chk_ExpensesPaidThroughCashVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ExpensesPaidThroughCashVch.TabIndex = 330
        Me.Chk_ExpensesPaidThroughCashVch.Text = "Vouchers"
        Me.Chk_ExpensesPaidThroughCashVch.UseVisualStyleBackColor = True
        '
        'Chk_CashReceiptAccountedInPaymentsVch
        '
        Me.Chk_CashReceiptAccountedInPaymentsVch.AutoSize = True
        Me.Chk_CashReceiptAccountedInPaymentsVch.Enabled = False
        Me.Chk_CashReceiptAccountedInPaymentsVch.Location = New System.Drawing.Point(759, 166)
        Me.Chk_CashReceiptAccountedInPaymentsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptAccountedInPaymentsVch.Name = "Chk_CashReceiptAccountedInPaymentsVch"
        Me.Chk_CashReceiptAccountedInPaymentsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashReceiptAccountedInPaymentsVch.TabIndex = 329
        Me.Chk_CashReceiptAccountedInPaymentsVch.Text = "Vouchers"
        Me.Chk_CashReceiptAccountedInPaymentsVch.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsAccountedInReceiptVch
        '
        Me.Chk_CashPaymentsAccountedInReceiptVch.AutoSize = True
        Me.Chk_CashPaymentsAccountedInReceiptVch.Enabled = False
        Me.Chk_CashPaymentsAccountedInReceiptVch.Location = New System.Drawing.Point(759, 139)
        Me.Chk_CashPaymentsAccountedInReceiptVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsAccountedInReceiptVch.Name = "Chk_CashPaymentsAccountedInReceiptVch"
        Me.Chk_CashPaymentsAccountedInReceiptVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashPaymentsAccountedInReceiptVch.TabIndex = 328
        Me.Chk_CashPaymentsAccountedInReceiptVch.Text = "Vouchers"
        Me.Chk_CashPaymentsAccountedInReceiptVch.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInFixedAssetsAcsVch
        '
        Me.Chk_CashTransInFixedAssetsAcsVch.AutoSize = True
        Me.Chk_CashTransInFixedAssetsAcsVch.Enabled = False
        Me.Chk_CashTransInFixedAssetsAcsVch.Location = New System.Drawing.Point(759, 112)
        Me.Chk_CashTransInFixedAssetsAcsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInFixedAssetsAcsVch.Name = "Chk_CashTransInFixedAssetsAcsVch"
        Me.Chk_CashTransInFixedAssetsAcsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashTransInFixedAssetsAcsVch.TabIndex = 327
        Me.Chk_CashTransInFixedAssetsAcsVch.Text = "Vouchers"
        Me.Chk_CashTransInFixedAssetsAcsVch.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInInvestmentAcsVch
        '
        Me.Chk_CashTransInInvestmentAcsVch.AutoSize = True
        Me.Chk_CashTransInInvestmentAcsVch.Enabled = False
        Me.Chk_CashTransInInvestmentAcsVch.Location = New System.Drawing.Point(759, 85)
        Me.Chk_CashTransInInvestmentAcsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInInvestmentAcsVch.Name = "Chk_CashTransInInvestmentAcsVch"
        Me.Chk_CashTransInInvestmentAcsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashTransInInvestmentAcsVch.TabIndex = 326
        Me.Chk_CashTransInInvestmentAcsVch.Text = "Vouchers"
        Me.Chk_CashTransInInvestmentAcsVch.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInUnsecuredLoansVch
        '
        Me.Chk_CashTransInUnsecuredLoansVch.AutoSize = True
        Me.Chk_CashTransInUnsecuredLoansVch.Enabled = False
        Me.Chk_CashTransInUnsecuredLoansVch.Location = New System.Drawing.Point(759, 58)
        Me.Chk_CashTransInUnsecuredLoansVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInUnsecuredLoansVch.Name = "Chk_CashTransInUnsecuredLoansVch"
        Me.Chk_CashTransInUnsecuredLoansVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashTransInUnsecuredLoansVch.TabIndex = 325
        Me.Chk_CashTransInUnsecuredLoansVch.Text = "Vouchers"
        Me.Chk_CashTransInUnsecuredLoansVch.UseVisualStyleBackColor = True
        '
        'Chk_TransInCapitalAcsotherthanCashVch
        '
        Me.Chk_TransInCapitalAcsotherthanCashVch.AutoSize = True
        Me.Chk_TransInCapitalAcsotherthanCashVch.Enabled = False
        Me.Chk_TransInCapitalAcsotherthanCashVch.Location = New System.Drawing.Point(759, 31)
        Me.Chk_TransInCapitalAcsotherthanCashVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInCapitalAcsotherthanCashVch.Name = "Chk_TransInCapitalAcsotherthanCashVch"
        Me.Chk_TransInCapitalAcsotherthanCashVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInCapitalAcsotherthanCashVch.TabIndex = 324
        Me.Chk_TransInCapitalAcsotherthanCashVch.Text = "Vouchers"
        Me.Chk_TransInCapitalAcsotherthanCashVch.UseVisualStyleBackColor = True
        '
        'Chk_CashTransInCapitalAcsVch
        '
        Me.Chk_CashTransInCapitalAcsVch.AutoSize = True
        Me.Chk_CashTransInCapitalAcsVch.Enabled = False
        Me.Chk_CashTransInCapitalAcsVch.Location = New System.Drawing.Point(309, 220)
        Me.Chk_CashTransInCapitalAcsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashTransInCapitalAcsVch.Name = "Chk_CashTransInCapitalAcsVch"
        Me.Chk_CashTransInCapitalAcsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashTransInCapitalAcsVch.TabIndex = 323
        Me.Chk_CashTransInCapitalAcsVch.Text = "Vouchers"
        Me.Chk_CashTransInCapitalAcsVch.UseVisualStyleBackColor = True
        '
        'Chk_ContraTransactionsVch
        '
        Me.Chk_ContraTransactionsVch.AutoSize = True
        Me.Chk_ContraTransactionsVch.Enabled = False
        Me.Chk_ContraTransactionsVch.Location = New System.Drawing.Point(309, 193)
        Me.Chk_ContraTransactionsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ContraTransactionsVch.Name = "Chk_ContraTransactionsVch"
        Me.Chk_ContraTransactionsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ContraTransactionsVch.TabIndex = 322
        Me.Chk_ContraTransactionsVch.Text = "Vouchers"
        Me.Chk_ContraTransactionsVch.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsmorethan10KVch
        '
        Me.Chk_CashPaymentsmorethan10KVch.AutoSize = True
        Me.Chk_CashPaymentsmorethan10KVch.Enabled = False
        Me.Chk_CashPaymentsmorethan10KVch.Location = New System.Drawing.Point(309, 139)
        Me.Chk_CashPaymentsmorethan10KVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsmorethan10KVch.Name = "Chk_CashPaymentsmorethan10KVch"
        Me.Chk_CashPaymentsmorethan10KVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashPaymentsmorethan10KVch.TabIndex = 321
        Me.Chk_CashPaymentsmorethan10KVch.Text = "Vouchers"
        Me.Chk_CashPaymentsmorethan10KVch.UseVisualStyleBackColor = True
        '
        'Chk_CashReceiptsmorethan2LakhVch
        '
        Me.Chk_CashReceiptsmorethan2LakhVch.AutoSize = True
        Me.Chk_CashReceiptsmorethan2LakhVch.Enabled = False
        Me.Chk_CashReceiptsmorethan2LakhVch.Location = New System.Drawing.Point(309, 112)
        Me.Chk_CashReceiptsmorethan2LakhVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptsmorethan2LakhVch.Name = "Chk_CashReceiptsmorethan2LakhVch"
        Me.Chk_CashReceiptsmorethan2LakhVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashReceiptsmorethan2LakhVch.TabIndex = 320
        Me.Chk_CashReceiptsmorethan2LakhVch.Text = "Vouchers"
        Me.Chk_CashReceiptsmorethan2LakhVch.UseVisualStyleBackColor = True
        '
        'Chk_CashReceiptsmorethan10KVch
        '
        Me.Chk_CashReceiptsmorethan10KVch.AutoSize = True
        Me.Chk_CashReceiptsmorethan10KVch.Enabled = False
        Me.Chk_CashReceiptsmorethan10KVch.Location = New System.Drawing.Point(309, 85)
        Me.Chk_CashReceiptsmorethan10KVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptsmorethan10KVch.Name = "Chk_CashReceiptsmorethan10KVch"
        Me.Chk_CashReceiptsmorethan10KVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashReceiptsmorethan10KVch.TabIndex = 319
        Me.Chk_CashReceiptsmorethan10KVch.Text = "Vouchers"
        Me.Chk_CashReceiptsmorethan10KVch.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsVch
        '
        Me.Chk_CashPaymentsVch.AutoSize = True
        Me.Chk_CashPaymentsVch.Enabled = False
        Me.Chk_CashPaymentsVch.Location = New System.Drawing.Point(309, 58)
        Me.Chk_CashPaymentsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsVch.Name = "Chk_CashPaymentsVch"
        Me.Chk_CashPaymentsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashPaymentsVch.TabIndex = 318
        Me.Chk_CashPaymentsVch.Text = "Vouchers"
        Me.Chk_CashPaymentsVch.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(321, -1)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 16)
        Me.Label3.TabIndex = 317
        Me.Label3.Text = "(Optional)"
        '
        'Chk_CashReceiptsVch
        '
        Me.Chk_CashReceiptsVch.AutoSize = True
        Me.Chk_CashReceiptsVch.Enabled = False
        Me.Chk_CashReceiptsVch.Location = New System.Drawing.Point(309, 31)
        Me.Chk_CashReceiptsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashReceiptsVch.Name = "Chk_CashReceiptsVch"
        Me.Chk_CashReceiptsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashReceiptsVch.TabIndex = 316
        Me.Chk_CashReceiptsVch.Text = "Vouchers"
        Me.Chk_CashReceiptsVch.UseVisualStyleBackColor = True
        '
        'Chk_CashPaymentsmorethan2LakhVch
        '
        Me.Chk_CashPaymentsmorethan2LakhVch.AutoSize = True
        Me.Chk_CashPaymentsmorethan2LakhVch.Enabled = False
        Me.Chk_CashPaymentsmorethan2LakhVch.Location = New System.Drawing.Point(309, 166)
        Me.Chk_CashPaymentsmorethan2LakhVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CashPaymentsmorethan2LakhVch.Name = "Chk_CashPaymentsmorethan2LakhVch"
        Me.Chk_CashPaymentsmorethan2LakhVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CashPaymentsmorethan2LakhVch.TabIndex = 315
        Me.Chk_CashPaymentsmorethan2LakhVch.Text = "Vouchers"
        Me.Chk_CashPaymentsmorethan2LakhVch.UseVisualStyleBackColor = True
        '
        'DGV_CashDetails
        '
        Me.DGV_CashDetails.AllowUserToAddRows = False
        Me.DGV_CashDetails.AllowUserToDeleteRows = False
        Me.DGV_CashDetails.BackgroundColor = System.Drawing.Color.White
        Me.DGV_CashDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_CashDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22})
        Me.DGV_CashDetails.Location = New System.Drawing.Point(495, 448)
        Me.DGV_CashDetails.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_CashDetails.Name = "DGV_CashDetails"
        Me.DGV_CashDetails.ReadOnly = True
        Me.DGV_CashDetails.RowHeadersWidth = 51
        Me.DGV_CashDetails.Size = New System.Drawing.Size(57, 23)
        Me.DGV_CashDetails.TabIndex = 315
        Me.DGV_CashDetails.Visible = False
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 350
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 150
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 125
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 125
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.CorrLedgerName, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(80, 28)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(57, 23)
        Me.DGV_LedVch_Summary.TabIndex = 280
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.DGV_LedVch_Summary)
        Me.GroupBox1.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.GroupBox1.Controls.Add(Me.DGV_ListOfLedgers)
        Me.GroupBox1.Controls.Add(Me.DGV_Display)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(873, 71)
        Me.GroupBox1.TabIndex = 317
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(175, 26)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4)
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
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4)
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
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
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
        Me.Txt_YearBegin.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_YearBegin.MaxLength = 4
        Me.Txt_YearBegin.Name = "Txt_YearBegin"
        Me.Txt_YearBegin.Size = New System.Drawing.Size(105, 22)
        Me.Txt_YearBegin.TabIndex = 29
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Rb_DailyBreakup)
        Me.GroupBox3.Controls.Add(Me.Rb_Ledgers)
        Me.GroupBox3.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 90)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(873, 54)
        Me.GroupBox3.TabIndex = 318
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
        Me.Rb_DailyBreakup.Margin = New System.Windows.Forms.Padding(4)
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
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ledgers.Name = "Rb_Ledgers"
        Me.Rb_Ledgers.Size = New System.Drawing.Size(131, 20)
        Me.Rb_Ledgers.TabIndex = 1
        Me.Rb_Ledgers.Text = "Ledger Vouchers"
        Me.Rb_Ledgers.UseVisualStyleBackColor = True
        '
        'Rb_Vouchers
        '
        Me.Rb_Vouchers.AutoSize = True
        Me.Rb_Vouchers.Checked = True
        Me.Rb_Vouchers.Location = New System.Drawing.Point(175, 21)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(123, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.TabStop = True
        Me.Rb_Vouchers.Text = "Trans Vouchers"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll4Vchrs
        '
        Me.Chk_SelectAll4Vchrs.AutoSize = True
        Me.Chk_SelectAll4Vchrs.Enabled = False
        Me.Chk_SelectAll4Vchrs.Location = New System.Drawing.Point(249, 414)
        Me.Chk_SelectAll4Vchrs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll4Vchrs.Name = "Chk_SelectAll4Vchrs"
        Me.Chk_SelectAll4Vchrs.Size = New System.Drawing.Size(163, 20)
        Me.Chk_SelectAll4Vchrs.TabIndex = 319
        Me.Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        Me.Chk_SelectAll4Vchrs.UseVisualStyleBackColor = True
        '
        'Frm_Audit_CashBankTrans
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(887, 479)
        Me.Controls.Add(Me.Chk_SelectAll4Vchrs)
        Me.Controls.Add(Me.DGV_CashDetails)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DGV_Greater)
        Me.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Txt_StartingPeriod1)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.Chk_SelectLedger)
        Me.Controls.Add(Me.Chk_ListOfLedgers)
        Me.Controls.Add(Me.Txt_EndingPeriod1)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.lb_ArrangeSheets)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Audit_CashBankTrans"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cash Transactions"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Greater, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DGV_CashDetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
