Partial Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Audit_MISDetails))
        Me.Column35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Column36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_YearBegin = New System.Windows.Forms.TextBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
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
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DisplayExtParent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.Chk_RepeatedTransactionsAsperLedgerAcs = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthwisePurchasesAsPerProductType = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthwisePurchasesAsPerPurchaseType = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthwiseSalesAsPerProductType = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthwiseSalesAsPerSalesType = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthwiseBreakupExpenseLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_OutstandingNetPendingReceivables = New System.Windows.Forms.CheckBox()
        Me.Chk_MonthwiseBreakupIncomeLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_OutstandingNetPendingPayables = New System.Windows.Forms.CheckBox()
        Me.Chk_SummaryBalancesGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_OverdueReceivables = New System.Windows.Forms.CheckBox()
        Me.Chk_OverduePayables = New System.Windows.Forms.CheckBox()
        Me.DGV_RepeatedTrans = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_PeriodicPaymentsAndReceipts = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInterestAndLatefees = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInBadDebts = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInSalaryPayable = New System.Windows.Forms.CheckBox()
        Me.Chk_LoansRepayments = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvancesToStaff = New System.Windows.Forms.CheckBox()
        Me.Chk_PendingAdvances = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvancesToSuppliers = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvancesFromCustomers = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetAnalysis = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsSoldDuringYear = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetAdditionsDuringYear = New System.Windows.Forms.CheckBox()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DGV_Payables = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_SummaryOfBalances = New System.Windows.Forms.DataGridView()
        Me.ParentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Debit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_OverdueReceiable = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Receivables = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_OverduePayable = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_PendingAdvances = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransCr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_FixedAssetsAnalysis = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Deletion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClBal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_ForLS2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.DGV_PeriodicPaymentReceipt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn55 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn56 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn57 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_DailyBreakup = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_TransInSalaryPayableVch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInterestAndLatefeesVch = New System.Windows.Forms.CheckBox()
        Me.Chk_TransInBadDebtsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_PendingAdvancesVch = New System.Windows.Forms.CheckBox()
        Me.Chk_LoansRepaymentsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetAnalysisVch = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetAdditionsDuringYearVch = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvancesToSuppliersVch = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvancesToStaffVch = New System.Windows.Forms.CheckBox()
        Me.Chk_AdvancesFromCustomersVch = New System.Windows.Forms.CheckBox()
        Me.Chk_PeriodicPaymentsAndReceiptsVch = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssetsSoldDuringYearVch = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_SelectAll4Vchrs = New System.Windows.Forms.CheckBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DailyBreakUp = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DGV_RepeatedTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_Payables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_SummaryOfBalances, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_OverdueReceiable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Receivables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_OverduePayable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_PendingAdvances, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_FixedAssetsAnalysis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ForLS2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_PeriodicPaymentReceipt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DailyBreakUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Column35
        '
        Me.Column35.HeaderText = "Credit1"
        Me.Column35.MinimumWidth = 6
        Me.Column35.Name = "Column35"
        Me.Column35.ReadOnly = True
        Me.Column35.Width = 125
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
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Location = New System.Drawing.Point(573, 507)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 317
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Column36
        '
        Me.Column36.HeaderText = "Category2"
        Me.Column36.MinimumWidth = 6
        Me.Column36.Name = "Column36"
        Me.Column36.ReadOnly = True
        Me.Column36.Width = 125
        '
        'Column34
        '
        Me.Column34.HeaderText = "Debit1"
        Me.Column34.MinimumWidth = 6
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        Me.Column34.Width = 125
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(152, 26)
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
        Me.Rb_Custom.Location = New System.Drawing.Point(336, 26)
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
        Me.GroupBox2.Location = New System.Drawing.Point(479, 11)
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
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(11, 507)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 315
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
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
        Me.DGV_ListOfLedgers.Location = New System.Drawing.Point(204, 82)
        Me.DGV_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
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
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(5, 107)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(67, 21)
        Me.Dgv_NoRecordLedger.TabIndex = 279
        Me.Dgv_NoRecordLedger.Visible = False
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
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DisplayExtParent, Me.PrimaryGroup})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(405, 537)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(68, 21)
        Me.DGV_DisplayExt.TabIndex = 321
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
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(245, 537)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod1.TabIndex = 323
        Me.Txt_StartingPeriod1.Visible = False
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_RepeatedTransactionsAsperLedgerAcs)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_MonthwisePurchasesAsPerProductType)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_MonthwisePurchasesAsPerPurchaseType)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_MonthwiseSalesAsPerProductType)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_MonthwiseSalesAsPerSalesType)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_MonthwiseBreakupExpenseLedgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_OutstandingNetPendingReceivables)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_MonthwiseBreakupIncomeLedgers)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_OutstandingNetPendingPayables)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SummaryBalancesGroup)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_OverdueReceivables)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_OverduePayables)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(7, 145)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(344, 357)
        Me.Grp_Verf_Chrt_AC.TabIndex = 309
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "Details :"
        '
        'Chk_RepeatedTransactionsAsperLedgerAcs
        '
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.AutoSize = True
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.Location = New System.Drawing.Point(11, 299)
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.Name = "Chk_RepeatedTransactionsAsperLedgerAcs"
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.Size = New System.Drawing.Size(288, 20)
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.TabIndex = 338
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.Text = "Repeated Transactions as per Ledger A/cs"
        Me.Chk_RepeatedTransactionsAsperLedgerAcs.UseVisualStyleBackColor = True
        '
        'Chk_MonthwisePurchasesAsPerProductType
        '
        Me.Chk_MonthwisePurchasesAsPerProductType.AutoSize = True
        Me.Chk_MonthwisePurchasesAsPerProductType.Location = New System.Drawing.Point(11, 82)
        Me.Chk_MonthwisePurchasesAsPerProductType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MonthwisePurchasesAsPerProductType.Name = "Chk_MonthwisePurchasesAsPerProductType"
        Me.Chk_MonthwisePurchasesAsPerProductType.Size = New System.Drawing.Size(289, 20)
        Me.Chk_MonthwisePurchasesAsPerProductType.TabIndex = 326
        Me.Chk_MonthwisePurchasesAsPerProductType.Text = "Month-wise Purchases as Per Product Type"
        Me.Chk_MonthwisePurchasesAsPerProductType.UseVisualStyleBackColor = True
        '
        'Chk_MonthwisePurchasesAsPerPurchaseType
        '
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.AutoSize = True
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.Location = New System.Drawing.Point(11, 110)
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.Name = "Chk_MonthwisePurchasesAsPerPurchaseType"
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.Size = New System.Drawing.Size(300, 20)
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.TabIndex = 325
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.Text = "Month-wise Purchases as Per Purchase Type"
        Me.Chk_MonthwisePurchasesAsPerPurchaseType.UseVisualStyleBackColor = True
        '
        'Chk_MonthwiseSalesAsPerProductType
        '
        Me.Chk_MonthwiseSalesAsPerProductType.AutoSize = True
        Me.Chk_MonthwiseSalesAsPerProductType.Location = New System.Drawing.Point(11, 137)
        Me.Chk_MonthwiseSalesAsPerProductType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MonthwiseSalesAsPerProductType.Name = "Chk_MonthwiseSalesAsPerProductType"
        Me.Chk_MonthwiseSalesAsPerProductType.Size = New System.Drawing.Size(260, 20)
        Me.Chk_MonthwiseSalesAsPerProductType.TabIndex = 324
        Me.Chk_MonthwiseSalesAsPerProductType.Text = "Month-wise Sales as Per Product Type"
        Me.Chk_MonthwiseSalesAsPerProductType.UseVisualStyleBackColor = True
        '
        'Chk_MonthwiseSalesAsPerSalesType
        '
        Me.Chk_MonthwiseSalesAsPerSalesType.AutoSize = True
        Me.Chk_MonthwiseSalesAsPerSalesType.Location = New System.Drawing.Point(11, 164)
        Me.Chk_MonthwiseSalesAsPerSalesType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MonthwiseSalesAsPerSalesType.Name = "Chk_MonthwiseSalesAsPerSalesType"
        Me.Chk_MonthwiseSalesAsPerSalesType.Size = New System.Drawing.Size(249, 20)
        Me.Chk_MonthwiseSalesAsPerSalesType.TabIndex = 323
        Me.Chk_MonthwiseSalesAsPerSalesType.Text = "Month-wise Sales as Per Sales Type"
        Me.Chk_MonthwiseSalesAsPerSalesType.UseVisualStyleBackColor = True
        '
        'Chk_MonthwiseBreakupExpenseLedgers
        '
        Me.Chk_MonthwiseBreakupExpenseLedgers.AutoSize = True
        Me.Chk_MonthwiseBreakupExpenseLedgers.Location = New System.Drawing.Point(11, 28)
        Me.Chk_MonthwiseBreakupExpenseLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MonthwiseBreakupExpenseLedgers.Name = "Chk_MonthwiseBreakupExpenseLedgers"
        Me.Chk_MonthwiseBreakupExpenseLedgers.Size = New System.Drawing.Size(276, 20)
        Me.Chk_MonthwiseBreakupExpenseLedgers.TabIndex = 328
        Me.Chk_MonthwiseBreakupExpenseLedgers.Text = "Month-wise Break up of Expense Ledgers"
        Me.Chk_MonthwiseBreakupExpenseLedgers.UseVisualStyleBackColor = True
        '
        'Chk_OutstandingNetPendingReceivables
        '
        Me.Chk_OutstandingNetPendingReceivables.AutoSize = True
        Me.Chk_OutstandingNetPendingReceivables.Location = New System.Drawing.Point(11, 218)
        Me.Chk_OutstandingNetPendingReceivables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OutstandingNetPendingReceivables.Name = "Chk_OutstandingNetPendingReceivables"
        Me.Chk_OutstandingNetPendingReceivables.Size = New System.Drawing.Size(260, 20)
        Me.Chk_OutstandingNetPendingReceivables.TabIndex = 336
        Me.Chk_OutstandingNetPendingReceivables.Text = "Outstanding: Net Pending Receivables"
        Me.Chk_OutstandingNetPendingReceivables.UseVisualStyleBackColor = True
        '
        'Chk_MonthwiseBreakupIncomeLedgers
        '
        Me.Chk_MonthwiseBreakupIncomeLedgers.AutoSize = True
        Me.Chk_MonthwiseBreakupIncomeLedgers.Location = New System.Drawing.Point(11, 55)
        Me.Chk_MonthwiseBreakupIncomeLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MonthwiseBreakupIncomeLedgers.Name = "Chk_MonthwiseBreakupIncomeLedgers"
        Me.Chk_MonthwiseBreakupIncomeLedgers.Size = New System.Drawing.Size(264, 20)
        Me.Chk_MonthwiseBreakupIncomeLedgers.TabIndex = 327
        Me.Chk_MonthwiseBreakupIncomeLedgers.Text = "Month-wise Breakup of Income Ledgers"
        Me.Chk_MonthwiseBreakupIncomeLedgers.UseVisualStyleBackColor = True
        '
        'Chk_OutstandingNetPendingPayables
        '
        Me.Chk_OutstandingNetPendingPayables.AutoSize = True
        Me.Chk_OutstandingNetPendingPayables.Location = New System.Drawing.Point(11, 191)
        Me.Chk_OutstandingNetPendingPayables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OutstandingNetPendingPayables.Name = "Chk_OutstandingNetPendingPayables"
        Me.Chk_OutstandingNetPendingPayables.Size = New System.Drawing.Size(241, 20)
        Me.Chk_OutstandingNetPendingPayables.TabIndex = 334
        Me.Chk_OutstandingNetPendingPayables.Text = "Outstanding: Net Pending Payables"
        Me.Chk_OutstandingNetPendingPayables.UseVisualStyleBackColor = True
        '
        'Chk_SummaryBalancesGroup
        '
        Me.Chk_SummaryBalancesGroup.AutoSize = True
        Me.Chk_SummaryBalancesGroup.Location = New System.Drawing.Point(11, 326)
        Me.Chk_SummaryBalancesGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SummaryBalancesGroup.Name = "Chk_SummaryBalancesGroup"
        Me.Chk_SummaryBalancesGroup.Size = New System.Drawing.Size(241, 20)
        Me.Chk_SummaryBalancesGroup.TabIndex = 318
        Me.Chk_SummaryBalancesGroup.Text = "Summary of Balances as per Group"
        Me.Chk_SummaryBalancesGroup.UseVisualStyleBackColor = True
        '
        'Chk_OverdueReceivables
        '
        Me.Chk_OverdueReceivables.AutoSize = True
        Me.Chk_OverdueReceivables.Location = New System.Drawing.Point(11, 272)
        Me.Chk_OverdueReceivables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OverdueReceivables.Name = "Chk_OverdueReceivables"
        Me.Chk_OverdueReceivables.Size = New System.Drawing.Size(161, 20)
        Me.Chk_OverdueReceivables.TabIndex = 335
        Me.Chk_OverdueReceivables.Text = "Overdue Receivables"
        Me.Chk_OverdueReceivables.UseVisualStyleBackColor = True
        '
        'Chk_OverduePayables
        '
        Me.Chk_OverduePayables.AutoSize = True
        Me.Chk_OverduePayables.Location = New System.Drawing.Point(11, 245)
        Me.Chk_OverduePayables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OverduePayables.Name = "Chk_OverduePayables"
        Me.Chk_OverduePayables.Size = New System.Drawing.Size(142, 20)
        Me.Chk_OverduePayables.TabIndex = 333
        Me.Chk_OverduePayables.Text = "Overdue Payables"
        Me.Chk_OverduePayables.UseVisualStyleBackColor = True
        '
        'DGV_RepeatedTrans
        '
        Me.DGV_RepeatedTrans.AllowUserToAddRows = False
        Me.DGV_RepeatedTrans.AllowUserToDeleteRows = False
        Me.DGV_RepeatedTrans.BackgroundColor = System.Drawing.Color.White
        Me.DGV_RepeatedTrans.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_RepeatedTrans.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn71, Me.DataGridViewTextBoxColumn72, Me.DataGridViewTextBoxColumn73, Me.Column4})
        Me.DGV_RepeatedTrans.Location = New System.Drawing.Point(72, 25)
        Me.DGV_RepeatedTrans.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_RepeatedTrans.Name = "DGV_RepeatedTrans"
        Me.DGV_RepeatedTrans.ReadOnly = True
        Me.DGV_RepeatedTrans.RowHeadersWidth = 51
        Me.DGV_RepeatedTrans.Size = New System.Drawing.Size(68, 21)
        Me.DGV_RepeatedTrans.TabIndex = 339
        Me.DGV_RepeatedTrans.Visible = False
        '
        'DataGridViewTextBoxColumn71
        '
        Me.DataGridViewTextBoxColumn71.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn71.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71"
        Me.DataGridViewTextBoxColumn71.ReadOnly = True
        Me.DataGridViewTextBoxColumn71.Width = 125
        '
        'DataGridViewTextBoxColumn72
        '
        Me.DataGridViewTextBoxColumn72.HeaderText = "Primary Group"
        Me.DataGridViewTextBoxColumn72.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72"
        Me.DataGridViewTextBoxColumn72.ReadOnly = True
        Me.DataGridViewTextBoxColumn72.Width = 350
        '
        'DataGridViewTextBoxColumn73
        '
        Me.DataGridViewTextBoxColumn73.HeaderText = "Amount"
        Me.DataGridViewTextBoxColumn73.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn73.ReadOnly = True
        Me.DataGridViewTextBoxColumn73.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "NoOfVouchers"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Chk_PeriodicPaymentsAndReceipts
        '
        Me.Chk_PeriodicPaymentsAndReceipts.AutoSize = True
        Me.Chk_PeriodicPaymentsAndReceipts.Location = New System.Drawing.Point(16, 28)
        Me.Chk_PeriodicPaymentsAndReceipts.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PeriodicPaymentsAndReceipts.Name = "Chk_PeriodicPaymentsAndReceipts"
        Me.Chk_PeriodicPaymentsAndReceipts.Size = New System.Drawing.Size(211, 20)
        Me.Chk_PeriodicPaymentsAndReceipts.TabIndex = 337
        Me.Chk_PeriodicPaymentsAndReceipts.Text = "Periodic Payments && Receipts"
        Me.Chk_PeriodicPaymentsAndReceipts.UseVisualStyleBackColor = True
        '
        'Chk_TransInterestAndLatefees
        '
        Me.Chk_TransInterestAndLatefees.AutoSize = True
        Me.Chk_TransInterestAndLatefees.Location = New System.Drawing.Point(16, 299)
        Me.Chk_TransInterestAndLatefees.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInterestAndLatefees.Name = "Chk_TransInterestAndLatefees"
        Me.Chk_TransInterestAndLatefees.Size = New System.Drawing.Size(210, 20)
        Me.Chk_TransInterestAndLatefees.TabIndex = 332
        Me.Chk_TransInterestAndLatefees.Text = "Trans. In Interest and Late fees"
        Me.Chk_TransInterestAndLatefees.UseVisualStyleBackColor = True
        '
        'Chk_TransInBadDebts
        '
        Me.Chk_TransInBadDebts.AutoSize = True
        Me.Chk_TransInBadDebts.Location = New System.Drawing.Point(16, 272)
        Me.Chk_TransInBadDebts.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInBadDebts.Name = "Chk_TransInBadDebts"
        Me.Chk_TransInBadDebts.Size = New System.Drawing.Size(147, 20)
        Me.Chk_TransInBadDebts.TabIndex = 331
        Me.Chk_TransInBadDebts.Text = "Trans. In Bad Debts"
        Me.Chk_TransInBadDebts.UseVisualStyleBackColor = True
        '
        'Chk_TransInSalaryPayable
        '
        Me.Chk_TransInSalaryPayable.AutoSize = True
        Me.Chk_TransInSalaryPayable.Location = New System.Drawing.Point(16, 326)
        Me.Chk_TransInSalaryPayable.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInSalaryPayable.Name = "Chk_TransInSalaryPayable"
        Me.Chk_TransInSalaryPayable.Size = New System.Drawing.Size(176, 20)
        Me.Chk_TransInSalaryPayable.TabIndex = 330
        Me.Chk_TransInSalaryPayable.Text = "Trans. In Salary Payable"
        Me.Chk_TransInSalaryPayable.UseVisualStyleBackColor = True
        '
        'Chk_LoansRepayments
        '
        Me.Chk_LoansRepayments.AutoSize = True
        Me.Chk_LoansRepayments.Location = New System.Drawing.Point(16, 218)
        Me.Chk_LoansRepayments.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LoansRepayments.Name = "Chk_LoansRepayments"
        Me.Chk_LoansRepayments.Size = New System.Drawing.Size(153, 20)
        Me.Chk_LoansRepayments.TabIndex = 329
        Me.Chk_LoansRepayments.Text = "Loans - Repayments"
        Me.Chk_LoansRepayments.UseVisualStyleBackColor = True
        '
        'Chk_AdvancesToStaff
        '
        Me.Chk_AdvancesToStaff.AutoSize = True
        Me.Chk_AdvancesToStaff.Location = New System.Drawing.Point(16, 82)
        Me.Chk_AdvancesToStaff.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AdvancesToStaff.Name = "Chk_AdvancesToStaff"
        Me.Chk_AdvancesToStaff.Size = New System.Drawing.Size(139, 20)
        Me.Chk_AdvancesToStaff.TabIndex = 322
        Me.Chk_AdvancesToStaff.Text = "Advances To Staff"
        Me.Chk_AdvancesToStaff.UseVisualStyleBackColor = True
        '
        'Chk_PendingAdvances
        '
        Me.Chk_PendingAdvances.AutoSize = True
        Me.Chk_PendingAdvances.Location = New System.Drawing.Point(16, 245)
        Me.Chk_PendingAdvances.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PendingAdvances.Name = "Chk_PendingAdvances"
        Me.Chk_PendingAdvances.Size = New System.Drawing.Size(143, 20)
        Me.Chk_PendingAdvances.TabIndex = 321
        Me.Chk_PendingAdvances.Text = "Pending Advances"
        Me.Chk_PendingAdvances.UseVisualStyleBackColor = True
        '
        'Chk_AdvancesToSuppliers
        '
        Me.Chk_AdvancesToSuppliers.AutoSize = True
        Me.Chk_AdvancesToSuppliers.Location = New System.Drawing.Point(16, 110)
        Me.Chk_AdvancesToSuppliers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AdvancesToSuppliers.Name = "Chk_AdvancesToSuppliers"
        Me.Chk_AdvancesToSuppliers.Size = New System.Drawing.Size(170, 20)
        Me.Chk_AdvancesToSuppliers.TabIndex = 320
        Me.Chk_AdvancesToSuppliers.Text = "Advances To Suppliers"
        Me.Chk_AdvancesToSuppliers.UseVisualStyleBackColor = True
        '
        'Chk_AdvancesFromCustomers
        '
        Me.Chk_AdvancesFromCustomers.AutoSize = True
        Me.Chk_AdvancesFromCustomers.Location = New System.Drawing.Point(16, 55)
        Me.Chk_AdvancesFromCustomers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AdvancesFromCustomers.Name = "Chk_AdvancesFromCustomers"
        Me.Chk_AdvancesFromCustomers.Size = New System.Drawing.Size(191, 20)
        Me.Chk_AdvancesFromCustomers.TabIndex = 319
        Me.Chk_AdvancesFromCustomers.Text = "Advances From Customers"
        Me.Chk_AdvancesFromCustomers.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetAnalysis
        '
        Me.Chk_FixedAssetAnalysis.AutoSize = True
        Me.Chk_FixedAssetAnalysis.Location = New System.Drawing.Point(16, 164)
        Me.Chk_FixedAssetAnalysis.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetAnalysis.Name = "Chk_FixedAssetAnalysis"
        Me.Chk_FixedAssetAnalysis.Size = New System.Drawing.Size(153, 20)
        Me.Chk_FixedAssetAnalysis.TabIndex = 317
        Me.Chk_FixedAssetAnalysis.Text = "Fixed Asset Analysis"
        Me.Chk_FixedAssetAnalysis.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsSoldDuringYear
        '
        Me.Chk_FixedAssetsSoldDuringYear.AutoSize = True
        Me.Chk_FixedAssetsSoldDuringYear.Location = New System.Drawing.Point(16, 191)
        Me.Chk_FixedAssetsSoldDuringYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetsSoldDuringYear.Name = "Chk_FixedAssetsSoldDuringYear"
        Me.Chk_FixedAssetsSoldDuringYear.Size = New System.Drawing.Size(239, 20)
        Me.Chk_FixedAssetsSoldDuringYear.TabIndex = 316
        Me.Chk_FixedAssetsSoldDuringYear.Text = "Fixed Assets - Sold During the Year"
        Me.Chk_FixedAssetsSoldDuringYear.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetAdditionsDuringYear
        '
        Me.Chk_FixedAssetAdditionsDuringYear.AutoSize = True
        Me.Chk_FixedAssetAdditionsDuringYear.Location = New System.Drawing.Point(16, 137)
        Me.Chk_FixedAssetAdditionsDuringYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetAdditionsDuringYear.Name = "Chk_FixedAssetAdditionsDuringYear"
        Me.Chk_FixedAssetAdditionsDuringYear.Size = New System.Drawing.Size(239, 20)
        Me.Chk_FixedAssetAdditionsDuringYear.TabIndex = 315
        Me.Chk_FixedAssetAdditionsDuringYear.Text = "Fixed Asset - Additions During Year"
        Me.Chk_FixedAssetAdditionsDuringYear.UseVisualStyleBackColor = True
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(243, 510)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 24)
        Me.RTxt_XML.TabIndex = 325
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(665, 507)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 318
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(337, 537)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(59, 21)
        Me.Chk_SelectLedger.TabIndex = 320
        Me.Chk_SelectLedger.Visible = False
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(300, 537)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(59, 21)
        Me.Chk_ListOfLedgers.TabIndex = 322
        Me.Chk_ListOfLedgers.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(227, 537)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_EndingPeriod1.TabIndex = 324
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(115, 534)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 316
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(301, 511)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(56, 20)
        Me.lb_ArrangeSheets.TabIndex = 319
        Me.lb_ArrangeSheets.Visible = False
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 534)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 312
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(688, 534)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 311
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(580, 534)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 31)
        Me.Btn_OK.TabIndex = 310
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.DGV_RepeatedTrans)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.DGV_Payables)
        Me.GroupBox1.Controls.Add(Me.DGV_SummaryOfBalances)
        Me.GroupBox1.Controls.Add(Me.DGV_OverdueReceiable)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(783, 68)
        Me.GroupBox1.TabIndex = 314
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'DGV_Payables
        '
        Me.DGV_Payables.AllowUserToAddRows = False
        Me.DGV_Payables.AllowUserToDeleteRows = False
        Me.DGV_Payables.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Payables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Payables.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn65, Me.DataGridViewTextBoxColumn66})
        Me.DGV_Payables.GridColor = System.Drawing.Color.Gray
        Me.DGV_Payables.Location = New System.Drawing.Point(5, 42)
        Me.DGV_Payables.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Payables.Name = "DGV_Payables"
        Me.DGV_Payables.ReadOnly = True
        Me.DGV_Payables.RowHeadersWidth = 51
        Me.DGV_Payables.Size = New System.Drawing.Size(68, 21)
        Me.DGV_Payables.TabIndex = 339
        Me.DGV_Payables.Visible = False
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "AccName"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Group Name"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'DataGridViewTextBoxColumn65
        '
        Me.DataGridViewTextBoxColumn65.HeaderText = "Pending Bills"
        Me.DataGridViewTextBoxColumn65.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn65.ReadOnly = True
        Me.DataGridViewTextBoxColumn65.Width = 125
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "Vouchers"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'DGV_SummaryOfBalances
        '
        Me.DGV_SummaryOfBalances.AllowUserToAddRows = False
        Me.DGV_SummaryOfBalances.AllowUserToDeleteRows = False
        Me.DGV_SummaryOfBalances.BackgroundColor = System.Drawing.Color.White
        Me.DGV_SummaryOfBalances.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SummaryOfBalances.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParentName, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.Debit, Me.Credit, Me.DataGridViewTextBoxColumn19})
        Me.DGV_SummaryOfBalances.GridColor = System.Drawing.Color.Gray
        Me.DGV_SummaryOfBalances.Location = New System.Drawing.Point(5, 25)
        Me.DGV_SummaryOfBalances.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_SummaryOfBalances.Name = "DGV_SummaryOfBalances"
        Me.DGV_SummaryOfBalances.ReadOnly = True
        Me.DGV_SummaryOfBalances.RowHeadersWidth = 51
        Me.DGV_SummaryOfBalances.Size = New System.Drawing.Size(68, 21)
        Me.DGV_SummaryOfBalances.TabIndex = 339
        Me.DGV_SummaryOfBalances.Visible = False
        '
        'ParentName
        '
        Me.ParentName.HeaderText = "AccName"
        Me.ParentName.MinimumWidth = 6
        Me.ParentName.Name = "ParentName"
        Me.ParentName.ReadOnly = True
        Me.ParentName.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Op Bal Debit"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 125
        '
        'Debit
        '
        Me.Debit.HeaderText = "Tr Credit"
        Me.Debit.MinimumWidth = 6
        Me.Debit.Name = "Debit"
        Me.Debit.ReadOnly = True
        Me.Debit.Width = 125
        '
        'Credit
        '
        Me.Credit.HeaderText = "Cls Bal Debit"
        Me.Credit.MinimumWidth = 6
        Me.Credit.Name = "Credit"
        Me.Credit.ReadOnly = True
        Me.Credit.Width = 125
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Cls Bal Credit"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 125
        '
        'DGV_OverdueReceiable
        '
        Me.DGV_OverdueReceiable.AllowUserToAddRows = False
        Me.DGV_OverdueReceiable.AllowUserToDeleteRows = False
        Me.DGV_OverdueReceiable.BackgroundColor = System.Drawing.Color.White
        Me.DGV_OverdueReceiable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_OverdueReceiable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50, Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52})
        Me.DGV_OverdueReceiable.GridColor = System.Drawing.Color.Gray
        Me.DGV_OverdueReceiable.Location = New System.Drawing.Point(72, 42)
        Me.DGV_OverdueReceiable.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_OverdueReceiable.Name = "DGV_OverdueReceiable"
        Me.DGV_OverdueReceiable.ReadOnly = True
        Me.DGV_OverdueReceiable.RowHeadersWidth = 51
        Me.DGV_OverdueReceiable.Size = New System.Drawing.Size(68, 21)
        Me.DGV_OverdueReceiable.TabIndex = 339
        Me.DGV_OverdueReceiable.Visible = False
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Ref_No"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Party_Name"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 125
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Opening_Amount"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "Pending_Amount"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Due_On"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "OverdueByDays"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 125
        '
        'DGV_Receivables
        '
        Me.DGV_Receivables.AllowUserToAddRows = False
        Me.DGV_Receivables.AllowUserToDeleteRows = False
        Me.DGV_Receivables.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Receivables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Receivables.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn67, Me.GroupName, Me.DataGridViewTextBoxColumn68, Me.DataGridViewTextBoxColumn69, Me.DataGridViewTextBoxColumn70})
        Me.DGV_Receivables.GridColor = System.Drawing.Color.Gray
        Me.DGV_Receivables.Location = New System.Drawing.Point(123, 107)
        Me.DGV_Receivables.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Receivables.Name = "DGV_Receivables"
        Me.DGV_Receivables.ReadOnly = True
        Me.DGV_Receivables.RowHeadersWidth = 51
        Me.DGV_Receivables.Size = New System.Drawing.Size(68, 21)
        Me.DGV_Receivables.TabIndex = 340
        Me.DGV_Receivables.Visible = False
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "AccName"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.ReadOnly = True
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'GroupName
        '
        Me.GroupName.HeaderText = "Group Name"
        Me.GroupName.MinimumWidth = 6
        Me.GroupName.Name = "GroupName"
        Me.GroupName.ReadOnly = True
        Me.GroupName.Width = 125
        '
        'DataGridViewTextBoxColumn68
        '
        Me.DataGridViewTextBoxColumn68.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn68.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn68.ReadOnly = True
        Me.DataGridViewTextBoxColumn68.Width = 125
        '
        'DataGridViewTextBoxColumn69
        '
        Me.DataGridViewTextBoxColumn69.HeaderText = "Pending Bills"
        Me.DataGridViewTextBoxColumn69.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69"
        Me.DataGridViewTextBoxColumn69.ReadOnly = True
        Me.DataGridViewTextBoxColumn69.Width = 125
        '
        'DataGridViewTextBoxColumn70
        '
        Me.DataGridViewTextBoxColumn70.HeaderText = "Voucher"
        Me.DataGridViewTextBoxColumn70.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn70.ReadOnly = True
        Me.DataGridViewTextBoxColumn70.Width = 125
        '
        'DGV_OverduePayable
        '
        Me.DGV_OverduePayable.AllowUserToAddRows = False
        Me.DGV_OverduePayable.AllowUserToDeleteRows = False
        Me.DGV_OverduePayable.BackgroundColor = System.Drawing.Color.White
        Me.DGV_OverduePayable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_OverduePayable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31})
        Me.DGV_OverduePayable.GridColor = System.Drawing.Color.Gray
        Me.DGV_OverduePayable.Location = New System.Drawing.Point(123, 127)
        Me.DGV_OverduePayable.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_OverduePayable.Name = "DGV_OverduePayable"
        Me.DGV_OverduePayable.ReadOnly = True
        Me.DGV_OverduePayable.RowHeadersWidth = 51
        Me.DGV_OverduePayable.Size = New System.Drawing.Size(68, 21)
        Me.DGV_OverduePayable.TabIndex = 340
        Me.DGV_OverduePayable.Visible = False
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Ref_No"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Party_Name"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 125
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Opening_Amount"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Pending_Amount"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Due_On"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "OverdueByDays"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'DGV_PendingAdvances
        '
        Me.DGV_PendingAdvances.AllowUserToAddRows = False
        Me.DGV_PendingAdvances.AllowUserToDeleteRows = False
        Me.DGV_PendingAdvances.BackgroundColor = System.Drawing.Color.White
        Me.DGV_PendingAdvances.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_PendingAdvances.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.TransCr, Me.DataGridViewTextBoxColumn24, Me.Column3})
        Me.DGV_PendingAdvances.GridColor = System.Drawing.Color.Gray
        Me.DGV_PendingAdvances.Location = New System.Drawing.Point(460, 537)
        Me.DGV_PendingAdvances.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_PendingAdvances.Name = "DGV_PendingAdvances"
        Me.DGV_PendingAdvances.ReadOnly = True
        Me.DGV_PendingAdvances.RowHeadersWidth = 51
        Me.DGV_PendingAdvances.Size = New System.Drawing.Size(68, 21)
        Me.DGV_PendingAdvances.TabIndex = 339
        Me.DGV_PendingAdvances.Visible = False
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "OpBal Dr"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 125
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "OpBal Cr"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 125
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Trans Dr"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'TransCr
        '
        Me.TransCr.HeaderText = "Trans Cr"
        Me.TransCr.MinimumWidth = 6
        Me.TransCr.Name = "TransCr"
        Me.TransCr.ReadOnly = True
        Me.TransCr.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "ClsBal Dr"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "ClsBal Cr"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'DGV_FixedAssetsAnalysis
        '
        Me.DGV_FixedAssetsAnalysis.AllowUserToAddRows = False
        Me.DGV_FixedAssetsAnalysis.AllowUserToDeleteRows = False
        Me.DGV_FixedAssetsAnalysis.BackgroundColor = System.Drawing.Color.White
        Me.DGV_FixedAssetsAnalysis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_FixedAssetsAnalysis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.Deletion, Me.ClBal, Me.Column1, Me.DataGridViewTextBoxColumn15})
        Me.DGV_FixedAssetsAnalysis.GridColor = System.Drawing.Color.Gray
        Me.DGV_FixedAssetsAnalysis.Location = New System.Drawing.Point(189, 107)
        Me.DGV_FixedAssetsAnalysis.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_FixedAssetsAnalysis.Name = "DGV_FixedAssetsAnalysis"
        Me.DGV_FixedAssetsAnalysis.ReadOnly = True
        Me.DGV_FixedAssetsAnalysis.RowHeadersWidth = 51
        Me.DGV_FixedAssetsAnalysis.Size = New System.Drawing.Size(68, 21)
        Me.DGV_FixedAssetsAnalysis.TabIndex = 339
        Me.DGV_FixedAssetsAnalysis.Visible = False
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Name"
        Me.Col_Date.MinimumWidth = 6
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        Me.Col_Date.Width = 125
        '
        'Col_LedgerName
        '
        Me.Col_LedgerName.HeaderText = "No.of Days_LessThan_180"
        Me.Col_LedgerName.MinimumWidth = 6
        Me.Col_LedgerName.Name = "Col_LedgerName"
        Me.Col_LedgerName.ReadOnly = True
        Me.Col_LedgerName.Width = 125
        '
        'Col_VchType
        '
        Me.Col_VchType.HeaderText = "No.of Days_Greater_Than_180"
        Me.Col_VchType.MinimumWidth = 6
        Me.Col_VchType.Name = "Col_VchType"
        Me.Col_VchType.ReadOnly = True
        Me.Col_VchType.Width = 125
        '
        'Deletion
        '
        Me.Deletion.HeaderText = "Op Bal"
        Me.Deletion.MinimumWidth = 6
        Me.Deletion.Name = "Deletion"
        Me.Deletion.ReadOnly = True
        Me.Deletion.Width = 125
        '
        'ClBal
        '
        Me.ClBal.HeaderText = "Additions"
        Me.ClBal.MinimumWidth = 6
        Me.ClBal.Name = "ClBal"
        Me.ClBal.ReadOnly = True
        Me.ClBal.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "Deletions"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Cls Bal"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ExtractMonthly.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn101, Me.Perc_Credit, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(5, 82)
        Me.DGV_ExtractMonthly.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.ReadOnly = True
        Me.DGV_ExtractMonthly.RowHeadersWidth = 51
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(68, 22)
        Me.DGV_ExtractMonthly.TabIndex = 339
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
        'DGV_ForLS2
        '
        Me.DGV_ForLS2.AllowUserToAddRows = False
        Me.DGV_ForLS2.AllowUserToDeleteRows = False
        Me.DGV_ForLS2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_ForLS2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ForLS2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14})
        Me.DGV_ForLS2.Location = New System.Drawing.Point(72, 82)
        Me.DGV_ForLS2.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_ForLS2.Name = "DGV_ForLS2"
        Me.DGV_ForLS2.ReadOnly = True
        Me.DGV_ForLS2.RowHeadersWidth = 51
        Me.DGV_ForLS2.Size = New System.Drawing.Size(68, 22)
        Me.DGV_ForLS2.TabIndex = 339
        Me.DGV_ForLS2.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 350
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 150
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6})
        Me.DGV_Display.Location = New System.Drawing.Point(139, 82)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(67, 21)
        Me.DGV_Display.TabIndex = 275
        Me.DGV_Display.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(136, 507)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 313
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'DGV_PeriodicPaymentReceipt
        '
        Me.DGV_PeriodicPaymentReceipt.AllowUserToAddRows = False
        Me.DGV_PeriodicPaymentReceipt.AllowUserToDeleteRows = False
        Me.DGV_PeriodicPaymentReceipt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_PeriodicPaymentReceipt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_PeriodicPaymentReceipt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.Perc})
        Me.DGV_PeriodicPaymentReceipt.GridColor = System.Drawing.Color.Gray
        Me.DGV_PeriodicPaymentReceipt.Location = New System.Drawing.Point(189, 127)
        Me.DGV_PeriodicPaymentReceipt.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_PeriodicPaymentReceipt.Name = "DGV_PeriodicPaymentReceipt"
        Me.DGV_PeriodicPaymentReceipt.ReadOnly = True
        Me.DGV_PeriodicPaymentReceipt.RowHeadersWidth = 51
        Me.DGV_PeriodicPaymentReceipt.Size = New System.Drawing.Size(68, 21)
        Me.DGV_PeriodicPaymentReceipt.TabIndex = 340
        Me.DGV_PeriodicPaymentReceipt.Visible = False
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 125
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Total Amount"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 125
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "Total Voucher"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 125
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Amount"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 125
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "Percentage"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 125
        '
        'Perc
        '
        Me.Perc.HeaderText = "Total Variance"
        Me.Perc.MinimumWidth = 6
        Me.Perc.Name = "Perc"
        Me.Perc.ReadOnly = True
        Me.Perc.Width = 125
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Rb_DailyBreakup)
        Me.GroupBox3.Controls.Add(Me.Rb_Ledgers)
        Me.GroupBox3.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox3.Location = New System.Drawing.Point(355, 82)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(433, 54)
        Me.GroupBox3.TabIndex = 341
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Vouchers / Balances :"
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
        Me.Rb_DailyBreakup.Location = New System.Drawing.Point(268, 22)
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
        Me.Rb_Ledgers.Location = New System.Drawing.Point(140, 22)
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4)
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
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.Text = "Trans Vchrs"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_TransInSalaryPayableVch)
        Me.GroupBox4.Controls.Add(Me.Chk_TransInterestAndLatefeesVch)
        Me.GroupBox4.Controls.Add(Me.Chk_TransInBadDebtsVch)
        Me.GroupBox4.Controls.Add(Me.Chk_PendingAdvancesVch)
        Me.GroupBox4.Controls.Add(Me.Chk_LoansRepaymentsVch)
        Me.GroupBox4.Controls.Add(Me.Chk_FixedAssetAnalysisVch)
        Me.GroupBox4.Controls.Add(Me.Chk_FixedAssetAdditionsDuringYearVch)
        Me.GroupBox4.Controls.Add(Me.Chk_AdvancesToSuppliersVch)
        Me.GroupBox4.Controls.Add(Me.Chk_AdvancesToStaffVch)
        Me.GroupBox4.Controls.Add(Me.Chk_AdvancesFromCustomersVch)
        Me.GroupBox4.Controls.Add(Me.Chk_PeriodicPaymentsAndReceiptsVch)
        Me.GroupBox4.Controls.Add(Me.Chk_FixedAssetsSoldDuringYearVch)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Chk_PeriodicPaymentsAndReceipts)
        Me.GroupBox4.Controls.Add(Me.Chk_AdvancesFromCustomers)
        Me.GroupBox4.Controls.Add(Me.Chk_AdvancesToStaff)
        Me.GroupBox4.Controls.Add(Me.Chk_PendingAdvances)
        Me.GroupBox4.Controls.Add(Me.Chk_AdvancesToSuppliers)
        Me.GroupBox4.Controls.Add(Me.Chk_FixedAssetAdditionsDuringYear)
        Me.GroupBox4.Controls.Add(Me.Chk_FixedAssetAnalysis)
        Me.GroupBox4.Controls.Add(Me.Chk_TransInterestAndLatefees)
        Me.GroupBox4.Controls.Add(Me.Chk_FixedAssetsSoldDuringYear)
        Me.GroupBox4.Controls.Add(Me.Chk_TransInSalaryPayable)
        Me.GroupBox4.Controls.Add(Me.Chk_LoansRepayments)
        Me.GroupBox4.Controls.Add(Me.Chk_TransInBadDebts)
        Me.GroupBox4.Location = New System.Drawing.Point(355, 145)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(433, 357)
        Me.GroupBox4.TabIndex = 342
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "List Of Ledgers :"
        '
        'Chk_TransInSalaryPayableVch
        '
        Me.Chk_TransInSalaryPayableVch.AutoSize = True
        Me.Chk_TransInSalaryPayableVch.Enabled = False
        Me.Chk_TransInSalaryPayableVch.Location = New System.Drawing.Point(319, 326)
        Me.Chk_TransInSalaryPayableVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInSalaryPayableVch.Name = "Chk_TransInSalaryPayableVch"
        Me.Chk_TransInSalaryPayableVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInSalaryPayableVch.TabIndex = 350
        Me.Chk_TransInSalaryPayableVch.Text = "Vouchers"
        Me.Chk_TransInSalaryPayableVch.UseVisualStyleBackColor = True
        '
        'Chk_TransInterestAndLatefeesVch
        '
        Me.Chk_TransInterestAndLatefeesVch.AutoSize = True
        Me.Chk_TransInterestAndLatefeesVch.Enabled = False
        Me.Chk_TransInterestAndLatefeesVch.Location = New System.Drawing.Point(319, 299)
        Me.Chk_TransInterestAndLatefeesVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInterestAndLatefeesVch.Name = "Chk_TransInterestAndLatefeesVch"
        Me.Chk_TransInterestAndLatefeesVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInterestAndLatefeesVch.TabIndex = 349
        Me.Chk_TransInterestAndLatefeesVch.Text = "Vouchers"
        Me.Chk_TransInterestAndLatefeesVch.UseVisualStyleBackColor = True
        '
        'Chk_TransInBadDebtsVch
        '
        Me.Chk_TransInBadDebtsVch.AutoSize = True
        Me.Chk_TransInBadDebtsVch.Enabled = False
        Me.Chk_TransInBadDebtsVch.Location = New System.Drawing.Point(319, 272)
        Me.Chk_TransInBadDebtsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TransInBadDebtsVch.Name = "Chk_TransInBadDebtsVch"
        Me.Chk_TransInBadDebtsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_TransInBadDebtsVch.TabIndex = 348
        Me.Chk_TransInBadDebtsVch.Text = "Vouchers"
        Me.Chk_TransInBadDebtsVch.UseVisualStyleBackColor = True
        '
        'Chk_PendingAdvancesVch
        '
        Me.Chk_PendingAdvancesVch.AutoSize = True
        Me.Chk_PendingAdvancesVch.Enabled = False
        Me.Chk_PendingAdvancesVch.Location = New System.Drawing.Point(319, 245)
        Me.Chk_PendingAdvancesVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PendingAdvancesVch.Name = "Chk_PendingAdvancesVch"
        Me.Chk_PendingAdvancesVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_PendingAdvancesVch.TabIndex = 347
        Me.Chk_PendingAdvancesVch.Text = "Vouchers"
        Me.Chk_PendingAdvancesVch.UseVisualStyleBackColor = True
        '
        'Chk_LoansRepaymentsVch
        '
        Me.Chk_LoansRepaymentsVch.AutoSize = True
        Me.Chk_LoansRepaymentsVch.Enabled = False
        Me.Chk_LoansRepaymentsVch.Location = New System.Drawing.Point(319, 218)
        Me.Chk_LoansRepaymentsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LoansRepaymentsVch.Name = "Chk_LoansRepaymentsVch"
        Me.Chk_LoansRepaymentsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_LoansRepaymentsVch.TabIndex = 346
        Me.Chk_LoansRepaymentsVch.Text = "Vouchers"
        Me.Chk_LoansRepaymentsVch.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetAnalysisVch
        '
        Me.Chk_FixedAssetAnalysisVch.AutoSize = True
        Me.Chk_FixedAssetAnalysisVch.Enabled = False
        Me.Chk_FixedAssetAnalysisVch.Location = New System.Drawing.Point(319, 164)
        Me.Chk_FixedAssetAnalysisVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetAnalysisVch.Name = "Chk_FixedAssetAnalysisVch"
        Me.Chk_FixedAssetAnalysisVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_FixedAssetAnalysisVch.TabIndex = 345
        Me.Chk_FixedAssetAnalysisVch.Text = "Vouchers"
        Me.Chk_FixedAssetAnalysisVch.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetAdditionsDuringYearVch
        '
        Me.Chk_FixedAssetAdditionsDuringYearVch.AutoSize = True
        Me.Chk_FixedAssetAdditionsDuringYearVch.Enabled = False
        Me.Chk_FixedAssetAdditionsDuringYearVch.Location = New System.Drawing.Point(319, 137)
        Me.Chk_FixedAssetAdditionsDuringYearVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetAdditionsDuringYearVch.Name = "Chk_FixedAssetAdditionsDuringYearVch"
        Me.Chk_FixedAssetAdditionsDuringYearVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_FixedAssetAdditionsDuringYearVch.TabIndex = 344
        Me.Chk_FixedAssetAdditionsDuringYearVch.Text = "Vouchers"
        Me.Chk_FixedAssetAdditionsDuringYearVch.UseVisualStyleBackColor = True
        '
        'Chk_AdvancesToSuppliersVch
        '
        Me.Chk_AdvancesToSuppliersVch.AutoSize = True
        Me.Chk_AdvancesToSuppliersVch.Enabled = False
        Me.Chk_AdvancesToSuppliersVch.Location = New System.Drawing.Point(319, 110)
        Me.Chk_AdvancesToSuppliersVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AdvancesToSuppliersVch.Name = "Chk_AdvancesToSuppliersVch"
        Me.Chk_AdvancesToSuppliersVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_AdvancesToSuppliersVch.TabIndex = 343
        Me.Chk_AdvancesToSuppliersVch.Text = "Vouchers"
        Me.Chk_AdvancesToSuppliersVch.UseVisualStyleBackColor = True
        '
        'Chk_AdvancesToStaffVch
        '
        Me.Chk_AdvancesToStaffVch.AutoSize = True
        Me.Chk_AdvancesToStaffVch.Enabled = False
        Me.Chk_AdvancesToStaffVch.Location = New System.Drawing.Point(319, 82)
        Me.Chk_AdvancesToStaffVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AdvancesToStaffVch.Name = "Chk_AdvancesToStaffVch"
        Me.Chk_AdvancesToStaffVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_AdvancesToStaffVch.TabIndex = 342
        Me.Chk_AdvancesToStaffVch.Text = "Vouchers"
        Me.Chk_AdvancesToStaffVch.UseVisualStyleBackColor = True
        '
        'Chk_AdvancesFromCustomersVch
        '
        Me.Chk_AdvancesFromCustomersVch.AutoSize = True
        Me.Chk_AdvancesFromCustomersVch.Enabled = False
        Me.Chk_AdvancesFromCustomersVch.Location = New System.Drawing.Point(319, 55)
        Me.Chk_AdvancesFromCustomersVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AdvancesFromCustomersVch.Name = "Chk_AdvancesFromCustomersVch"
        Me.Chk_AdvancesFromCustomersVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_AdvancesFromCustomersVch.TabIndex = 341
        Me.Chk_AdvancesFromCustomersVch.Text = "Vouchers"
        Me.Chk_AdvancesFromCustomersVch.UseVisualStyleBackColor = True
        '
        'Chk_PeriodicPaymentsAndReceiptsVch
        '
        Me.Chk_PeriodicPaymentsAndReceiptsVch.AutoSize = True
        Me.Chk_PeriodicPaymentsAndReceiptsVch.Enabled = False
        Me.Chk_PeriodicPaymentsAndReceiptsVch.Location = New System.Drawing.Point(319, 28)
        Me.Chk_PeriodicPaymentsAndReceiptsVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PeriodicPaymentsAndReceiptsVch.Name = "Chk_PeriodicPaymentsAndReceiptsVch"
        Me.Chk_PeriodicPaymentsAndReceiptsVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_PeriodicPaymentsAndReceiptsVch.TabIndex = 340
        Me.Chk_PeriodicPaymentsAndReceiptsVch.Text = "Vouchers"
        Me.Chk_PeriodicPaymentsAndReceiptsVch.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssetsSoldDuringYearVch
        '
        Me.Chk_FixedAssetsSoldDuringYearVch.AutoSize = True
        Me.Chk_FixedAssetsSoldDuringYearVch.Enabled = False
        Me.Chk_FixedAssetsSoldDuringYearVch.Location = New System.Drawing.Point(319, 191)
        Me.Chk_FixedAssetsSoldDuringYearVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssetsSoldDuringYearVch.Name = "Chk_FixedAssetsSoldDuringYearVch"
        Me.Chk_FixedAssetsSoldDuringYearVch.Size = New System.Drawing.Size(86, 20)
        Me.Chk_FixedAssetsSoldDuringYearVch.TabIndex = 339
        Me.Chk_FixedAssetsSoldDuringYearVch.Text = "Vouchers"
        Me.Chk_FixedAssetsSoldDuringYearVch.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(328, -1)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 16)
        Me.Label3.TabIndex = 338
        Me.Label3.Text = "(Optional)"
        '
        'Chk_SelectAll4Vchrs
        '
        Me.Chk_SelectAll4Vchrs.AutoSize = True
        Me.Chk_SelectAll4Vchrs.Enabled = False
        Me.Chk_SelectAll4Vchrs.Location = New System.Drawing.Point(379, 507)
        Me.Chk_SelectAll4Vchrs.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll4Vchrs.Name = "Chk_SelectAll4Vchrs"
        Me.Chk_SelectAll4Vchrs.Size = New System.Drawing.Size(163, 20)
        Me.Chk_SelectAll4Vchrs.TabIndex = 343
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
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(72, 107)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(53, 21)
        Me.DGV_LedVch_Summary.TabIndex = 344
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
        'DGV_DailyBreakUp
        '
        Me.DGV_DailyBreakUp.AllowUserToAddRows = False
        Me.DGV_DailyBreakUp.AllowUserToDeleteRows = False
        Me.DGV_DailyBreakUp.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DailyBreakUp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DailyBreakUp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn74, Me.DataGridViewTextBoxColumn75, Me.DataGridViewTextBoxColumn76, Me.DataGridViewTextBoxColumn77, Me.DataGridViewTextBoxColumn78})
        Me.DGV_DailyBreakUp.Location = New System.Drawing.Point(256, 107)
        Me.DGV_DailyBreakUp.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DailyBreakUp.Name = "DGV_DailyBreakUp"
        Me.DGV_DailyBreakUp.ReadOnly = True
        Me.DGV_DailyBreakUp.RowHeadersWidth = 51
        Me.DGV_DailyBreakUp.Size = New System.Drawing.Size(57, 21)
        Me.DGV_DailyBreakUp.TabIndex = 345
        Me.DGV_DailyBreakUp.Visible = False
        '
        'DataGridViewTextBoxColumn74
        '
        Me.DataGridViewTextBoxColumn74.HeaderText = "Daily"
        Me.DataGridViewTextBoxColumn74.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn74.ReadOnly = True
        Me.DataGridViewTextBoxColumn74.Width = 125
        '
        'DataGridViewTextBoxColumn75
        '
        Me.DataGridViewTextBoxColumn75.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn75.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75"
        Me.DataGridViewTextBoxColumn75.ReadOnly = True
        Me.DataGridViewTextBoxColumn75.Width = 350
        '
        'DataGridViewTextBoxColumn76
        '
        Me.DataGridViewTextBoxColumn76.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn76.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76"
        Me.DataGridViewTextBoxColumn76.ReadOnly = True
        Me.DataGridViewTextBoxColumn76.Width = 150
        '
        'DataGridViewTextBoxColumn77
        '
        Me.DataGridViewTextBoxColumn77.HeaderText = "CB_Debit"
        Me.DataGridViewTextBoxColumn77.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77"
        Me.DataGridViewTextBoxColumn77.ReadOnly = True
        Me.DataGridViewTextBoxColumn77.Width = 125
        '
        'DataGridViewTextBoxColumn78
        '
        Me.DataGridViewTextBoxColumn78.HeaderText = "CB_Credit"
        Me.DataGridViewTextBoxColumn78.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78"
        Me.DataGridViewTextBoxColumn78.ReadOnly = True
        Me.DataGridViewTextBoxColumn78.Width = 125
        '
        'Frm_Audit_MISDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(795, 569)
        Me.Controls.Add(Me.DGV_DailyBreakUp)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.Chk_SelectAll4Vchrs)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.DGV_PeriodicPaymentReceipt)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.DGV_Receivables)
        Me.Controls.Add(Me.DGV_OverduePayable)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.DGV_PendingAdvances)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.DGV_FixedAssetsAnalysis)
        Me.Controls.Add(Me.Txt_StartingPeriod1)
        Me.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.Controls.Add(Me.DGV_ForLS2)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.Chk_SelectLedger)
        Me.Controls.Add(Me.Chk_ListOfLedgers)
        Me.Controls.Add(Me.Txt_EndingPeriod1)
        Me.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.DGV_Display)
        Me.Controls.Add(Me.lb_ArrangeSheets)
        Me.Controls.Add(Me.DGV_ListOfLedgers)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Audit_MISDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MIS Details"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DGV_ListOfLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DGV_RepeatedTrans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_Payables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_SummaryOfBalances, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_OverdueReceiable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Receivables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_OverduePayable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_PendingAdvances, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_FixedAssetsAnalysis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ForLS2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_PeriodicPaymentReceipt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DailyBreakUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
