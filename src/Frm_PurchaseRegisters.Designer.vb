Partial Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_PurchaseRegisters))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_Columnar = New System.Windows.Forms.RadioButton()
        Me.Rb_Extract = New System.Windows.Forms.RadioButton()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Grp_Vouchers = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_PlaceofSupply_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_StateName_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRegType_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyGSTIN_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines_Vch = New System.Windows.Forms.CheckBox()
        Me.Grp_Period_Vch = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway_Vch = New System.Windows.Forms.RadioButton()
        Me.Grp_Custom_Vch = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom_Vch = New System.Windows.Forms.RadioButton()
        Me.Chk_PartyLedgerName_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration_Vch = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Rb_Summary_Vch = New System.Windows.Forms.RadioButton()
        Me.Rb_Details_Vch = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DGV_Display_Vch = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MonthWise = New System.Windows.Forms.TabPage()
        Me.Grp_Equal1 = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName1 = New System.Windows.Forms.ComboBox()
        Me.Grp_OptionalFlds = New System.Windows.Forms.GroupBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DisplayMonthWise = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_MW_Narration = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_PartyGSTIN = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_PlaceofSupply = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_GSTRegType = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_StateName = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_PartyLedgerName = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Grp_DisplayOptions = New System.Windows.Forms.GroupBox()
        Me.Rb_MW_Details = New System.Windows.Forms.RadioButton()
        Me.Rb_MW_Summary = New System.Windows.Forms.RadioButton()
        Me.Grp_Period = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Txt_FinYear = New System.Windows.Forms.TextBox()
        Me.Grp_Extract = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_PurchaseVoucher_Ext = New System.Windows.Forms.CheckBox()
        Me.Grp_Period_Ext = New System.Windows.Forms.GroupBox()
        Me.DGV_PurchaseExtract = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_Custom_Ext = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway_Ext = New System.Windows.Forms.RadioButton()
        Me.DGV_Display_Ext = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Custom_Ext = New System.Windows.Forms.RadioButton()
        Me.Rb_Group_Ext = New System.Windows.Forms.RadioButton()
        Me.Grp_DisplayOptionExt = New System.Windows.Forms.GroupBox()
        Me.Chk_PE_Group = New System.Windows.Forms.CheckBox()
        Me.Chk_PE_Summary = New System.Windows.Forms.CheckBox()
        Me.Chk_PE_Details = New System.Windows.Forms.CheckBox()
        Me.Rb_Summary_Ext = New System.Windows.Forms.RadioButton()
        Me.Rb_Details_Ext = New System.Windows.Forms.RadioButton()
        Me.Grp_Columnar = New System.Windows.Forms.GroupBox()
        Me.Chk_GroupByLedgerNames = New System.Windows.Forms.CheckBox()
        Me.Grp_Period_Col = New System.Windows.Forms.GroupBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Dgv_Purchase1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.DataGridViewTextBoxColumn65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_PurchaseColumnarNo = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SupplierInvoiceNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Grp_Custom_Col = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Chk_PartyTaxRegNo = New System.Windows.Forms.CheckBox()
        Me.Chk_ServiceTaxRegNo = New System.Windows.Forms.CheckBox()
        Me.Chk_ExRegNo = New System.Windows.Forms.CheckBox()
        Me.Chk_CSTNumber = New System.Windows.Forms.CheckBox()
        Me.Chk_Alternateunits = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Grp_Show = New System.Windows.Forms.GroupBox()
        Me.Dgv_Purchase = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn79 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn80 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn81 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Chk_GSTIN_UIN = New System.Windows.Forms.CheckBox()
        Me.Chk_Add_Cost = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyAddr = New System.Windows.Forms.CheckBox()
        Me.Chk_VoucherType = New System.Windows.Forms.CheckBox()
        Me.Chk_VoucherNumber = New System.Windows.Forms.CheckBox()
        Me.Chk_SupInvNo = New System.Windows.Forms.CheckBox()
        Me.Chk_SupplierName = New System.Windows.Forms.CheckBox()
        Me.Chk_PAN = New System.Windows.Forms.CheckBox()
        Me.Chk_VoucherNarration = New System.Windows.Forms.CheckBox()
        Me.Chk_OrderDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_Receipt_DispatchDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_Import_ExportDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_QuantityDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_RateDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_ItemValue = New System.Windows.Forms.CheckBox()
        Me.Grp_DisplayOption_Col = New System.Windows.Forms.GroupBox()
        Me.Grp_AccountingInventory = New System.Windows.Forms.GroupBox()
        Me.Rb_AI_ColumnWise = New System.Windows.Forms.RadioButton()
        Me.Rb_AI_RowWise = New System.Windows.Forms.RadioButton()
        Me.Rb_SelectedLedgers = New System.Windows.Forms.RadioButton()
        Me.Rb_ColumnWise = New System.Windows.Forms.RadioButton()
        Me.Rb_RowWise = New System.Windows.Forms.RadioButton()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn89 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn90 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn91 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn92 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn93 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn94 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn95 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_Vouchers.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.Grp_Period_Vch.SuspendLayout()
        Me.Grp_Custom_Vch.SuspendLayout()
        CType(Me.DGV_Display_Vch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MonthWise.SuspendLayout()
        Me.Grp_Equal1.SuspendLayout()
        Me.Grp_OptionalFlds.SuspendLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayMonthWise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_DisplayOptions.SuspendLayout()
        Me.Grp_Period.SuspendLayout()
        Me.Grp_Extract.SuspendLayout()
        Me.Grp_Period_Ext.SuspendLayout()
        CType(Me.DGV_PurchaseExtract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Custom_Ext.SuspendLayout()
        CType(Me.DGV_Display_Ext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_DisplayOptionExt.SuspendLayout()
        Me.Grp_Columnar.SuspendLayout()
        Me.Grp_Period_Col.SuspendLayout()
        CType(Me.Dgv_Purchase1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_PurchaseColumnarNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Custom_Col.SuspendLayout()
        Me.Grp_Show.SuspendLayout()
        CType(Me.Dgv_Purchase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_DisplayOption_Col.SuspendLayout()
        Me.Grp_AccountingInventory.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_Columnar)
        Me.GroupBox1.Controls.Add(Me.Rb_Extract)
        Me.GroupBox1.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(727, 62)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Options :"
        '
        'Rb_Columnar
        '
        Me.Rb_Columnar.AutoSize = True
        Me.Rb_Columnar.Location = New System.Drawing.Point(456, 26)
        Me.Rb_Columnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Columnar.Name = "Rb_Columnar"
        Me.Rb_Columnar.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Columnar.TabIndex = 2
        Me.Rb_Columnar.Text = "Columnar"
        Me.Rb_Columnar.UseVisualStyleBackColor = True
        '
        'Rb_Extract
        '
        Me.Rb_Extract.AutoSize = True
        Me.Rb_Extract.Location = New System.Drawing.Point(291, 26)
        Me.Rb_Extract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Extract.Name = "Rb_Extract"
        Me.Rb_Extract.Size = New System.Drawing.Size(68, 20)
        Me.Rb_Extract.TabIndex = 1
        Me.Rb_Extract.Text = "Extract"
        Me.Rb_Extract.UseVisualStyleBackColor = True
        '
        'Rb_Vouchers
        '
        Me.Rb_Vouchers.AutoSize = True
        Me.Rb_Vouchers.Checked = True
        Me.Rb_Vouchers.Location = New System.Drawing.Point(112, 26)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.TabStop = True
        Me.Rb_Vouchers.Text = "Vouchers"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(525, 543)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 33)
        Me.Btn_OK.TabIndex = 17
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(633, 543)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Cancel.TabIndex = 16
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(115, 543)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 33)
        Me.Btn_QuickTip.TabIndex = 15
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(7, 543)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Help.TabIndex = 14
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Grp_Vouchers
        '
        Me.Grp_Vouchers.Controls.Add(Me.TabControl1)
        Me.Grp_Vouchers.Location = New System.Drawing.Point(7, 79)
        Me.Grp_Vouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Vouchers.Name = "Grp_Vouchers"
        Me.Grp_Vouchers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Vouchers.Size = New System.Drawing.Size(727, 457)
        Me.Grp_Vouchers.TabIndex = 18
        Me.Grp_Vouchers.TabStop = False
        Me.Grp_Vouchers.Text = "Vouchers :"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.MonthWise)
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 19)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(719, 434)
        Me.TabControl1.TabIndex = 5
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_PlaceofSupply_Vch)
        Me.Input.Controls.Add(Me.Chk_StateName_Vch)
        Me.Input.Controls.Add(Me.Chk_GSTRegType_Vch)
        Me.Input.Controls.Add(Me.Chk_PartyGSTIN_Vch)
        Me.Input.Controls.Add(Me.Chk_Trans_PriGrp_Vch)
        Me.Input.Controls.Add(Me.Chk_Trans_Parent_Vch)
        Me.Input.Controls.Add(Me.Chk_Trendlines_Vch)
        Me.Input.Controls.Add(Me.Grp_Period_Vch)
        Me.Input.Controls.Add(Me.Chk_PartyLedgerName_Vch)
        Me.Input.Controls.Add(Me.Chk_Narration_Vch)
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Rb_Summary_Vch)
        Me.Input.Controls.Add(Me.Rb_Details_Vch)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Controls.Add(Me.DGV_Display_Vch)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(711, 400)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Chk_PlaceofSupply_Vch
        '
        Me.Chk_PlaceofSupply_Vch.AutoSize = True
        Me.Chk_PlaceofSupply_Vch.Checked = True
        Me.Chk_PlaceofSupply_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PlaceofSupply_Vch.Location = New System.Drawing.Point(400, 286)
        Me.Chk_PlaceofSupply_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PlaceofSupply_Vch.Name = "Chk_PlaceofSupply_Vch"
        Me.Chk_PlaceofSupply_Vch.Size = New System.Drawing.Size(123, 20)
        Me.Chk_PlaceofSupply_Vch.TabIndex = 177
        Me.Chk_PlaceofSupply_Vch.Text = "Place of Supply"
        Me.Chk_PlaceofSupply_Vch.UseVisualStyleBackColor = True
        '
        'Chk_StateName_Vch
        '
        Me.Chk_StateName_Vch.AutoSize = True
        Me.Chk_StateName_Vch.Checked = True
        Me.Chk_StateName_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_StateName_Vch.Location = New System.Drawing.Point(400, 260)
        Me.Chk_StateName_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_StateName_Vch.Name = "Chk_StateName_Vch"
        Me.Chk_StateName_Vch.Size = New System.Drawing.Size(60, 20)
        Me.Chk_StateName_Vch.TabIndex = 176
        Me.Chk_StateName_Vch.Text = "State"
        Me.Chk_StateName_Vch.UseVisualStyleBackColor = True
        '
        'Chk_GSTRegType_Vch
        '
        Me.Chk_GSTRegType_Vch.AutoSize = True
        Me.Chk_GSTRegType_Vch.Checked = True
        Me.Chk_GSTRegType_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_GSTRegType_Vch.Location = New System.Drawing.Point(400, 234)
        Me.Chk_GSTRegType_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GSTRegType_Vch.Name = "Chk_GSTRegType_Vch"
        Me.Chk_GSTRegType_Vch.Size = New System.Drawing.Size(131, 20)
        Me.Chk_GSTRegType_Vch.TabIndex = 175
        Me.Chk_GSTRegType_Vch.Text = "GST Regn. Type"
        Me.Chk_GSTRegType_Vch.UseVisualStyleBackColor = True
        '
        'Chk_PartyGSTIN_Vch
        '
        Me.Chk_PartyGSTIN_Vch.AutoSize = True
        Me.Chk_PartyGSTIN_Vch.Checked = True
        Me.Chk_PartyGSTIN_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyGSTIN_Vch.Location = New System.Drawing.Point(400, 208)
        Me.Chk_PartyGSTIN_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyGSTIN_Vch.Name = "Chk_PartyGSTIN_Vch"
        Me.Chk_PartyGSTIN_Vch.Size = New System.Drawing.Size(104, 20)
        Me.Chk_PartyGSTIN_Vch.TabIndex = 174
        Me.Chk_PartyGSTIN_Vch.Text = "Party GSTIN"
        Me.Chk_PartyGSTIN_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Trans_PriGrp_Vch
        '
        Me.Chk_Trans_PriGrp_Vch.AutoSize = True
        Me.Chk_Trans_PriGrp_Vch.Location = New System.Drawing.Point(215, 286)
        Me.Chk_Trans_PriGrp_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp_Vch.Name = "Chk_Trans_PriGrp_Vch"
        Me.Chk_Trans_PriGrp_Vch.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp_Vch.TabIndex = 171
        Me.Chk_Trans_PriGrp_Vch.Text = "Primary Group"
        Me.Chk_Trans_PriGrp_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent_Vch
        '
        Me.Chk_Trans_Parent_Vch.AutoSize = True
        Me.Chk_Trans_Parent_Vch.Location = New System.Drawing.Point(215, 260)
        Me.Chk_Trans_Parent_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent_Vch.Name = "Chk_Trans_Parent_Vch"
        Me.Chk_Trans_Parent_Vch.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent_Vch.TabIndex = 170
        Me.Chk_Trans_Parent_Vch.Text = "Parent"
        Me.Chk_Trans_Parent_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Trendlines_Vch
        '
        Me.Chk_Trendlines_Vch.AutoSize = True
        Me.Chk_Trendlines_Vch.Location = New System.Drawing.Point(215, 311)
        Me.Chk_Trendlines_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trendlines_Vch.Name = "Chk_Trendlines_Vch"
        Me.Chk_Trendlines_Vch.Size = New System.Drawing.Size(93, 20)
        Me.Chk_Trendlines_Vch.TabIndex = 110
        Me.Chk_Trendlines_Vch.Text = "Trendlines"
        Me.Chk_Trendlines_Vch.UseVisualStyleBackColor = True
        '
        'Grp_Period_Vch
        '
        Me.Grp_Period_Vch.Controls.Add(Me.Rb_TallyGateway_Vch)
        Me.Grp_Period_Vch.Controls.Add(Me.Grp_Custom_Vch)
        Me.Grp_Period_Vch.Controls.Add(Me.Rb_Custom_Vch)
        Me.Grp_Period_Vch.Location = New System.Drawing.Point(81, 12)
        Me.Grp_Period_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_Vch.Name = "Grp_Period_Vch"
        Me.Grp_Period_Vch.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_Vch.Size = New System.Drawing.Size(475, 126)
        Me.Grp_Period_Vch.TabIndex = 45
        Me.Grp_Period_Vch.TabStop = False
        Me.Grp_Period_Vch.Text = "Period"
        '
        'Rb_TallyGateway_Vch
        '
        Me.Rb_TallyGateway_Vch.AutoSize = True
        Me.Rb_TallyGateway_Vch.Checked = True
        Me.Rb_TallyGateway_Vch.Location = New System.Drawing.Point(40, 20)
        Me.Rb_TallyGateway_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway_Vch.Name = "Rb_TallyGateway_Vch"
        Me.Rb_TallyGateway_Vch.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway_Vch.TabIndex = 37
        Me.Rb_TallyGateway_Vch.TabStop = True
        Me.Rb_TallyGateway_Vch.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Vch.UseVisualStyleBackColor = True
        '
        'Grp_Custom_Vch
        '
        Me.Grp_Custom_Vch.Controls.Add(Me.Label2)
        Me.Grp_Custom_Vch.Controls.Add(Me.Dtp_EndDate_Vch)
        Me.Grp_Custom_Vch.Controls.Add(Me.Dtp_StartDate_Vch)
        Me.Grp_Custom_Vch.Controls.Add(Me.Label6)
        Me.Grp_Custom_Vch.Location = New System.Drawing.Point(132, 41)
        Me.Grp_Custom_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Vch.Name = "Grp_Custom_Vch"
        Me.Grp_Custom_Vch.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Vch.Size = New System.Drawing.Size(339, 80)
        Me.Grp_Custom_Vch.TabIndex = 39
        Me.Grp_Custom_Vch.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 46)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Vch
        '
        Me.Dtp_EndDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Vch.Location = New System.Drawing.Point(160, 46)
        Me.Dtp_EndDate_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate_Vch.Name = "Dtp_EndDate_Vch"
        Me.Dtp_EndDate_Vch.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate_Vch.TabIndex = 30
        '
        'Dtp_StartDate_Vch
        '
        Me.Dtp_StartDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Vch.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate_Vch.Name = "Dtp_StartDate_Vch"
        Me.Dtp_StartDate_Vch.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate_Vch.TabIndex = 29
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
        'Rb_Custom_Vch
        '
        Me.Rb_Custom_Vch.AutoSize = True
        Me.Rb_Custom_Vch.Location = New System.Drawing.Point(208, 20)
        Me.Rb_Custom_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom_Vch.Name = "Rb_Custom_Vch"
        Me.Rb_Custom_Vch.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom_Vch.TabIndex = 38
        Me.Rb_Custom_Vch.Text = "Custom Period"
        Me.Rb_Custom_Vch.UseVisualStyleBackColor = True
        '
        'Chk_PartyLedgerName_Vch
        '
        Me.Chk_PartyLedgerName_Vch.AutoSize = True
        Me.Chk_PartyLedgerName_Vch.Checked = True
        Me.Chk_PartyLedgerName_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedgerName_Vch.Location = New System.Drawing.Point(215, 234)
        Me.Chk_PartyLedgerName_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedgerName_Vch.Name = "Chk_PartyLedgerName_Vch"
        Me.Chk_PartyLedgerName_Vch.Size = New System.Drawing.Size(143, 20)
        Me.Chk_PartyLedgerName_Vch.TabIndex = 31
        Me.Chk_PartyLedgerName_Vch.Text = "Show Party Names"
        Me.Chk_PartyLedgerName_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Narration_Vch
        '
        Me.Chk_Narration_Vch.AutoSize = True
        Me.Chk_Narration_Vch.Checked = True
        Me.Chk_Narration_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration_Vch.Location = New System.Drawing.Point(215, 208)
        Me.Chk_Narration_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Narration_Vch.Name = "Chk_Narration_Vch"
        Me.Chk_Narration_Vch.Size = New System.Drawing.Size(127, 20)
        Me.Chk_Narration_Vch.TabIndex = 30
        Me.Chk_Narration_Vch.Text = "Show Narrations"
        Me.Chk_Narration_Vch.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(83, 182)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 16)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Select the Optional Fields :"
        '
        'Rb_Summary_Vch
        '
        Me.Rb_Summary_Vch.AutoSize = True
        Me.Rb_Summary_Vch.Location = New System.Drawing.Point(327, 149)
        Me.Rb_Summary_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Summary_Vch.Name = "Rb_Summary_Vch"
        Me.Rb_Summary_Vch.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary_Vch.TabIndex = 25
        Me.Rb_Summary_Vch.Text = "Summary"
        Me.Rb_Summary_Vch.UseVisualStyleBackColor = True
        '
        'Rb_Details_Vch
        '
        Me.Rb_Details_Vch.AutoSize = True
        Me.Rb_Details_Vch.Checked = True
        Me.Rb_Details_Vch.Location = New System.Drawing.Point(215, 149)
        Me.Rb_Details_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Details_Vch.Name = "Rb_Details_Vch"
        Me.Rb_Details_Vch.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details_Vch.TabIndex = 24
        Me.Rb_Details_Vch.TabStop = True
        Me.Rb_Details_Vch.Text = "Details"
        Me.Rb_Details_Vch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(83, 149)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Display Option:"
        '
        'DGV_Display_Vch
        '
        Me.DGV_Display_Vch.AllowUserToAddRows = False
        Me.DGV_Display_Vch.AllowUserToDeleteRows = False
        Me.DGV_Display_Vch.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_Vch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Vch.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14})
        Me.DGV_Display_Vch.Location = New System.Drawing.Point(87, 208)
        Me.DGV_Display_Vch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display_Vch.Name = "DGV_Display_Vch"
        Me.DGV_Display_Vch.ReadOnly = True
        Me.DGV_Display_Vch.RowHeadersWidth = 51
        Me.DGV_Display_Vch.Size = New System.Drawing.Size(104, 28)
        Me.DGV_Display_Vch.TabIndex = 19
        Me.DGV_Display_Vch.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column3
        '
        Me.Column3.HeaderText = "Vch Type"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "Vch No."
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit Amount"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit Amount"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "PartyName"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Narration"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Parent"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "PrimaryGroup"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "PartyGSTIN"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'Column12
        '
        Me.Column12.HeaderText = "GST_Registration_Type"
        Me.Column12.MinimumWidth = 6
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.Width = 125
        '
        'Column13
        '
        Me.Column13.HeaderText = "State"
        Me.Column13.MinimumWidth = 6
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 125
        '
        'Column14
        '
        Me.Column14.HeaderText = "Place_of_Supply"
        Me.Column14.MinimumWidth = 6
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Width = 125
        '
        'MonthWise
        '
        Me.MonthWise.BackColor = System.Drawing.SystemColors.Control
        Me.MonthWise.Controls.Add(Me.Grp_Equal1)
        Me.MonthWise.Controls.Add(Me.Grp_OptionalFlds)
        Me.MonthWise.Controls.Add(Me.Grp_DisplayOptions)
        Me.MonthWise.Controls.Add(Me.Grp_Period)
        Me.MonthWise.Location = New System.Drawing.Point(4, 30)
        Me.MonthWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MonthWise.Name = "MonthWise"
        Me.MonthWise.Size = New System.Drawing.Size(711, 397)
        Me.MonthWise.TabIndex = 1
        Me.MonthWise.Text = "Month-wise"
        '
        'Grp_Equal1
        '
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectAll1)
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectLedger1)
        Me.Grp_Equal1.Controls.Add(Me.Cbo_LedgerName1)
        Me.Grp_Equal1.Location = New System.Drawing.Point(445, 18)
        Me.Grp_Equal1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal1.Name = "Grp_Equal1"
        Me.Grp_Equal1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal1.Size = New System.Drawing.Size(260, 290)
        Me.Grp_Equal1.TabIndex = 188
        Me.Grp_Equal1.TabStop = False
        Me.Grp_Equal1.Text = "Ledgers under Sundry Debtors :"
        '
        'Chk_SelectAll1
        '
        Me.Chk_SelectAll1.AutoSize = True
        Me.Chk_SelectAll1.Location = New System.Drawing.Point(9, 260)
        Me.Chk_SelectAll1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll1.Name = "Chk_SelectAll1"
        Me.Chk_SelectAll1.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll1.TabIndex = 54
        Me.Chk_SelectAll1.Text = "Select All"
        Me.Chk_SelectAll1.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.CheckOnClick = True
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.HorizontalScrollbar = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(9, 64)
        Me.Chk_SelectLedger1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(243, 174)
        Me.Chk_SelectLedger1.TabIndex = 53
        '
        'Cbo_LedgerName1
        '
        Me.Cbo_LedgerName1.FormattingEnabled = True
        Me.Cbo_LedgerName1.Location = New System.Drawing.Point(9, 28)
        Me.Cbo_LedgerName1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerName1.Name = "Cbo_LedgerName1"
        Me.Cbo_LedgerName1.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_LedgerName1.TabIndex = 52
        '
        'Grp_OptionalFlds
        '
        Me.Grp_OptionalFlds.Controls.Add(Me.DGV_DisplayExt)
        Me.Grp_OptionalFlds.Controls.Add(Me.DGV_DisplayMonthWise)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_Narration)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_PartyGSTIN)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_PlaceofSupply)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_GSTRegType)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_StateName)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_PartyLedgerName)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_Trans_Parent)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_Trans_PriGrp)
        Me.Grp_OptionalFlds.Location = New System.Drawing.Point(7, 156)
        Me.Grp_OptionalFlds.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OptionalFlds.Name = "Grp_OptionalFlds"
        Me.Grp_OptionalFlds.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OptionalFlds.Size = New System.Drawing.Size(431, 153)
        Me.Grp_OptionalFlds.TabIndex = 187
        Me.Grp_OptionalFlds.TabStop = False
        Me.Grp_OptionalFlds.Text = "Select the Optional Fields :"
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(8, 82)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(72, 48)
        Me.DGV_DisplayExt.TabIndex = 183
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
        'DGV_DisplayMonthWise
        '
        Me.DGV_DisplayMonthWise.AllowUserToAddRows = False
        Me.DGV_DisplayMonthWise.AllowUserToDeleteRows = False
        Me.DGV_DisplayMonthWise.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayMonthWise.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayMonthWise.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21})
        Me.DGV_DisplayMonthWise.Location = New System.Drawing.Point(8, 28)
        Me.DGV_DisplayMonthWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayMonthWise.Name = "DGV_DisplayMonthWise"
        Me.DGV_DisplayMonthWise.ReadOnly = True
        Me.DGV_DisplayMonthWise.RowHeadersWidth = 51
        Me.DGV_DisplayMonthWise.Size = New System.Drawing.Size(72, 48)
        Me.DGV_DisplayMonthWise.TabIndex = 182
        Me.DGV_DisplayMonthWise.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 350
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 150
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "PartyGSTIN"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 125
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "GST_Registration_Type"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 125
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "State"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Place_of_Supply"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 125
        '
        'Chk_MW_Narration
        '
        Me.Chk_MW_Narration.AutoSize = True
        Me.Chk_MW_Narration.Checked = True
        Me.Chk_MW_Narration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_Narration.Location = New System.Drawing.Point(99, 28)
        Me.Chk_MW_Narration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_Narration.Name = "Chk_MW_Narration"
        Me.Chk_MW_Narration.Size = New System.Drawing.Size(127, 20)
        Me.Chk_MW_Narration.TabIndex = 174
        Me.Chk_MW_Narration.Text = "Show Narrations"
        Me.Chk_MW_Narration.UseVisualStyleBackColor = True
        '
        'Chk_MW_PartyGSTIN
        '
        Me.Chk_MW_PartyGSTIN.AutoSize = True
        Me.Chk_MW_PartyGSTIN.Checked = True
        Me.Chk_MW_PartyGSTIN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_PartyGSTIN.Location = New System.Drawing.Point(271, 28)
        Me.Chk_MW_PartyGSTIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_PartyGSTIN.Name = "Chk_MW_PartyGSTIN"
        Me.Chk_MW_PartyGSTIN.Size = New System.Drawing.Size(104, 20)
        Me.Chk_MW_PartyGSTIN.TabIndex = 178
        Me.Chk_MW_PartyGSTIN.Text = "Party GSTIN"
        Me.Chk_MW_PartyGSTIN.UseVisualStyleBackColor = True
        '
        'Chk_MW_PlaceofSupply
        '
        Me.Chk_MW_PlaceofSupply.AutoSize = True
        Me.Chk_MW_PlaceofSupply.Checked = True
        Me.Chk_MW_PlaceofSupply.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_PlaceofSupply.Location = New System.Drawing.Point(271, 110)
        Me.Chk_MW_PlaceofSupply.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_PlaceofSupply.Name = "Chk_MW_PlaceofSupply"
        Me.Chk_MW_PlaceofSupply.Size = New System.Drawing.Size(123, 20)
        Me.Chk_MW_PlaceofSupply.TabIndex = 181
        Me.Chk_MW_PlaceofSupply.Text = "Place of Supply"
        Me.Chk_MW_PlaceofSupply.UseVisualStyleBackColor = True
        '
        'Chk_MW_GSTRegType
        '
        Me.Chk_MW_GSTRegType.AutoSize = True
        Me.Chk_MW_GSTRegType.Checked = True
        Me.Chk_MW_GSTRegType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_GSTRegType.Location = New System.Drawing.Point(271, 55)
        Me.Chk_MW_GSTRegType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_GSTRegType.Name = "Chk_MW_GSTRegType"
        Me.Chk_MW_GSTRegType.Size = New System.Drawing.Size(131, 20)
        Me.Chk_MW_GSTRegType.TabIndex = 179
        Me.Chk_MW_GSTRegType.Text = "GST Regn. Type"
        Me.Chk_MW_GSTRegType.UseVisualStyleBackColor = True
        '
        'Chk_MW_StateName
        '
        Me.Chk_MW_StateName.AutoSize = True
        Me.Chk_MW_StateName.Checked = True
        Me.Chk_MW_StateName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_StateName.Location = New System.Drawing.Point(271, 82)
        Me.Chk_MW_StateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_StateName.Name = "Chk_MW_StateName"
        Me.Chk_MW_StateName.Size = New System.Drawing.Size(60, 20)
        Me.Chk_MW_StateName.TabIndex = 180
        Me.Chk_MW_StateName.Text = "State"
        Me.Chk_MW_StateName.UseVisualStyleBackColor = True
        '
        'Chk_MW_PartyLedgerName
        '
        Me.Chk_MW_PartyLedgerName.AutoSize = True
        Me.Chk_MW_PartyLedgerName.Checked = True
        Me.Chk_MW_PartyLedgerName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_PartyLedgerName.Location = New System.Drawing.Point(99, 55)
        Me.Chk_MW_PartyLedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_PartyLedgerName.Name = "Chk_MW_PartyLedgerName"
        Me.Chk_MW_PartyLedgerName.Size = New System.Drawing.Size(143, 20)
        Me.Chk_MW_PartyLedgerName.TabIndex = 175
        Me.Chk_MW_PartyLedgerName.Text = "Show Party Names"
        Me.Chk_MW_PartyLedgerName.UseVisualStyleBackColor = True
        '
        'Chk_MW_Trans_Parent
        '
        Me.Chk_MW_Trans_Parent.AutoSize = True
        Me.Chk_MW_Trans_Parent.Location = New System.Drawing.Point(99, 82)
        Me.Chk_MW_Trans_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_Trans_Parent.Name = "Chk_MW_Trans_Parent"
        Me.Chk_MW_Trans_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_MW_Trans_Parent.TabIndex = 176
        Me.Chk_MW_Trans_Parent.Text = "Parent"
        Me.Chk_MW_Trans_Parent.UseVisualStyleBackColor = True
        '
        'Chk_MW_Trans_PriGrp
        '
        Me.Chk_MW_Trans_PriGrp.AutoSize = True
        Me.Chk_MW_Trans_PriGrp.Location = New System.Drawing.Point(99, 110)
        Me.Chk_MW_Trans_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_MW_Trans_PriGrp.Name = "Chk_MW_Trans_PriGrp"
        Me.Chk_MW_Trans_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_MW_Trans_PriGrp.TabIndex = 177
        Me.Chk_MW_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_MW_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Grp_DisplayOptions
        '
        Me.Grp_DisplayOptions.Controls.Add(Me.Rb_MW_Details)
        Me.Grp_DisplayOptions.Controls.Add(Me.Rb_MW_Summary)
        Me.Grp_DisplayOptions.Location = New System.Drawing.Point(7, 91)
        Me.Grp_DisplayOptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DisplayOptions.Name = "Grp_DisplayOptions"
        Me.Grp_DisplayOptions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DisplayOptions.Size = New System.Drawing.Size(431, 55)
        Me.Grp_DisplayOptions.TabIndex = 186
        Me.Grp_DisplayOptions.TabStop = False
        Me.Grp_DisplayOptions.Text = "Display Option:"
        '
        'Rb_MW_Details
        '
        Me.Rb_MW_Details.AutoSize = True
        Me.Rb_MW_Details.Checked = True
        Me.Rb_MW_Details.Location = New System.Drawing.Point(99, 23)
        Me.Rb_MW_Details.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MW_Details.Name = "Rb_MW_Details"
        Me.Rb_MW_Details.Size = New System.Drawing.Size(70, 20)
        Me.Rb_MW_Details.TabIndex = 53
        Me.Rb_MW_Details.TabStop = True
        Me.Rb_MW_Details.Text = "Details"
        Me.Rb_MW_Details.UseVisualStyleBackColor = True
        '
        'Rb_MW_Summary
        '
        Me.Rb_MW_Summary.AutoSize = True
        Me.Rb_MW_Summary.Location = New System.Drawing.Point(271, 23)
        Me.Rb_MW_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MW_Summary.Name = "Rb_MW_Summary"
        Me.Rb_MW_Summary.Size = New System.Drawing.Size(85, 20)
        Me.Rb_MW_Summary.TabIndex = 54
        Me.Rb_MW_Summary.Text = "Summary"
        Me.Rb_MW_Summary.UseVisualStyleBackColor = True
        '
        'Grp_Period
        '
        Me.Grp_Period.Controls.Add(Me.Label4)
        Me.Grp_Period.Controls.Add(Me.Txt_FinYear)
        Me.Grp_Period.Location = New System.Drawing.Point(7, 21)
        Me.Grp_Period.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period.Name = "Grp_Period"
        Me.Grp_Period.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period.Size = New System.Drawing.Size(431, 60)
        Me.Grp_Period.TabIndex = 185
        Me.Grp_Period.TabStop = False
        Me.Grp_Period.Text = "Period :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(49, 22)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 16)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "Fin. Year Beginning :"
        '
        'Txt_FinYear
        '
        Me.Txt_FinYear.Location = New System.Drawing.Point(207, 22)
        Me.Txt_FinYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_FinYear.MaxLength = 4
        Me.Txt_FinYear.Name = "Txt_FinYear"
        Me.Txt_FinYear.ReadOnly = True
        Me.Txt_FinYear.Size = New System.Drawing.Size(153, 22)
        Me.Txt_FinYear.TabIndex = 74
        '
        'Grp_Extract
        '
        Me.Grp_Extract.Controls.Add(Me.Chk_SelectAll_Ext)
        Me.Grp_Extract.Controls.Add(Me.Chk_PurchaseVoucher_Ext)
        Me.Grp_Extract.Controls.Add(Me.Grp_Period_Ext)
        Me.Grp_Extract.Controls.Add(Me.Rb_Group_Ext)
        Me.Grp_Extract.Controls.Add(Me.Grp_DisplayOptionExt)
        Me.Grp_Extract.Controls.Add(Me.Rb_Summary_Ext)
        Me.Grp_Extract.Controls.Add(Me.Rb_Details_Ext)
        Me.Grp_Extract.Location = New System.Drawing.Point(7, 79)
        Me.Grp_Extract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Extract.Name = "Grp_Extract"
        Me.Grp_Extract.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Extract.Size = New System.Drawing.Size(727, 457)
        Me.Grp_Extract.TabIndex = 19
        Me.Grp_Extract.TabStop = False
        Me.Grp_Extract.Text = "Extract :"
        '
        'Chk_SelectAll_Ext
        '
        Me.Chk_SelectAll_Ext.AutoSize = True
        Me.Chk_SelectAll_Ext.Location = New System.Drawing.Point(288, 282)
        Me.Chk_SelectAll_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll_Ext.Name = "Chk_SelectAll_Ext"
        Me.Chk_SelectAll_Ext.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll_Ext.TabIndex = 52
        Me.Chk_SelectAll_Ext.Text = "Select All"
        Me.Chk_SelectAll_Ext.UseVisualStyleBackColor = True
        '
        'Chk_PurchaseVoucher_Ext
        '
        Me.Chk_PurchaseVoucher_Ext.AutoSize = True
        Me.Chk_PurchaseVoucher_Ext.Checked = True
        Me.Chk_PurchaseVoucher_Ext.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PurchaseVoucher_Ext.Location = New System.Drawing.Point(119, 282)
        Me.Chk_PurchaseVoucher_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PurchaseVoucher_Ext.Name = "Chk_PurchaseVoucher_Ext"
        Me.Chk_PurchaseVoucher_Ext.Size = New System.Drawing.Size(146, 20)
        Me.Chk_PurchaseVoucher_Ext.TabIndex = 51
        Me.Chk_PurchaseVoucher_Ext.Text = "Purchase Vouchers"
        Me.Chk_PurchaseVoucher_Ext.UseVisualStyleBackColor = True
        '
        'Grp_Period_Ext
        '
        Me.Grp_Period_Ext.Controls.Add(Me.DGV_PurchaseExtract)
        Me.Grp_Period_Ext.Controls.Add(Me.Grp_Custom_Ext)
        Me.Grp_Period_Ext.Controls.Add(Me.Rb_TallyGateway_Ext)
        Me.Grp_Period_Ext.Controls.Add(Me.DGV_Display_Ext)
        Me.Grp_Period_Ext.Controls.Add(Me.Rb_Custom_Ext)
        Me.Grp_Period_Ext.Location = New System.Drawing.Point(119, 37)
        Me.Grp_Period_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_Ext.Name = "Grp_Period_Ext"
        Me.Grp_Period_Ext.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_Ext.Size = New System.Drawing.Size(489, 149)
        Me.Grp_Period_Ext.TabIndex = 50
        Me.Grp_Period_Ext.TabStop = False
        Me.Grp_Period_Ext.Text = "Period"
        '
        'DGV_PurchaseExtract
        '
        Me.DGV_PurchaseExtract.AllowUserToAddRows = False
        Me.DGV_PurchaseExtract.AllowUserToDeleteRows = False
        Me.DGV_PurchaseExtract.BackgroundColor = System.Drawing.Color.White
        Me.DGV_PurchaseExtract.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_PurchaseExtract.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28})
        Me.DGV_PurchaseExtract.Location = New System.Drawing.Point(8, 73)
        Me.DGV_PurchaseExtract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_PurchaseExtract.Name = "DGV_PurchaseExtract"
        Me.DGV_PurchaseExtract.ReadOnly = True
        Me.DGV_PurchaseExtract.RowHeadersWidth = 51
        Me.DGV_PurchaseExtract.Size = New System.Drawing.Size(97, 28)
        Me.DGV_PurchaseExtract.TabIndex = 20
        Me.DGV_PurchaseExtract.Visible = False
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
        Me.DataGridViewTextBoxColumn2.HeaderText = "Particulars"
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
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 125
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "PartyGSTIN"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "GST_Registration_Type"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "State"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 125
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Place_of_Supply"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'Grp_Custom_Ext
        '
        Me.Grp_Custom_Ext.Controls.Add(Me.Label5)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_EndDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_StartDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Label7)
        Me.Grp_Custom_Ext.Location = New System.Drawing.Point(141, 49)
        Me.Grp_Custom_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Ext.Name = "Grp_Custom_Ext"
        Me.Grp_Custom_Ext.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Ext.Size = New System.Drawing.Size(339, 94)
        Me.Grp_Custom_Ext.TabIndex = 40
        Me.Grp_Custom_Ext.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(45, 59)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 16)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Ext
        '
        Me.Dtp_EndDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Ext.Location = New System.Drawing.Point(160, 59)
        Me.Dtp_EndDate_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate_Ext.Name = "Dtp_EndDate_Ext"
        Me.Dtp_EndDate_Ext.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate_Ext.TabIndex = 30
        '
        'Dtp_StartDate_Ext
        '
        Me.Dtp_StartDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Ext.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate_Ext.Name = "Dtp_StartDate_Ext"
        Me.Dtp_StartDate_Ext.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate_Ext.TabIndex = 29
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 16)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(129, 16)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Fin. Year Beginning :"
        '
        'Rb_TallyGateway_Ext
        '
        Me.Rb_TallyGateway_Ext.AutoSize = True
        Me.Rb_TallyGateway_Ext.Checked = True
        Me.Rb_TallyGateway_Ext.Location = New System.Drawing.Point(40, 23)
        Me.Rb_TallyGateway_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway_Ext.Name = "Rb_TallyGateway_Ext"
        Me.Rb_TallyGateway_Ext.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway_Ext.TabIndex = 37
        Me.Rb_TallyGateway_Ext.TabStop = True
        Me.Rb_TallyGateway_Ext.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Ext.UseVisualStyleBackColor = True
        '
        'DGV_Display_Ext
        '
        Me.DGV_Display_Ext.AllowUserToAddRows = False
        Me.DGV_Display_Ext.AllowUserToDeleteRows = False
        Me.DGV_Display_Ext.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_Ext.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Ext.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31})
        Me.DGV_Display_Ext.Location = New System.Drawing.Point(8, 108)
        Me.DGV_Display_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display_Ext.Name = "DGV_Display_Ext"
        Me.DGV_Display_Ext.ReadOnly = True
        Me.DGV_Display_Ext.RowHeadersWidth = 51
        Me.DGV_Display_Ext.Size = New System.Drawing.Size(97, 25)
        Me.DGV_Display_Ext.TabIndex = 19
        Me.DGV_Display_Ext.Visible = False
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 350
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'Rb_Custom_Ext
        '
        Me.Rb_Custom_Ext.AutoSize = True
        Me.Rb_Custom_Ext.Location = New System.Drawing.Point(219, 23)
        Me.Rb_Custom_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom_Ext.Name = "Rb_Custom_Ext"
        Me.Rb_Custom_Ext.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom_Ext.TabIndex = 38
        Me.Rb_Custom_Ext.Text = "Custom Period"
        Me.Rb_Custom_Ext.UseVisualStyleBackColor = True
        '
        'Rb_Group_Ext
        '
        Me.Rb_Group_Ext.AutoSize = True
        Me.Rb_Group_Ext.Location = New System.Drawing.Point(536, 282)
        Me.Rb_Group_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Group_Ext.Name = "Rb_Group_Ext"
        Me.Rb_Group_Ext.Size = New System.Drawing.Size(65, 20)
        Me.Rb_Group_Ext.TabIndex = 48
        Me.Rb_Group_Ext.Text = "Group"
        Me.Rb_Group_Ext.UseVisualStyleBackColor = True
        Me.Rb_Group_Ext.Visible = False
        '
        'Grp_DisplayOptionExt
        '
        Me.Grp_DisplayOptionExt.Controls.Add(Me.Chk_PE_Group)
        Me.Grp_DisplayOptionExt.Controls.Add(Me.Chk_PE_Summary)
        Me.Grp_DisplayOptionExt.Controls.Add(Me.Chk_PE_Details)
        Me.Grp_DisplayOptionExt.Location = New System.Drawing.Point(119, 197)
        Me.Grp_DisplayOptionExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DisplayOptionExt.Name = "Grp_DisplayOptionExt"
        Me.Grp_DisplayOptionExt.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DisplayOptionExt.Size = New System.Drawing.Size(489, 75)
        Me.Grp_DisplayOptionExt.TabIndex = 49
        Me.Grp_DisplayOptionExt.TabStop = False
        Me.Grp_DisplayOptionExt.Text = "Display Options :"
        '
        'Chk_PE_Group
        '
        Me.Chk_PE_Group.AutoSize = True
        Me.Chk_PE_Group.Location = New System.Drawing.Point(351, 33)
        Me.Chk_PE_Group.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PE_Group.Name = "Chk_PE_Group"
        Me.Chk_PE_Group.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PE_Group.TabIndex = 29
        Me.Chk_PE_Group.Text = "Primary Group"
        Me.Chk_PE_Group.UseVisualStyleBackColor = True
        '
        'Chk_PE_Summary
        '
        Me.Chk_PE_Summary.AutoSize = True
        Me.Chk_PE_Summary.Location = New System.Drawing.Point(161, 33)
        Me.Chk_PE_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PE_Summary.Name = "Chk_PE_Summary"
        Me.Chk_PE_Summary.Size = New System.Drawing.Size(136, 20)
        Me.Chk_PE_Summary.TabIndex = 28
        Me.Chk_PE_Summary.Text = "Summary (Parent)"
        Me.Chk_PE_Summary.UseVisualStyleBackColor = True
        '
        'Chk_PE_Details
        '
        Me.Chk_PE_Details.AutoSize = True
        Me.Chk_PE_Details.Location = New System.Drawing.Point(40, 33)
        Me.Chk_PE_Details.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PE_Details.Name = "Chk_PE_Details"
        Me.Chk_PE_Details.Size = New System.Drawing.Size(71, 20)
        Me.Chk_PE_Details.TabIndex = 27
        Me.Chk_PE_Details.Text = "Details"
        Me.Chk_PE_Details.UseVisualStyleBackColor = True
        '
        'Rb_Summary_Ext
        '
        Me.Rb_Summary_Ext.AutoSize = True
        Me.Rb_Summary_Ext.Location = New System.Drawing.Point(469, 282)
        Me.Rb_Summary_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Summary_Ext.Name = "Rb_Summary_Ext"
        Me.Rb_Summary_Ext.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary_Ext.TabIndex = 47
        Me.Rb_Summary_Ext.Text = "Summary"
        Me.Rb_Summary_Ext.UseVisualStyleBackColor = True
        Me.Rb_Summary_Ext.Visible = False
        '
        'Rb_Details_Ext
        '
        Me.Rb_Details_Ext.AutoSize = True
        Me.Rb_Details_Ext.Location = New System.Drawing.Point(392, 282)
        Me.Rb_Details_Ext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Details_Ext.Name = "Rb_Details_Ext"
        Me.Rb_Details_Ext.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details_Ext.TabIndex = 46
        Me.Rb_Details_Ext.Text = "Details"
        Me.Rb_Details_Ext.UseVisualStyleBackColor = True
        Me.Rb_Details_Ext.Visible = False
        '
        'Grp_Columnar
        '
        Me.Grp_Columnar.Controls.Add(Me.Chk_GroupByLedgerNames)
        Me.Grp_Columnar.Controls.Add(Me.Grp_Period_Col)
        Me.Grp_Columnar.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Columnar.Controls.Add(Me.Grp_Show)
        Me.Grp_Columnar.Controls.Add(Me.Grp_DisplayOption_Col)
        Me.Grp_Columnar.Controls.Add(Me.DGV_Display)
        Me.Grp_Columnar.Location = New System.Drawing.Point(7, 79)
        Me.Grp_Columnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Columnar.Name = "Grp_Columnar"
        Me.Grp_Columnar.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Columnar.Size = New System.Drawing.Size(727, 457)
        Me.Grp_Columnar.TabIndex = 20
        Me.Grp_Columnar.TabStop = False
        Me.Grp_Columnar.Text = "Columnar :"
        '
        'Chk_GroupByLedgerNames
        '
        Me.Chk_GroupByLedgerNames.AutoSize = True
        Me.Chk_GroupByLedgerNames.Location = New System.Drawing.Point(125, 428)
        Me.Chk_GroupByLedgerNames.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GroupByLedgerNames.Name = "Chk_GroupByLedgerNames"
        Me.Chk_GroupByLedgerNames.Size = New System.Drawing.Size(183, 20)
        Me.Chk_GroupByLedgerNames.TabIndex = 50
        Me.Chk_GroupByLedgerNames.Text = "Group By (LedgerNames)"
        Me.Chk_GroupByLedgerNames.UseVisualStyleBackColor = True
        '
        'Grp_Period_Col
        '
        Me.Grp_Period_Col.Controls.Add(Me.Chk_Containing)
        Me.Grp_Period_Col.Controls.Add(Me.Dgv_Purchase1)
        Me.Grp_Period_Col.Controls.Add(Me.Dgv_PurchaseColumnarNo)
        Me.Grp_Period_Col.Controls.Add(Me.DataGridView1)
        Me.Grp_Period_Col.Controls.Add(Me.Grp_Custom_Col)
        Me.Grp_Period_Col.Controls.Add(Me.Rb_TallyGateway)
        Me.Grp_Period_Col.Controls.Add(Me.Rb_Custom)
        Me.Grp_Period_Col.Controls.Add(Me.Chk_PartyTaxRegNo)
        Me.Grp_Period_Col.Controls.Add(Me.Chk_ServiceTaxRegNo)
        Me.Grp_Period_Col.Controls.Add(Me.Chk_ExRegNo)
        Me.Grp_Period_Col.Controls.Add(Me.Chk_CSTNumber)
        Me.Grp_Period_Col.Controls.Add(Me.Chk_Alternateunits)
        Me.Grp_Period_Col.Location = New System.Drawing.Point(12, 25)
        Me.Grp_Period_Col.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_Col.Name = "Grp_Period_Col"
        Me.Grp_Period_Col.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_Col.Size = New System.Drawing.Size(703, 142)
        Me.Grp_Period_Col.TabIndex = 49
        Me.Grp_Period_Col.TabStop = False
        Me.Grp_Period_Col.Text = "Period"
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.HorizontalScrollbar = True
        Me.Chk_Containing.Location = New System.Drawing.Point(628, 107)
        Me.Chk_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(51, 21)
        Me.Chk_Containing.TabIndex = 80
        Me.Chk_Containing.Visible = False
        '
        'Dgv_Purchase1
        '
        Me.Dgv_Purchase1.AllowUserToAddRows = False
        Me.Dgv_Purchase1.AllowUserToDeleteRows = False
        Me.Dgv_Purchase1.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Purchase1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Purchase1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn65, Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.DataGridViewTextBoxColumn68, Me.DataGridViewTextBoxColumn69, Me.DataGridViewTextBoxColumn70})
        Me.Dgv_Purchase1.Location = New System.Drawing.Point(628, 23)
        Me.Dgv_Purchase1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_Purchase1.Name = "Dgv_Purchase1"
        Me.Dgv_Purchase1.ReadOnly = True
        Me.Dgv_Purchase1.RowHeadersWidth = 51
        Me.Dgv_Purchase1.Size = New System.Drawing.Size(55, 21)
        Me.Dgv_Purchase1.TabIndex = 58
        Me.Dgv_Purchase1.Visible = False
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "GSTIN_of_Supplier"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Invoice_Number"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Invoice_date"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Invoice_Value"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 125
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Place_Of_Supply"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 125
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "Reverse_Charge"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Invoice_Type"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 350
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Taxable_Value"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 150
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "IGST"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 125
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "CGST"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "SGST"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "Cess"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'DataGridViewTextBoxColumn65
        '
        Me.DataGridViewTextBoxColumn65.HeaderText = "Ledger_Name"
        Me.DataGridViewTextBoxColumn65.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn65.ReadOnly = True
        Me.DataGridViewTextBoxColumn65.Width = 125
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "State"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.ReadOnly = True
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'DataGridViewTextBoxColumn68
        '
        Me.DataGridViewTextBoxColumn68.HeaderText = "VchNo"
        Me.DataGridViewTextBoxColumn68.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn68.ReadOnly = True
        Me.DataGridViewTextBoxColumn68.Width = 125
        '
        'DataGridViewTextBoxColumn69
        '
        Me.DataGridViewTextBoxColumn69.HeaderText = "Count_Val"
        Me.DataGridViewTextBoxColumn69.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69"
        Me.DataGridViewTextBoxColumn69.ReadOnly = True
        Me.DataGridViewTextBoxColumn69.Width = 125
        '
        'DataGridViewTextBoxColumn70
        '
        Me.DataGridViewTextBoxColumn70.HeaderText = "Ledger_Name"
        Me.DataGridViewTextBoxColumn70.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn70.ReadOnly = True
        Me.DataGridViewTextBoxColumn70.Width = 125
        '
        'Dgv_PurchaseColumnarNo
        '
        Me.Dgv_PurchaseColumnarNo.AllowUserToAddRows = False
        Me.Dgv_PurchaseColumnarNo.AllowUserToDeleteRows = False
        Me.Dgv_PurchaseColumnarNo.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_PurchaseColumnarNo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_PurchaseColumnarNo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50, Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn71, Me.DataGridViewTextBoxColumn72, Me.DataGridViewTextBoxColumn73, Me.DataGridViewTextBoxColumn74, Me.SupplierInvoiceNo})
        Me.Dgv_PurchaseColumnarNo.Location = New System.Drawing.Point(628, 46)
        Me.Dgv_PurchaseColumnarNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_PurchaseColumnarNo.Name = "Dgv_PurchaseColumnarNo"
        Me.Dgv_PurchaseColumnarNo.ReadOnly = True
        Me.Dgv_PurchaseColumnarNo.RowHeadersWidth = 51
        Me.Dgv_PurchaseColumnarNo.Size = New System.Drawing.Size(55, 28)
        Me.Dgv_PurchaseColumnarNo.TabIndex = 41
        Me.Dgv_PurchaseColumnarNo.Visible = False
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn34.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 125
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 350
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 150
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 125
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 125
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "PartyName"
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
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn71
        '
        Me.DataGridViewTextBoxColumn71.HeaderText = "PartyGSTIN"
        Me.DataGridViewTextBoxColumn71.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71"
        Me.DataGridViewTextBoxColumn71.ReadOnly = True
        Me.DataGridViewTextBoxColumn71.Width = 125
        '
        'DataGridViewTextBoxColumn72
        '
        Me.DataGridViewTextBoxColumn72.HeaderText = "GST_Registration_Type"
        Me.DataGridViewTextBoxColumn72.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72"
        Me.DataGridViewTextBoxColumn72.ReadOnly = True
        Me.DataGridViewTextBoxColumn72.Width = 125
        '
        'DataGridViewTextBoxColumn73
        '
        Me.DataGridViewTextBoxColumn73.HeaderText = "State"
        Me.DataGridViewTextBoxColumn73.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn73.ReadOnly = True
        Me.DataGridViewTextBoxColumn73.Width = 125
        '
        'DataGridViewTextBoxColumn74
        '
        Me.DataGridViewTextBoxColumn74.HeaderText = "Place_of_Supply"
        Me.DataGridViewTextBoxColumn74.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn74.ReadOnly = True
        Me.DataGridViewTextBoxColumn74.Width = 125
        '
        'SupplierInvoiceNo
        '
        Me.SupplierInvoiceNo.HeaderText = "SupplierInvoiceNo"
        Me.SupplierInvoiceNo.MinimumWidth = 6
        Me.SupplierInvoiceNo.Name = "SupplierInvoiceNo"
        Me.SupplierInvoiceNo.ReadOnly = True
        Me.SupplierInvoiceNo.Width = 125
        '
        'DataGridView1
        '
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.Location = New System.Drawing.Point(628, 75)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(55, 28)
        Me.DataGridView1.TabIndex = 19
        Me.DataGridView1.Visible = False
        '
        'Grp_Custom_Col
        '
        Me.Grp_Custom_Col.Controls.Add(Me.Label8)
        Me.Grp_Custom_Col.Controls.Add(Me.Dtp_EndDate)
        Me.Grp_Custom_Col.Controls.Add(Me.Dtp_StartDate)
        Me.Grp_Custom_Col.Controls.Add(Me.Label9)
        Me.Grp_Custom_Col.Location = New System.Drawing.Point(164, 42)
        Me.Grp_Custom_Col.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Col.Name = "Grp_Custom_Col"
        Me.Grp_Custom_Col.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Custom_Col.Size = New System.Drawing.Size(417, 94)
        Me.Grp_Custom_Col.TabIndex = 40
        Me.Grp_Custom_Col.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(45, 59)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(93, 16)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(181, 59)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(224, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(181, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(224, 22)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(129, 16)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Fin. Year Beginning :"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(40, 23)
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
        Me.Rb_Custom.Location = New System.Drawing.Point(243, 23)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'Chk_PartyTaxRegNo
        '
        Me.Chk_PartyTaxRegNo.AutoSize = True
        Me.Chk_PartyTaxRegNo.Location = New System.Drawing.Point(13, 46)
        Me.Chk_PartyTaxRegNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyTaxRegNo.Name = "Chk_PartyTaxRegNo"
        Me.Chk_PartyTaxRegNo.Size = New System.Drawing.Size(222, 20)
        Me.Chk_PartyTaxRegNo.TabIndex = 26
        Me.Chk_PartyTaxRegNo.Text = "Party's Tax Registration Number"
        Me.Chk_PartyTaxRegNo.UseVisualStyleBackColor = True
        Me.Chk_PartyTaxRegNo.Visible = False
        '
        'Chk_ServiceTaxRegNo
        '
        Me.Chk_ServiceTaxRegNo.AutoSize = True
        Me.Chk_ServiceTaxRegNo.Location = New System.Drawing.Point(13, 63)
        Me.Chk_ServiceTaxRegNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ServiceTaxRegNo.Name = "Chk_ServiceTaxRegNo"
        Me.Chk_ServiceTaxRegNo.Size = New System.Drawing.Size(227, 20)
        Me.Chk_ServiceTaxRegNo.TabIndex = 29
        Me.Chk_ServiceTaxRegNo.Text = "Service Tax Registration Number"
        Me.Chk_ServiceTaxRegNo.UseVisualStyleBackColor = True
        Me.Chk_ServiceTaxRegNo.Visible = False
        '
        'Chk_ExRegNo
        '
        Me.Chk_ExRegNo.AutoSize = True
        Me.Chk_ExRegNo.Location = New System.Drawing.Point(13, 97)
        Me.Chk_ExRegNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ExRegNo.Name = "Chk_ExRegNo"
        Me.Chk_ExRegNo.Size = New System.Drawing.Size(195, 20)
        Me.Chk_ExRegNo.TabIndex = 30
        Me.Chk_ExRegNo.Text = "Excise Registration Number"
        Me.Chk_ExRegNo.UseVisualStyleBackColor = True
        Me.Chk_ExRegNo.Visible = False
        '
        'Chk_CSTNumber
        '
        Me.Chk_CSTNumber.AutoSize = True
        Me.Chk_CSTNumber.Location = New System.Drawing.Point(13, 80)
        Me.Chk_CSTNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CSTNumber.Name = "Chk_CSTNumber"
        Me.Chk_CSTNumber.Size = New System.Drawing.Size(107, 20)
        Me.Chk_CSTNumber.TabIndex = 28
        Me.Chk_CSTNumber.Text = "CST Number"
        Me.Chk_CSTNumber.UseVisualStyleBackColor = True
        Me.Chk_CSTNumber.Visible = False
        '
        'Chk_Alternateunits
        '
        Me.Chk_Alternateunits.AutoSize = True
        Me.Chk_Alternateunits.Location = New System.Drawing.Point(13, 114)
        Me.Chk_Alternateunits.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Alternateunits.Name = "Chk_Alternateunits"
        Me.Chk_Alternateunits.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Alternateunits.TabIndex = 36
        Me.Chk_Alternateunits.Text = "Alternate Units"
        Me.Chk_Alternateunits.UseVisualStyleBackColor = True
        Me.Chk_Alternateunits.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(12, 428)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 46
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Grp_Show
        '
        Me.Grp_Show.Controls.Add(Me.Dgv_Purchase)
        Me.Grp_Show.Controls.Add(Me.Rb_Details)
        Me.Grp_Show.Controls.Add(Me.Rb_Summary)
        Me.Grp_Show.Controls.Add(Me.Label10)
        Me.Grp_Show.Controls.Add(Me.Chk_GSTIN_UIN)
        Me.Grp_Show.Controls.Add(Me.Chk_Add_Cost)
        Me.Grp_Show.Controls.Add(Me.Chk_PartyAddr)
        Me.Grp_Show.Controls.Add(Me.Chk_VoucherType)
        Me.Grp_Show.Controls.Add(Me.Chk_VoucherNumber)
        Me.Grp_Show.Controls.Add(Me.Chk_SupInvNo)
        Me.Grp_Show.Controls.Add(Me.Chk_SupplierName)
        Me.Grp_Show.Controls.Add(Me.Chk_PAN)
        Me.Grp_Show.Controls.Add(Me.Chk_VoucherNarration)
        Me.Grp_Show.Controls.Add(Me.Chk_OrderDetails)
        Me.Grp_Show.Controls.Add(Me.Chk_Receipt_DispatchDetails)
        Me.Grp_Show.Controls.Add(Me.Chk_Import_ExportDetails)
        Me.Grp_Show.Controls.Add(Me.Chk_QuantityDetails)
        Me.Grp_Show.Controls.Add(Me.Chk_RateDetails)
        Me.Grp_Show.Controls.Add(Me.Chk_ItemValue)
        Me.Grp_Show.Location = New System.Drawing.Point(12, 261)
        Me.Grp_Show.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Show.Name = "Grp_Show"
        Me.Grp_Show.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Show.Size = New System.Drawing.Size(703, 158)
        Me.Grp_Show.TabIndex = 48
        Me.Grp_Show.TabStop = False
        Me.Grp_Show.Text = "Show"
        '
        'Dgv_Purchase
        '
        Me.Dgv_Purchase.AllowUserToAddRows = False
        Me.Dgv_Purchase.AllowUserToDeleteRows = False
        Me.Dgv_Purchase.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Purchase.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Purchase.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn75, Me.DataGridViewTextBoxColumn76, Me.DataGridViewTextBoxColumn77, Me.DataGridViewTextBoxColumn78, Me.DataGridViewTextBoxColumn79, Me.DataGridViewTextBoxColumn80, Me.DataGridViewTextBoxColumn81})
        Me.Dgv_Purchase.Location = New System.Drawing.Point(628, 25)
        Me.Dgv_Purchase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_Purchase.Name = "Dgv_Purchase"
        Me.Dgv_Purchase.ReadOnly = True
        Me.Dgv_Purchase.RowHeadersWidth = 51
        Me.Dgv_Purchase.Size = New System.Drawing.Size(67, 28)
        Me.Dgv_Purchase.TabIndex = 43
        Me.Dgv_Purchase.Visible = False
        '
        'DataGridViewTextBoxColumn75
        '
        Me.DataGridViewTextBoxColumn75.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn75.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75"
        Me.DataGridViewTextBoxColumn75.ReadOnly = True
        Me.DataGridViewTextBoxColumn75.Width = 125
        '
        'DataGridViewTextBoxColumn76
        '
        Me.DataGridViewTextBoxColumn76.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn76.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76"
        Me.DataGridViewTextBoxColumn76.ReadOnly = True
        Me.DataGridViewTextBoxColumn76.Width = 350
        '
        'DataGridViewTextBoxColumn77
        '
        Me.DataGridViewTextBoxColumn77.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn77.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77"
        Me.DataGridViewTextBoxColumn77.ReadOnly = True
        Me.DataGridViewTextBoxColumn77.Width = 150
        '
        'DataGridViewTextBoxColumn78
        '
        Me.DataGridViewTextBoxColumn78.HeaderText = "VchNo"
        Me.DataGridViewTextBoxColumn78.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78"
        Me.DataGridViewTextBoxColumn78.ReadOnly = True
        Me.DataGridViewTextBoxColumn78.Width = 125
        '
        'DataGridViewTextBoxColumn79
        '
        Me.DataGridViewTextBoxColumn79.HeaderText = "DebitAmount"
        Me.DataGridViewTextBoxColumn79.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn79.Name = "DataGridViewTextBoxColumn79"
        Me.DataGridViewTextBoxColumn79.ReadOnly = True
        Me.DataGridViewTextBoxColumn79.Width = 125
        '
        'DataGridViewTextBoxColumn80
        '
        Me.DataGridViewTextBoxColumn80.HeaderText = "CreditAmount"
        Me.DataGridViewTextBoxColumn80.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80"
        Me.DataGridViewTextBoxColumn80.ReadOnly = True
        Me.DataGridViewTextBoxColumn80.Width = 125
        '
        'DataGridViewTextBoxColumn81
        '
        Me.DataGridViewTextBoxColumn81.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn81.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn81.Name = "DataGridViewTextBoxColumn81"
        Me.DataGridViewTextBoxColumn81.ReadOnly = True
        Me.DataGridViewTextBoxColumn81.Width = 125
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Location = New System.Drawing.Point(156, 102)
        Me.Rb_Details.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details.TabIndex = 21
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        Me.Rb_Details.Visible = False
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(131, 76)
        Me.Rb_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary.TabIndex = 22
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        Me.Rb_Summary.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(593, 133)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(93, 16)
        Me.Label10.TabIndex = 42
        Me.Label10.Text = "(CUSTOMIZE)"
        '
        'Chk_GSTIN_UIN
        '
        Me.Chk_GSTIN_UIN.AutoSize = True
        Me.Chk_GSTIN_UIN.Checked = True
        Me.Chk_GSTIN_UIN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_GSTIN_UIN.Location = New System.Drawing.Point(459, 25)
        Me.Chk_GSTIN_UIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GSTIN_UIN.Name = "Chk_GSTIN_UIN"
        Me.Chk_GSTIN_UIN.Size = New System.Drawing.Size(97, 20)
        Me.Chk_GSTIN_UIN.TabIndex = 39
        Me.Chk_GSTIN_UIN.Text = "GSTIN/UIN"
        Me.Chk_GSTIN_UIN.UseVisualStyleBackColor = True
        '
        'Chk_Add_Cost
        '
        Me.Chk_Add_Cost.AutoSize = True
        Me.Chk_Add_Cost.Checked = True
        Me.Chk_Add_Cost.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Add_Cost.Location = New System.Drawing.Point(32, 128)
        Me.Chk_Add_Cost.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Add_Cost.Name = "Chk_Add_Cost"
        Me.Chk_Add_Cost.Size = New System.Drawing.Size(119, 20)
        Me.Chk_Add_Cost.TabIndex = 19
        Me.Chk_Add_Cost.Text = "Additional Cost"
        Me.Chk_Add_Cost.UseVisualStyleBackColor = True
        '
        'Chk_PartyAddr
        '
        Me.Chk_PartyAddr.AutoSize = True
        Me.Chk_PartyAddr.Location = New System.Drawing.Point(32, 25)
        Me.Chk_PartyAddr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyAddr.Name = "Chk_PartyAddr"
        Me.Chk_PartyAddr.Size = New System.Drawing.Size(114, 20)
        Me.Chk_PartyAddr.TabIndex = 19
        Me.Chk_PartyAddr.Text = "Party Address"
        Me.Chk_PartyAddr.UseVisualStyleBackColor = True
        '
        'Chk_VoucherType
        '
        Me.Chk_VoucherType.AutoSize = True
        Me.Chk_VoucherType.Checked = True
        Me.Chk_VoucherType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_VoucherType.Location = New System.Drawing.Point(256, 25)
        Me.Chk_VoucherType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VoucherType.Name = "Chk_VoucherType"
        Me.Chk_VoucherType.Size = New System.Drawing.Size(114, 20)
        Me.Chk_VoucherType.TabIndex = 20
        Me.Chk_VoucherType.Text = "Voucher Type"
        Me.Chk_VoucherType.UseVisualStyleBackColor = True
        '
        'Chk_VoucherNumber
        '
        Me.Chk_VoucherNumber.AutoSize = True
        Me.Chk_VoucherNumber.Checked = True
        Me.Chk_VoucherNumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_VoucherNumber.Location = New System.Drawing.Point(459, 50)
        Me.Chk_VoucherNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VoucherNumber.Name = "Chk_VoucherNumber"
        Me.Chk_VoucherNumber.Size = New System.Drawing.Size(130, 20)
        Me.Chk_VoucherNumber.TabIndex = 21
        Me.Chk_VoucherNumber.Text = "Voucher Number"
        Me.Chk_VoucherNumber.UseVisualStyleBackColor = True
        '
        'Chk_SupInvNo
        '
        Me.Chk_SupInvNo.AutoSize = True
        Me.Chk_SupInvNo.Checked = True
        Me.Chk_SupInvNo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_SupInvNo.Location = New System.Drawing.Point(32, 50)
        Me.Chk_SupInvNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SupInvNo.Name = "Chk_SupInvNo"
        Me.Chk_SupInvNo.Size = New System.Drawing.Size(164, 20)
        Me.Chk_SupInvNo.TabIndex = 22
        Me.Chk_SupInvNo.Text = "Supplier Inv No && Date"
        Me.Chk_SupInvNo.UseVisualStyleBackColor = True
        '
        'Chk_SupplierName
        '
        Me.Chk_SupplierName.AutoSize = True
        Me.Chk_SupplierName.Checked = True
        Me.Chk_SupplierName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_SupplierName.Location = New System.Drawing.Point(256, 50)
        Me.Chk_SupplierName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SupplierName.Name = "Chk_SupplierName"
        Me.Chk_SupplierName.Size = New System.Drawing.Size(119, 20)
        Me.Chk_SupplierName.TabIndex = 23
        Me.Chk_SupplierName.Text = "Supplier Name"
        Me.Chk_SupplierName.UseVisualStyleBackColor = True
        '
        'Chk_PAN
        '
        Me.Chk_PAN.AutoSize = True
        Me.Chk_PAN.Location = New System.Drawing.Point(32, 76)
        Me.Chk_PAN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PAN.Name = "Chk_PAN"
        Me.Chk_PAN.Size = New System.Drawing.Size(57, 20)
        Me.Chk_PAN.TabIndex = 27
        Me.Chk_PAN.Text = "PAN"
        Me.Chk_PAN.UseVisualStyleBackColor = True
        '
        'Chk_VoucherNarration
        '
        Me.Chk_VoucherNarration.AutoSize = True
        Me.Chk_VoucherNarration.Location = New System.Drawing.Point(256, 76)
        Me.Chk_VoucherNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_VoucherNarration.Name = "Chk_VoucherNarration"
        Me.Chk_VoucherNarration.Size = New System.Drawing.Size(137, 20)
        Me.Chk_VoucherNarration.TabIndex = 31
        Me.Chk_VoucherNarration.Text = "Voucher Narration"
        Me.Chk_VoucherNarration.UseVisualStyleBackColor = True
        '
        'Chk_OrderDetails
        '
        Me.Chk_OrderDetails.AutoSize = True
        Me.Chk_OrderDetails.Location = New System.Drawing.Point(32, 102)
        Me.Chk_OrderDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OrderDetails.Name = "Chk_OrderDetails"
        Me.Chk_OrderDetails.Size = New System.Drawing.Size(108, 20)
        Me.Chk_OrderDetails.TabIndex = 32
        Me.Chk_OrderDetails.Text = "Order Details"
        Me.Chk_OrderDetails.UseVisualStyleBackColor = True
        '
        'Chk_Receipt_DispatchDetails
        '
        Me.Chk_Receipt_DispatchDetails.AutoSize = True
        Me.Chk_Receipt_DispatchDetails.Location = New System.Drawing.Point(459, 76)
        Me.Chk_Receipt_DispatchDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Receipt_DispatchDetails.Name = "Chk_Receipt_DispatchDetails"
        Me.Chk_Receipt_DispatchDetails.Size = New System.Drawing.Size(181, 20)
        Me.Chk_Receipt_DispatchDetails.TabIndex = 33
        Me.Chk_Receipt_DispatchDetails.Text = "Receipt/ Dispatch Details"
        Me.Chk_Receipt_DispatchDetails.UseVisualStyleBackColor = True
        '
        'Chk_Import_ExportDetails
        '
        Me.Chk_Import_ExportDetails.AutoSize = True
        Me.Chk_Import_ExportDetails.Location = New System.Drawing.Point(256, 102)
        Me.Chk_Import_ExportDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Import_ExportDetails.Name = "Chk_Import_ExportDetails"
        Me.Chk_Import_ExportDetails.Size = New System.Drawing.Size(156, 20)
        Me.Chk_Import_ExportDetails.TabIndex = 34
        Me.Chk_Import_ExportDetails.Text = "Import/ Export Details"
        Me.Chk_Import_ExportDetails.UseVisualStyleBackColor = True
        '
        'Chk_QuantityDetails
        '
        Me.Chk_QuantityDetails.AutoSize = True
        Me.Chk_QuantityDetails.Checked = True
        Me.Chk_QuantityDetails.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_QuantityDetails.Location = New System.Drawing.Point(459, 102)
        Me.Chk_QuantityDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_QuantityDetails.Name = "Chk_QuantityDetails"
        Me.Chk_QuantityDetails.Size = New System.Drawing.Size(122, 20)
        Me.Chk_QuantityDetails.TabIndex = 35
        Me.Chk_QuantityDetails.Text = "Quantity Details"
        Me.Chk_QuantityDetails.UseVisualStyleBackColor = True
        '
        'Chk_RateDetails
        '
        Me.Chk_RateDetails.AutoSize = True
        Me.Chk_RateDetails.Checked = True
        Me.Chk_RateDetails.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_RateDetails.Location = New System.Drawing.Point(256, 128)
        Me.Chk_RateDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RateDetails.Name = "Chk_RateDetails"
        Me.Chk_RateDetails.Size = New System.Drawing.Size(103, 20)
        Me.Chk_RateDetails.TabIndex = 37
        Me.Chk_RateDetails.Text = "Rate Details"
        Me.Chk_RateDetails.UseVisualStyleBackColor = True
        '
        'Chk_ItemValue
        '
        Me.Chk_ItemValue.AutoSize = True
        Me.Chk_ItemValue.Checked = True
        Me.Chk_ItemValue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ItemValue.Location = New System.Drawing.Point(459, 128)
        Me.Chk_ItemValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ItemValue.Name = "Chk_ItemValue"
        Me.Chk_ItemValue.Size = New System.Drawing.Size(92, 20)
        Me.Chk_ItemValue.TabIndex = 38
        Me.Chk_ItemValue.Text = "Item Value"
        Me.Chk_ItemValue.UseVisualStyleBackColor = True
        '
        'Grp_DisplayOption_Col
        '
        Me.Grp_DisplayOption_Col.Controls.Add(Me.Grp_AccountingInventory)
        Me.Grp_DisplayOption_Col.Controls.Add(Me.Rb_SelectedLedgers)
        Me.Grp_DisplayOption_Col.Controls.Add(Me.Rb_ColumnWise)
        Me.Grp_DisplayOption_Col.Controls.Add(Me.Rb_RowWise)
        Me.Grp_DisplayOption_Col.Location = New System.Drawing.Point(12, 174)
        Me.Grp_DisplayOption_Col.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DisplayOption_Col.Name = "Grp_DisplayOption_Col"
        Me.Grp_DisplayOption_Col.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DisplayOption_Col.Size = New System.Drawing.Size(703, 80)
        Me.Grp_DisplayOption_Col.TabIndex = 47
        Me.Grp_DisplayOption_Col.TabStop = False
        Me.Grp_DisplayOption_Col.Text = "Display Option"
        '
        'Grp_AccountingInventory
        '
        Me.Grp_AccountingInventory.Controls.Add(Me.Rb_AI_ColumnWise)
        Me.Grp_AccountingInventory.Controls.Add(Me.Rb_AI_RowWise)
        Me.Grp_AccountingInventory.Enabled = False
        Me.Grp_AccountingInventory.Location = New System.Drawing.Point(231, 43)
        Me.Grp_AccountingInventory.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_AccountingInventory.Name = "Grp_AccountingInventory"
        Me.Grp_AccountingInventory.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_AccountingInventory.Size = New System.Drawing.Size(247, 37)
        Me.Grp_AccountingInventory.TabIndex = 51
        Me.Grp_AccountingInventory.TabStop = False
        '
        'Rb_AI_ColumnWise
        '
        Me.Rb_AI_ColumnWise.AutoSize = True
        Me.Rb_AI_ColumnWise.Location = New System.Drawing.Point(124, 11)
        Me.Rb_AI_ColumnWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_AI_ColumnWise.Name = "Rb_AI_ColumnWise"
        Me.Rb_AI_ColumnWise.Size = New System.Drawing.Size(108, 20)
        Me.Rb_AI_ColumnWise.TabIndex = 2
        Me.Rb_AI_ColumnWise.Text = "Column-Wise"
        Me.Rb_AI_ColumnWise.UseVisualStyleBackColor = True
        '
        'Rb_AI_RowWise
        '
        Me.Rb_AI_RowWise.AutoSize = True
        Me.Rb_AI_RowWise.Checked = True
        Me.Rb_AI_RowWise.Location = New System.Drawing.Point(7, 11)
        Me.Rb_AI_RowWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_AI_RowWise.Name = "Rb_AI_RowWise"
        Me.Rb_AI_RowWise.Size = New System.Drawing.Size(90, 20)
        Me.Rb_AI_RowWise.TabIndex = 1
        Me.Rb_AI_RowWise.TabStop = True
        Me.Rb_AI_RowWise.Text = "Row-Wise"
        Me.Rb_AI_RowWise.UseVisualStyleBackColor = True
        '
        'Rb_SelectedLedgers
        '
        Me.Rb_SelectedLedgers.AutoSize = True
        Me.Rb_SelectedLedgers.Location = New System.Drawing.Point(472, 22)
        Me.Rb_SelectedLedgers.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Rb_SelectedLedgers.Name = "Rb_SelectedLedgers"
        Me.Rb_SelectedLedgers.Size = New System.Drawing.Size(202, 20)
        Me.Rb_SelectedLedgers.TabIndex = 3
        Me.Rb_SelectedLedgers.Text = "Summary / Selected Ledgers"
        Me.Rb_SelectedLedgers.UseVisualStyleBackColor = True
        '
        'Rb_ColumnWise
        '
        Me.Rb_ColumnWise.AutoSize = True
        Me.Rb_ColumnWise.Location = New System.Drawing.Point(236, 22)
        Me.Rb_ColumnWise.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Rb_ColumnWise.Name = "Rb_ColumnWise"
        Me.Rb_ColumnWise.Size = New System.Drawing.Size(163, 20)
        Me.Rb_ColumnWise.TabIndex = 1
        Me.Rb_ColumnWise.Text = "Accounting && Inventory"
        Me.Rb_ColumnWise.UseVisualStyleBackColor = True
        '
        'Rb_RowWise
        '
        Me.Rb_RowWise.AutoSize = True
        Me.Rb_RowWise.Checked = True
        Me.Rb_RowWise.Location = New System.Drawing.Point(68, 22)
        Me.Rb_RowWise.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Rb_RowWise.Name = "Rb_RowWise"
        Me.Rb_RowWise.Size = New System.Drawing.Size(94, 20)
        Me.Rb_RowWise.TabIndex = 0
        Me.Rb_RowWise.TabStop = True
        Me.Rb_RowWise.Text = "Accounting"
        Me.Rb_RowWise.UseVisualStyleBackColor = True
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn82, Me.DataGridViewTextBoxColumn83, Me.DataGridViewTextBoxColumn84, Me.DataGridViewTextBoxColumn85, Me.DataGridViewTextBoxColumn86, Me.DataGridViewTextBoxColumn87, Me.DataGridViewTextBoxColumn88, Me.Column21, Me.DataGridViewTextBoxColumn89, Me.DataGridViewTextBoxColumn90, Me.DataGridViewTextBoxColumn91, Me.DataGridViewTextBoxColumn92, Me.Column15, Me.Column16, Me.Column17, Me.DataGridViewTextBoxColumn93, Me.Column18, Me.DataGridViewTextBoxColumn94, Me.Column19, Me.Column20, Me.Column22, Me.Column23, Me.Column24, Me.Column25, Me.Column26, Me.Column27, Me.Column28, Me.Column29, Me.Column30, Me.Column31, Me.Column32, Me.DataGridViewTextBoxColumn95, Me.Column33})
        Me.DGV_Display.Location = New System.Drawing.Point(412, 428)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(303, 21)
        Me.DGV_Display.TabIndex = 45
        Me.DGV_Display.Visible = False
        '
        'DataGridViewTextBoxColumn82
        '
        Me.DataGridViewTextBoxColumn82.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn82.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn82.Name = "DataGridViewTextBoxColumn82"
        Me.DataGridViewTextBoxColumn82.ReadOnly = True
        Me.DataGridViewTextBoxColumn82.Width = 350
        '
        'DataGridViewTextBoxColumn83
        '
        Me.DataGridViewTextBoxColumn83.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn83.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn83.Name = "DataGridViewTextBoxColumn83"
        Me.DataGridViewTextBoxColumn83.ReadOnly = True
        Me.DataGridViewTextBoxColumn83.Width = 125
        '
        'DataGridViewTextBoxColumn84
        '
        Me.DataGridViewTextBoxColumn84.HeaderText = "Supplier"
        Me.DataGridViewTextBoxColumn84.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn84.Name = "DataGridViewTextBoxColumn84"
        Me.DataGridViewTextBoxColumn84.ReadOnly = True
        Me.DataGridViewTextBoxColumn84.Width = 125
        '
        'DataGridViewTextBoxColumn85
        '
        Me.DataGridViewTextBoxColumn85.HeaderText = "Address"
        Me.DataGridViewTextBoxColumn85.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn85.Name = "DataGridViewTextBoxColumn85"
        Me.DataGridViewTextBoxColumn85.ReadOnly = True
        Me.DataGridViewTextBoxColumn85.Width = 125
        '
        'DataGridViewTextBoxColumn86
        '
        Me.DataGridViewTextBoxColumn86.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn86.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn86.Name = "DataGridViewTextBoxColumn86"
        Me.DataGridViewTextBoxColumn86.ReadOnly = True
        Me.DataGridViewTextBoxColumn86.Width = 125
        '
        'DataGridViewTextBoxColumn87
        '
        Me.DataGridViewTextBoxColumn87.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn87.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn87.Name = "DataGridViewTextBoxColumn87"
        Me.DataGridViewTextBoxColumn87.ReadOnly = True
        Me.DataGridViewTextBoxColumn87.Width = 125
        '
        'DataGridViewTextBoxColumn88
        '
        Me.DataGridViewTextBoxColumn88.HeaderText = "Supplier InvNo and Date"
        Me.DataGridViewTextBoxColumn88.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn88.Name = "DataGridViewTextBoxColumn88"
        Me.DataGridViewTextBoxColumn88.ReadOnly = True
        Me.DataGridViewTextBoxColumn88.Width = 125
        '
        'Column21
        '
        Me.Column21.HeaderText = "GSTIN_UIN"
        Me.Column21.MinimumWidth = 6
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Width = 125
        '
        'DataGridViewTextBoxColumn89
        '
        Me.DataGridViewTextBoxColumn89.HeaderText = "TIN or Sales No"
        Me.DataGridViewTextBoxColumn89.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn89.Name = "DataGridViewTextBoxColumn89"
        Me.DataGridViewTextBoxColumn89.ReadOnly = True
        Me.DataGridViewTextBoxColumn89.Width = 125
        '
        'DataGridViewTextBoxColumn90
        '
        Me.DataGridViewTextBoxColumn90.HeaderText = "Service Tax No"
        Me.DataGridViewTextBoxColumn90.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn90.Name = "DataGridViewTextBoxColumn90"
        Me.DataGridViewTextBoxColumn90.ReadOnly = True
        Me.DataGridViewTextBoxColumn90.Width = 125
        '
        'DataGridViewTextBoxColumn91
        '
        Me.DataGridViewTextBoxColumn91.HeaderText = "Excise Reg No"
        Me.DataGridViewTextBoxColumn91.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn91.Name = "DataGridViewTextBoxColumn91"
        Me.DataGridViewTextBoxColumn91.ReadOnly = True
        Me.DataGridViewTextBoxColumn91.Width = 125
        '
        'DataGridViewTextBoxColumn92
        '
        Me.DataGridViewTextBoxColumn92.HeaderText = "PAN No"
        Me.DataGridViewTextBoxColumn92.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn92.Name = "DataGridViewTextBoxColumn92"
        Me.DataGridViewTextBoxColumn92.ReadOnly = True
        Me.DataGridViewTextBoxColumn92.Width = 125
        '
        'Column15
        '
        Me.Column15.HeaderText = "CST No"
        Me.Column15.MinimumWidth = 6
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 125
        '
        'Column16
        '
        Me.Column16.HeaderText = "Narration"
        Me.Column16.MinimumWidth = 6
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Width = 125
        '
        'Column17
        '
        Me.Column17.HeaderText = "Order No"
        Me.Column17.MinimumWidth = 6
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.Width = 125
        '
        'DataGridViewTextBoxColumn93
        '
        Me.DataGridViewTextBoxColumn93.HeaderText = "Terms of Payment"
        Me.DataGridViewTextBoxColumn93.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn93.Name = "DataGridViewTextBoxColumn93"
        Me.DataGridViewTextBoxColumn93.ReadOnly = True
        Me.DataGridViewTextBoxColumn93.Width = 125
        '
        'Column18
        '
        Me.Column18.HeaderText = "Other Ref"
        Me.Column18.MinimumWidth = 6
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.Width = 125
        '
        'DataGridViewTextBoxColumn94
        '
        Me.DataGridViewTextBoxColumn94.HeaderText = "Terms of Delivery"
        Me.DataGridViewTextBoxColumn94.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn94.Name = "DataGridViewTextBoxColumn94"
        Me.DataGridViewTextBoxColumn94.ReadOnly = True
        Me.DataGridViewTextBoxColumn94.Width = 125
        '
        'Column19
        '
        Me.Column19.HeaderText = "Receipt Note No"
        Me.Column19.MinimumWidth = 6
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.Width = 125
        '
        'Column20
        '
        Me.Column20.HeaderText = "Rec Doc or LR No"
        Me.Column20.MinimumWidth = 6
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.Width = 125
        '
        'Column22
        '
        Me.Column22.HeaderText = "Despatch Through"
        Me.Column22.MinimumWidth = 6
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        Me.Column22.Width = 125
        '
        'Column23
        '
        Me.Column23.HeaderText = "Destination"
        Me.Column23.MinimumWidth = 6
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        Me.Column23.Width = 125
        '
        'Column24
        '
        Me.Column24.HeaderText = "Place of Receipt"
        Me.Column24.MinimumWidth = 6
        Me.Column24.Name = "Column24"
        Me.Column24.ReadOnly = True
        Me.Column24.Width = 125
        '
        'Column25
        '
        Me.Column25.HeaderText = "Vessel or Flight No"
        Me.Column25.MinimumWidth = 6
        Me.Column25.Name = "Column25"
        Me.Column25.ReadOnly = True
        Me.Column25.Width = 125
        '
        'Column26
        '
        Me.Column26.HeaderText = "Port of Loading"
        Me.Column26.MinimumWidth = 6
        Me.Column26.Name = "Column26"
        Me.Column26.ReadOnly = True
        Me.Column26.Width = 125
        '
        'Column27
        '
        Me.Column27.HeaderText = "Port of Discharge"
        Me.Column27.MinimumWidth = 6
        Me.Column27.Name = "Column27"
        Me.Column27.ReadOnly = True
        Me.Column27.Width = 125
        '
        'Column28
        '
        Me.Column28.HeaderText = "Country To"
        Me.Column28.MinimumWidth = 6
        Me.Column28.Name = "Column28"
        Me.Column28.ReadOnly = True
        Me.Column28.Width = 125
        '
        'Column29
        '
        Me.Column29.HeaderText = "Qty"
        Me.Column29.MinimumWidth = 6
        Me.Column29.Name = "Column29"
        Me.Column29.ReadOnly = True
        Me.Column29.Width = 125
        '
        'Column30
        '
        Me.Column30.HeaderText = "Alt Units"
        Me.Column30.MinimumWidth = 6
        Me.Column30.Name = "Column30"
        Me.Column30.ReadOnly = True
        Me.Column30.Width = 125
        '
        'Column31
        '
        Me.Column31.HeaderText = "Rate"
        Me.Column31.MinimumWidth = 6
        Me.Column31.Name = "Column31"
        Me.Column31.ReadOnly = True
        Me.Column31.Width = 125
        '
        'Column32
        '
        Me.Column32.HeaderText = "Value"
        Me.Column32.MinimumWidth = 6
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        Me.Column32.Width = 125
        '
        'DataGridViewTextBoxColumn95
        '
        Me.DataGridViewTextBoxColumn95.HeaderText = "Addl Cost"
        Me.DataGridViewTextBoxColumn95.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn95.Name = "DataGridViewTextBoxColumn95"
        Me.DataGridViewTextBoxColumn95.ReadOnly = True
        Me.DataGridViewTextBoxColumn95.Width = 125
        '
        'Column33
        '
        Me.Column33.HeaderText = "Gross Total"
        Me.Column33.MinimumWidth = 6
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        Me.Column33.Width = 125
        '
        'Frm_PurchaseRegisters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(743, 583)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Grp_Vouchers)
        Me.Controls.Add(Me.Grp_Columnar)
        Me.Controls.Add(Me.Grp_Extract)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_PurchaseRegisters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Purchase Registers"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_Vouchers.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.Grp_Period_Vch.ResumeLayout(False)
        Me.Grp_Period_Vch.PerformLayout()
        Me.Grp_Custom_Vch.ResumeLayout(False)
        Me.Grp_Custom_Vch.PerformLayout()
        CType(Me.DGV_Display_Vch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MonthWise.ResumeLayout(False)
        Me.Grp_Equal1.ResumeLayout(False)
        Me.Grp_Equal1.PerformLayout()
        Me.Grp_OptionalFlds.ResumeLayout(False)
        Me.Grp_OptionalFlds.PerformLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayMonthWise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_DisplayOptions.ResumeLayout(False)
        Me.Grp_DisplayOptions.PerformLayout()
        Me.Grp_Period.ResumeLayout(False)
        Me.Grp_Period.PerformLayout()
        Me.Grp_Extract.ResumeLayout(False)
        Me.Grp_Extract.PerformLayout()
        Me.Grp_Period_Ext.ResumeLayout(False)
        Me.Grp_Period_Ext.PerformLayout()
        CType(Me.DGV_PurchaseExtract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Custom_Ext.ResumeLayout(False)
        Me.Grp_Custom_Ext.PerformLayout()
        CType(Me.DGV_Display_Ext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_DisplayOptionExt.ResumeLayout(False)
        Me.Grp_DisplayOptionExt.PerformLayout()
        Me.Grp_Columnar.ResumeLayout(False)
        Me.Grp_Columnar.PerformLayout()
        Me.Grp_Period_Col.ResumeLayout(False)
        Me.Grp_Period_Col.PerformLayout()
        CType(Me.Dgv_Purchase1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_PurchaseColumnarNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Custom_Col.ResumeLayout(False)
        Me.Grp_Custom_Col.PerformLayout()
        Me.Grp_Show.ResumeLayout(False)
        Me.Grp_Show.PerformLayout()
        CType(Me.Dgv_Purchase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_DisplayOption_Col.ResumeLayout(False)
        Me.Grp_DisplayOption_Col.PerformLayout()
        Me.Grp_AccountingInventory.ResumeLayout(False)
        Me.Grp_AccountingInventory.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Grp_Columnar As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_GroupByLedgerNames As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_Period_Col As System.Windows.Forms.GroupBox
    Friend WithEvents Dgv_Purchase1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn52 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn55 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn56 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn57 As System.Windows.Forms.DataGridViewTextBoxColumn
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
    Friend WithEvents DataGridViewTextBoxColumn69 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dgv_PurchaseColumnarNo As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn44 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn71 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn72 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn73 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn74 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SupplierInvoiceNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Chk_PartyTaxRegNo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ServiceTaxRegNo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ExRegNo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CSTNumber As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Alternateunits As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_Show As System.Windows.Forms.GroupBox
    Friend WithEvents Dgv_Purchase As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn75 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn76 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn77 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn78 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn79 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn80 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn81 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rb_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Grp_DisplayOption_Col As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_AI_ColumnWise As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_AI_RowWise As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn82 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn83 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn84 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn85 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn86 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn87 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn88 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn89 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn90 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn91 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn92 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn93 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn94 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn95 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
