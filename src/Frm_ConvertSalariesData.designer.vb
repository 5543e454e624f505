Partial Class Frm_ConvertSalariesData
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
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ConvertSalariesData))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.grp_BankDetails = New System.Windows.Forms.GroupBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chk_LoadTallyData = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_CompanyName = New System.Windows.Forms.TextBox()
        Me.cb_CompanyName = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.grp_BrowseData = New System.Windows.Forms.GroupBox()
        Me.btn_BrowsePath = New System.Windows.Forms.Button()
        Me.txt_BrowsePath = New System.Windows.Forms.TextBox()
        Me.cb_worksheets = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cb_selectConfigSettings = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RB_Multiple = New System.Windows.Forms.RadioButton()
        Me.rb_ImportBankStatement = New System.Windows.Forms.RadioButton()
        Me.rb_Activesheet = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.grp_Salaries = New System.Windows.Forms.GroupBox()
        Me.Txt_RoundOff = New System.Windows.Forms.TextBox()
        Me.Chk_RoundOff = New System.Windows.Forms.CheckBox()
        Me.Cbo_LedgerWiseNarration = New System.Windows.Forms.ComboBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.RB_Date = New System.Windows.Forms.RadioButton()
        Me.RB_Date_ColumnName = New System.Windows.Forms.RadioButton()
        Me.chk_RemoveUnwantedRows = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btn_SelectCostCentres = New System.Windows.Forms.Button()
        Me.cb_SalaryPayable = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cb_employeeName = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rb_Total = New System.Windows.Forms.RadioButton()
        Me.rb_LedgerNames = New System.Windows.Forms.RadioButton()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkl_SelectDeductions = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rb_MultipleEarning = New System.Windows.Forms.RadioButton()
        Me.rb_SingleEarning = New System.Windows.Forms.RadioButton()
        Me.chkl_SelectEarnings = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_SelectDate = New System.Windows.Forms.ComboBox()
        Me.DTP_Date_Column_Value = New System.Windows.Forms.DateTimePicker()
        Me.tab_selCC = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.rb_ColumnAsCC = New System.Windows.Forms.RadioButton()
        Me.rb_HeaderAsCC = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btn_remove = New System.Windows.Forms.Button()
        Me.grp_CostCenters = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkl_CostCategory = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkl_CostCentre = New System.Windows.Forms.CheckedListBox()
        Me.btn_Clear = New System.Windows.Forms.Button()
        Me.btn_Add = New System.Windows.Forms.Button()
        Me.dgv_CostCategoryCentres = New System.Windows.Forms.DataGridView()
        Me.Col_CostCategory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCostCentre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkl_CostCentresHeaders = New System.Windows.Forms.CheckedListBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chk_BillWiseDetails = New System.Windows.Forms.CheckBox()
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cb_PlaceOfSupply = New System.Windows.Forms.ComboBox()
        Me.cb_Address1 = New System.Windows.Forms.ComboBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cb_Country = New System.Windows.Forms.ComboBox()
        Me.cb_StateName = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cb_CSTNo = New System.Windows.Forms.ComboBox()
        Me.cb_GSTRegType = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.cb_Pan = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.cb_GSTIN = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cb_VatTinNo = New System.Windows.Forms.ComboBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.cb_BillDueDate = New System.Windows.Forms.ComboBox()
        Me.cb_SalesRefNo = New System.Windows.Forms.ComboBox()
        Me.lbl_BillDueDate = New System.Windows.Forms.Label()
        Me.cb_PartyName = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cb_ValueDate = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.cb_InstNo = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cb_EnteredBy = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.cb_BuyerName = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dgv_SalesData = New System.Windows.Forms.DataGridView()
        Me.SlNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DebitAmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditAmount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EmployeeName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerWiseNarration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostCategory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostCentre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CC_Debit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CC_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BuyerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnteredBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InstNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btn_FillData = New System.Windows.Forms.Button()
        Me.btn_AdditionalDetails = New System.Windows.Forms.Button()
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
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grp_BrowseData.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.grp_Salaries.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tab_selCC.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.grp_CostCenters.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.dgv_CostCategoryCentres, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Grp_BillWise.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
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
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(959, 750)
        Me.TableLayoutPanel1.TabIndex = 60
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
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 89.41799!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.58201!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(951, 698)
        Me.TableLayoutPanel6.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.tab_selCC)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.tab_Statistics)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Wide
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
        Me.TabControl1.Size = New System.Drawing.Size(943, 616)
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
        Me.Input.Size = New System.Drawing.Size(935, 582)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Select"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.grp_BankDetails, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel3, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel4, 0, 3)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 286.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(927, 574)
        Me.TableLayoutPanel4.TabIndex = 56
        '
        'grp_BankDetails
        '
        Me.grp_BankDetails.Controls.Add(Me.Label84)
        Me.grp_BankDetails.Controls.Add(Me.Label7)
        Me.grp_BankDetails.Controls.Add(Me.chk_LoadTallyData)
        Me.grp_BankDetails.Controls.Add(Me.Label1)
        Me.grp_BankDetails.Controls.Add(Me.txt_CompanyName)
        Me.grp_BankDetails.Controls.Add(Me.cb_CompanyName)
        Me.grp_BankDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_BankDetails.Location = New System.Drawing.Point(4, 114)
        Me.grp_BankDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BankDetails.Name = "grp_BankDetails"
        Me.grp_BankDetails.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BankDetails.Size = New System.Drawing.Size(919, 56)
        Me.grp_BankDetails.TabIndex = 56
        Me.grp_BankDetails.TabStop = False
        Me.grp_BankDetails.Text = "Select Company Details :"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.ForeColor = System.Drawing.Color.Blue
        Me.Label84.Location = New System.Drawing.Point(769, 22)
        Me.Label84.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(65, 16)
        Me.Label84.TabIndex = 86
        Me.Label84.Text = "(Optional)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Blue
        Me.Label7.Location = New System.Drawing.Point(15, 22)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 55
        Me.Label7.Text = "STEP 2:"
        '
        'chk_LoadTallyData
        '
        Me.chk_LoadTallyData.AutoSize = True
        Me.chk_LoadTallyData.Location = New System.Drawing.Point(637, 21)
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
        Me.Label1.Location = New System.Drawing.Point(189, 23)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Company Name : "
        '
        'txt_CompanyName
        '
        Me.txt_CompanyName.Location = New System.Drawing.Point(321, 20)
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
        Me.cb_CompanyName.Location = New System.Drawing.Point(321, 20)
        Me.cb_CompanyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CompanyName.Name = "cb_CompanyName"
        Me.cb_CompanyName.Size = New System.Drawing.Size(293, 24)
        Me.cb_CompanyName.TabIndex = 45
        Me.cb_CompanyName.Visible = False
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 79.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 485.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 403.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.grp_BrowseData, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(919, 102)
        Me.TableLayoutPanel5.TabIndex = 50
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(71, 89)
        Me.Panel1.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(4, 33)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "STEP 1:"
        '
        'grp_BrowseData
        '
        Me.grp_BrowseData.Controls.Add(Me.btn_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.txt_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.cb_worksheets)
        Me.grp_BrowseData.Controls.Add(Me.Label8)
        Me.grp_BrowseData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_BrowseData.Location = New System.Drawing.Point(568, 4)
        Me.grp_BrowseData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BrowseData.Name = "grp_BrowseData"
        Me.grp_BrowseData.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BrowseData.Size = New System.Drawing.Size(395, 94)
        Me.grp_BrowseData.TabIndex = 43
        Me.grp_BrowseData.TabStop = False
        Me.grp_BrowseData.Text = "Browse Data :"
        Me.grp_BrowseData.Visible = False
        '
        'btn_BrowsePath
        '
        Me.btn_BrowsePath.Location = New System.Drawing.Point(11, 23)
        Me.btn_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_BrowsePath.Name = "btn_BrowsePath"
        Me.btn_BrowsePath.Size = New System.Drawing.Size(84, 28)
        Me.btn_BrowsePath.TabIndex = 1
        Me.btn_BrowsePath.Text = "Browse"
        Me.btn_BrowsePath.UseVisualStyleBackColor = True
        '
        'txt_BrowsePath
        '
        Me.txt_BrowsePath.Location = New System.Drawing.Point(139, 23)
        Me.txt_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_BrowsePath.Name = "txt_BrowsePath"
        Me.txt_BrowsePath.ReadOnly = True
        Me.txt_BrowsePath.Size = New System.Drawing.Size(205, 22)
        Me.txt_BrowsePath.TabIndex = 2
        '
        'cb_worksheets
        '
        Me.cb_worksheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_worksheets.FormattingEnabled = True
        Me.cb_worksheets.Location = New System.Drawing.Point(139, 55)
        Me.cb_worksheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_worksheets.Name = "cb_worksheets"
        Me.cb_worksheets.Size = New System.Drawing.Size(205, 24)
        Me.cb_worksheets.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 59)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Select Worksheet :"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox9)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(83, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(477, 94)
        Me.Panel2.TabIndex = 44
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label19)
        Me.GroupBox9.Controls.Add(Me.cb_selectConfigSettings)
        Me.GroupBox9.Location = New System.Drawing.Point(239, 4)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(235, 85)
        Me.GroupBox9.TabIndex = 44
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Select Configuration :"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(9, 23)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(114, 16)
        Me.Label19.TabIndex = 46
        Me.Label19.Text = "Company Name : "
        '
        'cb_selectConfigSettings
        '
        Me.cb_selectConfigSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_selectConfigSettings.DropDownWidth = 100
        Me.cb_selectConfigSettings.FormattingEnabled = True
        Me.cb_selectConfigSettings.Location = New System.Drawing.Point(12, 49)
        Me.cb_selectConfigSettings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_selectConfigSettings.Name = "cb_selectConfigSettings"
        Me.cb_selectConfigSettings.Size = New System.Drawing.Size(213, 24)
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
        Me.GroupBox3.Size = New System.Drawing.Size(236, 85)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Data From:"
        '
        'RB_Multiple
        '
        Me.RB_Multiple.AutoSize = True
        Me.RB_Multiple.Location = New System.Drawing.Point(8, 53)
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
        Me.rb_ImportBankStatement.Location = New System.Drawing.Point(159, 25)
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
        Me.rb_Activesheet.Location = New System.Drawing.Point(8, 25)
        Me.rb_Activesheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Activesheet.Name = "rb_Activesheet"
        Me.rb_Activesheet.Size = New System.Drawing.Size(138, 20)
        Me.rb_Activesheet.TabIndex = 3
        Me.rb_Activesheet.Text = "Current Worksheet"
        Me.rb_Activesheet.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(4, 178)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(919, 13)
        Me.Panel3.TabIndex = 57
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.grp_Salaries)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(4, 199)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(919, 371)
        Me.Panel4.TabIndex = 58
        '
        'grp_Salaries
        '
        Me.grp_Salaries.Controls.Add(Me.Txt_RoundOff)
        Me.grp_Salaries.Controls.Add(Me.Chk_RoundOff)
        Me.grp_Salaries.Controls.Add(Me.Cbo_LedgerWiseNarration)
        Me.grp_Salaries.Controls.Add(Me.Label81)
        Me.grp_Salaries.Controls.Add(Me.Chk_ISOptional)
        Me.grp_Salaries.Controls.Add(Me.GroupBox15)
        Me.grp_Salaries.Controls.Add(Me.chk_RemoveUnwantedRows)
        Me.grp_Salaries.Controls.Add(Me.Label14)
        Me.grp_Salaries.Controls.Add(Me.Label12)
        Me.grp_Salaries.Controls.Add(Me.Label9)
        Me.grp_Salaries.Controls.Add(Me.btn_SelectCostCentres)
        Me.grp_Salaries.Controls.Add(Me.cb_SalaryPayable)
        Me.grp_Salaries.Controls.Add(Me.Label6)
        Me.grp_Salaries.Controls.Add(Me.cb_employeeName)
        Me.grp_Salaries.Controls.Add(Me.Label4)
        Me.grp_Salaries.Controls.Add(Me.GroupBox5)
        Me.grp_Salaries.Controls.Add(Me.GroupBox2)
        Me.grp_Salaries.Controls.Add(Me.GroupBox1)
        Me.grp_Salaries.Controls.Add(Me.Label2)
        Me.grp_Salaries.Controls.Add(Me.cb_SelectDate)
        Me.grp_Salaries.Controls.Add(Me.DTP_Date_Column_Value)
        Me.grp_Salaries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Salaries.Location = New System.Drawing.Point(0, 0)
        Me.grp_Salaries.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Salaries.Name = "grp_Salaries"
        Me.grp_Salaries.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Salaries.Size = New System.Drawing.Size(919, 371)
        Me.grp_Salaries.TabIndex = 55
        Me.grp_Salaries.TabStop = False
        Me.grp_Salaries.Text = "Select Fields :"
        '
        'Txt_RoundOff
        '
        Me.Txt_RoundOff.Enabled = False
        Me.Txt_RoundOff.Location = New System.Drawing.Point(359, 336)
        Me.Txt_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_RoundOff.Name = "Txt_RoundOff"
        Me.Txt_RoundOff.Size = New System.Drawing.Size(39, 22)
        Me.Txt_RoundOff.TabIndex = 117
        '
        'Chk_RoundOff
        '
        Me.Chk_RoundOff.AutoSize = True
        Me.Chk_RoundOff.Location = New System.Drawing.Point(256, 338)
        Me.Chk_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RoundOff.Name = "Chk_RoundOff"
        Me.Chk_RoundOff.Size = New System.Drawing.Size(86, 20)
        Me.Chk_RoundOff.TabIndex = 116
        Me.Chk_RoundOff.Text = "Round off"
        Me.Chk_RoundOff.UseVisualStyleBackColor = True
        '
        'Cbo_LedgerWiseNarration
        '
        Me.Cbo_LedgerWiseNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerWiseNarration.FormattingEnabled = True
        Me.Cbo_LedgerWiseNarration.Location = New System.Drawing.Point(681, 82)
        Me.Cbo_LedgerWiseNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerWiseNarration.Name = "Cbo_LedgerWiseNarration"
        Me.Cbo_LedgerWiseNarration.Size = New System.Drawing.Size(223, 24)
        Me.Cbo_LedgerWiseNarration.TabIndex = 109
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(519, 82)
        Me.Label81.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(144, 16)
        Me.Label81.TabIndex = 108
        Me.Label81.Text = "Ledgerwise Narration : "
        '
        'Chk_ISOptional
        '
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(683, 18)
        Me.Chk_ISOptional.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(132, 20)
        Me.Chk_ISOptional.TabIndex = 105
        Me.Chk_ISOptional.Text = "Optional Voucher"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.RB_Date)
        Me.GroupBox15.Controls.Add(Me.RB_Date_ColumnName)
        Me.GroupBox15.Location = New System.Drawing.Point(199, 11)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Size = New System.Drawing.Size(329, 54)
        Me.GroupBox15.TabIndex = 103
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Select Date Option : "
        '
        'RB_Date
        '
        Me.RB_Date.AutoSize = True
        Me.RB_Date.Location = New System.Drawing.Point(181, 22)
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
        Me.RB_Date_ColumnName.Location = New System.Drawing.Point(40, 22)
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
        Me.chk_RemoveUnwantedRows.Location = New System.Drawing.Point(21, 338)
        Me.chk_RemoveUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_RemoveUnwantedRows.Name = "chk_RemoveUnwantedRows"
        Me.chk_RemoveUnwantedRows.Size = New System.Drawing.Size(202, 20)
        Me.chk_RemoveUnwantedRows.TabIndex = 90
        Me.chk_RemoveUnwantedRows.Text = "Remove Empty/Invalid Rows"
        Me.chk_RemoveUnwantedRows.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(553, 346)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(163, 16)
        Me.Label14.TabIndex = 67
        Me.Label14.Text = "Click this button for Step 8 :"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(15, 258)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "STEP 6:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(15, 39)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 62
        Me.Label9.Text = "STEP 3:"
        '
        'btn_SelectCostCentres
        '
        Me.btn_SelectCostCentres.Location = New System.Drawing.Point(747, 330)
        Me.btn_SelectCostCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_SelectCostCentres.Name = "btn_SelectCostCentres"
        Me.btn_SelectCostCentres.Size = New System.Drawing.Size(153, 37)
        Me.btn_SelectCostCentres.TabIndex = 61
        Me.btn_SelectCostCentres.Text = "Select Cost Centres"
        Me.btn_SelectCostCentres.UseVisualStyleBackColor = True
        '
        'cb_SalaryPayable
        '
        Me.cb_SalaryPayable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SalaryPayable.FormattingEnabled = True
        Me.cb_SalaryPayable.Location = New System.Drawing.Point(371, 258)
        Me.cb_SalaryPayable.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SalaryPayable.Name = "cb_SalaryPayable"
        Me.cb_SalaryPayable.Size = New System.Drawing.Size(293, 24)
        Me.cb_SalaryPayable.TabIndex = 60
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(164, 262)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(185, 16)
        Me.Label6.TabIndex = 59
        Me.Label6.Text = "Enter/Select Salary Payable : "
        '
        'cb_employeeName
        '
        Me.cb_employeeName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_employeeName.FormattingEnabled = True
        Me.cb_employeeName.Location = New System.Drawing.Point(681, 49)
        Me.cb_employeeName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_employeeName.Name = "cb_employeeName"
        Me.cb_employeeName.Size = New System.Drawing.Size(223, 24)
        Me.cb_employeeName.TabIndex = 58
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(595, 49)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 16)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "Narration : "
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.rb_Total)
        Me.GroupBox5.Controls.Add(Me.rb_LedgerNames)
        Me.GroupBox5.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 286)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(895, 43)
        Me.GroupBox5.TabIndex = 55
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Create Vouchers As Per :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(7, 26)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = "STEP 7:"
        '
        'rb_Total
        '
        Me.rb_Total.AutoSize = True
        Me.rb_Total.Location = New System.Drawing.Point(501, 14)
        Me.rb_Total.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Total.Name = "rb_Total"
        Me.rb_Total.Size = New System.Drawing.Size(59, 20)
        Me.rb_Total.TabIndex = 1
        Me.rb_Total.Text = "Total"
        Me.rb_Total.UseVisualStyleBackColor = True
        '
        'rb_LedgerNames
        '
        Me.rb_LedgerNames.AutoSize = True
        Me.rb_LedgerNames.Checked = True
        Me.rb_LedgerNames.Location = New System.Drawing.Point(248, 14)
        Me.rb_LedgerNames.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_LedgerNames.Name = "rb_LedgerNames"
        Me.rb_LedgerNames.Size = New System.Drawing.Size(118, 20)
        Me.rb_LedgerNames.TabIndex = 0
        Me.rb_LedgerNames.TabStop = True
        Me.rb_LedgerNames.Text = "Ledger Names"
        Me.rb_LedgerNames.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(663, 11)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(32, 22)
        Me.DateTimePicker1.TabIndex = 91
        Me.DateTimePicker1.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.chkl_SelectDeductions)
        Me.GroupBox2.Location = New System.Drawing.Point(505, 114)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(393, 135)
        Me.GroupBox2.TabIndex = 54
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Deductions :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(8, 44)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 64
        Me.Label11.Text = "STEP 5:"
        '
        'chkl_SelectDeductions
        '
        Me.chkl_SelectDeductions.CheckOnClick = True
        Me.chkl_SelectDeductions.FormattingEnabled = True
        Me.chkl_SelectDeductions.Location = New System.Drawing.Point(87, 18)
        Me.chkl_SelectDeductions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_SelectDeductions.Name = "chkl_SelectDeductions"
        Me.chkl_SelectDeductions.Size = New System.Drawing.Size(268, 89)
        Me.chkl_SelectDeductions.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.rb_MultipleEarning)
        Me.GroupBox1.Controls.Add(Me.rb_SingleEarning)
        Me.GroupBox1.Controls.Add(Me.chkl_SelectEarnings)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 114)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(493, 135)
        Me.GroupBox1.TabIndex = 53
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Earnings :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(11, 44)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 63
        Me.Label10.Text = "STEP 4:"
        '
        'rb_MultipleEarning
        '
        Me.rb_MultipleEarning.AutoSize = True
        Me.rb_MultipleEarning.Checked = True
        Me.rb_MultipleEarning.Location = New System.Drawing.Point(91, 39)
        Me.rb_MultipleEarning.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_MultipleEarning.Name = "rb_MultipleEarning"
        Me.rb_MultipleEarning.Size = New System.Drawing.Size(74, 20)
        Me.rb_MultipleEarning.TabIndex = 2
        Me.rb_MultipleEarning.TabStop = True
        Me.rb_MultipleEarning.Text = "Multiple"
        Me.rb_MultipleEarning.UseVisualStyleBackColor = True
        '
        'rb_SingleEarning
        '
        Me.rb_SingleEarning.AutoSize = True
        Me.rb_SingleEarning.Location = New System.Drawing.Point(91, 89)
        Me.rb_SingleEarning.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleEarning.Name = "rb_SingleEarning"
        Me.rb_SingleEarning.Size = New System.Drawing.Size(66, 20)
        Me.rb_SingleEarning.TabIndex = 1
        Me.rb_SingleEarning.Text = "Single"
        Me.rb_SingleEarning.UseVisualStyleBackColor = True
        '
        'chkl_SelectEarnings
        '
        Me.chkl_SelectEarnings.CheckOnClick = True
        Me.chkl_SelectEarnings.FormattingEnabled = True
        Me.chkl_SelectEarnings.Location = New System.Drawing.Point(189, 18)
        Me.chkl_SelectEarnings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_SelectEarnings.Name = "chkl_SelectEarnings"
        Me.chkl_SelectEarnings.Size = New System.Drawing.Size(268, 89)
        Me.chkl_SelectEarnings.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(161, 81)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Date : "
        '
        'cb_SelectDate
        '
        Me.cb_SelectDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectDate.FormattingEnabled = True
        Me.cb_SelectDate.Location = New System.Drawing.Point(241, 78)
        Me.cb_SelectDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SelectDate.Name = "cb_SelectDate"
        Me.cb_SelectDate.Size = New System.Drawing.Size(227, 24)
        Me.cb_SelectDate.TabIndex = 47
        '
        'DTP_Date_Column_Value
        '
        Me.DTP_Date_Column_Value.Location = New System.Drawing.Point(240, 78)
        Me.DTP_Date_Column_Value.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DTP_Date_Column_Value.Name = "DTP_Date_Column_Value"
        Me.DTP_Date_Column_Value.Size = New System.Drawing.Size(229, 22)
        Me.DTP_Date_Column_Value.TabIndex = 104
        Me.DTP_Date_Column_Value.Visible = False
        '
        'tab_selCC
        '
        Me.tab_selCC.BackColor = System.Drawing.SystemColors.Control
        Me.tab_selCC.Controls.Add(Me.Label15)
        Me.tab_selCC.Controls.Add(Me.rb_ColumnAsCC)
        Me.tab_selCC.Controls.Add(Me.rb_HeaderAsCC)
        Me.tab_selCC.Controls.Add(Me.GroupBox7)
        Me.tab_selCC.Controls.Add(Me.GroupBox8)
        Me.tab_selCC.Location = New System.Drawing.Point(4, 30)
        Me.tab_selCC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_selCC.Name = "tab_selCC"
        Me.tab_selCC.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_selCC.Size = New System.Drawing.Size(935, 583)
        Me.tab_selCC.TabIndex = 4
        Me.tab_selCC.Text = "Cost Centres"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.Location = New System.Drawing.Point(27, 14)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 16)
        Me.Label15.TabIndex = 69
        Me.Label15.Text = "STEP 8:"
        '
        'rb_ColumnAsCC
        '
        Me.rb_ColumnAsCC.AutoSize = True
        Me.rb_ColumnAsCC.Location = New System.Drawing.Point(491, 14)
        Me.rb_ColumnAsCC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_ColumnAsCC.Name = "rb_ColumnAsCC"
        Me.rb_ColumnAsCC.Size = New System.Drawing.Size(179, 20)
        Me.rb_ColumnAsCC.TabIndex = 68
        Me.rb_ColumnAsCC.Text = "Column as Cost Category"
        Me.rb_ColumnAsCC.UseVisualStyleBackColor = True
        '
        'rb_HeaderAsCC
        '
        Me.rb_HeaderAsCC.AutoSize = True
        Me.rb_HeaderAsCC.Location = New System.Drawing.Point(235, 14)
        Me.rb_HeaderAsCC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_HeaderAsCC.Name = "rb_HeaderAsCC"
        Me.rb_HeaderAsCC.Size = New System.Drawing.Size(180, 20)
        Me.rb_HeaderAsCC.TabIndex = 67
        Me.rb_HeaderAsCC.Text = "Header as Cost Category"
        Me.rb_HeaderAsCC.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.btn_remove)
        Me.GroupBox7.Controls.Add(Me.grp_CostCenters)
        Me.GroupBox7.Controls.Add(Me.GroupBox6)
        Me.GroupBox7.Controls.Add(Me.btn_Clear)
        Me.GroupBox7.Controls.Add(Me.btn_Add)
        Me.GroupBox7.Controls.Add(Me.dgv_CostCategoryCentres)
        Me.GroupBox7.Location = New System.Drawing.Point(23, 33)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(856, 398)
        Me.GroupBox7.TabIndex = 66
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Visible = False
        '
        'btn_remove
        '
        Me.btn_remove.Location = New System.Drawing.Point(737, 320)
        Me.btn_remove.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_remove.Name = "btn_remove"
        Me.btn_remove.Size = New System.Drawing.Size(100, 28)
        Me.btn_remove.TabIndex = 65
        Me.btn_remove.Text = "Remove"
        Me.btn_remove.UseVisualStyleBackColor = True
        '
        'grp_CostCenters
        '
        Me.grp_CostCenters.Controls.Add(Me.Label16)
        Me.grp_CostCenters.Controls.Add(Me.chkl_CostCategory)
        Me.grp_CostCenters.Location = New System.Drawing.Point(8, 15)
        Me.grp_CostCenters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_CostCenters.Name = "grp_CostCenters"
        Me.grp_CostCenters.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_CostCenters.Size = New System.Drawing.Size(387, 172)
        Me.grp_CostCenters.TabIndex = 56
        Me.grp_CostCenters.TabStop = False
        Me.grp_CostCenters.Text = "Select Cost Categories :"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Blue
        Me.Label16.Location = New System.Drawing.Point(8, 46)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 16)
        Me.Label16.TabIndex = 70
        Me.Label16.Text = "STEP 9:"
        '
        'chkl_CostCategory
        '
        Me.chkl_CostCategory.CheckOnClick = True
        Me.chkl_CostCategory.FormattingEnabled = True
        Me.chkl_CostCategory.Location = New System.Drawing.Point(81, 34)
        Me.chkl_CostCategory.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_CostCategory.Name = "chkl_CostCategory"
        Me.chkl_CostCategory.Size = New System.Drawing.Size(267, 89)
        Me.chkl_CostCategory.TabIndex = 4
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.chkl_CostCentre)
        Me.GroupBox6.Location = New System.Drawing.Point(435, 12)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(379, 172)
        Me.GroupBox6.TabIndex = 61
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Select Cost Centres :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(11, 48)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(63, 16)
        Me.Label17.TabIndex = 71
        Me.Label17.Text = "STEP 10:"
        '
        'chkl_CostCentre
        '
        Me.chkl_CostCentre.CheckOnClick = True
        Me.chkl_CostCentre.FormattingEnabled = True
        Me.chkl_CostCentre.Location = New System.Drawing.Point(89, 37)
        Me.chkl_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_CostCentre.Name = "chkl_CostCentre"
        Me.chkl_CostCentre.Size = New System.Drawing.Size(267, 89)
        Me.chkl_CostCentre.TabIndex = 4
        '
        'btn_Clear
        '
        Me.btn_Clear.Location = New System.Drawing.Point(739, 284)
        Me.btn_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Clear.Name = "btn_Clear"
        Me.btn_Clear.Size = New System.Drawing.Size(100, 28)
        Me.btn_Clear.TabIndex = 64
        Me.btn_Clear.Text = "Clear"
        Me.btn_Clear.UseVisualStyleBackColor = True
        '
        'btn_Add
        '
        Me.btn_Add.Location = New System.Drawing.Point(361, 194)
        Me.btn_Add.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Add.Name = "btn_Add"
        Me.btn_Add.Size = New System.Drawing.Size(100, 28)
        Me.btn_Add.TabIndex = 63
        Me.btn_Add.Text = "Add"
        Me.btn_Add.UseVisualStyleBackColor = True
        '
        'dgv_CostCategoryCentres
        '
        Me.dgv_CostCategoryCentres.AllowUserToAddRows = False
        Me.dgv_CostCategoryCentres.AllowUserToDeleteRows = False
        Me.dgv_CostCategoryCentres.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_CostCategoryCentres.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgv_CostCategoryCentres.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_CostCategoryCentres.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_CostCategory, Me.ColCostCentre})
        Me.dgv_CostCategoryCentres.GridColor = System.Drawing.SystemColors.Control
        Me.dgv_CostCategoryCentres.Location = New System.Drawing.Point(27, 228)
        Me.dgv_CostCategoryCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgv_CostCategoryCentres.Name = "dgv_CostCategoryCentres"
        Me.dgv_CostCategoryCentres.ReadOnly = True
        Me.dgv_CostCategoryCentres.RowHeadersWidth = 20
        Me.dgv_CostCategoryCentres.Size = New System.Drawing.Size(693, 161)
        Me.dgv_CostCategoryCentres.TabIndex = 62
        '
        'Col_CostCategory
        '
        Me.Col_CostCategory.HeaderText = "Cost Category"
        Me.Col_CostCategory.MinimumWidth = 6
        Me.Col_CostCategory.Name = "Col_CostCategory"
        Me.Col_CostCategory.ReadOnly = True
        '
        'ColCostCentre
        '
        Me.ColCostCentre.HeaderText = "Cost Centres"
        Me.ColCostCentre.MinimumWidth = 6
        Me.ColCostCentre.Name = "ColCostCentre"
        Me.ColCostCentre.ReadOnly = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label18)
        Me.GroupBox8.Controls.Add(Me.Label3)
        Me.GroupBox8.Controls.Add(Me.chkl_CostCentresHeaders)
        Me.GroupBox8.Location = New System.Drawing.Point(31, 33)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(856, 398)
        Me.GroupBox8.TabIndex = 66
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.Location = New System.Drawing.Point(8, 49)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(56, 16)
        Me.Label18.TabIndex = 71
        Me.Label18.Text = "STEP 9:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(212, 47)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(130, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Select Cost Centres :"
        '
        'chkl_CostCentresHeaders
        '
        Me.chkl_CostCentresHeaders.FormattingEnabled = True
        Me.chkl_CostCentresHeaders.Location = New System.Drawing.Point(215, 69)
        Me.chkl_CostCentresHeaders.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_CostCentresHeaders.Name = "chkl_CostCentresHeaders"
        Me.chkl_CostCentresHeaders.Size = New System.Drawing.Size(348, 157)
        Me.chkl_CostCentresHeaders.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.chk_BillWiseDetails)
        Me.TabPage1.Controls.Add(Me.Grp_BillWise)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox10)
        Me.TabPage1.Controls.Add(Me.GroupBox11)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(935, 583)
        Me.TabPage1.TabIndex = 5
        Me.TabPage1.Text = "Additional Details"
        '
        'chk_BillWiseDetails
        '
        Me.chk_BillWiseDetails.AutoSize = True
        Me.chk_BillWiseDetails.Location = New System.Drawing.Point(387, 385)
        Me.chk_BillWiseDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_BillWiseDetails.Name = "chk_BillWiseDetails"
        Me.chk_BillWiseDetails.Size = New System.Drawing.Size(126, 20)
        Me.chk_BillWiseDetails.TabIndex = 67
        Me.chk_BillWiseDetails.Text = "Bill Wise Details"
        Me.chk_BillWiseDetails.UseVisualStyleBackColor = True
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
        Me.Grp_BillWise.Location = New System.Drawing.Point(16, 411)
        Me.Grp_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Name = "Grp_BillWise"
        Me.Grp_BillWise.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Size = New System.Drawing.Size(901, 114)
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
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cb_PlaceOfSupply)
        Me.GroupBox4.Controls.Add(Me.cb_Address1)
        Me.GroupBox4.Controls.Add(Me.Label54)
        Me.GroupBox4.Controls.Add(Me.Label57)
        Me.GroupBox4.Controls.Add(Me.cb_Country)
        Me.GroupBox4.Controls.Add(Me.cb_StateName)
        Me.GroupBox4.Controls.Add(Me.Label58)
        Me.GroupBox4.Controls.Add(Me.Label59)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 289)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(901, 86)
        Me.GroupBox4.TabIndex = 62
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Location :"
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
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label48)
        Me.GroupBox10.Controls.Add(Me.Label49)
        Me.GroupBox10.Controls.Add(Me.cb_CSTNo)
        Me.GroupBox10.Controls.Add(Me.cb_GSTRegType)
        Me.GroupBox10.Controls.Add(Me.Label50)
        Me.GroupBox10.Controls.Add(Me.cb_Pan)
        Me.GroupBox10.Controls.Add(Me.Label52)
        Me.GroupBox10.Controls.Add(Me.cb_GSTIN)
        Me.GroupBox10.Controls.Add(Me.Label53)
        Me.GroupBox10.Controls.Add(Me.cb_VatTinNo)
        Me.GroupBox10.Location = New System.Drawing.Point(16, 165)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Size = New System.Drawing.Size(901, 117)
        Me.GroupBox10.TabIndex = 63
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Identification Number :"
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
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cb_TransType)
        Me.GroupBox11.Controls.Add(Me.Label51)
        Me.GroupBox11.Controls.Add(Me.cb_BillDueDate)
        Me.GroupBox11.Controls.Add(Me.cb_SalesRefNo)
        Me.GroupBox11.Controls.Add(Me.lbl_BillDueDate)
        Me.GroupBox11.Controls.Add(Me.cb_PartyName)
        Me.GroupBox11.Controls.Add(Me.Label42)
        Me.GroupBox11.Controls.Add(Me.cb_ValueDate)
        Me.GroupBox11.Controls.Add(Me.Label43)
        Me.GroupBox11.Controls.Add(Me.cb_InstNo)
        Me.GroupBox11.Controls.Add(Me.Label44)
        Me.GroupBox11.Controls.Add(Me.cb_EnteredBy)
        Me.GroupBox11.Controls.Add(Me.Label45)
        Me.GroupBox11.Controls.Add(Me.Label46)
        Me.GroupBox11.Controls.Add(Me.cb_BuyerName)
        Me.GroupBox11.Controls.Add(Me.Label47)
        Me.GroupBox11.Location = New System.Drawing.Point(16, 14)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Size = New System.Drawing.Size(901, 148)
        Me.GroupBox11.TabIndex = 61
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "General :"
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
        'cb_BillDueDate
        '
        Me.cb_BillDueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillDueDate.FormattingEnabled = True
        Me.cb_BillDueDate.Location = New System.Drawing.Point(601, 114)
        Me.cb_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillDueDate.Name = "cb_BillDueDate"
        Me.cb_BillDueDate.Size = New System.Drawing.Size(264, 24)
        Me.cb_BillDueDate.TabIndex = 37
        Me.cb_BillDueDate.Visible = False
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
        'lbl_BillDueDate
        '
        Me.lbl_BillDueDate.AutoSize = True
        Me.lbl_BillDueDate.Location = New System.Drawing.Point(493, 118)
        Me.lbl_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_BillDueDate.Name = "lbl_BillDueDate"
        Me.lbl_BillDueDate.Size = New System.Drawing.Size(91, 16)
        Me.lbl_BillDueDate.TabIndex = 36
        Me.lbl_BillDueDate.Text = "Bill Due Date :"
        Me.lbl_BillDueDate.Visible = False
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
        Me.Label43.Location = New System.Drawing.Point(505, 52)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(80, 16)
        Me.Label43.TabIndex = 10
        Me.Label43.Text = "Value Date :"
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
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(45, 118)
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
        Me.Label46.Location = New System.Drawing.Point(32, 85)
        Me.Label46.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(96, 16)
        Me.Label46.TabIndex = 4
        Me.Label46.Text = "Sales Ref. No :"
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
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.dgv_SalesData)
        Me.TabPage2.Location = New System.Drawing.Point(4, 30)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(935, 583)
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
        Me.dgv_SalesData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.VchNumber, Me.VchType, Me.PartyName, Me.DebitAmt, Me.CreditAmount, Me.EmployeeName, Me.LedgerWiseNarration, Me.CostCategory, Me.CostCentre, Me.CC_Debit, Me.CC_Credit, Me.TransType, Me.PartyLedgerName, Me.BuyerName, Me.ValueDate, Me.InvoiceNo, Me.EnteredBy, Me.InstNo, Me.BillDueDate, Me.GSTIN, Me.GSTRegType, Me.PAN, Me.VATTinNo, Me.CSTNo, Me.Address1, Me.Country, Me.StateName, Me.PlaceofSupply, Me.BillType, Me.BillRefName, Me.BWDebit, Me.BWCredit, Me.BillCreditPeriod})
        Me.dgv_SalesData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_SalesData.Location = New System.Drawing.Point(4, 4)
        Me.dgv_SalesData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgv_SalesData.Name = "dgv_SalesData"
        Me.dgv_SalesData.ReadOnly = True
        Me.dgv_SalesData.RowHeadersWidth = 51
        Me.dgv_SalesData.Size = New System.Drawing.Size(927, 575)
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
        DataGridViewCellStyle1.Format = "d"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.TrDate.DefaultCellStyle = DataGridViewCellStyle1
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
        Me.VchNumber.Width = 60
        '
        'VchType
        '
        Me.VchType.HeaderText = "Vch Type"
        Me.VchType.MinimumWidth = 6
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        Me.VchType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchType.Width = 71
        '
        'PartyName
        '
        Me.PartyName.HeaderText = "Ledger Name"
        Me.PartyName.MinimumWidth = 6
        Me.PartyName.Name = "PartyName"
        Me.PartyName.ReadOnly = True
        Me.PartyName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyName.Width = 96
        '
        'DebitAmt
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.DebitAmt.DefaultCellStyle = DataGridViewCellStyle2
        Me.DebitAmt.HeaderText = "Debit Amt"
        Me.DebitAmt.MinimumWidth = 6
        Me.DebitAmt.Name = "DebitAmt"
        Me.DebitAmt.ReadOnly = True
        Me.DebitAmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DebitAmt.Width = 71
        '
        'CreditAmount
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.CreditAmount.DefaultCellStyle = DataGridViewCellStyle3
        Me.CreditAmount.HeaderText = "CreditAmount"
        Me.CreditAmount.MinimumWidth = 6
        Me.CreditAmount.Name = "CreditAmount"
        Me.CreditAmount.ReadOnly = True
        Me.CreditAmount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CreditAmount.Width = 93
        '
        'EmployeeName
        '
        Me.EmployeeName.HeaderText = "Narration"
        Me.EmployeeName.MinimumWidth = 6
        Me.EmployeeName.Name = "EmployeeName"
        Me.EmployeeName.ReadOnly = True
        Me.EmployeeName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.EmployeeName.Width = 68
        '
        'LedgerWiseNarration
        '
        Me.LedgerWiseNarration.HeaderText = "LedgerWiseNarration"
        Me.LedgerWiseNarration.MinimumWidth = 6
        Me.LedgerWiseNarration.Name = "LedgerWiseNarration"
        Me.LedgerWiseNarration.ReadOnly = True
        Me.LedgerWiseNarration.Width = 165
        '
        'CostCategory
        '
        Me.CostCategory.HeaderText = "Cost Category"
        Me.CostCategory.MinimumWidth = 6
        Me.CostCategory.Name = "CostCategory"
        Me.CostCategory.ReadOnly = True
        Me.CostCategory.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CostCategory.Visible = False
        Me.CostCategory.Width = 79
        '
        'CostCentre
        '
        Me.CostCentre.HeaderText = "Cost Centre"
        Me.CostCentre.MinimumWidth = 6
        Me.CostCentre.Name = "CostCentre"
        Me.CostCentre.ReadOnly = True
        Me.CostCentre.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CostCentre.Visible = False
        Me.CostCentre.Width = 68
        '
        'CC_Debit
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.CC_Debit.DefaultCellStyle = DataGridViewCellStyle4
        Me.CC_Debit.HeaderText = "CCDebit"
        Me.CC_Debit.MinimumWidth = 6
        Me.CC_Debit.Name = "CC_Debit"
        Me.CC_Debit.ReadOnly = True
        Me.CC_Debit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CC_Debit.Visible = False
        Me.CC_Debit.Width = 52
        '
        'CC_Credit
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.CC_Credit.DefaultCellStyle = DataGridViewCellStyle5
        Me.CC_Credit.HeaderText = "CCCredit"
        Me.CC_Credit.MinimumWidth = 6
        Me.CC_Credit.Name = "CC_Credit"
        Me.CC_Credit.ReadOnly = True
        Me.CC_Credit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CC_Credit.Visible = False
        Me.CC_Credit.Width = 54
        '
        'TransType
        '
        Me.TransType.HeaderText = "TransType"
        Me.TransType.MinimumWidth = 6
        Me.TransType.Name = "TransType"
        Me.TransType.ReadOnly = True
        Me.TransType.Width = 103
        '
        'PartyLedgerName
        '
        Me.PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.PartyLedgerName.MinimumWidth = 6
        Me.PartyLedgerName.Name = "PartyLedgerName"
        Me.PartyLedgerName.ReadOnly = True
        Me.PartyLedgerName.Width = 147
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
        '
        'BWDebit
        '
        Me.BWDebit.HeaderText = "Bill Debit"
        Me.BWDebit.MinimumWidth = 6
        Me.BWDebit.Name = "BWDebit"
        Me.BWDebit.ReadOnly = True
        Me.BWDebit.Width = 89
        '
        'BWCredit
        '
        Me.BWCredit.HeaderText = "Bill Credit"
        Me.BWCredit.MinimumWidth = 6
        Me.BWCredit.Name = "BWCredit"
        Me.BWCredit.ReadOnly = True
        Me.BWCredit.Width = 92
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
        Me.tab_Statistics.Size = New System.Drawing.Size(935, 583)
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
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col2.DefaultCellStyle = DataGridViewCellStyle6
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
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 181.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.btn_DeleteUnwantedRows, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_ExportToExcel, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.ProgressBar1, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_FillData, 2, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_AdditionalDetails, 2, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(4, 628)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(943, 66)
        Me.TableLayoutPanel7.TabIndex = 3
        '
        'btn_DeleteUnwantedRows
        '
        Me.btn_DeleteUnwantedRows.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(4, 38)
        Me.btn_DeleteUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(129, 24)
        Me.btn_DeleteUnwantedRows.TabIndex = 49
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        Me.btn_DeleteUnwantedRows.Visible = False
        '
        'btn_ExportToExcel
        '
        Me.btn_ExportToExcel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btn_ExportToExcel.Location = New System.Drawing.Point(596, 38)
        Me.btn_ExportToExcel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_ExportToExcel.Name = "btn_ExportToExcel"
        Me.btn_ExportToExcel.Size = New System.Drawing.Size(161, 24)
        Me.btn_ExportToExcel.TabIndex = 50
        Me.btn_ExportToExcel.Text = "Export to Excel"
        Me.btn_ExportToExcel.UseVisualStyleBackColor = True
        Me.btn_ExportToExcel.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(182, 11)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(575, 11)
        Me.ProgressBar1.TabIndex = 50
        '
        'btn_FillData
        '
        Me.btn_FillData.Location = New System.Drawing.Point(765, 38)
        Me.btn_FillData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FillData.Name = "btn_FillData"
        Me.btn_FillData.Size = New System.Drawing.Size(151, 24)
        Me.btn_FillData.TabIndex = 58
        Me.btn_FillData.Text = "Convert Data"
        Me.btn_FillData.UseVisualStyleBackColor = True
        '
        'btn_AdditionalDetails
        '
        Me.btn_AdditionalDetails.Location = New System.Drawing.Point(765, 4)
        Me.btn_AdditionalDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_AdditionalDetails.Name = "btn_AdditionalDetails"
        Me.btn_AdditionalDetails.Size = New System.Drawing.Size(152, 26)
        Me.btn_AdditionalDetails.TabIndex = 59
        Me.btn_AdditionalDetails.Text = "Additional Details"
        Me.btn_AdditionalDetails.UseVisualStyleBackColor = True
        Me.btn_AdditionalDetails.Visible = False
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 152.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 167.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btn_FormView, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Help, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Cancel, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_saveConfiguration, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 710)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(951, 36)
        Me.TableLayoutPanel3.TabIndex = 49
        '
        'btn_FormView
        '
        Me.btn_FormView.Location = New System.Drawing.Point(480, 4)
        Me.btn_FormView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FormView.Name = "btn_FormView"
        Me.btn_FormView.Size = New System.Drawing.Size(144, 33)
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
        Me.btn_Cancel.Location = New System.Drawing.Point(799, 4)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(148, 33)
        Me.btn_Cancel.TabIndex = 38
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_saveConfiguration
        '
        Me.btn_saveConfiguration.Location = New System.Drawing.Point(632, 4)
        Me.btn_saveConfiguration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_saveConfiguration.Name = "btn_saveConfiguration"
        Me.btn_saveConfiguration.Size = New System.Drawing.Size(159, 33)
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
        'Frm_ConvertSalariesData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(959, 750)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_ConvertSalariesData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Salaries"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.grp_BankDetails.ResumeLayout(False)
        Me.grp_BankDetails.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grp_BrowseData.ResumeLayout(False)
        Me.grp_BrowseData.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.grp_Salaries.ResumeLayout(False)
        Me.grp_Salaries.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tab_selCC.ResumeLayout(False)
        Me.tab_selCC.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.grp_CostCenters.ResumeLayout(False)
        Me.grp_CostCenters.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.dgv_CostCategoryCentres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Grp_BillWise.ResumeLayout(False)
        Me.Grp_BillWise.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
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
