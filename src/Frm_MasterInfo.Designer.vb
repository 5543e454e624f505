Partial Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Acc_Voucher As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_Groups As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_Ledgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inv_CategoryAnalysis As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inv_PriceList As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inv_ItemMovementAnalysis As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inv_StackItems As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inv_Godowns As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Compli_ITClassification As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Payroll_PTComputation As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Payroll_PayInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Payroll_Employee As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Cost_CostCategory As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cost_LedgerCostBreakup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cost_CostBreakup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cost_CategorySum As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inv_GrpSummary As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Display1 As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Compli_TDSRates As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_GroupSummary As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_ExpenseLedgers As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_Acc_Voucher = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_Groups = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_Ledgers = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_CategoryAnalysis = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_PriceList = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_ItemMovementAnalysis = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_StackItems = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_Godowns = New System.Windows.Forms.CheckBox()
        Me.Chk_Compli_ITClassification = New System.Windows.Forms.CheckBox()
        Me.Chk_Payroll_PTComputation = New System.Windows.Forms.CheckBox()
        Me.Chk_Payroll_PayInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_Payroll_Employee = New System.Windows.Forms.CheckBox()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_Cost_CostCategory = New System.Windows.Forms.CheckBox()
        Me.Chk_Cost_LedgerCostBreakup = New System.Windows.Forms.CheckBox()
        Me.Chk_Cost_CostBreakup = New System.Windows.Forms.CheckBox()
        Me.Chk_Cost_CategorySum = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_GrpSummary = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display1 = New System.Windows.Forms.DataGridView()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_Compli_TDSRates = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_GroupSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_ExpenseLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Cost_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Comp_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Dgv_Display2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_GST_RelatedLedgers = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Chk_Inv_StockGroupItem = New System.Windows.Forms.CheckBox()
        Me.Dgv_StockSummary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabDataTopLast = New System.Windows.Forms.CustomTabControl()
        Me.MasterInfo = New System.Windows.Forms.TabPage()
        Me.GSTInfo = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_GSTRHSNSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR1DocSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyGSTIN = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Chk_Payroll_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GST_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTUQC_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRate_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_GSTAll_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRates_DetailsRate = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRates_DetailsGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRates_SummaryRate = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRates_SummaryGroup = New System.Windows.Forms.CheckBox()
        Me.Dgv_GSTRates = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_GSTUQC_DetailsShowAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTUQC_SummaryShowAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTUQC_DetailsShowUnmapped = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTUQC_SummaryShowUnmapped = New System.Windows.Forms.CheckBox()
        Me.Dgv_GSTUQC = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_GSTR1DocSummary = New System.Windows.Forms.DataGridView()
        Me.Dgv_GSTR1Summary = New System.Windows.Forms.DataGridView()
        Me.DGV_EmailID = New System.Windows.Forms.DataGridView()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_GSTR2HSNSACSummary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Chk_GSTR3B_DetailsInReturnFormat = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR2 = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR1_Details = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTReports_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR1_Summary = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Chk_GSTR3B_DetailsInSummaryFormat = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR3B_SummaryInSummaryFormat = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR3B_SummaryInReturnFormat = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTR3B_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Dgv_GSTR2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn55 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn56 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn57 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_GSTR3B = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_Purchase = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn79 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn80 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Chk_NegativeCash = New System.Windows.Forms.CheckBox()
        Me.Chk_AddrBook_DebtorsCreditors = New System.Windows.Forms.CheckBox()
        Me.Chk_ContactDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_TDS = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_Bank = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_AllLedgerMasters = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_DuplicateGSTIN = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_DuplicatePAN = New System.Windows.Forms.CheckBox()
        Me.Chk_EmailId = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_VAT = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_GST = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_PAN = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_BillWise = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_Address = New System.Windows.Forms.CheckBox()
        Me.Chk_LM_Accounts = New System.Windows.Forms.CheckBox()
        Me.DGV_GI_Display = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn166 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn167 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn168 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn169 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn170 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn171 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn172 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn173 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn174 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn175 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn176 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn177 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn178 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn179 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn180 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn181 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Chk_IndexSheet1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Stock_Group = New System.Windows.Forms.CheckBox()
        Me.Chk_RevenueLedgers = New System.Windows.Forms.CheckBox()
        Me.Dgv_EXEMP = New System.Windows.Forms.DataGridView()
        Me.Chk_LM_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_StatutoryInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_CompanyInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_CompanyFeatures = New System.Windows.Forms.CheckBox()
        Me.Chk_SecurityFeatures = New System.Windows.Forms.CheckBox()
        Me.Chk_SysInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_LicInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_GI_SelectAll = New System.Windows.Forms.CheckBox()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_Display2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTRates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTUQC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTR1DocSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTR1Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_EmailID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTR2HSNSACSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTR2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_GSTR3B, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_Purchase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_GI_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_EXEMP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDataTopLast.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabDataTopLast
        '
        Me.tabDataTopLast.Controls.Add(Me.MasterInfo)
        Me.tabDataTopLast.Controls.Add(Me.GSTInfo)
        Me.tabDataTopLast.Location = New System.Drawing.Point(8, 8)
        Me.tabDataTopLast.Name = "tabDataTopLast"
        Me.tabDataTopLast.SelectedIndex = 0
        Me.tabDataTopLast.Size = New System.Drawing.Size(904, 540)
        '
        'MasterInfo
        '
        Me.MasterInfo.Name = "MasterInfo"
        Me.MasterInfo.Text = "Master Info"
        Me.MasterInfo.UseVisualStyleBackColor = True
        '
        'GSTInfo
        '
        Me.GSTInfo.Name = "GSTInfo"
        Me.GSTInfo.Text = "GST Info"
        Me.GSTInfo.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(214, 188)
        Me.GroupBox1.Text = "General Info"
        Me.MasterInfo.Controls.Add(Me.GroupBox1)
        Me.Chk_GI_SelectAll.AutoSize = True
        Me.Chk_GI_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_GI_SelectAll.Name = "Chk_GI_SelectAll"
        Me.Chk_GI_SelectAll.Text = "Select All"
        Me.GroupBox1.Controls.Add(Me.Chk_GI_SelectAll)
        Me.Chk_CompanyInfo.AutoSize = True
        Me.Chk_CompanyInfo.Location = New System.Drawing.Point(10, 44)
        Me.Chk_CompanyInfo.Name = "Chk_CompanyInfo"
        Me.Chk_CompanyInfo.Text = "Company Info"
        Me.GroupBox1.Controls.Add(Me.Chk_CompanyInfo)
        Me.Chk_CompanyFeatures.AutoSize = True
        Me.Chk_CompanyFeatures.Location = New System.Drawing.Point(10, 66)
        Me.Chk_CompanyFeatures.Name = "Chk_CompanyFeatures"
        Me.Chk_CompanyFeatures.Text = "Company Features"
        Me.GroupBox1.Controls.Add(Me.Chk_CompanyFeatures)
        Me.Chk_SecurityFeatures.AutoSize = True
        Me.Chk_SecurityFeatures.Location = New System.Drawing.Point(10, 88)
        Me.Chk_SecurityFeatures.Name = "Chk_SecurityFeatures"
        Me.Chk_SecurityFeatures.Text = "Security Features"
        Me.GroupBox1.Controls.Add(Me.Chk_SecurityFeatures)
        Me.Chk_SysInfo.AutoSize = True
        Me.Chk_SysInfo.Location = New System.Drawing.Point(10, 110)
        Me.Chk_SysInfo.Name = "Chk_SysInfo"
        Me.Chk_SysInfo.Text = "Sys Info"
        Me.GroupBox1.Controls.Add(Me.Chk_SysInfo)
        Me.Chk_LicInfo.AutoSize = True
        Me.Chk_LicInfo.Location = New System.Drawing.Point(10, 132)
        Me.Chk_LicInfo.Name = "Chk_LicInfo"
        Me.Chk_LicInfo.Text = "Lic Info"
        Me.GroupBox1.Controls.Add(Me.Chk_LicInfo)
        Me.Chk_StatutoryInfo.AutoSize = True
        Me.Chk_StatutoryInfo.Location = New System.Drawing.Point(10, 154)
        Me.Chk_StatutoryInfo.Name = "Chk_StatutoryInfo"
        Me.Chk_StatutoryInfo.Text = "Statutory Info"
        Me.GroupBox1.Controls.Add(Me.Chk_StatutoryInfo)
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(6, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(214, 210)
        Me.GroupBox2.Text = "Accounting"
        Me.MasterInfo.Controls.Add(Me.GroupBox2)
        Me.Chk_Acc_SelectAll.AutoSize = True
        Me.Chk_Acc_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_Acc_SelectAll.Name = "Chk_Acc_SelectAll"
        Me.Chk_Acc_SelectAll.Text = "Select All"
        Me.GroupBox2.Controls.Add(Me.Chk_Acc_SelectAll)
        Me.Chk_Acc_Ledgers.AutoSize = True
        Me.Chk_Acc_Ledgers.Location = New System.Drawing.Point(10, 44)
        Me.Chk_Acc_Ledgers.Name = "Chk_Acc_Ledgers"
        Me.Chk_Acc_Ledgers.Text = "Ledgers"
        Me.GroupBox2.Controls.Add(Me.Chk_Acc_Ledgers)
        Me.Chk_Acc_Groups.AutoSize = True
        Me.Chk_Acc_Groups.Location = New System.Drawing.Point(10, 66)
        Me.Chk_Acc_Groups.Name = "Chk_Acc_Groups"
        Me.Chk_Acc_Groups.Text = "Groups"
        Me.GroupBox2.Controls.Add(Me.Chk_Acc_Groups)
        Me.Chk_Acc_Voucher.AutoSize = True
        Me.Chk_Acc_Voucher.Location = New System.Drawing.Point(10, 88)
        Me.Chk_Acc_Voucher.Name = "Chk_Acc_Voucher"
        Me.Chk_Acc_Voucher.Text = "Voucher"
        Me.GroupBox2.Controls.Add(Me.Chk_Acc_Voucher)
        Me.Chk_Acc_GroupSummary.AutoSize = True
        Me.Chk_Acc_GroupSummary.Location = New System.Drawing.Point(10, 110)
        Me.Chk_Acc_GroupSummary.Name = "Chk_Acc_GroupSummary"
        Me.Chk_Acc_GroupSummary.Text = "Group Summary"
        Me.GroupBox2.Controls.Add(Me.Chk_Acc_GroupSummary)
        Me.Chk_Acc_ExpenseLedgers.AutoSize = True
        Me.Chk_Acc_ExpenseLedgers.Location = New System.Drawing.Point(10, 132)
        Me.Chk_Acc_ExpenseLedgers.Name = "Chk_Acc_ExpenseLedgers"
        Me.Chk_Acc_ExpenseLedgers.Text = "Expense Ledgers"
        Me.GroupBox2.Controls.Add(Me.Chk_Acc_ExpenseLedgers)
        Me.Chk_GST_RelatedLedgers.AutoSize = True
        Me.Chk_GST_RelatedLedgers.Location = New System.Drawing.Point(10, 154)
        Me.Chk_GST_RelatedLedgers.Name = "Chk_GST_RelatedLedgers"
        Me.Chk_GST_RelatedLedgers.Text = "GST Related Ledgers"
        Me.GroupBox2.Controls.Add(Me.Chk_GST_RelatedLedgers)
        Me.Chk_RevenueLedgers.AutoSize = True
        Me.Chk_RevenueLedgers.Location = New System.Drawing.Point(10, 176)
        Me.Chk_RevenueLedgers.Name = "Chk_RevenueLedgers"
        Me.Chk_RevenueLedgers.Text = "Revenue Ledgers"
        Me.GroupBox2.Controls.Add(Me.Chk_RevenueLedgers)
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(228, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(214, 232)
        Me.GroupBox3.Text = "Inventory"
        Me.MasterInfo.Controls.Add(Me.GroupBox3)
        Me.Chk_Inv_SelectAll.AutoSize = True
        Me.Chk_Inv_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_Inv_SelectAll.Name = "Chk_Inv_SelectAll"
        Me.Chk_Inv_SelectAll.Text = "Select All"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_SelectAll)
        Me.Chk_Inv_Godowns.AutoSize = True
        Me.Chk_Inv_Godowns.Location = New System.Drawing.Point(10, 44)
        Me.Chk_Inv_Godowns.Name = "Chk_Inv_Godowns"
        Me.Chk_Inv_Godowns.Text = "Godowns"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_Godowns)
        Me.Chk_Inv_StackItems.AutoSize = True
        Me.Chk_Inv_StackItems.Location = New System.Drawing.Point(10, 66)
        Me.Chk_Inv_StackItems.Name = "Chk_Inv_StackItems"
        Me.Chk_Inv_StackItems.Text = "Stack Items"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_StackItems)
        Me.Chk_Inv_ItemMovementAnalysis.AutoSize = True
        Me.Chk_Inv_ItemMovementAnalysis.Location = New System.Drawing.Point(10, 88)
        Me.Chk_Inv_ItemMovementAnalysis.Name = "Chk_Inv_ItemMovementAnalysis"
        Me.Chk_Inv_ItemMovementAnalysis.Text = "Item Movement Analysis"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_ItemMovementAnalysis)
        Me.Chk_Inv_PriceList.AutoSize = True
        Me.Chk_Inv_PriceList.Location = New System.Drawing.Point(10, 110)
        Me.Chk_Inv_PriceList.Name = "Chk_Inv_PriceList"
        Me.Chk_Inv_PriceList.Text = "Price List"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_PriceList)
        Me.Chk_Inv_CategoryAnalysis.AutoSize = True
        Me.Chk_Inv_CategoryAnalysis.Location = New System.Drawing.Point(10, 132)
        Me.Chk_Inv_CategoryAnalysis.Name = "Chk_Inv_CategoryAnalysis"
        Me.Chk_Inv_CategoryAnalysis.Text = "Category Analysis"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_CategoryAnalysis)
        Me.Chk_Inv_GrpSummary.AutoSize = True
        Me.Chk_Inv_GrpSummary.Location = New System.Drawing.Point(10, 154)
        Me.Chk_Inv_GrpSummary.Name = "Chk_Inv_GrpSummary"
        Me.Chk_Inv_GrpSummary.Text = "Grp Summary"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_GrpSummary)
        Me.Chk_Inv_StockGroupItem.AutoSize = True
        Me.Chk_Inv_StockGroupItem.Location = New System.Drawing.Point(10, 176)
        Me.Chk_Inv_StockGroupItem.Name = "Chk_Inv_StockGroupItem"
        Me.Chk_Inv_StockGroupItem.Text = "Stock Group Item"
        Me.GroupBox3.Controls.Add(Me.Chk_Inv_StockGroupItem)
        Me.Chk_Stock_Group.AutoSize = True
        Me.Chk_Stock_Group.Location = New System.Drawing.Point(10, 198)
        Me.Chk_Stock_Group.Name = "Chk_Stock_Group"
        Me.Chk_Stock_Group.Text = "Stock Group"
        Me.GroupBox3.Controls.Add(Me.Chk_Stock_Group)
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(228, 244)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(214, 144)
        Me.GroupBox5.Text = "Cost Centres"
        Me.MasterInfo.Controls.Add(Me.GroupBox5)
        Me.Chk_Cost_SelectAll.AutoSize = True
        Me.Chk_Cost_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_Cost_SelectAll.Name = "Chk_Cost_SelectAll"
        Me.Chk_Cost_SelectAll.Text = "Select All"
        Me.GroupBox5.Controls.Add(Me.Chk_Cost_SelectAll)
        Me.Chk_Cost_CostBreakup.AutoSize = True
        Me.Chk_Cost_CostBreakup.Location = New System.Drawing.Point(10, 44)
        Me.Chk_Cost_CostBreakup.Name = "Chk_Cost_CostBreakup"
        Me.Chk_Cost_CostBreakup.Text = "Cost Breakup"
        Me.GroupBox5.Controls.Add(Me.Chk_Cost_CostBreakup)
        Me.Chk_Cost_LedgerCostBreakup.AutoSize = True
        Me.Chk_Cost_LedgerCostBreakup.Location = New System.Drawing.Point(10, 66)
        Me.Chk_Cost_LedgerCostBreakup.Name = "Chk_Cost_LedgerCostBreakup"
        Me.Chk_Cost_LedgerCostBreakup.Text = "Ledger Cost Breakup"
        Me.GroupBox5.Controls.Add(Me.Chk_Cost_LedgerCostBreakup)
        Me.Chk_Cost_CostCategory.AutoSize = True
        Me.Chk_Cost_CostCategory.Location = New System.Drawing.Point(10, 88)
        Me.Chk_Cost_CostCategory.Name = "Chk_Cost_CostCategory"
        Me.Chk_Cost_CostCategory.Text = "Cost Category"
        Me.GroupBox5.Controls.Add(Me.Chk_Cost_CostCategory)
        Me.Chk_Cost_CategorySum.AutoSize = True
        Me.Chk_Cost_CategorySum.Location = New System.Drawing.Point(10, 110)
        Me.Chk_Cost_CategorySum.Name = "Chk_Cost_CategorySum"
        Me.Chk_Cost_CategorySum.Text = "Category Sum"
        Me.GroupBox5.Controls.Add(Me.Chk_Cost_CategorySum)
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(450, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(214, 122)
        Me.GroupBox4.Text = "Compliance"
        Me.MasterInfo.Controls.Add(Me.GroupBox4)
        Me.Chk_Comp_SelectAll.AutoSize = True
        Me.Chk_Comp_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_Comp_SelectAll.Name = "Chk_Comp_SelectAll"
        Me.Chk_Comp_SelectAll.Text = "Select All"
        Me.GroupBox4.Controls.Add(Me.Chk_Comp_SelectAll)
        Me.Chk_Compli_ITClassification.AutoSize = True
        Me.Chk_Compli_ITClassification.Location = New System.Drawing.Point(10, 44)
        Me.Chk_Compli_ITClassification.Name = "Chk_Compli_ITClassification"
        Me.Chk_Compli_ITClassification.Text = "IT Classification"
        Me.GroupBox4.Controls.Add(Me.Chk_Compli_ITClassification)
        Me.Chk_Compli_TDSRates.AutoSize = True
        Me.Chk_Compli_TDSRates.Location = New System.Drawing.Point(10, 66)
        Me.Chk_Compli_TDSRates.Name = "Chk_Compli_TDSRates"
        Me.Chk_Compli_TDSRates.Text = "TDS Rates"
        Me.GroupBox4.Controls.Add(Me.Chk_Compli_TDSRates)
        Me.Chk_Payroll_PTComputation.AutoSize = True
        Me.Chk_Payroll_PTComputation.Location = New System.Drawing.Point(10, 88)
        Me.Chk_Payroll_PTComputation.Name = "Chk_Payroll_PTComputation"
        Me.Chk_Payroll_PTComputation.Text = "PT Computation"
        Me.GroupBox4.Controls.Add(Me.Chk_Payroll_PTComputation)
        '
        'GroupBox8
        '
        Me.GroupBox8.Location = New System.Drawing.Point(450, 134)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(214, 100)
        Me.GroupBox8.Text = "Payroll"
        Me.MasterInfo.Controls.Add(Me.GroupBox8)
        Me.Chk_Payroll_SelectAll.AutoSize = True
        Me.Chk_Payroll_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_Payroll_SelectAll.Name = "Chk_Payroll_SelectAll"
        Me.Chk_Payroll_SelectAll.Text = "Select All"
        Me.GroupBox8.Controls.Add(Me.Chk_Payroll_SelectAll)
        Me.Chk_Payroll_Employee.AutoSize = True
        Me.Chk_Payroll_Employee.Location = New System.Drawing.Point(10, 44)
        Me.Chk_Payroll_Employee.Name = "Chk_Payroll_Employee"
        Me.Chk_Payroll_Employee.Text = "Employee"
        Me.GroupBox8.Controls.Add(Me.Chk_Payroll_Employee)
        Me.Chk_Payroll_PayInfo.AutoSize = True
        Me.Chk_Payroll_PayInfo.Location = New System.Drawing.Point(10, 66)
        Me.Chk_Payroll_PayInfo.Name = "Chk_Payroll_PayInfo"
        Me.Chk_Payroll_PayInfo.Text = "Pay Info"
        Me.GroupBox8.Controls.Add(Me.Chk_Payroll_PayInfo)
        '
        'GroupBox13
        '
        Me.GroupBox13.Location = New System.Drawing.Point(672, 6)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(214, 386)
        Me.GroupBox13.Text = "Ledger Masters"
        Me.MasterInfo.Controls.Add(Me.GroupBox13)
        Me.Chk_LM_SelectAll.AutoSize = True
        Me.Chk_LM_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_LM_SelectAll.Name = "Chk_LM_SelectAll"
        Me.Chk_LM_SelectAll.Text = "Select All"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_SelectAll)
        Me.Chk_LM_Accounts.AutoSize = True
        Me.Chk_LM_Accounts.Location = New System.Drawing.Point(10, 44)
        Me.Chk_LM_Accounts.Name = "Chk_LM_Accounts"
        Me.Chk_LM_Accounts.Text = "Accounts"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_Accounts)
        Me.Chk_LM_Address.AutoSize = True
        Me.Chk_LM_Address.Location = New System.Drawing.Point(10, 66)
        Me.Chk_LM_Address.Name = "Chk_LM_Address"
        Me.Chk_LM_Address.Text = "Address"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_Address)
        Me.Chk_AddrBook_DebtorsCreditors.AutoSize = True
        Me.Chk_AddrBook_DebtorsCreditors.Location = New System.Drawing.Point(10, 88)
        Me.Chk_AddrBook_DebtorsCreditors.Name = "Chk_AddrBook_DebtorsCreditors"
        Me.Chk_AddrBook_DebtorsCreditors.Text = "Addr Book Debtors Creditors"
        Me.GroupBox13.Controls.Add(Me.Chk_AddrBook_DebtorsCreditors)
        Me.Chk_ContactDetails.AutoSize = True
        Me.Chk_ContactDetails.Location = New System.Drawing.Point(10, 110)
        Me.Chk_ContactDetails.Name = "Chk_ContactDetails"
        Me.Chk_ContactDetails.Text = "Contact Details"
        Me.GroupBox13.Controls.Add(Me.Chk_ContactDetails)
        Me.Chk_EmailId.AutoSize = True
        Me.Chk_EmailId.Location = New System.Drawing.Point(10, 132)
        Me.Chk_EmailId.Name = "Chk_EmailId"
        Me.Chk_EmailId.Text = "Email Id"
        Me.GroupBox13.Controls.Add(Me.Chk_EmailId)
        Me.Chk_LM_Bank.AutoSize = True
        Me.Chk_LM_Bank.Location = New System.Drawing.Point(10, 154)
        Me.Chk_LM_Bank.Name = "Chk_LM_Bank"
        Me.Chk_LM_Bank.Text = "Bank"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_Bank)
        Me.Chk_LM_BillWise.AutoSize = True
        Me.Chk_LM_BillWise.Location = New System.Drawing.Point(10, 176)
        Me.Chk_LM_BillWise.Name = "Chk_LM_BillWise"
        Me.Chk_LM_BillWise.Text = "Bill Wise"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_BillWise)
        Me.Chk_LM_PAN.AutoSize = True
        Me.Chk_LM_PAN.Location = New System.Drawing.Point(10, 198)
        Me.Chk_LM_PAN.Name = "Chk_LM_PAN"
        Me.Chk_LM_PAN.Text = "PAN"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_PAN)
        Me.Chk_LM_TDS.AutoSize = True
        Me.Chk_LM_TDS.Location = New System.Drawing.Point(10, 220)
        Me.Chk_LM_TDS.Name = "Chk_LM_TDS"
        Me.Chk_LM_TDS.Text = "TDS"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_TDS)
        Me.Chk_LM_GST.AutoSize = True
        Me.Chk_LM_GST.Location = New System.Drawing.Point(10, 242)
        Me.Chk_LM_GST.Name = "Chk_LM_GST"
        Me.Chk_LM_GST.Text = "GST"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_GST)
        Me.Chk_LM_VAT.AutoSize = True
        Me.Chk_LM_VAT.Location = New System.Drawing.Point(10, 264)
        Me.Chk_LM_VAT.Name = "Chk_LM_VAT"
        Me.Chk_LM_VAT.Text = "VAT"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_VAT)
        Me.Chk_LM_DuplicatePAN.AutoSize = True
        Me.Chk_LM_DuplicatePAN.Location = New System.Drawing.Point(10, 286)
        Me.Chk_LM_DuplicatePAN.Name = "Chk_LM_DuplicatePAN"
        Me.Chk_LM_DuplicatePAN.Text = "Duplicate PAN"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_DuplicatePAN)
        Me.Chk_LM_DuplicateGSTIN.AutoSize = True
        Me.Chk_LM_DuplicateGSTIN.Location = New System.Drawing.Point(10, 308)
        Me.Chk_LM_DuplicateGSTIN.Name = "Chk_LM_DuplicateGSTIN"
        Me.Chk_LM_DuplicateGSTIN.Text = "Duplicate GSTIN"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_DuplicateGSTIN)
        Me.Chk_NegativeCash.AutoSize = True
        Me.Chk_NegativeCash.Location = New System.Drawing.Point(10, 330)
        Me.Chk_NegativeCash.Name = "Chk_NegativeCash"
        Me.Chk_NegativeCash.Text = "Negative Cash"
        Me.GroupBox13.Controls.Add(Me.Chk_NegativeCash)
        Me.Chk_LM_AllLedgerMasters.AutoSize = True
        Me.Chk_LM_AllLedgerMasters.Location = New System.Drawing.Point(10, 352)
        Me.Chk_LM_AllLedgerMasters.Name = "Chk_LM_AllLedgerMasters"
        Me.Chk_LM_AllLedgerMasters.Text = "All Ledger Masters"
        Me.GroupBox13.Controls.Add(Me.Chk_LM_AllLedgerMasters)
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(672, 398)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(214, 80)
        Me.GroupBox6.Text = "Fields"
        Me.MasterInfo.Controls.Add(Me.GroupBox6)
        Me.Rb_Default.AutoSize = True
        Me.Rb_Default.Location = New System.Drawing.Point(10, 22)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Text = "Default fields"
        Me.Rb_Default.Checked = True
        Me.GroupBox6.Controls.Add(Me.Rb_Default)
        Me.Rb_Display_Flds.AutoSize = True
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(10, 46)
        Me.Rb_Display_Flds.Name = "Rb_Display_Flds"
        Me.Rb_Display_Flds.Text = "Display fields"
        Me.GroupBox6.Controls.Add(Me.Rb_Display_Flds)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(120, 24)
        Me.Label1.Name = "Label1"
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(120, 48)
        Me.Label2.Name = "Label2"
        Me.GroupBox6.Controls.Add(Me.Label2)
        '
        'GroupBox9
        '
        Me.GroupBox9.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(214, 144)
        Me.GroupBox9.Text = "GST Rates"
        Me.GSTInfo.Controls.Add(Me.GroupBox9)
        Me.Chk_GSTRate_SelectAll.AutoSize = True
        Me.Chk_GSTRate_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_GSTRate_SelectAll.Name = "Chk_GSTRate_SelectAll"
        Me.Chk_GSTRate_SelectAll.Text = "Select All"
        Me.GroupBox9.Controls.Add(Me.Chk_GSTRate_SelectAll)
        Me.Chk_GSTRates_DetailsRate.AutoSize = True
        Me.Chk_GSTRates_DetailsRate.Location = New System.Drawing.Point(10, 44)
        Me.Chk_GSTRates_DetailsRate.Name = "Chk_GSTRates_DetailsRate"
        Me.Chk_GSTRates_DetailsRate.Text = "Details Rate"
        Me.GroupBox9.Controls.Add(Me.Chk_GSTRates_DetailsRate)
        Me.Chk_GSTRates_DetailsGroup.AutoSize = True
        Me.Chk_GSTRates_DetailsGroup.Location = New System.Drawing.Point(10, 66)
        Me.Chk_GSTRates_DetailsGroup.Name = "Chk_GSTRates_DetailsGroup"
        Me.Chk_GSTRates_DetailsGroup.Text = "Details Group"
        Me.GroupBox9.Controls.Add(Me.Chk_GSTRates_DetailsGroup)
        Me.Chk_GSTRates_SummaryRate.AutoSize = True
        Me.Chk_GSTRates_SummaryRate.Location = New System.Drawing.Point(10, 88)
        Me.Chk_GSTRates_SummaryRate.Name = "Chk_GSTRates_SummaryRate"
        Me.Chk_GSTRates_SummaryRate.Text = "Summary Rate"
        Me.GroupBox9.Controls.Add(Me.Chk_GSTRates_SummaryRate)
        Me.Chk_GSTRates_SummaryGroup.AutoSize = True
        Me.Chk_GSTRates_SummaryGroup.Location = New System.Drawing.Point(10, 110)
        Me.Chk_GSTRates_SummaryGroup.Name = "Chk_GSTRates_SummaryGroup"
        Me.Chk_GSTRates_SummaryGroup.Text = "Summary Group"
        Me.GroupBox9.Controls.Add(Me.Chk_GSTRates_SummaryGroup)
        '
        'GroupBox10
        '
        Me.GroupBox10.Location = New System.Drawing.Point(6, 156)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(214, 144)
        Me.GroupBox10.Text = "GST UQC"
        Me.GSTInfo.Controls.Add(Me.GroupBox10)
        Me.Chk_GSTUQC_SelectAll.AutoSize = True
        Me.Chk_GSTUQC_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_GSTUQC_SelectAll.Name = "Chk_GSTUQC_SelectAll"
        Me.Chk_GSTUQC_SelectAll.Text = "Select All"
        Me.GroupBox10.Controls.Add(Me.Chk_GSTUQC_SelectAll)
        Me.Chk_GSTUQC_DetailsShowAll.AutoSize = True
        Me.Chk_GSTUQC_DetailsShowAll.Location = New System.Drawing.Point(10, 44)
        Me.Chk_GSTUQC_DetailsShowAll.Name = "Chk_GSTUQC_DetailsShowAll"
        Me.Chk_GSTUQC_DetailsShowAll.Text = "Details Show All"
        Me.GroupBox10.Controls.Add(Me.Chk_GSTUQC_DetailsShowAll)
        Me.Chk_GSTUQC_DetailsShowUnmapped.AutoSize = True
        Me.Chk_GSTUQC_DetailsShowUnmapped.Location = New System.Drawing.Point(10, 66)
        Me.Chk_GSTUQC_DetailsShowUnmapped.Name = "Chk_GSTUQC_DetailsShowUnmapped"
        Me.Chk_GSTUQC_DetailsShowUnmapped.Text = "Details Show Unmapped"
        Me.GroupBox10.Controls.Add(Me.Chk_GSTUQC_DetailsShowUnmapped)
        Me.Chk_GSTUQC_SummaryShowAll.AutoSize = True
        Me.Chk_GSTUQC_SummaryShowAll.Location = New System.Drawing.Point(10, 88)
        Me.Chk_GSTUQC_SummaryShowAll.Name = "Chk_GSTUQC_SummaryShowAll"
        Me.Chk_GSTUQC_SummaryShowAll.Text = "Summary Show All"
        Me.GroupBox10.Controls.Add(Me.Chk_GSTUQC_SummaryShowAll)
        Me.Chk_GSTUQC_SummaryShowUnmapped.AutoSize = True
        Me.Chk_GSTUQC_SummaryShowUnmapped.Location = New System.Drawing.Point(10, 110)
        Me.Chk_GSTUQC_SummaryShowUnmapped.Name = "Chk_GSTUQC_SummaryShowUnmapped"
        Me.Chk_GSTUQC_SummaryShowUnmapped.Text = "Summary Show Unmapped"
        Me.GroupBox10.Controls.Add(Me.Chk_GSTUQC_SummaryShowUnmapped)
        '
        'GroupBox11
        '
        Me.GroupBox11.Location = New System.Drawing.Point(6, 306)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(214, 122)
        Me.GroupBox11.Text = "GST"
        Me.GSTInfo.Controls.Add(Me.GroupBox11)
        Me.Chk_GST_SelectAll.AutoSize = True
        Me.Chk_GST_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_GST_SelectAll.Name = "Chk_GST_SelectAll"
        Me.Chk_GST_SelectAll.Text = "Select All"
        Me.GroupBox11.Controls.Add(Me.Chk_GST_SelectAll)
        Me.Chk_GSTR1DocSummary.AutoSize = True
        Me.Chk_GSTR1DocSummary.Location = New System.Drawing.Point(10, 44)
        Me.Chk_GSTR1DocSummary.Name = "Chk_GSTR1DocSummary"
        Me.Chk_GSTR1DocSummary.Text = "GSTR1 Doc Summary"
        Me.GroupBox11.Controls.Add(Me.Chk_GSTR1DocSummary)
        Me.Chk_GSTRHSNSummary.AutoSize = True
        Me.Chk_GSTRHSNSummary.Location = New System.Drawing.Point(10, 66)
        Me.Chk_GSTRHSNSummary.Name = "Chk_GSTRHSNSummary"
        Me.Chk_GSTRHSNSummary.Text = "GSTRHSN Summary"
        Me.GroupBox11.Controls.Add(Me.Chk_GSTRHSNSummary)
        Me.Chk_PartyGSTIN.AutoSize = True
        Me.Chk_PartyGSTIN.Location = New System.Drawing.Point(10, 88)
        Me.Chk_PartyGSTIN.Name = "Chk_PartyGSTIN"
        Me.Chk_PartyGSTIN.Text = "Party GSTIN"
        Me.GroupBox11.Controls.Add(Me.Chk_PartyGSTIN)
        '
        'GroupBox12
        '
        Me.GroupBox12.Location = New System.Drawing.Point(228, 6)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(214, 122)
        Me.GroupBox12.Text = "GST Returns"
        Me.GSTInfo.Controls.Add(Me.GroupBox12)
        Me.Chk_GSTReports_SelectAll.AutoSize = True
        Me.Chk_GSTReports_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_GSTReports_SelectAll.Name = "Chk_GSTReports_SelectAll"
        Me.Chk_GSTReports_SelectAll.Text = "Select All"
        Me.GroupBox12.Controls.Add(Me.Chk_GSTReports_SelectAll)
        Me.Chk_GSTR1_Details.AutoSize = True
        Me.Chk_GSTR1_Details.Location = New System.Drawing.Point(10, 44)
        Me.Chk_GSTR1_Details.Name = "Chk_GSTR1_Details"
        Me.Chk_GSTR1_Details.Text = "GSTR1 Details"
        Me.GroupBox12.Controls.Add(Me.Chk_GSTR1_Details)
        Me.Chk_GSTR1_Summary.AutoSize = True
        Me.Chk_GSTR1_Summary.Location = New System.Drawing.Point(10, 66)
        Me.Chk_GSTR1_Summary.Name = "Chk_GSTR1_Summary"
        Me.Chk_GSTR1_Summary.Text = "GSTR1 Summary"
        Me.GroupBox12.Controls.Add(Me.Chk_GSTR1_Summary)
        Me.Chk_GSTR2.AutoSize = True
        Me.Chk_GSTR2.Location = New System.Drawing.Point(10, 88)
        Me.Chk_GSTR2.Name = "Chk_GSTR2"
        Me.Chk_GSTR2.Text = "GSTR2"
        Me.GroupBox12.Controls.Add(Me.Chk_GSTR2)
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(228, 134)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(214, 144)
        Me.GroupBox7.Text = "GSTR-3B"
        Me.GSTInfo.Controls.Add(Me.GroupBox7)
        Me.Chk_GSTR3B_SelectAll.AutoSize = True
        Me.Chk_GSTR3B_SelectAll.Location = New System.Drawing.Point(10, 22)
        Me.Chk_GSTR3B_SelectAll.Name = "Chk_GSTR3B_SelectAll"
        Me.Chk_GSTR3B_SelectAll.Text = "Select All"
        Me.GroupBox7.Controls.Add(Me.Chk_GSTR3B_SelectAll)
        Me.Chk_GSTR3B_DetailsInReturnFormat.AutoSize = True
        Me.Chk_GSTR3B_DetailsInReturnFormat.Location = New System.Drawing.Point(10, 44)
        Me.Chk_GSTR3B_DetailsInReturnFormat.Name = "Chk_GSTR3B_DetailsInReturnFormat"
        Me.Chk_GSTR3B_DetailsInReturnFormat.Text = "Details In Return Format"
        Me.GroupBox7.Controls.Add(Me.Chk_GSTR3B_DetailsInReturnFormat)
        Me.Chk_GSTR3B_DetailsInSummaryFormat.AutoSize = True
        Me.Chk_GSTR3B_DetailsInSummaryFormat.Location = New System.Drawing.Point(10, 66)
        Me.Chk_GSTR3B_DetailsInSummaryFormat.Name = "Chk_GSTR3B_DetailsInSummaryFormat"
        Me.Chk_GSTR3B_DetailsInSummaryFormat.Text = "Details In Summary Format"
        Me.GroupBox7.Controls.Add(Me.Chk_GSTR3B_DetailsInSummaryFormat)
        Me.Chk_GSTR3B_SummaryInReturnFormat.AutoSize = True
        Me.Chk_GSTR3B_SummaryInReturnFormat.Location = New System.Drawing.Point(10, 88)
        Me.Chk_GSTR3B_SummaryInReturnFormat.Name = "Chk_GSTR3B_SummaryInReturnFormat"
        Me.Chk_GSTR3B_SummaryInReturnFormat.Text = "Summary In Return Format"
        Me.GroupBox7.Controls.Add(Me.Chk_GSTR3B_SummaryInReturnFormat)
        Me.Chk_GSTR3B_SummaryInSummaryFormat.AutoSize = True
        Me.Chk_GSTR3B_SummaryInSummaryFormat.Location = New System.Drawing.Point(10, 110)
        Me.Chk_GSTR3B_SummaryInSummaryFormat.Name = "Chk_GSTR3B_SummaryInSummaryFormat"
        Me.Chk_GSTR3B_SummaryInSummaryFormat.Text = "Summary In Summary Format"
        Me.GroupBox7.Controls.Add(Me.Chk_GSTR3B_SummaryInSummaryFormat)
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(10, 482)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Text = "Select All"
        Me.MasterInfo.Controls.Add(Me.Chk_SelectAll)
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(200, 482)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.MasterInfo.Controls.Add(Me.Chk_IndexSheet)
        '
        'Chk_GSTAll_SelectAll
        '
        Me.Chk_GSTAll_SelectAll.AutoSize = True
        Me.Chk_GSTAll_SelectAll.Location = New System.Drawing.Point(10, 482)
        Me.Chk_GSTAll_SelectAll.Name = "Chk_GSTAll_SelectAll"
        Me.Chk_GSTAll_SelectAll.Text = "Select All"
        Me.GSTInfo.Controls.Add(Me.Chk_GSTAll_SelectAll)
        '
        'Chk_IndexSheet1
        '
        Me.Chk_IndexSheet1.AutoSize = True
        Me.Chk_IndexSheet1.Location = New System.Drawing.Point(200, 482)
        Me.Chk_IndexSheet1.Name = "Chk_IndexSheet1"
        Me.Chk_IndexSheet1.Text = "Index Sheet"
        Me.GSTInfo.Controls.Add(Me.Chk_IndexSheet1)
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(8, 556)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(88, 30)
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.Btn_QuickTip)
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(96, 556)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(88, 30)
        Me.Btn_Help.Text = "&Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.Btn_Help)
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(720, 556)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(88, 30)
        Me.Btn_OK.Text = "O&K"
        Me.Btn_OK.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.Btn_OK)
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(816, 556)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(88, 30)
        Me.Btn_Cancel.Text = "&Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.Btn_Cancel)
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        Me.DGV_Display.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.Visible = False
        Me.Controls.Add(Me.DGV_Display)
        Me.DataGridViewTextBoxColumn1.HeaderText = "Column1"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Column2"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Column3"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Column4"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn5.HeaderText = "Column5"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn6.HeaderText = "Column6"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Column7"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn8.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        '
        'DGV_Display1
        '
        Me.DGV_Display1.AllowUserToAddRows = False
        Me.DGV_Display1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        Me.DGV_Display1.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Display1.Name = "DGV_Display1"
        Me.DGV_Display1.Visible = False
        Me.Controls.Add(Me.DGV_Display1)
        Me.Column1.HeaderText = "Search Item"
        Me.Column1.Name = "Column1"
        Me.Column2.HeaderText = "Item Qty"
        Me.Column2.Name = "Column2"
        Me.Column3.HeaderText = "Item Rate"
        Me.Column3.Name = "Column3"
        Me.Column4.HeaderText = "Item Amt"
        Me.Column4.Name = "Column4"
        Me.Column5.HeaderText = "Column5"
        Me.Column5.Name = "Column5"
        Me.Column6.HeaderText = "Column6"
        Me.Column6.Name = "Column6"
        Me.Column7.HeaderText = "Column7"
        Me.Column7.Name = "Column7"
        Me.Column8.HeaderText = "Column8"
        Me.Column8.Name = "Column8"
        '
        'Dgv_Display2
        '
        Me.Dgv_Display2.AllowUserToAddRows = False
        Me.Dgv_Display2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn17, Me.Column9, Me.Column10, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21})
        Me.Dgv_Display2.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_Display2.Name = "Dgv_Display2"
        Me.Dgv_Display2.Visible = False
        Me.Controls.Add(Me.Dgv_Display2)
        Me.DataGridViewTextBoxColumn17.HeaderText = "Cost Center Name"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.Column9.HeaderText = "Closing Opening Value"
        Me.Column9.Name = "Column9"
        Me.Column10.HeaderText = "Closing Opening Value"
        Me.Column10.Name = "Column10"
        Me.DataGridViewTextBoxColumn18.HeaderText = "Dr Amt"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn19.HeaderText = "Cr Amt"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn20.HeaderText = "Closing Cl Value"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn21.HeaderText = "Closing Cl Value"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        '
        'Dgv_StockSummary
        '
        Me.Dgv_StockSummary.AllowUserToAddRows = False
        Me.Dgv_StockSummary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26})
        Me.Dgv_StockSummary.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_StockSummary.Name = "Dgv_StockSummary"
        Me.Dgv_StockSummary.Visible = False
        Me.Controls.Add(Me.Dgv_StockSummary)
        Me.DataGridViewTextBoxColumn22.HeaderText = "group child Head"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn23.HeaderText = "CLQTY"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn24.HeaderText = "CLRATE"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn25.HeaderText = "CLAMTA"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn26.HeaderText = "Group Head"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        '
        'Dgv_GSTRates
        '
        Me.Dgv_GSTRates.AllowUserToAddRows = False
        Me.Dgv_GSTRates.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35})
        Me.Dgv_GSTRates.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTRates.Name = "Dgv_GSTRates"
        Me.Dgv_GSTRates.Visible = False
        Me.Controls.Add(Me.Dgv_GSTRates)
        Me.DataGridViewTextBoxColumn27.HeaderText = "List Gst Rate Name"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn28.HeaderText = "List Gst Rate Cnt"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn29.HeaderText = "List Gst Rate App"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn30.HeaderText = "List Gst HSN Code"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn31.HeaderText = "List Gst Tax Type"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn32.HeaderText = "List Gst IGST Rate"
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn33.HeaderText = "List Gst CGST Rate"
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn34.HeaderText = "List Gst SGST Rate"
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn35.HeaderText = "List Gst Add Cess"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        '
        'Dgv_GSTUQC
        '
        Me.Dgv_GSTUQC.AllowUserToAddRows = False
        Me.Dgv_GSTUQC.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38})
        Me.Dgv_GSTUQC.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTUQC.Name = "Dgv_GSTUQC"
        Me.Dgv_GSTUQC.Visible = False
        Me.Controls.Add(Me.Dgv_GSTUQC)
        Me.DataGridViewTextBoxColumn36.HeaderText = "GSTUQC Setup Symbol Array"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn37.HeaderText = "GSTUQC Setup Formal Name Array"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn38.HeaderText = "GSTREPUOM Array"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        '
        'Dgv_GSTR1DocSummary
        '
        Me.Dgv_GSTR1DocSummary.AllowUserToAddRows = False
        Me.Dgv_GSTR1DocSummary.ColumnCount = 6
        Me.Dgv_GSTR1DocSummary.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTR1DocSummary.Name = "Dgv_GSTR1DocSummary"
        Me.Dgv_GSTR1DocSummary.Visible = False
        Me.Controls.Add(Me.Dgv_GSTR1DocSummary)
        '
        'Dgv_GSTR1Summary
        '
        Me.Dgv_GSTR1Summary.AllowUserToAddRows = False
        Me.Dgv_GSTR1Summary.ColumnCount = 10
        Me.Dgv_GSTR1Summary.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTR1Summary.Name = "Dgv_GSTR1Summary"
        Me.Dgv_GSTR1Summary.Visible = False
        Me.Controls.Add(Me.Dgv_GSTR1Summary)
        '
        'DGV_EmailID
        '
        Me.DGV_EmailID.AllowUserToAddRows = False
        Me.DGV_EmailID.ColumnCount = 5
        Me.DGV_EmailID.Location = New System.Drawing.Point(0, 0)
        Me.DGV_EmailID.Name = "DGV_EmailID"
        Me.DGV_EmailID.Visible = False
        Me.Controls.Add(Me.DGV_EmailID)
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn44})
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(0, 0)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.Visible = False
        Me.Controls.Add(Me.DGV_ExtractMonthly)
        Me.DataGridViewTextBoxColumn39.HeaderText = "DSPPERIODAALL"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn40.HeaderText = "tallybal"
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn41.HeaderText = "tallybal"
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn42.HeaderText = "tallybal"
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn43.HeaderText = "tallybal"
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn44.HeaderText = "Column6"
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        '
        'Dgv_GSTR2HSNSACSummary
        '
        Me.Dgv_GSTR2HSNSACSummary.AllowUserToAddRows = False
        Me.Dgv_GSTR2HSNSACSummary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50, Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.Column11, Me.Column12})
        Me.Dgv_GSTR2HSNSACSummary.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTR2HSNSACSummary.Name = "Dgv_GSTR2HSNSACSummary"
        Me.Dgv_GSTR2HSNSACSummary.Visible = False
        Me.Controls.Add(Me.Dgv_GSTR2HSNSACSummary)
        Me.DataGridViewTextBoxColumn45.HeaderText = "GSTR2 HSNSAC Summary Arr"
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn46.HeaderText = "Voucher Party Arr"
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn47.HeaderText = "vchtype Arr"
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn48.HeaderText = "billno Arr"
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn49.HeaderText = "billtype Arr"
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn50.HeaderText = "billdate Arr"
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn51.HeaderText = "billamount Arr"
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn52.HeaderText = "Narration Arr"
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn53.HeaderText = "Narration1 Arr"
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn54.HeaderText = "Narration2arr"
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.Column11.HeaderText = "Narration3arr"
        Me.Column11.Name = "Column11"
        Me.Column12.HeaderText = "Narration4arr"
        Me.Column12.Name = "Column12"
        '
        'Dgv_GSTR2
        '
        Me.Dgv_GSTR2.AllowUserToAddRows = False
        Me.Dgv_GSTR2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64})
        Me.Dgv_GSTR2.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTR2.Name = "Dgv_GSTR2"
        Me.Dgv_GSTR2.Visible = False
        Me.Controls.Add(Me.Dgv_GSTR2)
        Me.DataGridViewTextBoxColumn55.HeaderText = "arrval"
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn56.HeaderText = "arrval1"
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn57.HeaderText = "arrval2"
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn58.HeaderText = "arrval3"
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn59.HeaderText = "arrval4"
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn60.HeaderText = "arrval5"
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn61.HeaderText = "arrval6"
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn62.HeaderText = "arrval7"
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn63.HeaderText = "arrval8"
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn64.HeaderText = "arrval9"
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        '
        'Dgv_GSTR3B
        '
        Me.Dgv_GSTR3B.AllowUserToAddRows = False
        Me.Dgv_GSTR3B.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn65, Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.DataGridViewTextBoxColumn68, Me.DataGridViewTextBoxColumn69, Me.DataGridViewTextBoxColumn70, Me.DataGridViewTextBoxColumn71, Me.DataGridViewTextBoxColumn72})
        Me.Dgv_GSTR3B.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_GSTR3B.Name = "Dgv_GSTR3B"
        Me.Dgv_GSTR3B.Visible = False
        Me.Controls.Add(Me.Dgv_GSTR3B)
        Me.DataGridViewTextBoxColumn65.HeaderText = "arr List"
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn66.HeaderText = "arr List10"
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn67.HeaderText = "arr List20"
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn68.HeaderText = "arr List30"
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn69.HeaderText = "arr List40"
        Me.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69"
        Me.DataGridViewTextBoxColumn70.HeaderText = "arr List50"
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn71.HeaderText = "arr List60"
        Me.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71"
        Me.DataGridViewTextBoxColumn72.HeaderText = "arr List70"
        Me.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72"
        '
        'Dgv_Purchase
        '
        Me.Dgv_Purchase.AllowUserToAddRows = False
        Me.Dgv_Purchase.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn73, Me.DataGridViewTextBoxColumn74, Me.DataGridViewTextBoxColumn75, Me.DataGridViewTextBoxColumn76, Me.DataGridViewTextBoxColumn77, Me.Column28, Me.DataGridViewTextBoxColumn78, Me.DataGridViewTextBoxColumn79, Me.DataGridViewTextBoxColumn80})
        Me.Dgv_Purchase.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_Purchase.Name = "Dgv_Purchase"
        Me.Dgv_Purchase.Visible = False
        Me.Controls.Add(Me.Dgv_Purchase)
        Me.DataGridViewTextBoxColumn73.HeaderText = "Column1"
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn74.HeaderText = "Column2"
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn75.HeaderText = "Column3"
        Me.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75"
        Me.DataGridViewTextBoxColumn76.HeaderText = "Column4"
        Me.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76"
        Me.DataGridViewTextBoxColumn77.HeaderText = "Column5"
        Me.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77"
        Me.Column28.HeaderText = "Column6"
        Me.Column28.Name = "Column28"
        Me.DataGridViewTextBoxColumn78.HeaderText = "Column7"
        Me.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78"
        Me.DataGridViewTextBoxColumn79.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn79.Name = "DataGridViewTextBoxColumn79"
        Me.DataGridViewTextBoxColumn80.HeaderText = "Column9"
        Me.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80"
        '
        'DGV_GI_Display
        '
        Me.DGV_GI_Display.AllowUserToAddRows = False
        Me.DGV_GI_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn166, Me.DataGridViewTextBoxColumn167, Me.DataGridViewTextBoxColumn168, Me.DataGridViewTextBoxColumn169, Me.DataGridViewTextBoxColumn170, Me.DataGridViewTextBoxColumn171, Me.DataGridViewTextBoxColumn172, Me.DataGridViewTextBoxColumn173, Me.DataGridViewTextBoxColumn174, Me.DataGridViewTextBoxColumn175, Me.DataGridViewTextBoxColumn176, Me.DataGridViewTextBoxColumn177, Me.DataGridViewTextBoxColumn178, Me.DataGridViewTextBoxColumn179, Me.DataGridViewTextBoxColumn180, Me.Column13, Me.DataGridViewTextBoxColumn181})
        Me.DGV_GI_Display.Location = New System.Drawing.Point(0, 0)
        Me.DGV_GI_Display.Name = "DGV_GI_Display"
        Me.DGV_GI_Display.Visible = False
        Me.Controls.Add(Me.DGV_GI_Display)
        Me.DataGridViewTextBoxColumn166.HeaderText = "sttnam"
        Me.DataGridViewTextBoxColumn166.Name = "DataGridViewTextBoxColumn166"
        Me.DataGridViewTextBoxColumn167.HeaderText = "gregty"
        Me.DataGridViewTextBoxColumn167.Name = "DataGridViewTextBoxColumn167"
        Me.DataGridViewTextBoxColumn168.HeaderText = "istnap"
        Me.DataGridViewTextBoxColumn168.Name = "DataGridViewTextBoxColumn168"
        Me.DataGridViewTextBoxColumn169.HeaderText = "gregnm"
        Me.DataGridViewTextBoxColumn169.Name = "DataGridViewTextBoxColumn169"
        Me.DataGridViewTextBoxColumn170.HeaderText = "gstdat"
        Me.DataGridViewTextBoxColumn170.Name = "DataGridViewTextBoxColumn170"
        Me.DataGridViewTextBoxColumn171.HeaderText = "gpcwt1"
        Me.DataGridViewTextBoxColumn171.Name = "DataGridViewTextBoxColumn171"
        Me.DataGridViewTextBoxColumn172.HeaderText = "reglit"
        Me.DataGridViewTextBoxColumn172.Name = "DataGridViewTextBoxColumn172"
        Me.DataGridViewTextBoxColumn173.HeaderText = "istnfi"
        Me.DataGridViewTextBoxColumn173.Name = "DataGridViewTextBoxColumn173"
        Me.DataGridViewTextBoxColumn174.HeaderText = "istnfp"
        Me.DataGridViewTextBoxColumn174.Name = "DataGridViewTextBoxColumn174"
        Me.DataGridViewTextBoxColumn175.HeaderText = "istnft"
        Me.DataGridViewTextBoxColumn175.Name = "DataGridViewTextBoxColumn175"
        Me.DataGridViewTextBoxColumn176.HeaderText = "istnlm"
        Me.DataGridViewTextBoxColumn176.Name = "DataGridViewTextBoxColumn176"
        Me.DataGridViewTextBoxColumn177.HeaderText = "istnam"
        Me.DataGridViewTextBoxColumn177.Name = "DataGridViewTextBoxColumn177"
        Me.DataGridViewTextBoxColumn178.HeaderText = "istnad"
        Me.DataGridViewTextBoxColumn178.Name = "DataGridViewTextBoxColumn178"
        Me.DataGridViewTextBoxColumn179.HeaderText = "advrec"
        Me.DataGridViewTextBoxColumn179.Name = "DataGridViewTextBoxColumn179"
        Me.DataGridViewTextBoxColumn180.HeaderText = "f Display Name"
        Me.DataGridViewTextBoxColumn180.Name = "DataGridViewTextBoxColumn180"
        Me.Column13.HeaderText = "t Display Name"
        Me.Column13.Name = "Column13"
        Me.DataGridViewTextBoxColumn181.HeaderText = "gstrcn"
        Me.DataGridViewTextBoxColumn181.Name = "DataGridViewTextBoxColumn181"
        '
        'DGV_DataGridView1
        '
        Me.DGV_DataGridView1.AllowUserToAddRows = False
        Me.DGV_DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DGV_DataGridView1.Name = "DGV_DataGridView1"
        Me.DGV_DataGridView1.Visible = False
        Me.Controls.Add(Me.DGV_DataGridView1)
        '
        'Dgv_EXEMP
        '
        Me.Dgv_EXEMP.AllowUserToAddRows = False
        Me.Dgv_EXEMP.Location = New System.Drawing.Point(0, 0)
        Me.Dgv_EXEMP.Name = "Dgv_EXEMP"
        Me.Dgv_EXEMP.Visible = False
        Me.Controls.Add(Me.Dgv_EXEMP)
        '
        'Frm_MasterInfo
        '
        Me.ClientSize = New System.Drawing.Size(920, 594)
        Me.Controls.Add(Me.tabDataTopLast)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Frm_MasterInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Master Info"
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_Display2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTRates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTUQC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTR1DocSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTR1Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_EmailID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTR2HSNSACSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTR2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_GSTR3B, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_Purchase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_GI_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_EXEMP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDataTopLast.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
