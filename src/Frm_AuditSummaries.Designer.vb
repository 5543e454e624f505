Partial Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_AuditSummaries))
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.LedgerSummaries = New System.Windows.Forms.TabPage()
        Me.DGV_JournalColumnar = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn108 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn109 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn110 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn111 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn112 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn113 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn114 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn115 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn116 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn117 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chlb_SelectedLedgers_Purchase = New System.Windows.Forms.CheckedListBox()
        Me.Chlb_SelectedLedgers_Sales = New System.Windows.Forms.CheckedListBox()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Dgv_ResultsWithLedgers = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn96 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn97 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn104 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn105 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn106 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn107 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Chk_OBCB = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Dgv_CashTransactions = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn55 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn56 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn57 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DGV_LedVch_RevColumnar = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn89 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn90 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn91 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn92 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn93 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn94 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn95 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_CustomPeriod = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Dgv_JournalVoucher = New System.Windows.Forms.DataGridView()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.DGV_BankTransactions = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chlb_ColumnarRev = New System.Windows.Forms.CheckedListBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DGV_LedVch_Revenue = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn80 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn81 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.DGV_PurchaseExtract = New System.Windows.Forms.DataGridView()
        Me.Chk_RevSelectLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Chlb_EM_StockItem = New System.Windows.Forms.CheckedListBox()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.DGV_CashBankTransactions = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn79 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.DGV_SalesExtract = New System.Windows.Forms.DataGridView()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_TBLedgersWithGroups = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Chlb_EM_Ledgers = New System.Windows.Forms.CheckedListBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.DGV_ExtractMonthly_Inv = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Chk_JournalRegisterColumnar = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_PurchaseRegistersLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_SalesRegistersLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_CashBankTrans_Ledgers = New System.Windows.Forms.CheckBox()
        Me.Chk_LedgerVch_RevenueColumnar = New System.Windows.Forms.CheckBox()
        Me.Chk_LedgerVch_Revenue = New System.Windows.Forms.CheckBox()
        Me.Chk_BankTrans_Ledgers = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_JournalRegisters = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_PurchaseRegisters = New System.Windows.Forms.CheckBox()
        Me.Chk_CashTrans_Ledgers = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_SalesRegisters = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_CashBankTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpLedgerVoucherColumnar = New System.Windows.Forms.CheckBox()
        Me.Chk_ExpenseLedgerVoucherSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_BankTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_LedgerVoucherSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_TS_MVF = New System.Windows.Forms.CheckBox()
        Me.Chk_LS_CashTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_TransactionSummary = New System.Windows.Forms.CheckBox()
        Me.Chlb_Columnar = New System.Windows.Forms.CheckedListBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_LedVch_Summary_2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MonthlySummaries = New System.Windows.Forms.TabPage()
        Me.Chk_ChartSelectAll = New System.Windows.Forms.CheckBox()
        Me.Grp_Charts = New System.Windows.Forms.GroupBox()
        Me.Chk_Monthly_Radar = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Bar = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Statistics = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Line = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Pie = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_ColumnCluster = New System.Windows.Forms.CheckBox()
        Me.Grp_MonthlySummariesColumnar = New System.Windows.Forms.GroupBox()
        Me.Chk_PercRev_Charts = New System.Windows.Forms.CheckBox()
        Me.Chk_PercRevSparkline = New System.Windows.Forms.CheckBox()
        Me.Chk_NettTransRevCharts = New System.Windows.Forms.CheckBox()
        Me.Chk_NettRevSparkline = New System.Windows.Forms.CheckBox()
        Me.Rb_MonthlyColRevLedgers = New System.Windows.Forms.RadioButton()
        Me.Rb_MonthlyNettTransRevenue = New System.Windows.Forms.RadioButton()
        Me.Chk_InvTransCBValueCharts = New System.Windows.Forms.CheckBox()
        Me.Chk_PercExp_Charts = New System.Windows.Forms.CheckBox()
        Me.Chk_PercAllCharts = New System.Windows.Forms.CheckBox()
        Me.Chk_PercAllSparkline = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_CBValue = New System.Windows.Forms.CheckBox()
        Me.Chk_PercExpSparkline = New System.Windows.Forms.CheckBox()
        Me.Rb_MonthlyColExpLedgers = New System.Windows.Forms.RadioButton()
        Me.Rb_InvTranCol_CBValue = New System.Windows.Forms.RadioButton()
        Me.Rb_MonthlyColPercAllLedgers = New System.Windows.Forms.RadioButton()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Chk_NettTransAllCharts = New System.Windows.Forms.CheckBox()
        Me.Chk_InvTransCBQtyCharts = New System.Windows.Forms.CheckBox()
        Me.Chk_NettTransExpCharts = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Chk_NettAllSparkline = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_CBQty = New System.Windows.Forms.CheckBox()
        Me.Chk_NettExpSparkline = New System.Windows.Forms.CheckBox()
        Me.Rb_MonthlyColNettTrans = New System.Windows.Forms.RadioButton()
        Me.Rb_MonthlyNettTransExpenses = New System.Windows.Forms.RadioButton()
        Me.Rb_InvTranCol_CBQty = New System.Windows.Forms.RadioButton()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Chk_PrimaryGroup1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent1 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Chk_IndexSheet1 = New System.Windows.Forms.CheckBox()
        Me.Grp_Sparkline = New System.Windows.Forms.GroupBox()
        Me.Chlb_EM_RevLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Chk_SL_WinLoss = New System.Windows.Forms.CheckBox()
        Me.Chk_SL_Column = New System.Windows.Forms.CheckBox()
        Me.Chk_SL_Line = New System.Windows.Forms.CheckBox()
        Me.Grp_MonthlySummary = New System.Windows.Forms.GroupBox()
        Me.Grp_ForRevenueLedgers = New System.Windows.Forms.GroupBox()
        Me.Rb_NegativeBalances4Revenue = New System.Windows.Forms.RadioButton()
        Me.Rb_RevenueLedger_Monthly = New System.Windows.Forms.RadioButton()
        Me.Rb_InventoryTransactions = New System.Windows.Forms.RadioButton()
        Me.Rb_MonthlySummaryExpLedgers = New System.Windows.Forms.RadioButton()
        Me.Rb_MonthlySummaryAllLedgers = New System.Windows.Forms.RadioButton()
        Me.Grp_ForExpLedgers = New System.Windows.Forms.GroupBox()
        Me.Rb_NegativeBalances4Expenses = New System.Windows.Forms.RadioButton()
        Me.Grp_ForAllLedgers = New System.Windows.Forms.GroupBox()
        Me.Rb_NegativeBalances4All = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Grp_CustomPeriod1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate1 = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate1 = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom1 = New System.Windows.Forms.RadioButton()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.LedgerSummaries.SuspendLayout()
        CType(Me.DGV_JournalColumnar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_ResultsWithLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_CashTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_LedVch_RevColumnar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_CustomPeriod.SuspendLayout()
        CType(Me.Dgv_JournalVoucher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_BankTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Revenue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_PurchaseExtract, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_CashBankTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_SalesExtract, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_TBLedgersWithGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly_Inv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MonthlySummaries.SuspendLayout()
        Me.Grp_Charts.SuspendLayout()
        Me.Grp_MonthlySummariesColumnar.SuspendLayout()
        Me.Grp_Sparkline.SuspendLayout()
        Me.Grp_MonthlySummary.SuspendLayout()
        Me.Grp_ForRevenueLedgers.SuspendLayout()
        Me.Grp_ForExpLedgers.SuspendLayout()
        Me.Grp_ForAllLedgers.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_CustomPeriod1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 125
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Cancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_Cancel.Location = New System.Drawing.Point(741, 4)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(99, 43)
        Me.Btn_Cancel.TabIndex = 7
        Me.Btn_Cancel.Text = "&Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Help.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_Help.Location = New System.Drawing.Point(4, 4)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(99, 43)
        Me.Btn_Help.TabIndex = 5
        Me.Btn_Help.Text = "&Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_OK.Location = New System.Drawing.Point(634, 4)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(99, 43)
        Me.Btn_OK.TabIndex = 6
        Me.Btn_OK.Text = "O&K"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Cancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Help, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_OK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 555)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(844, 51)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(111, 4)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 43)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(852, 610)
        Me.TableLayoutPanel1.TabIndex = 19
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.LedgerSummaries)
        Me.TabControl1.Controls.Add(Me.MonthlySummaries)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1.0!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(844, 543)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 4
        '
        'LedgerSummaries
        '
        Me.LedgerSummaries.AccessibleName = ""
        Me.LedgerSummaries.BackColor = System.Drawing.SystemColors.Control
        Me.LedgerSummaries.Controls.Add(Me.DGV_JournalColumnar)
        Me.LedgerSummaries.Controls.Add(Me.Chlb_SelectedLedgers_Purchase)
        Me.LedgerSummaries.Controls.Add(Me.Chlb_SelectedLedgers_Sales)
        Me.LedgerSummaries.Controls.Add(Me.RTxt_XML)
        Me.LedgerSummaries.Controls.Add(Me.Dgv_ResultsWithLedgers)
        Me.LedgerSummaries.Controls.Add(Me.Chk_ListOfLedgers)
        Me.LedgerSummaries.Controls.Add(Me.Chk_OBCB)
        Me.LedgerSummaries.Controls.Add(Me.Label11)
        Me.LedgerSummaries.Controls.Add(Me.Chk_PrimaryGroup)
        Me.LedgerSummaries.Controls.Add(Me.Chk_Parent)
        Me.LedgerSummaries.Controls.Add(Me.Dgv_CashTransactions)
        Me.LedgerSummaries.Controls.Add(Me.DGV_Display)
        Me.LedgerSummaries.Controls.Add(Me.GroupBox1)
        Me.LedgerSummaries.Controls.Add(Me.Chk_SelectAll)
        Me.LedgerSummaries.Controls.Add(Me.DGV_ExtractMonthly_Inv)
        Me.LedgerSummaries.Controls.Add(Me.Label3)
        Me.LedgerSummaries.Controls.Add(Me.Chk_IndexSheet)
        Me.LedgerSummaries.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.LedgerSummaries.Controls.Add(Me.Chlb_Columnar)
        Me.LedgerSummaries.Controls.Add(Me.DataGridView1)
        Me.LedgerSummaries.Controls.Add(Me.DGV_LedVch_Summary)
        Me.LedgerSummaries.Controls.Add(Me.DGV_LedVch_Summary_2)
        Me.LedgerSummaries.Location = New System.Drawing.Point(4, 30)
        Me.LedgerSummaries.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LedgerSummaries.Name = "LedgerSummaries"
        Me.LedgerSummaries.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LedgerSummaries.Size = New System.Drawing.Size(836, 509)
        Me.LedgerSummaries.TabIndex = 0
        Me.LedgerSummaries.Text = "Ledger"
        '
        'DGV_JournalColumnar
        '
        Me.DGV_JournalColumnar.AllowUserToAddRows = False
        Me.DGV_JournalColumnar.AllowUserToDeleteRows = False
        Me.DGV_JournalColumnar.BackgroundColor = System.Drawing.Color.White
        Me.DGV_JournalColumnar.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_JournalColumnar.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn108, Me.DataGridViewTextBoxColumn109, Me.DataGridViewTextBoxColumn110, Me.DataGridViewTextBoxColumn111, Me.DataGridViewTextBoxColumn112, Me.DataGridViewTextBoxColumn113, Me.DataGridViewTextBoxColumn114, Me.DataGridViewTextBoxColumn115, Me.DataGridViewTextBoxColumn116, Me.DataGridViewTextBoxColumn117})
        Me.DGV_JournalColumnar.Location = New System.Drawing.Point(648, 465)
        Me.DGV_JournalColumnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_JournalColumnar.Name = "DGV_JournalColumnar"
        Me.DGV_JournalColumnar.ReadOnly = True
        Me.DGV_JournalColumnar.RowHeadersWidth = 51
        Me.DGV_JournalColumnar.Size = New System.Drawing.Size(40, 28)
        Me.DGV_JournalColumnar.TabIndex = 241
        Me.DGV_JournalColumnar.Visible = False
        '
        'DataGridViewTextBoxColumn108
        '
        Me.DataGridViewTextBoxColumn108.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn108.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn108.Name = "DataGridViewTextBoxColumn108"
        Me.DataGridViewTextBoxColumn108.ReadOnly = True
        Me.DataGridViewTextBoxColumn108.Width = 125
        '
        'DataGridViewTextBoxColumn109
        '
        Me.DataGridViewTextBoxColumn109.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn109.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn109.Name = "DataGridViewTextBoxColumn109"
        Me.DataGridViewTextBoxColumn109.ReadOnly = True
        Me.DataGridViewTextBoxColumn109.Width = 350
        '
        'DataGridViewTextBoxColumn110
        '
        Me.DataGridViewTextBoxColumn110.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn110.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn110.Name = "DataGridViewTextBoxColumn110"
        Me.DataGridViewTextBoxColumn110.ReadOnly = True
        Me.DataGridViewTextBoxColumn110.Width = 150
        '
        'DataGridViewTextBoxColumn111
        '
        Me.DataGridViewTextBoxColumn111.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn111.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn111.Name = "DataGridViewTextBoxColumn111"
        Me.DataGridViewTextBoxColumn111.ReadOnly = True
        Me.DataGridViewTextBoxColumn111.Width = 125
        '
        'DataGridViewTextBoxColumn112
        '
        Me.DataGridViewTextBoxColumn112.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn112.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn112.Name = "DataGridViewTextBoxColumn112"
        Me.DataGridViewTextBoxColumn112.ReadOnly = True
        Me.DataGridViewTextBoxColumn112.Width = 125
        '
        'DataGridViewTextBoxColumn113
        '
        Me.DataGridViewTextBoxColumn113.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn113.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn113.Name = "DataGridViewTextBoxColumn113"
        Me.DataGridViewTextBoxColumn113.ReadOnly = True
        Me.DataGridViewTextBoxColumn113.Width = 125
        '
        'DataGridViewTextBoxColumn114
        '
        Me.DataGridViewTextBoxColumn114.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn114.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn114.Name = "DataGridViewTextBoxColumn114"
        Me.DataGridViewTextBoxColumn114.ReadOnly = True
        Me.DataGridViewTextBoxColumn114.Width = 125
        '
        'DataGridViewTextBoxColumn115
        '
        Me.DataGridViewTextBoxColumn115.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn115.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn115.Name = "DataGridViewTextBoxColumn115"
        Me.DataGridViewTextBoxColumn115.ReadOnly = True
        Me.DataGridViewTextBoxColumn115.Width = 125
        '
        'DataGridViewTextBoxColumn116
        '
        Me.DataGridViewTextBoxColumn116.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn116.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn116.Name = "DataGridViewTextBoxColumn116"
        Me.DataGridViewTextBoxColumn116.ReadOnly = True
        Me.DataGridViewTextBoxColumn116.Width = 125
        '
        'DataGridViewTextBoxColumn117
        '
        Me.DataGridViewTextBoxColumn117.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn117.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn117.Name = "DataGridViewTextBoxColumn117"
        Me.DataGridViewTextBoxColumn117.ReadOnly = True
        Me.DataGridViewTextBoxColumn117.Width = 125
        '
        'Chlb_SelectedLedgers_Purchase
        '
        Me.Chlb_SelectedLedgers_Purchase.CheckOnClick = True
        Me.Chlb_SelectedLedgers_Purchase.FormattingEnabled = True
        Me.Chlb_SelectedLedgers_Purchase.HorizontalScrollbar = True
        Me.Chlb_SelectedLedgers_Purchase.Location = New System.Drawing.Point(145, 151)
        Me.Chlb_SelectedLedgers_Purchase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_SelectedLedgers_Purchase.Name = "Chlb_SelectedLedgers_Purchase"
        Me.Chlb_SelectedLedgers_Purchase.Size = New System.Drawing.Size(48, 21)
        Me.Chlb_SelectedLedgers_Purchase.TabIndex = 240
        Me.Chlb_SelectedLedgers_Purchase.Visible = False
        '
        'Chlb_SelectedLedgers_Sales
        '
        Me.Chlb_SelectedLedgers_Sales.CheckOnClick = True
        Me.Chlb_SelectedLedgers_Sales.FormattingEnabled = True
        Me.Chlb_SelectedLedgers_Sales.HorizontalScrollbar = True
        Me.Chlb_SelectedLedgers_Sales.Location = New System.Drawing.Point(88, 151)
        Me.Chlb_SelectedLedgers_Sales.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_SelectedLedgers_Sales.Name = "Chlb_SelectedLedgers_Sales"
        Me.Chlb_SelectedLedgers_Sales.Size = New System.Drawing.Size(48, 21)
        Me.Chlb_SelectedLedgers_Sales.TabIndex = 239
        Me.Chlb_SelectedLedgers_Sales.Visible = False
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(599, 465)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(41, 27)
        Me.RTxt_XML.TabIndex = 235
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Dgv_ResultsWithLedgers
        '
        Me.Dgv_ResultsWithLedgers.AllowUserToAddRows = False
        Me.Dgv_ResultsWithLedgers.AllowUserToDeleteRows = False
        Me.Dgv_ResultsWithLedgers.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_ResultsWithLedgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_ResultsWithLedgers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn96, Me.DataGridViewTextBoxColumn97, Me.DataGridViewTextBoxColumn104, Me.DataGridViewTextBoxColumn105, Me.DataGridViewTextBoxColumn106, Me.DataGridViewTextBoxColumn107})
        Me.Dgv_ResultsWithLedgers.Location = New System.Drawing.Point(747, 153)
        Me.Dgv_ResultsWithLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_ResultsWithLedgers.Name = "Dgv_ResultsWithLedgers"
        Me.Dgv_ResultsWithLedgers.ReadOnly = True
        Me.Dgv_ResultsWithLedgers.RowHeadersWidth = 51
        Me.Dgv_ResultsWithLedgers.Size = New System.Drawing.Size(45, 26)
        Me.Dgv_ResultsWithLedgers.TabIndex = 236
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
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(203, 151)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(60, 21)
        Me.Chk_ListOfLedgers.TabIndex = 234
        Me.Chk_ListOfLedgers.Visible = False
        '
        'Chk_OBCB
        '
        Me.Chk_OBCB.AutoSize = True
        Me.Chk_OBCB.Enabled = False
        Me.Chk_OBCB.Location = New System.Drawing.Point(8, 464)
        Me.Chk_OBCB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OBCB.Name = "Chk_OBCB"
        Me.Chk_OBCB.Size = New System.Drawing.Size(189, 20)
        Me.Chk_OBCB.TabIndex = 211
        Me.Chk_OBCB.Text = "Opening/Closing Balances"
        Me.Chk_OBCB.UseVisualStyleBackColor = True
        Me.Chk_OBCB.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(248, 437)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(331, 51)
        Me.Label11.TabIndex = 210
        Me.Label11.Text = "**All the ( - Ledgers) related options results " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "will be displays in separate worksheets " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for each ledg" &
    "ers"
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Checked = True
        Me.Chk_PrimaryGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(699, 436)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 202
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Checked = True
        Me.Chk_Parent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent.Location = New System.Drawing.Point(599, 436)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 201
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Dgv_CashTransactions
        '
        Me.Dgv_CashTransactions.AllowUserToAddRows = False
        Me.Dgv_CashTransactions.AllowUserToDeleteRows = False
        Me.Dgv_CashTransactions.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_CashTransactions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_CashTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn50, Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.Column12})
        Me.Dgv_CashTransactions.Location = New System.Drawing.Point(607, 153)
        Me.Dgv_CashTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_CashTransactions.Name = "Dgv_CashTransactions"
        Me.Dgv_CashTransactions.ReadOnly = True
        Me.Dgv_CashTransactions.RowHeadersWidth = 51
        Me.Dgv_CashTransactions.Size = New System.Drawing.Size(43, 26)
        Me.Dgv_CashTransactions.TabIndex = 209
        Me.Dgv_CashTransactions.Visible = False
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 125
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn43.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.Width = 350
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 125
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn54.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.Width = 125
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 125
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 125
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'Column12
        '
        Me.Column12.HeaderText = "Trans_Type"
        Me.Column12.MinimumWidth = 6
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.Width = 125
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Column2, Me.VchType, Me.VchNo, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(696, 153)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(43, 26)
        Me.DGV_Display.TabIndex = 204
        Me.DGV_Display.Visible = False
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Date"
        Me.Col_Date.MinimumWidth = 6
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        Me.Col_Date.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'VchType
        '
        Me.VchType.HeaderText = "VchType"
        Me.VchType.MinimumWidth = 6
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        Me.VchType.Width = 125
        '
        'VchNo
        '
        Me.VchNo.HeaderText = "VchNo"
        Me.VchNo.MinimumWidth = 6
        Me.VchNo.Name = "VchNo"
        Me.VchNo.ReadOnly = True
        Me.VchNo.Width = 125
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DGV_LedVch_RevColumnar)
        Me.GroupBox1.Controls.Add(Me.Grp_CustomPeriod)
        Me.GroupBox1.Controls.Add(Me.Dgv_JournalVoucher)
        Me.GroupBox1.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox1.Controls.Add(Me.DGV_BankTransactions)
        Me.GroupBox1.Controls.Add(Me.Chlb_ColumnarRev)
        Me.GroupBox1.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.DGV_LedVch_Revenue)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.DGV_PurchaseExtract)
        Me.GroupBox1.Controls.Add(Me.Chk_RevSelectLedgers)
        Me.GroupBox1.Controls.Add(Me.Chlb_EM_StockItem)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Controls.Add(Me.Chk_Grpledger)
        Me.GroupBox1.Controls.Add(Me.DGV_CashBankTransactions)
        Me.GroupBox1.Controls.Add(Me.lb_ArrangeSheets)
        Me.GroupBox1.Controls.Add(Me.Chk_SelectLedger1)
        Me.GroupBox1.Controls.Add(Me.DGV_SalesExtract)
        Me.GroupBox1.Controls.Add(Me.RTxt_XML1)
        Me.GroupBox1.Controls.Add(Me.DGV_ExtractMonthly)
        Me.GroupBox1.Controls.Add(Me.DGV_LedVch_Summary1)
        Me.GroupBox1.Controls.Add(Me.Dgv_TBLedgersWithGroups)
        Me.GroupBox1.Controls.Add(Me.Chk_SelectLedger)
        Me.GroupBox1.Controls.Add(Me.Chlb_EM_Ledgers)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(813, 135)
        Me.GroupBox1.TabIndex = 198
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'DGV_LedVch_RevColumnar
        '
        Me.DGV_LedVch_RevColumnar.AllowUserToAddRows = False
        Me.DGV_LedVch_RevColumnar.AllowUserToDeleteRows = False
        Me.DGV_LedVch_RevColumnar.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_RevColumnar.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_RevColumnar.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn88, Me.DataGridViewTextBoxColumn89, Me.DataGridViewTextBoxColumn90, Me.DataGridViewTextBoxColumn91, Me.DataGridViewTextBoxColumn92, Me.DataGridViewTextBoxColumn93, Me.DataGridViewTextBoxColumn94, Me.DataGridViewTextBoxColumn95})
        Me.DGV_LedVch_RevColumnar.Location = New System.Drawing.Point(4, 89)
        Me.DGV_LedVch_RevColumnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_RevColumnar.Name = "DGV_LedVch_RevColumnar"
        Me.DGV_LedVch_RevColumnar.ReadOnly = True
        Me.DGV_LedVch_RevColumnar.RowHeadersWidth = 51
        Me.DGV_LedVch_RevColumnar.Size = New System.Drawing.Size(43, 23)
        Me.DGV_LedVch_RevColumnar.TabIndex = 218
        Me.DGV_LedVch_RevColumnar.Visible = False
        '
        'DataGridViewTextBoxColumn88
        '
        Me.DataGridViewTextBoxColumn88.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn88.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn88.Name = "DataGridViewTextBoxColumn88"
        Me.DataGridViewTextBoxColumn88.ReadOnly = True
        Me.DataGridViewTextBoxColumn88.Width = 350
        '
        'DataGridViewTextBoxColumn89
        '
        Me.DataGridViewTextBoxColumn89.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn89.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn89.Name = "DataGridViewTextBoxColumn89"
        Me.DataGridViewTextBoxColumn89.ReadOnly = True
        Me.DataGridViewTextBoxColumn89.Width = 350
        '
        'DataGridViewTextBoxColumn90
        '
        Me.DataGridViewTextBoxColumn90.HeaderText = "CorrLedgerName"
        Me.DataGridViewTextBoxColumn90.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn90.Name = "DataGridViewTextBoxColumn90"
        Me.DataGridViewTextBoxColumn90.ReadOnly = True
        Me.DataGridViewTextBoxColumn90.Width = 125
        '
        'DataGridViewTextBoxColumn91
        '
        Me.DataGridViewTextBoxColumn91.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn91.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn91.Name = "DataGridViewTextBoxColumn91"
        Me.DataGridViewTextBoxColumn91.ReadOnly = True
        Me.DataGridViewTextBoxColumn91.Width = 125
        '
        'DataGridViewTextBoxColumn92
        '
        Me.DataGridViewTextBoxColumn92.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn92.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn92.Name = "DataGridViewTextBoxColumn92"
        Me.DataGridViewTextBoxColumn92.ReadOnly = True
        Me.DataGridViewTextBoxColumn92.Width = 125
        '
        'DataGridViewTextBoxColumn93
        '
        Me.DataGridViewTextBoxColumn93.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn93.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn93.Name = "DataGridViewTextBoxColumn93"
        Me.DataGridViewTextBoxColumn93.ReadOnly = True
        Me.DataGridViewTextBoxColumn93.Width = 125
        '
        'DataGridViewTextBoxColumn94
        '
        Me.DataGridViewTextBoxColumn94.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn94.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn94.Name = "DataGridViewTextBoxColumn94"
        Me.DataGridViewTextBoxColumn94.ReadOnly = True
        Me.DataGridViewTextBoxColumn94.Width = 125
        '
        'DataGridViewTextBoxColumn95
        '
        Me.DataGridViewTextBoxColumn95.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn95.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn95.Name = "DataGridViewTextBoxColumn95"
        Me.DataGridViewTextBoxColumn95.ReadOnly = True
        Me.DataGridViewTextBoxColumn95.Width = 125
        '
        'Grp_CustomPeriod
        '
        Me.Grp_CustomPeriod.Controls.Add(Me.Label1)
        Me.Grp_CustomPeriod.Controls.Add(Me.Dtp_EndDate)
        Me.Grp_CustomPeriod.Controls.Add(Me.Dtp_StartDate)
        Me.Grp_CustomPeriod.Controls.Add(Me.Label6)
        Me.Grp_CustomPeriod.Location = New System.Drawing.Point(313, 49)
        Me.Grp_CustomPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomPeriod.Name = "Grp_CustomPeriod"
        Me.Grp_CustomPeriod.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomPeriod.Size = New System.Drawing.Size(423, 81)
        Me.Grp_CustomPeriod.TabIndex = 64
        Me.Grp_CustomPeriod.TabStop = False
        Me.Grp_CustomPeriod.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 47)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(164, 47)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(217, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(164, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(217, 22)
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
        'Dgv_JournalVoucher
        '
        Me.Dgv_JournalVoucher.AllowUserToAddRows = False
        Me.Dgv_JournalVoucher.AllowUserToDeleteRows = False
        Me.Dgv_JournalVoucher.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_JournalVoucher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_JournalVoucher.Location = New System.Drawing.Point(153, 89)
        Me.Dgv_JournalVoucher.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_JournalVoucher.Name = "Dgv_JournalVoucher"
        Me.Dgv_JournalVoucher.ReadOnly = True
        Me.Dgv_JournalVoucher.RowHeadersWidth = 51
        Me.Dgv_JournalVoucher.Size = New System.Drawing.Size(43, 21)
        Me.Dgv_JournalVoucher.TabIndex = 163
        Me.Dgv_JournalVoucher.Visible = False
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(535, 22)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(49, 22)
        Me.Txt_EndingPeriod.TabIndex = 134
        Me.Txt_EndingPeriod.Visible = False
        '
        'DGV_BankTransactions
        '
        Me.DGV_BankTransactions.AllowUserToAddRows = False
        Me.DGV_BankTransactions.AllowUserToDeleteRows = False
        Me.DGV_BankTransactions.BackgroundColor = System.Drawing.Color.White
        Me.DGV_BankTransactions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_BankTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn65, Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.DataGridViewTextBoxColumn68})
        Me.DGV_BankTransactions.Location = New System.Drawing.Point(753, 78)
        Me.DGV_BankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_BankTransactions.Name = "DGV_BankTransactions"
        Me.DGV_BankTransactions.ReadOnly = True
        Me.DGV_BankTransactions.RowHeadersWidth = 51
        Me.DGV_BankTransactions.Size = New System.Drawing.Size(43, 23)
        Me.DGV_BankTransactions.TabIndex = 211
        Me.DGV_BankTransactions.Visible = False
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 350
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 125
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 125
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'DataGridViewTextBoxColumn65
        '
        Me.DataGridViewTextBoxColumn65.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn65.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn65.ReadOnly = True
        Me.DataGridViewTextBoxColumn65.Width = 125
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.ReadOnly = True
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'DataGridViewTextBoxColumn68
        '
        Me.DataGridViewTextBoxColumn68.HeaderText = "Trans_Type"
        Me.DataGridViewTextBoxColumn68.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn68.ReadOnly = True
        Me.DataGridViewTextBoxColumn68.Width = 125
        '
        'Chlb_ColumnarRev
        '
        Me.Chlb_ColumnarRev.CheckOnClick = True
        Me.Chlb_ColumnarRev.FormattingEnabled = True
        Me.Chlb_ColumnarRev.HorizontalScrollbar = True
        Me.Chlb_ColumnarRev.Location = New System.Drawing.Point(248, 58)
        Me.Chlb_ColumnarRev.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_ColumnarRev.Name = "Chlb_ColumnarRev"
        Me.Chlb_ColumnarRev.Size = New System.Drawing.Size(41, 21)
        Me.Chlb_ColumnarRev.TabIndex = 217
        Me.Chlb_ColumnarRev.Visible = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(477, 22)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(49, 22)
        Me.Txt_StartingPeriod.TabIndex = 133
        Me.Txt_StartingPeriod.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(36, 22)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "STEP 1:"
        '
        'DGV_LedVch_Revenue
        '
        Me.DGV_LedVch_Revenue.AllowUserToAddRows = False
        Me.DGV_LedVch_Revenue.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Revenue.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Revenue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Revenue.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn80, Me.DataGridViewTextBoxColumn81, Me.DataGridViewTextBoxColumn82, Me.DataGridViewTextBoxColumn83, Me.DataGridViewTextBoxColumn84, Me.DataGridViewTextBoxColumn85, Me.DataGridViewTextBoxColumn86, Me.DataGridViewTextBoxColumn87})
        Me.DGV_LedVch_Revenue.Location = New System.Drawing.Point(197, 58)
        Me.DGV_LedVch_Revenue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Revenue.Name = "DGV_LedVch_Revenue"
        Me.DGV_LedVch_Revenue.ReadOnly = True
        Me.DGV_LedVch_Revenue.RowHeadersWidth = 51
        Me.DGV_LedVch_Revenue.Size = New System.Drawing.Size(43, 23)
        Me.DGV_LedVch_Revenue.TabIndex = 216
        Me.DGV_LedVch_Revenue.Visible = False
        '
        'DataGridViewTextBoxColumn80
        '
        Me.DataGridViewTextBoxColumn80.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn80.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80"
        Me.DataGridViewTextBoxColumn80.ReadOnly = True
        Me.DataGridViewTextBoxColumn80.Width = 350
        '
        'DataGridViewTextBoxColumn81
        '
        Me.DataGridViewTextBoxColumn81.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn81.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn81.Name = "DataGridViewTextBoxColumn81"
        Me.DataGridViewTextBoxColumn81.ReadOnly = True
        Me.DataGridViewTextBoxColumn81.Width = 350
        '
        'DataGridViewTextBoxColumn82
        '
        Me.DataGridViewTextBoxColumn82.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn82.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn82.Name = "DataGridViewTextBoxColumn82"
        Me.DataGridViewTextBoxColumn82.ReadOnly = True
        Me.DataGridViewTextBoxColumn82.Width = 125
        '
        'DataGridViewTextBoxColumn83
        '
        Me.DataGridViewTextBoxColumn83.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn83.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn83.Name = "DataGridViewTextBoxColumn83"
        Me.DataGridViewTextBoxColumn83.ReadOnly = True
        Me.DataGridViewTextBoxColumn83.Width = 125
        '
        'DataGridViewTextBoxColumn84
        '
        Me.DataGridViewTextBoxColumn84.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn84.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn84.Name = "DataGridViewTextBoxColumn84"
        Me.DataGridViewTextBoxColumn84.ReadOnly = True
        Me.DataGridViewTextBoxColumn84.Width = 125
        '
        'DataGridViewTextBoxColumn85
        '
        Me.DataGridViewTextBoxColumn85.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn85.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn85.Name = "DataGridViewTextBoxColumn85"
        Me.DataGridViewTextBoxColumn85.ReadOnly = True
        Me.DataGridViewTextBoxColumn85.Width = 125
        '
        'DataGridViewTextBoxColumn86
        '
        Me.DataGridViewTextBoxColumn86.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn86.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn86.Name = "DataGridViewTextBoxColumn86"
        Me.DataGridViewTextBoxColumn86.ReadOnly = True
        Me.DataGridViewTextBoxColumn86.Width = 125
        '
        'DataGridViewTextBoxColumn87
        '
        Me.DataGridViewTextBoxColumn87.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn87.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn87.Name = "DataGridViewTextBoxColumn87"
        Me.DataGridViewTextBoxColumn87.ReadOnly = True
        Me.DataGridViewTextBoxColumn87.Width = 125
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(120, 22)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'DGV_PurchaseExtract
        '
        Me.DGV_PurchaseExtract.AllowUserToAddRows = False
        Me.DGV_PurchaseExtract.AllowUserToDeleteRows = False
        Me.DGV_PurchaseExtract.BackgroundColor = System.Drawing.Color.White
        Me.DGV_PurchaseExtract.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_PurchaseExtract.Location = New System.Drawing.Point(55, 89)
        Me.DGV_PurchaseExtract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_PurchaseExtract.Name = "DGV_PurchaseExtract"
        Me.DGV_PurchaseExtract.ReadOnly = True
        Me.DGV_PurchaseExtract.RowHeadersWidth = 51
        Me.DGV_PurchaseExtract.Size = New System.Drawing.Size(43, 21)
        Me.DGV_PurchaseExtract.TabIndex = 162
        Me.DGV_PurchaseExtract.Visible = False
        '
        'Chk_RevSelectLedgers
        '
        Me.Chk_RevSelectLedgers.CheckOnClick = True
        Me.Chk_RevSelectLedgers.FormattingEnabled = True
        Me.Chk_RevSelectLedgers.HorizontalScrollbar = True
        Me.Chk_RevSelectLedgers.Location = New System.Drawing.Point(153, 58)
        Me.Chk_RevSelectLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RevSelectLedgers.Name = "Chk_RevSelectLedgers"
        Me.Chk_RevSelectLedgers.Size = New System.Drawing.Size(31, 21)
        Me.Chk_RevSelectLedgers.TabIndex = 215
        Me.Chk_RevSelectLedgers.Visible = False
        '
        'Chlb_EM_StockItem
        '
        Me.Chlb_EM_StockItem.CheckOnClick = True
        Me.Chlb_EM_StockItem.FormattingEnabled = True
        Me.Chlb_EM_StockItem.HorizontalScrollbar = True
        Me.Chlb_EM_StockItem.Location = New System.Drawing.Point(683, 22)
        Me.Chlb_EM_StockItem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_EM_StockItem.Name = "Chlb_EM_StockItem"
        Me.Chlb_EM_StockItem.Size = New System.Drawing.Size(31, 21)
        Me.Chlb_EM_StockItem.TabIndex = 207
        Me.Chlb_EM_StockItem.Visible = False
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(312, 22)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(55, 58)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(49, 21)
        Me.Chk_Grpledger.TabIndex = 210
        Me.Chk_Grpledger.Visible = False
        '
        'DGV_CashBankTransactions
        '
        Me.DGV_CashBankTransactions.AllowUserToAddRows = False
        Me.DGV_CashBankTransactions.AllowUserToDeleteRows = False
        Me.DGV_CashBankTransactions.BackgroundColor = System.Drawing.Color.White
        Me.DGV_CashBankTransactions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_CashBankTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn69, Me.DataGridViewTextBoxColumn70, Me.DataGridViewTextBoxColumn71, Me.DataGridViewTextBoxColumn72, Me.DataGridViewTextBoxColumn73, Me.DataGridViewTextBoxColumn74, Me.DataGridViewTextBoxColumn75, Me.DataGridViewTextBoxColumn76, Me.DataGridViewTextBoxColumn77, Me.DataGridViewTextBoxColumn78, Me.DataGridViewTextBoxColumn79})
        Me.DGV_CashBankTransactions.Location = New System.Drawing.Point(4, 58)
        Me.DGV_CashBankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_CashBankTransactions.Name = "DGV_CashBankTransactions"
        Me.DGV_CashBankTransactions.ReadOnly = True
        Me.DGV_CashBankTransactions.RowHeadersWidth = 51
        Me.DGV_CashBankTransactions.Size = New System.Drawing.Size(43, 23)
        Me.DGV_CashBankTransactions.TabIndex = 212
        Me.DGV_CashBankTransactions.Visible = False
        '
        'DataGridViewTextBoxColumn69
        '
        Me.DataGridViewTextBoxColumn69.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn69.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69"
        Me.DataGridViewTextBoxColumn69.ReadOnly = True
        Me.DataGridViewTextBoxColumn69.Width = 125
        '
        'DataGridViewTextBoxColumn70
        '
        Me.DataGridViewTextBoxColumn70.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn70.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn70.ReadOnly = True
        Me.DataGridViewTextBoxColumn70.Width = 350
        '
        'DataGridViewTextBoxColumn71
        '
        Me.DataGridViewTextBoxColumn71.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn71.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71"
        Me.DataGridViewTextBoxColumn71.ReadOnly = True
        Me.DataGridViewTextBoxColumn71.Width = 125
        '
        'DataGridViewTextBoxColumn72
        '
        Me.DataGridViewTextBoxColumn72.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn72.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72"
        Me.DataGridViewTextBoxColumn72.ReadOnly = True
        Me.DataGridViewTextBoxColumn72.Width = 125
        '
        'DataGridViewTextBoxColumn73
        '
        Me.DataGridViewTextBoxColumn73.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn73.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn73.ReadOnly = True
        Me.DataGridViewTextBoxColumn73.Width = 125
        '
        'DataGridViewTextBoxColumn74
        '
        Me.DataGridViewTextBoxColumn74.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn74.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn74.ReadOnly = True
        Me.DataGridViewTextBoxColumn74.Width = 125
        '
        'DataGridViewTextBoxColumn75
        '
        Me.DataGridViewTextBoxColumn75.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn75.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75"
        Me.DataGridViewTextBoxColumn75.ReadOnly = True
        Me.DataGridViewTextBoxColumn75.Width = 125
        '
        'DataGridViewTextBoxColumn76
        '
        Me.DataGridViewTextBoxColumn76.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn76.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76"
        Me.DataGridViewTextBoxColumn76.ReadOnly = True
        Me.DataGridViewTextBoxColumn76.Width = 125
        '
        'DataGridViewTextBoxColumn77
        '
        Me.DataGridViewTextBoxColumn77.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn77.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77"
        Me.DataGridViewTextBoxColumn77.ReadOnly = True
        Me.DataGridViewTextBoxColumn77.Width = 125
        '
        'DataGridViewTextBoxColumn78
        '
        Me.DataGridViewTextBoxColumn78.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn78.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78"
        Me.DataGridViewTextBoxColumn78.ReadOnly = True
        Me.DataGridViewTextBoxColumn78.Width = 125
        '
        'DataGridViewTextBoxColumn79
        '
        Me.DataGridViewTextBoxColumn79.HeaderText = "Trans_Type"
        Me.DataGridViewTextBoxColumn79.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn79.Name = "DataGridViewTextBoxColumn79"
        Me.DataGridViewTextBoxColumn79.ReadOnly = True
        Me.DataGridViewTextBoxColumn79.Width = 125
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(113, 58)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(31, 20)
        Me.lb_ArrangeSheets.TabIndex = 63
        Me.lb_ArrangeSheets.Visible = False
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(753, 23)
        Me.Chk_SelectLedger1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(41, 21)
        Me.Chk_SelectLedger1.TabIndex = 158
        Me.Chk_SelectLedger1.Visible = False
        '
        'DGV_SalesExtract
        '
        Me.DGV_SalesExtract.AllowUserToAddRows = False
        Me.DGV_SalesExtract.AllowUserToDeleteRows = False
        Me.DGV_SalesExtract.BackgroundColor = System.Drawing.Color.White
        Me.DGV_SalesExtract.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SalesExtract.Location = New System.Drawing.Point(753, 49)
        Me.DGV_SalesExtract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_SalesExtract.Name = "DGV_SalesExtract"
        Me.DGV_SalesExtract.ReadOnly = True
        Me.DGV_SalesExtract.RowHeadersWidth = 51
        Me.DGV_SalesExtract.Size = New System.Drawing.Size(43, 21)
        Me.DGV_SalesExtract.TabIndex = 161
        Me.DGV_SalesExtract.Visible = False
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(753, 105)
        Me.RTxt_XML1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(41, 22)
        Me.RTxt_XML1.TabIndex = 159
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn101, Me.Perc_Credit, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(248, 89)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(43, 23)
        Me.DGV_ExtractMonthly.TabIndex = 181
        Me.DGV_ExtractMonthly.Visible = False
        '
        'DataGridViewTextBoxColumn98
        '
        Me.DataGridViewTextBoxColumn98.HeaderText = "Month"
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
        'DataGridViewTextBoxColumn101
        '
        Me.DataGridViewTextBoxColumn101.HeaderText = "Perc_Debit"
        Me.DataGridViewTextBoxColumn101.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101"
        Me.DataGridViewTextBoxColumn101.ReadOnly = True
        Me.DataGridViewTextBoxColumn101.Width = 125
        '
        'Perc_Credit
        '
        Me.Perc_Credit.HeaderText = "Perc_Credit"
        Me.Perc_Credit.MinimumWidth = 6
        Me.Perc_Credit.Name = "Perc_Credit"
        Me.Perc_Credit.ReadOnly = True
        Me.Perc_Credit.Width = 125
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
        'DGV_LedVch_Summary1
        '
        Me.DGV_LedVch_Summary1.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary1.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.Column7, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.Column3})
        Me.DGV_LedVch_Summary1.Location = New System.Drawing.Point(105, 89)
        Me.DGV_LedVch_Summary1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary1.Name = "DGV_LedVch_Summary1"
        Me.DGV_LedVch_Summary1.ReadOnly = True
        Me.DGV_LedVch_Summary1.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary1.Size = New System.Drawing.Size(43, 21)
        Me.DGV_LedVch_Summary1.TabIndex = 160
        Me.DGV_LedVch_Summary1.Visible = False
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 350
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
        Me.DataGridViewTextBoxColumn38.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 125
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Vch Number"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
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
        'Column3
        '
        Me.Column3.HeaderText = "Narration"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Dgv_TBLedgersWithGroups
        '
        Me.Dgv_TBLedgersWithGroups.AllowUserToAddRows = False
        Me.Dgv_TBLedgersWithGroups.AllowUserToDeleteRows = False
        Me.Dgv_TBLedgersWithGroups.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_TBLedgersWithGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_TBLedgersWithGroups.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31, Me.Column1, Me.DataGridViewTextBoxColumn32, Me.Column4, Me.Column10, Me.DataGridViewTextBoxColumn33, Me.Column11, Me.Column8, Me.Column9})
        Me.Dgv_TBLedgersWithGroups.Location = New System.Drawing.Point(201, 89)
        Me.Dgv_TBLedgersWithGroups.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_TBLedgersWithGroups.Name = "Dgv_TBLedgersWithGroups"
        Me.Dgv_TBLedgersWithGroups.ReadOnly = True
        Me.Dgv_TBLedgersWithGroups.RowHeadersWidth = 51
        Me.Dgv_TBLedgersWithGroups.Size = New System.Drawing.Size(43, 21)
        Me.Dgv_TBLedgersWithGroups.TabIndex = 162
        Me.Dgv_TBLedgersWithGroups.Visible = False
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 350
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Primary_Group"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "Op_Debit"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Op_Credit"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'Column4
        '
        Me.Column4.HeaderText = "Trans_Debit"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "Trans_Dr_Perc"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Trans_Cr_Perc"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Cls_Debit"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Cls_Credit"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(604, 22)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(31, 21)
        Me.Chk_SelectLedger.TabIndex = 161
        Me.Chk_SelectLedger.Visible = False
        '
        'Chlb_EM_Ledgers
        '
        Me.Chlb_EM_Ledgers.CheckOnClick = True
        Me.Chlb_EM_Ledgers.FormattingEnabled = True
        Me.Chlb_EM_Ledgers.HorizontalScrollbar = True
        Me.Chlb_EM_Ledgers.Location = New System.Drawing.Point(643, 22)
        Me.Chlb_EM_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_EM_Ledgers.Name = "Chlb_EM_Ledgers"
        Me.Chlb_EM_Ledgers.Size = New System.Drawing.Size(31, 21)
        Me.Chlb_EM_Ledgers.TabIndex = 63
        Me.Chlb_EM_Ledgers.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(145, 436)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 197
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'DGV_ExtractMonthly_Inv
        '
        Me.DGV_ExtractMonthly_Inv.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly_Inv.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly_Inv.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly_Inv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly_Inv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.Column13, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn9, Me.Column14, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn13, Me.Column15, Me.DataGridViewTextBoxColumn20})
        Me.DGV_ExtractMonthly_Inv.Location = New System.Drawing.Point(656, 153)
        Me.DGV_ExtractMonthly_Inv.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_ExtractMonthly_Inv.Name = "DGV_ExtractMonthly_Inv"
        Me.DGV_ExtractMonthly_Inv.ReadOnly = True
        Me.DGV_ExtractMonthly_Inv.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly_Inv.Size = New System.Drawing.Size(32, 26)
        Me.DGV_ExtractMonthly_Inv.TabIndex = 208
        Me.DGV_ExtractMonthly_Inv.Visible = False
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Month"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Inwards_Qty"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 350
        '
        'Column13
        '
        Me.Column13.HeaderText = "Inwards_Rate"
        Me.Column13.MinimumWidth = 6
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Inwards_Value"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 150
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Outwards_Qty"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'Column14
        '
        Me.Column14.HeaderText = "Outwards_Rate"
        Me.Column14.MinimumWidth = 6
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Outwards_Value"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "CB_Qty"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'Column15
        '
        Me.Column15.HeaderText = "CB_Rate"
        Me.Column15.MinimumWidth = 6
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 125
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "CB_Value"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(292, 162)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 200
        Me.Label3.Text = "STEP 2:"
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(8, 436)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 199
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_JournalRegisterColumnar)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_PurchaseRegistersLedgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_SalesRegistersLedgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashBankTrans_Ledgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LedgerVch_RevenueColumnar)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LedgerVch_Revenue)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_BankTrans_Ledgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_JournalRegisters)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_PurchaseRegisters)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_CashTrans_Ledgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_SalesRegisters)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_CashBankTransactions)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpLedgerVoucherColumnar)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_ExpenseLedgerVoucherSummary)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_BankTransactions)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LedgerVoucherSummary)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TS_MVF)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_LS_CashTransactions)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_TransactionSummary)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(9, 182)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(817, 246)
        Me.Grp_Verf_Chrt_AC.TabIndex = 196
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "Ledger Summaries with Details :"
        '
        'Chk_JournalRegisterColumnar
        '
        Me.Chk_JournalRegisterColumnar.AutoSize = True
        Me.Chk_JournalRegisterColumnar.Location = New System.Drawing.Point(592, 209)
        Me.Chk_JournalRegisterColumnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_JournalRegisterColumnar.Name = "Chk_JournalRegisterColumnar"
        Me.Chk_JournalRegisterColumnar.Size = New System.Drawing.Size(194, 20)
        Me.Chk_JournalRegisterColumnar.TabIndex = 239
        Me.Chk_JournalRegisterColumnar.Text = "Journal Register - Columnar"
        Me.Chk_JournalRegisterColumnar.UseVisualStyleBackColor = True
        '
        'Chk_LS_PurchaseRegistersLedgers
        '
        Me.Chk_LS_PurchaseRegistersLedgers.AutoSize = True
        Me.Chk_LS_PurchaseRegistersLedgers.Location = New System.Drawing.Point(592, 174)
        Me.Chk_LS_PurchaseRegistersLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_PurchaseRegistersLedgers.Name = "Chk_LS_PurchaseRegistersLedgers"
        Me.Chk_LS_PurchaseRegistersLedgers.Size = New System.Drawing.Size(139, 20)
        Me.Chk_LS_PurchaseRegistersLedgers.TabIndex = 238
        Me.Chk_LS_PurchaseRegistersLedgers.Text = "Purchase Ledgers"
        Me.Chk_LS_PurchaseRegistersLedgers.UseVisualStyleBackColor = True
        '
        'Chk_LS_SalesRegistersLedgers
        '
        Me.Chk_LS_SalesRegistersLedgers.AutoSize = True
        Me.Chk_LS_SalesRegistersLedgers.Location = New System.Drawing.Point(592, 138)
        Me.Chk_LS_SalesRegistersLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_SalesRegistersLedgers.Name = "Chk_LS_SalesRegistersLedgers"
        Me.Chk_LS_SalesRegistersLedgers.Size = New System.Drawing.Size(117, 20)
        Me.Chk_LS_SalesRegistersLedgers.TabIndex = 237
        Me.Chk_LS_SalesRegistersLedgers.Text = "Sales Ledgers"
        Me.Chk_LS_SalesRegistersLedgers.UseVisualStyleBackColor = True
        '
        'Chk_CashBankTrans_Ledgers
        '
        Me.Chk_CashBankTrans_Ledgers.AutoSize = True
        Me.Chk_CashBankTrans_Ledgers.Location = New System.Drawing.Point(592, 102)
        Me.Chk_CashBankTrans_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashBankTrans_Ledgers.Name = "Chk_CashBankTrans_Ledgers"
        Me.Chk_CashBankTrans_Ledgers.Size = New System.Drawing.Size(204, 20)
        Me.Chk_CashBankTrans_Ledgers.TabIndex = 219
        Me.Chk_CashBankTrans_Ledgers.Text = "Cash && Bank Trans - Ledgers"
        Me.Chk_CashBankTrans_Ledgers.UseVisualStyleBackColor = True
        '
        'Chk_LedgerVch_RevenueColumnar
        '
        Me.Chk_LedgerVch_RevenueColumnar.AutoSize = True
        Me.Chk_LedgerVch_RevenueColumnar.Location = New System.Drawing.Point(17, 138)
        Me.Chk_LedgerVch_RevenueColumnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LedgerVch_RevenueColumnar.Name = "Chk_LedgerVch_RevenueColumnar"
        Me.Chk_LedgerVch_RevenueColumnar.Size = New System.Drawing.Size(257, 20)
        Me.Chk_LedgerVch_RevenueColumnar.TabIndex = 214
        Me.Chk_LedgerVch_RevenueColumnar.Text = "Ledger Vouchers - Revenue Columnar"
        Me.Chk_LedgerVch_RevenueColumnar.UseVisualStyleBackColor = True
        '
        'Chk_LedgerVch_Revenue
        '
        Me.Chk_LedgerVch_Revenue.AutoSize = True
        Me.Chk_LedgerVch_Revenue.Location = New System.Drawing.Point(17, 102)
        Me.Chk_LedgerVch_Revenue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LedgerVch_Revenue.Name = "Chk_LedgerVch_Revenue"
        Me.Chk_LedgerVch_Revenue.Size = New System.Drawing.Size(197, 20)
        Me.Chk_LedgerVch_Revenue.TabIndex = 213
        Me.Chk_LedgerVch_Revenue.Text = "Ledger Vouchers - Revenue"
        Me.Chk_LedgerVch_Revenue.UseVisualStyleBackColor = True
        '
        'Chk_BankTrans_Ledgers
        '
        Me.Chk_BankTrans_Ledgers.AutoSize = True
        Me.Chk_BankTrans_Ledgers.Location = New System.Drawing.Point(592, 66)
        Me.Chk_BankTrans_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BankTrans_Ledgers.Name = "Chk_BankTrans_Ledgers"
        Me.Chk_BankTrans_Ledgers.Size = New System.Drawing.Size(158, 20)
        Me.Chk_BankTrans_Ledgers.TabIndex = 218
        Me.Chk_BankTrans_Ledgers.Text = "Bank Trans - Ledgers"
        Me.Chk_BankTrans_Ledgers.UseVisualStyleBackColor = True
        '
        'Chk_LS_JournalRegisters
        '
        Me.Chk_LS_JournalRegisters.AutoSize = True
        Me.Chk_LS_JournalRegisters.Location = New System.Drawing.Point(332, 209)
        Me.Chk_LS_JournalRegisters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_JournalRegisters.Name = "Chk_LS_JournalRegisters"
        Me.Chk_LS_JournalRegisters.Size = New System.Drawing.Size(127, 20)
        Me.Chk_LS_JournalRegisters.TabIndex = 172
        Me.Chk_LS_JournalRegisters.Text = "Journal Register"
        Me.Chk_LS_JournalRegisters.UseVisualStyleBackColor = True
        '
        'Chk_LS_PurchaseRegisters
        '
        Me.Chk_LS_PurchaseRegisters.AutoSize = True
        Me.Chk_LS_PurchaseRegisters.Location = New System.Drawing.Point(332, 174)
        Me.Chk_LS_PurchaseRegisters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_PurchaseRegisters.Name = "Chk_LS_PurchaseRegisters"
        Me.Chk_LS_PurchaseRegisters.Size = New System.Drawing.Size(185, 20)
        Me.Chk_LS_PurchaseRegisters.TabIndex = 171
        Me.Chk_LS_PurchaseRegisters.Text = "Purchase Reg. - Vouchers"
        Me.Chk_LS_PurchaseRegisters.UseVisualStyleBackColor = True
        '
        'Chk_CashTrans_Ledgers
        '
        Me.Chk_CashTrans_Ledgers.AutoSize = True
        Me.Chk_CashTrans_Ledgers.Location = New System.Drawing.Point(592, 31)
        Me.Chk_CashTrans_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashTrans_Ledgers.Name = "Chk_CashTrans_Ledgers"
        Me.Chk_CashTrans_Ledgers.Size = New System.Drawing.Size(158, 20)
        Me.Chk_CashTrans_Ledgers.TabIndex = 217
        Me.Chk_CashTrans_Ledgers.Text = "Cash Trans - Ledgers"
        Me.Chk_CashTrans_Ledgers.UseVisualStyleBackColor = True
        '
        'Chk_LS_SalesRegisters
        '
        Me.Chk_LS_SalesRegisters.AutoSize = True
        Me.Chk_LS_SalesRegisters.Location = New System.Drawing.Point(332, 138)
        Me.Chk_LS_SalesRegisters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_SalesRegisters.Name = "Chk_LS_SalesRegisters"
        Me.Chk_LS_SalesRegisters.Size = New System.Drawing.Size(163, 20)
        Me.Chk_LS_SalesRegisters.TabIndex = 170
        Me.Chk_LS_SalesRegisters.Text = "Sales Reg. - Vouchers"
        Me.Chk_LS_SalesRegisters.UseVisualStyleBackColor = True
        '
        'Chk_LS_CashBankTransactions
        '
        Me.Chk_LS_CashBankTransactions.AutoSize = True
        Me.Chk_LS_CashBankTransactions.Location = New System.Drawing.Point(332, 102)
        Me.Chk_LS_CashBankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_CashBankTransactions.Name = "Chk_LS_CashBankTransactions"
        Me.Chk_LS_CashBankTransactions.Size = New System.Drawing.Size(211, 20)
        Me.Chk_LS_CashBankTransactions.TabIndex = 169
        Me.Chk_LS_CashBankTransactions.Text = "Cash && Bank Trans - Vouchers"
        Me.Chk_LS_CashBankTransactions.UseVisualStyleBackColor = True
        '
        'Chk_ExpLedgerVoucherColumnar
        '
        Me.Chk_ExpLedgerVoucherColumnar.AutoSize = True
        Me.Chk_ExpLedgerVoucherColumnar.Location = New System.Drawing.Point(17, 209)
        Me.Chk_ExpLedgerVoucherColumnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpLedgerVoucherColumnar.Name = "Chk_ExpLedgerVoucherColumnar"
        Me.Chk_ExpLedgerVoucherColumnar.Size = New System.Drawing.Size(262, 20)
        Me.Chk_ExpLedgerVoucherColumnar.TabIndex = 163
        Me.Chk_ExpLedgerVoucherColumnar.Text = "Ledger Vouchers - Expenses Columnar"
        Me.Chk_ExpLedgerVoucherColumnar.UseVisualStyleBackColor = True
        '
        'Chk_ExpenseLedgerVoucherSummary
        '
        Me.Chk_ExpenseLedgerVoucherSummary.AutoSize = True
        Me.Chk_ExpenseLedgerVoucherSummary.Location = New System.Drawing.Point(17, 174)
        Me.Chk_ExpenseLedgerVoucherSummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExpenseLedgerVoucherSummary.Name = "Chk_ExpenseLedgerVoucherSummary"
        Me.Chk_ExpenseLedgerVoucherSummary.Size = New System.Drawing.Size(202, 20)
        Me.Chk_ExpenseLedgerVoucherSummary.TabIndex = 162
        Me.Chk_ExpenseLedgerVoucherSummary.Text = "Ledger Vouchers - Expenses"
        Me.Chk_ExpenseLedgerVoucherSummary.UseVisualStyleBackColor = True
        '
        'Chk_LS_BankTransactions
        '
        Me.Chk_LS_BankTransactions.AutoSize = True
        Me.Chk_LS_BankTransactions.Location = New System.Drawing.Point(332, 66)
        Me.Chk_LS_BankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_BankTransactions.Name = "Chk_LS_BankTransactions"
        Me.Chk_LS_BankTransactions.Size = New System.Drawing.Size(165, 20)
        Me.Chk_LS_BankTransactions.TabIndex = 168
        Me.Chk_LS_BankTransactions.Text = "Bank Trans - Vouchers"
        Me.Chk_LS_BankTransactions.UseVisualStyleBackColor = True
        '
        'Chk_LedgerVoucherSummary
        '
        Me.Chk_LedgerVoucherSummary.AutoSize = True
        Me.Chk_LedgerVoucherSummary.Location = New System.Drawing.Point(17, 66)
        Me.Chk_LedgerVoucherSummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LedgerVoucherSummary.Name = "Chk_LedgerVoucherSummary"
        Me.Chk_LedgerVoucherSummary.Size = New System.Drawing.Size(150, 20)
        Me.Chk_LedgerVoucherSummary.TabIndex = 7
        Me.Chk_LedgerVoucherSummary.Text = "All Ledger Vouchers"
        Me.Chk_LedgerVoucherSummary.UseVisualStyleBackColor = True
        '
        'Chk_TS_MVF
        '
        Me.Chk_TS_MVF.AutoSize = True
        Me.Chk_TS_MVF.Enabled = False
        Me.Chk_TS_MVF.Location = New System.Drawing.Point(232, 31)
        Me.Chk_TS_MVF.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TS_MVF.Name = "Chk_TS_MVF"
        Me.Chk_TS_MVF.Size = New System.Drawing.Size(57, 20)
        Me.Chk_TS_MVF.TabIndex = 6
        Me.Chk_TS_MVF.Text = "MVF"
        Me.Chk_TS_MVF.UseVisualStyleBackColor = True
        '
        'Chk_LS_CashTransactions
        '
        Me.Chk_LS_CashTransactions.AutoSize = True
        Me.Chk_LS_CashTransactions.Location = New System.Drawing.Point(332, 31)
        Me.Chk_LS_CashTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LS_CashTransactions.Name = "Chk_LS_CashTransactions"
        Me.Chk_LS_CashTransactions.Size = New System.Drawing.Size(165, 20)
        Me.Chk_LS_CashTransactions.TabIndex = 167
        Me.Chk_LS_CashTransactions.Text = "Cash Trans - Vouchers"
        Me.Chk_LS_CashTransactions.UseVisualStyleBackColor = True
        '
        'Chk_TransactionSummary
        '
        Me.Chk_TransactionSummary.AutoSize = True
        Me.Chk_TransactionSummary.Location = New System.Drawing.Point(17, 31)
        Me.Chk_TransactionSummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransactionSummary.Name = "Chk_TransactionSummary"
        Me.Chk_TransactionSummary.Size = New System.Drawing.Size(125, 20)
        Me.Chk_TransactionSummary.TabIndex = 5
        Me.Chk_TransactionSummary.Text = "All Transactions"
        Me.Chk_TransactionSummary.UseVisualStyleBackColor = True
        '
        'Chlb_Columnar
        '
        Me.Chlb_Columnar.CheckOnClick = True
        Me.Chlb_Columnar.FormattingEnabled = True
        Me.Chlb_Columnar.HorizontalScrollbar = True
        Me.Chlb_Columnar.Location = New System.Drawing.Point(407, 155)
        Me.Chlb_Columnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_Columnar.Name = "Chlb_Columnar"
        Me.Chlb_Columnar.Size = New System.Drawing.Size(41, 21)
        Me.Chlb_Columnar.TabIndex = 203
        Me.Chlb_Columnar.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(556, 154)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(43, 23)
        Me.DataGridView1.TabIndex = 205
        Me.DataGridView1.Visible = False
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(457, 155)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(43, 23)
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
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
        '
        'DGV_LedVch_Summary_2
        '
        Me.DGV_LedVch_Summary_2.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary_2.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary_2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary_2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28})
        Me.DGV_LedVch_Summary_2.Location = New System.Drawing.Point(508, 155)
        Me.DGV_LedVch_Summary_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary_2.Name = "DGV_LedVch_Summary_2"
        Me.DGV_LedVch_Summary_2.ReadOnly = True
        Me.DGV_LedVch_Summary_2.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary_2.Size = New System.Drawing.Size(43, 23)
        Me.DGV_LedVch_Summary_2.TabIndex = 206
        Me.DGV_LedVch_Summary_2.Visible = False
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 350
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 350
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 125
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'MonthlySummaries
        '
        Me.MonthlySummaries.BackColor = System.Drawing.SystemColors.Control
        Me.MonthlySummaries.Controls.Add(Me.Chk_ChartSelectAll)
        Me.MonthlySummaries.Controls.Add(Me.Grp_Charts)
        Me.MonthlySummaries.Controls.Add(Me.Grp_MonthlySummariesColumnar)
        Me.MonthlySummaries.Controls.Add(Me.Chk_PrimaryGroup1)
        Me.MonthlySummaries.Controls.Add(Me.Chk_Parent1)
        Me.MonthlySummaries.Controls.Add(Me.Label4)
        Me.MonthlySummaries.Controls.Add(Me.Chk_IndexSheet1)
        Me.MonthlySummaries.Controls.Add(Me.Grp_Sparkline)
        Me.MonthlySummaries.Controls.Add(Me.Grp_MonthlySummary)
        Me.MonthlySummaries.Controls.Add(Me.GroupBox2)
        Me.MonthlySummaries.Location = New System.Drawing.Point(4, 30)
        Me.MonthlySummaries.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MonthlySummaries.Name = "MonthlySummaries"
        Me.MonthlySummaries.Size = New System.Drawing.Size(836, 510)
        Me.MonthlySummaries.TabIndex = 1
        Me.MonthlySummaries.Text = "Monthly"
        '
        'Chk_ChartSelectAll
        '
        Me.Chk_ChartSelectAll.AutoSize = True
        Me.Chk_ChartSelectAll.Location = New System.Drawing.Point(733, 448)
        Me.Chk_ChartSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ChartSelectAll.Name = "Chk_ChartSelectAll"
        Me.Chk_ChartSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_ChartSelectAll.TabIndex = 233
        Me.Chk_ChartSelectAll.Text = "Select All"
        Me.Chk_ChartSelectAll.UseVisualStyleBackColor = True
        '
        'Grp_Charts
        '
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Radar)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Bar)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Statistics)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Line)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Pie)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_ColumnCluster)
        Me.Grp_Charts.Enabled = False
        Me.Grp_Charts.Location = New System.Drawing.Point(11, 437)
        Me.Grp_Charts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Charts.Name = "Grp_Charts"
        Me.Grp_Charts.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Charts.Size = New System.Drawing.Size(717, 37)
        Me.Grp_Charts.TabIndex = 232
        Me.Grp_Charts.TabStop = False
        Me.Grp_Charts.Text = "Charts :"
        '
        'Chk_Monthly_Radar
        '
        Me.Chk_Monthly_Radar.AutoSize = True
        Me.Chk_Monthly_Radar.Location = New System.Drawing.Point(529, 11)
        Me.Chk_Monthly_Radar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Monthly_Radar.Name = "Chk_Monthly_Radar"
        Me.Chk_Monthly_Radar.Size = New System.Drawing.Size(67, 20)
        Me.Chk_Monthly_Radar.TabIndex = 205
        Me.Chk_Monthly_Radar.Text = "Radar"
        Me.Chk_Monthly_Radar.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_Bar
        '
        Me.Chk_Monthly_Bar.AutoSize = True
        Me.Chk_Monthly_Bar.Location = New System.Drawing.Point(107, 11)
        Me.Chk_Monthly_Bar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Monthly_Bar.Name = "Chk_Monthly_Bar"
        Me.Chk_Monthly_Bar.Size = New System.Drawing.Size(50, 20)
        Me.Chk_Monthly_Bar.TabIndex = 204
        Me.Chk_Monthly_Bar.Text = "Bar"
        Me.Chk_Monthly_Bar.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_Statistics
        '
        Me.Chk_Monthly_Statistics.AutoSize = True
        Me.Chk_Monthly_Statistics.Location = New System.Drawing.Point(411, 11)
        Me.Chk_Monthly_Statistics.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Monthly_Statistics.Name = "Chk_Monthly_Statistics"
        Me.Chk_Monthly_Statistics.Size = New System.Drawing.Size(82, 20)
        Me.Chk_Monthly_Statistics.TabIndex = 203
        Me.Chk_Monthly_Statistics.Text = "Statistics"
        Me.Chk_Monthly_Statistics.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_Line
        '
        Me.Chk_Monthly_Line.AutoSize = True
        Me.Chk_Monthly_Line.Location = New System.Drawing.Point(197, 11)
        Me.Chk_Monthly_Line.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Monthly_Line.Name = "Chk_Monthly_Line"
        Me.Chk_Monthly_Line.Size = New System.Drawing.Size(54, 20)
        Me.Chk_Monthly_Line.TabIndex = 202
        Me.Chk_Monthly_Line.Text = "Line"
        Me.Chk_Monthly_Line.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_Pie
        '
        Me.Chk_Monthly_Pie.AutoSize = True
        Me.Chk_Monthly_Pie.Location = New System.Drawing.Point(645, 11)
        Me.Chk_Monthly_Pie.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Monthly_Pie.Name = "Chk_Monthly_Pie"
        Me.Chk_Monthly_Pie.Size = New System.Drawing.Size(49, 20)
        Me.Chk_Monthly_Pie.TabIndex = 201
        Me.Chk_Monthly_Pie.Text = "Pie"
        Me.Chk_Monthly_Pie.UseVisualStyleBackColor = True
        '
        'Chk_Monthly_ColumnCluster
        '
        Me.Chk_Monthly_ColumnCluster.AutoSize = True
        Me.Chk_Monthly_ColumnCluster.Location = New System.Drawing.Point(295, 11)
        Me.Chk_Monthly_ColumnCluster.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Monthly_ColumnCluster.Name = "Chk_Monthly_ColumnCluster"
        Me.Chk_Monthly_ColumnCluster.Size = New System.Drawing.Size(74, 20)
        Me.Chk_Monthly_ColumnCluster.TabIndex = 200
        Me.Chk_Monthly_ColumnCluster.Text = "Column"
        Me.Chk_Monthly_ColumnCluster.UseVisualStyleBackColor = True
        '
        'Grp_MonthlySummariesColumnar
        '
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_PercRev_Charts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_PercRevSparkline)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_NettTransRevCharts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_NettRevSparkline)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_MonthlyColRevLedgers)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_MonthlyNettTransRevenue)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_InvTransCBValueCharts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_PercExp_Charts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_PercAllCharts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_PercAllSparkline)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_Inv_CBValue)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_PercExpSparkline)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_MonthlyColExpLedgers)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_InvTranCol_CBValue)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_MonthlyColPercAllLedgers)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Label38)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_NettTransAllCharts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_InvTransCBQtyCharts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_NettTransExpCharts)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Label10)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Label9)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_NettAllSparkline)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_Inv_CBQty)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Chk_NettExpSparkline)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_MonthlyColNettTrans)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_MonthlyNettTransExpenses)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Rb_InvTranCol_CBQty)
        Me.Grp_MonthlySummariesColumnar.Controls.Add(Me.Label35)
        Me.Grp_MonthlySummariesColumnar.Location = New System.Drawing.Point(11, 247)
        Me.Grp_MonthlySummariesColumnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_MonthlySummariesColumnar.Name = "Grp_MonthlySummariesColumnar"
        Me.Grp_MonthlySummariesColumnar.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_MonthlySummariesColumnar.Size = New System.Drawing.Size(808, 142)
        Me.Grp_MonthlySummariesColumnar.TabIndex = 231
        Me.Grp_MonthlySummariesColumnar.TabStop = False
        Me.Grp_MonthlySummariesColumnar.Text = "Monthly Summaries Columnar :"
        '
        'Chk_PercRev_Charts
        '
        Me.Chk_PercRev_Charts.AutoSize = True
        Me.Chk_PercRev_Charts.Location = New System.Drawing.Point(764, 64)
        Me.Chk_PercRev_Charts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PercRev_Charts.Name = "Chk_PercRev_Charts"
        Me.Chk_PercRev_Charts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_PercRev_Charts.TabIndex = 224
        Me.Chk_PercRev_Charts.UseVisualStyleBackColor = True
        '
        'Chk_PercRevSparkline
        '
        Me.Chk_PercRevSparkline.AutoSize = True
        Me.Chk_PercRevSparkline.Location = New System.Drawing.Point(680, 64)
        Me.Chk_PercRevSparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PercRevSparkline.Name = "Chk_PercRevSparkline"
        Me.Chk_PercRevSparkline.Size = New System.Drawing.Size(18, 17)
        Me.Chk_PercRevSparkline.TabIndex = 223
        Me.Chk_PercRevSparkline.UseVisualStyleBackColor = True
        '
        'Chk_NettTransRevCharts
        '
        Me.Chk_NettTransRevCharts.AutoSize = True
        Me.Chk_NettTransRevCharts.Location = New System.Drawing.Point(380, 64)
        Me.Chk_NettTransRevCharts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NettTransRevCharts.Name = "Chk_NettTransRevCharts"
        Me.Chk_NettTransRevCharts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NettTransRevCharts.TabIndex = 222
        Me.Chk_NettTransRevCharts.UseVisualStyleBackColor = True
        '
        'Chk_NettRevSparkline
        '
        Me.Chk_NettRevSparkline.AutoSize = True
        Me.Chk_NettRevSparkline.Location = New System.Drawing.Point(280, 64)
        Me.Chk_NettRevSparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NettRevSparkline.Name = "Chk_NettRevSparkline"
        Me.Chk_NettRevSparkline.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NettRevSparkline.TabIndex = 221
        Me.Chk_NettRevSparkline.UseVisualStyleBackColor = True
        '
        'Rb_MonthlyColRevLedgers
        '
        Me.Rb_MonthlyColRevLedgers.AutoSize = True
        Me.Rb_MonthlyColRevLedgers.Location = New System.Drawing.Point(448, 62)
        Me.Rb_MonthlyColRevLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyColRevLedgers.Name = "Rb_MonthlyColRevLedgers"
        Me.Rb_MonthlyColRevLedgers.Size = New System.Drawing.Size(198, 20)
        Me.Rb_MonthlyColRevLedgers.TabIndex = 220
        Me.Rb_MonthlyColRevLedgers.TabStop = True
        Me.Rb_MonthlyColRevLedgers.Text = "%age For Revenue Ledgers"
        Me.Rb_MonthlyColRevLedgers.UseVisualStyleBackColor = True
        '
        'Rb_MonthlyNettTransRevenue
        '
        Me.Rb_MonthlyNettTransRevenue.AutoSize = True
        Me.Rb_MonthlyNettTransRevenue.Location = New System.Drawing.Point(23, 62)
        Me.Rb_MonthlyNettTransRevenue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyNettTransRevenue.Name = "Rb_MonthlyNettTransRevenue"
        Me.Rb_MonthlyNettTransRevenue.Size = New System.Drawing.Size(221, 20)
        Me.Rb_MonthlyNettTransRevenue.TabIndex = 219
        Me.Rb_MonthlyNettTransRevenue.TabStop = True
        Me.Rb_MonthlyNettTransRevenue.Text = "NettTrans For Revenue Ledgers"
        Me.Rb_MonthlyNettTransRevenue.UseVisualStyleBackColor = True
        '
        'Chk_InvTransCBValueCharts
        '
        Me.Chk_InvTransCBValueCharts.AutoSize = True
        Me.Chk_InvTransCBValueCharts.Location = New System.Drawing.Point(764, 118)
        Me.Chk_InvTransCBValueCharts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_InvTransCBValueCharts.Name = "Chk_InvTransCBValueCharts"
        Me.Chk_InvTransCBValueCharts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_InvTransCBValueCharts.TabIndex = 218
        Me.Chk_InvTransCBValueCharts.UseVisualStyleBackColor = True
        '
        'Chk_PercExp_Charts
        '
        Me.Chk_PercExp_Charts.AutoSize = True
        Me.Chk_PercExp_Charts.Location = New System.Drawing.Point(764, 91)
        Me.Chk_PercExp_Charts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PercExp_Charts.Name = "Chk_PercExp_Charts"
        Me.Chk_PercExp_Charts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_PercExp_Charts.TabIndex = 217
        Me.Chk_PercExp_Charts.UseVisualStyleBackColor = True
        '
        'Chk_PercAllCharts
        '
        Me.Chk_PercAllCharts.AutoSize = True
        Me.Chk_PercAllCharts.Location = New System.Drawing.Point(764, 37)
        Me.Chk_PercAllCharts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PercAllCharts.Name = "Chk_PercAllCharts"
        Me.Chk_PercAllCharts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_PercAllCharts.TabIndex = 214
        Me.Chk_PercAllCharts.UseVisualStyleBackColor = True
        '
        'Chk_PercAllSparkline
        '
        Me.Chk_PercAllSparkline.AutoSize = True
        Me.Chk_PercAllSparkline.Location = New System.Drawing.Point(680, 37)
        Me.Chk_PercAllSparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PercAllSparkline.Name = "Chk_PercAllSparkline"
        Me.Chk_PercAllSparkline.Size = New System.Drawing.Size(18, 17)
        Me.Chk_PercAllSparkline.TabIndex = 173
        Me.Chk_PercAllSparkline.UseVisualStyleBackColor = True
        '
        'Chk_Inv_CBValue
        '
        Me.Chk_Inv_CBValue.AutoSize = True
        Me.Chk_Inv_CBValue.Location = New System.Drawing.Point(680, 118)
        Me.Chk_Inv_CBValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_CBValue.Name = "Chk_Inv_CBValue"
        Me.Chk_Inv_CBValue.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Inv_CBValue.TabIndex = 178
        Me.Chk_Inv_CBValue.UseVisualStyleBackColor = True
        '
        'Chk_PercExpSparkline
        '
        Me.Chk_PercExpSparkline.AutoSize = True
        Me.Chk_PercExpSparkline.Location = New System.Drawing.Point(680, 91)
        Me.Chk_PercExpSparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PercExpSparkline.Name = "Chk_PercExpSparkline"
        Me.Chk_PercExpSparkline.Size = New System.Drawing.Size(18, 17)
        Me.Chk_PercExpSparkline.TabIndex = 175
        Me.Chk_PercExpSparkline.UseVisualStyleBackColor = True
        '
        'Rb_MonthlyColExpLedgers
        '
        Me.Rb_MonthlyColExpLedgers.AutoSize = True
        Me.Rb_MonthlyColExpLedgers.Location = New System.Drawing.Point(448, 89)
        Me.Rb_MonthlyColExpLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyColExpLedgers.Name = "Rb_MonthlyColExpLedgers"
        Me.Rb_MonthlyColExpLedgers.Size = New System.Drawing.Size(196, 20)
        Me.Rb_MonthlyColExpLedgers.TabIndex = 217
        Me.Rb_MonthlyColExpLedgers.TabStop = True
        Me.Rb_MonthlyColExpLedgers.Text = "%age For Expense Ledgers"
        Me.Rb_MonthlyColExpLedgers.UseVisualStyleBackColor = True
        '
        'Rb_InvTranCol_CBValue
        '
        Me.Rb_InvTranCol_CBValue.AutoSize = True
        Me.Rb_InvTranCol_CBValue.Location = New System.Drawing.Point(448, 116)
        Me.Rb_InvTranCol_CBValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_InvTranCol_CBValue.Name = "Rb_InvTranCol_CBValue"
        Me.Rb_InvTranCol_CBValue.Size = New System.Drawing.Size(145, 20)
        Me.Rb_InvTranCol_CBValue.TabIndex = 216
        Me.Rb_InvTranCol_CBValue.TabStop = True
        Me.Rb_InvTranCol_CBValue.Text = "Invt.Trans CB Value"
        Me.Rb_InvTranCol_CBValue.UseVisualStyleBackColor = True
        '
        'Rb_MonthlyColPercAllLedgers
        '
        Me.Rb_MonthlyColPercAllLedgers.AutoSize = True
        Me.Rb_MonthlyColPercAllLedgers.Location = New System.Drawing.Point(448, 34)
        Me.Rb_MonthlyColPercAllLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyColPercAllLedgers.Name = "Rb_MonthlyColPercAllLedgers"
        Me.Rb_MonthlyColPercAllLedgers.Size = New System.Drawing.Size(158, 20)
        Me.Rb_MonthlyColPercAllLedgers.TabIndex = 214
        Me.Rb_MonthlyColPercAllLedgers.TabStop = True
        Me.Rb_MonthlyColPercAllLedgers.Text = "%age For All Ledgers"
        Me.Rb_MonthlyColPercAllLedgers.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(363, 11)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(55, 17)
        Me.Label38.TabIndex = 210
        Me.Label38.Text = "Charts"
        '
        'Chk_NettTransAllCharts
        '
        Me.Chk_NettTransAllCharts.AutoSize = True
        Me.Chk_NettTransAllCharts.Location = New System.Drawing.Point(380, 37)
        Me.Chk_NettTransAllCharts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NettTransAllCharts.Name = "Chk_NettTransAllCharts"
        Me.Chk_NettTransAllCharts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NettTransAllCharts.TabIndex = 213
        Me.Chk_NettTransAllCharts.UseVisualStyleBackColor = True
        '
        'Chk_InvTransCBQtyCharts
        '
        Me.Chk_InvTransCBQtyCharts.AutoSize = True
        Me.Chk_InvTransCBQtyCharts.Location = New System.Drawing.Point(380, 118)
        Me.Chk_InvTransCBQtyCharts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_InvTransCBQtyCharts.Name = "Chk_InvTransCBQtyCharts"
        Me.Chk_InvTransCBQtyCharts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_InvTransCBQtyCharts.TabIndex = 215
        Me.Chk_InvTransCBQtyCharts.UseVisualStyleBackColor = True
        '
        'Chk_NettTransExpCharts
        '
        Me.Chk_NettTransExpCharts.AutoSize = True
        Me.Chk_NettTransExpCharts.Location = New System.Drawing.Point(380, 91)
        Me.Chk_NettTransExpCharts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NettTransExpCharts.Name = "Chk_NettTransExpCharts"
        Me.Chk_NettTransExpCharts.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NettTransExpCharts.TabIndex = 216
        Me.Chk_NettTransExpCharts.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(639, 11)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 17)
        Me.Label10.TabIndex = 211
        Me.Label10.Text = "Trendlines"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(743, 11)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 17)
        Me.Label9.TabIndex = 212
        Me.Label9.Text = "Charts"
        '
        'Chk_NettAllSparkline
        '
        Me.Chk_NettAllSparkline.AutoSize = True
        Me.Chk_NettAllSparkline.Location = New System.Drawing.Point(280, 37)
        Me.Chk_NettAllSparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NettAllSparkline.Name = "Chk_NettAllSparkline"
        Me.Chk_NettAllSparkline.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NettAllSparkline.TabIndex = 174
        Me.Chk_NettAllSparkline.UseVisualStyleBackColor = True
        '
        'Chk_Inv_CBQty
        '
        Me.Chk_Inv_CBQty.AutoSize = True
        Me.Chk_Inv_CBQty.Location = New System.Drawing.Point(280, 118)
        Me.Chk_Inv_CBQty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Inv_CBQty.Name = "Chk_Inv_CBQty"
        Me.Chk_Inv_CBQty.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Inv_CBQty.TabIndex = 177
        Me.Chk_Inv_CBQty.UseVisualStyleBackColor = True
        '
        'Chk_NettExpSparkline
        '
        Me.Chk_NettExpSparkline.AutoSize = True
        Me.Chk_NettExpSparkline.Location = New System.Drawing.Point(280, 91)
        Me.Chk_NettExpSparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NettExpSparkline.Name = "Chk_NettExpSparkline"
        Me.Chk_NettExpSparkline.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NettExpSparkline.TabIndex = 176
        Me.Chk_NettExpSparkline.UseVisualStyleBackColor = True
        '
        'Rb_MonthlyColNettTrans
        '
        Me.Rb_MonthlyColNettTrans.AutoSize = True
        Me.Rb_MonthlyColNettTrans.Location = New System.Drawing.Point(23, 34)
        Me.Rb_MonthlyColNettTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyColNettTrans.Name = "Rb_MonthlyColNettTrans"
        Me.Rb_MonthlyColNettTrans.Size = New System.Drawing.Size(181, 20)
        Me.Rb_MonthlyColNettTrans.TabIndex = 0
        Me.Rb_MonthlyColNettTrans.TabStop = True
        Me.Rb_MonthlyColNettTrans.Text = "NettTrans For All Ledgers"
        Me.Rb_MonthlyColNettTrans.UseVisualStyleBackColor = True
        '
        'Rb_MonthlyNettTransExpenses
        '
        Me.Rb_MonthlyNettTransExpenses.AutoSize = True
        Me.Rb_MonthlyNettTransExpenses.Location = New System.Drawing.Point(23, 89)
        Me.Rb_MonthlyNettTransExpenses.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyNettTransExpenses.Name = "Rb_MonthlyNettTransExpenses"
        Me.Rb_MonthlyNettTransExpenses.Size = New System.Drawing.Size(219, 20)
        Me.Rb_MonthlyNettTransExpenses.TabIndex = 0
        Me.Rb_MonthlyNettTransExpenses.TabStop = True
        Me.Rb_MonthlyNettTransExpenses.Text = "NettTrans For Expense Ledgers"
        Me.Rb_MonthlyNettTransExpenses.UseVisualStyleBackColor = True
        '
        'Rb_InvTranCol_CBQty
        '
        Me.Rb_InvTranCol_CBQty.AutoSize = True
        Me.Rb_InvTranCol_CBQty.Location = New System.Drawing.Point(23, 116)
        Me.Rb_InvTranCol_CBQty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_InvTranCol_CBQty.Name = "Rb_InvTranCol_CBQty"
        Me.Rb_InvTranCol_CBQty.Size = New System.Drawing.Size(130, 20)
        Me.Rb_InvTranCol_CBQty.TabIndex = 0
        Me.Rb_InvTranCol_CBQty.TabStop = True
        Me.Rb_InvTranCol_CBQty.Text = "Invt.Trans CB Qty"
        Me.Rb_InvTranCol_CBQty.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(247, 11)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(85, 17)
        Me.Label35.TabIndex = 209
        Me.Label35.Text = "Trendlines"
        '
        'Chk_PrimaryGroup1
        '
        Me.Chk_PrimaryGroup1.AutoSize = True
        Me.Chk_PrimaryGroup1.Checked = True
        Me.Chk_PrimaryGroup1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PrimaryGroup1.Location = New System.Drawing.Point(700, 479)
        Me.Chk_PrimaryGroup1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup1.Name = "Chk_PrimaryGroup1"
        Me.Chk_PrimaryGroup1.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup1.TabIndex = 222
        Me.Chk_PrimaryGroup1.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup1.UseVisualStyleBackColor = True
        '
        'Chk_Parent1
        '
        Me.Chk_Parent1.AutoSize = True
        Me.Chk_Parent1.Checked = True
        Me.Chk_Parent1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent1.Location = New System.Drawing.Point(607, 479)
        Me.Chk_Parent1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent1.Name = "Chk_Parent1"
        Me.Chk_Parent1.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent1.TabIndex = 221
        Me.Chk_Parent1.Text = "Parent"
        Me.Chk_Parent1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(287, 128)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 220
        Me.Label4.Text = "STEP 2:"
        '
        'Chk_IndexSheet1
        '
        Me.Chk_IndexSheet1.AutoSize = True
        Me.Chk_IndexSheet1.Checked = True
        Me.Chk_IndexSheet1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet1.Location = New System.Drawing.Point(11, 479)
        Me.Chk_IndexSheet1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet1.Name = "Chk_IndexSheet1"
        Me.Chk_IndexSheet1.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet1.TabIndex = 219
        Me.Chk_IndexSheet1.Text = "Index Sheet"
        Me.Chk_IndexSheet1.UseVisualStyleBackColor = True
        '
        'Grp_Sparkline
        '
        Me.Grp_Sparkline.Controls.Add(Me.Chlb_EM_RevLedgers)
        Me.Grp_Sparkline.Controls.Add(Me.Chk_SL_WinLoss)
        Me.Grp_Sparkline.Controls.Add(Me.Chk_SL_Column)
        Me.Grp_Sparkline.Controls.Add(Me.Chk_SL_Line)
        Me.Grp_Sparkline.Enabled = False
        Me.Grp_Sparkline.Location = New System.Drawing.Point(11, 394)
        Me.Grp_Sparkline.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Sparkline.Name = "Grp_Sparkline"
        Me.Grp_Sparkline.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Sparkline.Size = New System.Drawing.Size(808, 37)
        Me.Grp_Sparkline.TabIndex = 229
        Me.Grp_Sparkline.TabStop = False
        Me.Grp_Sparkline.Text = "Sparklines :"
        '
        'Chlb_EM_RevLedgers
        '
        Me.Chlb_EM_RevLedgers.CheckOnClick = True
        Me.Chlb_EM_RevLedgers.FormattingEnabled = True
        Me.Chlb_EM_RevLedgers.HorizontalScrollbar = True
        Me.Chlb_EM_RevLedgers.Location = New System.Drawing.Point(541, 11)
        Me.Chlb_EM_RevLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_EM_RevLedgers.Name = "Chlb_EM_RevLedgers"
        Me.Chlb_EM_RevLedgers.Size = New System.Drawing.Size(31, 21)
        Me.Chlb_EM_RevLedgers.TabIndex = 234
        Me.Chlb_EM_RevLedgers.Visible = False
        '
        'Chk_SL_WinLoss
        '
        Me.Chk_SL_WinLoss.AutoSize = True
        Me.Chk_SL_WinLoss.Location = New System.Drawing.Point(400, 11)
        Me.Chk_SL_WinLoss.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SL_WinLoss.Name = "Chk_SL_WinLoss"
        Me.Chk_SL_WinLoss.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SL_WinLoss.TabIndex = 2
        Me.Chk_SL_WinLoss.Text = "Win-Loss"
        Me.Chk_SL_WinLoss.UseVisualStyleBackColor = True
        '
        'Chk_SL_Column
        '
        Me.Chk_SL_Column.AutoSize = True
        Me.Chk_SL_Column.Location = New System.Drawing.Point(264, 11)
        Me.Chk_SL_Column.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SL_Column.Name = "Chk_SL_Column"
        Me.Chk_SL_Column.Size = New System.Drawing.Size(74, 20)
        Me.Chk_SL_Column.TabIndex = 1
        Me.Chk_SL_Column.Text = "Column"
        Me.Chk_SL_Column.UseVisualStyleBackColor = True
        '
        'Chk_SL_Line
        '
        Me.Chk_SL_Line.AutoSize = True
        Me.Chk_SL_Line.Location = New System.Drawing.Point(141, 11)
        Me.Chk_SL_Line.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SL_Line.Name = "Chk_SL_Line"
        Me.Chk_SL_Line.Size = New System.Drawing.Size(54, 20)
        Me.Chk_SL_Line.TabIndex = 0
        Me.Chk_SL_Line.Text = "Line"
        Me.Chk_SL_Line.UseVisualStyleBackColor = True
        '
        'Grp_MonthlySummary
        '
        Me.Grp_MonthlySummary.Controls.Add(Me.Grp_ForRevenueLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Rb_RevenueLedger_Monthly)
        Me.Grp_MonthlySummary.Controls.Add(Me.Rb_InventoryTransactions)
        Me.Grp_MonthlySummary.Controls.Add(Me.Rb_MonthlySummaryExpLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Rb_MonthlySummaryAllLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Grp_ForExpLedgers)
        Me.Grp_MonthlySummary.Controls.Add(Me.Grp_ForAllLedgers)
        Me.Grp_MonthlySummary.Location = New System.Drawing.Point(11, 145)
        Me.Grp_MonthlySummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_MonthlySummary.Name = "Grp_MonthlySummary"
        Me.Grp_MonthlySummary.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_MonthlySummary.Size = New System.Drawing.Size(808, 95)
        Me.Grp_MonthlySummary.TabIndex = 230
        Me.Grp_MonthlySummary.TabStop = False
        Me.Grp_MonthlySummary.Text = "Monthly Summaries :"
        '
        'Grp_ForRevenueLedgers
        '
        Me.Grp_ForRevenueLedgers.Controls.Add(Me.Rb_NegativeBalances4Revenue)
        Me.Grp_ForRevenueLedgers.Location = New System.Drawing.Point(212, 53)
        Me.Grp_ForRevenueLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_ForRevenueLedgers.Name = "Grp_ForRevenueLedgers"
        Me.Grp_ForRevenueLedgers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_ForRevenueLedgers.Size = New System.Drawing.Size(200, 37)
        Me.Grp_ForRevenueLedgers.TabIndex = 6
        Me.Grp_ForRevenueLedgers.TabStop = False
        '
        'Rb_NegativeBalances4Revenue
        '
        Me.Rb_NegativeBalances4Revenue.AutoSize = True
        Me.Rb_NegativeBalances4Revenue.Location = New System.Drawing.Point(17, 11)
        Me.Rb_NegativeBalances4Revenue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_NegativeBalances4Revenue.Name = "Rb_NegativeBalances4Revenue"
        Me.Rb_NegativeBalances4Revenue.Size = New System.Drawing.Size(163, 20)
        Me.Rb_NegativeBalances4Revenue.TabIndex = 1
        Me.Rb_NegativeBalances4Revenue.TabStop = True
        Me.Rb_NegativeBalances4Revenue.Text = "(-ve) Bal4Rev Ledgers"
        Me.Rb_NegativeBalances4Revenue.UseVisualStyleBackColor = True
        '
        'Rb_RevenueLedger_Monthly
        '
        Me.Rb_RevenueLedger_Monthly.AutoSize = True
        Me.Rb_RevenueLedger_Monthly.Location = New System.Drawing.Point(229, 27)
        Me.Rb_RevenueLedger_Monthly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_RevenueLedger_Monthly.Name = "Rb_RevenueLedger_Monthly"
        Me.Rb_RevenueLedger_Monthly.Size = New System.Drawing.Size(136, 20)
        Me.Rb_RevenueLedger_Monthly.TabIndex = 5
        Me.Rb_RevenueLedger_Monthly.TabStop = True
        Me.Rb_RevenueLedger_Monthly.Text = "Revenue Ledgers"
        Me.Rb_RevenueLedger_Monthly.UseVisualStyleBackColor = True
        '
        'Rb_InventoryTransactions
        '
        Me.Rb_InventoryTransactions.AutoSize = True
        Me.Rb_InventoryTransactions.Location = New System.Drawing.Point(617, 27)
        Me.Rb_InventoryTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_InventoryTransactions.Name = "Rb_InventoryTransactions"
        Me.Rb_InventoryTransactions.Size = New System.Drawing.Size(165, 20)
        Me.Rb_InventoryTransactions.TabIndex = 4
        Me.Rb_InventoryTransactions.TabStop = True
        Me.Rb_InventoryTransactions.Text = "Invt.Trans - Stock Items"
        Me.Rb_InventoryTransactions.UseVisualStyleBackColor = True
        '
        'Rb_MonthlySummaryExpLedgers
        '
        Me.Rb_MonthlySummaryExpLedgers.AutoSize = True
        Me.Rb_MonthlySummaryExpLedgers.Location = New System.Drawing.Point(431, 27)
        Me.Rb_MonthlySummaryExpLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlySummaryExpLedgers.Name = "Rb_MonthlySummaryExpLedgers"
        Me.Rb_MonthlySummaryExpLedgers.Size = New System.Drawing.Size(134, 20)
        Me.Rb_MonthlySummaryExpLedgers.TabIndex = 3
        Me.Rb_MonthlySummaryExpLedgers.TabStop = True
        Me.Rb_MonthlySummaryExpLedgers.Text = "Expense Ledgers"
        Me.Rb_MonthlySummaryExpLedgers.UseVisualStyleBackColor = True
        '
        'Rb_MonthlySummaryAllLedgers
        '
        Me.Rb_MonthlySummaryAllLedgers.AutoSize = True
        Me.Rb_MonthlySummaryAllLedgers.Location = New System.Drawing.Point(29, 27)
        Me.Rb_MonthlySummaryAllLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlySummaryAllLedgers.Name = "Rb_MonthlySummaryAllLedgers"
        Me.Rb_MonthlySummaryAllLedgers.Size = New System.Drawing.Size(96, 20)
        Me.Rb_MonthlySummaryAllLedgers.TabIndex = 2
        Me.Rb_MonthlySummaryAllLedgers.TabStop = True
        Me.Rb_MonthlySummaryAllLedgers.Text = "All Ledgers"
        Me.Rb_MonthlySummaryAllLedgers.UseVisualStyleBackColor = True
        '
        'Grp_ForExpLedgers
        '
        Me.Grp_ForExpLedgers.Controls.Add(Me.Rb_NegativeBalances4Expenses)
        Me.Grp_ForExpLedgers.Location = New System.Drawing.Point(419, 53)
        Me.Grp_ForExpLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_ForExpLedgers.Name = "Grp_ForExpLedgers"
        Me.Grp_ForExpLedgers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_ForExpLedgers.Size = New System.Drawing.Size(193, 37)
        Me.Grp_ForExpLedgers.TabIndex = 1
        Me.Grp_ForExpLedgers.TabStop = False
        '
        'Rb_NegativeBalances4Expenses
        '
        Me.Rb_NegativeBalances4Expenses.AutoSize = True
        Me.Rb_NegativeBalances4Expenses.Location = New System.Drawing.Point(12, 11)
        Me.Rb_NegativeBalances4Expenses.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_NegativeBalances4Expenses.Name = "Rb_NegativeBalances4Expenses"
        Me.Rb_NegativeBalances4Expenses.Size = New System.Drawing.Size(161, 20)
        Me.Rb_NegativeBalances4Expenses.TabIndex = 0
        Me.Rb_NegativeBalances4Expenses.TabStop = True
        Me.Rb_NegativeBalances4Expenses.Text = "(-ve) Bal4Exp Ledgers"
        Me.Rb_NegativeBalances4Expenses.UseVisualStyleBackColor = True
        '
        'Grp_ForAllLedgers
        '
        Me.Grp_ForAllLedgers.Controls.Add(Me.Rb_NegativeBalances4All)
        Me.Grp_ForAllLedgers.Location = New System.Drawing.Point(23, 53)
        Me.Grp_ForAllLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_ForAllLedgers.Name = "Grp_ForAllLedgers"
        Me.Grp_ForAllLedgers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_ForAllLedgers.Size = New System.Drawing.Size(181, 37)
        Me.Grp_ForAllLedgers.TabIndex = 0
        Me.Grp_ForAllLedgers.TabStop = False
        '
        'Rb_NegativeBalances4All
        '
        Me.Rb_NegativeBalances4All.AutoSize = True
        Me.Rb_NegativeBalances4All.Location = New System.Drawing.Point(7, 11)
        Me.Rb_NegativeBalances4All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_NegativeBalances4All.Name = "Rb_NegativeBalances4All"
        Me.Rb_NegativeBalances4All.Size = New System.Drawing.Size(153, 20)
        Me.Rb_NegativeBalances4All.TabIndex = 0
        Me.Rb_NegativeBalances4All.TabStop = True
        Me.Rb_NegativeBalances4All.Text = "(-ve) Bal4All Ledgers"
        Me.Rb_NegativeBalances4All.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Grp_CustomPeriod1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Rb_TallyGateway1)
        Me.GroupBox2.Controls.Add(Me.Rb_Custom1)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 11)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(804, 112)
        Me.GroupBox2.TabIndex = 218
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Period :"
        '
        'Grp_CustomPeriod1
        '
        Me.Grp_CustomPeriod1.Controls.Add(Me.Label5)
        Me.Grp_CustomPeriod1.Controls.Add(Me.Dtp_EndDate1)
        Me.Grp_CustomPeriod1.Controls.Add(Me.Dtp_StartDate1)
        Me.Grp_CustomPeriod1.Controls.Add(Me.Label7)
        Me.Grp_CustomPeriod1.Location = New System.Drawing.Point(120, 49)
        Me.Grp_CustomPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomPeriod1.Name = "Grp_CustomPeriod1"
        Me.Grp_CustomPeriod1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CustomPeriod1.Size = New System.Drawing.Size(673, 53)
        Me.Grp_CustomPeriod1.TabIndex = 64
        Me.Grp_CustomPeriod1.TabStop = False
        Me.Grp_CustomPeriod1.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(363, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 16)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Fin. Year End :"
        '
        'Dtp_EndDate1
        '
        Me.Dtp_EndDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate1.Location = New System.Drawing.Point(483, 20)
        Me.Dtp_EndDate1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate1.Name = "Dtp_EndDate1"
        Me.Dtp_EndDate1.Size = New System.Drawing.Size(161, 22)
        Me.Dtp_EndDate1.TabIndex = 30
        '
        'Dtp_StartDate1
        '
        Me.Dtp_StartDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate1.Location = New System.Drawing.Point(164, 20)
        Me.Dtp_StartDate1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate1.Name = "Dtp_StartDate1"
        Me.Dtp_StartDate1.Size = New System.Drawing.Size(161, 22)
        Me.Dtp_StartDate1.TabIndex = 29
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 21)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(129, 16)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Fin. Year Beginning :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(36, 22)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 16)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "STEP 1:"
        '
        'Rb_TallyGateway1
        '
        Me.Rb_TallyGateway1.AutoSize = True
        Me.Rb_TallyGateway1.Checked = True
        Me.Rb_TallyGateway1.Location = New System.Drawing.Point(120, 22)
        Me.Rb_TallyGateway1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway1.Name = "Rb_TallyGateway1"
        Me.Rb_TallyGateway1.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway1.TabIndex = 37
        Me.Rb_TallyGateway1.TabStop = True
        Me.Rb_TallyGateway1.Text = "Active Fin. Year"
        Me.Rb_TallyGateway1.UseVisualStyleBackColor = True
        '
        'Rb_Custom1
        '
        Me.Rb_Custom1.AutoSize = True
        Me.Rb_Custom1.Location = New System.Drawing.Point(312, 22)
        Me.Rb_Custom1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom1.Name = "Rb_Custom1"
        Me.Rb_Custom1.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom1.TabIndex = 38
        Me.Rb_Custom1.Text = "Custom Period"
        Me.Rb_Custom1.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 350
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 125
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Trans Dr"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Trans Cr"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Cl Dr"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Cl Cr"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'Frm_AuditSummaries
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(852, 610)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_AuditSummaries"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Summaries"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.LedgerSummaries.ResumeLayout(False)
        Me.LedgerSummaries.PerformLayout()
        CType(Me.DGV_JournalColumnar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_ResultsWithLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_CashTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_LedVch_RevColumnar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_CustomPeriod.ResumeLayout(False)
        Me.Grp_CustomPeriod.PerformLayout()
        CType(Me.Dgv_JournalVoucher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_BankTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Revenue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_PurchaseExtract, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_CashBankTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_SalesExtract, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_TBLedgersWithGroups, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly_Inv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MonthlySummaries.ResumeLayout(False)
        Me.MonthlySummaries.PerformLayout()
        Me.Grp_Charts.ResumeLayout(False)
        Me.Grp_Charts.PerformLayout()
        Me.Grp_MonthlySummariesColumnar.ResumeLayout(False)
        Me.Grp_MonthlySummariesColumnar.PerformLayout()
        Me.Grp_Sparkline.ResumeLayout(False)
        Me.Grp_Sparkline.PerformLayout()
        Me.Grp_MonthlySummary.ResumeLayout(False)
        Me.Grp_MonthlySummary.PerformLayout()
        Me.Grp_ForRevenueLedgers.ResumeLayout(False)
        Me.Grp_ForRevenueLedgers.PerformLayout()
        Me.Grp_ForExpLedgers.ResumeLayout(False)
        Me.Grp_ForExpLedgers.PerformLayout()
        Me.Grp_ForAllLedgers.ResumeLayout(False)
        Me.Grp_ForAllLedgers.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Grp_CustomPeriod1.ResumeLayout(False)
        Me.Grp_CustomPeriod1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Dgv_CashTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn52 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn55 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn56 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn57 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_LedVch_RevColumnar As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn88 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn89 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn90 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn91 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn92 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn93 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn94 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn95 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dgv_JournalVoucher As System.Windows.Forms.DataGridView
    Friend WithEvents DGV_BankTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn58 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn59 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn60 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn61 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn62 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn63 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn64 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn65 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn67 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn68 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chlb_ColumnarRev As System.Windows.Forms.CheckedListBox
    Friend WithEvents DGV_LedVch_Revenue As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn80 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn81 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn82 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn83 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn84 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn85 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn86 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn87 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_PurchaseExtract As System.Windows.Forms.DataGridView
    Friend WithEvents DGV_CashBankTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn69 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn71 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn72 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn73 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn74 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn75 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn76 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn77 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn78 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn79 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_SalesExtract As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Perc_Credit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_LedgerVch_RevenueColumnar As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LedgerVch_Revenue As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_MonthlySummariesColumnar As System.Windows.Forms.GroupBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Grp_ForRevenueLedgers As System.Windows.Forms.GroupBox
    Friend WithEvents Grp_ForExpLedgers As System.Windows.Forms.GroupBox
    Friend WithEvents Grp_ForAllLedgers As System.Windows.Forms.GroupBox
End Class
