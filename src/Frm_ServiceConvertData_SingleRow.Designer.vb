Partial Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ServiceConvertData_SingleRow))
        Me.cb_BillDueDate = New System.Windows.Forms.ComboBox()
        Me.lbl_BillDueDate = New System.Windows.Forms.Label()
        Me.cb_PartyName = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cb_CSTNo = New System.Windows.Forms.ComboBox()
        Me.cb_GSTRegType = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.cb_Pan = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.cb_GSTIN = New System.Windows.Forms.ComboBox()
        Me.cb_SalesRefNo = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cb_EnteredBy = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.cb_BuyerName = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dgv_BankStatementTemplateStructure = New System.Windows.Forms.DataGridView()
        Me.SlNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchrNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchrType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrespondingLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DebitAmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditAmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Desc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BuyerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnteredBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillDueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTRegType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VATTinNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CSTNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Address1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Country = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlaceofSupply = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostCategory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostCentre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CCDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CCCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillRefName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BWDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BWCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillCreditPeriod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cb_StateName = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.cb_CreditPeriod = New System.Windows.Forms.ComboBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.cb_BWCredit = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.cb_RefName = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.cb_BWDebit = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.cb_BillType = New System.Windows.Forms.ComboBox()
        Me.cb_VatTinNo = New System.Windows.Forms.ComboBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.cb_Country = New System.Windows.Forms.ComboBox()
        Me.tab_Statistics = New System.Windows.Forms.TabPage()
        Me.dgv_Statistics = New System.Windows.Forms.DataGridView()
        Me.Col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_FormView = New System.Windows.Forms.Button()
        Me.btn_saveConfiguration = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_DeleteUnwantedRows = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btn_FillData = New System.Windows.Forms.Button()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label64 = New System.Windows.Forms.Label()
        Me.btn_BrowsePath = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cb_selectConfigSettings = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_Multiple = New System.Windows.Forms.RadioButton()
        Me.rb_ImportBankStatement = New System.Windows.Forms.RadioButton()
        Me.rb_Activesheet = New System.Windows.Forms.RadioButton()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txt_BrowsePath = New System.Windows.Forms.TextBox()
        Me.grp_BankDetails = New System.Windows.Forms.GroupBox()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chk_LoadTallyData = New System.Windows.Forms.CheckBox()
        Me.lbl_to = New System.Windows.Forms.Label()
        Me.lbl_StartCellAddress = New System.Windows.Forms.Label()
        Me.txt_EndRow = New System.Windows.Forms.TextBox()
        Me.txt_CellAddress = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_BankName = New System.Windows.Forms.TextBox()
        Me.cb_BankName = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.RB_Date = New System.Windows.Forms.RadioButton()
        Me.RB_Date_ColumnName = New System.Windows.Forms.RadioButton()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.RB_VoucherType = New System.Windows.Forms.RadioButton()
        Me.RB_VoucherType_Column = New System.Windows.Forms.RadioButton()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Chk_AdditionalLedgers_Cr = New System.Windows.Forms.CheckBox()
        Me.btn_SerJVCr_Add = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.rb_MultipleCredit = New System.Windows.Forms.RadioButton()
        Me.rb_SingleCredit = New System.Windows.Forms.RadioButton()
        Me.cb_CrPartyName = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cb_CrAmt = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Chk_AdditionalLedgers_Dr = New System.Windows.Forms.CheckBox()
        Me.btn_SerJVDr_Add = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.rb_MultipleDebit = New System.Windows.Forms.RadioButton()
        Me.rb_SingleDebit = New System.Windows.Forms.RadioButton()
        Me.cb_DrPartyName = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cb_DrAmt = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cb_VchNumber = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cb_vchType = New System.Windows.Forms.ComboBox()
        Me.txt_VchType = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.btn_AdditionalDetails = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chk_sortAscending = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chk_AutoNumbering = New System.Windows.Forms.CheckBox()
        Me.chk_AddTransType = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.rb_TwoColDrCr = New System.Windows.Forms.RadioButton()
        Me.rb_OneColDrCr = New System.Windows.Forms.RadioButton()
        Me.cb_CreAmt = New System.Windows.Forms.ComboBox()
        Me.lbl_depAmt = New System.Windows.Forms.Label()
        Me.cb_DebAmt = New System.Windows.Forms.ComboBox()
        Me.lbl_withdrAmt = New System.Windows.Forms.Label()
        Me.cb_ValueDate = New System.Windows.Forms.ComboBox()
        Me.chk_RemoveUnwantedRows = New System.Windows.Forms.CheckBox()
        Me.chk_MergeCells = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cb_Description = New System.Windows.Forms.ComboBox()
        Me.cb_SelectDate = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grp_BrowseData = New System.Windows.Forms.GroupBox()
        Me.cb_worksheets = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.rb_CorrespondingColumn = New System.Windows.Forms.RadioButton()
        Me.chk_AddCorrLedger = New System.Windows.Forms.RadioButton()
        Me.cb_CorrLedgerColumn = New System.Windows.Forms.ComboBox()
        Me.cb_Ledgers = New System.Windows.Forms.ComboBox()
        Me.txt_CorrLedger = New System.Windows.Forms.TextBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chk_BillWise = New System.Windows.Forms.CheckBox()
        Me.ch_SelectCostCentre = New System.Windows.Forms.CheckBox()
        Me.Grp_CostCentres = New System.Windows.Forms.GroupBox()
        Me.Chk_Dr_Amt_as_CC_DR = New System.Windows.Forms.CheckBox()
        Me.cb_CCCredit = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cb_CostCentre = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cb_CCDebit = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cb_Category = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Grp_BillWise = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cb_PlaceOfSupply = New System.Windows.Forms.ComboBox()
        Me.cb_Address1 = New System.Windows.Forms.ComboBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgv_BankStatementTemplateStructure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.tab_Statistics.SuspendLayout()
        CType(Me.dgv_Statistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grp_BankDetails.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grp_BrowseData.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Grp_CostCentres.SuspendLayout()
        Me.Grp_BillWise.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'cb_BillDueDate
        '
        Me.cb_BillDueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillDueDate.FormattingEnabled = True
        Me.cb_BillDueDate.Location = New System.Drawing.Point(451, 66)
        Me.cb_BillDueDate.Name = "cb_BillDueDate"
        Me.cb_BillDueDate.Size = New System.Drawing.Size(200, 21)
        Me.cb_BillDueDate.TabIndex = 37
        Me.cb_BillDueDate.Visible = False
        '
        'lbl_BillDueDate
        '
        Me.lbl_BillDueDate.AutoSize = True
        Me.lbl_BillDueDate.Location = New System.Drawing.Point(370, 69)
        Me.lbl_BillDueDate.Name = "lbl_BillDueDate"
        Me.lbl_BillDueDate.Size = New System.Drawing.Size(75, 13)
        Me.lbl_BillDueDate.TabIndex = 36
        Me.lbl_BillDueDate.Text = "Bill Due Date :"
        Me.lbl_BillDueDate.Visible = False
        '
        'cb_PartyName
        '
        Me.cb_PartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PartyName.FormattingEnabled = True
        Me.cb_PartyName.Location = New System.Drawing.Point(451, 11)
        Me.cb_PartyName.Name = "cb_PartyName"
        Me.cb_PartyName.Size = New System.Drawing.Size(199, 21)
        Me.cb_PartyName.TabIndex = 13
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(57, 16)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(46, 13)
        Me.Label48.TabIndex = 22
        Me.Label48.Text = "GSTIN :"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(68, 43)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(35, 13)
        Me.Label49.TabIndex = 24
        Me.Label49.Text = "PAN :"
        '
        'cb_CSTNo
        '
        Me.cb_CSTNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CSTNo.FormattingEnabled = True
        Me.cb_CSTNo.Location = New System.Drawing.Point(109, 68)
        Me.cb_CSTNo.Name = "cb_CSTNo"
        Me.cb_CSTNo.Size = New System.Drawing.Size(199, 21)
        Me.cb_CSTNo.TabIndex = 25
        '
        'cb_GSTRegType
        '
        Me.cb_GSTRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTRegType.FormattingEnabled = True
        Me.cb_GSTRegType.Location = New System.Drawing.Point(451, 13)
        Me.cb_GSTRegType.Name = "cb_GSTRegType"
        Me.cb_GSTRegType.Size = New System.Drawing.Size(199, 21)
        Me.cb_GSTRegType.TabIndex = 51
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(52, 71)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(51, 13)
        Me.Label50.TabIndex = 26
        Me.Label50.Text = "CST No :"
        '
        'cb_Pan
        '
        Me.cb_Pan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Pan.FormattingEnabled = True
        Me.cb_Pan.Location = New System.Drawing.Point(109, 40)
        Me.cb_Pan.Name = "cb_Pan"
        Me.cb_Pan.Size = New System.Drawing.Size(199, 21)
        Me.cb_Pan.TabIndex = 27
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(360, 16)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(85, 13)
        Me.Label52.TabIndex = 32
        Me.Label52.Text = "GST Reg Type :"
        '
        'cb_GSTIN
        '
        Me.cb_GSTIN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTIN.FormattingEnabled = True
        Me.cb_GSTIN.Location = New System.Drawing.Point(109, 13)
        Me.cb_GSTIN.Name = "cb_GSTIN"
        Me.cb_GSTIN.Size = New System.Drawing.Size(199, 21)
        Me.cb_GSTIN.TabIndex = 49
        '
        'cb_SalesRefNo
        '
        Me.cb_SalesRefNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SalesRefNo.FormattingEnabled = True
        Me.cb_SalesRefNo.Location = New System.Drawing.Point(109, 66)
        Me.cb_SalesRefNo.Name = "cb_SalesRefNo"
        Me.cb_SalesRefNo.Size = New System.Drawing.Size(199, 21)
        Me.cb_SalesRefNo.TabIndex = 55
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(377, 14)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(68, 13)
        Me.Label42.TabIndex = 12
        Me.Label42.Text = "Party Name :"
        '
        'cb_EnteredBy
        '
        Me.cb_EnteredBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_EnteredBy.FormattingEnabled = True
        Me.cb_EnteredBy.Location = New System.Drawing.Point(450, 39)
        Me.cb_EnteredBy.Name = "cb_EnteredBy"
        Me.cb_EnteredBy.Size = New System.Drawing.Size(199, 21)
        Me.cb_EnteredBy.TabIndex = 35
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(38, 69)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(65, 13)
        Me.Label46.TabIndex = 4
        Me.Label46.Text = "Invoice No :"
        '
        'cb_BuyerName
        '
        Me.cb_BuyerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BuyerName.FormattingEnabled = True
        Me.cb_BuyerName.Location = New System.Drawing.Point(109, 39)
        Me.cb_BuyerName.Name = "cb_BuyerName"
        Me.cb_BuyerName.Size = New System.Drawing.Size(199, 21)
        Me.cb_BuyerName.TabIndex = 31
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(33, 42)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(71, 13)
        Me.Label47.TabIndex = 30
        Me.Label47.Text = "Buyer Name :"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.dgv_BankStatementTemplateStructure)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(737, 494)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Fill Data"
        '
        'dgv_BankStatementTemplateStructure
        '
        Me.dgv_BankStatementTemplateStructure.AllowUserToAddRows = False
        Me.dgv_BankStatementTemplateStructure.AllowUserToDeleteRows = False
        Me.dgv_BankStatementTemplateStructure.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgv_BankStatementTemplateStructure.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgv_BankStatementTemplateStructure.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_BankStatementTemplateStructure.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.VchrNo, Me.VchrType, Me.CorrespondingLedgerName, Me.PartyName, Me.DebitAmt, Me.CreditAmt, Me.Desc, Me.TransType, Me.ValueDate, Me.Chno, Me.PartyLedgerName, Me.BuyerName, Me.InvoiceNo, Me.EnteredBy, Me.BillDueDate, Me.GSTIN, Me.GSTRegType, Me.PAN, Me.VATTinNo, Me.CSTNo, Me.Address1, Me.Country, Me.StateName, Me.PlaceofSupply, Me.CostCategory, Me.CostCentre, Me.CCDebit, Me.CCCredit, Me.BillType, Me.BillRefName, Me.BWDebit, Me.BWCredit, Me.BillCreditPeriod})
        Me.dgv_BankStatementTemplateStructure.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_BankStatementTemplateStructure.Location = New System.Drawing.Point(3, 3)
        Me.dgv_BankStatementTemplateStructure.Name = "dgv_BankStatementTemplateStructure"
        Me.dgv_BankStatementTemplateStructure.ReadOnly = True
        Me.dgv_BankStatementTemplateStructure.Size = New System.Drawing.Size(731, 488)
        Me.dgv_BankStatementTemplateStructure.TabIndex = 46
        '
        'SlNo
        '
        Me.SlNo.HeaderText = "SlNo"
        Me.SlNo.Name = "SlNo"
        Me.SlNo.ReadOnly = True
        Me.SlNo.Width = 55
        '
        'TrDate
        '
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Format = "d"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.TrDate.DefaultCellStyle = DataGridViewCellStyle1
        Me.TrDate.HeaderText = "Date"
        Me.TrDate.MinimumWidth = 75
        Me.TrDate.Name = "TrDate"
        Me.TrDate.ReadOnly = True
        Me.TrDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TrDate.Width = 75
        '
        'VchrNo
        '
        Me.VchrNo.HeaderText = "Vch No."
        Me.VchrNo.MinimumWidth = 50
        Me.VchrNo.Name = "VchrNo"
        Me.VchrNo.ReadOnly = True
        Me.VchrNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchrNo.Visible = False
        Me.VchrNo.Width = 52
        '
        'VchrType
        '
        Me.VchrType.HeaderText = "Vch Type"
        Me.VchrType.MinimumWidth = 80
        Me.VchrType.Name = "VchrType"
        Me.VchrType.ReadOnly = True
        Me.VchrType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.VchrType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchrType.Visible = False
        Me.VchrType.Width = 80
        '
        'CorrespondingLedgerName
        '
        Me.CorrespondingLedgerName.HeaderText = "CorrespondingLedgerName"
        Me.CorrespondingLedgerName.Name = "CorrespondingLedgerName"
        Me.CorrespondingLedgerName.ReadOnly = True
        Me.CorrespondingLedgerName.Width = 161
        '
        'PartyName
        '
        Me.PartyName.HeaderText = "Ledger Name"
        Me.PartyName.Name = "PartyName"
        Me.PartyName.ReadOnly = True
        Me.PartyName.Width = 96
        '
        'DebitAmt
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.DebitAmt.DefaultCellStyle = DataGridViewCellStyle2
        Me.DebitAmt.HeaderText = "Debit"
        Me.DebitAmt.MinimumWidth = 80
        Me.DebitAmt.Name = "DebitAmt"
        Me.DebitAmt.ReadOnly = True
        Me.DebitAmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DebitAmt.Width = 80
        '
        'CreditAmt
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.CreditAmt.DefaultCellStyle = DataGridViewCellStyle3
        Me.CreditAmt.HeaderText = "Credit"
        Me.CreditAmt.MinimumWidth = 80
        Me.CreditAmt.Name = "CreditAmt"
        Me.CreditAmt.ReadOnly = True
        Me.CreditAmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CreditAmt.Width = 80
        '
        'Desc
        '
        Me.Desc.HeaderText = "Narration"
        Me.Desc.MinimumWidth = 200
        Me.Desc.Name = "Desc"
        Me.Desc.ReadOnly = True
        Me.Desc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Desc.Width = 200
        '
        'TransType
        '
        Me.TransType.HeaderText = "Transaction Type"
        Me.TransType.Name = "TransType"
        Me.TransType.ReadOnly = True
        Me.TransType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TransType.Visible = False
        Me.TransType.Width = 96
        '
        'ValueDate
        '
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.ValueDate.DefaultCellStyle = DataGridViewCellStyle4
        Me.ValueDate.HeaderText = "Value Date"
        Me.ValueDate.MinimumWidth = 75
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.ReadOnly = True
        Me.ValueDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ValueDate.Width = 75
        '
        'Chno
        '
        Me.Chno.HeaderText = "Ins No."
        Me.Chno.MinimumWidth = 50
        Me.Chno.Name = "Chno"
        Me.Chno.ReadOnly = True
        Me.Chno.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Chno.Width = 50
        '
        'PartyLedgerName
        '
        Me.PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.PartyLedgerName.Name = "PartyLedgerName"
        Me.PartyLedgerName.ReadOnly = True
        Me.PartyLedgerName.Width = 117
        '
        'BuyerName
        '
        Me.BuyerName.HeaderText = "BuyerName"
        Me.BuyerName.Name = "BuyerName"
        Me.BuyerName.ReadOnly = True
        Me.BuyerName.Width = 87
        '
        'InvoiceNo
        '
        Me.InvoiceNo.HeaderText = "InvoiceNo"
        Me.InvoiceNo.Name = "InvoiceNo"
        Me.InvoiceNo.ReadOnly = True
        Me.InvoiceNo.Width = 81
        '
        'EnteredBy
        '
        Me.EnteredBy.HeaderText = "EnteredBy"
        Me.EnteredBy.Name = "EnteredBy"
        Me.EnteredBy.ReadOnly = True
        Me.EnteredBy.Width = 81
        '
        'BillDueDate
        '
        Me.BillDueDate.HeaderText = "BillDueDate"
        Me.BillDueDate.Name = "BillDueDate"
        Me.BillDueDate.ReadOnly = True
        Me.BillDueDate.Width = 88
        '
        'GSTIN
        '
        Me.GSTIN.HeaderText = "GSTIN"
        Me.GSTIN.Name = "GSTIN"
        Me.GSTIN.ReadOnly = True
        Me.GSTIN.Width = 65
        '
        'GSTRegType
        '
        Me.GSTRegType.HeaderText = "GSTRegType"
        Me.GSTRegType.Name = "GSTRegType"
        Me.GSTRegType.ReadOnly = True
        Me.GSTRegType.Width = 98
        '
        'PAN
        '
        Me.PAN.HeaderText = "PAN"
        Me.PAN.Name = "PAN"
        Me.PAN.ReadOnly = True
        Me.PAN.Width = 54
        '
        'VATTinNo
        '
        Me.VATTinNo.HeaderText = "VATTinNo"
        Me.VATTinNo.Name = "VATTinNo"
        Me.VATTinNo.ReadOnly = True
        Me.VATTinNo.Width = 82
        '
        'CSTNo
        '
        Me.CSTNo.HeaderText = "CSTNo"
        Me.CSTNo.Name = "CSTNo"
        Me.CSTNo.ReadOnly = True
        Me.CSTNo.Width = 67
        '
        'Address1
        '
        Me.Address1.HeaderText = "Address1"
        Me.Address1.Name = "Address1"
        Me.Address1.ReadOnly = True
        Me.Address1.Width = 76
        '
        'Country
        '
        Me.Country.HeaderText = "Country"
        Me.Country.Name = "Country"
        Me.Country.ReadOnly = True
        Me.Country.Width = 68
        '
        'StateName
        '
        Me.StateName.HeaderText = "StateName"
        Me.StateName.Name = "StateName"
        Me.StateName.ReadOnly = True
        Me.StateName.Width = 85
        '
        'PlaceofSupply
        '
        Me.PlaceofSupply.HeaderText = "PlaceofSupply"
        Me.PlaceofSupply.Name = "PlaceofSupply"
        Me.PlaceofSupply.ReadOnly = True
        '
        'CostCategory
        '
        Me.CostCategory.HeaderText = "CostCategory"
        Me.CostCategory.Name = "CostCategory"
        Me.CostCategory.ReadOnly = True
        Me.CostCategory.Width = 95
        '
        'CostCentre
        '
        Me.CostCentre.HeaderText = "CostCentre"
        Me.CostCentre.Name = "CostCentre"
        Me.CostCentre.ReadOnly = True
        Me.CostCentre.Width = 84
        '
        'CCDebit
        '
        Me.CCDebit.HeaderText = "CC Debit"
        Me.CCDebit.Name = "CCDebit"
        Me.CCDebit.ReadOnly = True
        Me.CCDebit.Width = 74
        '
        'CCCredit
        '
        Me.CCCredit.HeaderText = "CC Credit"
        Me.CCCredit.Name = "CCCredit"
        Me.CCCredit.ReadOnly = True
        Me.CCCredit.Width = 76
        '
        'BillType
        '
        Me.BillType.HeaderText = "BillType"
        Me.BillType.Name = "BillType"
        Me.BillType.ReadOnly = True
        Me.BillType.Width = 69
        '
        'BillRefName
        '
        Me.BillRefName.HeaderText = "Ref. Name"
        Me.BillRefName.Name = "BillRefName"
        Me.BillRefName.ReadOnly = True
        Me.BillRefName.Width = 83
        '
        'BWDebit
        '
        Me.BWDebit.HeaderText = "Bill Debit"
        Me.BWDebit.Name = "BWDebit"
        Me.BWDebit.ReadOnly = True
        Me.BWDebit.Width = 73
        '
        'BWCredit
        '
        Me.BWCredit.HeaderText = "Bill Credit"
        Me.BWCredit.Name = "BWCredit"
        Me.BWCredit.ReadOnly = True
        Me.BWCredit.Width = 75
        '
        'BillCreditPeriod
        '
        Me.BillCreditPeriod.HeaderText = "CreditPeriod"
        Me.BillCreditPeriod.Name = "BillCreditPeriod"
        Me.BillCreditPeriod.ReadOnly = True
        Me.BillCreditPeriod.Width = 89
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(379, 42)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(65, 13)
        Me.Label45.TabIndex = 34
        Me.Label45.Text = "Entered By :"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(373, 43)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(72, 13)
        Me.Label53.TabIndex = 28
        Me.Label53.Text = "VAT TIN No :"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(396, 16)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(49, 13)
        Me.Label57.TabIndex = 18
        Me.Label57.Text = "Country :"
        '
        'cb_StateName
        '
        Me.cb_StateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_StateName.FormattingEnabled = True
        Me.cb_StateName.Location = New System.Drawing.Point(109, 40)
        Me.cb_StateName.Name = "cb_StateName"
        Me.cb_StateName.Size = New System.Drawing.Size(199, 21)
        Me.cb_StateName.TabIndex = 17
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(37, 43)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(66, 13)
        Me.Label58.TabIndex = 16
        Me.Label58.Text = "StateName :"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(358, 43)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(87, 13)
        Me.Label59.TabIndex = 20
        Me.Label59.Text = "Place of Supply :"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(36, 14)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(67, 13)
        Me.Label51.TabIndex = 38
        Me.Label51.Text = "Trans Type :"
        '
        'cb_CreditPeriod
        '
        Me.cb_CreditPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CreditPeriod.FormattingEnabled = True
        Me.cb_CreditPeriod.Location = New System.Drawing.Point(108, 66)
        Me.cb_CreditPeriod.Name = "cb_CreditPeriod"
        Me.cb_CreditPeriod.Size = New System.Drawing.Size(200, 21)
        Me.cb_CreditPeriod.TabIndex = 15
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(30, 69)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(73, 13)
        Me.Label60.TabIndex = 14
        Me.Label60.Text = "Credit Period :"
        '
        'cb_BWCredit
        '
        Me.cb_BWCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWCredit.FormattingEnabled = True
        Me.cb_BWCredit.Location = New System.Drawing.Point(451, 41)
        Me.cb_BWCredit.Name = "cb_BWCredit"
        Me.cb_BWCredit.Size = New System.Drawing.Size(199, 21)
        Me.cb_BWCredit.TabIndex = 13
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(389, 44)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(56, 13)
        Me.Label61.TabIndex = 12
        Me.Label61.Text = "Bill Credit :"
        '
        'cb_RefName
        '
        Me.cb_RefName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_RefName.FormattingEnabled = True
        Me.cb_RefName.Location = New System.Drawing.Point(108, 41)
        Me.cb_RefName.Name = "cb_RefName"
        Me.cb_RefName.Size = New System.Drawing.Size(200, 21)
        Me.cb_RefName.TabIndex = 11
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(40, 44)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(64, 13)
        Me.Label62.TabIndex = 10
        Me.Label62.Text = "Ref. Name :"
        '
        'cb_BWDebit
        '
        Me.cb_BWDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWDebit.FormattingEnabled = True
        Me.cb_BWDebit.Location = New System.Drawing.Point(451, 14)
        Me.cb_BWDebit.Name = "cb_BWDebit"
        Me.cb_BWDebit.Size = New System.Drawing.Size(199, 21)
        Me.cb_BWDebit.TabIndex = 9
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(391, 17)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(54, 13)
        Me.Label63.TabIndex = 8
        Me.Label63.Text = "Bill Debit :"
        '
        'cb_BillType
        '
        Me.cb_BillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillType.FormattingEnabled = True
        Me.cb_BillType.Location = New System.Drawing.Point(108, 14)
        Me.cb_BillType.Name = "cb_BillType"
        Me.cb_BillType.Size = New System.Drawing.Size(200, 21)
        Me.cb_BillType.TabIndex = 7
        '
        'cb_VatTinNo
        '
        Me.cb_VatTinNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VatTinNo.FormattingEnabled = True
        Me.cb_VatTinNo.Location = New System.Drawing.Point(451, 40)
        Me.cb_VatTinNo.Name = "cb_VatTinNo"
        Me.cb_VatTinNo.Size = New System.Drawing.Size(199, 21)
        Me.cb_VatTinNo.TabIndex = 29
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label48)
        Me.GroupBox8.Controls.Add(Me.Label49)
        Me.GroupBox8.Controls.Add(Me.cb_CSTNo)
        Me.GroupBox8.Controls.Add(Me.cb_GSTRegType)
        Me.GroupBox8.Controls.Add(Me.Label50)
        Me.GroupBox8.Controls.Add(Me.cb_Pan)
        Me.GroupBox8.Controls.Add(Me.Label52)
        Me.GroupBox8.Controls.Add(Me.cb_GSTIN)
        Me.GroupBox8.Controls.Add(Me.Label53)
        Me.GroupBox8.Controls.Add(Me.cb_VatTinNo)
        Me.GroupBox8.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(695, 95)
        Me.GroupBox8.TabIndex = 63
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Identification Number :"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.cb_TransType)
        Me.GroupBox9.Controls.Add(Me.Label51)
        Me.GroupBox9.Controls.Add(Me.cb_BillDueDate)
        Me.GroupBox9.Controls.Add(Me.cb_SalesRefNo)
        Me.GroupBox9.Controls.Add(Me.lbl_BillDueDate)
        Me.GroupBox9.Controls.Add(Me.cb_PartyName)
        Me.GroupBox9.Controls.Add(Me.Label42)
        Me.GroupBox9.Controls.Add(Me.cb_EnteredBy)
        Me.GroupBox9.Controls.Add(Me.Label45)
        Me.GroupBox9.Controls.Add(Me.Label46)
        Me.GroupBox9.Controls.Add(Me.cb_BuyerName)
        Me.GroupBox9.Controls.Add(Me.Label47)
        Me.GroupBox9.Location = New System.Drawing.Point(16, 5)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(694, 95)
        Me.GroupBox9.TabIndex = 61
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "General :"
        '
        'cb_TransType
        '
        Me.cb_TransType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransType.FormattingEnabled = True
        Me.cb_TransType.Location = New System.Drawing.Point(109, 11)
        Me.cb_TransType.Name = "cb_TransType"
        Me.cb_TransType.Size = New System.Drawing.Size(199, 21)
        Me.cb_TransType.TabIndex = 39
        '
        'cb_Country
        '
        Me.cb_Country.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Country.FormattingEnabled = True
        Me.cb_Country.Location = New System.Drawing.Point(451, 13)
        Me.cb_Country.Name = "cb_Country"
        Me.cb_Country.Size = New System.Drawing.Size(199, 21)
        Me.cb_Country.TabIndex = 19
        '
        'tab_Statistics
        '
        Me.tab_Statistics.Controls.Add(Me.dgv_Statistics)
        Me.tab_Statistics.Location = New System.Drawing.Point(4, 27)
        Me.tab_Statistics.Name = "tab_Statistics"
        Me.tab_Statistics.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Statistics.Size = New System.Drawing.Size(737, 494)
        Me.tab_Statistics.TabIndex = 3
        Me.tab_Statistics.Text = "Statistics"
        Me.tab_Statistics.UseVisualStyleBackColor = True
        '
        'dgv_Statistics
        '
        Me.dgv_Statistics.AllowUserToAddRows = False
        Me.dgv_Statistics.AllowUserToDeleteRows = False
        Me.dgv_Statistics.AllowUserToResizeColumns = False
        Me.dgv_Statistics.AllowUserToResizeRows = False
        Me.dgv_Statistics.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgv_Statistics.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_Statistics.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Statistics.ColumnHeadersVisible = False
        Me.dgv_Statistics.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col1, Me.Col2})
        Me.dgv_Statistics.Cursor = System.Windows.Forms.Cursors.Default
        Me.dgv_Statistics.Location = New System.Drawing.Point(0, 0)
        Me.dgv_Statistics.MultiSelect = False
        Me.dgv_Statistics.Name = "dgv_Statistics"
        Me.dgv_Statistics.ReadOnly = True
        Me.dgv_Statistics.RowHeadersVisible = False
        Me.dgv_Statistics.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgv_Statistics.Size = New System.Drawing.Size(410, 280)
        Me.dgv_Statistics.TabIndex = 0
        '
        'Col1
        '
        Me.Col1.HeaderText = "Col1"
        Me.Col1.Name = "Col1"
        Me.Col1.ReadOnly = True
        '
        'Col2
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col2.DefaultCellStyle = DataGridViewCellStyle5
        Me.Col2.HeaderText = "Col2"
        Me.Col2.Name = "Col2"
        Me.Col2.ReadOnly = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 116.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 98.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Help, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Cancel, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_FormView, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_saveConfiguration, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Button2, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 596)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 43.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(745, 32)
        Me.TableLayoutPanel3.TabIndex = 49
        '
        'btn_Help
        '
        Me.btn_Help.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_Help.Location = New System.Drawing.Point(3, 3)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(74, 27)
        Me.btn_Help.TabIndex = 41
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_Cancel.Location = New System.Drawing.Point(650, 3)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(92, 27)
        Me.btn_Cancel.TabIndex = 38
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_FormView
        '
        Me.btn_FormView.Location = New System.Drawing.Point(414, 3)
        Me.btn_FormView.Name = "btn_FormView"
        Me.btn_FormView.Size = New System.Drawing.Size(110, 27)
        Me.btn_FormView.TabIndex = 50
        Me.btn_FormView.Text = "Preview Vouchers"
        Me.btn_FormView.UseVisualStyleBackColor = True
        Me.btn_FormView.Visible = False
        '
        'btn_saveConfiguration
        '
        Me.btn_saveConfiguration.Location = New System.Drawing.Point(530, 3)
        Me.btn_saveConfiguration.Name = "btn_saveConfiguration"
        Me.btn_saveConfiguration.Size = New System.Drawing.Size(114, 27)
        Me.btn_saveConfiguration.TabIndex = 53
        Me.btn_saveConfiguration.Text = "Save Configuration"
        Me.btn_saveConfiguration.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(83, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(86, 27)
        Me.Button2.TabIndex = 54
        Me.Button2.Text = "Quick Tip"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 342.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 454.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn_DeleteUnwantedRows, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_FillData, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ProgressBar2, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 562)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(745, 28)
        Me.TableLayoutPanel2.TabIndex = 48
        '
        'btn_DeleteUnwantedRows
        '
        Me.btn_DeleteUnwantedRows.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(3, 3)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(76, 21)
        Me.btn_DeleteUnwantedRows.TabIndex = 49
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        Me.btn_DeleteUnwantedRows.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(500, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(114, 21)
        Me.Button1.TabIndex = 50
        Me.Button1.Text = "Export to Excel"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btn_FillData
        '
        Me.btn_FillData.Location = New System.Drawing.Point(620, 3)
        Me.btn_FillData.Name = "btn_FillData"
        Me.btn_FillData.Size = New System.Drawing.Size(108, 21)
        Me.btn_FillData.TabIndex = 58
        Me.btn_FillData.Text = "Convert Data"
        Me.btn_FillData.UseVisualStyleBackColor = True
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProgressBar2.Location = New System.Drawing.Point(161, 6)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(333, 15)
        Me.ProgressBar2.TabIndex = 51
        Me.ProgressBar2.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ProgressBar1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 534)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(745, 22)
        Me.Panel2.TabIndex = 50
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(158, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(431, 12)
        Me.ProgressBar1.TabIndex = 50
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(51, 17)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(53, 13)
        Me.Label64.TabIndex = 6
        Me.Label64.Text = "Bill Type :"
        '
        'btn_BrowsePath
        '
        Me.btn_BrowsePath.Location = New System.Drawing.Point(203, 16)
        Me.btn_BrowsePath.Name = "btn_BrowsePath"
        Me.btn_BrowsePath.Size = New System.Drawing.Size(64, 23)
        Me.btn_BrowsePath.TabIndex = 1
        Me.btn_BrowsePath.Text = "Browse"
        Me.btn_BrowsePath.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox6)
        Me.Panel3.Controls.Add(Me.GroupBox3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(67, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(369, 72)
        Me.Panel3.TabIndex = 44
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.cb_selectConfigSettings)
        Me.GroupBox6.Location = New System.Drawing.Point(195, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(171, 63)
        Me.GroupBox6.TabIndex = 45
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Select Configuration :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 13)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "Bank Name : "
        '
        'cb_selectConfigSettings
        '
        Me.cb_selectConfigSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_selectConfigSettings.DropDownWidth = 100
        Me.cb_selectConfigSettings.FormattingEnabled = True
        Me.cb_selectConfigSettings.Location = New System.Drawing.Point(6, 36)
        Me.cb_selectConfigSettings.Name = "cb_selectConfigSettings"
        Me.cb_selectConfigSettings.Size = New System.Drawing.Size(160, 21)
        Me.cb_selectConfigSettings.TabIndex = 47
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_Multiple)
        Me.GroupBox3.Controls.Add(Me.rb_ImportBankStatement)
        Me.GroupBox3.Controls.Add(Me.rb_Activesheet)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(185, 67)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Bank / Cash Statement :"
        '
        'Rb_Multiple
        '
        Me.Rb_Multiple.AutoSize = True
        Me.Rb_Multiple.Location = New System.Drawing.Point(5, 43)
        Me.Rb_Multiple.Name = "Rb_Multiple"
        Me.Rb_Multiple.Size = New System.Drawing.Size(61, 17)
        Me.Rb_Multiple.TabIndex = 5
        Me.Rb_Multiple.Text = "Multiple"
        Me.Rb_Multiple.UseVisualStyleBackColor = True
        Me.Rb_Multiple.Visible = False
        '
        'rb_ImportBankStatement
        '
        Me.rb_ImportBankStatement.AutoSize = True
        Me.rb_ImportBankStatement.Location = New System.Drawing.Point(128, 21)
        Me.rb_ImportBankStatement.Name = "rb_ImportBankStatement"
        Me.rb_ImportBankStatement.Size = New System.Drawing.Size(51, 17)
        Me.rb_ImportBankStatement.TabIndex = 4
        Me.rb_ImportBankStatement.Text = "Open"
        Me.rb_ImportBankStatement.UseVisualStyleBackColor = True
        '
        'rb_Activesheet
        '
        Me.rb_Activesheet.AutoSize = True
        Me.rb_Activesheet.Location = New System.Drawing.Point(5, 20)
        Me.rb_Activesheet.Name = "rb_Activesheet"
        Me.rb_Activesheet.Size = New System.Drawing.Size(114, 17)
        Me.rb_Activesheet.TabIndex = 3
        Me.rb_Activesheet.Text = "Current Worksheet"
        Me.rb_Activesheet.UseVisualStyleBackColor = True
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(51, 16)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(51, 13)
        Me.Label54.TabIndex = 14
        Me.Label54.Text = "Address :"
        '
        'txt_BrowsePath
        '
        Me.txt_BrowsePath.Location = New System.Drawing.Point(11, 18)
        Me.txt_BrowsePath.Name = "txt_BrowsePath"
        Me.txt_BrowsePath.ReadOnly = True
        Me.txt_BrowsePath.Size = New System.Drawing.Size(186, 20)
        Me.txt_BrowsePath.TabIndex = 2
        '
        'grp_BankDetails
        '
        Me.grp_BankDetails.Controls.Add(Me.Chk_ISOptional)
        Me.grp_BankDetails.Controls.Add(Me.Label5)
        Me.grp_BankDetails.Controls.Add(Me.chk_LoadTallyData)
        Me.grp_BankDetails.Controls.Add(Me.lbl_to)
        Me.grp_BankDetails.Controls.Add(Me.lbl_StartCellAddress)
        Me.grp_BankDetails.Controls.Add(Me.txt_EndRow)
        Me.grp_BankDetails.Controls.Add(Me.txt_CellAddress)
        Me.grp_BankDetails.Controls.Add(Me.Label1)
        Me.grp_BankDetails.Controls.Add(Me.txt_BankName)
        Me.grp_BankDetails.Controls.Add(Me.cb_BankName)
        Me.grp_BankDetails.Location = New System.Drawing.Point(3, 87)
        Me.grp_BankDetails.Name = "grp_BankDetails"
        Me.grp_BankDetails.Size = New System.Drawing.Size(714, 63)
        Me.grp_BankDetails.TabIndex = 56
        Me.grp_BankDetails.TabStop = False
        Me.grp_BankDetails.Text = "Select Ledger Details :"
        '
        'Chk_ISOptional
        '
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(500, 40)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(108, 17)
        Me.Chk_ISOptional.TabIndex = 85
        Me.Chk_ISOptional.Text = "Optional Voucher"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(10, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "STEP 2:"
        '
        'chk_LoadTallyData
        '
        Me.chk_LoadTallyData.AutoSize = True
        Me.chk_LoadTallyData.Location = New System.Drawing.Point(500, 13)
        Me.chk_LoadTallyData.Name = "chk_LoadTallyData"
        Me.chk_LoadTallyData.Size = New System.Drawing.Size(103, 17)
        Me.chk_LoadTallyData.TabIndex = 54
        Me.chk_LoadTallyData.Text = "Connect to Tally"
        Me.chk_LoadTallyData.UseVisualStyleBackColor = True
        '
        'lbl_to
        '
        Me.lbl_to.AutoSize = True
        Me.lbl_to.Location = New System.Drawing.Point(351, 43)
        Me.lbl_to.Name = "lbl_to"
        Me.lbl_to.Size = New System.Drawing.Size(57, 13)
        Me.lbl_to.TabIndex = 53
        Me.lbl_to.Text = "End Row :"
        '
        'lbl_StartCellAddress
        '
        Me.lbl_StartCellAddress.AutoSize = True
        Me.lbl_StartCellAddress.Location = New System.Drawing.Point(164, 43)
        Me.lbl_StartCellAddress.Name = "lbl_StartCellAddress"
        Me.lbl_StartCellAddress.Size = New System.Drawing.Size(91, 13)
        Me.lbl_StartCellAddress.TabIndex = 50
        Me.lbl_StartCellAddress.Text = "Column Heading :"
        '
        'txt_EndRow
        '
        Me.txt_EndRow.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_EndRow.Location = New System.Drawing.Point(412, 40)
        Me.txt_EndRow.Name = "txt_EndRow"
        Me.txt_EndRow.Size = New System.Drawing.Size(71, 20)
        Me.txt_EndRow.TabIndex = 52
        '
        'txt_CellAddress
        '
        Me.txt_CellAddress.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_CellAddress.Location = New System.Drawing.Point(263, 40)
        Me.txt_CellAddress.Name = "txt_CellAddress"
        Me.txt_CellAddress.Size = New System.Drawing.Size(73, 20)
        Me.txt_CellAddress.TabIndex = 51
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(164, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Company Name: "
        '
        'txt_BankName
        '
        Me.txt_BankName.Location = New System.Drawing.Point(263, 13)
        Me.txt_BankName.Name = "txt_BankName"
        Me.txt_BankName.Size = New System.Drawing.Size(221, 20)
        Me.txt_BankName.TabIndex = 46
        Me.txt_BankName.Text = "ABC Enterprises"
        '
        'cb_BankName
        '
        Me.cb_BankName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BankName.DropDownWidth = 100
        Me.cb_BankName.FormattingEnabled = True
        Me.cb_BankName.Location = New System.Drawing.Point(263, 11)
        Me.cb_BankName.Name = "cb_BankName"
        Me.cb_BankName.Size = New System.Drawing.Size(221, 21)
        Me.cb_BankName.TabIndex = 45
        Me.cb_BankName.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(751, 631)
        Me.TableLayoutPanel1.TabIndex = 58
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.tab_Statistics)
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
        Me.TabControl1.DisplayStyleProvider.Radius = 25
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(745, 525)
        Me.TabControl1.TabIndex = 2
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.TableLayoutPanel4)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(737, 494)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Select"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox4, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.grp_BankDetails, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox5, 0, 2)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(731, 488)
        Me.TableLayoutPanel4.TabIndex = 56
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox15)
        Me.GroupBox4.Controls.Add(Me.GroupBox16)
        Me.GroupBox4.Controls.Add(Me.GroupBox11)
        Me.GroupBox4.Controls.Add(Me.GroupBox10)
        Me.GroupBox4.Controls.Add(Me.cb_VchNumber)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.cb_vchType)
        Me.GroupBox4.Controls.Add(Me.txt_VchType)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox4.Controls.Add(Me.Label36)
        Me.GroupBox4.Controls.Add(Me.btn_AdditionalDetails)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.chk_sortAscending)
        Me.GroupBox4.Controls.Add(Me.GroupBox2)
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.cb_ValueDate)
        Me.GroupBox4.Controls.Add(Me.chk_RemoveUnwantedRows)
        Me.GroupBox4.Controls.Add(Me.chk_MergeCells)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.cb_Description)
        Me.GroupBox4.Controls.Add(Me.cb_SelectDate)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 164)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(714, 321)
        Me.GroupBox4.TabIndex = 59
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select :"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.RB_Date)
        Me.GroupBox15.Controls.Add(Me.RB_Date_ColumnName)
        Me.GroupBox15.Location = New System.Drawing.Point(93, 16)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(247, 50)
        Me.GroupBox15.TabIndex = 106
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Select Date Option : "
        '
        'RB_Date
        '
        Me.RB_Date.AutoSize = True
        Me.RB_Date.Location = New System.Drawing.Point(142, 18)
        Me.RB_Date.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Date.Name = "RB_Date"
        Me.RB_Date.Size = New System.Drawing.Size(48, 17)
        Me.RB_Date.TabIndex = 90
        Me.RB_Date.Text = "Date"
        Me.RB_Date.UseVisualStyleBackColor = True
        '
        'RB_Date_ColumnName
        '
        Me.RB_Date_ColumnName.AutoSize = True
        Me.RB_Date_ColumnName.Location = New System.Drawing.Point(28, 18)
        Me.RB_Date_ColumnName.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Date_ColumnName.Name = "RB_Date_ColumnName"
        Me.RB_Date_ColumnName.Size = New System.Drawing.Size(86, 17)
        Me.RB_Date_ColumnName.TabIndex = 91
        Me.RB_Date_ColumnName.Text = "Date Column"
        Me.RB_Date_ColumnName.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.RB_VoucherType)
        Me.GroupBox16.Controls.Add(Me.RB_VoucherType_Column)
        Me.GroupBox16.Location = New System.Drawing.Point(366, 16)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(309, 50)
        Me.GroupBox16.TabIndex = 105
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Select Voucher Type Option : "
        '
        'RB_VoucherType
        '
        Me.RB_VoucherType.AutoSize = True
        Me.RB_VoucherType.Location = New System.Drawing.Point(160, 18)
        Me.RB_VoucherType.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_VoucherType.Name = "RB_VoucherType"
        Me.RB_VoucherType.Size = New System.Drawing.Size(92, 17)
        Me.RB_VoucherType.TabIndex = 90
        Me.RB_VoucherType.Text = "Voucher Type"
        Me.RB_VoucherType.UseVisualStyleBackColor = True
        '
        'RB_VoucherType_Column
        '
        Me.RB_VoucherType_Column.AutoSize = True
        Me.RB_VoucherType_Column.Location = New System.Drawing.Point(20, 18)
        Me.RB_VoucherType_Column.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_VoucherType_Column.Name = "RB_VoucherType_Column"
        Me.RB_VoucherType_Column.Size = New System.Drawing.Size(130, 17)
        Me.RB_VoucherType_Column.TabIndex = 91
        Me.RB_VoucherType_Column.Text = "Voucher Type Column"
        Me.RB_VoucherType_Column.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Chk_AdditionalLedgers_Cr)
        Me.GroupBox11.Controls.Add(Me.btn_SerJVCr_Add)
        Me.GroupBox11.Controls.Add(Me.Label21)
        Me.GroupBox11.Controls.Add(Me.rb_MultipleCredit)
        Me.GroupBox11.Controls.Add(Me.rb_SingleCredit)
        Me.GroupBox11.Controls.Add(Me.cb_CrPartyName)
        Me.GroupBox11.Controls.Add(Me.Label22)
        Me.GroupBox11.Controls.Add(Me.cb_CrAmt)
        Me.GroupBox11.Controls.Add(Me.Label23)
        Me.GroupBox11.Location = New System.Drawing.Point(366, 145)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(335, 98)
        Me.GroupBox11.TabIndex = 104
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Enter/Select Details :"
        '
        'Chk_AdditionalLedgers_Cr
        '
        Me.Chk_AdditionalLedgers_Cr.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Chk_AdditionalLedgers_Cr.AutoSize = True
        Me.Chk_AdditionalLedgers_Cr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Chk_AdditionalLedgers_Cr.Location = New System.Drawing.Point(216, 18)
        Me.Chk_AdditionalLedgers_Cr.Name = "Chk_AdditionalLedgers_Cr"
        Me.Chk_AdditionalLedgers_Cr.Size = New System.Drawing.Size(113, 17)
        Me.Chk_AdditionalLedgers_Cr.TabIndex = 98
        Me.Chk_AdditionalLedgers_Cr.Text = "Additional Ledgers"
        Me.Chk_AdditionalLedgers_Cr.UseVisualStyleBackColor = True
        Me.Chk_AdditionalLedgers_Cr.Visible = False
        '
        'btn_SerJVCr_Add
        '
        Me.btn_SerJVCr_Add.Location = New System.Drawing.Point(240, 14)
        Me.btn_SerJVCr_Add.Name = "btn_SerJVCr_Add"
        Me.btn_SerJVCr_Add.Size = New System.Drawing.Size(75, 23)
        Me.btn_SerJVCr_Add.TabIndex = 87
        Me.btn_SerJVCr_Add.Text = "Add"
        Me.btn_SerJVCr_Add.UseVisualStyleBackColor = True
        Me.btn_SerJVCr_Add.Visible = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Blue
        Me.Label21.Location = New System.Drawing.Point(6, 19)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(47, 13)
        Me.Label21.TabIndex = 86
        Me.Label21.Text = "STEP 5:"
        '
        'rb_MultipleCredit
        '
        Me.rb_MultipleCredit.AutoSize = True
        Me.rb_MultipleCredit.Location = New System.Drawing.Point(138, 18)
        Me.rb_MultipleCredit.Name = "rb_MultipleCredit"
        Me.rb_MultipleCredit.Size = New System.Drawing.Size(61, 17)
        Me.rb_MultipleCredit.TabIndex = 55
        Me.rb_MultipleCredit.TabStop = True
        Me.rb_MultipleCredit.Text = "Multiple"
        Me.rb_MultipleCredit.UseVisualStyleBackColor = True
        Me.rb_MultipleCredit.Visible = False
        '
        'rb_SingleCredit
        '
        Me.rb_SingleCredit.AutoSize = True
        Me.rb_SingleCredit.Checked = True
        Me.rb_SingleCredit.Location = New System.Drawing.Point(78, 17)
        Me.rb_SingleCredit.Name = "rb_SingleCredit"
        Me.rb_SingleCredit.Size = New System.Drawing.Size(54, 17)
        Me.rb_SingleCredit.TabIndex = 54
        Me.rb_SingleCredit.TabStop = True
        Me.rb_SingleCredit.Text = "Single"
        Me.rb_SingleCredit.UseVisualStyleBackColor = True
        Me.rb_SingleCredit.Visible = False
        '
        'cb_CrPartyName
        '
        Me.cb_CrPartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrPartyName.FormattingEnabled = True
        Me.cb_CrPartyName.Location = New System.Drawing.Point(106, 44)
        Me.cb_CrPartyName.Name = "cb_CrPartyName"
        Me.cb_CrPartyName.Size = New System.Drawing.Size(209, 21)
        Me.cb_CrPartyName.TabIndex = 53
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(29, 44)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(80, 13)
        Me.Label22.TabIndex = 52
        Me.Label22.Text = "Ledger Name : "
        '
        'cb_CrAmt
        '
        Me.cb_CrAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrAmt.FormattingEnabled = True
        Me.cb_CrAmt.Location = New System.Drawing.Point(106, 71)
        Me.cb_CrAmt.Name = "cb_CrAmt"
        Me.cb_CrAmt.Size = New System.Drawing.Size(209, 21)
        Me.cb_CrAmt.TabIndex = 49
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(48, 74)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(52, 13)
        Me.Label23.TabIndex = 48
        Me.Label23.Text = "Amount : "
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Chk_AdditionalLedgers_Dr)
        Me.GroupBox10.Controls.Add(Me.btn_SerJVDr_Add)
        Me.GroupBox10.Controls.Add(Me.Label18)
        Me.GroupBox10.Controls.Add(Me.rb_MultipleDebit)
        Me.GroupBox10.Controls.Add(Me.rb_SingleDebit)
        Me.GroupBox10.Controls.Add(Me.cb_DrPartyName)
        Me.GroupBox10.Controls.Add(Me.Label19)
        Me.GroupBox10.Controls.Add(Me.cb_DrAmt)
        Me.GroupBox10.Controls.Add(Me.Label20)
        Me.GroupBox10.Location = New System.Drawing.Point(28, 145)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(329, 98)
        Me.GroupBox10.TabIndex = 103
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Enter/Select Details :"
        '
        'Chk_AdditionalLedgers_Dr
        '
        Me.Chk_AdditionalLedgers_Dr.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Chk_AdditionalLedgers_Dr.AutoSize = True
        Me.Chk_AdditionalLedgers_Dr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Chk_AdditionalLedgers_Dr.Location = New System.Drawing.Point(213, 17)
        Me.Chk_AdditionalLedgers_Dr.Name = "Chk_AdditionalLedgers_Dr"
        Me.Chk_AdditionalLedgers_Dr.Size = New System.Drawing.Size(113, 17)
        Me.Chk_AdditionalLedgers_Dr.TabIndex = 97
        Me.Chk_AdditionalLedgers_Dr.Text = "Additional Ledgers"
        Me.Chk_AdditionalLedgers_Dr.UseVisualStyleBackColor = True
        Me.Chk_AdditionalLedgers_Dr.Visible = False
        '
        'btn_SerJVDr_Add
        '
        Me.btn_SerJVDr_Add.Location = New System.Drawing.Point(240, 14)
        Me.btn_SerJVDr_Add.Name = "btn_SerJVDr_Add"
        Me.btn_SerJVDr_Add.Size = New System.Drawing.Size(75, 23)
        Me.btn_SerJVDr_Add.TabIndex = 86
        Me.btn_SerJVDr_Add.Text = "Add"
        Me.btn_SerJVDr_Add.UseVisualStyleBackColor = True
        Me.btn_SerJVDr_Add.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.Location = New System.Drawing.Point(6, 19)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(47, 13)
        Me.Label18.TabIndex = 85
        Me.Label18.Text = "STEP 4:"
        '
        'rb_MultipleDebit
        '
        Me.rb_MultipleDebit.AutoSize = True
        Me.rb_MultipleDebit.Location = New System.Drawing.Point(138, 17)
        Me.rb_MultipleDebit.Name = "rb_MultipleDebit"
        Me.rb_MultipleDebit.Size = New System.Drawing.Size(61, 17)
        Me.rb_MultipleDebit.TabIndex = 55
        Me.rb_MultipleDebit.TabStop = True
        Me.rb_MultipleDebit.Text = "Multiple"
        Me.rb_MultipleDebit.UseVisualStyleBackColor = True
        Me.rb_MultipleDebit.Visible = False
        '
        'rb_SingleDebit
        '
        Me.rb_SingleDebit.AutoSize = True
        Me.rb_SingleDebit.Checked = True
        Me.rb_SingleDebit.Location = New System.Drawing.Point(80, 17)
        Me.rb_SingleDebit.Name = "rb_SingleDebit"
        Me.rb_SingleDebit.Size = New System.Drawing.Size(54, 17)
        Me.rb_SingleDebit.TabIndex = 54
        Me.rb_SingleDebit.TabStop = True
        Me.rb_SingleDebit.Text = "Single"
        Me.rb_SingleDebit.UseVisualStyleBackColor = True
        Me.rb_SingleDebit.Visible = False
        '
        'cb_DrPartyName
        '
        Me.cb_DrPartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DrPartyName.FormattingEnabled = True
        Me.cb_DrPartyName.Location = New System.Drawing.Point(106, 44)
        Me.cb_DrPartyName.Name = "cb_DrPartyName"
        Me.cb_DrPartyName.Size = New System.Drawing.Size(209, 21)
        Me.cb_DrPartyName.TabIndex = 53
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(29, 44)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(80, 13)
        Me.Label19.TabIndex = 52
        Me.Label19.Text = "Ledger Name : "
        '
        'cb_DrAmt
        '
        Me.cb_DrAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DrAmt.FormattingEnabled = True
        Me.cb_DrAmt.Location = New System.Drawing.Point(106, 71)
        Me.cb_DrAmt.Name = "cb_DrAmt"
        Me.cb_DrAmt.Size = New System.Drawing.Size(209, 21)
        Me.cb_DrAmt.TabIndex = 49
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(48, 74)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(52, 13)
        Me.Label20.TabIndex = 48
        Me.Label20.Text = "Amount : "
        '
        'cb_VchNumber
        '
        Me.cb_VchNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VchNumber.FormattingEnabled = True
        Me.cb_VchNumber.Location = New System.Drawing.Point(116, 113)
        Me.cb_VchNumber.Name = "cb_VchNumber"
        Me.cb_VchNumber.Size = New System.Drawing.Size(209, 21)
        Me.cb_VchNumber.TabIndex = 102
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(38, 115)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(73, 13)
        Me.Label13.TabIndex = 101
        Me.Label13.Text = "Voucher No : "
        '
        'cb_vchType
        '
        Me.cb_vchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_vchType.FormattingEnabled = True
        Me.cb_vchType.Items.AddRange(New Object() {"Journal", "Receipt", "Payment"})
        Me.cb_vchType.Location = New System.Drawing.Point(461, 83)
        Me.cb_vchType.Name = "cb_vchType"
        Me.cb_vchType.Size = New System.Drawing.Size(209, 21)
        Me.cb_vchType.TabIndex = 100
        '
        'txt_VchType
        '
        Me.txt_VchType.Location = New System.Drawing.Point(461, 83)
        Me.txt_VchType.Name = "txt_VchType"
        Me.txt_VchType.Size = New System.Drawing.Size(208, 20)
        Me.txt_VchType.TabIndex = 99
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(349, 86)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 98
        Me.Label6.Text = "Voucher Type : "
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(441, 283)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(51, 20)
        Me.DateTimePicker1.TabIndex = 87
        Me.DateTimePicker1.Visible = False
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.ForeColor = System.Drawing.Color.Blue
        Me.Label36.Location = New System.Drawing.Point(497, 283)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(76, 13)
        Me.Label36.TabIndex = 86
        Me.Label36.Text = "(CUSTOMISE)"
        Me.Label36.Visible = False
        '
        'btn_AdditionalDetails
        '
        Me.btn_AdditionalDetails.Location = New System.Drawing.Point(581, 281)
        Me.btn_AdditionalDetails.Name = "btn_AdditionalDetails"
        Me.btn_AdditionalDetails.Size = New System.Drawing.Size(127, 23)
        Me.btn_AdditionalDetails.TabIndex = 75
        Me.btn_AdditionalDetails.Text = "Additional Details"
        Me.btn_AdditionalDetails.UseVisualStyleBackColor = True
        Me.btn_AdditionalDetails.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(5, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 13)
        Me.Label11.TabIndex = 74
        Me.Label11.Text = "STEP 3:"
        '
        'chk_sortAscending
        '
        Me.chk_sortAscending.AutoSize = True
        Me.chk_sortAscending.Location = New System.Drawing.Point(270, 281)
        Me.chk_sortAscending.Name = "chk_sortAscending"
        Me.chk_sortAscending.Size = New System.Drawing.Size(166, 17)
        Me.chk_sortAscending.TabIndex = 73
        Me.chk_sortAscending.Text = "Sort in Ascendng order (Date)"
        Me.chk_sortAscending.UseVisualStyleBackColor = True
        Me.chk_sortAscending.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.chk_AutoNumbering)
        Me.GroupBox2.Controls.Add(Me.chk_AddTransType)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 250)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(676, 13)
        Me.GroupBox2.TabIndex = 73
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Add (Auto) :"
        Me.GroupBox2.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(13, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(47, 13)
        Me.Label10.TabIndex = 73
        Me.Label10.Text = "STEP 6:"
        '
        'chk_AutoNumbering
        '
        Me.chk_AutoNumbering.AutoSize = True
        Me.chk_AutoNumbering.Checked = True
        Me.chk_AutoNumbering.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_AutoNumbering.Location = New System.Drawing.Point(183, 19)
        Me.chk_AutoNumbering.Name = "chk_AutoNumbering"
        Me.chk_AutoNumbering.Size = New System.Drawing.Size(111, 17)
        Me.chk_AutoNumbering.TabIndex = 72
        Me.chk_AutoNumbering.Text = "Voucher Numbers"
        Me.chk_AutoNumbering.UseVisualStyleBackColor = True
        '
        'chk_AddTransType
        '
        Me.chk_AddTransType.AutoSize = True
        Me.chk_AddTransType.Checked = True
        Me.chk_AddTransType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_AddTransType.Location = New System.Drawing.Point(380, 19)
        Me.chk_AddTransType.Name = "chk_AddTransType"
        Me.chk_AddTransType.Size = New System.Drawing.Size(83, 17)
        Me.chk_AddTransType.TabIndex = 71
        Me.chk_AddTransType.Text = "Trans. Type"
        Me.chk_AddTransType.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.rb_TwoColDrCr)
        Me.GroupBox1.Controls.Add(Me.rb_OneColDrCr)
        Me.GroupBox1.Controls.Add(Me.cb_CreAmt)
        Me.GroupBox1.Controls.Add(Me.lbl_depAmt)
        Me.GroupBox1.Controls.Add(Me.cb_DebAmt)
        Me.GroupBox1.Controls.Add(Me.lbl_withdrAmt)
        Me.GroupBox1.Location = New System.Drawing.Point(684, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(24, 32)
        Me.GroupBox1.TabIndex = 70
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dr / Cr Columns :"
        Me.GroupBox1.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(14, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 13)
        Me.Label9.TabIndex = 72
        Me.Label9.Text = "STEP 5:"
        '
        'rb_TwoColDrCr
        '
        Me.rb_TwoColDrCr.AutoSize = True
        Me.rb_TwoColDrCr.Location = New System.Drawing.Point(208, 10)
        Me.rb_TwoColDrCr.Name = "rb_TwoColDrCr"
        Me.rb_TwoColDrCr.Size = New System.Drawing.Size(46, 17)
        Me.rb_TwoColDrCr.TabIndex = 71
        Me.rb_TwoColDrCr.Text = "Two"
        Me.rb_TwoColDrCr.UseVisualStyleBackColor = True
        Me.rb_TwoColDrCr.Visible = False
        '
        'rb_OneColDrCr
        '
        Me.rb_OneColDrCr.AutoSize = True
        Me.rb_OneColDrCr.Location = New System.Drawing.Point(409, 10)
        Me.rb_OneColDrCr.Name = "rb_OneColDrCr"
        Me.rb_OneColDrCr.Size = New System.Drawing.Size(45, 17)
        Me.rb_OneColDrCr.TabIndex = 70
        Me.rb_OneColDrCr.Text = "One"
        Me.rb_OneColDrCr.UseVisualStyleBackColor = True
        Me.rb_OneColDrCr.Visible = False
        '
        'cb_CreAmt
        '
        Me.cb_CreAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CreAmt.FormattingEnabled = True
        Me.cb_CreAmt.Location = New System.Drawing.Point(104, 28)
        Me.cb_CreAmt.Name = "cb_CreAmt"
        Me.cb_CreAmt.Size = New System.Drawing.Size(209, 21)
        Me.cb_CreAmt.TabIndex = 53
        '
        'lbl_depAmt
        '
        Me.lbl_depAmt.AutoSize = True
        Me.lbl_depAmt.Location = New System.Drawing.Point(8, 32)
        Me.lbl_depAmt.Name = "lbl_depAmt"
        Me.lbl_depAmt.Size = New System.Drawing.Size(73, 13)
        Me.lbl_depAmt.TabIndex = 52
        Me.lbl_depAmt.Text = "Deposit Amt : "
        '
        'cb_DebAmt
        '
        Me.cb_DebAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DebAmt.FormattingEnabled = True
        Me.cb_DebAmt.Location = New System.Drawing.Point(449, 28)
        Me.cb_DebAmt.Name = "cb_DebAmt"
        Me.cb_DebAmt.Size = New System.Drawing.Size(209, 21)
        Me.cb_DebAmt.TabIndex = 51
        '
        'lbl_withdrAmt
        '
        Me.lbl_withdrAmt.AutoSize = True
        Me.lbl_withdrAmt.Location = New System.Drawing.Point(353, 32)
        Me.lbl_withdrAmt.Name = "lbl_withdrAmt"
        Me.lbl_withdrAmt.Size = New System.Drawing.Size(90, 13)
        Me.lbl_withdrAmt.TabIndex = 50
        Me.lbl_withdrAmt.Text = "Withdrawal Amt : "
        '
        'cb_ValueDate
        '
        Me.cb_ValueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ValueDate.FormattingEnabled = True
        Me.cb_ValueDate.Location = New System.Drawing.Point(461, 83)
        Me.cb_ValueDate.Name = "cb_ValueDate"
        Me.cb_ValueDate.Size = New System.Drawing.Size(209, 21)
        Me.cb_ValueDate.TabIndex = 65
        '
        'chk_RemoveUnwantedRows
        '
        Me.chk_RemoveUnwantedRows.AutoSize = True
        Me.chk_RemoveUnwantedRows.Checked = True
        Me.chk_RemoveUnwantedRows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_RemoveUnwantedRows.Location = New System.Drawing.Point(15, 281)
        Me.chk_RemoveUnwantedRows.Name = "chk_RemoveUnwantedRows"
        Me.chk_RemoveUnwantedRows.Size = New System.Drawing.Size(164, 17)
        Me.chk_RemoveUnwantedRows.TabIndex = 60
        Me.chk_RemoveUnwantedRows.Text = "Remove Empty/Invalid Rows"
        Me.chk_RemoveUnwantedRows.UseVisualStyleBackColor = True
        '
        'chk_MergeCells
        '
        Me.chk_MergeCells.AutoSize = True
        Me.chk_MergeCells.Location = New System.Drawing.Point(191, 281)
        Me.chk_MergeCells.Name = "chk_MergeCells"
        Me.chk_MergeCells.Size = New System.Drawing.Size(81, 17)
        Me.chk_MergeCells.TabIndex = 59
        Me.chk_MergeCells.Text = "Merge Cells"
        Me.chk_MergeCells.UseVisualStyleBackColor = True
        Me.chk_MergeCells.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(363, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 13)
        Me.Label7.TabIndex = 56
        Me.Label7.Text = "Value Date : "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(62, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Date : "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(373, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Narration : "
        '
        'cb_Description
        '
        Me.cb_Description.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Description.FormattingEnabled = True
        Me.cb_Description.Location = New System.Drawing.Point(460, 110)
        Me.cb_Description.Name = "cb_Description"
        Me.cb_Description.Size = New System.Drawing.Size(209, 21)
        Me.cb_Description.TabIndex = 49
        '
        'cb_SelectDate
        '
        Me.cb_SelectDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectDate.FormattingEnabled = True
        Me.cb_SelectDate.Location = New System.Drawing.Point(116, 83)
        Me.cb_SelectDate.Name = "cb_SelectDate"
        Me.cb_SelectDate.Size = New System.Drawing.Size(209, 21)
        Me.cb_SelectDate.TabIndex = 47
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 375.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 296.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.grp_BrowseData, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel3, 1, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 78.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(725, 78)
        Me.TableLayoutPanel5.TabIndex = 50
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(58, 70)
        Me.Panel1.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(7, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "STEP 1:"
        '
        'grp_BrowseData
        '
        Me.grp_BrowseData.Controls.Add(Me.btn_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.txt_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.cb_worksheets)
        Me.grp_BrowseData.Controls.Add(Me.Label8)
        Me.grp_BrowseData.Location = New System.Drawing.Point(442, 3)
        Me.grp_BrowseData.Name = "grp_BrowseData"
        Me.grp_BrowseData.Size = New System.Drawing.Size(272, 70)
        Me.grp_BrowseData.TabIndex = 43
        Me.grp_BrowseData.TabStop = False
        Me.grp_BrowseData.Text = "Browse Data :"
        Me.grp_BrowseData.Visible = False
        '
        'cb_worksheets
        '
        Me.cb_worksheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_worksheets.FormattingEnabled = True
        Me.cb_worksheets.Location = New System.Drawing.Point(112, 44)
        Me.cb_worksheets.Name = "cb_worksheets"
        Me.cb_worksheets.Size = New System.Drawing.Size(155, 21)
        Me.cb_worksheets.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Select Worksheet :"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.rb_CorrespondingColumn)
        Me.GroupBox5.Controls.Add(Me.chk_AddCorrLedger)
        Me.GroupBox5.Controls.Add(Me.cb_CorrLedgerColumn)
        Me.GroupBox5.Controls.Add(Me.cb_Ledgers)
        Me.GroupBox5.Controls.Add(Me.txt_CorrLedger)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 156)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(714, 2)
        Me.GroupBox5.TabIndex = 58
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Enter Corresponding :"
        Me.GroupBox5.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(10, 18)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 75
        Me.Label12.Text = "STEP 3:"
        '
        'rb_CorrespondingColumn
        '
        Me.rb_CorrespondingColumn.AutoSize = True
        Me.rb_CorrespondingColumn.Location = New System.Drawing.Point(408, 15)
        Me.rb_CorrespondingColumn.Name = "rb_CorrespondingColumn"
        Me.rb_CorrespondingColumn.Size = New System.Drawing.Size(60, 17)
        Me.rb_CorrespondingColumn.TabIndex = 63
        Me.rb_CorrespondingColumn.TabStop = True
        Me.rb_CorrespondingColumn.Text = "Column"
        Me.rb_CorrespondingColumn.UseVisualStyleBackColor = True
        '
        'chk_AddCorrLedger
        '
        Me.chk_AddCorrLedger.AutoSize = True
        Me.chk_AddCorrLedger.Location = New System.Drawing.Point(101, 18)
        Me.chk_AddCorrLedger.Name = "chk_AddCorrLedger"
        Me.chk_AddCorrLedger.Size = New System.Drawing.Size(58, 17)
        Me.chk_AddCorrLedger.TabIndex = 62
        Me.chk_AddCorrLedger.TabStop = True
        Me.chk_AddCorrLedger.Text = "Ledger"
        Me.chk_AddCorrLedger.UseVisualStyleBackColor = True
        '
        'cb_CorrLedgerColumn
        '
        Me.cb_CorrLedgerColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CorrLedgerColumn.DropDownWidth = 100
        Me.cb_CorrLedgerColumn.FormattingEnabled = True
        Me.cb_CorrLedgerColumn.Location = New System.Drawing.Point(486, 15)
        Me.cb_CorrLedgerColumn.Name = "cb_CorrLedgerColumn"
        Me.cb_CorrLedgerColumn.Size = New System.Drawing.Size(184, 21)
        Me.cb_CorrLedgerColumn.TabIndex = 61
        '
        'cb_Ledgers
        '
        Me.cb_Ledgers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Ledgers.DropDownWidth = 100
        Me.cb_Ledgers.FormattingEnabled = True
        Me.cb_Ledgers.Location = New System.Drawing.Point(186, 16)
        Me.cb_Ledgers.Name = "cb_Ledgers"
        Me.cb_Ledgers.Size = New System.Drawing.Size(184, 21)
        Me.cb_Ledgers.TabIndex = 58
        Me.cb_Ledgers.Visible = False
        '
        'txt_CorrLedger
        '
        Me.txt_CorrLedger.Location = New System.Drawing.Point(186, 17)
        Me.txt_CorrLedger.Name = "txt_CorrLedger"
        Me.txt_CorrLedger.Size = New System.Drawing.Size(184, 20)
        Me.txt_CorrLedger.TabIndex = 57
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.chk_BillWise)
        Me.TabPage1.Controls.Add(Me.ch_SelectCostCentre)
        Me.TabPage1.Controls.Add(Me.Grp_CostCentres)
        Me.TabPage1.Controls.Add(Me.Grp_BillWise)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(737, 494)
        Me.TabPage1.TabIndex = 4
        Me.TabPage1.Text = "Additional Details"
        '
        'chk_BillWise
        '
        Me.chk_BillWise.AutoSize = True
        Me.chk_BillWise.Location = New System.Drawing.Point(392, 279)
        Me.chk_BillWise.Name = "chk_BillWise"
        Me.chk_BillWise.Size = New System.Drawing.Size(101, 17)
        Me.chk_BillWise.TabIndex = 67
        Me.chk_BillWise.Text = "Bill Wise Details"
        Me.chk_BillWise.UseVisualStyleBackColor = True
        '
        'ch_SelectCostCentre
        '
        Me.ch_SelectCostCentre.AutoSize = True
        Me.ch_SelectCostCentre.Location = New System.Drawing.Point(140, 279)
        Me.ch_SelectCostCentre.Name = "ch_SelectCostCentre"
        Me.ch_SelectCostCentre.Size = New System.Drawing.Size(116, 17)
        Me.ch_SelectCostCentre.TabIndex = 66
        Me.ch_SelectCostCentre.Text = "Cost Centre Details"
        Me.ch_SelectCostCentre.UseVisualStyleBackColor = True
        '
        'Grp_CostCentres
        '
        Me.Grp_CostCentres.Controls.Add(Me.Chk_Dr_Amt_as_CC_DR)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CCCredit)
        Me.Grp_CostCentres.Controls.Add(Me.Label14)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CostCentre)
        Me.Grp_CostCentres.Controls.Add(Me.Label15)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CCDebit)
        Me.Grp_CostCentres.Controls.Add(Me.Label16)
        Me.Grp_CostCentres.Controls.Add(Me.cb_Category)
        Me.Grp_CostCentres.Controls.Add(Me.Label26)
        Me.Grp_CostCentres.Location = New System.Drawing.Point(16, 298)
        Me.Grp_CostCentres.Name = "Grp_CostCentres"
        Me.Grp_CostCentres.Size = New System.Drawing.Size(694, 70)
        Me.Grp_CostCentres.TabIndex = 64
        Me.Grp_CostCentres.TabStop = False
        Me.Grp_CostCentres.Text = "Cost Centre Fields :"
        Me.Grp_CostCentres.Visible = False
        '
        'Chk_Dr_Amt_as_CC_DR
        '
        Me.Chk_Dr_Amt_as_CC_DR.AutoSize = True
        Me.Chk_Dr_Amt_as_CC_DR.Location = New System.Drawing.Point(515, 14)
        Me.Chk_Dr_Amt_as_CC_DR.Name = "Chk_Dr_Amt_as_CC_DR"
        Me.Chk_Dr_Amt_as_CC_DR.Size = New System.Drawing.Size(166, 17)
        Me.Chk_Dr_Amt_as_CC_DR.TabIndex = 75
        Me.Chk_Dr_Amt_as_CC_DR.Text = "Add Dr Amount as a CC Debit"
        Me.Chk_Dr_Amt_as_CC_DR.UseVisualStyleBackColor = True
        '
        'cb_CCCredit
        '
        Me.cb_CCCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCCredit.FormattingEnabled = True
        Me.cb_CCCredit.Location = New System.Drawing.Point(361, 41)
        Me.cb_CCCredit.Name = "cb_CCCredit"
        Me.cb_CCCredit.Size = New System.Drawing.Size(142, 21)
        Me.cb_CCCredit.TabIndex = 13
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(298, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 13)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "CC Credit :"
        '
        'cb_CostCentre
        '
        Me.cb_CostCentre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCentre.FormattingEnabled = True
        Me.cb_CostCentre.Location = New System.Drawing.Point(108, 41)
        Me.cb_CostCentre.Name = "cb_CostCentre"
        Me.cb_CostCentre.Size = New System.Drawing.Size(176, 21)
        Me.cb_CostCentre.TabIndex = 11
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(36, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(68, 13)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "Cost Centre :"
        '
        'cb_CCDebit
        '
        Me.cb_CCDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCDebit.FormattingEnabled = True
        Me.cb_CCDebit.Location = New System.Drawing.Point(361, 14)
        Me.cb_CCDebit.Name = "cb_CCDebit"
        Me.cb_CCDebit.Size = New System.Drawing.Size(142, 21)
        Me.cb_CCDebit.TabIndex = 9
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(300, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(55, 13)
        Me.Label16.TabIndex = 8
        Me.Label16.Text = "CC Debit :"
        '
        'cb_Category
        '
        Me.cb_Category.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Category.FormattingEnabled = True
        Me.cb_Category.Location = New System.Drawing.Point(108, 14)
        Me.cb_Category.Name = "cb_Category"
        Me.cb_Category.Size = New System.Drawing.Size(176, 21)
        Me.cb_Category.TabIndex = 7
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(43, 17)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(61, 13)
        Me.Label26.TabIndex = 6
        Me.Label26.Text = "Catgegory :"
        '
        'Grp_BillWise
        '
        Me.Grp_BillWise.Controls.Add(Me.cb_CreditPeriod)
        Me.Grp_BillWise.Controls.Add(Me.Label60)
        Me.Grp_BillWise.Controls.Add(Me.cb_BWCredit)
        Me.Grp_BillWise.Controls.Add(Me.Label61)
        Me.Grp_BillWise.Controls.Add(Me.cb_RefName)
        Me.Grp_BillWise.Controls.Add(Me.Label62)
        Me.Grp_BillWise.Controls.Add(Me.cb_BWDebit)
        Me.Grp_BillWise.Controls.Add(Me.Label63)
        Me.Grp_BillWise.Controls.Add(Me.cb_BillType)
        Me.Grp_BillWise.Controls.Add(Me.Label64)
        Me.Grp_BillWise.Location = New System.Drawing.Point(16, 371)
        Me.Grp_BillWise.Name = "Grp_BillWise"
        Me.Grp_BillWise.Size = New System.Drawing.Size(694, 94)
        Me.Grp_BillWise.TabIndex = 65
        Me.Grp_BillWise.TabStop = False
        Me.Grp_BillWise.Text = "Bill Wise Fields :"
        Me.Grp_BillWise.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cb_PlaceOfSupply)
        Me.GroupBox7.Controls.Add(Me.cb_Address1)
        Me.GroupBox7.Controls.Add(Me.Label54)
        Me.GroupBox7.Controls.Add(Me.Label57)
        Me.GroupBox7.Controls.Add(Me.cb_Country)
        Me.GroupBox7.Controls.Add(Me.cb_StateName)
        Me.GroupBox7.Controls.Add(Me.Label58)
        Me.GroupBox7.Controls.Add(Me.Label59)
        Me.GroupBox7.Location = New System.Drawing.Point(16, 203)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(694, 70)
        Me.GroupBox7.TabIndex = 62
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Location :"
        '
        'cb_PlaceOfSupply
        '
        Me.cb_PlaceOfSupply.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PlaceOfSupply.FormattingEnabled = True
        Me.cb_PlaceOfSupply.Location = New System.Drawing.Point(451, 40)
        Me.cb_PlaceOfSupply.Name = "cb_PlaceOfSupply"
        Me.cb_PlaceOfSupply.Size = New System.Drawing.Size(199, 21)
        Me.cb_PlaceOfSupply.TabIndex = 53
        '
        'cb_Address1
        '
        Me.cb_Address1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address1.FormattingEnabled = True
        Me.cb_Address1.Location = New System.Drawing.Point(109, 13)
        Me.cb_Address1.Name = "cb_Address1"
        Me.cb_Address1.Size = New System.Drawing.Size(199, 21)
        Me.cb_Address1.TabIndex = 15
        '
        'Frm_ServiceConvertData_SingleRow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(751, 631)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frm_ServiceConvertData_SingleRow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Services / JV(s) Single Row"
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dgv_BankStatementTemplateStructure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.tab_Statistics.ResumeLayout(False)
        CType(Me.dgv_Statistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grp_BankDetails.ResumeLayout(False)
        Me.grp_BankDetails.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grp_BrowseData.ResumeLayout(False)
        Me.grp_BrowseData.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Grp_CostCentres.ResumeLayout(False)
        Me.Grp_CostCentres.PerformLayout()
        Me.Grp_BillWise.ResumeLayout(False)
        Me.Grp_BillWise.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
