Partial Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_LedgerScrutiny_3))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Grp_Custom_Ext = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Grp_TransactionsOptions = New System.Windows.Forms.GroupBox()
        Me.Chk_CashTransUnderUnsecuredLoan = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditsCapitalAccountWithoutCash = New System.Windows.Forms.CheckBox()
        Me.Chk_TDSLiabilityDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_VchHavingSuspenseAccount = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetHavingCash = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpensesPaidThroughCash = New System.Windows.Forms.CheckBox()
        Me.Chk_VchrWithNoNarrations = New System.Windows.Forms.CheckBox()
        Me.Chk_Payments_CashBankTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsSoldDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_CashCrInCapitalAccount = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsPurchasedDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_Receipts_CashBankTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_VchCreditorsHavingJvEntries = New System.Windows.Forms.CheckBox()
        Me.Chk_LongPendingSalaryPayable = New System.Windows.Forms.CheckBox()
        Me.Chk_BadDebts = New System.Windows.Forms.CheckBox()
        Me.Chk_VchDebtorsHavingJvEntries = New System.Windows.Forms.CheckBox()
        Me.Chk_InvestmentAcctHavingCash = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetAdditionsValue = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsPartyBillWiseOutstanding = New System.Windows.Forms.CheckBox()
        Me.Chk_CashLedgerPaymentNature = New System.Windows.Forms.CheckBox()
        Me.Chk_SalesTransAccteJV = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsBillWiseOutstanding = New System.Windows.Forms.CheckBox()
        Me.Chk_LongPendingStaffAdvances = New System.Windows.Forms.CheckBox()
        Me.Chk_CashLedgerReceiptNature = New System.Windows.Forms.CheckBox()
        Me.Chk_LoansRepayments = New System.Windows.Forms.CheckBox()
        Me.Chk_InterestLatefee = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeReceivedCash = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTLiabilityDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpenses_BillWise = New System.Windows.Forms.CheckBox()
        Me.Grp_MastersOptions = New System.Windows.Forms.GroupBox()
        Me.Chk_CustomerWithBillWiseNo = New System.Windows.Forms.CheckBox()
        Me.Chk_SuppliersWithBillWiseNo = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvanceFromCustomers = New System.Windows.Forms.CheckBox()
        Me.Chk_DebtorsHavingSmallBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsHavingSmallBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CustomersSuppliersWithDuplicates = New System.Windows.Forms.CheckBox()
        Me.Chk_Debtors_OBAndCashInOutFlow = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpensesOB = New System.Windows.Forms.CheckBox()
        Me.Chk_Balance_CapitalWorkPro = New System.Windows.Forms.CheckBox()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Dgv_Display = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Deletion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClBal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Voucher = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_CashBankTrans = New System.Windows.Forms.DataGridView()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_LedgersOrVouchers = New System.Windows.Forms.GroupBox()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_Custom_Ext.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_TransactionsOptions.SuspendLayout()
        Me.Grp_MastersOptions.SuspendLayout()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Voucher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_CashBankTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_LedgersOrVouchers.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grp_Custom_Ext)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(1000, 94)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'Grp_Custom_Ext
        '
        Me.Grp_Custom_Ext.Controls.Add(Me.Label1)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_EndDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Label6)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_StartDate_Ext)
        Me.Grp_Custom_Ext.Location = New System.Drawing.Point(336, 42)
        Me.Grp_Custom_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Ext.Name = "Grp_Custom_Ext"
        Me.Grp_Custom_Ext.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Ext.Size = New System.Drawing.Size(652, 44)
        Me.Grp_Custom_Ext.TabIndex = 43
        Me.Grp_Custom_Ext.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(348, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Ext
        '
        Me.Dtp_EndDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Ext.Location = New System.Drawing.Point(465, 14)
        Me.Dtp_EndDate_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate_Ext.Name = "Dtp_EndDate_Ext"
        Me.Dtp_EndDate_Ext.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate_Ext.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 17)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Dtp_StartDate_Ext
        '
        Me.Dtp_StartDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Ext.Location = New System.Drawing.Point(165, 14)
        Me.Dtp_StartDate_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate_Ext.Name = "Dtp_StartDate_Ext"
        Me.Dtp_StartDate_Ext.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate_Ext.TabIndex = 29
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(195, 21)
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
        Me.Rb_Custom.Location = New System.Drawing.Point(389, 21)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(273, 566)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(76, 21)
        Me.Chk_SelectLedger.TabIndex = 10
        Me.Chk_SelectLedger.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Grp_TransactionsOptions)
        Me.GroupBox2.Controls.Add(Me.Grp_MastersOptions)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 140)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(1000, 388)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Scrutiny of Ledger A/cs :"
        '
        'Grp_TransactionsOptions
        '
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CashTransUnderUnsecuredLoan)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CreditsCapitalAccountWithoutCash)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_TDSLiabilityDuringYear)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_VchHavingSuspenseAccount)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_FixedAssetHavingCash)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_ExpensesPaidThroughCash)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_VchrWithNoNarrations)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_Payments_CashBankTrans)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_FixedAssetsSoldDuringYear)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CashCrInCapitalAccount)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_FixedAssetsPurchasedDuringYear)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_Receipts_CashBankTrans)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_VchCreditorsHavingJvEntries)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_LongPendingSalaryPayable)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_BadDebts)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_VchDebtorsHavingJvEntries)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_InvestmentAcctHavingCash)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_FixedAssetAdditionsValue)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CreditorsPartyBillWiseOutstanding)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CashLedgerPaymentNature)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_SalesTransAccteJV)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CreditorsBillWiseOutstanding)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_LongPendingStaffAdvances)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_CashLedgerReceiptNature)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_LoansRepayments)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_InterestLatefee)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_IncomeReceivedCash)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_GSTLiabilityDuringYear)
        Me.Grp_TransactionsOptions.Controls.Add(Me.Chk_PrepaidExpenses_BillWise)
        Me.Grp_TransactionsOptions.Location = New System.Drawing.Point(361, 22)
        Me.Grp_TransactionsOptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_TransactionsOptions.Name = "Grp_TransactionsOptions"
        Me.Grp_TransactionsOptions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_TransactionsOptions.Size = New System.Drawing.Size(627, 363)
        Me.Grp_TransactionsOptions.TabIndex = 101
        Me.Grp_TransactionsOptions.TabStop = False
        Me.Grp_TransactionsOptions.Text = "Transactions :"
        '
        'Chk_CashTransUnderUnsecuredLoan
        '
        Me.Chk_CashTransUnderUnsecuredLoan.AutoSize = True
        Me.Chk_CashTransUnderUnsecuredLoan.Location = New System.Drawing.Point(297, 158)
        Me.Chk_CashTransUnderUnsecuredLoan.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashTransUnderUnsecuredLoan.Name = "Chk_CashTransUnderUnsecuredLoan"
        Me.Chk_CashTransUnderUnsecuredLoan.Size = New System.Drawing.Size(283, 20)
        Me.Chk_CashTransUnderUnsecuredLoan.TabIndex = 27
        Me.Chk_CashTransUnderUnsecuredLoan.Text = "Cash Transactions Under Unsecured Loan"
        Me.Chk_CashTransUnderUnsecuredLoan.UseVisualStyleBackColor = True
        '
        'Chk_CreditsCapitalAccountWithoutCash
        '
        Me.Chk_CreditsCapitalAccountWithoutCash.AutoSize = True
        Me.Chk_CreditsCapitalAccountWithoutCash.Location = New System.Drawing.Point(297, 224)
        Me.Chk_CreditsCapitalAccountWithoutCash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditsCapitalAccountWithoutCash.Name = "Chk_CreditsCapitalAccountWithoutCash"
        Me.Chk_CreditsCapitalAccountWithoutCash.Size = New System.Drawing.Size(248, 20)
        Me.Chk_CreditsCapitalAccountWithoutCash.TabIndex = 26
        Me.Chk_CreditsCapitalAccountWithoutCash.Text = "Credits Capital Account Without Cash"
        Me.Chk_CreditsCapitalAccountWithoutCash.UseVisualStyleBackColor = True
        '
        'Chk_TDSLiabilityDuringYear
        '
        Me.Chk_TDSLiabilityDuringYear.AutoSize = True
        Me.Chk_TDSLiabilityDuringYear.Location = New System.Drawing.Point(13, 25)
        Me.Chk_TDSLiabilityDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDSLiabilityDuringYear.Name = "Chk_TDSLiabilityDuringYear"
        Me.Chk_TDSLiabilityDuringYear.Size = New System.Drawing.Size(200, 20)
        Me.Chk_TDSLiabilityDuringYear.TabIndex = 13
        Me.Chk_TDSLiabilityDuringYear.Text = "TDS Liability During the Year"
        Me.Chk_TDSLiabilityDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_VchHavingSuspenseAccount
        '
        Me.Chk_VchHavingSuspenseAccount.AutoSize = True
        Me.Chk_VchHavingSuspenseAccount.Location = New System.Drawing.Point(297, 290)
        Me.Chk_VchHavingSuspenseAccount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VchHavingSuspenseAccount.Name = "Chk_VchHavingSuspenseAccount"
        Me.Chk_VchHavingSuspenseAccount.Size = New System.Drawing.Size(247, 20)
        Me.Chk_VchHavingSuspenseAccount.TabIndex = 20
        Me.Chk_VchHavingSuspenseAccount.Text = "Vouchers Having Suspense Account"
        Me.Chk_VchHavingSuspenseAccount.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetHavingCash
        '
        Me.Chk_FixedAssetHavingCash.AutoSize = True
        Me.Chk_FixedAssetHavingCash.Location = New System.Drawing.Point(297, 47)
        Me.Chk_FixedAssetHavingCash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_FixedAssetHavingCash.Name = "Chk_FixedAssetHavingCash"
        Me.Chk_FixedAssetHavingCash.Size = New System.Drawing.Size(237, 20)
        Me.Chk_FixedAssetHavingCash.TabIndex = 33
        Me.Chk_FixedAssetHavingCash.Text = "Fixed Asset Accounts Having Cash"
        Me.Chk_FixedAssetHavingCash.UseVisualStyleBackColor = True
        '
        'Chk_ExpensesPaidThroughCash
        '
        Me.Chk_ExpensesPaidThroughCash.AutoSize = True
        Me.Chk_ExpensesPaidThroughCash.Location = New System.Drawing.Point(297, 313)
        Me.Chk_ExpensesPaidThroughCash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpensesPaidThroughCash.Name = "Chk_ExpensesPaidThroughCash"
        Me.Chk_ExpensesPaidThroughCash.Size = New System.Drawing.Size(207, 20)
        Me.Chk_ExpensesPaidThroughCash.TabIndex = 37
        Me.Chk_ExpensesPaidThroughCash.Text = "Expenses Paid Through Cash"
        Me.Chk_ExpensesPaidThroughCash.UseVisualStyleBackColor = True
        '
        'Chk_VchrWithNoNarrations
        '
        Me.Chk_VchrWithNoNarrations.AutoSize = True
        Me.Chk_VchrWithNoNarrations.Location = New System.Drawing.Point(13, 47)
        Me.Chk_VchrWithNoNarrations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VchrWithNoNarrations.Name = "Chk_VchrWithNoNarrations"
        Me.Chk_VchrWithNoNarrations.Size = New System.Drawing.Size(201, 20)
        Me.Chk_VchrWithNoNarrations.TabIndex = 14
        Me.Chk_VchrWithNoNarrations.Text = "Vouchers With No Narrations"
        Me.Chk_VchrWithNoNarrations.UseVisualStyleBackColor = True
        '
        'Chk_Payments_CashBankTrans
        '
        Me.Chk_Payments_CashBankTrans.AutoSize = True
        Me.Chk_Payments_CashBankTrans.Location = New System.Drawing.Point(297, 135)
        Me.Chk_Payments_CashBankTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Payments_CashBankTrans.Name = "Chk_Payments_CashBankTrans"
        Me.Chk_Payments_CashBankTrans.Size = New System.Drawing.Size(257, 20)
        Me.Chk_Payments_CashBankTrans.TabIndex = 25
        Me.Chk_Payments_CashBankTrans.Text = "Payments - Cash && Bank Transactions"
        Me.Chk_Payments_CashBankTrans.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsSoldDuringYear
        '
        Me.Chk_FixedAssetsSoldDuringYear.AutoSize = True
        Me.Chk_FixedAssetsSoldDuringYear.Location = New System.Drawing.Point(297, 69)
        Me.Chk_FixedAssetsSoldDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_FixedAssetsSoldDuringYear.Name = "Chk_FixedAssetsSoldDuringYear"
        Me.Chk_FixedAssetsSoldDuringYear.Size = New System.Drawing.Size(232, 20)
        Me.Chk_FixedAssetsSoldDuringYear.TabIndex = 15
        Me.Chk_FixedAssetsSoldDuringYear.Text = "Fixed Assets Sold During the Year"
        Me.Chk_FixedAssetsSoldDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_CashCrInCapitalAccount
        '
        Me.Chk_CashCrInCapitalAccount.AutoSize = True
        Me.Chk_CashCrInCapitalAccount.Location = New System.Drawing.Point(13, 290)
        Me.Chk_CashCrInCapitalAccount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashCrInCapitalAccount.Name = "Chk_CashCrInCapitalAccount"
        Me.Chk_CashCrInCapitalAccount.Size = New System.Drawing.Size(214, 20)
        Me.Chk_CashCrInCapitalAccount.TabIndex = 32
        Me.Chk_CashCrInCapitalAccount.Text = "Cash Credits In Capital Account"
        Me.Chk_CashCrInCapitalAccount.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsPurchasedDuringYear
        '
        Me.Chk_FixedAssetsPurchasedDuringYear.AutoSize = True
        Me.Chk_FixedAssetsPurchasedDuringYear.Location = New System.Drawing.Point(297, 91)
        Me.Chk_FixedAssetsPurchasedDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_FixedAssetsPurchasedDuringYear.Name = "Chk_FixedAssetsPurchasedDuringYear"
        Me.Chk_FixedAssetsPurchasedDuringYear.Size = New System.Drawing.Size(269, 20)
        Me.Chk_FixedAssetsPurchasedDuringYear.TabIndex = 16
        Me.Chk_FixedAssetsPurchasedDuringYear.Text = "Fixed Assets Purchased During the Year"
        Me.Chk_FixedAssetsPurchasedDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_Receipts_CashBankTrans
        '
        Me.Chk_Receipts_CashBankTrans.AutoSize = True
        Me.Chk_Receipts_CashBankTrans.Location = New System.Drawing.Point(297, 113)
        Me.Chk_Receipts_CashBankTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Receipts_CashBankTrans.Name = "Chk_Receipts_CashBankTrans"
        Me.Chk_Receipts_CashBankTrans.Size = New System.Drawing.Size(251, 20)
        Me.Chk_Receipts_CashBankTrans.TabIndex = 24
        Me.Chk_Receipts_CashBankTrans.Text = "Receipts - Cash && Bank Transactions"
        Me.Chk_Receipts_CashBankTrans.UseVisualStyleBackColor = True
        '
        'Chk_VchCreditorsHavingJvEntries
        '
        Me.Chk_VchCreditorsHavingJvEntries.AutoSize = True
        Me.Chk_VchCreditorsHavingJvEntries.Location = New System.Drawing.Point(297, 268)
        Me.Chk_VchCreditorsHavingJvEntries.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VchCreditorsHavingJvEntries.Name = "Chk_VchCreditorsHavingJvEntries"
        Me.Chk_VchCreditorsHavingJvEntries.Size = New System.Drawing.Size(282, 20)
        Me.Chk_VchCreditorsHavingJvEntries.TabIndex = 22
        Me.Chk_VchCreditorsHavingJvEntries.Text = "Vouchers in Creditors ledgers having JV(s)"
        Me.Chk_VchCreditorsHavingJvEntries.UseVisualStyleBackColor = True
        '
        'Chk_LongPendingSalaryPayable
        '
        Me.Chk_LongPendingSalaryPayable.AutoSize = True
        Me.Chk_LongPendingSalaryPayable.Location = New System.Drawing.Point(13, 113)
        Me.Chk_LongPendingSalaryPayable.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LongPendingSalaryPayable.Name = "Chk_LongPendingSalaryPayable"
        Me.Chk_LongPendingSalaryPayable.Size = New System.Drawing.Size(208, 20)
        Me.Chk_LongPendingSalaryPayable.TabIndex = 17
        Me.Chk_LongPendingSalaryPayable.Text = "Long Pending Salary Payable"
        Me.Chk_LongPendingSalaryPayable.UseVisualStyleBackColor = True
        '
        'Chk_BadDebts
        '
        Me.Chk_BadDebts.AutoSize = True
        Me.Chk_BadDebts.Location = New System.Drawing.Point(13, 135)
        Me.Chk_BadDebts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BadDebts.Name = "Chk_BadDebts"
        Me.Chk_BadDebts.Size = New System.Drawing.Size(93, 20)
        Me.Chk_BadDebts.TabIndex = 18
        Me.Chk_BadDebts.Text = "Bad Debts"
        Me.Chk_BadDebts.UseVisualStyleBackColor = True
        '
        'Chk_VchDebtorsHavingJvEntries
        '
        Me.Chk_VchDebtorsHavingJvEntries.AutoSize = True
        Me.Chk_VchDebtorsHavingJvEntries.Location = New System.Drawing.Point(297, 246)
        Me.Chk_VchDebtorsHavingJvEntries.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VchDebtorsHavingJvEntries.Name = "Chk_VchDebtorsHavingJvEntries"
        Me.Chk_VchDebtorsHavingJvEntries.Size = New System.Drawing.Size(279, 20)
        Me.Chk_VchDebtorsHavingJvEntries.TabIndex = 21
        Me.Chk_VchDebtorsHavingJvEntries.Text = "Vouchers in Debitors ledgers having JV(s)"
        Me.Chk_VchDebtorsHavingJvEntries.UseVisualStyleBackColor = True
        '
        'Chk_InvestmentAcctHavingCash
        '
        Me.Chk_InvestmentAcctHavingCash.AutoSize = True
        Me.Chk_InvestmentAcctHavingCash.Location = New System.Drawing.Point(13, 268)
        Me.Chk_InvestmentAcctHavingCash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_InvestmentAcctHavingCash.Name = "Chk_InvestmentAcctHavingCash"
        Me.Chk_InvestmentAcctHavingCash.Size = New System.Drawing.Size(231, 20)
        Me.Chk_InvestmentAcctHavingCash.TabIndex = 34
        Me.Chk_InvestmentAcctHavingCash.Text = "Investment Accounts Having Cash"
        Me.Chk_InvestmentAcctHavingCash.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetAdditionsValue
        '
        Me.Chk_FixedAssetAdditionsValue.AutoSize = True
        Me.Chk_FixedAssetAdditionsValue.Location = New System.Drawing.Point(297, 25)
        Me.Chk_FixedAssetAdditionsValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_FixedAssetAdditionsValue.Name = "Chk_FixedAssetAdditionsValue"
        Me.Chk_FixedAssetAdditionsValue.Size = New System.Drawing.Size(203, 20)
        Me.Chk_FixedAssetAdditionsValue.TabIndex = 23
        Me.Chk_FixedAssetAdditionsValue.Text = "Fixed Asset - Additions Value"
        Me.Chk_FixedAssetAdditionsValue.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsPartyBillWiseOutstanding
        '
        Me.Chk_CreditorsPartyBillWiseOutstanding.AutoSize = True
        Me.Chk_CreditorsPartyBillWiseOutstanding.Location = New System.Drawing.Point(297, 202)
        Me.Chk_CreditorsPartyBillWiseOutstanding.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsPartyBillWiseOutstanding.Name = "Chk_CreditorsPartyBillWiseOutstanding"
        Me.Chk_CreditorsPartyBillWiseOutstanding.Size = New System.Drawing.Size(288, 20)
        Me.Chk_CreditorsPartyBillWiseOutstanding.TabIndex = 6
        Me.Chk_CreditorsPartyBillWiseOutstanding.Text = "Creditors - Bill Wise Outstanding > 180 Days"
        Me.Chk_CreditorsPartyBillWiseOutstanding.UseVisualStyleBackColor = True
        '
        'Chk_CashLedgerPaymentNature
        '
        Me.Chk_CashLedgerPaymentNature.AutoSize = True
        Me.Chk_CashLedgerPaymentNature.Location = New System.Drawing.Point(13, 335)
        Me.Chk_CashLedgerPaymentNature.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashLedgerPaymentNature.Name = "Chk_CashLedgerPaymentNature"
        Me.Chk_CashLedgerPaymentNature.Size = New System.Drawing.Size(234, 20)
        Me.Chk_CashLedgerPaymentNature.TabIndex = 9
        Me.Chk_CashLedgerPaymentNature.Text = "Cash Ledger With Payment Nature"
        Me.Chk_CashLedgerPaymentNature.UseVisualStyleBackColor = True
        '
        'Chk_SalesTransAccteJV
        '
        Me.Chk_SalesTransAccteJV.AutoSize = True
        Me.Chk_SalesTransAccteJV.Location = New System.Drawing.Point(13, 158)
        Me.Chk_SalesTransAccteJV.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SalesTransAccteJV.Name = "Chk_SalesTransAccteJV"
        Me.Chk_SalesTransAccteJV.Size = New System.Drawing.Size(201, 20)
        Me.Chk_SalesTransAccteJV.TabIndex = 19
        Me.Chk_SalesTransAccteJV.Text = "Sales Trans Accounted in JV"
        Me.Chk_SalesTransAccteJV.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsBillWiseOutstanding
        '
        Me.Chk_CreditorsBillWiseOutstanding.AutoSize = True
        Me.Chk_CreditorsBillWiseOutstanding.Location = New System.Drawing.Point(297, 180)
        Me.Chk_CreditorsBillWiseOutstanding.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsBillWiseOutstanding.Name = "Chk_CreditorsBillWiseOutstanding"
        Me.Chk_CreditorsBillWiseOutstanding.Size = New System.Drawing.Size(281, 20)
        Me.Chk_CreditorsBillWiseOutstanding.TabIndex = 5
        Me.Chk_CreditorsBillWiseOutstanding.Text = "Creditors - Bill Wise Outstanding > 45 Days"
        Me.Chk_CreditorsBillWiseOutstanding.UseVisualStyleBackColor = True
        '
        'Chk_LongPendingStaffAdvances
        '
        Me.Chk_LongPendingStaffAdvances.AutoSize = True
        Me.Chk_LongPendingStaffAdvances.Location = New System.Drawing.Point(13, 69)
        Me.Chk_LongPendingStaffAdvances.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LongPendingStaffAdvances.Name = "Chk_LongPendingStaffAdvances"
        Me.Chk_LongPendingStaffAdvances.Size = New System.Drawing.Size(205, 20)
        Me.Chk_LongPendingStaffAdvances.TabIndex = 10
        Me.Chk_LongPendingStaffAdvances.Text = "Long Pending Staff Advances"
        Me.Chk_LongPendingStaffAdvances.UseVisualStyleBackColor = True
        '
        'Chk_CashLedgerReceiptNature
        '
        Me.Chk_CashLedgerReceiptNature.AutoSize = True
        Me.Chk_CashLedgerReceiptNature.Location = New System.Drawing.Point(13, 313)
        Me.Chk_CashLedgerReceiptNature.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashLedgerReceiptNature.Name = "Chk_CashLedgerReceiptNature"
        Me.Chk_CashLedgerReceiptNature.Size = New System.Drawing.Size(228, 20)
        Me.Chk_CashLedgerReceiptNature.TabIndex = 8
        Me.Chk_CashLedgerReceiptNature.Text = "Cash Ledger With Receipt Nature"
        Me.Chk_CashLedgerReceiptNature.UseVisualStyleBackColor = True
        '
        'Chk_LoansRepayments
        '
        Me.Chk_LoansRepayments.AutoSize = True
        Me.Chk_LoansRepayments.Location = New System.Drawing.Point(13, 91)
        Me.Chk_LoansRepayments.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LoansRepayments.Name = "Chk_LoansRepayments"
        Me.Chk_LoansRepayments.Size = New System.Drawing.Size(153, 20)
        Me.Chk_LoansRepayments.TabIndex = 11
        Me.Chk_LoansRepayments.Text = "Loans - Repayments"
        Me.Chk_LoansRepayments.UseVisualStyleBackColor = True
        '
        'Chk_InterestLatefee
        '
        Me.Chk_InterestLatefee.AutoSize = True
        Me.Chk_InterestLatefee.Location = New System.Drawing.Point(13, 180)
        Me.Chk_InterestLatefee.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_InterestLatefee.Name = "Chk_InterestLatefee"
        Me.Chk_InterestLatefee.Size = New System.Drawing.Size(149, 20)
        Me.Chk_InterestLatefee.TabIndex = 12
        Me.Chk_InterestLatefee.Text = "Interest and Late fee"
        Me.Chk_InterestLatefee.UseVisualStyleBackColor = True
        '
        'Chk_IncomeReceivedCash
        '
        Me.Chk_IncomeReceivedCash.AutoSize = True
        Me.Chk_IncomeReceivedCash.Location = New System.Drawing.Point(13, 202)
        Me.Chk_IncomeReceivedCash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IncomeReceivedCash.Name = "Chk_IncomeReceivedCash"
        Me.Chk_IncomeReceivedCash.Size = New System.Drawing.Size(182, 20)
        Me.Chk_IncomeReceivedCash.TabIndex = 28
        Me.Chk_IncomeReceivedCash.Text = "Income Received In Cash"
        Me.Chk_IncomeReceivedCash.UseVisualStyleBackColor = True
        '
        'Chk_GSTLiabilityDuringYear
        '
        Me.Chk_GSTLiabilityDuringYear.AutoSize = True
        Me.Chk_GSTLiabilityDuringYear.Location = New System.Drawing.Point(13, 224)
        Me.Chk_GSTLiabilityDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GSTLiabilityDuringYear.Name = "Chk_GSTLiabilityDuringYear"
        Me.Chk_GSTLiabilityDuringYear.Size = New System.Drawing.Size(200, 20)
        Me.Chk_GSTLiabilityDuringYear.TabIndex = 31
        Me.Chk_GSTLiabilityDuringYear.Text = "GST Liability During the Year"
        Me.Chk_GSTLiabilityDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpenses_BillWise
        '
        Me.Chk_PrepaidExpenses_BillWise.AutoSize = True
        Me.Chk_PrepaidExpenses_BillWise.Location = New System.Drawing.Point(13, 246)
        Me.Chk_PrepaidExpenses_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrepaidExpenses_BillWise.Name = "Chk_PrepaidExpenses_BillWise"
        Me.Chk_PrepaidExpenses_BillWise.Size = New System.Drawing.Size(202, 20)
        Me.Chk_PrepaidExpenses_BillWise.TabIndex = 36
        Me.Chk_PrepaidExpenses_BillWise.Text = "Prepaid Expenses - Bill Wise"
        Me.Chk_PrepaidExpenses_BillWise.UseVisualStyleBackColor = True
        '
        'Grp_MastersOptions
        '
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_CustomerWithBillWiseNo)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_SuppliersWithBillWiseNo)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_AdvanceFromCustomers)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_DebtorsHavingSmallBal)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_CreditorsHavingSmallBal)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_CustomersSuppliersWithDuplicates)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_Debtors_OBAndCashInOutFlow)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_PrepaidExpensesOB)
        Me.Grp_MastersOptions.Controls.Add(Me.Chk_Balance_CapitalWorkPro)
        Me.Grp_MastersOptions.Location = New System.Drawing.Point(5, 22)
        Me.Grp_MastersOptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_MastersOptions.Name = "Grp_MastersOptions"
        Me.Grp_MastersOptions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_MastersOptions.Size = New System.Drawing.Size(347, 363)
        Me.Grp_MastersOptions.TabIndex = 100
        Me.Grp_MastersOptions.TabStop = False
        Me.Grp_MastersOptions.Text = "Masters :"
        '
        'Chk_CustomerWithBillWiseNo
        '
        Me.Chk_CustomerWithBillWiseNo.AutoSize = True
        Me.Chk_CustomerWithBillWiseNo.Location = New System.Drawing.Point(9, 25)
        Me.Chk_CustomerWithBillWiseNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CustomerWithBillWiseNo.Name = "Chk_CustomerWithBillWiseNo"
        Me.Chk_CustomerWithBillWiseNo.Size = New System.Drawing.Size(205, 20)
        Me.Chk_CustomerWithBillWiseNo.TabIndex = 0
        Me.Chk_CustomerWithBillWiseNo.Text = "Customer Where Bill Wise No"
        Me.Chk_CustomerWithBillWiseNo.UseVisualStyleBackColor = True
        '
        'Chk_SuppliersWithBillWiseNo
        '
        Me.Chk_SuppliersWithBillWiseNo.AutoSize = True
        Me.Chk_SuppliersWithBillWiseNo.Location = New System.Drawing.Point(9, 47)
        Me.Chk_SuppliersWithBillWiseNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SuppliersWithBillWiseNo.Name = "Chk_SuppliersWithBillWiseNo"
        Me.Chk_SuppliersWithBillWiseNo.Size = New System.Drawing.Size(205, 20)
        Me.Chk_SuppliersWithBillWiseNo.TabIndex = 4
        Me.Chk_SuppliersWithBillWiseNo.Text = "Suppliers Where Bill Wise No"
        Me.Chk_SuppliersWithBillWiseNo.UseVisualStyleBackColor = True
        '
        'Chk_AdvanceFromCustomers
        '
        Me.Chk_AdvanceFromCustomers.AutoSize = True
        Me.Chk_AdvanceFromCustomers.Location = New System.Drawing.Point(9, 91)
        Me.Chk_AdvanceFromCustomers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AdvanceFromCustomers.Name = "Chk_AdvanceFromCustomers"
        Me.Chk_AdvanceFromCustomers.Size = New System.Drawing.Size(184, 20)
        Me.Chk_AdvanceFromCustomers.TabIndex = 35
        Me.Chk_AdvanceFromCustomers.Text = "Advance From Customers"
        Me.Chk_AdvanceFromCustomers.UseVisualStyleBackColor = True
        '
        'Chk_DebtorsHavingSmallBal
        '
        Me.Chk_DebtorsHavingSmallBal.AutoSize = True
        Me.Chk_DebtorsHavingSmallBal.Location = New System.Drawing.Point(9, 158)
        Me.Chk_DebtorsHavingSmallBal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DebtorsHavingSmallBal.Name = "Chk_DebtorsHavingSmallBal"
        Me.Chk_DebtorsHavingSmallBal.Size = New System.Drawing.Size(273, 20)
        Me.Chk_DebtorsHavingSmallBal.TabIndex = 29
        Me.Chk_DebtorsHavingSmallBal.Text = "Debtors Ledgers Having Small Balances"
        Me.Chk_DebtorsHavingSmallBal.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsHavingSmallBal
        '
        Me.Chk_CreditorsHavingSmallBal.AutoSize = True
        Me.Chk_CreditorsHavingSmallBal.Location = New System.Drawing.Point(9, 180)
        Me.Chk_CreditorsHavingSmallBal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsHavingSmallBal.Name = "Chk_CreditorsHavingSmallBal"
        Me.Chk_CreditorsHavingSmallBal.Size = New System.Drawing.Size(279, 20)
        Me.Chk_CreditorsHavingSmallBal.TabIndex = 30
        Me.Chk_CreditorsHavingSmallBal.Text = "Creditors Ledgers Having Small Balances"
        Me.Chk_CreditorsHavingSmallBal.UseVisualStyleBackColor = True
        '
        'Chk_CustomersSuppliersWithDuplicates
        '
        Me.Chk_CustomersSuppliersWithDuplicates.AutoSize = True
        Me.Chk_CustomersSuppliersWithDuplicates.Location = New System.Drawing.Point(9, 202)
        Me.Chk_CustomersSuppliersWithDuplicates.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CustomersSuppliersWithDuplicates.Name = "Chk_CustomersSuppliersWithDuplicates"
        Me.Chk_CustomersSuppliersWithDuplicates.Size = New System.Drawing.Size(305, 20)
        Me.Chk_CustomersSuppliersWithDuplicates.TabIndex = 7
        Me.Chk_CustomersSuppliersWithDuplicates.Text = "Customers && Suppliers With Duplicates GSTIN"
        Me.Chk_CustomersSuppliersWithDuplicates.UseVisualStyleBackColor = True
        '
        'Chk_Debtors_OBAndCashInOutFlow
        '
        Me.Chk_Debtors_OBAndCashInOutFlow.AutoSize = True
        Me.Chk_Debtors_OBAndCashInOutFlow.Location = New System.Drawing.Point(9, 113)
        Me.Chk_Debtors_OBAndCashInOutFlow.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Debtors_OBAndCashInOutFlow.Name = "Chk_Debtors_OBAndCashInOutFlow"
        Me.Chk_Debtors_OBAndCashInOutFlow.Size = New System.Drawing.Size(231, 20)
        Me.Chk_Debtors_OBAndCashInOutFlow.TabIndex = 1
        Me.Chk_Debtors_OBAndCashInOutFlow.Text = "Debtors - OB && Cash ln && Out Flow"
        Me.Chk_Debtors_OBAndCashInOutFlow.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpensesOB
        '
        Me.Chk_PrepaidExpensesOB.AutoSize = True
        Me.Chk_PrepaidExpensesOB.Location = New System.Drawing.Point(9, 69)
        Me.Chk_PrepaidExpensesOB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrepaidExpensesOB.Name = "Chk_PrepaidExpensesOB"
        Me.Chk_PrepaidExpensesOB.Size = New System.Drawing.Size(169, 20)
        Me.Chk_PrepaidExpensesOB.TabIndex = 3
        Me.Chk_PrepaidExpensesOB.Text = "Prepaid Expenses - OB"
        Me.Chk_PrepaidExpensesOB.UseVisualStyleBackColor = True
        '
        'Chk_Balance_CapitalWorkPro
        '
        Me.Chk_Balance_CapitalWorkPro.AutoSize = True
        Me.Chk_Balance_CapitalWorkPro.Location = New System.Drawing.Point(9, 135)
        Me.Chk_Balance_CapitalWorkPro.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Balance_CapitalWorkPro.Name = "Chk_Balance_CapitalWorkPro"
        Me.Chk_Balance_CapitalWorkPro.Size = New System.Drawing.Size(243, 20)
        Me.Chk_Balance_CapitalWorkPro.TabIndex = 2
        Me.Chk_Balance_CapitalWorkPro.Text = "Balance in Capital Work in Progress"
        Me.Chk_Balance_CapitalWorkPro.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(905, 561)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Cancel.TabIndex = 49
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(797, 561)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 33)
        Me.Btn_OK.TabIndex = 48
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(116, 561)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 33)
        Me.Btn_QuickTip.TabIndex = 51
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(8, 561)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Help.TabIndex = 50
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(12, 534)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 52
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(159, 534)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 53
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.AllowUserToDeleteRows = False
        Me.Dgv_Display.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.Column2, Me.Deletion, Me.ClBal, Me.Column1})
        Me.Dgv_Display.GridColor = System.Drawing.Color.Gray
        Me.Dgv_Display.Location = New System.Drawing.Point(273, 538)
        Me.Dgv_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.ReadOnly = True
        Me.Dgv_Display.RowHeadersWidth = 51
        Me.Dgv_Display.Size = New System.Drawing.Size(77, 21)
        Me.Dgv_Display.TabIndex = 20
        Me.Dgv_Display.Visible = False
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
        Me.Col_VchType.HeaderText = "Party_Name"
        Me.Col_VchType.MinimumWidth = 6
        Me.Col_VchType.Name = "Col_VchType"
        Me.Col_VchType.ReadOnly = True
        Me.Col_VchType.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "Opening_Amount"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 125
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
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(359, 538)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(77, 21)
        Me.DGV_DisplayExt.TabIndex = 97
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
        Me.DataGridViewTextBoxColumn37.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Vch Number"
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
        'DGV_Voucher
        '
        Me.DGV_Voucher.AllowUserToAddRows = False
        Me.DGV_Voucher.AllowUserToDeleteRows = False
        Me.DGV_Voucher.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Voucher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Voucher.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.Narration})
        Me.DGV_Voucher.Location = New System.Drawing.Point(439, 538)
        Me.DGV_Voucher.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Voucher.Name = "DGV_Voucher"
        Me.DGV_Voucher.ReadOnly = True
        Me.DGV_Voucher.RowHeadersWidth = 51
        Me.DGV_Voucher.Size = New System.Drawing.Size(77, 21)
        Me.DGV_Voucher.TabIndex = 98
        Me.DGV_Voucher.Visible = False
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
        'Narration
        '
        Me.Narration.HeaderText = "Narration"
        Me.Narration.MinimumWidth = 6
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        Me.Narration.Width = 125
        '
        'DGV_CashBankTrans
        '
        Me.DGV_CashBankTrans.AllowUserToAddRows = False
        Me.DGV_CashBankTrans.AllowUserToDeleteRows = False
        Me.DGV_CashBankTrans.BackgroundColor = System.Drawing.Color.White
        Me.DGV_CashBankTrans.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_CashBankTrans.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column8, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn20, Me.Column12, Me.Column11})
        Me.DGV_CashBankTrans.Location = New System.Drawing.Point(523, 538)
        Me.DGV_CashBankTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_CashBankTrans.Name = "DGV_CashBankTrans"
        Me.DGV_CashBankTrans.ReadOnly = True
        Me.DGV_CashBankTrans.RowHeadersWidth = 51
        Me.DGV_CashBankTrans.Size = New System.Drawing.Size(77, 21)
        Me.DGV_CashBankTrans.TabIndex = 99
        Me.DGV_CashBankTrans.Visible = False
        '
        'Column8
        '
        Me.Column8.HeaderText = "Date"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 350
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'Column12
        '
        Me.Column12.HeaderText = "Debit"
        Me.Column12.MinimumWidth = 6
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Credit"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'Grp_LedgersOrVouchers
        '
        Me.Grp_LedgersOrVouchers.Controls.Add(Me.Rb_Ledgers)
        Me.Grp_LedgersOrVouchers.Controls.Add(Me.Rb_Vouchers)
        Me.Grp_LedgersOrVouchers.Location = New System.Drawing.Point(367, 102)
        Me.Grp_LedgersOrVouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_LedgersOrVouchers.Name = "Grp_LedgersOrVouchers"
        Me.Grp_LedgersOrVouchers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_LedgersOrVouchers.Size = New System.Drawing.Size(639, 43)
        Me.Grp_LedgersOrVouchers.TabIndex = 100
        Me.Grp_LedgersOrVouchers.TabStop = False
        Me.Grp_LedgersOrVouchers.Text = "For Transactions :"
        '
        'Rb_Ledgers
        '
        Me.Rb_Ledgers.AutoSize = True
        Me.Rb_Ledgers.Location = New System.Drawing.Point(297, 15)
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledgers.Name = "Rb_Ledgers"
        Me.Rb_Ledgers.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledgers.TabIndex = 1
        Me.Rb_Ledgers.TabStop = True
        Me.Rb_Ledgers.Text = "Ledgers"
        Me.Rb_Ledgers.UseVisualStyleBackColor = True
        '
        'Rb_Vouchers
        '
        Me.Rb_Vouchers.AutoSize = True
        Me.Rb_Vouchers.Checked = True
        Me.Rb_Vouchers.Location = New System.Drawing.Point(137, 15)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.TabStop = True
        Me.Rb_Vouchers.Text = "Vouchers"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(359, 566)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(64, 20)
        Me.RTxt_XML.TabIndex = 101
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(605, 538)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(79, 21)
        Me.DGV_LedVch_Summary.TabIndex = 154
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
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 350
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "CorrLedgerName"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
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
        'DGV_LedVch_Summary1
        '
        Me.DGV_LedVch_Summary1.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary1.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn31, Me.Column7, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.Column3})
        Me.DGV_LedVch_Summary1.Location = New System.Drawing.Point(692, 538)
        Me.DGV_LedVch_Summary1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary1.Name = "DGV_LedVch_Summary1"
        Me.DGV_LedVch_Summary1.ReadOnly = True
        Me.DGV_LedVch_Summary1.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary1.Size = New System.Drawing.Size(76, 21)
        Me.DGV_LedVch_Summary1.TabIndex = 155
        Me.DGV_LedVch_Summary1.Visible = False
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 350
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 350
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Vch Number"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Narration"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(439, 566)
        Me.Chk_SelectLedger1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(76, 21)
        Me.Chk_SelectLedger1.TabIndex = 158
        Me.Chk_SelectLedger1.Visible = False
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(523, 561)
        Me.RTxt_XML1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(76, 27)
        Me.RTxt_XML1.TabIndex = 159
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 570)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 18)
        Me.ProgressBar1.Visible = False
        '
        'Frm_LedgerScrutiny_3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1014, 600)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.RTxt_XML1)
        Me.Controls.Add(Me.Chk_SelectLedger1)
        Me.Controls.Add(Me.DGV_LedVch_Summary1)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Grp_LedgersOrVouchers)
        Me.Controls.Add(Me.Chk_SelectLedger)
        Me.Controls.Add(Me.DGV_CashBankTrans)
        Me.Controls.Add(Me.DGV_Voucher)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.Dgv_Display)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_LedgerScrutiny_3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ledger Scrutiny 3"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_Custom_Ext.ResumeLayout(False)
        Me.Grp_Custom_Ext.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Grp_TransactionsOptions.ResumeLayout(False)
        Me.Grp_TransactionsOptions.PerformLayout()
        Me.Grp_MastersOptions.ResumeLayout(False)
        Me.Grp_MastersOptions.PerformLayout()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Voucher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_CashBankTrans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_LedgersOrVouchers.ResumeLayout(False)
        Me.Grp_LedgersOrVouchers.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
