Partial Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ConvertRcptAndPymtData))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.grp_BankDetails = New System.Windows.Forms.GroupBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chk_LoadTallyData = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_CompanyName = New System.Windows.Forms.TextBox()
        Me.cb_CompanyName = New System.Windows.Forms.ComboBox()
        Me.cb_SplitVchTypeCol = New System.Windows.Forms.ComboBox()
        Me.lbl_SplitVchTypeCol = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Txt_RoundOff = New System.Windows.Forms.TextBox()
        Me.Cbo_LedgerWiseNarration = New System.Windows.Forms.ComboBox()
        Me.Chk_RoundOff = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow = New System.Windows.Forms.CheckBox()
        Me.DTP_Date_Column_Value = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.RB_Date = New System.Windows.Forms.RadioButton()
        Me.RB_Date_ColumnName = New System.Windows.Forms.RadioButton()
        Me.chk_RemoveUnwantedRows = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cb_Amt2 = New System.Windows.Forms.ComboBox()
        Me.lbl_amt2 = New System.Windows.Forms.Label()
        Me.rb_MultipleCredit = New System.Windows.Forms.RadioButton()
        Me.rb_SingleCredit = New System.Windows.Forms.RadioButton()
        Me.cb_Amt1 = New System.Windows.Forms.ComboBox()
        Me.lbl_Amt1 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lbl_selectColumnDistinguish = New System.Windows.Forms.Label()
        Me.cb_CrPartyName = New System.Windows.Forms.ComboBox()
        Me.chk_Cash = New System.Windows.Forms.CheckBox()
        Me.lbl_partyName = New System.Windows.Forms.Label()
        Me.chk_Bank = New System.Windows.Forms.CheckBox()
        Me.cb_BankName = New System.Windows.Forms.ComboBox()
        Me.txt_BankName = New System.Windows.Forms.TextBox()
        Me.cb_SelectDate = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_VchNumber = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cb_Narration = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grp_BrowseData = New System.Windows.Forms.GroupBox()
        Me.btn_BrowsePath = New System.Windows.Forms.Button()
        Me.txt_BrowsePath = New System.Windows.Forms.TextBox()
        Me.cb_worksheets = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cb_selectConfigSettings = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RB_Multiple = New System.Windows.Forms.RadioButton()
        Me.rb_ImportBankStatement = New System.Windows.Forms.RadioButton()
        Me.rb_Activesheet = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Cbo_VchType4Pymt = New System.Windows.Forms.ComboBox()
        Me.Cbo_VchType4Rct = New System.Windows.Forms.ComboBox()
        Me.Rb_VchType = New System.Windows.Forms.RadioButton()
        Me.Rb_VchTypeColumn = New System.Windows.Forms.RadioButton()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chk_Payments = New System.Windows.Forms.CheckBox()
        Me.chk_Receipts = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btn_AdditionalDetails = New System.Windows.Forms.Button()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chk_BillWiseDetails = New System.Windows.Forms.CheckBox()
        Me.chk_CostCentreDetails = New System.Windows.Forms.CheckBox()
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
        Me.cb_CreditPeriod = New System.Windows.Forms.ComboBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.cb_BWCredit = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.cb_RefName = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.cb_BWDebit = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.cb_BillType = New System.Windows.Forms.ComboBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cb_PlaceOfSupply = New System.Windows.Forms.ComboBox()
        Me.cb_Address1 = New System.Windows.Forms.ComboBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cb_Country = New System.Windows.Forms.ComboBox()
        Me.cb_StateName = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cb_BillDueDate = New System.Windows.Forms.ComboBox()
        Me.lbl_BillDueDate = New System.Windows.Forms.Label()
        Me.cb_CSTNo = New System.Windows.Forms.ComboBox()
        Me.cb_GSTRegType = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.cb_Pan = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.cb_GSTIN = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cb_VatTinNo = New System.Windows.Forms.ComboBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Cbo_InstrumentDate = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.cb_SalesRefNo = New System.Windows.Forms.ComboBox()
        Me.cb_PartyName = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cb_ValueDate = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cb_EnteredBy = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.cb_BuyerName = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.cb_InstNo = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dgv_SalesData = New System.Windows.Forms.DataGridView()
        Me.SlNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DebitAmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditAmount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerWiseNarration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BuyerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnteredBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InstNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InstrumentDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.tab_Statistics = New System.Windows.Forms.TabPage()
        Me.dgv_Statistics = New System.Windows.Forms.DataGridView()
        Me.Col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_DeleteUnwantedRows = New System.Windows.Forms.Button()
        Me.btn_ExportToExcel = New System.Windows.Forms.Button()
        Me.btn_FillData = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_FormView = New System.Windows.Forms.Button()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_saveConfiguration = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.grp_BankDetails.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grp_BrowseData.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Grp_CostCentres.SuspendLayout()
        Me.Grp_BillWise.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgv_SalesData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Statistics.SuspendLayout()
        CType(Me.dgv_Statistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel6, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 46.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(977, 750)
        Me.TableLayoutPanel1.TabIndex = 59
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel7, 0, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 2
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 91.3884!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.611599!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(969, 696)
        Me.TableLayoutPanel6.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.tab_Statistics)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        '
        '
        '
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(961, 628)
        Me.TabControl1.TabIndex = 2
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.TableLayoutPanel4)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(953, 594)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Select"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.grp_BankDetails, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox4, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox2, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel3, 0, 4)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 5
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 124.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 277.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(945, 586)
        Me.TableLayoutPanel4.TabIndex = 56
        '
        'grp_BankDetails
        '
        Me.grp_BankDetails.Controls.Add(Me.Label84)
        Me.grp_BankDetails.Controls.Add(Me.Label5)
        Me.grp_BankDetails.Controls.Add(Me.chk_LoadTallyData)
        Me.grp_BankDetails.Controls.Add(Me.Label1)
        Me.grp_BankDetails.Controls.Add(Me.txt_CompanyName)
        Me.grp_BankDetails.Controls.Add(Me.cb_CompanyName)
        Me.grp_BankDetails.Controls.Add(Me.cb_SplitVchTypeCol)
        Me.grp_BankDetails.Controls.Add(Me.lbl_SplitVchTypeCol)
        Me.grp_BankDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_BankDetails.Location = New System.Drawing.Point(4, 128)
        Me.grp_BankDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BankDetails.Name = "grp_BankDetails"
        Me.grp_BankDetails.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BankDetails.Size = New System.Drawing.Size(937, 56)
        Me.grp_BankDetails.TabIndex = 56
        Me.grp_BankDetails.TabStop = False
        Me.grp_BankDetails.Text = "Select Company Details :"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.ForeColor = System.Drawing.Color.Blue
        Me.Label84.Location = New System.Drawing.Point(659, 34)
        Me.Label84.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(65, 16)
        Me.Label84.TabIndex = 86
        Me.Label84.Text = "(Optional)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(20, 25)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "STEP 2:"
        '
        'chk_LoadTallyData
        '
        Me.chk_LoadTallyData.AutoSize = True
        Me.chk_LoadTallyData.Location = New System.Drawing.Point(637, 15)
        Me.chk_LoadTallyData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_LoadTallyData.Name = "chk_LoadTallyData"
        Me.chk_LoadTallyData.Size = New System.Drawing.Size(125, 20)
        Me.chk_LoadTallyData.TabIndex = 54
        Me.chk_LoadTallyData.Text = "Connect to Tally"
        Me.chk_LoadTallyData.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(189, 22)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Company Name : "
        '
        'txt_CompanyName
        '
        Me.txt_CompanyName.Location = New System.Drawing.Point(321, 18)
        Me.txt_CompanyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_CompanyName.Name = "txt_CompanyName"
        Me.txt_CompanyName.Size = New System.Drawing.Size(293, 22)
        Me.txt_CompanyName.TabIndex = 46
        Me.txt_CompanyName.Text = "ABC Enterprises"
        '
        'cb_CompanyName
        '
        Me.cb_CompanyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CompanyName.DropDownWidth = 100
        Me.cb_CompanyName.FormattingEnabled = True
        Me.cb_CompanyName.Location = New System.Drawing.Point(321, 18)
        Me.cb_CompanyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CompanyName.Name = "cb_CompanyName"
        Me.cb_CompanyName.Size = New System.Drawing.Size(293, 24)
        Me.cb_CompanyName.TabIndex = 45
        Me.cb_CompanyName.Visible = False
        '
        'cb_SplitVchTypeCol
        '
        Me.cb_SplitVchTypeCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SplitVchTypeCol.FormattingEnabled = True
        Me.cb_SplitVchTypeCol.Location = New System.Drawing.Point(875, 18)
        Me.cb_SplitVchTypeCol.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SplitVchTypeCol.Name = "cb_SplitVchTypeCol"
        Me.cb_SplitVchTypeCol.Size = New System.Drawing.Size(52, 24)
        Me.cb_SplitVchTypeCol.TabIndex = 55
        Me.cb_SplitVchTypeCol.Visible = False
        '
        'lbl_SplitVchTypeCol
        '
        Me.lbl_SplitVchTypeCol.AutoSize = True
        Me.lbl_SplitVchTypeCol.Location = New System.Drawing.Point(785, 22)
        Me.lbl_SplitVchTypeCol.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_SplitVchTypeCol.Name = "lbl_SplitVchTypeCol"
        Me.lbl_SplitVchTypeCol.Size = New System.Drawing.Size(74, 16)
        Me.lbl_SplitVchTypeCol.TabIndex = 54
        Me.lbl_SplitVchTypeCol.Text = "Vch Type : "
        Me.lbl_SplitVchTypeCol.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Txt_RoundOff)
        Me.GroupBox4.Controls.Add(Me.Cbo_LedgerWiseNarration)
        Me.GroupBox4.Controls.Add(Me.Chk_RoundOff)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Chk_RctPymt_TotalMultipleTransInSigleRow)
        Me.GroupBox4.Controls.Add(Me.DTP_Date_Column_Value)
        Me.GroupBox4.Controls.Add(Me.GroupBox15)
        Me.GroupBox4.Controls.Add(Me.chk_RemoveUnwantedRows)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.cb_SelectDate)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.cb_VchNumber)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.cb_Narration)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 274)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(935, 269)
        Me.GroupBox4.TabIndex = 55
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select Fields :"
        '
        'Txt_RoundOff
        '
        Me.Txt_RoundOff.Enabled = False
        Me.Txt_RoundOff.Location = New System.Drawing.Point(613, 244)
        Me.Txt_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_RoundOff.Name = "Txt_RoundOff"
        Me.Txt_RoundOff.Size = New System.Drawing.Size(39, 22)
        Me.Txt_RoundOff.TabIndex = 116
        '
        'Cbo_LedgerWiseNarration
        '
        Me.Cbo_LedgerWiseNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerWiseNarration.FormattingEnabled = True
        Me.Cbo_LedgerWiseNarration.Location = New System.Drawing.Point(639, 98)
        Me.Cbo_LedgerWiseNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerWiseNarration.Name = "Cbo_LedgerWiseNarration"
        Me.Cbo_LedgerWiseNarration.Size = New System.Drawing.Size(277, 24)
        Me.Cbo_LedgerWiseNarration.TabIndex = 108
        '
        'Chk_RoundOff
        '
        Me.Chk_RoundOff.AutoSize = True
        Me.Chk_RoundOff.Location = New System.Drawing.Point(512, 245)
        Me.Chk_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RoundOff.Name = "Chk_RoundOff"
        Me.Chk_RoundOff.Size = New System.Drawing.Size(86, 20)
        Me.Chk_RoundOff.TabIndex = 115
        Me.Chk_RoundOff.Text = "Round off"
        Me.Chk_RoundOff.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(480, 102)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(141, 16)
        Me.Label7.TabIndex = 107
        Me.Label7.Text = "Ledgerwise Narration :"
        '
        'Chk_RctPymt_TotalMultipleTransInSigleRow
        '
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.AutoSize = True
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Location = New System.Drawing.Point(252, 245)
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Name = "Chk_RctPymt_TotalMultipleTransInSigleRow"
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Size = New System.Drawing.Size(248, 21)
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.TabIndex = 106
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.Text = "Total Multiple Trans In a Sigle Row"
        Me.Chk_RctPymt_TotalMultipleTransInSigleRow.UseVisualStyleBackColor = True
        '
        'DTP_Date_Column_Value
        '
        Me.DTP_Date_Column_Value.Location = New System.Drawing.Point(181, 97)
        Me.DTP_Date_Column_Value.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DTP_Date_Column_Value.Name = "DTP_Date_Column_Value"
        Me.DTP_Date_Column_Value.Size = New System.Drawing.Size(277, 22)
        Me.DTP_Date_Column_Value.TabIndex = 105
        Me.DTP_Date_Column_Value.Visible = False
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.RB_Date)
        Me.GroupBox15.Controls.Add(Me.RB_Date_ColumnName)
        Me.GroupBox15.Location = New System.Drawing.Point(145, 23)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Size = New System.Drawing.Size(329, 54)
        Me.GroupBox15.TabIndex = 104
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Select Date Option : "
        '
        'RB_Date
        '
        Me.RB_Date.AutoSize = True
        Me.RB_Date.Location = New System.Drawing.Point(179, 22)
        Me.RB_Date.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_Date.Name = "RB_Date"
        Me.RB_Date.Size = New System.Drawing.Size(57, 20)
        Me.RB_Date.TabIndex = 90
        Me.RB_Date.Text = "Date"
        Me.RB_Date.UseVisualStyleBackColor = True
        '
        'RB_Date_ColumnName
        '
        Me.RB_Date_ColumnName.AutoSize = True
        Me.RB_Date_ColumnName.Location = New System.Drawing.Point(29, 22)
        Me.RB_Date_ColumnName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_Date_ColumnName.Name = "RB_Date_ColumnName"
        Me.RB_Date_ColumnName.Size = New System.Drawing.Size(105, 20)
        Me.RB_Date_ColumnName.TabIndex = 91
        Me.RB_Date_ColumnName.Text = "Date Column"
        Me.RB_Date_ColumnName.UseVisualStyleBackColor = True
        '
        'chk_RemoveUnwantedRows
        '
        Me.chk_RemoveUnwantedRows.AutoSize = True
        Me.chk_RemoveUnwantedRows.Checked = True
        Me.chk_RemoveUnwantedRows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_RemoveUnwantedRows.Location = New System.Drawing.Point(12, 245)
        Me.chk_RemoveUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_RemoveUnwantedRows.Name = "chk_RemoveUnwantedRows"
        Me.chk_RemoveUnwantedRows.Size = New System.Drawing.Size(202, 20)
        Me.chk_RemoveUnwantedRows.TabIndex = 89
        Me.chk_RemoveUnwantedRows.Text = "Remove Empty/Invalid Rows"
        Me.chk_RemoveUnwantedRows.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(552, 64)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(71, 16)
        Me.Label12.TabIndex = 84
        Me.Label12.Text = "Narration : "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(19, 28)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 83
        Me.Label9.Text = "STEP 4:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.cb_Amt2)
        Me.GroupBox1.Controls.Add(Me.lbl_amt2)
        Me.GroupBox1.Controls.Add(Me.rb_MultipleCredit)
        Me.GroupBox1.Controls.Add(Me.rb_SingleCredit)
        Me.GroupBox1.Controls.Add(Me.cb_Amt1)
        Me.GroupBox1.Controls.Add(Me.lbl_Amt1)
        Me.GroupBox1.Location = New System.Drawing.Point(500, 135)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(425, 110)
        Me.GroupBox1.TabIndex = 82
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Amount :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(16, 23)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 85
        Me.Label11.Text = "STEP 6:"
        '
        'cb_Amt2
        '
        Me.cb_Amt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Amt2.FormattingEnabled = True
        Me.cb_Amt2.Location = New System.Drawing.Point(113, 74)
        Me.cb_Amt2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Amt2.Name = "cb_Amt2"
        Me.cb_Amt2.Size = New System.Drawing.Size(277, 24)
        Me.cb_Amt2.TabIndex = 57
        '
        'lbl_amt2
        '
        Me.lbl_amt2.AutoSize = True
        Me.lbl_amt2.Location = New System.Drawing.Point(32, 78)
        Me.lbl_amt2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_amt2.Name = "lbl_amt2"
        Me.lbl_amt2.Size = New System.Drawing.Size(65, 16)
        Me.lbl_amt2.TabIndex = 56
        Me.lbl_amt2.Text = "Pmt Amt : "
        Me.lbl_amt2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rb_MultipleCredit
        '
        Me.rb_MultipleCredit.AutoSize = True
        Me.rb_MultipleCredit.Location = New System.Drawing.Point(255, 23)
        Me.rb_MultipleCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_MultipleCredit.Name = "rb_MultipleCredit"
        Me.rb_MultipleCredit.Size = New System.Drawing.Size(74, 20)
        Me.rb_MultipleCredit.TabIndex = 55
        Me.rb_MultipleCredit.TabStop = True
        Me.rb_MultipleCredit.Text = "Multiple"
        Me.rb_MultipleCredit.UseVisualStyleBackColor = True
        '
        'rb_SingleCredit
        '
        Me.rb_SingleCredit.AutoSize = True
        Me.rb_SingleCredit.Checked = True
        Me.rb_SingleCredit.Location = New System.Drawing.Point(113, 23)
        Me.rb_SingleCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleCredit.Name = "rb_SingleCredit"
        Me.rb_SingleCredit.Size = New System.Drawing.Size(66, 20)
        Me.rb_SingleCredit.TabIndex = 54
        Me.rb_SingleCredit.TabStop = True
        Me.rb_SingleCredit.Text = "Single"
        Me.rb_SingleCredit.UseVisualStyleBackColor = True
        '
        'cb_Amt1
        '
        Me.cb_Amt1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Amt1.FormattingEnabled = True
        Me.cb_Amt1.Location = New System.Drawing.Point(113, 46)
        Me.cb_Amt1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Amt1.Name = "cb_Amt1"
        Me.cb_Amt1.Size = New System.Drawing.Size(277, 24)
        Me.cb_Amt1.TabIndex = 49
        '
        'lbl_Amt1
        '
        Me.lbl_Amt1.AutoSize = True
        Me.lbl_Amt1.Location = New System.Drawing.Point(33, 50)
        Me.lbl_Amt1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Amt1.Name = "lbl_Amt1"
        Me.lbl_Amt1.Size = New System.Drawing.Size(39, 16)
        Me.lbl_Amt1.TabIndex = 48
        Me.lbl_Amt1.Text = "Amt : "
        Me.lbl_Amt1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.lbl_selectColumnDistinguish)
        Me.GroupBox5.Controls.Add(Me.cb_CrPartyName)
        Me.GroupBox5.Controls.Add(Me.chk_Cash)
        Me.GroupBox5.Controls.Add(Me.lbl_partyName)
        Me.GroupBox5.Controls.Add(Me.chk_Bank)
        Me.GroupBox5.Controls.Add(Me.cb_BankName)
        Me.GroupBox5.Controls.Add(Me.txt_BankName)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 133)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(480, 112)
        Me.GroupBox5.TabIndex = 57
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Enter/Select Ledger Name :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(23, 23)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 84
        Me.Label10.Text = "STEP 5:"
        '
        'lbl_selectColumnDistinguish
        '
        Me.lbl_selectColumnDistinguish.AutoSize = True
        Me.lbl_selectColumnDistinguish.Location = New System.Drawing.Point(19, 48)
        Me.lbl_selectColumnDistinguish.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_selectColumnDistinguish.Name = "lbl_selectColumnDistinguish"
        Me.lbl_selectColumnDistinguish.Size = New System.Drawing.Size(138, 16)
        Me.lbl_selectColumnDistinguish.TabIndex = 52
        Me.lbl_selectColumnDistinguish.Text = "Col with (Cash/Bank) : "
        '
        'cb_CrPartyName
        '
        Me.cb_CrPartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrPartyName.FormattingEnabled = True
        Me.cb_CrPartyName.Location = New System.Drawing.Point(181, 73)
        Me.cb_CrPartyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CrPartyName.Name = "cb_CrPartyName"
        Me.cb_CrPartyName.Size = New System.Drawing.Size(277, 24)
        Me.cb_CrPartyName.TabIndex = 53
        '
        'chk_Cash
        '
        Me.chk_Cash.AutoSize = True
        Me.chk_Cash.Location = New System.Drawing.Point(327, 16)
        Me.chk_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Cash.Name = "chk_Cash"
        Me.chk_Cash.Size = New System.Drawing.Size(60, 20)
        Me.chk_Cash.TabIndex = 51
        Me.chk_Cash.Text = "Cash"
        Me.chk_Cash.UseVisualStyleBackColor = True
        '
        'lbl_partyName
        '
        Me.lbl_partyName.AutoSize = True
        Me.lbl_partyName.Location = New System.Drawing.Point(31, 78)
        Me.lbl_partyName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_partyName.Name = "lbl_partyName"
        Me.lbl_partyName.Size = New System.Drawing.Size(133, 16)
        Me.lbl_partyName.TabIndex = 52
        Me.lbl_partyName.Text = "Party Ledger Name : "
        '
        'chk_Bank
        '
        Me.chk_Bank.AutoSize = True
        Me.chk_Bank.Location = New System.Drawing.Point(172, 16)
        Me.chk_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Bank.Name = "chk_Bank"
        Me.chk_Bank.Size = New System.Drawing.Size(60, 20)
        Me.chk_Bank.TabIndex = 50
        Me.chk_Bank.Text = "Bank"
        Me.chk_Bank.UseVisualStyleBackColor = True
        '
        'cb_BankName
        '
        Me.cb_BankName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BankName.DropDownWidth = 100
        Me.cb_BankName.FormattingEnabled = True
        Me.cb_BankName.Location = New System.Drawing.Point(181, 44)
        Me.cb_BankName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BankName.Name = "cb_BankName"
        Me.cb_BankName.Size = New System.Drawing.Size(277, 24)
        Me.cb_BankName.TabIndex = 48
        '
        'txt_BankName
        '
        Me.txt_BankName.Location = New System.Drawing.Point(181, 46)
        Me.txt_BankName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_BankName.Name = "txt_BankName"
        Me.txt_BankName.Size = New System.Drawing.Size(277, 22)
        Me.txt_BankName.TabIndex = 49
        '
        'cb_SelectDate
        '
        Me.cb_SelectDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectDate.FormattingEnabled = True
        Me.cb_SelectDate.Location = New System.Drawing.Point(181, 96)
        Me.cb_SelectDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SelectDate.Name = "cb_SelectDate"
        Me.cb_SelectDate.Size = New System.Drawing.Size(277, 24)
        Me.cb_SelectDate.TabIndex = 47
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(121, 98)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Date : "
        '
        'cb_VchNumber
        '
        Me.cb_VchNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VchNumber.FormattingEnabled = True
        Me.cb_VchNumber.Location = New System.Drawing.Point(639, 22)
        Me.cb_VchNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VchNumber.Name = "cb_VchNumber"
        Me.cb_VchNumber.Size = New System.Drawing.Size(277, 24)
        Me.cb_VchNumber.TabIndex = 51
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(533, 26)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 16)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Voucher No : "
        '
        'cb_Narration
        '
        Me.cb_Narration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Narration.FormattingEnabled = True
        Me.cb_Narration.Location = New System.Drawing.Point(639, 60)
        Me.cb_Narration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Narration.Name = "cb_Narration"
        Me.cb_Narration.Size = New System.Drawing.Size(277, 24)
        Me.cb_Narration.TabIndex = 85
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 91.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 529.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 347.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.grp_BrowseData, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(937, 116)
        Me.TableLayoutPanel5.TabIndex = 50
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(83, 87)
        Me.Panel1.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(16, 33)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "STEP 1:"
        '
        'grp_BrowseData
        '
        Me.grp_BrowseData.Controls.Add(Me.btn_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.txt_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.cb_worksheets)
        Me.grp_BrowseData.Controls.Add(Me.Label8)
        Me.grp_BrowseData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_BrowseData.Location = New System.Drawing.Point(624, 4)
        Me.grp_BrowseData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BrowseData.Name = "grp_BrowseData"
        Me.grp_BrowseData.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BrowseData.Size = New System.Drawing.Size(339, 108)
        Me.grp_BrowseData.TabIndex = 43
        Me.grp_BrowseData.TabStop = False
        Me.grp_BrowseData.Text = "Browse Data :"
        Me.grp_BrowseData.Visible = False
        '
        'btn_BrowsePath
        '
        Me.btn_BrowsePath.Location = New System.Drawing.Point(9, 26)
        Me.btn_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_BrowsePath.Name = "btn_BrowsePath"
        Me.btn_BrowsePath.Size = New System.Drawing.Size(84, 28)
        Me.btn_BrowsePath.TabIndex = 1
        Me.btn_BrowsePath.Text = "Browse"
        Me.btn_BrowsePath.UseVisualStyleBackColor = True
        '
        'txt_BrowsePath
        '
        Me.txt_BrowsePath.Location = New System.Drawing.Point(143, 28)
        Me.txt_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_BrowsePath.Name = "txt_BrowsePath"
        Me.txt_BrowsePath.ReadOnly = True
        Me.txt_BrowsePath.Size = New System.Drawing.Size(167, 22)
        Me.txt_BrowsePath.TabIndex = 2
        '
        'cb_worksheets
        '
        Me.cb_worksheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_worksheets.FormattingEnabled = True
        Me.cb_worksheets.Location = New System.Drawing.Point(143, 60)
        Me.cb_worksheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_worksheets.Name = "cb_worksheets"
        Me.cb_worksheets.Size = New System.Drawing.Size(167, 24)
        Me.cb_worksheets.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 64)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Select Worksheet :"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox6)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(95, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(521, 108)
        Me.Panel2.TabIndex = 44
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.cb_selectConfigSettings)
        Me.GroupBox6.Location = New System.Drawing.Point(256, 6)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(261, 100)
        Me.GroupBox6.TabIndex = 44
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Select Confiiguration :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(11, 31)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(114, 16)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "Company Name : "
        '
        'cb_selectConfigSettings
        '
        Me.cb_selectConfigSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_selectConfigSettings.DropDownWidth = 100
        Me.cb_selectConfigSettings.FormattingEnabled = True
        Me.cb_selectConfigSettings.Location = New System.Drawing.Point(8, 57)
        Me.cb_selectConfigSettings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_selectConfigSettings.Name = "cb_selectConfigSettings"
        Me.cb_selectConfigSettings.Size = New System.Drawing.Size(244, 24)
        Me.cb_selectConfigSettings.TabIndex = 47
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RB_Multiple)
        Me.GroupBox3.Controls.Add(Me.rb_ImportBankStatement)
        Me.GroupBox3.Controls.Add(Me.rb_Activesheet)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(244, 102)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Data From:"
        '
        'RB_Multiple
        '
        Me.RB_Multiple.AutoSize = True
        Me.RB_Multiple.Location = New System.Drawing.Point(12, 64)
        Me.RB_Multiple.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_Multiple.Name = "RB_Multiple"
        Me.RB_Multiple.Size = New System.Drawing.Size(74, 20)
        Me.RB_Multiple.TabIndex = 48
        Me.RB_Multiple.TabStop = True
        Me.RB_Multiple.Text = "Multiple"
        Me.RB_Multiple.UseVisualStyleBackColor = True
        '
        'rb_ImportBankStatement
        '
        Me.rb_ImportBankStatement.AutoSize = True
        Me.rb_ImportBankStatement.Location = New System.Drawing.Point(168, 27)
        Me.rb_ImportBankStatement.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_ImportBankStatement.Name = "rb_ImportBankStatement"
        Me.rb_ImportBankStatement.Size = New System.Drawing.Size(61, 20)
        Me.rb_ImportBankStatement.TabIndex = 4
        Me.rb_ImportBankStatement.Text = "Open"
        Me.rb_ImportBankStatement.UseVisualStyleBackColor = True
        '
        'rb_Activesheet
        '
        Me.rb_Activesheet.AutoSize = True
        Me.rb_Activesheet.Location = New System.Drawing.Point(12, 28)
        Me.rb_Activesheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Activesheet.Name = "rb_Activesheet"
        Me.rb_Activesheet.Size = New System.Drawing.Size(138, 20)
        Me.rb_Activesheet.TabIndex = 3
        Me.rb_Activesheet.Text = "Current Worksheet"
        Me.rb_Activesheet.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Cbo_VchType4Pymt)
        Me.GroupBox2.Controls.Add(Me.Cbo_VchType4Rct)
        Me.GroupBox2.Controls.Add(Me.Rb_VchType)
        Me.GroupBox2.Controls.Add(Me.Rb_VchTypeColumn)
        Me.GroupBox2.Controls.Add(Me.Chk_ISOptional)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.chk_Payments)
        Me.GroupBox2.Controls.Add(Me.chk_Receipts)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 192)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(935, 74)
        Me.GroupBox2.TabIndex = 57
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Voucher Type :"
        '
        'Cbo_VchType4Pymt
        '
        Me.Cbo_VchType4Pymt.FormattingEnabled = True
        Me.Cbo_VchType4Pymt.Location = New System.Drawing.Point(548, 44)
        Me.Cbo_VchType4Pymt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_VchType4Pymt.Name = "Cbo_VchType4Pymt"
        Me.Cbo_VchType4Pymt.Size = New System.Drawing.Size(213, 24)
        Me.Cbo_VchType4Pymt.TabIndex = 107
        '
        'Cbo_VchType4Rct
        '
        Me.Cbo_VchType4Rct.FormattingEnabled = True
        Me.Cbo_VchType4Rct.Location = New System.Drawing.Point(197, 44)
        Me.Cbo_VchType4Rct.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_VchType4Rct.Name = "Cbo_VchType4Rct"
        Me.Cbo_VchType4Rct.Size = New System.Drawing.Size(213, 24)
        Me.Cbo_VchType4Rct.TabIndex = 106
        '
        'Rb_VchType
        '
        Me.Rb_VchType.AutoSize = True
        Me.Rb_VchType.Checked = True
        Me.Rb_VchType.Location = New System.Drawing.Point(220, 14)
        Me.Rb_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_VchType.Name = "Rb_VchType"
        Me.Rb_VchType.Size = New System.Drawing.Size(113, 20)
        Me.Rb_VchType.TabIndex = 87
        Me.Rb_VchType.TabStop = True
        Me.Rb_VchType.Text = "Voucher Type"
        Me.Rb_VchType.UseVisualStyleBackColor = True
        '
        'Rb_VchTypeColumn
        '
        Me.Rb_VchTypeColumn.AutoSize = True
        Me.Rb_VchTypeColumn.Location = New System.Drawing.Point(413, 14)
        Me.Rb_VchTypeColumn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_VchTypeColumn.Name = "Rb_VchTypeColumn"
        Me.Rb_VchTypeColumn.Size = New System.Drawing.Size(161, 20)
        Me.Rb_VchTypeColumn.TabIndex = 86
        Me.Rb_VchTypeColumn.Text = "Voucher Type Column"
        Me.Rb_VchTypeColumn.UseVisualStyleBackColor = True
        '
        'Chk_ISOptional
        '
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(711, 14)
        Me.Chk_ISOptional.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(132, 20)
        Me.Chk_ISOptional.TabIndex = 85
        Me.Chk_ISOptional.Text = "Optional Voucher"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(20, 26)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 58
        Me.Label6.Text = "STEP 3:"
        '
        'chk_Payments
        '
        Me.chk_Payments.AutoSize = True
        Me.chk_Payments.Location = New System.Drawing.Point(449, 44)
        Me.chk_Payments.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Payments.Name = "chk_Payments"
        Me.chk_Payments.Size = New System.Drawing.Size(82, 20)
        Me.chk_Payments.TabIndex = 57
        Me.chk_Payments.Text = "Payment"
        Me.chk_Payments.UseVisualStyleBackColor = True
        '
        'chk_Receipts
        '
        Me.chk_Receipts.AutoSize = True
        Me.chk_Receipts.Location = New System.Drawing.Point(104, 44)
        Me.chk_Receipts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Receipts.Name = "chk_Receipts"
        Me.chk_Receipts.Size = New System.Drawing.Size(76, 20)
        Me.chk_Receipts.TabIndex = 56
        Me.chk_Receipts.Text = "Receipt"
        Me.chk_Receipts.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btn_AdditionalDetails)
        Me.Panel3.Controls.Add(Me.Label36)
        Me.Panel3.Controls.Add(Me.DateTimePicker1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(4, 551)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(937, 31)
        Me.Panel3.TabIndex = 58
        '
        'btn_AdditionalDetails
        '
        Me.btn_AdditionalDetails.Location = New System.Drawing.Point(783, 2)
        Me.btn_AdditionalDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_AdditionalDetails.Name = "btn_AdditionalDetails"
        Me.btn_AdditionalDetails.Size = New System.Drawing.Size(148, 25)
        Me.btn_AdditionalDetails.TabIndex = 87
        Me.btn_AdditionalDetails.Text = "Additional Details"
        Me.btn_AdditionalDetails.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.ForeColor = System.Drawing.Color.Blue
        Me.Label36.Location = New System.Drawing.Point(673, 7)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(94, 16)
        Me.Label36.TabIndex = 86
        Me.Label36.Text = "(CUSTOMISE)"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(296, 2)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(265, 22)
        Me.DateTimePicker1.TabIndex = 90
        Me.DateTimePicker1.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.chk_BillWiseDetails)
        Me.TabPage1.Controls.Add(Me.chk_CostCentreDetails)
        Me.TabPage1.Controls.Add(Me.Grp_CostCentres)
        Me.TabPage1.Controls.Add(Me.Grp_BillWise)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(953, 595)
        Me.TabPage1.TabIndex = 4
        Me.TabPage1.Text = "Additional Details"
        '
        'chk_BillWiseDetails
        '
        Me.chk_BillWiseDetails.AutoSize = True
        Me.chk_BillWiseDetails.Location = New System.Drawing.Point(519, 367)
        Me.chk_BillWiseDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_BillWiseDetails.Name = "chk_BillWiseDetails"
        Me.chk_BillWiseDetails.Size = New System.Drawing.Size(126, 20)
        Me.chk_BillWiseDetails.TabIndex = 67
        Me.chk_BillWiseDetails.Text = "Bill Wise Details"
        Me.chk_BillWiseDetails.UseVisualStyleBackColor = True
        '
        'chk_CostCentreDetails
        '
        Me.chk_CostCentreDetails.AutoSize = True
        Me.chk_CostCentreDetails.Location = New System.Drawing.Point(276, 367)
        Me.chk_CostCentreDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_CostCentreDetails.Name = "chk_CostCentreDetails"
        Me.chk_CostCentreDetails.Size = New System.Drawing.Size(143, 20)
        Me.chk_CostCentreDetails.TabIndex = 66
        Me.chk_CostCentreDetails.Text = "Cost Centre Details"
        Me.chk_CostCentreDetails.UseVisualStyleBackColor = True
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
        Me.Grp_CostCentres.Location = New System.Drawing.Point(12, 386)
        Me.Grp_CostCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentres.Name = "Grp_CostCentres"
        Me.Grp_CostCentres.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentres.Size = New System.Drawing.Size(925, 86)
        Me.Grp_CostCentres.TabIndex = 64
        Me.Grp_CostCentres.TabStop = False
        Me.Grp_CostCentres.Text = "Cost Centre Fields :"
        Me.Grp_CostCentres.Visible = False
        '
        'Chk_Dr_Amt_as_CC_DR
        '
        Me.Chk_Dr_Amt_as_CC_DR.AutoSize = True
        Me.Chk_Dr_Amt_as_CC_DR.Location = New System.Drawing.Point(688, 18)
        Me.Chk_Dr_Amt_as_CC_DR.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Dr_Amt_as_CC_DR.Name = "Chk_Dr_Amt_as_CC_DR"
        Me.Chk_Dr_Amt_as_CC_DR.Size = New System.Drawing.Size(204, 20)
        Me.Chk_Dr_Amt_as_CC_DR.TabIndex = 75
        Me.Chk_Dr_Amt_as_CC_DR.Text = "Add Dr Amount as a CC Debit"
        Me.Chk_Dr_Amt_as_CC_DR.UseVisualStyleBackColor = True
        '
        'cb_CCCredit
        '
        Me.cb_CCCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCCredit.FormattingEnabled = True
        Me.cb_CCCredit.Location = New System.Drawing.Point(473, 50)
        Me.cb_CCCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCCredit.Name = "cb_CCCredit"
        Me.cb_CCCredit.Size = New System.Drawing.Size(205, 24)
        Me.cb_CCCredit.TabIndex = 13
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(389, 54)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(69, 16)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "CC Credit :"
        '
        'cb_CostCentre
        '
        Me.cb_CostCentre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCentre.FormattingEnabled = True
        Me.cb_CostCentre.Location = New System.Drawing.Point(144, 50)
        Me.cb_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CostCentre.Name = "cb_CostCentre"
        Me.cb_CostCentre.Size = New System.Drawing.Size(217, 24)
        Me.cb_CostCentre.TabIndex = 11
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(48, 54)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 16)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "Cost Centre :"
        '
        'cb_CCDebit
        '
        Me.cb_CCDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCDebit.FormattingEnabled = True
        Me.cb_CCDebit.Location = New System.Drawing.Point(473, 17)
        Me.cb_CCDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCDebit.Name = "cb_CCDebit"
        Me.cb_CCDebit.Size = New System.Drawing.Size(205, 24)
        Me.cb_CCDebit.TabIndex = 9
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(392, 20)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 16)
        Me.Label16.TabIndex = 8
        Me.Label16.Text = "CC Debit :"
        '
        'cb_Category
        '
        Me.cb_Category.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Category.FormattingEnabled = True
        Me.cb_Category.Location = New System.Drawing.Point(144, 17)
        Me.cb_Category.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Category.Name = "cb_Category"
        Me.cb_Category.Size = New System.Drawing.Size(217, 24)
        Me.cb_Category.TabIndex = 7
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(57, 21)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(76, 16)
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
        Me.Grp_BillWise.Location = New System.Drawing.Point(12, 473)
        Me.Grp_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Name = "Grp_BillWise"
        Me.Grp_BillWise.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Size = New System.Drawing.Size(925, 114)
        Me.Grp_BillWise.TabIndex = 65
        Me.Grp_BillWise.TabStop = False
        Me.Grp_BillWise.Text = "Bill Wise Fields :"
        Me.Grp_BillWise.Visible = False
        '
        'cb_CreditPeriod
        '
        Me.cb_CreditPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CreditPeriod.FormattingEnabled = True
        Me.cb_CreditPeriod.Location = New System.Drawing.Point(144, 81)
        Me.cb_CreditPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CreditPeriod.Name = "cb_CreditPeriod"
        Me.cb_CreditPeriod.Size = New System.Drawing.Size(265, 24)
        Me.cb_CreditPeriod.TabIndex = 15
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(40, 85)
        Me.Label60.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(91, 16)
        Me.Label60.TabIndex = 14
        Me.Label60.Text = "Credit Period :"
        '
        'cb_BWCredit
        '
        Me.cb_BWCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWCredit.FormattingEnabled = True
        Me.cb_BWCredit.Location = New System.Drawing.Point(601, 50)
        Me.cb_BWCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWCredit.Name = "cb_BWCredit"
        Me.cb_BWCredit.Size = New System.Drawing.Size(264, 24)
        Me.cb_BWCredit.TabIndex = 13
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(519, 54)
        Me.Label61.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(69, 16)
        Me.Label61.TabIndex = 12
        Me.Label61.Text = "Bill Credit :"
        '
        'cb_RefName
        '
        Me.cb_RefName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_RefName.FormattingEnabled = True
        Me.cb_RefName.Location = New System.Drawing.Point(144, 50)
        Me.cb_RefName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_RefName.Name = "cb_RefName"
        Me.cb_RefName.Size = New System.Drawing.Size(265, 24)
        Me.cb_RefName.TabIndex = 11
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(53, 54)
        Me.Label62.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(77, 16)
        Me.Label62.TabIndex = 10
        Me.Label62.Text = "Ref. Name :"
        '
        'cb_BWDebit
        '
        Me.cb_BWDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWDebit.FormattingEnabled = True
        Me.cb_BWDebit.Location = New System.Drawing.Point(601, 17)
        Me.cb_BWDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWDebit.Name = "cb_BWDebit"
        Me.cb_BWDebit.Size = New System.Drawing.Size(264, 24)
        Me.cb_BWDebit.TabIndex = 9
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(521, 21)
        Me.Label63.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(66, 16)
        Me.Label63.TabIndex = 8
        Me.Label63.Text = "Bill Debit :"
        '
        'cb_BillType
        '
        Me.cb_BillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillType.FormattingEnabled = True
        Me.cb_BillType.Location = New System.Drawing.Point(144, 17)
        Me.cb_BillType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillType.Name = "cb_BillType"
        Me.cb_BillType.Size = New System.Drawing.Size(265, 24)
        Me.cb_BillType.TabIndex = 7
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(68, 21)
        Me.Label64.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(66, 16)
        Me.Label64.TabIndex = 6
        Me.Label64.Text = "Bill Type :"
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
        Me.GroupBox7.Location = New System.Drawing.Point(12, 277)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(925, 86)
        Me.GroupBox7.TabIndex = 62
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Location :"
        '
        'cb_PlaceOfSupply
        '
        Me.cb_PlaceOfSupply.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PlaceOfSupply.FormattingEnabled = True
        Me.cb_PlaceOfSupply.Location = New System.Drawing.Point(601, 49)
        Me.cb_PlaceOfSupply.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PlaceOfSupply.Name = "cb_PlaceOfSupply"
        Me.cb_PlaceOfSupply.Size = New System.Drawing.Size(264, 24)
        Me.cb_PlaceOfSupply.TabIndex = 53
        '
        'cb_Address1
        '
        Me.cb_Address1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address1.FormattingEnabled = True
        Me.cb_Address1.Location = New System.Drawing.Point(145, 16)
        Me.cb_Address1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Address1.Name = "cb_Address1"
        Me.cb_Address1.Size = New System.Drawing.Size(264, 24)
        Me.cb_Address1.TabIndex = 15
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(68, 20)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(64, 16)
        Me.Label54.TabIndex = 14
        Me.Label54.Text = "Address :"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(528, 20)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(58, 16)
        Me.Label57.TabIndex = 18
        Me.Label57.Text = "Country :"
        '
        'cb_Country
        '
        Me.cb_Country.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Country.FormattingEnabled = True
        Me.cb_Country.Location = New System.Drawing.Point(601, 16)
        Me.cb_Country.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Country.Name = "cb_Country"
        Me.cb_Country.Size = New System.Drawing.Size(264, 24)
        Me.cb_Country.TabIndex = 19
        '
        'cb_StateName
        '
        Me.cb_StateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_StateName.FormattingEnabled = True
        Me.cb_StateName.Location = New System.Drawing.Point(145, 49)
        Me.cb_StateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_StateName.Name = "cb_StateName"
        Me.cb_StateName.Size = New System.Drawing.Size(264, 24)
        Me.cb_StateName.TabIndex = 17
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(49, 53)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(81, 16)
        Me.Label58.TabIndex = 16
        Me.Label58.Text = "StateName :"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(477, 53)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(107, 16)
        Me.Label59.TabIndex = 20
        Me.Label59.Text = "Place of Supply :"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label48)
        Me.GroupBox8.Controls.Add(Me.Label49)
        Me.GroupBox8.Controls.Add(Me.cb_BillDueDate)
        Me.GroupBox8.Controls.Add(Me.lbl_BillDueDate)
        Me.GroupBox8.Controls.Add(Me.cb_CSTNo)
        Me.GroupBox8.Controls.Add(Me.cb_GSTRegType)
        Me.GroupBox8.Controls.Add(Me.Label50)
        Me.GroupBox8.Controls.Add(Me.cb_Pan)
        Me.GroupBox8.Controls.Add(Me.Label52)
        Me.GroupBox8.Controls.Add(Me.cb_GSTIN)
        Me.GroupBox8.Controls.Add(Me.Label53)
        Me.GroupBox8.Controls.Add(Me.cb_VatTinNo)
        Me.GroupBox8.Location = New System.Drawing.Point(12, 156)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(927, 117)
        Me.GroupBox8.TabIndex = 63
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Identification Number :"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(76, 20)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(54, 16)
        Me.Label48.TabIndex = 22
        Me.Label48.Text = "GSTIN :"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(91, 53)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(41, 16)
        Me.Label49.TabIndex = 24
        Me.Label49.Text = "PAN :"
        '
        'cb_BillDueDate
        '
        Me.cb_BillDueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillDueDate.FormattingEnabled = True
        Me.cb_BillDueDate.Location = New System.Drawing.Point(601, 84)
        Me.cb_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillDueDate.Name = "cb_BillDueDate"
        Me.cb_BillDueDate.Size = New System.Drawing.Size(264, 24)
        Me.cb_BillDueDate.TabIndex = 37
        Me.cb_BillDueDate.Visible = False
        '
        'lbl_BillDueDate
        '
        Me.lbl_BillDueDate.AutoSize = True
        Me.lbl_BillDueDate.Location = New System.Drawing.Point(493, 87)
        Me.lbl_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_BillDueDate.Name = "lbl_BillDueDate"
        Me.lbl_BillDueDate.Size = New System.Drawing.Size(91, 16)
        Me.lbl_BillDueDate.TabIndex = 36
        Me.lbl_BillDueDate.Text = "Bill Due Date :"
        Me.lbl_BillDueDate.Visible = False
        '
        'cb_CSTNo
        '
        Me.cb_CSTNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CSTNo.FormattingEnabled = True
        Me.cb_CSTNo.Location = New System.Drawing.Point(145, 84)
        Me.cb_CSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CSTNo.Name = "cb_CSTNo"
        Me.cb_CSTNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_CSTNo.TabIndex = 25
        '
        'cb_GSTRegType
        '
        Me.cb_GSTRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTRegType.FormattingEnabled = True
        Me.cb_GSTRegType.Location = New System.Drawing.Point(601, 16)
        Me.cb_GSTRegType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTRegType.Name = "cb_GSTRegType"
        Me.cb_GSTRegType.Size = New System.Drawing.Size(264, 24)
        Me.cb_GSTRegType.TabIndex = 51
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(69, 87)
        Me.Label50.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(61, 16)
        Me.Label50.TabIndex = 26
        Me.Label50.Text = "CST No :"
        '
        'cb_Pan
        '
        Me.cb_Pan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Pan.FormattingEnabled = True
        Me.cb_Pan.Location = New System.Drawing.Point(145, 49)
        Me.cb_Pan.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Pan.Name = "cb_Pan"
        Me.cb_Pan.Size = New System.Drawing.Size(264, 24)
        Me.cb_Pan.TabIndex = 27
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(480, 20)
        Me.Label52.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(105, 16)
        Me.Label52.TabIndex = 32
        Me.Label52.Text = "GST Reg Type :"
        '
        'cb_GSTIN
        '
        Me.cb_GSTIN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTIN.FormattingEnabled = True
        Me.cb_GSTIN.Location = New System.Drawing.Point(145, 16)
        Me.cb_GSTIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTIN.Name = "cb_GSTIN"
        Me.cb_GSTIN.Size = New System.Drawing.Size(264, 24)
        Me.cb_GSTIN.TabIndex = 49
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(497, 53)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(86, 16)
        Me.Label53.TabIndex = 28
        Me.Label53.Text = "VAT TIN No :"
        '
        'cb_VatTinNo
        '
        Me.cb_VatTinNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VatTinNo.FormattingEnabled = True
        Me.cb_VatTinNo.Location = New System.Drawing.Point(601, 49)
        Me.cb_VatTinNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VatTinNo.Name = "cb_VatTinNo"
        Me.cb_VatTinNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_VatTinNo.TabIndex = 29
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Cbo_InstrumentDate)
        Me.GroupBox9.Controls.Add(Me.Label13)
        Me.GroupBox9.Controls.Add(Me.cb_TransType)
        Me.GroupBox9.Controls.Add(Me.Label51)
        Me.GroupBox9.Controls.Add(Me.cb_SalesRefNo)
        Me.GroupBox9.Controls.Add(Me.cb_PartyName)
        Me.GroupBox9.Controls.Add(Me.Label42)
        Me.GroupBox9.Controls.Add(Me.cb_ValueDate)
        Me.GroupBox9.Controls.Add(Me.Label43)
        Me.GroupBox9.Controls.Add(Me.Label44)
        Me.GroupBox9.Controls.Add(Me.cb_EnteredBy)
        Me.GroupBox9.Controls.Add(Me.Label45)
        Me.GroupBox9.Controls.Add(Me.Label46)
        Me.GroupBox9.Controls.Add(Me.cb_BuyerName)
        Me.GroupBox9.Controls.Add(Me.Label47)
        Me.GroupBox9.Controls.Add(Me.cb_InstNo)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(925, 148)
        Me.GroupBox9.TabIndex = 61
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "General :"
        '
        'Cbo_InstrumentDate
        '
        Me.Cbo_InstrumentDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_InstrumentDate.FormattingEnabled = True
        Me.Cbo_InstrumentDate.Location = New System.Drawing.Point(601, 114)
        Me.Cbo_InstrumentDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_InstrumentDate.Name = "Cbo_InstrumentDate"
        Me.Cbo_InstrumentDate.Size = New System.Drawing.Size(264, 24)
        Me.Cbo_InstrumentDate.TabIndex = 57
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(476, 118)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(105, 16)
        Me.Label13.TabIndex = 56
        Me.Label13.Text = "Instrument Date :"
        '
        'cb_TransType
        '
        Me.cb_TransType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransType.FormattingEnabled = True
        Me.cb_TransType.Location = New System.Drawing.Point(145, 14)
        Me.cb_TransType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TransType.Name = "cb_TransType"
        Me.cb_TransType.Size = New System.Drawing.Size(264, 24)
        Me.cb_TransType.TabIndex = 39
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(48, 17)
        Me.Label51.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(83, 16)
        Me.Label51.TabIndex = 38
        Me.Label51.Text = "Trans Type :"
        '
        'cb_SalesRefNo
        '
        Me.cb_SalesRefNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SalesRefNo.FormattingEnabled = True
        Me.cb_SalesRefNo.Location = New System.Drawing.Point(145, 81)
        Me.cb_SalesRefNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SalesRefNo.Name = "cb_SalesRefNo"
        Me.cb_SalesRefNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_SalesRefNo.TabIndex = 55
        '
        'cb_PartyName
        '
        Me.cb_PartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PartyName.FormattingEnabled = True
        Me.cb_PartyName.Location = New System.Drawing.Point(601, 14)
        Me.cb_PartyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PartyName.Name = "cb_PartyName"
        Me.cb_PartyName.Size = New System.Drawing.Size(264, 24)
        Me.cb_PartyName.TabIndex = 13
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(503, 17)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(84, 16)
        Me.Label42.TabIndex = 12
        Me.Label42.Text = "Party Name :"
        '
        'cb_ValueDate
        '
        Me.cb_ValueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ValueDate.FormattingEnabled = True
        Me.cb_ValueDate.Location = New System.Drawing.Point(601, 48)
        Me.cb_ValueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ValueDate.Name = "cb_ValueDate"
        Me.cb_ValueDate.Size = New System.Drawing.Size(264, 24)
        Me.cb_ValueDate.TabIndex = 11
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(517, 52)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(65, 16)
        Me.Label43.TabIndex = 10
        Me.Label43.Text = "Inv. Date :"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(72, 118)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(57, 16)
        Me.Label44.TabIndex = 6
        Me.Label44.Text = "Inst. No :"
        '
        'cb_EnteredBy
        '
        Me.cb_EnteredBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_EnteredBy.FormattingEnabled = True
        Me.cb_EnteredBy.Location = New System.Drawing.Point(601, 81)
        Me.cb_EnteredBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_EnteredBy.Name = "cb_EnteredBy"
        Me.cb_EnteredBy.Size = New System.Drawing.Size(264, 24)
        Me.cb_EnteredBy.TabIndex = 35
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(507, 85)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(79, 16)
        Me.Label45.TabIndex = 34
        Me.Label45.Text = "Entered By :"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(73, 85)
        Me.Label46.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(54, 16)
        Me.Label46.TabIndex = 4
        Me.Label46.Text = "Inv. No :"
        '
        'cb_BuyerName
        '
        Me.cb_BuyerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BuyerName.FormattingEnabled = True
        Me.cb_BuyerName.Location = New System.Drawing.Point(145, 48)
        Me.cb_BuyerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BuyerName.Name = "cb_BuyerName"
        Me.cb_BuyerName.Size = New System.Drawing.Size(264, 24)
        Me.cb_BuyerName.TabIndex = 31
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(44, 52)
        Me.Label47.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(88, 16)
        Me.Label47.TabIndex = 30
        Me.Label47.Text = "Buyer Name :"
        '
        'cb_InstNo
        '
        Me.cb_InstNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InstNo.FormattingEnabled = True
        Me.cb_InstNo.Location = New System.Drawing.Point(144, 114)
        Me.cb_InstNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_InstNo.Name = "cb_InstNo"
        Me.cb_InstNo.Size = New System.Drawing.Size(265, 24)
        Me.cb_InstNo.TabIndex = 7
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.dgv_SalesData)
        Me.TabPage2.Location = New System.Drawing.Point(4, 30)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(953, 595)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Fill Data"
        '
        'dgv_SalesData
        '
        Me.dgv_SalesData.AllowUserToAddRows = False
        Me.dgv_SalesData.AllowUserToDeleteRows = False
        Me.dgv_SalesData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgv_SalesData.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgv_SalesData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_SalesData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.VchNumber, Me.VchType, Me.PartyName, Me.DebitAmt, Me.CreditAmount, Me.Narration, Me.LedgerWiseNarration, Me.PartyLedgerName, Me.TransType, Me.BuyerName, Me.ValueDate, Me.InvoiceNo, Me.EnteredBy, Me.InstNo, Me.InstrumentDate, Me.BillDueDate, Me.GSTIN, Me.GSTRegType, Me.PAN, Me.VATTinNo, Me.CSTNo, Me.Address1, Me.Country, Me.StateName, Me.PlaceofSupply, Me.CostCategory, Me.CostCentre, Me.CCDebit, Me.CCCredit, Me.BillType, Me.BillRefName, Me.BWDebit, Me.BWCredit, Me.BillCreditPeriod})
        Me.dgv_SalesData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_SalesData.Location = New System.Drawing.Point(4, 4)
        Me.dgv_SalesData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgv_SalesData.Name = "dgv_SalesData"
        Me.dgv_SalesData.ReadOnly = True
        Me.dgv_SalesData.RowHeadersWidth = 51
        Me.dgv_SalesData.Size = New System.Drawing.Size(945, 587)
        Me.dgv_SalesData.TabIndex = 0
        '
        'SlNo
        '
        Me.SlNo.HeaderText = "SlNo"
        Me.SlNo.MinimumWidth = 6
        Me.SlNo.Name = "SlNo"
        Me.SlNo.ReadOnly = True
        Me.SlNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SlNo.Width = 43
        '
        'TrDate
        '
        Me.TrDate.HeaderText = "Date"
        Me.TrDate.MinimumWidth = 6
        Me.TrDate.Name = "TrDate"
        Me.TrDate.ReadOnly = True
        Me.TrDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TrDate.Width = 42
        '
        'VchNumber
        '
        Me.VchNumber.HeaderText = "Vch No."
        Me.VchNumber.MinimumWidth = 6
        Me.VchNumber.Name = "VchNumber"
        Me.VchNumber.ReadOnly = True
        Me.VchNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchNumber.Width = 54
        '
        'VchType
        '
        Me.VchType.HeaderText = "Vch Type"
        Me.VchType.MinimumWidth = 6
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        Me.VchType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchType.Width = 64
        '
        'PartyName
        '
        Me.PartyName.HeaderText = "Ledger Name"
        Me.PartyName.MinimumWidth = 6
        Me.PartyName.Name = "PartyName"
        Me.PartyName.ReadOnly = True
        Me.PartyName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyName.Width = 87
        '
        'DebitAmt
        '
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle47.Format = "N2"
        DataGridViewCellStyle47.NullValue = Nothing
        Me.DebitAmt.DefaultCellStyle = DataGridViewCellStyle47
        Me.DebitAmt.HeaderText = "Debit Amt"
        Me.DebitAmt.MinimumWidth = 6
        Me.DebitAmt.Name = "DebitAmt"
        Me.DebitAmt.ReadOnly = True
        Me.DebitAmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DebitAmt.Width = 64
        '
        'CreditAmount
        '
        DataGridViewCellStyle48.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle48.Format = "N2"
        DataGridViewCellStyle48.NullValue = Nothing
        Me.CreditAmount.DefaultCellStyle = DataGridViewCellStyle48
        Me.CreditAmount.HeaderText = "CreditAmount"
        Me.CreditAmount.MinimumWidth = 6
        Me.CreditAmount.Name = "CreditAmount"
        Me.CreditAmount.ReadOnly = True
        Me.CreditAmount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CreditAmount.Width = 93
        '
        'Narration
        '
        Me.Narration.HeaderText = "Narration"
        Me.Narration.MinimumWidth = 6
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        Me.Narration.Width = 91
        '
        'LedgerWiseNarration
        '
        Me.LedgerWiseNarration.HeaderText = "Ledger Wise Narration"
        Me.LedgerWiseNarration.MinimumWidth = 6
        Me.LedgerWiseNarration.Name = "LedgerWiseNarration"
        Me.LedgerWiseNarration.ReadOnly = True
        Me.LedgerWiseNarration.Width = 156
        '
        'PartyLedgerName
        '
        Me.PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.PartyLedgerName.MinimumWidth = 6
        Me.PartyLedgerName.Name = "PartyLedgerName"
        Me.PartyLedgerName.ReadOnly = True
        Me.PartyLedgerName.Width = 147
        '
        'TransType
        '
        Me.TransType.HeaderText = "TransType"
        Me.TransType.MinimumWidth = 6
        Me.TransType.Name = "TransType"
        Me.TransType.ReadOnly = True
        Me.TransType.Width = 103
        '
        'BuyerName
        '
        Me.BuyerName.HeaderText = "BuyerName"
        Me.BuyerName.MinimumWidth = 6
        Me.BuyerName.Name = "BuyerName"
        Me.BuyerName.ReadOnly = True
        Me.BuyerName.Width = 108
        '
        'ValueDate
        '
        Me.ValueDate.HeaderText = "ValueDate"
        Me.ValueDate.MinimumWidth = 6
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.ReadOnly = True
        '
        'InvoiceNo
        '
        Me.InvoiceNo.HeaderText = "InvoiceNo"
        Me.InvoiceNo.MinimumWidth = 6
        Me.InvoiceNo.Name = "InvoiceNo"
        Me.InvoiceNo.ReadOnly = True
        Me.InvoiceNo.Width = 97
        '
        'EnteredBy
        '
        Me.EnteredBy.HeaderText = "EnteredBy"
        Me.EnteredBy.MinimumWidth = 6
        Me.EnteredBy.Name = "EnteredBy"
        Me.EnteredBy.ReadOnly = True
        Me.EnteredBy.Width = 99
        '
        'InstNo
        '
        Me.InstNo.HeaderText = "InstNo"
        Me.InstNo.MinimumWidth = 6
        Me.InstNo.Name = "InstNo"
        Me.InstNo.ReadOnly = True
        Me.InstNo.Width = 74
        '
        'InstrumentDate
        '
        Me.InstrumentDate.HeaderText = "Instrument Date"
        Me.InstrumentDate.MinimumWidth = 6
        Me.InstrumentDate.Name = "InstrumentDate"
        Me.InstrumentDate.ReadOnly = True
        Me.InstrumentDate.Width = 118
        '
        'BillDueDate
        '
        Me.BillDueDate.HeaderText = "BillDueDate"
        Me.BillDueDate.MinimumWidth = 6
        Me.BillDueDate.Name = "BillDueDate"
        Me.BillDueDate.ReadOnly = True
        Me.BillDueDate.Width = 108
        '
        'GSTIN
        '
        Me.GSTIN.HeaderText = "GSTIN"
        Me.GSTIN.MinimumWidth = 6
        Me.GSTIN.Name = "GSTIN"
        Me.GSTIN.ReadOnly = True
        Me.GSTIN.Width = 77
        '
        'GSTRegType
        '
        Me.GSTRegType.HeaderText = "GSTRegType"
        Me.GSTRegType.MinimumWidth = 6
        Me.GSTRegType.Name = "GSTRegType"
        Me.GSTRegType.ReadOnly = True
        Me.GSTRegType.Width = 122
        '
        'PAN
        '
        Me.PAN.HeaderText = "PAN"
        Me.PAN.MinimumWidth = 6
        Me.PAN.Name = "PAN"
        Me.PAN.ReadOnly = True
        Me.PAN.Width = 64
        '
        'VATTinNo
        '
        Me.VATTinNo.HeaderText = "VATTinNo"
        Me.VATTinNo.MinimumWidth = 6
        Me.VATTinNo.Name = "VATTinNo"
        Me.VATTinNo.ReadOnly = True
        '
        'CSTNo
        '
        Me.CSTNo.HeaderText = "CSTNo"
        Me.CSTNo.MinimumWidth = 6
        Me.CSTNo.Name = "CSTNo"
        Me.CSTNo.ReadOnly = True
        Me.CSTNo.Width = 81
        '
        'Address1
        '
        Me.Address1.HeaderText = "Address1"
        Me.Address1.MinimumWidth = 6
        Me.Address1.Name = "Address1"
        Me.Address1.ReadOnly = True
        Me.Address1.Width = 94
        '
        'Country
        '
        Me.Country.HeaderText = "Country"
        Me.Country.MinimumWidth = 6
        Me.Country.Name = "Country"
        Me.Country.ReadOnly = True
        Me.Country.Width = 81
        '
        'StateName
        '
        Me.StateName.HeaderText = "StateName"
        Me.StateName.MinimumWidth = 6
        Me.StateName.Name = "StateName"
        Me.StateName.ReadOnly = True
        Me.StateName.Width = 104
        '
        'PlaceofSupply
        '
        Me.PlaceofSupply.HeaderText = "PlaceofSupply"
        Me.PlaceofSupply.MinimumWidth = 6
        Me.PlaceofSupply.Name = "PlaceofSupply"
        Me.PlaceofSupply.ReadOnly = True
        Me.PlaceofSupply.Width = 124
        '
        'CostCategory
        '
        Me.CostCategory.HeaderText = "CostCategory"
        Me.CostCategory.MinimumWidth = 6
        Me.CostCategory.Name = "CostCategory"
        Me.CostCategory.ReadOnly = True
        Me.CostCategory.Width = 118
        '
        'CostCentre
        '
        Me.CostCentre.HeaderText = "CostCentre"
        Me.CostCentre.MinimumWidth = 6
        Me.CostCentre.Name = "CostCentre"
        Me.CostCentre.ReadOnly = True
        Me.CostCentre.Width = 102
        '
        'CCDebit
        '
        Me.CCDebit.HeaderText = "CC Debit"
        Me.CCDebit.MinimumWidth = 6
        Me.CCDebit.Name = "CCDebit"
        Me.CCDebit.ReadOnly = True
        Me.CCDebit.Width = 83
        '
        'CCCredit
        '
        Me.CCCredit.HeaderText = "CC Credit"
        Me.CCCredit.MinimumWidth = 6
        Me.CCCredit.Name = "CCCredit"
        Me.CCCredit.ReadOnly = True
        Me.CCCredit.Width = 85
        '
        'BillType
        '
        Me.BillType.HeaderText = "BillType"
        Me.BillType.MinimumWidth = 6
        Me.BillType.Name = "BillType"
        Me.BillType.ReadOnly = True
        Me.BillType.Width = 86
        '
        'BillRefName
        '
        Me.BillRefName.HeaderText = "Ref. Name"
        Me.BillRefName.MinimumWidth = 6
        Me.BillRefName.Name = "BillRefName"
        Me.BillRefName.ReadOnly = True
        Me.BillRefName.Width = 92
        '
        'BWDebit
        '
        Me.BWDebit.HeaderText = "Bill Debit"
        Me.BWDebit.MinimumWidth = 6
        Me.BWDebit.Name = "BWDebit"
        Me.BWDebit.ReadOnly = True
        Me.BWDebit.Width = 83
        '
        'BWCredit
        '
        Me.BWCredit.HeaderText = "Bill Credit"
        Me.BWCredit.MinimumWidth = 6
        Me.BWCredit.Name = "BWCredit"
        Me.BWCredit.ReadOnly = True
        Me.BWCredit.Width = 85
        '
        'BillCreditPeriod
        '
        Me.BillCreditPeriod.HeaderText = "CreditPeriod"
        Me.BillCreditPeriod.MinimumWidth = 6
        Me.BillCreditPeriod.Name = "BillCreditPeriod"
        Me.BillCreditPeriod.ReadOnly = True
        Me.BillCreditPeriod.Width = 111
        '
        'tab_Statistics
        '
        Me.tab_Statistics.Controls.Add(Me.dgv_Statistics)
        Me.tab_Statistics.Location = New System.Drawing.Point(4, 30)
        Me.tab_Statistics.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_Statistics.Name = "tab_Statistics"
        Me.tab_Statistics.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_Statistics.Size = New System.Drawing.Size(953, 595)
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
        Me.dgv_Statistics.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Statistics.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgv_Statistics.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_Statistics.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Statistics.ColumnHeadersVisible = False
        Me.dgv_Statistics.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col1, Me.Col2})
        Me.dgv_Statistics.Cursor = System.Windows.Forms.Cursors.Default
        Me.dgv_Statistics.Location = New System.Drawing.Point(0, 0)
        Me.dgv_Statistics.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgv_Statistics.MultiSelect = False
        Me.dgv_Statistics.Name = "dgv_Statistics"
        Me.dgv_Statistics.ReadOnly = True
        Me.dgv_Statistics.RowHeadersVisible = False
        Me.dgv_Statistics.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgv_Statistics.Size = New System.Drawing.Size(627, 449)
        Me.dgv_Statistics.TabIndex = 0
        '
        'Col1
        '
        Me.Col1.HeaderText = "Col1"
        Me.Col1.MinimumWidth = 6
        Me.Col1.Name = "Col1"
        Me.Col1.ReadOnly = True
        '
        'Col2
        '
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col2.DefaultCellStyle = DataGridViewCellStyle49
        Me.Col2.HeaderText = "Col2"
        Me.Col2.MinimumWidth = 6
        Me.Col2.Name = "Col2"
        Me.Col2.ReadOnly = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 3
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.187!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 77.813!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 197.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.btn_DeleteUnwantedRows, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_ExportToExcel, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_FillData, 2, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.ProgressBar1, 1, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(4, 640)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(961, 52)
        Me.TableLayoutPanel7.TabIndex = 3
        '
        'btn_DeleteUnwantedRows
        '
        Me.btn_DeleteUnwantedRows.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(4, 22)
        Me.btn_DeleteUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(125, 26)
        Me.btn_DeleteUnwantedRows.TabIndex = 49
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        Me.btn_DeleteUnwantedRows.Visible = False
        '
        'btn_ExportToExcel
        '
        Me.btn_ExportToExcel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btn_ExportToExcel.Location = New System.Drawing.Point(598, 22)
        Me.btn_ExportToExcel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_ExportToExcel.Name = "btn_ExportToExcel"
        Me.btn_ExportToExcel.Size = New System.Drawing.Size(161, 26)
        Me.btn_ExportToExcel.TabIndex = 50
        Me.btn_ExportToExcel.Text = "Export to Excel"
        Me.btn_ExportToExcel.UseVisualStyleBackColor = True
        Me.btn_ExportToExcel.Visible = False
        '
        'btn_FillData
        '
        Me.btn_FillData.Location = New System.Drawing.Point(767, 22)
        Me.btn_FillData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FillData.Name = "btn_FillData"
        Me.btn_FillData.Size = New System.Drawing.Size(135, 26)
        Me.btn_FillData.TabIndex = 58
        Me.btn_FillData.Text = "Convert Data"
        Me.btn_FillData.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(184, 4)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(575, 10)
        Me.ProgressBar1.TabIndex = 50
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 168.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 181.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 139.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btn_FormView, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Help, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Cancel, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_saveConfiguration, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 708)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(969, 38)
        Me.TableLayoutPanel3.TabIndex = 49
        '
        'btn_FormView
        '
        Me.btn_FormView.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_FormView.Location = New System.Drawing.Point(485, 4)
        Me.btn_FormView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FormView.Name = "btn_FormView"
        Me.btn_FormView.Size = New System.Drawing.Size(160, 33)
        Me.btn_FormView.TabIndex = 50
        Me.btn_FormView.Text = "Preview Vouchers"
        Me.btn_FormView.UseVisualStyleBackColor = True
        Me.btn_FormView.Visible = False
        '
        'btn_Help
        '
        Me.btn_Help.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_Help.Location = New System.Drawing.Point(4, 4)
        Me.btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(99, 33)
        Me.btn_Help.TabIndex = 41
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_Cancel.Location = New System.Drawing.Point(834, 4)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(131, 33)
        Me.btn_Cancel.TabIndex = 38
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_saveConfiguration
        '
        Me.btn_saveConfiguration.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_saveConfiguration.Location = New System.Drawing.Point(653, 4)
        Me.btn_saveConfiguration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_saveConfiguration.Name = "btn_saveConfiguration"
        Me.btn_saveConfiguration.Size = New System.Drawing.Size(173, 33)
        Me.btn_saveConfiguration.TabIndex = 52
        Me.btn_saveConfiguration.Text = "Save Configuration"
        Me.btn_saveConfiguration.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(111, 4)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 33)
        Me.Button1.TabIndex = 53
        Me.Button1.Text = "Quick Tip"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_ConvertRcptAndPymtData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(977, 750)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_ConvertRcptAndPymtData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rct / Pymt"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.grp_BankDetails.ResumeLayout(False)
        Me.grp_BankDetails.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grp_BrowseData.ResumeLayout(False)
        Me.grp_BrowseData.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Grp_CostCentres.ResumeLayout(False)
        Me.Grp_CostCentres.PerformLayout()
        Me.Grp_BillWise.ResumeLayout(False)
        Me.Grp_BillWise.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dgv_SalesData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Statistics.ResumeLayout(False)
        CType(Me.dgv_Statistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
