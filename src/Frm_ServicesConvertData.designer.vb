Partial Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ServicesConvertData))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Txt_RoundOff = New System.Windows.Forms.TextBox()
        Me.Chk_RoundOff = New System.Windows.Forms.CheckBox()
        Me.Cbo_LedgerWiseNarration = New System.Windows.Forms.ComboBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Chk_Services_TotalMultipleTransInSigleRow = New System.Windows.Forms.CheckBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.RB_VoucherType = New System.Windows.Forms.RadioButton()
        Me.RB_VoucherType_Column = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.RB_Date = New System.Windows.Forms.RadioButton()
        Me.RB_Date_ColumnName = New System.Windows.Forms.RadioButton()
        Me.chk_RemoveUnwantedRows = New System.Windows.Forms.CheckBox()
        Me.cb_Narration = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_AdditionalLedgers_Cr = New System.Windows.Forms.CheckBox()
        Me.btn_SerJVCr_Add = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rb_MultipleCredit = New System.Windows.Forms.RadioButton()
        Me.rb_SingleCredit = New System.Windows.Forms.RadioButton()
        Me.cb_CrPartyName = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cb_CrAmt = New System.Windows.Forms.ComboBox()
        Me.grp_SelectMultipleDrDetails = New System.Windows.Forms.GroupBox()
        Me.chk_selectAllDr = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkl_AdditionalDetails = New System.Windows.Forms.CheckedListBox()
        Me.grp_SelectMultipleCrDetails = New System.Windows.Forms.GroupBox()
        Me.chk_SelectallMultipleCr = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkl_DrOrCr = New System.Windows.Forms.CheckedListBox()
        Me.txt_VchType = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_AdditionalLedgers_Dr = New System.Windows.Forms.CheckBox()
        Me.cb_DrPartyName = New System.Windows.Forms.ComboBox()
        Me.btn_SerJVDr_Add = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rb_MultipleDebit = New System.Windows.Forms.RadioButton()
        Me.rb_SingleDebit = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cb_DrAmt = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_VchNumber = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cb_SelectJVDate = New System.Windows.Forms.ComboBox()
        Me.DTP_Date_Column_Value = New System.Windows.Forms.DateTimePicker()
        Me.Cbo_Conect2TallyVchType = New System.Windows.Forms.ComboBox()
        Me.cb_vchType = New System.Windows.Forms.ComboBox()
        Me.grp_BankDetails = New System.Windows.Forms.GroupBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chk_LoadTallyData = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_CompanyName = New System.Windows.Forms.TextBox()
        Me.cb_CompanyName = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.grp_BrowseData = New System.Windows.Forms.GroupBox()
        Me.Rb_CreditNote = New System.Windows.Forms.RadioButton()
        Me.Rb_DebitNote = New System.Windows.Forms.RadioButton()
        Me.Rb_ServiceJV_SingleRow = New System.Windows.Forms.RadioButton()
        Me.btn_BrowsePath = New System.Windows.Forms.Button()
        Me.txt_BrowsePath = New System.Windows.Forms.TextBox()
        Me.Rb_ServiceJV_General = New System.Windows.Forms.RadioButton()
        Me.cb_worksheets = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cb_selectConfigSettings = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RB_Multiple = New System.Windows.Forms.RadioButton()
        Me.rb_ImportBankStatement = New System.Windows.Forms.RadioButton()
        Me.rb_Activesheet = New System.Windows.Forms.RadioButton()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chk_InventoriesDetails = New System.Windows.Forms.CheckBox()
        Me.chk_BillWiseDetails = New System.Windows.Forms.CheckBox()
        Me.chk_SelectCostCentres = New System.Windows.Forms.CheckBox()
        Me.Grp_Inventory = New System.Windows.Forms.GroupBox()
        Me.cb_Godown = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.cb_LedgerItem = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.cb_Rate = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.cb_Qty = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.cb_UOM = New System.Windows.Forms.ComboBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.cb_ItemName = New System.Windows.Forms.ComboBox()
        Me.Label68 = New System.Windows.Forms.Label()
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
        Me.Grp_CostCentres = New System.Windows.Forms.GroupBox()
        Me.Cbo_CC_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Chk_Dr_Amt_as_CC_DR = New System.Windows.Forms.CheckBox()
        Me.cb_CCCredit = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cb_CostCentre = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cb_CCDebit = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cb_Category = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cb_PlaceOfSupply = New System.Windows.Forms.ComboBox()
        Me.cb_Address1 = New System.Windows.Forms.ComboBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cb_Country = New System.Windows.Forms.ComboBox()
        Me.cb_StateName = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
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
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.cb_BillDueDate = New System.Windows.Forms.ComboBox()
        Me.cb_PurchaseInvoiceNo = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lbl_BillDueDate = New System.Windows.Forms.Label()
        Me.cb_PartyLedgerName = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cb_ValueDate = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.cb_InstNo = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cb_EnteredBy = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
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
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerWiseNarration = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.CostCategory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostCentre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CCDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CCCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillRefName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BWDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BWCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillCreditPeriod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UOM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Godown = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Statistics = New System.Windows.Forms.TabPage()
        Me.dgv_Statistics = New System.Windows.Forms.DataGridView()
        Me.Col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_DeleteUnwantedRows = New System.Windows.Forms.Button()
        Me.btn_ExportToExcel = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btn_FillData = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_FormView = New System.Windows.Forms.Button()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_saveConfiguration = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grp_SelectMultipleDrDetails.SuspendLayout()
        Me.grp_SelectMultipleCrDetails.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grp_BankDetails.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grp_BrowseData.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Grp_Inventory.SuspendLayout()
        Me.Grp_BillWise.SuspendLayout()
        Me.Grp_CostCentres.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1043, 783)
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
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 89.65987!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.34014!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(1035, 729)
        Me.TableLayoutPanel6.TabIndex = 5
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1027, 645)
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
        Me.Input.Size = New System.Drawing.Size(1019, 611)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Select"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox4, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.grp_BankDetails, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 57.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(1011, 603)
        Me.TableLayoutPanel4.TabIndex = 56
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Txt_RoundOff)
        Me.GroupBox4.Controls.Add(Me.Chk_RoundOff)
        Me.GroupBox4.Controls.Add(Me.Cbo_LedgerWiseNarration)
        Me.GroupBox4.Controls.Add(Me.Label77)
        Me.GroupBox4.Controls.Add(Me.Chk_Services_TotalMultipleTransInSigleRow)
        Me.GroupBox4.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox4.Controls.Add(Me.GroupBox16)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.GroupBox15)
        Me.GroupBox4.Controls.Add(Me.chk_RemoveUnwantedRows)
        Me.GroupBox4.Controls.Add(Me.cb_Narration)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.GroupBox2)
        Me.GroupBox4.Controls.Add(Me.grp_SelectMultipleDrDetails)
        Me.GroupBox4.Controls.Add(Me.grp_SelectMultipleCrDetails)
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.cb_VchNumber)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.cb_SelectJVDate)
        Me.GroupBox4.Controls.Add(Me.DTP_Date_Column_Value)
        Me.GroupBox4.Controls.Add(Me.Cbo_Conect2TallyVchType)
        Me.GroupBox4.Controls.Add(Me.cb_vchType)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 174)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(996, 423)
        Me.GroupBox4.TabIndex = 55
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select Fields :"
        '
        'Txt_RoundOff
        '
        Me.Txt_RoundOff.Enabled = False
        Me.Txt_RoundOff.Location = New System.Drawing.Point(632, 395)
        Me.Txt_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_RoundOff.Name = "Txt_RoundOff"
        Me.Txt_RoundOff.Size = New System.Drawing.Size(39, 22)
        Me.Txt_RoundOff.TabIndex = 116
        '
        'Chk_RoundOff
        '
        Me.Chk_RoundOff.AutoSize = True
        Me.Chk_RoundOff.Location = New System.Drawing.Point(529, 398)
        Me.Chk_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RoundOff.Name = "Chk_RoundOff"
        Me.Chk_RoundOff.Size = New System.Drawing.Size(86, 20)
        Me.Chk_RoundOff.TabIndex = 115
        Me.Chk_RoundOff.Text = "Round off"
        Me.Chk_RoundOff.UseVisualStyleBackColor = True
        '
        'Cbo_LedgerWiseNarration
        '
        Me.Cbo_LedgerWiseNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerWiseNarration.FormattingEnabled = True
        Me.Cbo_LedgerWiseNarration.Location = New System.Drawing.Point(663, 129)
        Me.Cbo_LedgerWiseNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerWiseNarration.Name = "Cbo_LedgerWiseNarration"
        Me.Cbo_LedgerWiseNarration.Size = New System.Drawing.Size(277, 24)
        Me.Cbo_LedgerWiseNarration.TabIndex = 114
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(495, 133)
        Me.Label77.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(144, 16)
        Me.Label77.TabIndex = 113
        Me.Label77.Text = "Ledgerwise Narration : "
        '
        'Chk_Services_TotalMultipleTransInSigleRow
        '
        Me.Chk_Services_TotalMultipleTransInSigleRow.AutoSize = True
        Me.Chk_Services_TotalMultipleTransInSigleRow.Location = New System.Drawing.Point(252, 398)
        Me.Chk_Services_TotalMultipleTransInSigleRow.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Services_TotalMultipleTransInSigleRow.Name = "Chk_Services_TotalMultipleTransInSigleRow"
        Me.Chk_Services_TotalMultipleTransInSigleRow.Size = New System.Drawing.Size(235, 20)
        Me.Chk_Services_TotalMultipleTransInSigleRow.TabIndex = 110
        Me.Chk_Services_TotalMultipleTransInSigleRow.Text = "Total Multiple Trans In a Sigle Row"
        Me.Chk_Services_TotalMultipleTransInSigleRow.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(57, 59)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(39, 22)
        Me.DateTimePicker1.TabIndex = 89
        Me.DateTimePicker1.Visible = False
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.RB_VoucherType)
        Me.GroupBox16.Controls.Add(Me.RB_VoucherType_Column)
        Me.GroupBox16.Location = New System.Drawing.Point(533, 10)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox16.Size = New System.Drawing.Size(412, 49)
        Me.GroupBox16.TabIndex = 104
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Select Voucher Type Option : "
        '
        'RB_VoucherType
        '
        Me.RB_VoucherType.AutoSize = True
        Me.RB_VoucherType.Location = New System.Drawing.Point(245, 22)
        Me.RB_VoucherType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_VoucherType.Name = "RB_VoucherType"
        Me.RB_VoucherType.Size = New System.Drawing.Size(113, 20)
        Me.RB_VoucherType.TabIndex = 90
        Me.RB_VoucherType.Text = "Voucher Type"
        Me.RB_VoucherType.UseVisualStyleBackColor = True
        '
        'RB_VoucherType_Column
        '
        Me.RB_VoucherType_Column.AutoSize = True
        Me.RB_VoucherType_Column.Location = New System.Drawing.Point(59, 22)
        Me.RB_VoucherType_Column.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_VoucherType_Column.Name = "RB_VoucherType_Column"
        Me.RB_VoucherType_Column.Size = New System.Drawing.Size(161, 20)
        Me.RB_VoucherType_Column.TabIndex = 91
        Me.RB_VoucherType_Column.Text = "Voucher Type Column"
        Me.RB_VoucherType_Column.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 94)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Select Worksheet :"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.RB_Date)
        Me.GroupBox15.Controls.Add(Me.RB_Date_ColumnName)
        Me.GroupBox15.Location = New System.Drawing.Point(155, 22)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Size = New System.Drawing.Size(329, 62)
        Me.GroupBox15.TabIndex = 102
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Select Date Option : "
        '
        'RB_Date
        '
        Me.RB_Date.AutoSize = True
        Me.RB_Date.Location = New System.Drawing.Point(189, 22)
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
        Me.RB_Date_ColumnName.Location = New System.Drawing.Point(37, 22)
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
        Me.chk_RemoveUnwantedRows.Location = New System.Drawing.Point(9, 398)
        Me.chk_RemoveUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_RemoveUnwantedRows.Name = "chk_RemoveUnwantedRows"
        Me.chk_RemoveUnwantedRows.Size = New System.Drawing.Size(202, 20)
        Me.chk_RemoveUnwantedRows.TabIndex = 88
        Me.chk_RemoveUnwantedRows.Text = "Remove Empty/Invalid Rows"
        Me.chk_RemoveUnwantedRows.UseVisualStyleBackColor = True
        '
        'cb_Narration
        '
        Me.cb_Narration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Narration.FormattingEnabled = True
        Me.cb_Narration.Location = New System.Drawing.Point(663, 97)
        Me.cb_Narration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Narration.Name = "cb_Narration"
        Me.cb_Narration.Size = New System.Drawing.Size(277, 24)
        Me.cb_Narration.TabIndex = 86
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(571, 101)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(71, 16)
        Me.Label18.TabIndex = 85
        Me.Label18.Text = "Narration : "
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(53, 31)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 84
        Me.Label12.Text = "STEP 3:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(540, 70)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 16)
        Me.Label6.TabIndex = 81
        Me.Label6.Text = "Voucher Type :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_AdditionalLedgers_Cr)
        Me.GroupBox2.Controls.Add(Me.btn_SerJVCr_Add)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.rb_MultipleCredit)
        Me.GroupBox2.Controls.Add(Me.rb_SingleCredit)
        Me.GroupBox2.Controls.Add(Me.cb_CrPartyName)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.cb_CrAmt)
        Me.GroupBox2.Location = New System.Drawing.Point(517, 162)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(447, 121)
        Me.GroupBox2.TabIndex = 80
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Enter/Select Credit Details :"
        '
        'Chk_AdditionalLedgers_Cr
        '
        Me.Chk_AdditionalLedgers_Cr.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Chk_AdditionalLedgers_Cr.AutoSize = True
        Me.Chk_AdditionalLedgers_Cr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Chk_AdditionalLedgers_Cr.Location = New System.Drawing.Point(290, 22)
        Me.Chk_AdditionalLedgers_Cr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AdditionalLedgers_Cr.Name = "Chk_AdditionalLedgers_Cr"
        Me.Chk_AdditionalLedgers_Cr.Size = New System.Drawing.Size(148, 21)
        Me.Chk_AdditionalLedgers_Cr.TabIndex = 98
        Me.Chk_AdditionalLedgers_Cr.Text = "Additional Ledgers"
        Me.Chk_AdditionalLedgers_Cr.UseVisualStyleBackColor = True
        Me.Chk_AdditionalLedgers_Cr.Visible = False
        '
        'btn_SerJVCr_Add
        '
        Me.btn_SerJVCr_Add.Location = New System.Drawing.Point(320, 17)
        Me.btn_SerJVCr_Add.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_SerJVCr_Add.Name = "btn_SerJVCr_Add"
        Me.btn_SerJVCr_Add.Size = New System.Drawing.Size(100, 28)
        Me.btn_SerJVCr_Add.TabIndex = 87
        Me.btn_SerJVCr_Add.Text = "Add"
        Me.btn_SerJVCr_Add.UseVisualStyleBackColor = True
        Me.btn_SerJVCr_Add.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(8, 23)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 16)
        Me.Label14.TabIndex = 86
        Me.Label14.Text = "STEP 5:"
        '
        'rb_MultipleCredit
        '
        Me.rb_MultipleCredit.AutoSize = True
        Me.rb_MultipleCredit.Location = New System.Drawing.Point(184, 22)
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
        Me.rb_SingleCredit.Location = New System.Drawing.Point(104, 21)
        Me.rb_SingleCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleCredit.Name = "rb_SingleCredit"
        Me.rb_SingleCredit.Size = New System.Drawing.Size(66, 20)
        Me.rb_SingleCredit.TabIndex = 54
        Me.rb_SingleCredit.TabStop = True
        Me.rb_SingleCredit.Text = "Single"
        Me.rb_SingleCredit.UseVisualStyleBackColor = True
        '
        'cb_CrPartyName
        '
        Me.cb_CrPartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrPartyName.FormattingEnabled = True
        Me.cb_CrPartyName.Location = New System.Drawing.Point(141, 54)
        Me.cb_CrPartyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CrPartyName.Name = "cb_CrPartyName"
        Me.cb_CrPartyName.Size = New System.Drawing.Size(277, 24)
        Me.cb_CrPartyName.TabIndex = 53
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(39, 54)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 16)
        Me.Label7.TabIndex = 52
        Me.Label7.Text = "Ledger Name : "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(64, 91)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 16)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Amount : "
        '
        'cb_CrAmt
        '
        Me.cb_CrAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrAmt.FormattingEnabled = True
        Me.cb_CrAmt.Location = New System.Drawing.Point(141, 87)
        Me.cb_CrAmt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CrAmt.Name = "cb_CrAmt"
        Me.cb_CrAmt.Size = New System.Drawing.Size(277, 24)
        Me.cb_CrAmt.TabIndex = 49
        '
        'grp_SelectMultipleDrDetails
        '
        Me.grp_SelectMultipleDrDetails.Controls.Add(Me.chk_selectAllDr)
        Me.grp_SelectMultipleDrDetails.Controls.Add(Me.Label15)
        Me.grp_SelectMultipleDrDetails.Controls.Add(Me.chkl_AdditionalDetails)
        Me.grp_SelectMultipleDrDetails.Location = New System.Drawing.Point(47, 274)
        Me.grp_SelectMultipleDrDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_SelectMultipleDrDetails.Name = "grp_SelectMultipleDrDetails"
        Me.grp_SelectMultipleDrDetails.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_SelectMultipleDrDetails.Size = New System.Drawing.Size(437, 117)
        Me.grp_SelectMultipleDrDetails.TabIndex = 79
        Me.grp_SelectMultipleDrDetails.TabStop = False
        Me.grp_SelectMultipleDrDetails.Text = "Select Multiple Dr Details :"
        Me.grp_SelectMultipleDrDetails.Visible = False
        '
        'chk_selectAllDr
        '
        Me.chk_selectAllDr.AutoSize = True
        Me.chk_selectAllDr.Location = New System.Drawing.Point(11, 81)
        Me.chk_selectAllDr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_selectAllDr.Name = "chk_selectAllDr"
        Me.chk_selectAllDr.Size = New System.Drawing.Size(85, 20)
        Me.chk_selectAllDr.TabIndex = 90
        Me.chk_selectAllDr.Text = "Select All"
        Me.chk_selectAllDr.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.Location = New System.Drawing.Point(7, 37)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(86, 16)
        Me.Label15.TabIndex = 87
        Me.Label15.Text = "CUSTOMISE"
        '
        'chkl_AdditionalDetails
        '
        Me.chkl_AdditionalDetails.CheckOnClick = True
        Me.chkl_AdditionalDetails.FormattingEnabled = True
        Me.chkl_AdditionalDetails.Location = New System.Drawing.Point(112, 23)
        Me.chkl_AdditionalDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_AdditionalDetails.Name = "chkl_AdditionalDetails"
        Me.chkl_AdditionalDetails.Size = New System.Drawing.Size(313, 72)
        Me.chkl_AdditionalDetails.TabIndex = 1
        '
        'grp_SelectMultipleCrDetails
        '
        Me.grp_SelectMultipleCrDetails.Controls.Add(Me.chk_SelectallMultipleCr)
        Me.grp_SelectMultipleCrDetails.Controls.Add(Me.Label16)
        Me.grp_SelectMultipleCrDetails.Controls.Add(Me.chkl_DrOrCr)
        Me.grp_SelectMultipleCrDetails.Controls.Add(Me.txt_VchType)
        Me.grp_SelectMultipleCrDetails.Location = New System.Drawing.Point(517, 287)
        Me.grp_SelectMultipleCrDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_SelectMultipleCrDetails.Name = "grp_SelectMultipleCrDetails"
        Me.grp_SelectMultipleCrDetails.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_SelectMultipleCrDetails.Size = New System.Drawing.Size(447, 108)
        Me.grp_SelectMultipleCrDetails.TabIndex = 78
        Me.grp_SelectMultipleCrDetails.TabStop = False
        Me.grp_SelectMultipleCrDetails.Text = "Select Multiple Cr Details :"
        '
        'chk_SelectallMultipleCr
        '
        Me.chk_SelectallMultipleCr.AutoSize = True
        Me.chk_SelectallMultipleCr.Location = New System.Drawing.Point(331, 130)
        Me.chk_SelectallMultipleCr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_SelectallMultipleCr.Name = "chk_SelectallMultipleCr"
        Me.chk_SelectallMultipleCr.Size = New System.Drawing.Size(85, 20)
        Me.chk_SelectallMultipleCr.TabIndex = 89
        Me.chk_SelectallMultipleCr.Text = "Select All"
        Me.chk_SelectallMultipleCr.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Blue
        Me.Label16.Location = New System.Drawing.Point(8, 38)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(86, 16)
        Me.Label16.TabIndex = 88
        Me.Label16.Text = "CUSTOMISE"
        '
        'chkl_DrOrCr
        '
        Me.chkl_DrOrCr.CheckOnClick = True
        Me.chkl_DrOrCr.FormattingEnabled = True
        Me.chkl_DrOrCr.Location = New System.Drawing.Point(113, 23)
        Me.chkl_DrOrCr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_DrOrCr.Name = "chkl_DrOrCr"
        Me.chkl_DrOrCr.Size = New System.Drawing.Size(313, 72)
        Me.chkl_DrOrCr.TabIndex = 0
        '
        'txt_VchType
        '
        Me.txt_VchType.Location = New System.Drawing.Point(24, 78)
        Me.txt_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_VchType.Name = "txt_VchType"
        Me.txt_VchType.Size = New System.Drawing.Size(76, 22)
        Me.txt_VchType.TabIndex = 83
        Me.txt_VchType.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_AdditionalLedgers_Dr)
        Me.GroupBox1.Controls.Add(Me.cb_DrPartyName)
        Me.GroupBox1.Controls.Add(Me.btn_SerJVDr_Add)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.rb_MultipleDebit)
        Me.GroupBox1.Controls.Add(Me.rb_SingleDebit)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cb_DrAmt)
        Me.GroupBox1.Location = New System.Drawing.Point(45, 150)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(439, 121)
        Me.GroupBox1.TabIndex = 77
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enter/Select Debit Details :"
        '
        'Chk_AdditionalLedgers_Dr
        '
        Me.Chk_AdditionalLedgers_Dr.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Chk_AdditionalLedgers_Dr.AutoSize = True
        Me.Chk_AdditionalLedgers_Dr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Chk_AdditionalLedgers_Dr.Location = New System.Drawing.Point(286, 21)
        Me.Chk_AdditionalLedgers_Dr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AdditionalLedgers_Dr.Name = "Chk_AdditionalLedgers_Dr"
        Me.Chk_AdditionalLedgers_Dr.Size = New System.Drawing.Size(148, 21)
        Me.Chk_AdditionalLedgers_Dr.TabIndex = 97
        Me.Chk_AdditionalLedgers_Dr.Text = "Additional Ledgers"
        Me.Chk_AdditionalLedgers_Dr.UseVisualStyleBackColor = True
        Me.Chk_AdditionalLedgers_Dr.Visible = False
        '
        'cb_DrPartyName
        '
        Me.cb_DrPartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DrPartyName.FormattingEnabled = True
        Me.cb_DrPartyName.Location = New System.Drawing.Point(141, 54)
        Me.cb_DrPartyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DrPartyName.Name = "cb_DrPartyName"
        Me.cb_DrPartyName.Size = New System.Drawing.Size(277, 24)
        Me.cb_DrPartyName.TabIndex = 53
        '
        'btn_SerJVDr_Add
        '
        Me.btn_SerJVDr_Add.Location = New System.Drawing.Point(320, 17)
        Me.btn_SerJVDr_Add.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_SerJVDr_Add.Name = "btn_SerJVDr_Add"
        Me.btn_SerJVDr_Add.Size = New System.Drawing.Size(100, 28)
        Me.btn_SerJVDr_Add.TabIndex = 86
        Me.btn_SerJVDr_Add.Text = "Add"
        Me.btn_SerJVDr_Add.UseVisualStyleBackColor = True
        Me.btn_SerJVDr_Add.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(8, 23)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 85
        Me.Label13.Text = "STEP 4:"
        '
        'rb_MultipleDebit
        '
        Me.rb_MultipleDebit.AutoSize = True
        Me.rb_MultipleDebit.Location = New System.Drawing.Point(184, 21)
        Me.rb_MultipleDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_MultipleDebit.Name = "rb_MultipleDebit"
        Me.rb_MultipleDebit.Size = New System.Drawing.Size(74, 20)
        Me.rb_MultipleDebit.TabIndex = 55
        Me.rb_MultipleDebit.TabStop = True
        Me.rb_MultipleDebit.Text = "Multiple"
        Me.rb_MultipleDebit.UseVisualStyleBackColor = True
        '
        'rb_SingleDebit
        '
        Me.rb_SingleDebit.AutoSize = True
        Me.rb_SingleDebit.Checked = True
        Me.rb_SingleDebit.Location = New System.Drawing.Point(107, 21)
        Me.rb_SingleDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleDebit.Name = "rb_SingleDebit"
        Me.rb_SingleDebit.Size = New System.Drawing.Size(66, 20)
        Me.rb_SingleDebit.TabIndex = 54
        Me.rb_SingleDebit.TabStop = True
        Me.rb_SingleDebit.Text = "Single"
        Me.rb_SingleDebit.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(39, 54)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 16)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Ledger Name : "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(64, 91)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 16)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Amount : "
        '
        'cb_DrAmt
        '
        Me.cb_DrAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DrAmt.FormattingEnabled = True
        Me.cb_DrAmt.Location = New System.Drawing.Point(141, 87)
        Me.cb_DrAmt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DrAmt.Name = "cb_DrAmt"
        Me.cb_DrAmt.Size = New System.Drawing.Size(277, 24)
        Me.cb_DrAmt.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(145, 94)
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
        Me.cb_VchNumber.Location = New System.Drawing.Point(204, 123)
        Me.cb_VchNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VchNumber.Name = "cb_VchNumber"
        Me.cb_VchNumber.Size = New System.Drawing.Size(277, 24)
        Me.cb_VchNumber.TabIndex = 51
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(100, 126)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 16)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Voucher No : "
        '
        'cb_SelectJVDate
        '
        Me.cb_SelectJVDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectJVDate.FormattingEnabled = True
        Me.cb_SelectJVDate.Location = New System.Drawing.Point(203, 92)
        Me.cb_SelectJVDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SelectJVDate.Name = "cb_SelectJVDate"
        Me.cb_SelectJVDate.Size = New System.Drawing.Size(277, 24)
        Me.cb_SelectJVDate.TabIndex = 47
        '
        'DTP_Date_Column_Value
        '
        Me.DTP_Date_Column_Value.Location = New System.Drawing.Point(203, 92)
        Me.DTP_Date_Column_Value.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DTP_Date_Column_Value.Name = "DTP_Date_Column_Value"
        Me.DTP_Date_Column_Value.Size = New System.Drawing.Size(279, 22)
        Me.DTP_Date_Column_Value.TabIndex = 103
        Me.DTP_Date_Column_Value.Visible = False
        '
        'Cbo_Conect2TallyVchType
        '
        Me.Cbo_Conect2TallyVchType.FormattingEnabled = True
        Me.Cbo_Conect2TallyVchType.Location = New System.Drawing.Point(663, 65)
        Me.Cbo_Conect2TallyVchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_Conect2TallyVchType.Name = "Cbo_Conect2TallyVchType"
        Me.Cbo_Conect2TallyVchType.Size = New System.Drawing.Size(277, 24)
        Me.Cbo_Conect2TallyVchType.TabIndex = 111
        '
        'cb_vchType
        '
        Me.cb_vchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_vchType.FormattingEnabled = True
        Me.cb_vchType.Items.AddRange(New Object() {"Journal", "Receipt", "Payment"})
        Me.cb_vchType.Location = New System.Drawing.Point(663, 66)
        Me.cb_vchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_vchType.Name = "cb_vchType"
        Me.cb_vchType.Size = New System.Drawing.Size(277, 24)
        Me.cb_vchType.TabIndex = 82
        '
        'grp_BankDetails
        '
        Me.grp_BankDetails.Controls.Add(Me.Label84)
        Me.grp_BankDetails.Controls.Add(Me.Chk_ISOptional)
        Me.grp_BankDetails.Controls.Add(Me.Label11)
        Me.grp_BankDetails.Controls.Add(Me.chk_LoadTallyData)
        Me.grp_BankDetails.Controls.Add(Me.Label1)
        Me.grp_BankDetails.Controls.Add(Me.txt_CompanyName)
        Me.grp_BankDetails.Controls.Add(Me.cb_CompanyName)
        Me.grp_BankDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_BankDetails.Location = New System.Drawing.Point(4, 117)
        Me.grp_BankDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BankDetails.Name = "grp_BankDetails"
        Me.grp_BankDetails.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BankDetails.Size = New System.Drawing.Size(1003, 48)
        Me.grp_BankDetails.TabIndex = 56
        Me.grp_BankDetails.TabStop = False
        Me.grp_BankDetails.Text = "Select Company Details :"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.ForeColor = System.Drawing.Color.Blue
        Me.Label84.Location = New System.Drawing.Point(605, 27)
        Me.Label84.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(65, 16)
        Me.Label84.TabIndex = 86
        Me.Label84.Text = "(Optional)"
        '
        'Chk_ISOptional
        '
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(773, 17)
        Me.Chk_ISOptional.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(132, 20)
        Me.Chk_ISOptional.TabIndex = 85
        Me.Chk_ISOptional.Text = "Optional Voucher"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(15, 27)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 55
        Me.Label11.Text = "STEP 2:"
        '
        'chk_LoadTallyData
        '
        Me.chk_LoadTallyData.AutoSize = True
        Me.chk_LoadTallyData.Location = New System.Drawing.Point(585, 11)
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
        Me.Label1.Location = New System.Drawing.Point(137, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Company Name : "
        '
        'txt_CompanyName
        '
        Me.txt_CompanyName.Location = New System.Drawing.Point(269, 15)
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
        Me.cb_CompanyName.Location = New System.Drawing.Point(269, 15)
        Me.cb_CompanyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CompanyName.Name = "cb_CompanyName"
        Me.cb_CompanyName.Size = New System.Drawing.Size(293, 24)
        Me.cb_CompanyName.TabIndex = 45
        Me.cb_CompanyName.Visible = False
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 569.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 341.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.grp_BrowseData, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(1003, 105)
        Me.TableLayoutPanel5.TabIndex = 50
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(81, 97)
        Me.Panel1.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(11, 30)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "STEP 1:"
        '
        'grp_BrowseData
        '
        Me.grp_BrowseData.Controls.Add(Me.Rb_CreditNote)
        Me.grp_BrowseData.Controls.Add(Me.Rb_DebitNote)
        Me.grp_BrowseData.Controls.Add(Me.Rb_ServiceJV_SingleRow)
        Me.grp_BrowseData.Controls.Add(Me.btn_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.txt_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.Rb_ServiceJV_General)
        Me.grp_BrowseData.Controls.Add(Me.cb_worksheets)
        Me.grp_BrowseData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_BrowseData.Location = New System.Drawing.Point(666, 4)
        Me.grp_BrowseData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BrowseData.Name = "grp_BrowseData"
        Me.grp_BrowseData.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_BrowseData.Size = New System.Drawing.Size(333, 97)
        Me.grp_BrowseData.TabIndex = 43
        Me.grp_BrowseData.TabStop = False
        Me.grp_BrowseData.Text = "Select Type:"
        '
        'Rb_CreditNote
        '
        Me.Rb_CreditNote.AutoSize = True
        Me.Rb_CreditNote.Location = New System.Drawing.Point(201, 63)
        Me.Rb_CreditNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CreditNote.Name = "Rb_CreditNote"
        Me.Rb_CreditNote.Size = New System.Drawing.Size(95, 20)
        Me.Rb_CreditNote.TabIndex = 6
        Me.Rb_CreditNote.TabStop = True
        Me.Rb_CreditNote.Text = "Credit Note"
        Me.Rb_CreditNote.UseVisualStyleBackColor = True
        '
        'Rb_DebitNote
        '
        Me.Rb_DebitNote.AutoSize = True
        Me.Rb_DebitNote.Location = New System.Drawing.Point(201, 28)
        Me.Rb_DebitNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DebitNote.Name = "Rb_DebitNote"
        Me.Rb_DebitNote.Size = New System.Drawing.Size(92, 20)
        Me.Rb_DebitNote.TabIndex = 5
        Me.Rb_DebitNote.TabStop = True
        Me.Rb_DebitNote.Text = "Debit Note"
        Me.Rb_DebitNote.UseVisualStyleBackColor = True
        '
        'Rb_ServiceJV_SingleRow
        '
        Me.Rb_ServiceJV_SingleRow.AutoSize = True
        Me.Rb_ServiceJV_SingleRow.Location = New System.Drawing.Point(31, 63)
        Me.Rb_ServiceJV_SingleRow.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_ServiceJV_SingleRow.Name = "Rb_ServiceJV_SingleRow"
        Me.Rb_ServiceJV_SingleRow.Size = New System.Drawing.Size(138, 20)
        Me.Rb_ServiceJV_SingleRow.TabIndex = 4
        Me.Rb_ServiceJV_SingleRow.Text = "Dr/Cr (Single Row)"
        Me.Rb_ServiceJV_SingleRow.UseVisualStyleBackColor = True
        '
        'btn_BrowsePath
        '
        Me.btn_BrowsePath.Location = New System.Drawing.Point(365, 20)
        Me.btn_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_BrowsePath.Name = "btn_BrowsePath"
        Me.btn_BrowsePath.Size = New System.Drawing.Size(36, 28)
        Me.btn_BrowsePath.TabIndex = 1
        Me.btn_BrowsePath.Text = "Browse"
        Me.btn_BrowsePath.UseVisualStyleBackColor = True
        '
        'txt_BrowsePath
        '
        Me.txt_BrowsePath.Location = New System.Drawing.Point(344, 21)
        Me.txt_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_BrowsePath.Name = "txt_BrowsePath"
        Me.txt_BrowsePath.ReadOnly = True
        Me.txt_BrowsePath.Size = New System.Drawing.Size(12, 22)
        Me.txt_BrowsePath.TabIndex = 2
        '
        'Rb_ServiceJV_General
        '
        Me.Rb_ServiceJV_General.AutoSize = True
        Me.Rb_ServiceJV_General.Checked = True
        Me.Rb_ServiceJV_General.Location = New System.Drawing.Point(29, 28)
        Me.Rb_ServiceJV_General.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_ServiceJV_General.Name = "Rb_ServiceJV_General"
        Me.Rb_ServiceJV_General.Size = New System.Drawing.Size(63, 20)
        Me.Rb_ServiceJV_General.TabIndex = 3
        Me.Rb_ServiceJV_General.TabStop = True
        Me.Rb_ServiceJV_General.Text = "Gn/Jv"
        Me.Rb_ServiceJV_General.UseVisualStyleBackColor = True
        '
        'cb_worksheets
        '
        Me.cb_worksheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_worksheets.FormattingEnabled = True
        Me.cb_worksheets.Location = New System.Drawing.Point(365, 55)
        Me.cb_worksheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_worksheets.Name = "cb_worksheets"
        Me.cb_worksheets.Size = New System.Drawing.Size(33, 24)
        Me.cb_worksheets.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(97, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(561, 97)
        Me.Panel2.TabIndex = 44
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.cb_selectConfigSettings)
        Me.GroupBox5.Location = New System.Drawing.Point(287, 6)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(261, 89)
        Me.GroupBox5.TabIndex = 43
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select Configuration :"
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
        Me.GroupBox3.Location = New System.Drawing.Point(9, 4)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(269, 91)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Services Data:"
        '
        'RB_Multiple
        '
        Me.RB_Multiple.AutoSize = True
        Me.RB_Multiple.Location = New System.Drawing.Point(9, 55)
        Me.RB_Multiple.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_Multiple.Name = "RB_Multiple"
        Me.RB_Multiple.Size = New System.Drawing.Size(74, 20)
        Me.RB_Multiple.TabIndex = 5
        Me.RB_Multiple.TabStop = True
        Me.RB_Multiple.Text = "Multiple"
        Me.RB_Multiple.UseVisualStyleBackColor = True
        '
        'rb_ImportBankStatement
        '
        Me.rb_ImportBankStatement.AutoSize = True
        Me.rb_ImportBankStatement.Location = New System.Drawing.Point(189, 23)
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
        Me.rb_Activesheet.Location = New System.Drawing.Point(9, 23)
        Me.rb_Activesheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Activesheet.Name = "rb_Activesheet"
        Me.rb_Activesheet.Size = New System.Drawing.Size(138, 20)
        Me.rb_Activesheet.TabIndex = 3
        Me.rb_Activesheet.Text = "Current Worksheet"
        Me.rb_Activesheet.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.chk_InventoriesDetails)
        Me.TabPage1.Controls.Add(Me.chk_BillWiseDetails)
        Me.TabPage1.Controls.Add(Me.chk_SelectCostCentres)
        Me.TabPage1.Controls.Add(Me.Grp_Inventory)
        Me.TabPage1.Controls.Add(Me.Grp_BillWise)
        Me.TabPage1.Controls.Add(Me.Grp_CostCentres)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(1019, 612)
        Me.TabPage1.TabIndex = 4
        Me.TabPage1.Text = "Additional Details"
        '
        'chk_InventoriesDetails
        '
        Me.chk_InventoriesDetails.AutoSize = True
        Me.chk_InventoriesDetails.Location = New System.Drawing.Point(757, 313)
        Me.chk_InventoriesDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_InventoriesDetails.Name = "chk_InventoriesDetails"
        Me.chk_InventoriesDetails.Size = New System.Drawing.Size(128, 20)
        Me.chk_InventoriesDetails.TabIndex = 71
        Me.chk_InventoriesDetails.Text = "Inventory Details"
        Me.chk_InventoriesDetails.UseVisualStyleBackColor = True
        '
        'chk_BillWiseDetails
        '
        Me.chk_BillWiseDetails.AutoSize = True
        Me.chk_BillWiseDetails.Location = New System.Drawing.Point(476, 313)
        Me.chk_BillWiseDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_BillWiseDetails.Name = "chk_BillWiseDetails"
        Me.chk_BillWiseDetails.Size = New System.Drawing.Size(126, 20)
        Me.chk_BillWiseDetails.TabIndex = 70
        Me.chk_BillWiseDetails.Text = "Bill Wise Details"
        Me.chk_BillWiseDetails.UseVisualStyleBackColor = True
        '
        'chk_SelectCostCentres
        '
        Me.chk_SelectCostCentres.AutoSize = True
        Me.chk_SelectCostCentres.Location = New System.Drawing.Point(184, 313)
        Me.chk_SelectCostCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_SelectCostCentres.Name = "chk_SelectCostCentres"
        Me.chk_SelectCostCentres.Size = New System.Drawing.Size(143, 20)
        Me.chk_SelectCostCentres.TabIndex = 69
        Me.chk_SelectCostCentres.Text = "Cost Centre Details"
        Me.chk_SelectCostCentres.UseVisualStyleBackColor = True
        '
        'Grp_Inventory
        '
        Me.Grp_Inventory.Controls.Add(Me.cb_Godown)
        Me.Grp_Inventory.Controls.Add(Me.Label55)
        Me.Grp_Inventory.Controls.Add(Me.cb_LedgerItem)
        Me.Grp_Inventory.Controls.Add(Me.Label56)
        Me.Grp_Inventory.Controls.Add(Me.cb_Rate)
        Me.Grp_Inventory.Controls.Add(Me.Label65)
        Me.Grp_Inventory.Controls.Add(Me.cb_Qty)
        Me.Grp_Inventory.Controls.Add(Me.Label66)
        Me.Grp_Inventory.Controls.Add(Me.cb_UOM)
        Me.Grp_Inventory.Controls.Add(Me.Label67)
        Me.Grp_Inventory.Controls.Add(Me.cb_ItemName)
        Me.Grp_Inventory.Controls.Add(Me.Label68)
        Me.Grp_Inventory.Location = New System.Drawing.Point(8, 518)
        Me.Grp_Inventory.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inventory.Name = "Grp_Inventory"
        Me.Grp_Inventory.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inventory.Size = New System.Drawing.Size(1000, 86)
        Me.Grp_Inventory.TabIndex = 68
        Me.Grp_Inventory.TabStop = False
        Me.Grp_Inventory.Text = "Inventory Fields :"
        Me.Grp_Inventory.Visible = False
        '
        'cb_Godown
        '
        Me.cb_Godown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Godown.FormattingEnabled = True
        Me.cb_Godown.Location = New System.Drawing.Point(779, 48)
        Me.cb_Godown.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Godown.Name = "cb_Godown"
        Me.cb_Godown.Size = New System.Drawing.Size(212, 24)
        Me.cb_Godown.TabIndex = 17
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(705, 52)
        Me.Label55.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(63, 16)
        Me.Label55.TabIndex = 16
        Me.Label55.Text = "Godown :"
        '
        'cb_LedgerItem
        '
        Me.cb_LedgerItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerItem.FormattingEnabled = True
        Me.cb_LedgerItem.Location = New System.Drawing.Point(779, 15)
        Me.cb_LedgerItem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LedgerItem.Name = "cb_LedgerItem"
        Me.cb_LedgerItem.Size = New System.Drawing.Size(212, 24)
        Me.cb_LedgerItem.TabIndex = 15
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(715, 18)
        Me.Label56.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(56, 16)
        Me.Label56.TabIndex = 14
        Me.Label56.Text = "Ledger :"
        '
        'cb_Rate
        '
        Me.cb_Rate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Rate.FormattingEnabled = True
        Me.cb_Rate.Location = New System.Drawing.Point(439, 48)
        Me.cb_Rate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Rate.Name = "cb_Rate"
        Me.cb_Rate.Size = New System.Drawing.Size(212, 24)
        Me.cb_Rate.TabIndex = 13
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(384, 52)
        Me.Label65.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(42, 16)
        Me.Label65.TabIndex = 12
        Me.Label65.Text = "Rate :"
        '
        'cb_Qty
        '
        Me.cb_Qty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Qty.FormattingEnabled = True
        Me.cb_Qty.Location = New System.Drawing.Point(128, 48)
        Me.cb_Qty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Qty.Name = "cb_Qty"
        Me.cb_Qty.Size = New System.Drawing.Size(212, 24)
        Me.cb_Qty.TabIndex = 11
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(51, 52)
        Me.Label66.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(61, 16)
        Me.Label66.TabIndex = 10
        Me.Label66.Text = "Quantity :"
        '
        'cb_UOM
        '
        Me.cb_UOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_UOM.FormattingEnabled = True
        Me.cb_UOM.Location = New System.Drawing.Point(439, 15)
        Me.cb_UOM.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_UOM.Name = "cb_UOM"
        Me.cb_UOM.Size = New System.Drawing.Size(211, 24)
        Me.cb_UOM.TabIndex = 9
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(381, 18)
        Me.Label67.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(44, 16)
        Me.Label67.TabIndex = 8
        Me.Label67.Text = "UOM :"
        '
        'cb_ItemName
        '
        Me.cb_ItemName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ItemName.FormattingEnabled = True
        Me.cb_ItemName.Location = New System.Drawing.Point(128, 15)
        Me.cb_ItemName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ItemName.Name = "cb_ItemName"
        Me.cb_ItemName.Size = New System.Drawing.Size(212, 24)
        Me.cb_ItemName.TabIndex = 7
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(36, 18)
        Me.Label68.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(78, 16)
        Me.Label68.TabIndex = 6
        Me.Label68.Text = "Item Name :"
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
        Me.Grp_BillWise.Location = New System.Drawing.Point(11, 428)
        Me.Grp_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Name = "Grp_BillWise"
        Me.Grp_BillWise.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Size = New System.Drawing.Size(997, 86)
        Me.Grp_BillWise.TabIndex = 67
        Me.Grp_BillWise.TabStop = False
        Me.Grp_BillWise.Text = "Bill Wise Fields :"
        Me.Grp_BillWise.Visible = False
        '
        'cb_CreditPeriod
        '
        Me.cb_CreditPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CreditPeriod.FormattingEnabled = True
        Me.cb_CreditPeriod.Location = New System.Drawing.Point(777, 17)
        Me.cb_CreditPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CreditPeriod.Name = "cb_CreditPeriod"
        Me.cb_CreditPeriod.Size = New System.Drawing.Size(212, 24)
        Me.cb_CreditPeriod.TabIndex = 15
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(673, 21)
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
        Me.cb_BWCredit.Location = New System.Drawing.Point(437, 50)
        Me.cb_BWCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWCredit.Name = "cb_BWCredit"
        Me.cb_BWCredit.Size = New System.Drawing.Size(211, 24)
        Me.cb_BWCredit.TabIndex = 13
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(355, 54)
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
        Me.cb_RefName.Location = New System.Drawing.Point(123, 50)
        Me.cb_RefName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_RefName.Name = "cb_RefName"
        Me.cb_RefName.Size = New System.Drawing.Size(212, 24)
        Me.cb_RefName.TabIndex = 11
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(32, 54)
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
        Me.cb_BWDebit.Location = New System.Drawing.Point(437, 17)
        Me.cb_BWDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWDebit.Name = "cb_BWDebit"
        Me.cb_BWDebit.Size = New System.Drawing.Size(211, 24)
        Me.cb_BWDebit.TabIndex = 9
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(357, 21)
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
        Me.cb_BillType.Location = New System.Drawing.Point(123, 17)
        Me.cb_BillType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillType.Name = "cb_BillType"
        Me.cb_BillType.Size = New System.Drawing.Size(212, 24)
        Me.cb_BillType.TabIndex = 7
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(47, 21)
        Me.Label64.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(66, 16)
        Me.Label64.TabIndex = 6
        Me.Label64.Text = "Bill Type :"
        '
        'Grp_CostCentres
        '
        Me.Grp_CostCentres.Controls.Add(Me.Cbo_CC_LedgerName)
        Me.Grp_CostCentres.Controls.Add(Me.Label22)
        Me.Grp_CostCentres.Controls.Add(Me.Chk_Dr_Amt_as_CC_DR)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CCCredit)
        Me.Grp_CostCentres.Controls.Add(Me.Label19)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CostCentre)
        Me.Grp_CostCentres.Controls.Add(Me.Label20)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CCDebit)
        Me.Grp_CostCentres.Controls.Add(Me.Label21)
        Me.Grp_CostCentres.Controls.Add(Me.cb_Category)
        Me.Grp_CostCentres.Controls.Add(Me.Label46)
        Me.Grp_CostCentres.Location = New System.Drawing.Point(11, 338)
        Me.Grp_CostCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentres.Name = "Grp_CostCentres"
        Me.Grp_CostCentres.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentres.Size = New System.Drawing.Size(997, 86)
        Me.Grp_CostCentres.TabIndex = 66
        Me.Grp_CostCentres.TabStop = False
        Me.Grp_CostCentres.Text = "Cost Centre Fields :"
        Me.Grp_CostCentres.Visible = False
        '
        'Cbo_CC_LedgerName
        '
        Me.Cbo_CC_LedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_CC_LedgerName.FormattingEnabled = True
        Me.Cbo_CC_LedgerName.Location = New System.Drawing.Point(776, 50)
        Me.Cbo_CC_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_CC_LedgerName.Name = "Cbo_CC_LedgerName"
        Me.Cbo_CC_LedgerName.Size = New System.Drawing.Size(212, 24)
        Me.Cbo_CC_LedgerName.TabIndex = 76
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(673, 54)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(77, 16)
        Me.Label22.TabIndex = 75
        Me.Label22.Text = "CC Ledger :"
        '
        'Chk_Dr_Amt_as_CC_DR
        '
        Me.Chk_Dr_Amt_as_CC_DR.AutoSize = True
        Me.Chk_Dr_Amt_as_CC_DR.Location = New System.Drawing.Point(677, 17)
        Me.Chk_Dr_Amt_as_CC_DR.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Dr_Amt_as_CC_DR.Name = "Chk_Dr_Amt_as_CC_DR"
        Me.Chk_Dr_Amt_as_CC_DR.Size = New System.Drawing.Size(204, 20)
        Me.Chk_Dr_Amt_as_CC_DR.TabIndex = 74
        Me.Chk_Dr_Amt_as_CC_DR.Text = "Add Dr Amount as a CC Debit"
        Me.Chk_Dr_Amt_as_CC_DR.UseVisualStyleBackColor = True
        '
        'cb_CCCredit
        '
        Me.cb_CCCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCCredit.FormattingEnabled = True
        Me.cb_CCCredit.Location = New System.Drawing.Point(436, 50)
        Me.cb_CCCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCCredit.Name = "cb_CCCredit"
        Me.cb_CCCredit.Size = New System.Drawing.Size(211, 24)
        Me.cb_CCCredit.TabIndex = 13
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(353, 54)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(69, 16)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "CC Credit :"
        '
        'cb_CostCentre
        '
        Me.cb_CostCentre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCentre.FormattingEnabled = True
        Me.cb_CostCentre.Location = New System.Drawing.Point(123, 50)
        Me.cb_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CostCentre.Name = "cb_CostCentre"
        Me.cb_CostCentre.Size = New System.Drawing.Size(212, 24)
        Me.cb_CostCentre.TabIndex = 11
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(27, 54)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(82, 16)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Cost Centre :"
        '
        'cb_CCDebit
        '
        Me.cb_CCDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCDebit.FormattingEnabled = True
        Me.cb_CCDebit.Location = New System.Drawing.Point(436, 17)
        Me.cb_CCDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCDebit.Name = "cb_CCDebit"
        Me.cb_CCDebit.Size = New System.Drawing.Size(211, 24)
        Me.cb_CCDebit.TabIndex = 9
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(356, 20)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(66, 16)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "CC Debit :"
        '
        'cb_Category
        '
        Me.cb_Category.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Category.FormattingEnabled = True
        Me.cb_Category.Location = New System.Drawing.Point(123, 17)
        Me.cb_Category.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Category.Name = "cb_Category"
        Me.cb_Category.Size = New System.Drawing.Size(212, 24)
        Me.cb_Category.TabIndex = 7
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(36, 21)
        Me.Label46.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(76, 16)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = "Catgegory :"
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
        Me.GroupBox7.Location = New System.Drawing.Point(3, 217)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(1005, 86)
        Me.GroupBox7.TabIndex = 65
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Location :"
        '
        'cb_PlaceOfSupply
        '
        Me.cb_PlaceOfSupply.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PlaceOfSupply.FormattingEnabled = True
        Me.cb_PlaceOfSupply.Location = New System.Drawing.Point(131, 16)
        Me.cb_PlaceOfSupply.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PlaceOfSupply.Name = "cb_PlaceOfSupply"
        Me.cb_PlaceOfSupply.Size = New System.Drawing.Size(211, 24)
        Me.cb_PlaceOfSupply.TabIndex = 53
        '
        'cb_Address1
        '
        Me.cb_Address1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address1.FormattingEnabled = True
        Me.cb_Address1.Location = New System.Drawing.Point(445, 16)
        Me.cb_Address1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Address1.Name = "cb_Address1"
        Me.cb_Address1.Size = New System.Drawing.Size(211, 24)
        Me.cb_Address1.TabIndex = 15
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(368, 20)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(64, 16)
        Me.Label54.TabIndex = 14
        Me.Label54.Text = "Address :"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(372, 53)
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
        Me.cb_Country.Location = New System.Drawing.Point(444, 49)
        Me.cb_Country.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Country.Name = "cb_Country"
        Me.cb_Country.Size = New System.Drawing.Size(211, 24)
        Me.cb_Country.TabIndex = 19
        '
        'cb_StateName
        '
        Me.cb_StateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_StateName.FormattingEnabled = True
        Me.cb_StateName.Location = New System.Drawing.Point(131, 49)
        Me.cb_StateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_StateName.Name = "cb_StateName"
        Me.cb_StateName.Size = New System.Drawing.Size(211, 24)
        Me.cb_StateName.TabIndex = 17
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(35, 53)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(81, 16)
        Me.Label58.TabIndex = 16
        Me.Label58.Text = "StateName :"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(7, 20)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(107, 16)
        Me.Label59.TabIndex = 20
        Me.Label59.Text = "Place of Supply :"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label48)
        Me.GroupBox6.Controls.Add(Me.Label49)
        Me.GroupBox6.Controls.Add(Me.cb_CSTNo)
        Me.GroupBox6.Controls.Add(Me.cb_GSTRegType)
        Me.GroupBox6.Controls.Add(Me.Label50)
        Me.GroupBox6.Controls.Add(Me.cb_Pan)
        Me.GroupBox6.Controls.Add(Me.Label52)
        Me.GroupBox6.Controls.Add(Me.cb_GSTIN)
        Me.GroupBox6.Controls.Add(Me.Label53)
        Me.GroupBox6.Controls.Add(Me.cb_VatTinNo)
        Me.GroupBox6.Location = New System.Drawing.Point(11, 123)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(997, 87)
        Me.GroupBox6.TabIndex = 64
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Identification Number :"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(48, 23)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(54, 16)
        Me.Label48.TabIndex = 22
        Me.Label48.Text = "GSTIN :"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(381, 23)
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
        Me.cb_CSTNo.Location = New System.Drawing.Point(436, 54)
        Me.cb_CSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CSTNo.Name = "cb_CSTNo"
        Me.cb_CSTNo.Size = New System.Drawing.Size(212, 24)
        Me.cb_CSTNo.TabIndex = 25
        '
        'cb_GSTRegType
        '
        Me.cb_GSTRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTRegType.FormattingEnabled = True
        Me.cb_GSTRegType.Location = New System.Drawing.Point(777, 20)
        Me.cb_GSTRegType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTRegType.Name = "cb_GSTRegType"
        Me.cb_GSTRegType.Size = New System.Drawing.Size(211, 24)
        Me.cb_GSTRegType.TabIndex = 51
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(360, 58)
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
        Me.cb_Pan.Location = New System.Drawing.Point(436, 20)
        Me.cb_Pan.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Pan.Name = "cb_Pan"
        Me.cb_Pan.Size = New System.Drawing.Size(212, 24)
        Me.cb_Pan.TabIndex = 27
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(660, 23)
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
        Me.cb_GSTIN.Location = New System.Drawing.Point(117, 20)
        Me.cb_GSTIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTIN.Name = "cb_GSTIN"
        Me.cb_GSTIN.Size = New System.Drawing.Size(212, 24)
        Me.cb_GSTIN.TabIndex = 49
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(15, 58)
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
        Me.cb_VatTinNo.Location = New System.Drawing.Point(119, 54)
        Me.cb_VatTinNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VatTinNo.Name = "cb_VatTinNo"
        Me.cb_VatTinNo.Size = New System.Drawing.Size(211, 24)
        Me.cb_VatTinNo.TabIndex = 29
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cb_TransType)
        Me.GroupBox8.Controls.Add(Me.Label51)
        Me.GroupBox8.Controls.Add(Me.cb_BillDueDate)
        Me.GroupBox8.Controls.Add(Me.cb_PurchaseInvoiceNo)
        Me.GroupBox8.Controls.Add(Me.Label26)
        Me.GroupBox8.Controls.Add(Me.lbl_BillDueDate)
        Me.GroupBox8.Controls.Add(Me.cb_PartyLedgerName)
        Me.GroupBox8.Controls.Add(Me.Label42)
        Me.GroupBox8.Controls.Add(Me.cb_ValueDate)
        Me.GroupBox8.Controls.Add(Me.Label43)
        Me.GroupBox8.Controls.Add(Me.cb_InstNo)
        Me.GroupBox8.Controls.Add(Me.Label44)
        Me.GroupBox8.Controls.Add(Me.cb_EnteredBy)
        Me.GroupBox8.Controls.Add(Me.Label45)
        Me.GroupBox8.Controls.Add(Me.cb_BuyerName)
        Me.GroupBox8.Controls.Add(Me.Label47)
        Me.GroupBox8.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(997, 113)
        Me.GroupBox8.TabIndex = 63
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "General :"
        '
        'cb_TransType
        '
        Me.cb_TransType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransType.FormattingEnabled = True
        Me.cb_TransType.Location = New System.Drawing.Point(117, 14)
        Me.cb_TransType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TransType.Name = "cb_TransType"
        Me.cb_TransType.Size = New System.Drawing.Size(211, 24)
        Me.cb_TransType.TabIndex = 39
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(20, 17)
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
        Me.cb_BillDueDate.Location = New System.Drawing.Point(777, 47)
        Me.cb_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillDueDate.Name = "cb_BillDueDate"
        Me.cb_BillDueDate.Size = New System.Drawing.Size(211, 24)
        Me.cb_BillDueDate.TabIndex = 37
        Me.cb_BillDueDate.Visible = False
        '
        'cb_PurchaseInvoiceNo
        '
        Me.cb_PurchaseInvoiceNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PurchaseInvoiceNo.FormattingEnabled = True
        Me.cb_PurchaseInvoiceNo.Location = New System.Drawing.Point(116, 81)
        Me.cb_PurchaseInvoiceNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PurchaseInvoiceNo.Name = "cb_PurchaseInvoiceNo"
        Me.cb_PurchaseInvoiceNo.Size = New System.Drawing.Size(212, 24)
        Me.cb_PurchaseInvoiceNo.TabIndex = 55
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(43, 85)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(57, 16)
        Me.Label26.TabIndex = 54
        Me.Label26.Text = "Inv. No : "
        '
        'lbl_BillDueDate
        '
        Me.lbl_BillDueDate.AutoSize = True
        Me.lbl_BillDueDate.Location = New System.Drawing.Point(673, 52)
        Me.lbl_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_BillDueDate.Name = "lbl_BillDueDate"
        Me.lbl_BillDueDate.Size = New System.Drawing.Size(91, 16)
        Me.lbl_BillDueDate.TabIndex = 36
        Me.lbl_BillDueDate.Text = "Bill Due Date :"
        Me.lbl_BillDueDate.Visible = False
        '
        'cb_PartyLedgerName
        '
        Me.cb_PartyLedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PartyLedgerName.FormattingEnabled = True
        Me.cb_PartyLedgerName.Location = New System.Drawing.Point(436, 14)
        Me.cb_PartyLedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PartyLedgerName.Name = "cb_PartyLedgerName"
        Me.cb_PartyLedgerName.Size = New System.Drawing.Size(211, 24)
        Me.cb_PartyLedgerName.TabIndex = 13
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(337, 17)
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
        Me.cb_ValueDate.Location = New System.Drawing.Point(436, 48)
        Me.cb_ValueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ValueDate.Name = "cb_ValueDate"
        Me.cb_ValueDate.Size = New System.Drawing.Size(211, 24)
        Me.cb_ValueDate.TabIndex = 11
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(352, 52)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(65, 16)
        Me.Label43.TabIndex = 10
        Me.Label43.Text = "Inv. Date :"
        '
        'cb_InstNo
        '
        Me.cb_InstNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InstNo.FormattingEnabled = True
        Me.cb_InstNo.Location = New System.Drawing.Point(777, 14)
        Me.cb_InstNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_InstNo.Name = "cb_InstNo"
        Me.cb_InstNo.Size = New System.Drawing.Size(212, 24)
        Me.cb_InstNo.TabIndex = 7
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(707, 17)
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
        Me.cb_EnteredBy.Location = New System.Drawing.Point(436, 81)
        Me.cb_EnteredBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_EnteredBy.Name = "cb_EnteredBy"
        Me.cb_EnteredBy.Size = New System.Drawing.Size(211, 24)
        Me.cb_EnteredBy.TabIndex = 35
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(341, 85)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(79, 16)
        Me.Label45.TabIndex = 34
        Me.Label45.Text = "Entered By :"
        '
        'cb_BuyerName
        '
        Me.cb_BuyerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BuyerName.FormattingEnabled = True
        Me.cb_BuyerName.Location = New System.Drawing.Point(117, 48)
        Me.cb_BuyerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BuyerName.Name = "cb_BuyerName"
        Me.cb_BuyerName.Size = New System.Drawing.Size(211, 24)
        Me.cb_BuyerName.TabIndex = 31
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(16, 52)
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
        Me.TabPage2.Size = New System.Drawing.Size(1019, 612)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Fill Data"
        '
        'dgv_SalesData
        '
        Me.dgv_SalesData.AllowUserToAddRows = False
        Me.dgv_SalesData.AllowUserToDeleteRows = False
        Me.dgv_SalesData.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_SalesData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgv_SalesData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_SalesData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.VchNumber, Me.VchType, Me.PartyName, Me.DebitAmt, Me.CreditAmount, Me.Narration, Me.LedgerWiseNarration, Me.TransType, Me.PartyLedgerName, Me.BuyerName, Me.ValueDate, Me.InvoiceNo, Me.EnteredBy, Me.InstNo, Me.BillDueDate, Me.GSTIN, Me.GSTRegType, Me.PAN, Me.VATTinNo, Me.CSTNo, Me.Address1, Me.Country, Me.StateName, Me.PlaceofSupply, Me.CostCategory, Me.CostCentre, Me.CCDebit, Me.CCCredit, Me.BillType, Me.BillRefName, Me.BWDebit, Me.BWCredit, Me.BillCreditPeriod, Me.ItemName, Me.ItemLedger, Me.Rate, Me.Quantity, Me.UOM, Me.Godown})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_SalesData.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgv_SalesData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_SalesData.Location = New System.Drawing.Point(4, 4)
        Me.dgv_SalesData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgv_SalesData.Name = "dgv_SalesData"
        Me.dgv_SalesData.ReadOnly = True
        Me.dgv_SalesData.RowHeadersWidth = 51
        Me.dgv_SalesData.Size = New System.Drawing.Size(1011, 604)
        Me.dgv_SalesData.TabIndex = 0
        '
        'SlNo
        '
        Me.SlNo.FillWeight = 552.2842!
        Me.SlNo.HeaderText = "SlNo"
        Me.SlNo.MinimumWidth = 50
        Me.SlNo.Name = "SlNo"
        Me.SlNo.ReadOnly = True
        Me.SlNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SlNo.Width = 105
        '
        'TrDate
        '
        Me.TrDate.FillWeight = 86.29442!
        Me.TrDate.HeaderText = "Date"
        Me.TrDate.MinimumWidth = 6
        Me.TrDate.Name = "TrDate"
        Me.TrDate.ReadOnly = True
        Me.TrDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TrDate.Width = 17
        '
        'VchNumber
        '
        Me.VchNumber.FillWeight = 86.29442!
        Me.VchNumber.HeaderText = "Vch No."
        Me.VchNumber.MinimumWidth = 6
        Me.VchNumber.Name = "VchNumber"
        Me.VchNumber.ReadOnly = True
        Me.VchNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchNumber.Width = 16
        '
        'VchType
        '
        Me.VchType.FillWeight = 86.29442!
        Me.VchType.HeaderText = "Vch Type"
        Me.VchType.MinimumWidth = 6
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        Me.VchType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchType.Width = 17
        '
        'PartyName
        '
        Me.PartyName.FillWeight = 86.29442!
        Me.PartyName.HeaderText = "Ledger Name"
        Me.PartyName.MinimumWidth = 6
        Me.PartyName.Name = "PartyName"
        Me.PartyName.ReadOnly = True
        Me.PartyName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyName.Width = 16
        '
        'DebitAmt
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N2"
        DataGridViewCellStyle13.NullValue = Nothing
        Me.DebitAmt.DefaultCellStyle = DataGridViewCellStyle13
        Me.DebitAmt.FillWeight = 86.29442!
        Me.DebitAmt.HeaderText = "Debit Amt"
        Me.DebitAmt.MinimumWidth = 6
        Me.DebitAmt.Name = "DebitAmt"
        Me.DebitAmt.ReadOnly = True
        Me.DebitAmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DebitAmt.Width = 17
        '
        'CreditAmount
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "N2"
        DataGridViewCellStyle14.NullValue = Nothing
        Me.CreditAmount.DefaultCellStyle = DataGridViewCellStyle14
        Me.CreditAmount.FillWeight = 86.29442!
        Me.CreditAmount.HeaderText = "CreditAmount"
        Me.CreditAmount.MinimumWidth = 6
        Me.CreditAmount.Name = "CreditAmount"
        Me.CreditAmount.ReadOnly = True
        Me.CreditAmount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CreditAmount.Width = 16
        '
        'Narration
        '
        Me.Narration.FillWeight = 86.29442!
        Me.Narration.HeaderText = "Narration"
        Me.Narration.MinimumWidth = 6
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        Me.Narration.Width = 17
        '
        'LedgerWiseNarration
        '
        Me.LedgerWiseNarration.HeaderText = "LedgerWiseNarration"
        Me.LedgerWiseNarration.MinimumWidth = 6
        Me.LedgerWiseNarration.Name = "LedgerWiseNarration"
        Me.LedgerWiseNarration.ReadOnly = True
        Me.LedgerWiseNarration.Width = 125
        '
        'TransType
        '
        Me.TransType.FillWeight = 86.29442!
        Me.TransType.HeaderText = "TransType"
        Me.TransType.MinimumWidth = 6
        Me.TransType.Name = "TransType"
        Me.TransType.ReadOnly = True
        Me.TransType.Width = 16
        '
        'PartyLedgerName
        '
        Me.PartyLedgerName.FillWeight = 86.29442!
        Me.PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.PartyLedgerName.MinimumWidth = 6
        Me.PartyLedgerName.Name = "PartyLedgerName"
        Me.PartyLedgerName.ReadOnly = True
        Me.PartyLedgerName.Width = 17
        '
        'BuyerName
        '
        Me.BuyerName.FillWeight = 86.29442!
        Me.BuyerName.HeaderText = "BuyerName"
        Me.BuyerName.MinimumWidth = 6
        Me.BuyerName.Name = "BuyerName"
        Me.BuyerName.ReadOnly = True
        Me.BuyerName.Width = 16
        '
        'ValueDate
        '
        Me.ValueDate.FillWeight = 86.29442!
        Me.ValueDate.HeaderText = "ValueDate"
        Me.ValueDate.MinimumWidth = 6
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.ReadOnly = True
        Me.ValueDate.Width = 17
        '
        'InvoiceNo
        '
        Me.InvoiceNo.FillWeight = 86.29442!
        Me.InvoiceNo.HeaderText = "InvoiceNo"
        Me.InvoiceNo.MinimumWidth = 6
        Me.InvoiceNo.Name = "InvoiceNo"
        Me.InvoiceNo.ReadOnly = True
        Me.InvoiceNo.Width = 16
        '
        'EnteredBy
        '
        Me.EnteredBy.FillWeight = 86.29442!
        Me.EnteredBy.HeaderText = "EnteredBy"
        Me.EnteredBy.MinimumWidth = 6
        Me.EnteredBy.Name = "EnteredBy"
        Me.EnteredBy.ReadOnly = True
        Me.EnteredBy.Width = 17
        '
        'InstNo
        '
        Me.InstNo.FillWeight = 86.29442!
        Me.InstNo.HeaderText = "InstNo"
        Me.InstNo.MinimumWidth = 6
        Me.InstNo.Name = "InstNo"
        Me.InstNo.ReadOnly = True
        Me.InstNo.Width = 16
        '
        'BillDueDate
        '
        Me.BillDueDate.FillWeight = 86.29442!
        Me.BillDueDate.HeaderText = "BillDueDate"
        Me.BillDueDate.MinimumWidth = 6
        Me.BillDueDate.Name = "BillDueDate"
        Me.BillDueDate.ReadOnly = True
        Me.BillDueDate.Width = 17
        '
        'GSTIN
        '
        Me.GSTIN.FillWeight = 86.29442!
        Me.GSTIN.HeaderText = "GSTIN"
        Me.GSTIN.MinimumWidth = 6
        Me.GSTIN.Name = "GSTIN"
        Me.GSTIN.ReadOnly = True
        Me.GSTIN.Width = 16
        '
        'GSTRegType
        '
        Me.GSTRegType.FillWeight = 86.29442!
        Me.GSTRegType.HeaderText = "GSTRegType"
        Me.GSTRegType.MinimumWidth = 6
        Me.GSTRegType.Name = "GSTRegType"
        Me.GSTRegType.ReadOnly = True
        Me.GSTRegType.Width = 16
        '
        'PAN
        '
        Me.PAN.FillWeight = 86.29442!
        Me.PAN.HeaderText = "PAN"
        Me.PAN.MinimumWidth = 6
        Me.PAN.Name = "PAN"
        Me.PAN.ReadOnly = True
        Me.PAN.Width = 17
        '
        'VATTinNo
        '
        Me.VATTinNo.FillWeight = 86.29442!
        Me.VATTinNo.HeaderText = "VATTinNo"
        Me.VATTinNo.MinimumWidth = 6
        Me.VATTinNo.Name = "VATTinNo"
        Me.VATTinNo.ReadOnly = True
        Me.VATTinNo.Width = 16
        '
        'CSTNo
        '
        Me.CSTNo.FillWeight = 86.29442!
        Me.CSTNo.HeaderText = "CSTNo"
        Me.CSTNo.MinimumWidth = 6
        Me.CSTNo.Name = "CSTNo"
        Me.CSTNo.ReadOnly = True
        Me.CSTNo.Width = 17
        '
        'Address1
        '
        Me.Address1.FillWeight = 86.29442!
        Me.Address1.HeaderText = "Address1"
        Me.Address1.MinimumWidth = 6
        Me.Address1.Name = "Address1"
        Me.Address1.ReadOnly = True
        Me.Address1.Width = 16
        '
        'Country
        '
        Me.Country.FillWeight = 86.29442!
        Me.Country.HeaderText = "Country"
        Me.Country.MinimumWidth = 6
        Me.Country.Name = "Country"
        Me.Country.ReadOnly = True
        Me.Country.Width = 17
        '
        'StateName
        '
        Me.StateName.FillWeight = 86.29442!
        Me.StateName.HeaderText = "StateName"
        Me.StateName.MinimumWidth = 6
        Me.StateName.Name = "StateName"
        Me.StateName.ReadOnly = True
        Me.StateName.Width = 16
        '
        'PlaceofSupply
        '
        Me.PlaceofSupply.FillWeight = 86.29442!
        Me.PlaceofSupply.HeaderText = "PlaceofSupply"
        Me.PlaceofSupply.MinimumWidth = 6
        Me.PlaceofSupply.Name = "PlaceofSupply"
        Me.PlaceofSupply.ReadOnly = True
        Me.PlaceofSupply.Width = 17
        '
        'CostCategory
        '
        Me.CostCategory.FillWeight = 86.29442!
        Me.CostCategory.HeaderText = "CostCategory"
        Me.CostCategory.MinimumWidth = 6
        Me.CostCategory.Name = "CostCategory"
        Me.CostCategory.ReadOnly = True
        Me.CostCategory.Width = 16
        '
        'CostCentre
        '
        Me.CostCentre.FillWeight = 86.29442!
        Me.CostCentre.HeaderText = "CostCentre"
        Me.CostCentre.MinimumWidth = 6
        Me.CostCentre.Name = "CostCentre"
        Me.CostCentre.ReadOnly = True
        Me.CostCentre.Width = 17
        '
        'CCDebit
        '
        Me.CCDebit.FillWeight = 86.29442!
        Me.CCDebit.HeaderText = "CC Debit"
        Me.CCDebit.MinimumWidth = 6
        Me.CCDebit.Name = "CCDebit"
        Me.CCDebit.ReadOnly = True
        Me.CCDebit.Width = 16
        '
        'CCCredit
        '
        Me.CCCredit.FillWeight = 86.29442!
        Me.CCCredit.HeaderText = "CC Credit"
        Me.CCCredit.MinimumWidth = 6
        Me.CCCredit.Name = "CCCredit"
        Me.CCCredit.ReadOnly = True
        Me.CCCredit.Width = 17
        '
        'BillType
        '
        Me.BillType.FillWeight = 86.29442!
        Me.BillType.HeaderText = "BillType"
        Me.BillType.MinimumWidth = 6
        Me.BillType.Name = "BillType"
        Me.BillType.ReadOnly = True
        Me.BillType.Width = 16
        '
        'BillRefName
        '
        Me.BillRefName.FillWeight = 86.29442!
        Me.BillRefName.HeaderText = "Ref. Name"
        Me.BillRefName.MinimumWidth = 6
        Me.BillRefName.Name = "BillRefName"
        Me.BillRefName.ReadOnly = True
        Me.BillRefName.Width = 17
        '
        'BWDebit
        '
        Me.BWDebit.FillWeight = 86.29442!
        Me.BWDebit.HeaderText = "Bill Debit"
        Me.BWDebit.MinimumWidth = 6
        Me.BWDebit.Name = "BWDebit"
        Me.BWDebit.ReadOnly = True
        Me.BWDebit.Width = 17
        '
        'BWCredit
        '
        Me.BWCredit.FillWeight = 86.29442!
        Me.BWCredit.HeaderText = "Bill Credit"
        Me.BWCredit.MinimumWidth = 6
        Me.BWCredit.Name = "BWCredit"
        Me.BWCredit.ReadOnly = True
        Me.BWCredit.Width = 16
        '
        'BillCreditPeriod
        '
        Me.BillCreditPeriod.FillWeight = 86.29442!
        Me.BillCreditPeriod.HeaderText = "CreditPeriod"
        Me.BillCreditPeriod.MinimumWidth = 6
        Me.BillCreditPeriod.Name = "BillCreditPeriod"
        Me.BillCreditPeriod.ReadOnly = True
        Me.BillCreditPeriod.Width = 16
        '
        'ItemName
        '
        Me.ItemName.HeaderText = "ItemName"
        Me.ItemName.MinimumWidth = 6
        Me.ItemName.Name = "ItemName"
        Me.ItemName.ReadOnly = True
        Me.ItemName.Width = 125
        '
        'ItemLedger
        '
        Me.ItemLedger.HeaderText = "Ledger (If item exists)"
        Me.ItemLedger.MinimumWidth = 6
        Me.ItemLedger.Name = "ItemLedger"
        Me.ItemLedger.ReadOnly = True
        Me.ItemLedger.Width = 125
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
        'UOM
        '
        Me.UOM.HeaderText = "UOM"
        Me.UOM.MinimumWidth = 6
        Me.UOM.Name = "UOM"
        Me.UOM.ReadOnly = True
        Me.UOM.Width = 125
        '
        'Godown
        '
        Me.Godown.HeaderText = "Godown"
        Me.Godown.MinimumWidth = 6
        Me.Godown.Name = "Godown"
        Me.Godown.ReadOnly = True
        Me.Godown.Width = 125
        '
        'tab_Statistics
        '
        Me.tab_Statistics.Controls.Add(Me.dgv_Statistics)
        Me.tab_Statistics.Location = New System.Drawing.Point(4, 30)
        Me.tab_Statistics.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_Statistics.Name = "tab_Statistics"
        Me.tab_Statistics.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_Statistics.Size = New System.Drawing.Size(1019, 612)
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
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col2.DefaultCellStyle = DataGridViewCellStyle15
        Me.Col2.HeaderText = "Col2"
        Me.Col2.MinimumWidth = 6
        Me.Col2.Name = "Col2"
        Me.Col2.ReadOnly = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 3
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 21.89542!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 78.10458!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 285.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.btn_DeleteUnwantedRows, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_ExportToExcel, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.ProgressBar1, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.btn_FillData, 2, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Button1, 2, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(4, 657)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(1027, 68)
        Me.TableLayoutPanel7.TabIndex = 3
        '
        'btn_DeleteUnwantedRows
        '
        Me.btn_DeleteUnwantedRows.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(4, 36)
        Me.btn_DeleteUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(109, 28)
        Me.btn_DeleteUnwantedRows.TabIndex = 49
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        Me.btn_DeleteUnwantedRows.Visible = False
        '
        'btn_ExportToExcel
        '
        Me.btn_ExportToExcel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btn_ExportToExcel.Location = New System.Drawing.Point(577, 36)
        Me.btn_ExportToExcel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_ExportToExcel.Name = "btn_ExportToExcel"
        Me.btn_ExportToExcel.Size = New System.Drawing.Size(160, 28)
        Me.btn_ExportToExcel.TabIndex = 50
        Me.btn_ExportToExcel.Text = "Export to Excel"
        Me.btn_ExportToExcel.UseVisualStyleBackColor = True
        Me.btn_ExportToExcel.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(166, 9)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(571, 14)
        Me.ProgressBar1.TabIndex = 50
        '
        'btn_FillData
        '
        Me.btn_FillData.Location = New System.Drawing.Point(745, 36)
        Me.btn_FillData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FillData.Name = "btn_FillData"
        Me.btn_FillData.Size = New System.Drawing.Size(172, 28)
        Me.btn_FillData.TabIndex = 58
        Me.btn_FillData.Text = "Convert Data"
        Me.btn_FillData.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(745, 4)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(172, 22)
        Me.Button1.TabIndex = 59
        Me.Button1.Text = "Additional Details"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 165.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 172.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 129.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btn_FormView, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Help, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Cancel, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_saveConfiguration, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Button2, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 741)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(1035, 38)
        Me.TableLayoutPanel3.TabIndex = 49
        '
        'btn_FormView
        '
        Me.btn_FormView.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_FormView.Location = New System.Drawing.Point(573, 4)
        Me.btn_FormView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FormView.Name = "btn_FormView"
        Me.btn_FormView.Size = New System.Drawing.Size(157, 33)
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
        Me.btn_Cancel.Location = New System.Drawing.Point(910, 4)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(121, 33)
        Me.btn_Cancel.TabIndex = 38
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_saveConfiguration
        '
        Me.btn_saveConfiguration.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_saveConfiguration.Location = New System.Drawing.Point(738, 4)
        Me.btn_saveConfiguration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_saveConfiguration.Name = "btn_saveConfiguration"
        Me.btn_saveConfiguration.Size = New System.Drawing.Size(164, 33)
        Me.btn_saveConfiguration.TabIndex = 51
        Me.btn_saveConfiguration.Text = "Save Configuration"
        Me.btn_saveConfiguration.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(111, 4)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 33)
        Me.Button2.TabIndex = 52
        Me.Button2.Text = "Quick Tip"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_ServicesConvertData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1043, 783)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_ServicesConvertData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Services / JV(s)"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grp_SelectMultipleDrDetails.ResumeLayout(False)
        Me.grp_SelectMultipleDrDetails.PerformLayout()
        Me.grp_SelectMultipleCrDetails.ResumeLayout(False)
        Me.grp_SelectMultipleCrDetails.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grp_BankDetails.ResumeLayout(False)
        Me.grp_BankDetails.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grp_BrowseData.ResumeLayout(False)
        Me.grp_BrowseData.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Grp_Inventory.ResumeLayout(False)
        Me.Grp_Inventory.PerformLayout()
        Me.Grp_BillWise.ResumeLayout(False)
        Me.Grp_BillWise.PerformLayout()
        Me.Grp_CostCentres.ResumeLayout(False)
        Me.Grp_CostCentres.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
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
