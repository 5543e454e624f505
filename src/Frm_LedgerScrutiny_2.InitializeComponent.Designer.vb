Partial Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_LedgerScrutiny_2))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Grp_Custom_Ext = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_CashPymtGr2L = New System.Windows.Forms.CheckBox()
        Me.Chk_CashRctGr2L = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeVchwithGST = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_BreakupExpenseLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_CashPymtGr10k = New System.Windows.Forms.CheckBox()
        Me.Chk_CashRctGr10k = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_BreakupIncomeLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchwithoutTDS = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchwithTDS = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_PurchaseBy_ProductType = New System.Windows.Forms.CheckBox()
        Me.Chk_IncomeVchwithoutGST = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchWithGST = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_PurchaseBy_PurchaseType = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseVchWithoutGST = New System.Windows.Forms.CheckBox()
        Me.Chk_SellerWithoutGSTNo = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_SalesBy_ProductType = New System.Windows.Forms.CheckBox()
        Me.Chk_CustomerWithoutGSTNo = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvanceFromCustomer = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_SalesBy_SalesType = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvanceToSuppliers = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvanceToStaff = New System.Windows.Forms.CheckBox()
        Me.Chk_CusSupWithDupGSTNo = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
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
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_Custom_Ext.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grp_Custom_Ext)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(548, 100)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'Grp_Custom_Ext
        '
        Me.Grp_Custom_Ext.Controls.Add(Me.Label1)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_EndDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_StartDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Label6)
        Me.Grp_Custom_Ext.Location = New System.Drawing.Point(217, 34)
        Me.Grp_Custom_Ext.Name = "Grp_Custom_Ext"
        Me.Grp_Custom_Ext.Size = New System.Drawing.Size(254, 62)
        Me.Grp_Custom_Ext.TabIndex = 43
        Me.Grp_Custom_Ext.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Ext
        '
        Me.Dtp_EndDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Ext.Location = New System.Drawing.Point(120, 37)
        Me.Dtp_EndDate_Ext.Name = "Dtp_EndDate_Ext"
        Me.Dtp_EndDate_Ext.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_EndDate_Ext.TabIndex = 30
        '
        'Dtp_StartDate_Ext
        '
        Me.Dtp_StartDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Ext.Location = New System.Drawing.Point(120, 13)
        Me.Dtp_StartDate_Ext.Name = "Dtp_StartDate_Ext"
        Me.Dtp_StartDate_Ext.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_StartDate_Ext.TabIndex = 29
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
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(78, 17)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(100, 17)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(224, 17)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_IncomeVchwithGST)
        Me.GroupBox3.Controls.Add(Me.Chk_ExpenseVchwithoutTDS)
        Me.GroupBox3.Controls.Add(Me.Chk_ExpenseVchwithTDS)
        Me.GroupBox3.Controls.Add(Me.Chk_IncomeVchwithoutGST)
        Me.GroupBox3.Controls.Add(Me.Chk_ExpenseVchWithGST)
        Me.GroupBox3.Controls.Add(Me.Chk_ExpenseVchWithoutGST)
        Me.GroupBox3.Controls.Add(Me.Chk_SellerWithoutGSTNo)
        Me.GroupBox3.Controls.Add(Me.Chk_CustomerWithoutGSTNo)
        Me.GroupBox3.Controls.Add(Me.Chk_CusSupWithDupGSTNo)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 113)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(548, 281)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "List of Ledgers :"
        '
        'Chk_CashPymtGr2L
        '
        Me.Chk_CashPymtGr2L.AutoSize = True
        Me.Chk_CashPymtGr2L.Location = New System.Drawing.Point(586, 138)
        Me.Chk_CashPymtGr2L.Name = "Chk_CashPymtGr2L"
        Me.Chk_CashPymtGr2L.Size = New System.Drawing.Size(194, 17)
        Me.Chk_CashPymtGr2L.TabIndex = 21
        Me.Chk_CashPymtGr2L.Text = "Cash Payments more than 2,00,000"
        Me.Chk_CashPymtGr2L.UseVisualStyleBackColor = True
        '
        'Chk_CashRctGr2L
        '
        Me.Chk_CashRctGr2L.AutoSize = True
        Me.Chk_CashRctGr2L.Location = New System.Drawing.Point(586, 91)
        Me.Chk_CashRctGr2L.Name = "Chk_CashRctGr2L"
        Me.Chk_CashRctGr2L.Size = New System.Drawing.Size(190, 17)
        Me.Chk_CashRctGr2L.TabIndex = 20
        Me.Chk_CashRctGr2L.Text = "Cash Receipts more than 2,00,000"
        Me.Chk_CashRctGr2L.UseVisualStyleBackColor = True
        '
        'Chk_IncomeVchwithGST
        '
        Me.Chk_IncomeVchwithGST.AutoSize = True
        Me.Chk_IncomeVchwithGST.Location = New System.Drawing.Point(16, 117)
        Me.Chk_IncomeVchwithGST.Name = "Chk_IncomeVchwithGST"
        Me.Chk_IncomeVchwithGST.Size = New System.Drawing.Size(156, 17)
        Me.Chk_IncomeVchwithGST.TabIndex = 19
        Me.Chk_IncomeVchwithGST.Text = "Income Vouchers with GST"
        Me.Chk_IncomeVchwithGST.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_BreakupExpenseLedgers
        '
        Me.Chk_Monthly_BreakupExpenseLedgers.AutoSize = True
        Me.Chk_Monthly_BreakupExpenseLedgers.Location = New System.Drawing.Point(586, 368)
        Me.Chk_Monthly_BreakupExpenseLedgers.Name = "Chk_Monthly_BreakupExpenseLedgers"
        Me.Chk_Monthly_BreakupExpenseLedgers.Size = New System.Drawing.Size(222, 17)
        Me.Chk_Monthly_BreakupExpenseLedgers.TabIndex = 18
        Me.Chk_Monthly_BreakupExpenseLedgers.Text = "Month-wise Break up of expense Ledgers"
        Me.Chk_Monthly_BreakupExpenseLedgers.UseVisualStyleBackColor = True
        '
        'Chk_CashPymtGr10k
        '
        Me.Chk_CashPymtGr10k.AutoSize = True
        Me.Chk_CashPymtGr10k.Location = New System.Drawing.Point(586, 114)
        Me.Chk_CashPymtGr10k.Name = "Chk_CashPymtGr10k"
        Me.Chk_CashPymtGr10k.Size = New System.Drawing.Size(185, 17)
        Me.Chk_CashPymtGr10k.TabIndex = 8
        Me.Chk_CashPymtGr10k.Text = "Cash Payments more than 10,000"
        Me.Chk_CashPymtGr10k.UseVisualStyleBackColor = True
        '
        'Chk_CashRctGr10k
        '
        Me.Chk_CashRctGr10k.AutoSize = True
        Me.Chk_CashRctGr10k.Location = New System.Drawing.Point(586, 68)
        Me.Chk_CashRctGr10k.Name = "Chk_CashRctGr10k"
        Me.Chk_CashRctGr10k.Size = New System.Drawing.Size(181, 17)
        Me.Chk_CashRctGr10k.TabIndex = 7
        Me.Chk_CashRctGr10k.Text = "Cash Receipts more than 10,000"
        Me.Chk_CashRctGr10k.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_BreakupIncomeLedgers
        '
        Me.Chk_Monthly_BreakupIncomeLedgers.AutoSize = True
        Me.Chk_Monthly_BreakupIncomeLedgers.Location = New System.Drawing.Point(586, 345)
        Me.Chk_Monthly_BreakupIncomeLedgers.Name = "Chk_Monthly_BreakupIncomeLedgers"
        Me.Chk_Monthly_BreakupIncomeLedgers.Size = New System.Drawing.Size(214, 17)
        Me.Chk_Monthly_BreakupIncomeLedgers.TabIndex = 17
        Me.Chk_Monthly_BreakupIncomeLedgers.Text = "Month-wise Breakup of Income Ledgers"
        Me.Chk_Monthly_BreakupIncomeLedgers.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchwithoutTDS
        '
        Me.Chk_ExpenseVchwithoutTDS.AutoSize = True
        Me.Chk_ExpenseVchwithoutTDS.Location = New System.Drawing.Point(16, 186)
        Me.Chk_ExpenseVchwithoutTDS.Name = "Chk_ExpenseVchwithoutTDS"
        Me.Chk_ExpenseVchwithoutTDS.Size = New System.Drawing.Size(177, 17)
        Me.Chk_ExpenseVchwithoutTDS.TabIndex = 6
        Me.Chk_ExpenseVchwithoutTDS.Text = "Expense Vouchers without TDS"
        Me.Chk_ExpenseVchwithoutTDS.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchwithTDS
        '
        Me.Chk_ExpenseVchwithTDS.AutoSize = True
        Me.Chk_ExpenseVchwithTDS.Location = New System.Drawing.Point(16, 163)
        Me.Chk_ExpenseVchwithTDS.Name = "Chk_ExpenseVchwithTDS"
        Me.Chk_ExpenseVchwithTDS.Size = New System.Drawing.Size(162, 17)
        Me.Chk_ExpenseVchwithTDS.TabIndex = 5
        Me.Chk_ExpenseVchwithTDS.Text = "Expense Vouchers with TDS"
        Me.Chk_ExpenseVchwithTDS.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_PurchaseBy_ProductType
        '
        Me.Chk_Monthly_PurchaseBy_ProductType.AutoSize = True
        Me.Chk_Monthly_PurchaseBy_ProductType.Location = New System.Drawing.Point(586, 322)
        Me.Chk_Monthly_PurchaseBy_ProductType.Name = "Chk_Monthly_PurchaseBy_ProductType"
        Me.Chk_Monthly_PurchaseBy_ProductType.Size = New System.Drawing.Size(233, 17)
        Me.Chk_Monthly_PurchaseBy_ProductType.TabIndex = 16
        Me.Chk_Monthly_PurchaseBy_ProductType.Text = "Month-wise Purchases as Per Product Type"
        Me.Chk_Monthly_PurchaseBy_ProductType.UseVisualStyleBackColor = True
        '
        'Chk_IncomeVchwithoutGST
        '
        Me.Chk_IncomeVchwithoutGST.AutoSize = True
        Me.Chk_IncomeVchwithoutGST.Location = New System.Drawing.Point(16, 140)
        Me.Chk_IncomeVchwithoutGST.Name = "Chk_IncomeVchwithoutGST"
        Me.Chk_IncomeVchwithoutGST.Size = New System.Drawing.Size(171, 17)
        Me.Chk_IncomeVchwithoutGST.TabIndex = 4
        Me.Chk_IncomeVchwithoutGST.Text = "Income Vouchers without GST"
        Me.Chk_IncomeVchwithoutGST.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchWithGST
        '
        Me.Chk_ExpenseVchWithGST.AutoSize = True
        Me.Chk_ExpenseVchWithGST.Location = New System.Drawing.Point(16, 71)
        Me.Chk_ExpenseVchWithGST.Name = "Chk_ExpenseVchWithGST"
        Me.Chk_ExpenseVchWithGST.Size = New System.Drawing.Size(162, 17)
        Me.Chk_ExpenseVchWithGST.TabIndex = 3
        Me.Chk_ExpenseVchWithGST.Text = "Expense Vouchers with GST"
        Me.Chk_ExpenseVchWithGST.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_PurchaseBy_PurchaseType
        '
        Me.Chk_Monthly_PurchaseBy_PurchaseType.AutoSize = True
        Me.Chk_Monthly_PurchaseBy_PurchaseType.Location = New System.Drawing.Point(586, 299)
        Me.Chk_Monthly_PurchaseBy_PurchaseType.Name = "Chk_Monthly_PurchaseBy_PurchaseType"
        Me.Chk_Monthly_PurchaseBy_PurchaseType.Size = New System.Drawing.Size(241, 17)
        Me.Chk_Monthly_PurchaseBy_PurchaseType.TabIndex = 15
        Me.Chk_Monthly_PurchaseBy_PurchaseType.Text = "Month-wise Purchases as Per Purchase Type"
        Me.Chk_Monthly_PurchaseBy_PurchaseType.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseVchWithoutGST
        '
        Me.Chk_ExpenseVchWithoutGST.AutoSize = True
        Me.Chk_ExpenseVchWithoutGST.Location = New System.Drawing.Point(16, 94)
        Me.Chk_ExpenseVchWithoutGST.Name = "Chk_ExpenseVchWithoutGST"
        Me.Chk_ExpenseVchWithoutGST.Size = New System.Drawing.Size(177, 17)
        Me.Chk_ExpenseVchWithoutGST.TabIndex = 2
        Me.Chk_ExpenseVchWithoutGST.Text = "Expense Vouchers without GST"
        Me.Chk_ExpenseVchWithoutGST.UseVisualStyleBackColor = True
        '
        'Chk_SellerWithoutGSTNo
        '
        Me.Chk_SellerWithoutGSTNo.AutoSize = True
        Me.Chk_SellerWithoutGSTNo.Location = New System.Drawing.Point(16, 48)
        Me.Chk_SellerWithoutGSTNo.Name = "Chk_SellerWithoutGSTNo"
        Me.Chk_SellerWithoutGSTNo.Size = New System.Drawing.Size(142, 17)
        Me.Chk_SellerWithoutGSTNo.TabIndex = 1
        Me.Chk_SellerWithoutGSTNo.Text = "Sellers Without GST No."
        Me.Chk_SellerWithoutGSTNo.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_SalesBy_ProductType
        '
        Me.Chk_Monthly_SalesBy_ProductType.AutoSize = True
        Me.Chk_Monthly_SalesBy_ProductType.Location = New System.Drawing.Point(586, 276)
        Me.Chk_Monthly_SalesBy_ProductType.Name = "Chk_Monthly_SalesBy_ProductType"
        Me.Chk_Monthly_SalesBy_ProductType.Size = New System.Drawing.Size(209, 17)
        Me.Chk_Monthly_SalesBy_ProductType.TabIndex = 14
        Me.Chk_Monthly_SalesBy_ProductType.Text = "Month-wise Sales as Per Product Type"
        Me.Chk_Monthly_SalesBy_ProductType.UseVisualStyleBackColor = True
        '
        'Chk_CustomerWithoutGSTNo
        '
        Me.Chk_CustomerWithoutGSTNo.AutoSize = True
        Me.Chk_CustomerWithoutGSTNo.Location = New System.Drawing.Point(16, 25)
        Me.Chk_CustomerWithoutGSTNo.Name = "Chk_CustomerWithoutGSTNo"
        Me.Chk_CustomerWithoutGSTNo.Size = New System.Drawing.Size(155, 17)
        Me.Chk_CustomerWithoutGSTNo.TabIndex = 0
        Me.Chk_CustomerWithoutGSTNo.Text = "Customer Without GST No."
        Me.Chk_CustomerWithoutGSTNo.UseVisualStyleBackColor = True
        '
        'Chk_AdvanceFromCustomer
        '
        Me.Chk_AdvanceFromCustomer.AutoSize = True
        Me.Chk_AdvanceFromCustomer.Location = New System.Drawing.Point(586, 161)
        Me.Chk_AdvanceFromCustomer.Name = "Chk_AdvanceFromCustomer"
        Me.Chk_AdvanceFromCustomer.Size = New System.Drawing.Size(152, 17)
        Me.Chk_AdvanceFromCustomer.TabIndex = 9
        Me.Chk_AdvanceFromCustomer.Text = "Advances From Customers"
        Me.Chk_AdvanceFromCustomer.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_SalesBy_SalesType
        '
        Me.Chk_Monthly_SalesBy_SalesType.AutoSize = True
        Me.Chk_Monthly_SalesBy_SalesType.Location = New System.Drawing.Point(586, 253)
        Me.Chk_Monthly_SalesBy_SalesType.Name = "Chk_Monthly_SalesBy_SalesType"
        Me.Chk_Monthly_SalesBy_SalesType.Size = New System.Drawing.Size(198, 17)
        Me.Chk_Monthly_SalesBy_SalesType.TabIndex = 13
        Me.Chk_Monthly_SalesBy_SalesType.Text = "Month-wise Sales as Per Sales Type"
        Me.Chk_Monthly_SalesBy_SalesType.UseVisualStyleBackColor = True
        '
        'Chk_AdvanceToSuppliers
        '
        Me.Chk_AdvanceToSuppliers.AutoSize = True
        Me.Chk_AdvanceToSuppliers.Location = New System.Drawing.Point(586, 184)
        Me.Chk_AdvanceToSuppliers.Name = "Chk_AdvanceToSuppliers"
        Me.Chk_AdvanceToSuppliers.Size = New System.Drawing.Size(136, 17)
        Me.Chk_AdvanceToSuppliers.TabIndex = 10
        Me.Chk_AdvanceToSuppliers.Text = "Advances To Suppliers"
        Me.Chk_AdvanceToSuppliers.UseVisualStyleBackColor = True
        '
        'Chk_AdvanceToStaff
        '
        Me.Chk_AdvanceToStaff.AutoSize = True
        Me.Chk_AdvanceToStaff.Location = New System.Drawing.Point(586, 207)
        Me.Chk_AdvanceToStaff.Name = "Chk_AdvanceToStaff"
        Me.Chk_AdvanceToStaff.Size = New System.Drawing.Size(115, 17)
        Me.Chk_AdvanceToStaff.TabIndex = 11
        Me.Chk_AdvanceToStaff.Text = "Advances To Staff"
        Me.Chk_AdvanceToStaff.UseVisualStyleBackColor = True
        '
        'Chk_CusSupWithDupGSTNo
        '
        Me.Chk_CusSupWithDupGSTNo.AutoSize = True
        Me.Chk_CusSupWithDupGSTNo.Location = New System.Drawing.Point(16, 209)
        Me.Chk_CusSupWithDupGSTNo.Name = "Chk_CusSupWithDupGSTNo"
        Me.Chk_CusSupWithDupGSTNo.Size = New System.Drawing.Size(262, 17)
        Me.Chk_CusSupWithDupGSTNo.TabIndex = 12
        Me.Chk_CusSupWithDupGSTNo.Text = "Customers and Suppliers with Duplicate GST Nos."
        Me.Chk_CusSupWithDupGSTNo.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(88, 422)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 25)
        Me.Btn_QuickTip.TabIndex = 45
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 422)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Help.TabIndex = 44
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(480, 422)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Cancel.TabIndex = 47
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(402, 422)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 25)
        Me.Btn_OK.TabIndex = 46
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(7, 399)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 49
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(136, 399)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 48
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(257, 427)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(62, 19)
        Me.Chk_SelectLedger.TabIndex = 232
        Me.Chk_SelectLedger.Visible = False
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(325, 427)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(51, 21)
        Me.DGV_DisplayExt.TabIndex = 233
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
        Me.DataGridViewTextBoxColumn37.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "VchNumber"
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
        Me.DataGridViewTextBoxColumn42.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn101, Me.Perc_Credit, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(325, 400)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(51, 25)
        Me.DGV_ExtractMonthly.TabIndex = 234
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
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn150, Me.DataGridViewTextBoxColumn151, Me.DataGridViewTextBoxColumn152, Me.DataGridViewTextBoxColumn153, Me.DataGridViewTextBoxColumn154, Me.DataGridViewTextBoxColumn155, Me.Narration, Me.Column85, Me.Column86, Me.Column87, Me.Column88})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(257, 400)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(62, 25)
        Me.DGV_LedVch_Summary.TabIndex = 235
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn150
        '
        Me.DataGridViewTextBoxColumn150.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn150.Name = "DataGridViewTextBoxColumn150"
        Me.DataGridViewTextBoxColumn150.ReadOnly = True
        Me.DataGridViewTextBoxColumn150.Width = 350
        '
        'DataGridViewTextBoxColumn151
        '
        Me.DataGridViewTextBoxColumn151.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn151.Name = "DataGridViewTextBoxColumn151"
        Me.DataGridViewTextBoxColumn151.ReadOnly = True
        '
        'DataGridViewTextBoxColumn152
        '
        Me.DataGridViewTextBoxColumn152.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152"
        Me.DataGridViewTextBoxColumn152.ReadOnly = True
        '
        'DataGridViewTextBoxColumn153
        '
        Me.DataGridViewTextBoxColumn153.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153"
        Me.DataGridViewTextBoxColumn153.ReadOnly = True
        '
        'DataGridViewTextBoxColumn154
        '
        Me.DataGridViewTextBoxColumn154.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn154.Name = "DataGridViewTextBoxColumn154"
        Me.DataGridViewTextBoxColumn154.ReadOnly = True
        '
        'DataGridViewTextBoxColumn155
        '
        Me.DataGridViewTextBoxColumn155.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn155.Name = "DataGridViewTextBoxColumn155"
        Me.DataGridViewTextBoxColumn155.ReadOnly = True
        '
        'Narration
        '
        Me.Narration.HeaderText = "Narration"
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        '
        'Column85
        '
        Me.Column85.HeaderText = "CumTotal"
        Me.Column85.Name = "Column85"
        Me.Column85.ReadOnly = True
        '
        'Column86
        '
        Me.Column86.HeaderText = "Parent"
        Me.Column86.Name = "Column86"
        Me.Column86.ReadOnly = True
        '
        'Column87
        '
        Me.Column87.HeaderText = "PrimaryGroup"
        Me.Column87.Name = "Column87"
        Me.Column87.ReadOnly = True
        '
        'Column88
        '
        Me.Column88.HeaderText = "DisplayNarration"
        Me.Column88.Name = "Column88"
        Me.Column88.ReadOnly = True
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(203, 418)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(48, 28)
        Me.RTxt_XML.TabIndex = 236
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Frm_LedgerScrutiny_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(845, 451)
        Me.Controls.Add(Me.Chk_CashRctGr2L)
        Me.Controls.Add(Me.Chk_CashPymtGr2L)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Chk_CashPymtGr10k)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.Chk_CashRctGr10k)
        Me.Controls.Add(Me.Chk_Monthly_BreakupExpenseLedgers)
        Me.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.Chk_SelectLedger)
        Me.Controls.Add(Me.Chk_Monthly_BreakupIncomeLedgers)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Chk_Monthly_PurchaseBy_ProductType)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Chk_Monthly_PurchaseBy_PurchaseType)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Chk_Monthly_SalesBy_ProductType)
        Me.Controls.Add(Me.Chk_AdvanceToStaff)
        Me.Controls.Add(Me.Chk_AdvanceToSuppliers)
        Me.Controls.Add(Me.Chk_AdvanceFromCustomer)
        Me.Controls.Add(Me.Chk_Monthly_SalesBy_SalesType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_LedgerScrutiny_2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compliances"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_Custom_Ext.ResumeLayout(False)
        Me.Grp_Custom_Ext.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
