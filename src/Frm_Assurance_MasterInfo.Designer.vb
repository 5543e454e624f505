Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Assurance_MasterInfo))
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Chk_StockOCBWithCrZeroBalVch = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpensesWithCrBalVch = New System.Windows.Forms.CheckBox()
        Me.Chk_StockOCBWithCrZeroBal = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpensesWithCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ProvisionsWithDrBalVch = New System.Windows.Forms.CheckBox()
        Me.Chk_DutiesTaxesDrBalVch = New System.Windows.Forms.CheckBox()
        Me.Chk_ProvisionsWithDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_DutiesTaxesDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExp_OBVch = New System.Windows.Forms.CheckBox()
        Me.Chk_PrepaidExpensesOB = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Chk_SecuredLoans_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_SecuredLoansWithDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CapitalAccount_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CapitalAccountWithDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_Investment_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_InvestmentWithCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_RevenueLedgersOB = New System.Windows.Forms.CheckBox()
        Me.Chk_RevenueLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_DirInDirIncome_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_SundryCreditor_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssets_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_BankAccount_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CurrLiab_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_SundryDeb_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_LoadAdvAssets_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_UnsecuredLoan_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CurrentAssets_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_DirInDirExp_CrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_LoadLiab_DrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_Der_InDirExpensesDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_Der_InDirIncomesDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_BankAccCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CurrentAssetsCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_SundryDebtorsCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_LoanAdvAssetsCrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_SundryCreditorsDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_UnsecureLoadDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_CurrLiatDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_LoadLiabtDrBal = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewParent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_YearBegin = New System.Windows.Forms.TextBox()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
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
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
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
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectAll4Vchrs = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_DailyBreakup = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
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
        Me.Dgv_StockSummary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_StockOCBWithCrZeroBalVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PrepaidExpensesWithCrBalVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_StockOCBWithCrZeroBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PrepaidExpensesWithCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ProvisionsWithDrBalVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_DutiesTaxesDrBalVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ProvisionsWithDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_DutiesTaxesDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PrepaidExp_OBVch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PrepaidExpensesOB)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label6)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label5)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SecuredLoans_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SecuredLoansWithDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CapitalAccount_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CapitalAccountWithDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Investment_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_InvestmentWithCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_RevenueLedgersOB)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_RevenueLedgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_DirInDirIncome_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SundryCreditor_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_FixedAssets_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_BankAccount_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CurrLiab_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SundryDeb_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LoadAdvAssets_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_UnsecuredLoan_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CurrentAssets_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_DirInDirExp_CrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LoadLiab_DrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Der_InDirExpensesDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Der_InDirIncomesDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_BankAccCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_FixedAssetsCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CurrentAssetsCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SundryDebtorsCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LoanAdvAssetsCrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SundryCreditorsDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_UnsecureLoadDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CurrLiatDrBal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LoadLiabtDrBal)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(9, 158)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(856, 302)
        Me.Grp_Verf_Chrt_AC.TabIndex = 1
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "List of Ledgers (Under Primary Group) :"
        '
        'Chk_StockOCBWithCrZeroBalVch
        '
        Me.Chk_StockOCBWithCrZeroBalVch.AutoSize = True
        Me.Chk_StockOCBWithCrZeroBalVch.Enabled = False
        Me.Chk_StockOCBWithCrZeroBalVch.Location = New System.Drawing.Point(728, 217)
        Me.Chk_StockOCBWithCrZeroBalVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_StockOCBWithCrZeroBalVch.Name = "Chk_StockOCBWithCrZeroBalVch"
        Me.Chk_StockOCBWithCrZeroBalVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_StockOCBWithCrZeroBalVch.TabIndex = 247
        Me.Chk_StockOCBWithCrZeroBalVch.Text = "Vouchers"
        Me.Chk_StockOCBWithCrZeroBalVch.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpensesWithCrBalVch
        '
        Me.Chk_PrepaidExpensesWithCrBalVch.AutoSize = True
        Me.Chk_PrepaidExpensesWithCrBalVch.Enabled = False
        Me.Chk_PrepaidExpensesWithCrBalVch.Location = New System.Drawing.Point(728, 190)
        Me.Chk_PrepaidExpensesWithCrBalVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrepaidExpensesWithCrBalVch.Name = "Chk_PrepaidExpensesWithCrBalVch"
        Me.Chk_PrepaidExpensesWithCrBalVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_PrepaidExpensesWithCrBalVch.TabIndex = 246
        Me.Chk_PrepaidExpensesWithCrBalVch.Text = "Vouchers"
        Me.Chk_PrepaidExpensesWithCrBalVch.UseVisualStyleBackColor = True
        '
        'Chk_StockOCBWithCrZeroBal
        '
        Me.Chk_StockOCBWithCrZeroBal.AutoSize = True
        Me.Chk_StockOCBWithCrZeroBal.Location = New System.Drawing.Point(440, 215)
        Me.Chk_StockOCBWithCrZeroBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_StockOCBWithCrZeroBal.Name = "Chk_StockOCBWithCrZeroBal"
        Me.Chk_StockOCBWithCrZeroBal.Size = New System.Drawing.Size(223, 20)
        Me.Chk_StockOCBWithCrZeroBal.TabIndex = 245
        Me.Chk_StockOCBWithCrZeroBal.Text = "Stock (OB/CB) with Cr. / Zero Bal."
        Me.Chk_StockOCBWithCrZeroBal.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpensesWithCrBal
        '
        Me.Chk_PrepaidExpensesWithCrBal.AutoSize = True
        Me.Chk_PrepaidExpensesWithCrBal.Location = New System.Drawing.Point(440, 190)
        Me.Chk_PrepaidExpensesWithCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrepaidExpensesWithCrBal.Name = "Chk_PrepaidExpensesWithCrBal"
        Me.Chk_PrepaidExpensesWithCrBal.Size = New System.Drawing.Size(210, 20)
        Me.Chk_PrepaidExpensesWithCrBal.TabIndex = 244
        Me.Chk_PrepaidExpensesWithCrBal.Text = "Prepaid Expenses with Cr. Bal."
        Me.Chk_PrepaidExpensesWithCrBal.UseVisualStyleBackColor = True
        '
        'Chk_ProvisionsWithDrBalVch
        '
        Me.Chk_ProvisionsWithDrBalVch.AutoSize = True
        Me.Chk_ProvisionsWithDrBalVch.Enabled = False
        Me.Chk_ProvisionsWithDrBalVch.Location = New System.Drawing.Point(728, 81)
        Me.Chk_ProvisionsWithDrBalVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ProvisionsWithDrBalVch.Name = "Chk_ProvisionsWithDrBalVch"
        Me.Chk_ProvisionsWithDrBalVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_ProvisionsWithDrBalVch.TabIndex = 243
        Me.Chk_ProvisionsWithDrBalVch.Text = "Vouchers"
        Me.Chk_ProvisionsWithDrBalVch.UseVisualStyleBackColor = True
        '
        'Chk_DutiesTaxesDrBalVch
        '
        Me.Chk_DutiesTaxesDrBalVch.AutoSize = True
        Me.Chk_DutiesTaxesDrBalVch.Enabled = False
        Me.Chk_DutiesTaxesDrBalVch.Location = New System.Drawing.Point(728, 54)
        Me.Chk_DutiesTaxesDrBalVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DutiesTaxesDrBalVch.Name = "Chk_DutiesTaxesDrBalVch"
        Me.Chk_DutiesTaxesDrBalVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_DutiesTaxesDrBalVch.TabIndex = 242
        Me.Chk_DutiesTaxesDrBalVch.Text = "Vouchers"
        Me.Chk_DutiesTaxesDrBalVch.UseVisualStyleBackColor = True
        '
        'Chk_ProvisionsWithDrBal
        '
        Me.Chk_ProvisionsWithDrBal.AutoSize = True
        Me.Chk_ProvisionsWithDrBal.Location = New System.Drawing.Point(440, 81)
        Me.Chk_ProvisionsWithDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ProvisionsWithDrBal.Name = "Chk_ProvisionsWithDrBal"
        Me.Chk_ProvisionsWithDrBal.Size = New System.Drawing.Size(163, 20)
        Me.Chk_ProvisionsWithDrBal.TabIndex = 241
        Me.Chk_ProvisionsWithDrBal.Text = "Provisions with Dr. Bal."
        Me.Chk_ProvisionsWithDrBal.UseVisualStyleBackColor = True
        '
        'Chk_DutiesTaxesDrBal
        '
        Me.Chk_DutiesTaxesDrBal.AutoSize = True
        Me.Chk_DutiesTaxesDrBal.Location = New System.Drawing.Point(440, 54)
        Me.Chk_DutiesTaxesDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DutiesTaxesDrBal.Name = "Chk_DutiesTaxesDrBal"
        Me.Chk_DutiesTaxesDrBal.Size = New System.Drawing.Size(191, 20)
        Me.Chk_DutiesTaxesDrBal.TabIndex = 240
        Me.Chk_DutiesTaxesDrBal.Text = "Duties && Taxes with Dr. Bal."
        Me.Chk_DutiesTaxesDrBal.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExp_OBVch
        '
        Me.Chk_PrepaidExp_OBVch.AutoSize = True
        Me.Chk_PrepaidExp_OBVch.Enabled = False
        Me.Chk_PrepaidExp_OBVch.Location = New System.Drawing.Point(728, 244)
        Me.Chk_PrepaidExp_OBVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrepaidExp_OBVch.Name = "Chk_PrepaidExp_OBVch"
        Me.Chk_PrepaidExp_OBVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_PrepaidExp_OBVch.TabIndex = 239
        Me.Chk_PrepaidExp_OBVch.Text = "Vouchers"
        Me.Chk_PrepaidExp_OBVch.UseVisualStyleBackColor = True
        '
        'Chk_PrepaidExpensesOB
        '
        Me.Chk_PrepaidExpensesOB.AutoSize = True
        Me.Chk_PrepaidExpensesOB.Location = New System.Drawing.Point(440, 244)
        Me.Chk_PrepaidExpensesOB.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrepaidExpensesOB.Name = "Chk_PrepaidExpensesOB"
        Me.Chk_PrepaidExpensesOB.Size = New System.Drawing.Size(205, 20)
        Me.Chk_PrepaidExpensesOB.TabIndex = 238
        Me.Chk_PrepaidExpensesOB.Text = "Prepaid Expenses having OB"
        Me.Chk_PrepaidExpensesOB.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(735, -1)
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
        Me.Label5.Location = New System.Drawing.Point(316, -2)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 16)
        Me.Label5.TabIndex = 236
        Me.Label5.Text = "(Optional)"
        '
        'Chk_SecuredLoans_DrBal
        '
        Me.Chk_SecuredLoans_DrBal.AutoSize = True
        Me.Chk_SecuredLoans_DrBal.Enabled = False
        Me.Chk_SecuredLoans_DrBal.Location = New System.Drawing.Point(309, 244)
        Me.Chk_SecuredLoans_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SecuredLoans_DrBal.Name = "Chk_SecuredLoans_DrBal"
        Me.Chk_SecuredLoans_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_SecuredLoans_DrBal.TabIndex = 235
        Me.Chk_SecuredLoans_DrBal.Text = "Vouchers"
        Me.Chk_SecuredLoans_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_SecuredLoansWithDrBal
        '
        Me.Chk_SecuredLoansWithDrBal.AutoSize = True
        Me.Chk_SecuredLoansWithDrBal.Location = New System.Drawing.Point(15, 244)
        Me.Chk_SecuredLoansWithDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SecuredLoansWithDrBal.Name = "Chk_SecuredLoansWithDrBal"
        Me.Chk_SecuredLoansWithDrBal.Size = New System.Drawing.Size(191, 20)
        Me.Chk_SecuredLoansWithDrBal.TabIndex = 234
        Me.Chk_SecuredLoansWithDrBal.Text = "Secured Loans with Dr. Bal."
        Me.Chk_SecuredLoansWithDrBal.UseVisualStyleBackColor = True
        '
        'Chk_CapitalAccount_DrBal
        '
        Me.Chk_CapitalAccount_DrBal.AutoSize = True
        Me.Chk_CapitalAccount_DrBal.Enabled = False
        Me.Chk_CapitalAccount_DrBal.Location = New System.Drawing.Point(309, 190)
        Me.Chk_CapitalAccount_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CapitalAccount_DrBal.Name = "Chk_CapitalAccount_DrBal"
        Me.Chk_CapitalAccount_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CapitalAccount_DrBal.TabIndex = 233
        Me.Chk_CapitalAccount_DrBal.Text = "Vouchers"
        Me.Chk_CapitalAccount_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_CapitalAccountWithDrBal
        '
        Me.Chk_CapitalAccountWithDrBal.AutoSize = True
        Me.Chk_CapitalAccountWithDrBal.Location = New System.Drawing.Point(15, 190)
        Me.Chk_CapitalAccountWithDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CapitalAccountWithDrBal.Name = "Chk_CapitalAccountWithDrBal"
        Me.Chk_CapitalAccountWithDrBal.Size = New System.Drawing.Size(193, 20)
        Me.Chk_CapitalAccountWithDrBal.TabIndex = 232
        Me.Chk_CapitalAccountWithDrBal.Text = "Capital Account with Dr. Bal."
        Me.Chk_CapitalAccountWithDrBal.UseVisualStyleBackColor = True
        '
        'Chk_Investment_CrBal
        '
        Me.Chk_Investment_CrBal.AutoSize = True
        Me.Chk_Investment_CrBal.Enabled = False
        Me.Chk_Investment_CrBal.Location = New System.Drawing.Point(309, 54)
        Me.Chk_Investment_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Investment_CrBal.Name = "Chk_Investment_CrBal"
        Me.Chk_Investment_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_Investment_CrBal.TabIndex = 231
        Me.Chk_Investment_CrBal.Text = "Vouchers"
        Me.Chk_Investment_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_InvestmentWithCrBal
        '
        Me.Chk_InvestmentWithCrBal.AutoSize = True
        Me.Chk_InvestmentWithCrBal.Location = New System.Drawing.Point(15, 54)
        Me.Chk_InvestmentWithCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_InvestmentWithCrBal.Name = "Chk_InvestmentWithCrBal"
        Me.Chk_InvestmentWithCrBal.Size = New System.Drawing.Size(170, 20)
        Me.Chk_InvestmentWithCrBal.TabIndex = 230
        Me.Chk_InvestmentWithCrBal.Text = "Investments with Cr. Bal."
        Me.Chk_InvestmentWithCrBal.UseVisualStyleBackColor = True
        '
        'Chk_RevenueLedgersOB
        '
        Me.Chk_RevenueLedgersOB.AutoSize = True
        Me.Chk_RevenueLedgersOB.Enabled = False
        Me.Chk_RevenueLedgersOB.Location = New System.Drawing.Point(728, 271)
        Me.Chk_RevenueLedgersOB.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_RevenueLedgersOB.Name = "Chk_RevenueLedgersOB"
        Me.Chk_RevenueLedgersOB.Size = New System.Drawing.Size(86, 20)
        Me.Chk_RevenueLedgersOB.TabIndex = 229
        Me.Chk_RevenueLedgersOB.Text = "Vouchers"
        Me.Chk_RevenueLedgersOB.UseVisualStyleBackColor = True
        '
        'Chk_RevenueLedgers
        '
        Me.Chk_RevenueLedgers.AutoSize = True
        Me.Chk_RevenueLedgers.Location = New System.Drawing.Point(440, 271)
        Me.Chk_RevenueLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_RevenueLedgers.Name = "Chk_RevenueLedgers"
        Me.Chk_RevenueLedgers.Size = New System.Drawing.Size(202, 20)
        Me.Chk_RevenueLedgers.TabIndex = 228
        Me.Chk_RevenueLedgers.Text = "Revenue Ledgers having OB"
        Me.Chk_RevenueLedgers.UseVisualStyleBackColor = True
        '
        'Chk_DirInDirIncome_DrBal
        '
        Me.Chk_DirInDirIncome_DrBal.AutoSize = True
        Me.Chk_DirInDirIncome_DrBal.Enabled = False
        Me.Chk_DirInDirIncome_DrBal.Location = New System.Drawing.Point(728, 135)
        Me.Chk_DirInDirIncome_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DirInDirIncome_DrBal.Name = "Chk_DirInDirIncome_DrBal"
        Me.Chk_DirInDirIncome_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_DirInDirIncome_DrBal.TabIndex = 227
        Me.Chk_DirInDirIncome_DrBal.Text = "Vouchers"
        Me.Chk_DirInDirIncome_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_SundryCreditor_DrBal
        '
        Me.Chk_SundryCreditor_DrBal.AutoSize = True
        Me.Chk_SundryCreditor_DrBal.Enabled = False
        Me.Chk_SundryCreditor_DrBal.Location = New System.Drawing.Point(728, 108)
        Me.Chk_SundryCreditor_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SundryCreditor_DrBal.Name = "Chk_SundryCreditor_DrBal"
        Me.Chk_SundryCreditor_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_SundryCreditor_DrBal.TabIndex = 222
        Me.Chk_SundryCreditor_DrBal.Text = "Vouchers"
        Me.Chk_SundryCreditor_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssets_CrBal
        '
        Me.Chk_FixedAssets_CrBal.AutoSize = True
        Me.Chk_FixedAssets_CrBal.Enabled = False
        Me.Chk_FixedAssets_CrBal.Location = New System.Drawing.Point(309, 27)
        Me.Chk_FixedAssets_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssets_CrBal.Name = "Chk_FixedAssets_CrBal"
        Me.Chk_FixedAssets_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_FixedAssets_CrBal.TabIndex = 218
        Me.Chk_FixedAssets_CrBal.Text = "Vouchers"
        Me.Chk_FixedAssets_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_BankAccount_CrBal
        '
        Me.Chk_BankAccount_CrBal.AutoSize = True
        Me.Chk_BankAccount_CrBal.Enabled = False
        Me.Chk_BankAccount_CrBal.Location = New System.Drawing.Point(309, 162)
        Me.Chk_BankAccount_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BankAccount_CrBal.Name = "Chk_BankAccount_CrBal"
        Me.Chk_BankAccount_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_BankAccount_CrBal.TabIndex = 226
        Me.Chk_BankAccount_CrBal.Text = "Vouchers"
        Me.Chk_BankAccount_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_CurrLiab_DrBal
        '
        Me.Chk_CurrLiab_DrBal.AutoSize = True
        Me.Chk_CurrLiab_DrBal.Enabled = False
        Me.Chk_CurrLiab_DrBal.Location = New System.Drawing.Point(728, 27)
        Me.Chk_CurrLiab_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CurrLiab_DrBal.Name = "Chk_CurrLiab_DrBal"
        Me.Chk_CurrLiab_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CurrLiab_DrBal.TabIndex = 219
        Me.Chk_CurrLiab_DrBal.Text = "Vouchers"
        Me.Chk_CurrLiab_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_SundryDeb_CrBal
        '
        Me.Chk_SundryDeb_CrBal.AutoSize = True
        Me.Chk_SundryDeb_CrBal.Enabled = False
        Me.Chk_SundryDeb_CrBal.Location = New System.Drawing.Point(309, 135)
        Me.Chk_SundryDeb_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SundryDeb_CrBal.Name = "Chk_SundryDeb_CrBal"
        Me.Chk_SundryDeb_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_SundryDeb_CrBal.TabIndex = 221
        Me.Chk_SundryDeb_CrBal.Text = "Vouchers"
        Me.Chk_SundryDeb_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_LoadAdvAssets_CrBal
        '
        Me.Chk_LoadAdvAssets_CrBal.AutoSize = True
        Me.Chk_LoadAdvAssets_CrBal.Enabled = False
        Me.Chk_LoadAdvAssets_CrBal.Location = New System.Drawing.Point(309, 108)
        Me.Chk_LoadAdvAssets_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LoadAdvAssets_CrBal.Name = "Chk_LoadAdvAssets_CrBal"
        Me.Chk_LoadAdvAssets_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_LoadAdvAssets_CrBal.TabIndex = 223
        Me.Chk_LoadAdvAssets_CrBal.Text = "Vouchers"
        Me.Chk_LoadAdvAssets_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_UnsecuredLoan_DrBal
        '
        Me.Chk_UnsecuredLoan_DrBal.AutoSize = True
        Me.Chk_UnsecuredLoan_DrBal.Enabled = False
        Me.Chk_UnsecuredLoan_DrBal.Location = New System.Drawing.Point(309, 271)
        Me.Chk_UnsecuredLoan_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_UnsecuredLoan_DrBal.Name = "Chk_UnsecuredLoan_DrBal"
        Me.Chk_UnsecuredLoan_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_UnsecuredLoan_DrBal.TabIndex = 225
        Me.Chk_UnsecuredLoan_DrBal.Text = "Vouchers"
        Me.Chk_UnsecuredLoan_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_CurrentAssets_CrBal
        '
        Me.Chk_CurrentAssets_CrBal.AutoSize = True
        Me.Chk_CurrentAssets_CrBal.Enabled = False
        Me.Chk_CurrentAssets_CrBal.Location = New System.Drawing.Point(309, 81)
        Me.Chk_CurrentAssets_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CurrentAssets_CrBal.Name = "Chk_CurrentAssets_CrBal"
        Me.Chk_CurrentAssets_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CurrentAssets_CrBal.TabIndex = 220
        Me.Chk_CurrentAssets_CrBal.Text = "Vouchers"
        Me.Chk_CurrentAssets_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_DirInDirExp_CrBal
        '
        Me.Chk_DirInDirExp_CrBal.AutoSize = True
        Me.Chk_DirInDirExp_CrBal.Enabled = False
        Me.Chk_DirInDirExp_CrBal.Location = New System.Drawing.Point(728, 162)
        Me.Chk_DirInDirExp_CrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DirInDirExp_CrBal.Name = "Chk_DirInDirExp_CrBal"
        Me.Chk_DirInDirExp_CrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_DirInDirExp_CrBal.TabIndex = 217
        Me.Chk_DirInDirExp_CrBal.Text = "Vouchers"
        Me.Chk_DirInDirExp_CrBal.UseVisualStyleBackColor = True
        '
        'Chk_LoadLiab_DrBal
        '
        Me.Chk_LoadLiab_DrBal.AutoSize = True
        Me.Chk_LoadLiab_DrBal.Enabled = False
        Me.Chk_LoadLiab_DrBal.Location = New System.Drawing.Point(309, 217)
        Me.Chk_LoadLiab_DrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LoadLiab_DrBal.Name = "Chk_LoadLiab_DrBal"
        Me.Chk_LoadLiab_DrBal.Size = New System.Drawing.Size(86, 20)
        Me.Chk_LoadLiab_DrBal.TabIndex = 224
        Me.Chk_LoadLiab_DrBal.Text = "Vouchers"
        Me.Chk_LoadLiab_DrBal.UseVisualStyleBackColor = True
        '
        'Chk_Der_InDirExpensesDrBal
        '
        Me.Chk_Der_InDirExpensesDrBal.AutoSize = True
        Me.Chk_Der_InDirExpensesDrBal.Location = New System.Drawing.Point(440, 162)
        Me.Chk_Der_InDirExpensesDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Der_InDirExpensesDrBal.Name = "Chk_Der_InDirExpensesDrBal"
        Me.Chk_Der_InDirExpensesDrBal.Size = New System.Drawing.Size(244, 20)
        Me.Chk_Der_InDirExpensesDrBal.TabIndex = 216
        Me.Chk_Der_InDirExpensesDrBal.Text = "Direct/Indirect Expenses with Cr. Bal."
        Me.Chk_Der_InDirExpensesDrBal.UseVisualStyleBackColor = True
        '
        'Chk_Der_InDirIncomesDrBal
        '
        Me.Chk_Der_InDirIncomesDrBal.AutoSize = True
        Me.Chk_Der_InDirIncomesDrBal.Location = New System.Drawing.Point(440, 135)
        Me.Chk_Der_InDirIncomesDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Der_InDirIncomesDrBal.Name = "Chk_Der_InDirIncomesDrBal"
        Me.Chk_Der_InDirIncomesDrBal.Size = New System.Drawing.Size(236, 20)
        Me.Chk_Der_InDirIncomesDrBal.TabIndex = 215
        Me.Chk_Der_InDirIncomesDrBal.Text = "Direct/Indirect Incomes with Dr. Bal."
        Me.Chk_Der_InDirIncomesDrBal.UseVisualStyleBackColor = True
        '
        'Chk_BankAccCrBal
        '
        Me.Chk_BankAccCrBal.AutoSize = True
        Me.Chk_BankAccCrBal.Location = New System.Drawing.Point(15, 162)
        Me.Chk_BankAccCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BankAccCrBal.Name = "Chk_BankAccCrBal"
        Me.Chk_BankAccCrBal.Size = New System.Drawing.Size(188, 20)
        Me.Chk_BankAccCrBal.TabIndex = 14
        Me.Chk_BankAccCrBal.Text = "Bank Accounts with Cr. Bal."
        Me.Chk_BankAccCrBal.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsCrBal
        '
        Me.Chk_FixedAssetsCrBal.AutoSize = True
        Me.Chk_FixedAssetsCrBal.Location = New System.Drawing.Point(15, 27)
        Me.Chk_FixedAssetsCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetsCrBal.Name = "Chk_FixedAssetsCrBal"
        Me.Chk_FixedAssetsCrBal.Size = New System.Drawing.Size(203, 20)
        Me.Chk_FixedAssetsCrBal.TabIndex = 8
        Me.Chk_FixedAssetsCrBal.Text = "Fixed Assets with Cr. Balance"
        Me.Chk_FixedAssetsCrBal.UseVisualStyleBackColor = True
        '
        'Chk_CurrentAssetsCrBal
        '
        Me.Chk_CurrentAssetsCrBal.AutoSize = True
        Me.Chk_CurrentAssetsCrBal.Location = New System.Drawing.Point(15, 81)
        Me.Chk_CurrentAssetsCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CurrentAssetsCrBal.Name = "Chk_CurrentAssetsCrBal"
        Me.Chk_CurrentAssetsCrBal.Size = New System.Drawing.Size(185, 20)
        Me.Chk_CurrentAssetsCrBal.TabIndex = 10
        Me.Chk_CurrentAssetsCrBal.Text = "Current Assets with Cr. Bal."
        Me.Chk_CurrentAssetsCrBal.UseVisualStyleBackColor = True
        '
        'Chk_SundryDebtorsCrBal
        '
        Me.Chk_SundryDebtorsCrBal.AutoSize = True
        Me.Chk_SundryDebtorsCrBal.Location = New System.Drawing.Point(15, 135)
        Me.Chk_SundryDebtorsCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SundryDebtorsCrBal.Name = "Chk_SundryDebtorsCrBal"
        Me.Chk_SundryDebtorsCrBal.Size = New System.Drawing.Size(192, 20)
        Me.Chk_SundryDebtorsCrBal.TabIndex = 213
        Me.Chk_SundryDebtorsCrBal.Text = "Sundry Debtors with Cr. Bal."
        Me.Chk_SundryDebtorsCrBal.UseVisualStyleBackColor = True
        '
        'Chk_LoanAdvAssetsCrBal
        '
        Me.Chk_LoanAdvAssetsCrBal.AutoSize = True
        Me.Chk_LoanAdvAssetsCrBal.Location = New System.Drawing.Point(15, 108)
        Me.Chk_LoanAdvAssetsCrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LoanAdvAssetsCrBal.Name = "Chk_LoanAdvAssetsCrBal"
        Me.Chk_LoanAdvAssetsCrBal.Size = New System.Drawing.Size(257, 20)
        Me.Chk_LoanAdvAssetsCrBal.TabIndex = 11
        Me.Chk_LoanAdvAssetsCrBal.Text = "Loans && Advances (Asset) with Cr. Bal."
        Me.Chk_LoanAdvAssetsCrBal.UseVisualStyleBackColor = True
        '
        'Chk_SundryCreditorsDrBal
        '
        Me.Chk_SundryCreditorsDrBal.AutoSize = True
        Me.Chk_SundryCreditorsDrBal.Location = New System.Drawing.Point(440, 108)
        Me.Chk_SundryCreditorsDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SundryCreditorsDrBal.Name = "Chk_SundryCreditorsDrBal"
        Me.Chk_SundryCreditorsDrBal.Size = New System.Drawing.Size(199, 20)
        Me.Chk_SundryCreditorsDrBal.TabIndex = 214
        Me.Chk_SundryCreditorsDrBal.Text = "Sundry Creditors with Dr. Bal."
        Me.Chk_SundryCreditorsDrBal.UseVisualStyleBackColor = True
        '
        'Chk_UnsecureLoadDrBal
        '
        Me.Chk_UnsecureLoadDrBal.AutoSize = True
        Me.Chk_UnsecureLoadDrBal.Location = New System.Drawing.Point(15, 271)
        Me.Chk_UnsecureLoadDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_UnsecureLoadDrBal.Name = "Chk_UnsecureLoadDrBal"
        Me.Chk_UnsecureLoadDrBal.Size = New System.Drawing.Size(206, 20)
        Me.Chk_UnsecureLoadDrBal.TabIndex = 13
        Me.Chk_UnsecureLoadDrBal.Text = "Unsecured Loans with Dr. Bal."
        Me.Chk_UnsecureLoadDrBal.UseVisualStyleBackColor = True
        '
        'Chk_CurrLiatDrBal
        '
        Me.Chk_CurrLiatDrBal.AutoSize = True
        Me.Chk_CurrLiatDrBal.Location = New System.Drawing.Point(440, 27)
        Me.Chk_CurrLiatDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CurrLiatDrBal.Name = "Chk_CurrLiatDrBal"
        Me.Chk_CurrLiatDrBal.Size = New System.Drawing.Size(201, 20)
        Me.Chk_CurrLiatDrBal.TabIndex = 9
        Me.Chk_CurrLiatDrBal.Text = "Current Liabilities with Dr. Bal."
        Me.Chk_CurrLiatDrBal.UseVisualStyleBackColor = True
        '
        'Chk_LoadLiabtDrBal
        '
        Me.Chk_LoadLiabtDrBal.AutoSize = True
        Me.Chk_LoadLiabtDrBal.Location = New System.Drawing.Point(15, 217)
        Me.Chk_LoadLiabtDrBal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LoadLiabtDrBal.Name = "Chk_LoadLiabtDrBal"
        Me.Chk_LoadLiabtDrBal.Size = New System.Drawing.Size(193, 20)
        Me.Chk_LoadLiabtDrBal.TabIndex = 12
        Me.Chk_LoadLiabtDrBal.Text = "Loans (Liability) with Dr. Bal."
        Me.Chk_LoadLiabtDrBal.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(585, 497)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(59, 21)
        Me.Chk_SelectLedger.TabIndex = 54
        Me.Chk_SelectLedger.Visible = False
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(520, 497)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(56, 20)
        Me.lb_ArrangeSheets.TabIndex = 51
        Me.lb_ArrangeSheets.Visible = False
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(449, 466)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 24)
        Me.RTxt_XML.TabIndex = 230
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(255, 497)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod1.TabIndex = 228
        Me.Txt_StartingPeriod1.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(236, 497)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_EndingPeriod1.TabIndex = 229
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(548, 497)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(59, 21)
        Me.Chk_ListOfLedgers.TabIndex = 99
        Me.Chk_ListOfLedgers.Visible = False
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewParent, Me.PrimaryGroup})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(501, 466)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(57, 23)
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
        Me.DataGridViewTextBoxColumn37.HeaderText = "LedgerName"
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
        'DataGridViewParent
        '
        Me.DataGridViewParent.HeaderText = "Parent"
        Me.DataGridViewParent.MinimumWidth = 6
        Me.DataGridViewParent.Name = "DataGridViewParent"
        Me.DataGridViewParent.ReadOnly = True
        Me.DataGridViewParent.Width = 125
        '
        'PrimaryGroup
        '
        Me.PrimaryGroup.HeaderText = "PrimaryGroup"
        Me.PrimaryGroup.MinimumWidth = 6
        Me.PrimaryGroup.Name = "PrimaryGroup"
        Me.PrimaryGroup.ReadOnly = True
        Me.PrimaryGroup.Width = 125
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(135, 466)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 11
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 495)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 10
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(765, 495)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 9
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(657, 495)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 31)
        Me.Btn_OK.TabIndex = 8
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DGV_DisplayInvTransactions)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(857, 71)
        Me.GroupBox1.TabIndex = 40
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
        Me.DGV_DisplayInvTransactions.Location = New System.Drawing.Point(83, 27)
        Me.DGV_DisplayInvTransactions.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayInvTransactions.Name = "DGV_DisplayInvTransactions"
        Me.DGV_DisplayInvTransactions.ReadOnly = True
        Me.DGV_DisplayInvTransactions.RowHeadersWidth = 51
        Me.DGV_DisplayInvTransactions.Size = New System.Drawing.Size(57, 23)
        Me.DGV_DisplayInvTransactions.TabIndex = 297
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
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(292, 497)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(67, 21)
        Me.DGV_Display.TabIndex = 72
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
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(11, 466)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 41
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(115, 494)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 43
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Location = New System.Drawing.Point(651, 466)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 44
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(739, 466)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 45
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'DGV_ListOfLedgers
        '
        Me.DGV_ListOfLedgers.AllowUserToAddRows = False
        Me.DGV_ListOfLedgers.AllowUserToDeleteRows = False
        Me.DGV_ListOfLedgers.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ListOfLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ListOfLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39, Me.Column40, Me.Column41, Me.Column42, Me.Column43, Me.Column44, Me.Column45, Me.Column46, Me.Column47, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.Column75, Me.Column77, Me.Column82, Me.Column83, Me.Column84})
        Me.DGV_ListOfLedgers.Location = New System.Drawing.Point(352, 497)
        Me.DGV_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_ListOfLedgers.Name = "DGV_ListOfLedgers"
        Me.DGV_ListOfLedgers.ReadOnly = True
        Me.DGV_ListOfLedgers.RowHeadersWidth = 51
        Me.DGV_ListOfLedgers.Size = New System.Drawing.Size(67, 21)
        Me.DGV_ListOfLedgers.TabIndex = 98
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
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(412, 497)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(67, 21)
        Me.Dgv_NoRecordLedger.TabIndex = 100
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
        '
        'Chk_SelectAll4Vchrs
        '
        Me.Chk_SelectAll4Vchrs.AutoSize = True
        Me.Chk_SelectAll4Vchrs.Enabled = False
        Me.Chk_SelectAll4Vchrs.Location = New System.Drawing.Point(241, 466)
        Me.Chk_SelectAll4Vchrs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll4Vchrs.Name = "Chk_SelectAll4Vchrs"
        Me.Chk_SelectAll4Vchrs.Size = New System.Drawing.Size(163, 20)
        Me.Chk_SelectAll4Vchrs.TabIndex = 101
        Me.Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        Me.Chk_SelectAll4Vchrs.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Rb_DailyBreakup)
        Me.GroupBox3.Controls.Add(Me.Rb_Ledgers)
        Me.GroupBox3.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 91)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(857, 54)
        Me.GroupBox3.TabIndex = 230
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
        Me.Rb_Vouchers.Location = New System.Drawing.Point(175, 21)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(123, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.Text = "Trans Vouchers"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(533, 466)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(57, 23)
        Me.DGV_ExtractMonthly.TabIndex = 236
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
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(459, 497)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(53, 21)
        Me.DGV_LedVch_Summary.TabIndex = 260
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
        Me.DataGridViewTextBoxColumn35.HeaderText = "LedgerName"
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
        'Dgv_StockSummary
        '
        Me.Dgv_StockSummary.AllowUserToAddRows = False
        Me.Dgv_StockSummary.AllowUserToDeleteRows = False
        Me.Dgv_StockSummary.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_StockSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_StockSummary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26})
        Me.Dgv_StockSummary.Location = New System.Drawing.Point(581, 466)
        Me.Dgv_StockSummary.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_StockSummary.Name = "Dgv_StockSummary"
        Me.Dgv_StockSummary.ReadOnly = True
        Me.Dgv_StockSummary.RowHeadersWidth = 51
        Me.Dgv_StockSummary.Size = New System.Drawing.Size(57, 23)
        Me.Dgv_StockSummary.TabIndex = 248
        Me.Dgv_StockSummary.Visible = False
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 125
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 350
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 150
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Group"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'Frm_Assurance_MasterInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(873, 533)
        Me.Controls.Add(Me.Dgv_StockSummary)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.DGV_ExtractMonthly)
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
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Assurance_MasterInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contra Balances"
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
