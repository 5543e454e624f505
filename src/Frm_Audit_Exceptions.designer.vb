Partial Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Audit_Exceptions))
        Me.DataGridViewTextBoxColumn152 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn154 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn155 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn153 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Column85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Column88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_YearBegin = New System.Windows.Forms.TextBox()
        Me.DGV_HighLowTranscations = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn89 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn90 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn91 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn92 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn93 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_UsedCurrentYear = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_TransactionsOnHoliday = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_AccountSquard = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn79 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn80 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn81 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_NoTrans = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_NotUsed = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn55 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn56 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn57 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_OverDue = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Voucher = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_CashDetails = New System.Windows.Forms.DataGridView()
        Me.VoucherlistingDatagrid = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Greater = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn150 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn151 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_PrepaidExpBillWise = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Deletion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClBal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DGV_DisplayInvTransactions = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn107 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn108 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn109 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn110 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn111 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn94 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn95 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn96 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn97 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn104 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn105 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn106 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SalesTransAccountedJVs_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_AcsOnlyCurrentYear_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_AcsSquaredOffDuringYear_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransactionsonHolidays_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_VouchersCreditorsLedgersJVs_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_VouchersDebtorsLedgersJVs_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_VouchersWithNoNarrations_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInCapitalWIP_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsPurchasedLT5000_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_AcsSquaredOffDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_SalesTransAccountedJVs = New System.Windows.Forms.CheckBox()
        Me.Chk_StockItemsUsedOnlyCurrentYear = New System.Windows.Forms.CheckBox()
        Me.Chk_AcsOnlyCurrentYear = New System.Windows.Forms.CheckBox()
        Me.Chk_TransactionsonHolidays = New System.Windows.Forms.CheckBox()
        Me.Chk_VouchersCreditorsLedgersJVs = New System.Windows.Forms.CheckBox()
        Me.Chk_VouchersDebtorsLedgersJVs = New System.Windows.Forms.CheckBox()
        Me.Chk_VouchersWithNoNarrations = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsPurchasedLT5000 = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsLedgersBalancesLT1000 = New System.Windows.Forms.CheckBox()
        Me.Chk_DebtorsLedgersBalancesLT1000 = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInCapitalWIP = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsBillWiseOSLT180Days = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsBillWiseOSGr45Days = New System.Windows.Forms.CheckBox()
        Me.Chk_DebtorsBillWiseOSLT180Days = New System.Windows.Forms.CheckBox()
        Me.Chk_DebtorsBillWiseOSGr45Days = New System.Windows.Forms.CheckBox()
        Me.Chk_HightestAndLowestValueTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_StockItemsNotUsedDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_AcsWithNoTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_LedgerAcsNotUsed = New System.Windows.Forms.CheckBox()
        Me.Chk_CreditorsOBCashlnOutFlowZero = New System.Windows.Forms.CheckBox()
        Me.Chk_DebtorsOBCashlnOutFlowZero = New System.Windows.Forms.CheckBox()
        Me.Chk_SuppliersBillWiseNo = New System.Windows.Forms.CheckBox()
        Me.Chk_CustomerBillWiseNo = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_NegativeLedgers = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_NegativeStock = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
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
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_DailyBreakup = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectAll4Vchrs = New System.Windows.Forms.CheckBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGV_HighLowTranscations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_UsedCurrentYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_TransactionsOnHoliday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_AccountSquard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_NoTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_NotUsed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_OverDue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Voucher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_CashDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Greater, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_PrepaidExpBillWise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_NegativeLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_NegativeStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn152
        '
        Me.DataGridViewTextBoxColumn152.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn152.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152"
        Me.DataGridViewTextBoxColumn152.ReadOnly = True
        Me.DataGridViewTextBoxColumn152.Width = 125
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
        'DataGridViewTextBoxColumn153
        '
        Me.DataGridViewTextBoxColumn153.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn153.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153"
        Me.DataGridViewTextBoxColumn153.ReadOnly = True
        Me.DataGridViewTextBoxColumn153.Width = 125
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(672, 507)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 298
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(391, 537)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(59, 21)
        Me.Chk_SelectLedger.TabIndex = 300
        Me.Chk_SelectLedger.Visible = False
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(353, 537)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(59, 21)
        Me.Chk_ListOfLedgers.TabIndex = 302
        Me.Chk_ListOfLedgers.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(227, 537)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_EndingPeriod1.TabIndex = 304
        Me.Txt_EndingPeriod1.Visible = False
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
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(115, 534)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 296
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(325, 537)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(56, 20)
        Me.lb_ArrangeSheets.TabIndex = 299
        Me.lb_ArrangeSheets.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(136, 507)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 293
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 534)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 292
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(691, 533)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 291
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(579, 533)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 31)
        Me.Btn_OK.TabIndex = 290
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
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
        Me.DGV_Display.Location = New System.Drawing.Point(161, 98)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(67, 21)
        Me.DGV_Display.TabIndex = 275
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
        'Narration
        '
        Me.Narration.HeaderText = "Narration"
        Me.Narration.MinimumWidth = 6
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        Me.Narration.Width = 125
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(788, 68)
        Me.GroupBox1.TabIndex = 294
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(121, 26)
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
        Me.Rb_Custom.Location = New System.Drawing.Point(316, 26)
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
        Me.GroupBox2.Location = New System.Drawing.Point(456, 10)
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
        'DGV_HighLowTranscations
        '
        Me.DGV_HighLowTranscations.AllowUserToAddRows = False
        Me.DGV_HighLowTranscations.AllowUserToDeleteRows = False
        Me.DGV_HighLowTranscations.BackgroundColor = System.Drawing.Color.White
        Me.DGV_HighLowTranscations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_HighLowTranscations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn89, Me.DataGridViewTextBoxColumn90, Me.DataGridViewTextBoxColumn91, Me.DataGridViewTextBoxColumn92, Me.DataGridViewTextBoxColumn93})
        Me.DGV_HighLowTranscations.GridColor = System.Drawing.Color.Gray
        Me.DGV_HighLowTranscations.Location = New System.Drawing.Point(69, 79)
        Me.DGV_HighLowTranscations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_HighLowTranscations.Name = "DGV_HighLowTranscations"
        Me.DGV_HighLowTranscations.ReadOnly = True
        Me.DGV_HighLowTranscations.RowHeadersWidth = 51
        Me.DGV_HighLowTranscations.Size = New System.Drawing.Size(77, 21)
        Me.DGV_HighLowTranscations.TabIndex = 326
        Me.DGV_HighLowTranscations.Visible = False
        '
        'DataGridViewTextBoxColumn89
        '
        Me.DataGridViewTextBoxColumn89.HeaderText = "AccName"
        Me.DataGridViewTextBoxColumn89.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn89.Name = "DataGridViewTextBoxColumn89"
        Me.DataGridViewTextBoxColumn89.ReadOnly = True
        Me.DataGridViewTextBoxColumn89.Width = 125
        '
        'DataGridViewTextBoxColumn90
        '
        Me.DataGridViewTextBoxColumn90.HeaderText = "Highest Value"
        Me.DataGridViewTextBoxColumn90.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn90.Name = "DataGridViewTextBoxColumn90"
        Me.DataGridViewTextBoxColumn90.ReadOnly = True
        Me.DataGridViewTextBoxColumn90.Width = 125
        '
        'DataGridViewTextBoxColumn91
        '
        Me.DataGridViewTextBoxColumn91.HeaderText = "Lowest Value"
        Me.DataGridViewTextBoxColumn91.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn91.Name = "DataGridViewTextBoxColumn91"
        Me.DataGridViewTextBoxColumn91.ReadOnly = True
        Me.DataGridViewTextBoxColumn91.Width = 125
        '
        'DataGridViewTextBoxColumn92
        '
        Me.DataGridViewTextBoxColumn92.HeaderText = "Difference"
        Me.DataGridViewTextBoxColumn92.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn92.Name = "DataGridViewTextBoxColumn92"
        Me.DataGridViewTextBoxColumn92.ReadOnly = True
        Me.DataGridViewTextBoxColumn92.Width = 125
        '
        'DataGridViewTextBoxColumn93
        '
        Me.DataGridViewTextBoxColumn93.HeaderText = "Difference Range"
        Me.DataGridViewTextBoxColumn93.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn93.Name = "DataGridViewTextBoxColumn93"
        Me.DataGridViewTextBoxColumn93.ReadOnly = True
        Me.DataGridViewTextBoxColumn93.Width = 125
        '
        'DGV_UsedCurrentYear
        '
        Me.DGV_UsedCurrentYear.AllowUserToAddRows = False
        Me.DGV_UsedCurrentYear.AllowUserToDeleteRows = False
        Me.DGV_UsedCurrentYear.BackgroundColor = System.Drawing.Color.White
        Me.DGV_UsedCurrentYear.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_UsedCurrentYear.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn82, Me.DataGridViewTextBoxColumn83, Me.DataGridViewTextBoxColumn84, Me.DataGridViewTextBoxColumn85, Me.DataGridViewTextBoxColumn86, Me.DataGridViewTextBoxColumn87, Me.DataGridViewTextBoxColumn88})
        Me.DGV_UsedCurrentYear.Location = New System.Drawing.Point(137, 79)
        Me.DGV_UsedCurrentYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_UsedCurrentYear.Name = "DGV_UsedCurrentYear"
        Me.DGV_UsedCurrentYear.ReadOnly = True
        Me.DGV_UsedCurrentYear.RowHeadersWidth = 51
        Me.DGV_UsedCurrentYear.Size = New System.Drawing.Size(77, 21)
        Me.DGV_UsedCurrentYear.TabIndex = 327
        Me.DGV_UsedCurrentYear.Visible = False
        '
        'DataGridViewTextBoxColumn82
        '
        Me.DataGridViewTextBoxColumn82.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn82.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn82.Name = "DataGridViewTextBoxColumn82"
        Me.DataGridViewTextBoxColumn82.ReadOnly = True
        Me.DataGridViewTextBoxColumn82.Width = 200
        '
        'DataGridViewTextBoxColumn83
        '
        Me.DataGridViewTextBoxColumn83.HeaderText = "Op Bal Debit"
        Me.DataGridViewTextBoxColumn83.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn83.Name = "DataGridViewTextBoxColumn83"
        Me.DataGridViewTextBoxColumn83.ReadOnly = True
        Me.DataGridViewTextBoxColumn83.Width = 125
        '
        'DataGridViewTextBoxColumn84
        '
        Me.DataGridViewTextBoxColumn84.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn84.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn84.Name = "DataGridViewTextBoxColumn84"
        Me.DataGridViewTextBoxColumn84.ReadOnly = True
        Me.DataGridViewTextBoxColumn84.Width = 125
        '
        'DataGridViewTextBoxColumn85
        '
        Me.DataGridViewTextBoxColumn85.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn85.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn85.Name = "DataGridViewTextBoxColumn85"
        Me.DataGridViewTextBoxColumn85.ReadOnly = True
        Me.DataGridViewTextBoxColumn85.Width = 125
        '
        'DataGridViewTextBoxColumn86
        '
        Me.DataGridViewTextBoxColumn86.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn86.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn86.Name = "DataGridViewTextBoxColumn86"
        Me.DataGridViewTextBoxColumn86.ReadOnly = True
        Me.DataGridViewTextBoxColumn86.Width = 125
        '
        'DataGridViewTextBoxColumn87
        '
        Me.DataGridViewTextBoxColumn87.HeaderText = "Clo Bal Debit"
        Me.DataGridViewTextBoxColumn87.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn87.Name = "DataGridViewTextBoxColumn87"
        Me.DataGridViewTextBoxColumn87.ReadOnly = True
        Me.DataGridViewTextBoxColumn87.Width = 125
        '
        'DataGridViewTextBoxColumn88
        '
        Me.DataGridViewTextBoxColumn88.HeaderText = "Clo Bal Credit"
        Me.DataGridViewTextBoxColumn88.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn88.Name = "DataGridViewTextBoxColumn88"
        Me.DataGridViewTextBoxColumn88.ReadOnly = True
        Me.DataGridViewTextBoxColumn88.Width = 125
        '
        'DGV_TransactionsOnHoliday
        '
        Me.DGV_TransactionsOnHoliday.AllowUserToAddRows = False
        Me.DGV_TransactionsOnHoliday.AllowUserToDeleteRows = False
        Me.DGV_TransactionsOnHoliday.BackgroundColor = System.Drawing.Color.White
        Me.DGV_TransactionsOnHoliday.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_TransactionsOnHoliday.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.DataGridViewTextBoxColumn68, Me.DataGridViewTextBoxColumn69, Me.DataGridViewTextBoxColumn70, Me.Column3, Me.Column4, Me.DataGridViewTextBoxColumn71, Me.Column11, Me.DataGridViewTextBoxColumn72, Me.Column7, Me.DataGridViewTextBoxColumn73, Me.DataGridViewTextBoxColumn74, Me.Column10})
        Me.DGV_TransactionsOnHoliday.GridColor = System.Drawing.Color.Gray
        Me.DGV_TransactionsOnHoliday.Location = New System.Drawing.Point(223, 98)
        Me.DGV_TransactionsOnHoliday.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_TransactionsOnHoliday.Name = "DGV_TransactionsOnHoliday"
        Me.DGV_TransactionsOnHoliday.ReadOnly = True
        Me.DGV_TransactionsOnHoliday.RowHeadersWidth = 51
        Me.DGV_TransactionsOnHoliday.Size = New System.Drawing.Size(77, 21)
        Me.DGV_TransactionsOnHoliday.TabIndex = 326
        Me.DGV_TransactionsOnHoliday.Visible = False
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "Day"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.ReadOnly = True
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'DataGridViewTextBoxColumn68
        '
        Me.DataGridViewTextBoxColumn68.HeaderText = "Reason for Holiday"
        Me.DataGridViewTextBoxColumn68.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn68.ReadOnly = True
        Me.DataGridViewTextBoxColumn68.Width = 125
        '
        'DataGridViewTextBoxColumn69
        '
        Me.DataGridViewTextBoxColumn69.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn69.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69"
        Me.DataGridViewTextBoxColumn69.ReadOnly = True
        Me.DataGridViewTextBoxColumn69.Width = 125
        '
        'DataGridViewTextBoxColumn70
        '
        Me.DataGridViewTextBoxColumn70.HeaderText = "Sampling"
        Me.DataGridViewTextBoxColumn70.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn70.ReadOnly = True
        Me.DataGridViewTextBoxColumn70.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Vch Type"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Column4
        '
        Me.Column4.HeaderText = "Vch No"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'DataGridViewTextBoxColumn71
        '
        Me.DataGridViewTextBoxColumn71.HeaderText = "Transaction Value Dr"
        Me.DataGridViewTextBoxColumn71.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71"
        Me.DataGridViewTextBoxColumn71.ReadOnly = True
        Me.DataGridViewTextBoxColumn71.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Transaction Value Cr"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'DataGridViewTextBoxColumn72
        '
        Me.DataGridViewTextBoxColumn72.HeaderText = "Audit Status"
        Me.DataGridViewTextBoxColumn72.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72"
        Me.DataGridViewTextBoxColumn72.ReadOnly = True
        Me.DataGridViewTextBoxColumn72.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Audit Note"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'DataGridViewTextBoxColumn73
        '
        Me.DataGridViewTextBoxColumn73.HeaderText = "Account"
        Me.DataGridViewTextBoxColumn73.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn73.ReadOnly = True
        Me.DataGridViewTextBoxColumn73.Width = 125
        '
        'DataGridViewTextBoxColumn74
        '
        Me.DataGridViewTextBoxColumn74.HeaderText = "Dr Export"
        Me.DataGridViewTextBoxColumn74.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn74.ReadOnly = True
        Me.DataGridViewTextBoxColumn74.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "Cr Export"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'DGV_AccountSquard
        '
        Me.DGV_AccountSquard.AllowUserToAddRows = False
        Me.DGV_AccountSquard.AllowUserToDeleteRows = False
        Me.DGV_AccountSquard.BackgroundColor = System.Drawing.Color.White
        Me.DGV_AccountSquard.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_AccountSquard.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn75, Me.DataGridViewTextBoxColumn76, Me.DataGridViewTextBoxColumn77, Me.DataGridViewTextBoxColumn78, Me.DataGridViewTextBoxColumn79, Me.DataGridViewTextBoxColumn80, Me.DataGridViewTextBoxColumn81})
        Me.DGV_AccountSquard.Location = New System.Drawing.Point(5, 117)
        Me.DGV_AccountSquard.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_AccountSquard.Name = "DGV_AccountSquard"
        Me.DGV_AccountSquard.ReadOnly = True
        Me.DGV_AccountSquard.RowHeadersWidth = 51
        Me.DGV_AccountSquard.Size = New System.Drawing.Size(81, 21)
        Me.DGV_AccountSquard.TabIndex = 326
        Me.DGV_AccountSquard.Visible = False
        '
        'DataGridViewTextBoxColumn75
        '
        Me.DataGridViewTextBoxColumn75.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn75.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75"
        Me.DataGridViewTextBoxColumn75.ReadOnly = True
        Me.DataGridViewTextBoxColumn75.Width = 200
        '
        'DataGridViewTextBoxColumn76
        '
        Me.DataGridViewTextBoxColumn76.HeaderText = "Op Bal Debit"
        Me.DataGridViewTextBoxColumn76.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76"
        Me.DataGridViewTextBoxColumn76.ReadOnly = True
        Me.DataGridViewTextBoxColumn76.Width = 125
        '
        'DataGridViewTextBoxColumn77
        '
        Me.DataGridViewTextBoxColumn77.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn77.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77"
        Me.DataGridViewTextBoxColumn77.ReadOnly = True
        Me.DataGridViewTextBoxColumn77.Width = 125
        '
        'DataGridViewTextBoxColumn78
        '
        Me.DataGridViewTextBoxColumn78.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn78.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78"
        Me.DataGridViewTextBoxColumn78.ReadOnly = True
        Me.DataGridViewTextBoxColumn78.Width = 125
        '
        'DataGridViewTextBoxColumn79
        '
        Me.DataGridViewTextBoxColumn79.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn79.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn79.Name = "DataGridViewTextBoxColumn79"
        Me.DataGridViewTextBoxColumn79.ReadOnly = True
        Me.DataGridViewTextBoxColumn79.Width = 125
        '
        'DataGridViewTextBoxColumn80
        '
        Me.DataGridViewTextBoxColumn80.HeaderText = "Clo Bal Debit"
        Me.DataGridViewTextBoxColumn80.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80"
        Me.DataGridViewTextBoxColumn80.ReadOnly = True
        Me.DataGridViewTextBoxColumn80.Width = 125
        '
        'DataGridViewTextBoxColumn81
        '
        Me.DataGridViewTextBoxColumn81.HeaderText = "Clo Bal Credit"
        Me.DataGridViewTextBoxColumn81.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn81.Name = "DataGridViewTextBoxColumn81"
        Me.DataGridViewTextBoxColumn81.ReadOnly = True
        Me.DataGridViewTextBoxColumn81.Width = 125
        '
        'DGV_NoTrans
        '
        Me.DGV_NoTrans.AllowUserToAddRows = False
        Me.DGV_NoTrans.AllowUserToDeleteRows = False
        Me.DGV_NoTrans.BackgroundColor = System.Drawing.Color.White
        Me.DGV_NoTrans.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_NoTrans.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn65})
        Me.DGV_NoTrans.Location = New System.Drawing.Point(155, 117)
        Me.DGV_NoTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_NoTrans.Name = "DGV_NoTrans"
        Me.DGV_NoTrans.ReadOnly = True
        Me.DGV_NoTrans.RowHeadersWidth = 51
        Me.DGV_NoTrans.Size = New System.Drawing.Size(71, 21)
        Me.DGV_NoTrans.TabIndex = 326
        Me.DGV_NoTrans.Visible = False
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 200
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Opening Balance"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 125
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 125
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "Dr Cls Bal"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'DataGridViewTextBoxColumn65
        '
        Me.DataGridViewTextBoxColumn65.HeaderText = "Cr Cls Bal"
        Me.DataGridViewTextBoxColumn65.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn65.ReadOnly = True
        Me.DataGridViewTextBoxColumn65.Width = 125
        '
        'DGV_NotUsed
        '
        Me.DGV_NotUsed.AllowUserToAddRows = False
        Me.DGV_NotUsed.AllowUserToDeleteRows = False
        Me.DGV_NotUsed.BackgroundColor = System.Drawing.Color.White
        Me.DGV_NotUsed.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_NotUsed.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.Column8, Me.DataGridViewTextBoxColumn58})
        Me.DGV_NotUsed.Location = New System.Drawing.Point(5, 79)
        Me.DGV_NotUsed.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_NotUsed.Name = "DGV_NotUsed"
        Me.DGV_NotUsed.ReadOnly = True
        Me.DGV_NotUsed.RowHeadersWidth = 51
        Me.DGV_NotUsed.Size = New System.Drawing.Size(71, 21)
        Me.DGV_NotUsed.TabIndex = 326
        Me.DGV_NotUsed.Visible = False
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 200
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "Op Bal Debit"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 125
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 125
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 125
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Clo Bal Debit"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Clo Bal Credit"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'DGV_OverDue
        '
        Me.DGV_OverDue.AllowUserToAddRows = False
        Me.DGV_OverDue.AllowUserToDeleteRows = False
        Me.DGV_OverDue.BackgroundColor = System.Drawing.Color.White
        Me.DGV_OverDue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_OverDue.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50})
        Me.DGV_OverDue.GridColor = System.Drawing.Color.Gray
        Me.DGV_OverDue.Location = New System.Drawing.Point(80, 117)
        Me.DGV_OverDue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_OverDue.Name = "DGV_OverDue"
        Me.DGV_OverDue.ReadOnly = True
        Me.DGV_OverDue.RowHeadersWidth = 51
        Me.DGV_OverDue.Size = New System.Drawing.Size(77, 21)
        Me.DGV_OverDue.TabIndex = 326
        Me.DGV_OverDue.Visible = False
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Ref_No"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Party_Name"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Opening_Amount"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Pending_Amount"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 125
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Due_On"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "OverdueByDays"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DGV_Voucher
        '
        Me.DGV_Voucher.AllowUserToAddRows = False
        Me.DGV_Voucher.AllowUserToDeleteRows = False
        Me.DGV_Voucher.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Voucher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Voucher.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29})
        Me.DGV_Voucher.Location = New System.Drawing.Point(263, 79)
        Me.DGV_Voucher.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Voucher.Name = "DGV_Voucher"
        Me.DGV_Voucher.ReadOnly = True
        Me.DGV_Voucher.RowHeadersWidth = 51
        Me.DGV_Voucher.Size = New System.Drawing.Size(77, 21)
        Me.DGV_Voucher.TabIndex = 317
        Me.DGV_Voucher.Visible = False
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 350
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 150
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 125
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DGV_CashDetails
        '
        Me.DGV_CashDetails.AllowUserToAddRows = False
        Me.DGV_CashDetails.AllowUserToDeleteRows = False
        Me.DGV_CashDetails.BackgroundColor = System.Drawing.Color.White
        Me.DGV_CashDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_CashDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22})
        Me.DGV_CashDetails.Location = New System.Drawing.Point(5, 98)
        Me.DGV_CashDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_CashDetails.Name = "DGV_CashDetails"
        Me.DGV_CashDetails.ReadOnly = True
        Me.DGV_CashDetails.RowHeadersWidth = 51
        Me.DGV_CashDetails.Size = New System.Drawing.Size(77, 21)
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
        Me.DataGridViewTextBoxColumn18.HeaderText = "Ledger Name"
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
        'VoucherlistingDatagrid
        '
        Me.VoucherlistingDatagrid.AllowUserToAddRows = False
        Me.VoucherlistingDatagrid.Name = "VoucherlistingDatagrid"
        Me.VoucherlistingDatagrid.ReadOnly = True
        Me.VoucherlistingDatagrid.Visible = False
        Me.VoucherlistingDatagrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "Vl_Date", .HeaderText = "Date", .Width = 125})
        Me.VoucherlistingDatagrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "Vl_Name", .HeaderText = "Name", .Width = 350})
        Me.VoucherlistingDatagrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "Vl_VchType", .HeaderText = "VchType", .Width = 150})
        Me.VoucherlistingDatagrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "Vl_VchNumber", .HeaderText = "VchNumber", .Width = 125})
        Me.VoucherlistingDatagrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "Vl_Debit", .HeaderText = "Debit", .Width = 125})
        Me.VoucherlistingDatagrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "Vl_Credit", .HeaderText = "Credit", .Width = 125})
        '
        'DGV_Greater
        '
        Me.DGV_Greater.AllowUserToAddRows = False
        Me.DGV_Greater.AllowUserToDeleteRows = False
        Me.DGV_Greater.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Greater.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Greater.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn150, Me.DataGridViewTextBoxColumn151, Me.DataGridViewTextBoxColumn152, Me.DataGridViewTextBoxColumn153, Me.DataGridViewTextBoxColumn154, Me.DataGridViewTextBoxColumn155, Me.Narration, Me.Column85, Me.Column86, Me.Column87, Me.Column88})
        Me.DGV_Greater.Location = New System.Drawing.Point(80, 98)
        Me.DGV_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Greater.Name = "DGV_Greater"
        Me.DGV_Greater.ReadOnly = True
        Me.DGV_Greater.RowHeadersWidth = 51
        Me.DGV_Greater.Size = New System.Drawing.Size(83, 21)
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
        'DGV_PrepaidExpBillWise
        '
        Me.DGV_PrepaidExpBillWise.AllowUserToAddRows = False
        Me.DGV_PrepaidExpBillWise.AllowUserToDeleteRows = False
        Me.DGV_PrepaidExpBillWise.BackgroundColor = System.Drawing.Color.White
        Me.DGV_PrepaidExpBillWise.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_PrepaidExpBillWise.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.DataGridViewTextBoxColumn7, Me.Deletion, Me.ClBal, Me.Column1})
        Me.DGV_PrepaidExpBillWise.GridColor = System.Drawing.Color.Gray
        Me.DGV_PrepaidExpBillWise.Location = New System.Drawing.Point(201, 79)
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
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(251, 118)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(67, 21)
        Me.Dgv_NoRecordLedger.TabIndex = 279
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
        '
        'DGV_ListOfLedgers
        '
        Me.DGV_ListOfLedgers.AllowUserToAddRows = False
        Me.DGV_ListOfLedgers.AllowUserToDeleteRows = False
        Me.DGV_ListOfLedgers.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ListOfLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ListOfLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39, Me.Column40, Me.Column41, Me.Column42, Me.Column43, Me.Column44, Me.Column45, Me.Column46, Me.Column47, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.Column75, Me.Column77, Me.Column82, Me.Column83, Me.Column84})
        Me.DGV_ListOfLedgers.Location = New System.Drawing.Point(225, 118)
        Me.DGV_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ListOfLedgers.Name = "DGV_ListOfLedgers"
        Me.DGV_ListOfLedgers.ReadOnly = True
        Me.DGV_ListOfLedgers.RowHeadersWidth = 51
        Me.DGV_ListOfLedgers.Size = New System.Drawing.Size(67, 21)
        Me.DGV_ListOfLedgers.TabIndex = 277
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
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.MinimumWidth = 6
        Me.Value.Name = "Value"
        Me.Value.ReadOnly = True
        Me.Value.Width = 125
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Location = New System.Drawing.Point(577, 507)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 297
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(11, 507)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 295
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Rate
        '
        Me.Rate.HeaderText = "Rate"
        Me.Rate.MinimumWidth = 6
        Me.Rate.Name = "Rate"
        Me.Rate.ReadOnly = True
        Me.Rate.Width = 125
        '
        'Quantity
        '
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.MinimumWidth = 6
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.Width = 125
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Label3)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.DGV_DisplayInvTransactions)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.DGV_LedVch_Summary1)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SalesTransAccountedJVs_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_StockItemsUsedOnlyCurrentYear_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_AcsOnlyCurrentYear_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_AcsSquaredOffDuringYear_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransactionsonHolidays_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_VouchersCreditorsLedgersJVs_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_VouchersDebtorsLedgersJVs_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_VouchersWithNoNarrations_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CreditorsLedgersBalancesLT1000_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_DebtorsLedgersBalancesLT1000_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInCapitalWIP_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_FixedAssetsPurchasedLT5000_Vch)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_AcsSquaredOffDuringYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SalesTransAccountedJVs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_StockItemsUsedOnlyCurrentYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_AcsOnlyCurrentYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransactionsonHolidays)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_VouchersCreditorsLedgersJVs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_VouchersDebtorsLedgersJVs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_VouchersWithNoNarrations)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_FixedAssetsPurchasedLT5000)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CreditorsLedgersBalancesLT1000)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_DebtorsLedgersBalancesLT1000)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransInCapitalWIP)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(347, 146)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(447, 357)
        Me.Grp_Verf_Chrt_AC.TabIndex = 289
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "List of Ledgers :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(343, 0)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 16)
        Me.Label3.TabIndex = 352
        Me.Label3.Text = "(Optional)"
        '
        'DGV_DisplayInvTransactions
        '
        Me.DGV_DisplayInvTransactions.AllowUserToAddRows = False
        Me.DGV_DisplayInvTransactions.AllowUserToDeleteRows = False
        Me.DGV_DisplayInvTransactions.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayInvTransactions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayInvTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn107, Me.DataGridViewTextBoxColumn108, Me.DataGridViewTextBoxColumn109, Me.DataGridViewTextBoxColumn110, Me.DataGridViewTextBoxColumn111, Me.Column16, Me.Column17, Me.Column18, Me.Column19, Me.Column20, Me.Column21, Me.Column22})
        Me.DGV_DisplayInvTransactions.Location = New System.Drawing.Point(256, 246)
        Me.DGV_DisplayInvTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayInvTransactions.Name = "DGV_DisplayInvTransactions"
        Me.DGV_DisplayInvTransactions.ReadOnly = True
        Me.DGV_DisplayInvTransactions.RowHeadersWidth = 51
        Me.DGV_DisplayInvTransactions.Size = New System.Drawing.Size(67, 21)
        Me.DGV_DisplayInvTransactions.TabIndex = 328
        Me.DGV_DisplayInvTransactions.Visible = False
        '
        'DataGridViewTextBoxColumn107
        '
        Me.DataGridViewTextBoxColumn107.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn107.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn107.Name = "DataGridViewTextBoxColumn107"
        Me.DataGridViewTextBoxColumn107.ReadOnly = True
        Me.DataGridViewTextBoxColumn107.Width = 125
        '
        'DataGridViewTextBoxColumn108
        '
        Me.DataGridViewTextBoxColumn108.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn108.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn108.Name = "DataGridViewTextBoxColumn108"
        Me.DataGridViewTextBoxColumn108.ReadOnly = True
        Me.DataGridViewTextBoxColumn108.Width = 350
        '
        'DataGridViewTextBoxColumn109
        '
        Me.DataGridViewTextBoxColumn109.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn109.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn109.Name = "DataGridViewTextBoxColumn109"
        Me.DataGridViewTextBoxColumn109.ReadOnly = True
        Me.DataGridViewTextBoxColumn109.Width = 150
        '
        'DataGridViewTextBoxColumn110
        '
        Me.DataGridViewTextBoxColumn110.HeaderText = "Inwards_Qty"
        Me.DataGridViewTextBoxColumn110.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn110.Name = "DataGridViewTextBoxColumn110"
        Me.DataGridViewTextBoxColumn110.ReadOnly = True
        Me.DataGridViewTextBoxColumn110.Width = 125
        '
        'DataGridViewTextBoxColumn111
        '
        Me.DataGridViewTextBoxColumn111.HeaderText = "Inwards_Rate"
        Me.DataGridViewTextBoxColumn111.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn111.Name = "DataGridViewTextBoxColumn111"
        Me.DataGridViewTextBoxColumn111.ReadOnly = True
        Me.DataGridViewTextBoxColumn111.Width = 125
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
        'DGV_LedVch_Summary1
        '
        Me.DGV_LedVch_Summary1.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary1.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn94, Me.DataGridViewTextBoxColumn95, Me.DataGridViewTextBoxColumn96, Me.DataGridViewTextBoxColumn97, Me.DataGridViewTextBoxColumn101, Me.DataGridViewTextBoxColumn104, Me.DataGridViewTextBoxColumn105, Me.DataGridViewTextBoxColumn106})
        Me.DGV_LedVch_Summary1.Location = New System.Drawing.Point(235, 218)
        Me.DGV_LedVch_Summary1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary1.Name = "DGV_LedVch_Summary1"
        Me.DGV_LedVch_Summary1.ReadOnly = True
        Me.DGV_LedVch_Summary1.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary1.Size = New System.Drawing.Size(88, 21)
        Me.DGV_LedVch_Summary1.TabIndex = 328
        Me.DGV_LedVch_Summary1.Visible = False
        '
        'DataGridViewTextBoxColumn94
        '
        Me.DataGridViewTextBoxColumn94.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn94.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn94.Name = "DataGridViewTextBoxColumn94"
        Me.DataGridViewTextBoxColumn94.ReadOnly = True
        Me.DataGridViewTextBoxColumn94.Width = 350
        '
        'DataGridViewTextBoxColumn95
        '
        Me.DataGridViewTextBoxColumn95.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn95.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn95.Name = "DataGridViewTextBoxColumn95"
        Me.DataGridViewTextBoxColumn95.ReadOnly = True
        Me.DataGridViewTextBoxColumn95.Width = 350
        '
        'DataGridViewTextBoxColumn96
        '
        Me.DataGridViewTextBoxColumn96.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn96.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn96.Name = "DataGridViewTextBoxColumn96"
        Me.DataGridViewTextBoxColumn96.ReadOnly = True
        Me.DataGridViewTextBoxColumn96.Width = 125
        '
        'DataGridViewTextBoxColumn97
        '
        Me.DataGridViewTextBoxColumn97.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn97.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn97.Name = "DataGridViewTextBoxColumn97"
        Me.DataGridViewTextBoxColumn97.ReadOnly = True
        Me.DataGridViewTextBoxColumn97.Width = 125
        '
        'DataGridViewTextBoxColumn101
        '
        Me.DataGridViewTextBoxColumn101.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn101.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101"
        Me.DataGridViewTextBoxColumn101.ReadOnly = True
        Me.DataGridViewTextBoxColumn101.Width = 125
        '
        'DataGridViewTextBoxColumn104
        '
        Me.DataGridViewTextBoxColumn104.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn104.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn104.Name = "DataGridViewTextBoxColumn104"
        Me.DataGridViewTextBoxColumn104.ReadOnly = True
        Me.DataGridViewTextBoxColumn104.Width = 125
        '
        'DataGridViewTextBoxColumn105
        '
        Me.DataGridViewTextBoxColumn105.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn105.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn105.Name = "DataGridViewTextBoxColumn105"
        Me.DataGridViewTextBoxColumn105.ReadOnly = True
        Me.DataGridViewTextBoxColumn105.Width = 125
        '
        'DataGridViewTextBoxColumn106
        '
        Me.DataGridViewTextBoxColumn106.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn106.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn106.Name = "DataGridViewTextBoxColumn106"
        Me.DataGridViewTextBoxColumn106.ReadOnly = True
        Me.DataGridViewTextBoxColumn106.Width = 125
        '
        'Chk_SalesTransAccountedJVs_Vch
        '
        Me.Chk_SalesTransAccountedJVs_Vch.AutoSize = True
        Me.Chk_SalesTransAccountedJVs_Vch.Enabled = False
        Me.Chk_SalesTransAccountedJVs_Vch.Location = New System.Drawing.Point(339, 325)
        Me.Chk_SalesTransAccountedJVs_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SalesTransAccountedJVs_Vch.Name = "Chk_SalesTransAccountedJVs_Vch"
        Me.Chk_SalesTransAccountedJVs_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_SalesTransAccountedJVs_Vch.TabIndex = 351
        Me.Chk_SalesTransAccountedJVs_Vch.Text = "Vouchers"
        Me.Chk_SalesTransAccountedJVs_Vch.UseVisualStyleBackColor = True
        '
        'Chk_StockItemsUsedOnlyCurrentYear_Vch
        '
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.AutoSize = True
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.Enabled = False
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.Location = New System.Drawing.Point(339, 298)
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.Name = "Chk_StockItemsUsedOnlyCurrentYear_Vch"
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.TabIndex = 350
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Vouchers"
        Me.Chk_StockItemsUsedOnlyCurrentYear_Vch.UseVisualStyleBackColor = True
        '
        'Chk_AcsOnlyCurrentYear_Vch
        '
        Me.Chk_AcsOnlyCurrentYear_Vch.AutoSize = True
        Me.Chk_AcsOnlyCurrentYear_Vch.Enabled = False
        Me.Chk_AcsOnlyCurrentYear_Vch.Location = New System.Drawing.Point(339, 271)
        Me.Chk_AcsOnlyCurrentYear_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AcsOnlyCurrentYear_Vch.Name = "Chk_AcsOnlyCurrentYear_Vch"
        Me.Chk_AcsOnlyCurrentYear_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_AcsOnlyCurrentYear_Vch.TabIndex = 349
        Me.Chk_AcsOnlyCurrentYear_Vch.Text = "Vouchers"
        Me.Chk_AcsOnlyCurrentYear_Vch.UseVisualStyleBackColor = True
        '
        'Chk_AcsSquaredOffDuringYear_Vch
        '
        Me.Chk_AcsSquaredOffDuringYear_Vch.AutoSize = True
        Me.Chk_AcsSquaredOffDuringYear_Vch.Enabled = False
        Me.Chk_AcsSquaredOffDuringYear_Vch.Location = New System.Drawing.Point(339, 244)
        Me.Chk_AcsSquaredOffDuringYear_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AcsSquaredOffDuringYear_Vch.Name = "Chk_AcsSquaredOffDuringYear_Vch"
        Me.Chk_AcsSquaredOffDuringYear_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_AcsSquaredOffDuringYear_Vch.TabIndex = 348
        Me.Chk_AcsSquaredOffDuringYear_Vch.Text = "Vouchers"
        Me.Chk_AcsSquaredOffDuringYear_Vch.UseVisualStyleBackColor = True
        '
        'Chk_TransactionsonHolidays_Vch
        '
        Me.Chk_TransactionsonHolidays_Vch.AutoSize = True
        Me.Chk_TransactionsonHolidays_Vch.Enabled = False
        Me.Chk_TransactionsonHolidays_Vch.Location = New System.Drawing.Point(339, 217)
        Me.Chk_TransactionsonHolidays_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransactionsonHolidays_Vch.Name = "Chk_TransactionsonHolidays_Vch"
        Me.Chk_TransactionsonHolidays_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransactionsonHolidays_Vch.TabIndex = 347
        Me.Chk_TransactionsonHolidays_Vch.Text = "Vouchers"
        Me.Chk_TransactionsonHolidays_Vch.UseVisualStyleBackColor = True
        '
        'Chk_VouchersCreditorsLedgersJVs_Vch
        '
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.AutoSize = True
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.Enabled = False
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.Location = New System.Drawing.Point(339, 190)
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.Name = "Chk_VouchersCreditorsLedgersJVs_Vch"
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.TabIndex = 346
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Vouchers"
        Me.Chk_VouchersCreditorsLedgersJVs_Vch.UseVisualStyleBackColor = True
        '
        'Chk_VouchersDebtorsLedgersJVs_Vch
        '
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.AutoSize = True
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.Enabled = False
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.Location = New System.Drawing.Point(339, 162)
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.Name = "Chk_VouchersDebtorsLedgersJVs_Vch"
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.TabIndex = 345
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Vouchers"
        Me.Chk_VouchersDebtorsLedgersJVs_Vch.UseVisualStyleBackColor = True
        '
        'Chk_VouchersWithNoNarrations_Vch
        '
        Me.Chk_VouchersWithNoNarrations_Vch.AutoSize = True
        Me.Chk_VouchersWithNoNarrations_Vch.Enabled = False
        Me.Chk_VouchersWithNoNarrations_Vch.Location = New System.Drawing.Point(339, 135)
        Me.Chk_VouchersWithNoNarrations_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VouchersWithNoNarrations_Vch.Name = "Chk_VouchersWithNoNarrations_Vch"
        Me.Chk_VouchersWithNoNarrations_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_VouchersWithNoNarrations_Vch.TabIndex = 344
        Me.Chk_VouchersWithNoNarrations_Vch.Text = "Vouchers"
        Me.Chk_VouchersWithNoNarrations_Vch.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsLedgersBalancesLT1000_Vch
        '
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.AutoSize = True
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.Enabled = False
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.Location = New System.Drawing.Point(339, 81)
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.Name = "Chk_CreditorsLedgersBalancesLT1000_Vch"
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.TabIndex = 343
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
        Me.Chk_CreditorsLedgersBalancesLT1000_Vch.UseVisualStyleBackColor = True
        '
        'Chk_DebtorsLedgersBalancesLT1000_Vch
        '
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.AutoSize = True
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.Enabled = False
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.Location = New System.Drawing.Point(339, 54)
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.Name = "Chk_DebtorsLedgersBalancesLT1000_Vch"
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.TabIndex = 342
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
        Me.Chk_DebtorsLedgersBalancesLT1000_Vch.UseVisualStyleBackColor = True
        '
        'Chk_TransInCapitalWIP_Vch
        '
        Me.Chk_TransInCapitalWIP_Vch.AutoSize = True
        Me.Chk_TransInCapitalWIP_Vch.Enabled = False
        Me.Chk_TransInCapitalWIP_Vch.Location = New System.Drawing.Point(339, 27)
        Me.Chk_TransInCapitalWIP_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransInCapitalWIP_Vch.Name = "Chk_TransInCapitalWIP_Vch"
        Me.Chk_TransInCapitalWIP_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInCapitalWIP_Vch.TabIndex = 341
        Me.Chk_TransInCapitalWIP_Vch.Text = "Vouchers"
        Me.Chk_TransInCapitalWIP_Vch.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsPurchasedLT5000_Vch
        '
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.AutoSize = True
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.Enabled = False
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.Location = New System.Drawing.Point(339, 108)
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.Name = "Chk_FixedAssetsPurchasedLT5000_Vch"
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.TabIndex = 340
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Vouchers"
        Me.Chk_FixedAssetsPurchasedLT5000_Vch.UseVisualStyleBackColor = True
        '
        'Chk_AcsSquaredOffDuringYear
        '
        Me.Chk_AcsSquaredOffDuringYear.AutoSize = True
        Me.Chk_AcsSquaredOffDuringYear.Location = New System.Drawing.Point(7, 244)
        Me.Chk_AcsSquaredOffDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AcsSquaredOffDuringYear.Name = "Chk_AcsSquaredOffDuringYear"
        Me.Chk_AcsSquaredOffDuringYear.Size = New System.Drawing.Size(202, 20)
        Me.Chk_AcsSquaredOffDuringYear.TabIndex = 316
        Me.Chk_AcsSquaredOffDuringYear.Text = "A/cs Squared off During Year"
        Me.Chk_AcsSquaredOffDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_SalesTransAccountedJVs
        '
        Me.Chk_SalesTransAccountedJVs.AutoSize = True
        Me.Chk_SalesTransAccountedJVs.Location = New System.Drawing.Point(7, 325)
        Me.Chk_SalesTransAccountedJVs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SalesTransAccountedJVs.Name = "Chk_SalesTransAccountedJVs"
        Me.Chk_SalesTransAccountedJVs.Size = New System.Drawing.Size(206, 20)
        Me.Chk_SalesTransAccountedJVs.TabIndex = 321
        Me.Chk_SalesTransAccountedJVs.Text = "Sales Trans Accounted as JV"
        Me.Chk_SalesTransAccountedJVs.UseVisualStyleBackColor = True
        '
        'Chk_StockItemsUsedOnlyCurrentYear
        '
        Me.Chk_StockItemsUsedOnlyCurrentYear.AutoSize = True
        Me.Chk_StockItemsUsedOnlyCurrentYear.Location = New System.Drawing.Point(7, 298)
        Me.Chk_StockItemsUsedOnlyCurrentYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_StockItemsUsedOnlyCurrentYear.Name = "Chk_StockItemsUsedOnlyCurrentYear"
        Me.Chk_StockItemsUsedOnlyCurrentYear.Size = New System.Drawing.Size(254, 20)
        Me.Chk_StockItemsUsedOnlyCurrentYear.TabIndex = 319
        Me.Chk_StockItemsUsedOnlyCurrentYear.Text = "Stock Items Used Only in Current Year"
        Me.Chk_StockItemsUsedOnlyCurrentYear.UseVisualStyleBackColor = True
        '
        'Chk_AcsOnlyCurrentYear
        '
        Me.Chk_AcsOnlyCurrentYear.AutoSize = True
        Me.Chk_AcsOnlyCurrentYear.Location = New System.Drawing.Point(7, 271)
        Me.Chk_AcsOnlyCurrentYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AcsOnlyCurrentYear.Name = "Chk_AcsOnlyCurrentYear"
        Me.Chk_AcsOnlyCurrentYear.Size = New System.Drawing.Size(207, 20)
        Me.Chk_AcsOnlyCurrentYear.TabIndex = 317
        Me.Chk_AcsOnlyCurrentYear.Text = "A/cs used only in Current Year"
        Me.Chk_AcsOnlyCurrentYear.UseVisualStyleBackColor = True
        '
        'Chk_TransactionsonHolidays
        '
        Me.Chk_TransactionsonHolidays.AutoSize = True
        Me.Chk_TransactionsonHolidays.Location = New System.Drawing.Point(7, 217)
        Me.Chk_TransactionsonHolidays.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransactionsonHolidays.Name = "Chk_TransactionsonHolidays"
        Me.Chk_TransactionsonHolidays.Size = New System.Drawing.Size(182, 20)
        Me.Chk_TransactionsonHolidays.TabIndex = 315
        Me.Chk_TransactionsonHolidays.Text = "Transactions on Holidays"
        Me.Chk_TransactionsonHolidays.UseVisualStyleBackColor = True
        '
        'Chk_VouchersCreditorsLedgersJVs
        '
        Me.Chk_VouchersCreditorsLedgersJVs.AutoSize = True
        Me.Chk_VouchersCreditorsLedgersJVs.Location = New System.Drawing.Point(7, 190)
        Me.Chk_VouchersCreditorsLedgersJVs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VouchersCreditorsLedgersJVs.Name = "Chk_VouchersCreditorsLedgersJVs"
        Me.Chk_VouchersCreditorsLedgersJVs.Size = New System.Drawing.Size(282, 20)
        Me.Chk_VouchersCreditorsLedgersJVs.TabIndex = 312
        Me.Chk_VouchersCreditorsLedgersJVs.Text = "Vouchers in Creditors ledgers having JV(s)"
        Me.Chk_VouchersCreditorsLedgersJVs.UseVisualStyleBackColor = True
        '
        'Chk_VouchersDebtorsLedgersJVs
        '
        Me.Chk_VouchersDebtorsLedgersJVs.AutoSize = True
        Me.Chk_VouchersDebtorsLedgersJVs.Location = New System.Drawing.Point(7, 162)
        Me.Chk_VouchersDebtorsLedgersJVs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VouchersDebtorsLedgersJVs.Name = "Chk_VouchersDebtorsLedgersJVs"
        Me.Chk_VouchersDebtorsLedgersJVs.Size = New System.Drawing.Size(276, 20)
        Me.Chk_VouchersDebtorsLedgersJVs.TabIndex = 311
        Me.Chk_VouchersDebtorsLedgersJVs.Text = "Vouchers in Debtors ledgers having JV(s)"
        Me.Chk_VouchersDebtorsLedgersJVs.UseVisualStyleBackColor = True
        '
        'Chk_VouchersWithNoNarrations
        '
        Me.Chk_VouchersWithNoNarrations.AutoSize = True
        Me.Chk_VouchersWithNoNarrations.Location = New System.Drawing.Point(7, 135)
        Me.Chk_VouchersWithNoNarrations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VouchersWithNoNarrations.Name = "Chk_VouchersWithNoNarrations"
        Me.Chk_VouchersWithNoNarrations.Size = New System.Drawing.Size(201, 20)
        Me.Chk_VouchersWithNoNarrations.TabIndex = 310
        Me.Chk_VouchersWithNoNarrations.Text = "Vouchers With No Narrations"
        Me.Chk_VouchersWithNoNarrations.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsPurchasedLT5000
        '
        Me.Chk_FixedAssetsPurchasedLT5000.AutoSize = True
        Me.Chk_FixedAssetsPurchasedLT5000.Location = New System.Drawing.Point(7, 108)
        Me.Chk_FixedAssetsPurchasedLT5000.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_FixedAssetsPurchasedLT5000.Name = "Chk_FixedAssetsPurchasedLT5000"
        Me.Chk_FixedAssetsPurchasedLT5000.Size = New System.Drawing.Size(289, 20)
        Me.Chk_FixedAssetsPurchasedLT5000.TabIndex = 309
        Me.Chk_FixedAssetsPurchasedLT5000.Text = "Fixed Assets Purchased During Year < 5000"
        Me.Chk_FixedAssetsPurchasedLT5000.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsLedgersBalancesLT1000
        '
        Me.Chk_CreditorsLedgersBalancesLT1000.AutoSize = True
        Me.Chk_CreditorsLedgersBalancesLT1000.Location = New System.Drawing.Point(7, 81)
        Me.Chk_CreditorsLedgersBalancesLT1000.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsLedgersBalancesLT1000.Name = "Chk_CreditorsLedgersBalancesLT1000"
        Me.Chk_CreditorsLedgersBalancesLT1000.Size = New System.Drawing.Size(277, 20)
        Me.Chk_CreditorsLedgersBalancesLT1000.TabIndex = 308
        Me.Chk_CreditorsLedgersBalancesLT1000.Text = "Creditors Ledgers having Balances <1000"
        Me.Chk_CreditorsLedgersBalancesLT1000.UseVisualStyleBackColor = True
        '
        'Chk_DebtorsLedgersBalancesLT1000
        '
        Me.Chk_DebtorsLedgersBalancesLT1000.AutoSize = True
        Me.Chk_DebtorsLedgersBalancesLT1000.Location = New System.Drawing.Point(7, 54)
        Me.Chk_DebtorsLedgersBalancesLT1000.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DebtorsLedgersBalancesLT1000.Name = "Chk_DebtorsLedgersBalancesLT1000"
        Me.Chk_DebtorsLedgersBalancesLT1000.Size = New System.Drawing.Size(271, 20)
        Me.Chk_DebtorsLedgersBalancesLT1000.TabIndex = 307
        Me.Chk_DebtorsLedgersBalancesLT1000.Text = "Debtors Ledgers having Balances <1000"
        Me.Chk_DebtorsLedgersBalancesLT1000.UseVisualStyleBackColor = True
        '
        'Chk_TransInCapitalWIP
        '
        Me.Chk_TransInCapitalWIP.AutoSize = True
        Me.Chk_TransInCapitalWIP.Location = New System.Drawing.Point(7, 27)
        Me.Chk_TransInCapitalWIP.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransInCapitalWIP.Name = "Chk_TransInCapitalWIP"
        Me.Chk_TransInCapitalWIP.Size = New System.Drawing.Size(231, 20)
        Me.Chk_TransInCapitalWIP.TabIndex = 306
        Me.Chk_TransInCapitalWIP.Text = "Trans. in Capital Work in Progress"
        Me.Chk_TransInCapitalWIP.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsBillWiseOSLT180Days
        '
        Me.Chk_CreditorsBillWiseOSLT180Days.AutoSize = True
        Me.Chk_CreditorsBillWiseOSLT180Days.Location = New System.Drawing.Point(11, 325)
        Me.Chk_CreditorsBillWiseOSLT180Days.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsBillWiseOSLT180Days.Name = "Chk_CreditorsBillWiseOSLT180Days"
        Me.Chk_CreditorsBillWiseOSLT180Days.Size = New System.Drawing.Size(236, 20)
        Me.Chk_CreditorsBillWiseOSLT180Days.TabIndex = 325
        Me.Chk_CreditorsBillWiseOSLT180Days.Text = "Creditors - Bill Wise OS > 180 Days"
        Me.Chk_CreditorsBillWiseOSLT180Days.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsBillWiseOSGr45Days
        '
        Me.Chk_CreditorsBillWiseOSGr45Days.AutoSize = True
        Me.Chk_CreditorsBillWiseOSGr45Days.Location = New System.Drawing.Point(11, 298)
        Me.Chk_CreditorsBillWiseOSGr45Days.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsBillWiseOSGr45Days.Name = "Chk_CreditorsBillWiseOSGr45Days"
        Me.Chk_CreditorsBillWiseOSGr45Days.Size = New System.Drawing.Size(229, 20)
        Me.Chk_CreditorsBillWiseOSGr45Days.TabIndex = 324
        Me.Chk_CreditorsBillWiseOSGr45Days.Text = "Creditors - Bill Wise OS > 45 Days"
        Me.Chk_CreditorsBillWiseOSGr45Days.UseVisualStyleBackColor = True
        '
        'Chk_DebtorsBillWiseOSLT180Days
        '
        Me.Chk_DebtorsBillWiseOSLT180Days.AutoSize = True
        Me.Chk_DebtorsBillWiseOSLT180Days.Location = New System.Drawing.Point(11, 271)
        Me.Chk_DebtorsBillWiseOSLT180Days.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DebtorsBillWiseOSLT180Days.Name = "Chk_DebtorsBillWiseOSLT180Days"
        Me.Chk_DebtorsBillWiseOSLT180Days.Size = New System.Drawing.Size(230, 20)
        Me.Chk_DebtorsBillWiseOSLT180Days.TabIndex = 323
        Me.Chk_DebtorsBillWiseOSLT180Days.Text = "Debtors - Bill Wise OS > 180 Days"
        Me.Chk_DebtorsBillWiseOSLT180Days.UseVisualStyleBackColor = True
        '
        'Chk_DebtorsBillWiseOSGr45Days
        '
        Me.Chk_DebtorsBillWiseOSGr45Days.AutoSize = True
        Me.Chk_DebtorsBillWiseOSGr45Days.Location = New System.Drawing.Point(11, 244)
        Me.Chk_DebtorsBillWiseOSGr45Days.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DebtorsBillWiseOSGr45Days.Name = "Chk_DebtorsBillWiseOSGr45Days"
        Me.Chk_DebtorsBillWiseOSGr45Days.Size = New System.Drawing.Size(223, 20)
        Me.Chk_DebtorsBillWiseOSGr45Days.TabIndex = 322
        Me.Chk_DebtorsBillWiseOSGr45Days.Text = "Debtors - Bill Wise OS > 45 Days"
        Me.Chk_DebtorsBillWiseOSGr45Days.UseVisualStyleBackColor = True
        '
        'Chk_HightestAndLowestValueTrans
        '
        Me.Chk_HightestAndLowestValueTrans.AutoSize = True
        Me.Chk_HightestAndLowestValueTrans.Location = New System.Drawing.Point(11, 217)
        Me.Chk_HightestAndLowestValueTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_HightestAndLowestValueTrans.Name = "Chk_HightestAndLowestValueTrans"
        Me.Chk_HightestAndLowestValueTrans.Size = New System.Drawing.Size(254, 20)
        Me.Chk_HightestAndLowestValueTrans.TabIndex = 320
        Me.Chk_HightestAndLowestValueTrans.Text = "Hightest && Lowest Value Transactions"
        Me.Chk_HightestAndLowestValueTrans.UseVisualStyleBackColor = True
        '
        'Chk_StockItemsNotUsedDuringYear
        '
        Me.Chk_StockItemsNotUsedDuringYear.AutoSize = True
        Me.Chk_StockItemsNotUsedDuringYear.Location = New System.Drawing.Point(11, 190)
        Me.Chk_StockItemsNotUsedDuringYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_StockItemsNotUsedDuringYear.Name = "Chk_StockItemsNotUsedDuringYear"
        Me.Chk_StockItemsNotUsedDuringYear.Size = New System.Drawing.Size(232, 20)
        Me.Chk_StockItemsNotUsedDuringYear.TabIndex = 318
        Me.Chk_StockItemsNotUsedDuringYear.Text = "Stock Items Not Used During Year"
        Me.Chk_StockItemsNotUsedDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_AcsWithNoTransactions
        '
        Me.Chk_AcsWithNoTransactions.AutoSize = True
        Me.Chk_AcsWithNoTransactions.Location = New System.Drawing.Point(11, 162)
        Me.Chk_AcsWithNoTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AcsWithNoTransactions.Name = "Chk_AcsWithNoTransactions"
        Me.Chk_AcsWithNoTransactions.Size = New System.Drawing.Size(183, 20)
        Me.Chk_AcsWithNoTransactions.TabIndex = 314
        Me.Chk_AcsWithNoTransactions.Text = "A/cs with No Transactions"
        Me.Chk_AcsWithNoTransactions.UseVisualStyleBackColor = True
        '
        'Chk_LedgerAcsNotUsed
        '
        Me.Chk_LedgerAcsNotUsed.AutoSize = True
        Me.Chk_LedgerAcsNotUsed.Location = New System.Drawing.Point(11, 135)
        Me.Chk_LedgerAcsNotUsed.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LedgerAcsNotUsed.Name = "Chk_LedgerAcsNotUsed"
        Me.Chk_LedgerAcsNotUsed.Size = New System.Drawing.Size(162, 20)
        Me.Chk_LedgerAcsNotUsed.TabIndex = 313
        Me.Chk_LedgerAcsNotUsed.Text = "Ledger A/cs Not Used"
        Me.Chk_LedgerAcsNotUsed.UseVisualStyleBackColor = True
        '
        'Chk_CreditorsOBCashlnOutFlowZero
        '
        Me.Chk_CreditorsOBCashlnOutFlowZero.AutoSize = True
        Me.Chk_CreditorsOBCashlnOutFlowZero.Location = New System.Drawing.Point(11, 108)
        Me.Chk_CreditorsOBCashlnOutFlowZero.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CreditorsOBCashlnOutFlowZero.Name = "Chk_CreditorsOBCashlnOutFlowZero"
        Me.Chk_CreditorsOBCashlnOutFlowZero.Size = New System.Drawing.Size(282, 20)
        Me.Chk_CreditorsOBCashlnOutFlowZero.TabIndex = 305
        Me.Chk_CreditorsOBCashlnOutFlowZero.Text = "Creditors - OB/Cash lnflow/Out Flow is Zero"
        Me.Chk_CreditorsOBCashlnOutFlowZero.UseVisualStyleBackColor = True
        '
        'Chk_DebtorsOBCashlnOutFlowZero
        '
        Me.Chk_DebtorsOBCashlnOutFlowZero.AutoSize = True
        Me.Chk_DebtorsOBCashlnOutFlowZero.Location = New System.Drawing.Point(11, 81)
        Me.Chk_DebtorsOBCashlnOutFlowZero.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DebtorsOBCashlnOutFlowZero.Name = "Chk_DebtorsOBCashlnOutFlowZero"
        Me.Chk_DebtorsOBCashlnOutFlowZero.Size = New System.Drawing.Size(276, 20)
        Me.Chk_DebtorsOBCashlnOutFlowZero.TabIndex = 304
        Me.Chk_DebtorsOBCashlnOutFlowZero.Text = "Debtors - OB/Cash lnflow/Out Flow is Zero"
        Me.Chk_DebtorsOBCashlnOutFlowZero.UseVisualStyleBackColor = True
        '
        'Chk_SuppliersBillWiseNo
        '
        Me.Chk_SuppliersBillWiseNo.AutoSize = True
        Me.Chk_SuppliersBillWiseNo.Location = New System.Drawing.Point(11, 54)
        Me.Chk_SuppliersBillWiseNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SuppliersBillWiseNo.Name = "Chk_SuppliersBillWiseNo"
        Me.Chk_SuppliersBillWiseNo.Size = New System.Drawing.Size(267, 20)
        Me.Chk_SuppliersBillWiseNo.TabIndex = 303
        Me.Chk_SuppliersBillWiseNo.Text = "Suppliers where Bill Wise is not enabled"
        Me.Chk_SuppliersBillWiseNo.UseVisualStyleBackColor = True
        '
        'Chk_CustomerBillWiseNo
        '
        Me.Chk_CustomerBillWiseNo.AutoSize = True
        Me.Chk_CustomerBillWiseNo.Location = New System.Drawing.Point(11, 27)
        Me.Chk_CustomerBillWiseNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CustomerBillWiseNo.Name = "Chk_CustomerBillWiseNo"
        Me.Chk_CustomerBillWiseNo.Size = New System.Drawing.Size(267, 20)
        Me.Chk_CustomerBillWiseNo.TabIndex = 302
        Me.Chk_CustomerBillWiseNo.Text = "Customer where Bill Wise is not enabled"
        Me.Chk_CustomerBillWiseNo.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DGV_NegativeLedgers
        '
        Me.DGV_NegativeLedgers.AllowUserToAddRows = False
        Me.DGV_NegativeLedgers.AllowUserToDeleteRows = False
        Me.DGV_NegativeLedgers.BackgroundColor = System.Drawing.Color.White
        Me.DGV_NegativeLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_NegativeLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.Quantity, Me.Rate, Me.Value})
        Me.DGV_NegativeLedgers.GridColor = System.Drawing.Color.Gray
        Me.DGV_NegativeLedgers.Location = New System.Drawing.Point(501, 537)
        Me.DGV_NegativeLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_NegativeLedgers.Name = "DGV_NegativeLedgers"
        Me.DGV_NegativeLedgers.ReadOnly = True
        Me.DGV_NegativeLedgers.RowHeadersWidth = 51
        Me.DGV_NegativeLedgers.Size = New System.Drawing.Size(67, 23)
        Me.DGV_NegativeLedgers.TabIndex = 307
        Me.DGV_NegativeLedgers.Visible = False
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Total Vouchers"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DGV_NegativeStock
        '
        Me.DGV_NegativeStock.AllowUserToAddRows = False
        Me.DGV_NegativeStock.AllowUserToDeleteRows = False
        Me.DGV_NegativeStock.BackgroundColor = System.Drawing.Color.White
        Me.DGV_NegativeStock.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_NegativeStock.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16})
        Me.DGV_NegativeStock.GridColor = System.Drawing.Color.Gray
        Me.DGV_NegativeStock.Location = New System.Drawing.Point(447, 537)
        Me.DGV_NegativeStock.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_NegativeStock.Name = "DGV_NegativeStock"
        Me.DGV_NegativeStock.ReadOnly = True
        Me.DGV_NegativeStock.RowHeadersWidth = 51
        Me.DGV_NegativeStock.Size = New System.Drawing.Size(67, 23)
        Me.DGV_NegativeStock.TabIndex = 308
        Me.DGV_NegativeStock.Visible = False
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Godown"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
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
        'DataGridViewTextBoxColumn98
        '
        Me.DataGridViewTextBoxColumn98.HeaderText = "Daily"
        Me.DataGridViewTextBoxColumn98.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98"
        Me.DataGridViewTextBoxColumn98.ReadOnly = True
        Me.DataGridViewTextBoxColumn98.Width = 125
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(312, 508)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(57, 23)
        Me.DGV_ExtractMonthly.TabIndex = 306
        Me.DGV_ExtractMonthly.Visible = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.Parent, Me.PrimaryGroup})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(284, 508)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(57, 23)
        Me.DGV_DisplayExt.TabIndex = 301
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
        Me.RTxt_XML.Location = New System.Drawing.Point(243, 508)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 24)
        Me.RTxt_XML.TabIndex = 305
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(245, 537)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod1.TabIndex = 303
        Me.Txt_StartingPeriod1.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RTxt_XML1)
        Me.GroupBox3.Controls.Add(Me.Chk_SelectLedger1)
        Me.GroupBox3.Controls.Add(Me.Chk_CreditorsBillWiseOSLT180Days)
        Me.GroupBox3.Controls.Add(Me.Chk_CustomerBillWiseNo)
        Me.GroupBox3.Controls.Add(Me.Chk_CreditorsBillWiseOSGr45Days)
        Me.GroupBox3.Controls.Add(Me.Chk_SuppliersBillWiseNo)
        Me.GroupBox3.Controls.Add(Me.Chk_CreditorsOBCashlnOutFlowZero)
        Me.GroupBox3.Controls.Add(Me.Chk_DebtorsBillWiseOSLT180Days)
        Me.GroupBox3.Controls.Add(Me.Chk_DebtorsOBCashlnOutFlowZero)
        Me.GroupBox3.Controls.Add(Me.Chk_DebtorsBillWiseOSGr45Days)
        Me.GroupBox3.Controls.Add(Me.Chk_LedgerAcsNotUsed)
        Me.GroupBox3.Controls.Add(Me.Chk_AcsWithNoTransactions)
        Me.GroupBox3.Controls.Add(Me.Chk_HightestAndLowestValueTrans)
        Me.GroupBox3.Controls.Add(Me.Chk_StockItemsNotUsedDuringYear)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 146)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(333, 357)
        Me.GroupBox3.TabIndex = 309
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Summary :"
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(232, 160)
        Me.RTxt_XML1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(87, 22)
        Me.RTxt_XML1.TabIndex = 327
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(232, 139)
        Me.Chk_SelectLedger1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(87, 21)
        Me.Chk_SelectLedger1.TabIndex = 326
        Me.Chk_SelectLedger1.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Rb_DailyBreakup)
        Me.GroupBox4.Controls.Add(Me.Rb_Ledgers)
        Me.GroupBox4.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox4.Location = New System.Drawing.Point(347, 84)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(448, 54)
        Me.GroupBox4.TabIndex = 342
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Vouchers / Balances :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(243, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 16)
        Me.Label2.TabIndex = 237
        Me.Label2.Text = "(Optional)"
        '
        'Rb_DailyBreakup
        '
        Me.Rb_DailyBreakup.AutoSize = True
        Me.Rb_DailyBreakup.Location = New System.Drawing.Point(281, 22)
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
        Me.Rb_Ledgers.Location = New System.Drawing.Point(147, 22)
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledgers.Name = "Rb_Ledgers"
        Me.Rb_Ledgers.Size = New System.Drawing.Size(108, 20)
        Me.Rb_Ledgers.TabIndex = 1
        Me.Rb_Ledgers.Text = "Ledger Vchrs"
        Me.Rb_Ledgers.UseVisualStyleBackColor = True
        '
        'Rb_Vouchers
        '
        Me.Rb_Vouchers.AutoSize = True
        Me.Rb_Vouchers.Location = New System.Drawing.Point(20, 22)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.Text = "Trans Vchrs"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll4Vchrs
        '
        Me.Chk_SelectAll4Vchrs.AutoSize = True
        Me.Chk_SelectAll4Vchrs.Enabled = False
        Me.Chk_SelectAll4Vchrs.Location = New System.Drawing.Point(381, 507)
        Me.Chk_SelectAll4Vchrs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll4Vchrs.Name = "Chk_SelectAll4Vchrs"
        Me.Chk_SelectAll4Vchrs.Size = New System.Drawing.Size(163, 20)
        Me.Chk_SelectAll4Vchrs.TabIndex = 344
        Me.Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        Me.Chk_SelectAll4Vchrs.UseVisualStyleBackColor = True
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.CorrLedgerName, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(284, 118)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(53, 21)
        Me.DGV_LedVch_Summary.TabIndex = 345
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
        'Frm_Audit_Exceptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(800, 568)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.Chk_SelectAll4Vchrs)
        Me.Controls.Add(Me.DGV_PrepaidExpBillWise)
        Me.Controls.Add(Me.DGV_UsedCurrentYear)
        Me.Controls.Add(Me.DGV_HighLowTranscations)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.DGV_NotUsed)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.DGV_TransactionsOnHoliday)
        Me.Controls.Add(Me.Chk_SelectLedger)
        Me.Controls.Add(Me.DGV_AccountSquard)
        Me.Controls.Add(Me.Chk_ListOfLedgers)
        Me.Controls.Add(Me.DGV_NoTrans)
        Me.Controls.Add(Me.Txt_EndingPeriod1)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.DGV_OverDue)
        Me.Controls.Add(Me.lb_ArrangeSheets)
        Me.Controls.Add(Me.DGV_Voucher)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.DGV_CashDetails)
        Me.Controls.Add(Me.VoucherlistingDatagrid)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.DGV_Greater)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.Controls.Add(Me.DGV_NegativeLedgers)
        Me.Controls.Add(Me.DGV_Display)
        Me.Controls.Add(Me.DGV_ListOfLedgers)
        Me.Controls.Add(Me.DGV_NegativeStock)
        Me.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Txt_StartingPeriod1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Audit_Exceptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exceptions"
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DGV_HighLowTranscations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_UsedCurrentYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_TransactionsOnHoliday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_AccountSquard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_NoTrans, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_NotUsed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_OverDue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Voucher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_CashDetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Greater, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_PrepaidExpBillWise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_NegativeLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_NegativeStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewTextBoxColumn152 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn154 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn155 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn153 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Column85 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column86 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column87 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents lb_ArrangeSheets As System.Windows.Forms.ListBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Column88 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Narration As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn82 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn83 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn84 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn85 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn86 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn87 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn88 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn67 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn68 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn69 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn71 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn72 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn73 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn74 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn75 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn76 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn77 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn78 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn79 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn80 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn81 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Greater As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn150 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn151 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_PrepaidExpBillWise As System.Windows.Forms.DataGridView
    Friend WithEvents Col_Date As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_VchType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Deletion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClBal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dgv_NoRecordLedger As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_ListOfLedgers As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column44 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_DisplayInvTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn107 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn108 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn109 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn110 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn111 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_LedVch_Summary1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RTxt_XML1 As System.Windows.Forms.RichTextBox
    Friend WithEvents DGV_LedVch_Summary As System.Windows.Forms.DataGridView
End Class
