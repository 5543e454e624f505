Partial Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.rb_MultipleColumns = New System.Windows.Forms.RadioButton()
        Me.rb_MultipleRows = New System.Windows.Forms.RadioButton()
        Me.cb_LedgerName = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_AdditionalDetails = New System.Windows.Forms.Button()
        Me.grp_MultipleColumnsEntry = New System.Windows.Forms.GroupBox()
        Me.dgv_MutlipleColumnsEntry = New System.Windows.Forms.DataGridView()
        Me.LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grp_MultipleRowsEntry = New System.Windows.Forms.GroupBox()
        Me.grp_SingleEntryMultiple = New System.Windows.Forms.GroupBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cb_CessAmt2 = New System.Windows.Forms.ComboBox()
        Me.cb_IGSTAmt2 = New System.Windows.Forms.ComboBox()
        Me.cb_SGSTAmt2 = New System.Windows.Forms.ComboBox()
        Me.cb_CGSTAmt2 = New System.Windows.Forms.ComboBox()
        Me.cb_GSTSalesAmt2 = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.grp_AutoMultiple = New System.Windows.Forms.GroupBox()
        Me.chk_ConnectToTallyTransType = New System.Windows.Forms.CheckBox()
        Me.dgv_SegrgatedDataCGSTSGST = New System.Windows.Forms.DataGridView()
        Me.cb_ColumnToSegragateCGSTSGST = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Grp_SingleEntry = New System.Windows.Forms.GroupBox()
        Me.Grp_SingleLedgers = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cb_CessLedger = New System.Windows.Forms.ComboBox()
        Me.cb_SGSTLedger = New System.Windows.Forms.ComboBox()
        Me.cb_CGSTLedger = New System.Windows.Forms.ComboBox()
        Me.cb_IGSTLedger = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cb_CessAmt = New System.Windows.Forms.ComboBox()
        Me.cb_IGSTAmt = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cb_SGSTAmt = New System.Windows.Forms.ComboBox()
        Me.cb_CGSTAmt = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cb_CrAmt = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_CessLedger = New System.Windows.Forms.TextBox()
        Me.txt_SGSTLedger = New System.Windows.Forms.TextBox()
        Me.txt_CGSTLedger = New System.Windows.Forms.TextBox()
        Me.txt_IGSTLedger = New System.Windows.Forms.TextBox()
        Me.txt_GSTSales = New System.Windows.Forms.TextBox()
        Me.cb_GSTSales = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.dgv_SegrgatedDataIGST = New Windows.Forms.DataGridView()
        Me.cb_ColumnToSegragateIGST = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rb_ParentIGST = New System.Windows.Forms.RadioButton()
        Me.rb_ParentSGSTCGST = New System.Windows.Forms.RadioButton()
        Me.cb_SalesRefNo = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.cb_selectConfigSettings = New System.Windows.Forms.ComboBox()
        Me.btn_saveConfiguration = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.cb_BillDueDate = New System.Windows.Forms.ComboBox()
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cb_CSTNo = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.cb_Pan = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cb_VatTinNo = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cb_Address1 = New System.Windows.Forms.ComboBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cb_Country = New System.Windows.Forms.ComboBox()
        Me.cb_StateName = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Grp_CostCentres = New System.Windows.Forms.GroupBox()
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
        Me.ch_BillWiseDetails = New System.Windows.Forms.CheckBox()
        Me.chk_CostCentreDetails = New System.Windows.Forms.CheckBox()
        Me.chk_InventoryDetails = New System.Windows.Forms.CheckBox()
        Me.chk_GSTSalesOPtion = New System.Windows.Forms.CheckBox()
        Me.chk_OthersOption = New System.Windows.Forms.CheckBox()
        Me.chk_SGSTOption = New System.Windows.Forms.CheckBox()
        Me.chk_CGSTOption = New System.Windows.Forms.CheckBox()
        Me.chk_IGSTOPtion = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.chk_CessAsHeader = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.chk_SGSTAsLedger = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.chk_CGSTasHeader = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.chk_IGSTAsLedger = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chk_GSTSalesasHeader = New System.Windows.Forms.CheckBox()
        Me.chk_RemoveUnwantedRows = New System.Windows.Forms.CheckBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cb_Narration = New System.Windows.Forms.ComboBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.RB_SalesReturn = New System.Windows.Forms.RadioButton()
        Me.rb_Sales = New System.Windows.Forms.RadioButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.RB_Date = New System.Windows.Forms.RadioButton()
        Me.RB_Date_ColumnName = New System.Windows.Forms.RadioButton()
        Me.DTP_Date_Column_Value = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.RB_VoucherType = New System.Windows.Forms.RadioButton()
        Me.RB_VoucherType_Column = New System.Windows.Forms.RadioButton()
        Me.txt_VchType = New System.Windows.Forms.TextBox()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.chk_discountAsHeader = New System.Windows.Forms.CheckBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.chk_discountOption = New System.Windows.Forms.CheckBox()
        Me.cb_discountLedger = New System.Windows.Forms.ComboBox()
        Me.txt_DiscountLedger = New System.Windows.Forms.TextBox()
        Me.cb_discountAmt = New System.Windows.Forms.ComboBox()
        Me.Chk_Dr_Amt_as_CC_DR = New System.Windows.Forms.CheckBox()
        Me.Btn_Mul_Next = New System.Windows.Forms.Button()
        Me.Rb_Multiple = New System.Windows.Forms.RadioButton()
        Me.RB_Sales_Return = New System.Windows.Forms.RadioButton()
        Me.RB_Sales_Purchase = New System.Windows.Forms.RadioButton()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Chk_Sales_TotalMultipleTransInSigleRow = New System.Windows.Forms.CheckBox()
        Me.Chk_HeaderAsLedgerName = New System.Windows.Forms.CheckBox()
        Me.Chk_AdditionalLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_CGSTSGSTInSingle = New System.Windows.Forms.CheckBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Cbo_Conect2TallyVchType = New System.Windows.Forms.ComboBox()
        Me.Cbo_LedgerWiseNarration = New System.Windows.Forms.ComboBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Rb_DeliveryNote = New System.Windows.Forms.RadioButton()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.chk_roundoffAsHeader = New System.Windows.Forms.CheckBox()
        Me.cb_roundoffAmt = New System.Windows.Forms.ComboBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.chk_roundoffOption = New System.Windows.Forms.CheckBox()
        Me.cb_roundoffLedger = New System.Windows.Forms.ComboBox()
        Me.txt_RoundOffLedger = New System.Windows.Forms.TextBox()
        Me.SlNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DebitAmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTSales = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditAmount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IGSTLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IGST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SGSTLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SGST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CGSTLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CGST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CessLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cess = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RoundOffLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RoundOff = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DiscountLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Discount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PackingChargesLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PackingCharges = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BuyerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SalesRefNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnteredBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InstNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillDueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTRegType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VATTinNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CSTNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Address1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Address2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Address3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Country = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlaceOfSupply = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UOM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Godown = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerWiseNarration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ledger10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerAmt10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MailingName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyAddress1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyAddress2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyAddress3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedStateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CountryName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyGSTIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btn_FillData = New System.Windows.Forms.Button()
        Me.cb_VchType = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cb_SelectDate = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cb_VchNumber = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grp_BankDetails = New System.Windows.Forms.GroupBox()
        Me.chk_LoadTallyData = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cb_CompanyName = New System.Windows.Forms.ComboBox()
        Me.txt_CompanyName = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.tab_Statistics = New System.Windows.Forms.TabPage()
        Me.dgv_Statistics = New System.Windows.Forms.DataGridView()
        Me.Col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_FormView = New System.Windows.Forms.Button()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.btn_DeleteUnwantedRows = New System.Windows.Forms.Button()
        Me.btn_ExportToExcel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rb_ImportBankStatement = New System.Windows.Forms.RadioButton()
        Me.rb_Activesheet = New System.Windows.Forms.RadioButton()
        Me.grp_BrowseData = New System.Windows.Forms.GroupBox()
        Me.btn_BrowsePath = New System.Windows.Forms.Button()
        Me.txt_BrowsePath = New System.Windows.Forms.TextBox()
        Me.cb_worksheets = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cb_PlaceOfSupply = New System.Windows.Forms.ComboBox()
        Me.cb_GSTRegType = New System.Windows.Forms.ComboBox()
        Me.cb_GSTIN = New System.Windows.Forms.ComboBox()
        Me.dgv_SalesData = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rb_MultipleTrans = New System.Windows.Forms.RadioButton()
        Me.rb_SingleTrans = New System.Windows.Forms.RadioButton()
        Me.grp_selectTypeofEntry = New System.Windows.Forms.GroupBox()
        Me.rb_AutoEntry = New System.Windows.Forms.RadioButton()
        Me.rb_ManualEntry = New System.Windows.Forms.RadioButton()
        Me.btn_Next = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider()
        Me.grp_MultipleType = New System.Windows.Forms.GroupBox()
        Me.Place_Of_Supply = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_AddPartyDetails = New System.Windows.Forms.CheckBox()
        Me.Btn_DeleteRows = New System.Windows.Forms.Button()
        Me.Txt_RoundOff = New System.Windows.Forms.TextBox()
        Me.Chk_RoundOff = New System.Windows.Forms.CheckBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(673, 54)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(77, 16)
        Me.Label22.TabIndex = 75
        Me.Label22.Text = "CC Ledger :"
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(356, 20)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(66, 16)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "CC Debit :"
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(27, 54)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(82, 16)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Cost Centre :"
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(353, 54)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(69, 16)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "CC Credit :"
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(571, 101)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(71, 16)
        Me.Label18.TabIndex = 85
        Me.Label18.Text = "Narration : "
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(11, 31)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(114, 16)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "Company Name : "
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(39, 54)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 16)
        Me.Label7.TabIndex = 52
        Me.Label7.Text = "Ledger Name : "
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(11, 30)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "STEP 1:"
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(8, 23)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 85
        Me.Label13.Text = "STEP 4:"
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(53, 31)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 84
        Me.Label12.Text = "STEP 3:"
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(15, 27)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 55
        Me.Label11.Text = "STEP 2:"
        Me.cb_CrAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrAmt.FormattingEnabled = True
        Me.cb_CrAmt.Location = New System.Drawing.Point(141, 87)
        Me.cb_CrAmt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CrAmt.Name = "cb_CrAmt"
        Me.cb_CrAmt.Size = New System.Drawing.Size(277, 24)
        Me.cb_CrAmt.TabIndex = 49
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(64, 91)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 16)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Amount : "
        Me.Panel1.SuspendLayout()
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(81, 97)
        Me.Panel1.TabIndex = 5
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox5.SuspendLayout()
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
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(64, 91)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 16)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Amount : "
        Me.Panel2.SuspendLayout()
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(97, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(561, 97)
        Me.Panel2.TabIndex = 44
        Me.Panel2.ResumeLayout(False)
        Me.cb_selectConfigSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_selectConfigSettings.DropDownWidth = 100
        Me.cb_selectConfigSettings.FormattingEnabled = True
        Me.cb_selectConfigSettings.Location = New System.Drawing.Point(8, 57)
        Me.cb_selectConfigSettings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_selectConfigSettings.Name = "cb_selectConfigSettings"
        Me.cb_selectConfigSettings.Size = New System.Drawing.Size(244, 24)
        Me.cb_selectConfigSettings.TabIndex = 47
        Me.btn_saveConfiguration.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_saveConfiguration.Location = New System.Drawing.Point(738, 4)
        Me.btn_saveConfiguration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_saveConfiguration.Name = "btn_saveConfiguration"
        Me.btn_saveConfiguration.Size = New System.Drawing.Size(164, 33)
        Me.btn_saveConfiguration.TabIndex = 51
        Me.btn_saveConfiguration.Text = "Save Configuration"
        Me.btn_saveConfiguration.UseVisualStyleBackColor = True
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(45, 150)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(439, 121)
        Me.GroupBox1.TabIndex = 77
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enter/Select Debit Details :"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.cb_TransType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransType.FormattingEnabled = True
        Me.cb_TransType.Location = New System.Drawing.Point(117, 14)
        Me.cb_TransType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TransType.Name = "cb_TransType"
        Me.cb_TransType.Size = New System.Drawing.Size(211, 24)
        Me.cb_TransType.TabIndex = 39
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(20, 17)
        Me.Label51.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(83, 16)
        Me.Label51.TabIndex = 38
        Me.Label51.Text = "Trans Type :"
        Me.cb_BillDueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillDueDate.FormattingEnabled = True
        Me.cb_BillDueDate.Location = New System.Drawing.Point(777, 47)
        Me.cb_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillDueDate.Name = "cb_BillDueDate"
        Me.cb_BillDueDate.Size = New System.Drawing.Size(211, 24)
        Me.cb_BillDueDate.TabIndex = 37
        Me.cb_BillDueDate.Visible = False
        Me.lbl_BillDueDate.AutoSize = True
        Me.lbl_BillDueDate.Location = New System.Drawing.Point(673, 52)
        Me.lbl_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_BillDueDate.Name = "lbl_BillDueDate"
        Me.lbl_BillDueDate.Size = New System.Drawing.Size(91, 16)
        Me.lbl_BillDueDate.TabIndex = 36
        Me.lbl_BillDueDate.Text = "Bill Due Date :"
        Me.lbl_BillDueDate.Visible = False
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(337, 17)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(84, 16)
        Me.Label42.TabIndex = 12
        Me.Label42.Text = "Party Name :"
        Me.cb_ValueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ValueDate.FormattingEnabled = True
        Me.cb_ValueDate.Location = New System.Drawing.Point(436, 48)
        Me.cb_ValueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ValueDate.Name = "cb_ValueDate"
        Me.cb_ValueDate.Size = New System.Drawing.Size(211, 24)
        Me.cb_ValueDate.TabIndex = 11
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(352, 52)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(65, 16)
        Me.Label43.TabIndex = 10
        Me.Label43.Text = "Inv. Date :"
        Me.cb_InstNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InstNo.FormattingEnabled = True
        Me.cb_InstNo.Location = New System.Drawing.Point(777, 14)
        Me.cb_InstNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_InstNo.Name = "cb_InstNo"
        Me.cb_InstNo.Size = New System.Drawing.Size(212, 24)
        Me.cb_InstNo.TabIndex = 7
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(707, 17)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(57, 16)
        Me.Label44.TabIndex = 6
        Me.Label44.Text = "Inst. No :"
        Me.cb_EnteredBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_EnteredBy.FormattingEnabled = True
        Me.cb_EnteredBy.Location = New System.Drawing.Point(436, 81)
        Me.cb_EnteredBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_EnteredBy.Name = "cb_EnteredBy"
        Me.cb_EnteredBy.Size = New System.Drawing.Size(211, 24)
        Me.cb_EnteredBy.TabIndex = 35
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(341, 85)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(79, 16)
        Me.Label45.TabIndex = 34
        Me.Label45.Text = "Entered By :"
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(36, 21)
        Me.Label46.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(76, 16)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = "Catgegory :"
        Me.cb_BuyerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BuyerName.FormattingEnabled = True
        Me.cb_BuyerName.Location = New System.Drawing.Point(117, 48)
        Me.cb_BuyerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BuyerName.Name = "cb_BuyerName"
        Me.cb_BuyerName.Size = New System.Drawing.Size(211, 24)
        Me.cb_BuyerName.TabIndex = 31
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(16, 52)
        Me.Label47.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(88, 16)
        Me.Label47.TabIndex = 30
        Me.Label47.Text = "Buyer Name :"
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox2.Controls.Add(Me.Label14)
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
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(48, 23)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(54, 16)
        Me.Label48.TabIndex = 22
        Me.Label48.Text = "GSTIN :"
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(381, 23)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(41, 16)
        Me.Label49.TabIndex = 24
        Me.Label49.Text = "PAN :"
        Me.cb_CSTNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CSTNo.FormattingEnabled = True
        Me.cb_CSTNo.Location = New System.Drawing.Point(436, 54)
        Me.cb_CSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CSTNo.Name = "cb_CSTNo"
        Me.cb_CSTNo.Size = New System.Drawing.Size(212, 24)
        Me.cb_CSTNo.TabIndex = 25
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(360, 58)
        Me.Label50.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(61, 16)
        Me.Label50.TabIndex = 26
        Me.Label50.Text = "CST No :"
        Me.cb_Pan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Pan.FormattingEnabled = True
        Me.cb_Pan.Location = New System.Drawing.Point(436, 20)
        Me.cb_Pan.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Pan.Name = "cb_Pan"
        Me.cb_Pan.Size = New System.Drawing.Size(212, 24)
        Me.cb_Pan.TabIndex = 27
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(660, 23)
        Me.Label52.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(105, 16)
        Me.Label52.TabIndex = 32
        Me.Label52.Text = "GST Reg Type :"
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(15, 58)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(86, 16)
        Me.Label53.TabIndex = 28
        Me.Label53.Text = "VAT TIN No :"
        Me.cb_VatTinNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VatTinNo.FormattingEnabled = True
        Me.cb_VatTinNo.Location = New System.Drawing.Point(119, 54)
        Me.cb_VatTinNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VatTinNo.Name = "cb_VatTinNo"
        Me.cb_VatTinNo.Size = New System.Drawing.Size(211, 24)
        Me.cb_VatTinNo.TabIndex = 29
        Me.GroupBox7.SuspendLayout()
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
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.cb_Address1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address1.FormattingEnabled = True
        Me.cb_Address1.Location = New System.Drawing.Point(445, 16)
        Me.cb_Address1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Address1.Name = "cb_Address1"
        Me.cb_Address1.Size = New System.Drawing.Size(211, 24)
        Me.cb_Address1.TabIndex = 15
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(368, 20)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(64, 16)
        Me.Label54.TabIndex = 14
        Me.Label54.Text = "Address :"
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(372, 53)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(58, 16)
        Me.Label57.TabIndex = 18
        Me.Label57.Text = "Country :"
        Me.cb_Country.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Country.FormattingEnabled = True
        Me.cb_Country.Location = New System.Drawing.Point(444, 49)
        Me.cb_Country.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Country.Name = "cb_Country"
        Me.cb_Country.Size = New System.Drawing.Size(211, 24)
        Me.cb_Country.TabIndex = 19
        Me.cb_StateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_StateName.FormattingEnabled = True
        Me.cb_StateName.Location = New System.Drawing.Point(131, 49)
        Me.cb_StateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_StateName.Name = "cb_StateName"
        Me.cb_StateName.Size = New System.Drawing.Size(211, 24)
        Me.cb_StateName.TabIndex = 17
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(35, 53)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(81, 16)
        Me.Label58.TabIndex = 16
        Me.Label58.Text = "StateName :"
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(7, 20)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(107, 16)
        Me.Label59.TabIndex = 20
        Me.Label59.Text = "Place of Supply :"
        Me.Grp_CostCentres.SuspendLayout()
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
        Me.Grp_CostCentres.ResumeLayout(False)
        Me.Grp_CostCentres.PerformLayout()
        Me.cb_CCCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCCredit.FormattingEnabled = True
        Me.cb_CCCredit.Location = New System.Drawing.Point(436, 50)
        Me.cb_CCCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCCredit.Name = "cb_CCCredit"
        Me.cb_CCCredit.Size = New System.Drawing.Size(211, 24)
        Me.cb_CCCredit.TabIndex = 13
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(8, 23)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 16)
        Me.Label14.TabIndex = 86
        Me.Label14.Text = "STEP 5:"
        Me.cb_CostCentre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCentre.FormattingEnabled = True
        Me.cb_CostCentre.Location = New System.Drawing.Point(123, 50)
        Me.cb_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CostCentre.Name = "cb_CostCentre"
        Me.cb_CostCentre.Size = New System.Drawing.Size(212, 24)
        Me.cb_CostCentre.TabIndex = 11
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.Location = New System.Drawing.Point(7, 37)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(86, 16)
        Me.Label15.TabIndex = 87
        Me.Label15.Text = "CUSTOMISE"
        Me.cb_CCDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCDebit.FormattingEnabled = True
        Me.cb_CCDebit.Location = New System.Drawing.Point(436, 17)
        Me.cb_CCDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCDebit.Name = "cb_CCDebit"
        Me.cb_CCDebit.Size = New System.Drawing.Size(211, 24)
        Me.cb_CCDebit.TabIndex = 9
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Blue
        Me.Label16.Location = New System.Drawing.Point(8, 38)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(86, 16)
        Me.Label16.TabIndex = 88
        Me.Label16.Text = "CUSTOMISE"
        Me.cb_Category.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Category.FormattingEnabled = True
        Me.cb_Category.Location = New System.Drawing.Point(123, 17)
        Me.cb_Category.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Category.Name = "cb_Category"
        Me.cb_Category.Size = New System.Drawing.Size(212, 24)
        Me.cb_Category.TabIndex = 7
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(43, 85)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(57, 16)
        Me.Label26.TabIndex = 54
        Me.Label26.Text = "Inv. No : "
        Me.Grp_BillWise.SuspendLayout()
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
        Me.Grp_BillWise.ResumeLayout(False)
        Me.Grp_BillWise.PerformLayout()
        Me.cb_CreditPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CreditPeriod.FormattingEnabled = True
        Me.cb_CreditPeriod.Location = New System.Drawing.Point(777, 17)
        Me.cb_CreditPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CreditPeriod.Name = "cb_CreditPeriod"
        Me.cb_CreditPeriod.Size = New System.Drawing.Size(212, 24)
        Me.cb_CreditPeriod.TabIndex = 15
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(673, 21)
        Me.Label60.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(91, 16)
        Me.Label60.TabIndex = 14
        Me.Label60.Text = "Credit Period :"
        Me.cb_BWCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWCredit.FormattingEnabled = True
        Me.cb_BWCredit.Location = New System.Drawing.Point(437, 50)
        Me.cb_BWCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWCredit.Name = "cb_BWCredit"
        Me.cb_BWCredit.Size = New System.Drawing.Size(211, 24)
        Me.cb_BWCredit.TabIndex = 13
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(355, 54)
        Me.Label61.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(69, 16)
        Me.Label61.TabIndex = 12
        Me.Label61.Text = "Bill Credit :"
        Me.cb_RefName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_RefName.FormattingEnabled = True
        Me.cb_RefName.Location = New System.Drawing.Point(123, 50)
        Me.cb_RefName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_RefName.Name = "cb_RefName"
        Me.cb_RefName.Size = New System.Drawing.Size(212, 24)
        Me.cb_RefName.TabIndex = 11
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(32, 54)
        Me.Label62.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(77, 16)
        Me.Label62.TabIndex = 10
        Me.Label62.Text = "Ref. Name :"
        Me.cb_BWDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWDebit.FormattingEnabled = True
        Me.cb_BWDebit.Location = New System.Drawing.Point(437, 17)
        Me.cb_BWDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWDebit.Name = "cb_BWDebit"
        Me.cb_BWDebit.Size = New System.Drawing.Size(211, 24)
        Me.cb_BWDebit.TabIndex = 9
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(357, 21)
        Me.Label63.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(66, 16)
        Me.Label63.TabIndex = 8
        Me.Label63.Text = "Bill Debit :"
        Me.cb_BillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillType.FormattingEnabled = True
        Me.cb_BillType.Location = New System.Drawing.Point(123, 17)
        Me.cb_BillType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillType.Name = "cb_BillType"
        Me.cb_BillType.Size = New System.Drawing.Size(212, 24)
        Me.cb_BillType.TabIndex = 7
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(47, 21)
        Me.Label64.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(66, 16)
        Me.Label64.TabIndex = 6
        Me.Label64.Text = "Bill Type :"
        Me.Grp_Inventory.SuspendLayout()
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
        Me.Grp_Inventory.ResumeLayout(False)
        Me.Grp_Inventory.PerformLayout()
        Me.cb_Godown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Godown.FormattingEnabled = True
        Me.cb_Godown.Location = New System.Drawing.Point(779, 48)
        Me.cb_Godown.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Godown.Name = "cb_Godown"
        Me.cb_Godown.Size = New System.Drawing.Size(212, 24)
        Me.cb_Godown.TabIndex = 17
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(705, 52)
        Me.Label55.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(63, 16)
        Me.Label55.TabIndex = 16
        Me.Label55.Text = "Godown :"
        Me.cb_LedgerItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerItem.FormattingEnabled = True
        Me.cb_LedgerItem.Location = New System.Drawing.Point(779, 15)
        Me.cb_LedgerItem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LedgerItem.Name = "cb_LedgerItem"
        Me.cb_LedgerItem.Size = New System.Drawing.Size(212, 24)
        Me.cb_LedgerItem.TabIndex = 15
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(715, 18)
        Me.Label56.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(56, 16)
        Me.Label56.TabIndex = 14
        Me.Label56.Text = "Ledger :"
        Me.cb_Rate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Rate.FormattingEnabled = True
        Me.cb_Rate.Location = New System.Drawing.Point(439, 48)
        Me.cb_Rate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Rate.Name = "cb_Rate"
        Me.cb_Rate.Size = New System.Drawing.Size(212, 24)
        Me.cb_Rate.TabIndex = 13
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(384, 52)
        Me.Label65.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(42, 16)
        Me.Label65.TabIndex = 12
        Me.Label65.Text = "Rate :"
        Me.cb_Qty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Qty.FormattingEnabled = True
        Me.cb_Qty.Location = New System.Drawing.Point(128, 48)
        Me.cb_Qty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Qty.Name = "cb_Qty"
        Me.cb_Qty.Size = New System.Drawing.Size(212, 24)
        Me.cb_Qty.TabIndex = 11
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(51, 52)
        Me.Label66.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(61, 16)
        Me.Label66.TabIndex = 10
        Me.Label66.Text = "Quantity :"
        Me.cb_UOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_UOM.FormattingEnabled = True
        Me.cb_UOM.Location = New System.Drawing.Point(439, 15)
        Me.cb_UOM.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_UOM.Name = "cb_UOM"
        Me.cb_UOM.Size = New System.Drawing.Size(211, 24)
        Me.cb_UOM.TabIndex = 9
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(381, 18)
        Me.Label67.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(44, 16)
        Me.Label67.TabIndex = 8
        Me.Label67.Text = "UOM :"
        Me.cb_ItemName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ItemName.FormattingEnabled = True
        Me.cb_ItemName.Location = New System.Drawing.Point(128, 15)
        Me.cb_ItemName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ItemName.Name = "cb_ItemName"
        Me.cb_ItemName.Size = New System.Drawing.Size(212, 24)
        Me.cb_ItemName.TabIndex = 7
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(36, 18)
        Me.Label68.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(78, 16)
        Me.Label68.TabIndex = 6
        Me.Label68.Text = "Item Name :"
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox8.Controls.Add(Me.cb_TransType)
        Me.GroupBox8.Controls.Add(Me.Label51)
        Me.GroupBox8.Controls.Add(Me.cb_BillDueDate)
        Me.GroupBox8.Controls.Add(Me.Label26)
        Me.GroupBox8.Controls.Add(Me.lbl_BillDueDate)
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
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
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
        Me.DateTimePicker1.Location = New System.Drawing.Point(57, 59)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(39, 22)
        Me.DateTimePicker1.TabIndex = 89
        Me.DateTimePicker1.Visible = False
        Me.Button1.Location = New System.Drawing.Point(745, 4)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(172, 22)
        Me.Button1.TabIndex = 59
        Me.Button1.Text = "Additional Details"
        Me.Button1.UseVisualStyleBackColor = True
        Me.cb_Narration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Narration.FormattingEnabled = True
        Me.cb_Narration.Location = New System.Drawing.Point(663, 97)
        Me.cb_Narration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Narration.Name = "cb_Narration"
        Me.cb_Narration.Size = New System.Drawing.Size(277, 24)
        Me.cb_Narration.TabIndex = 86
        Me.GroupBox15.SuspendLayout()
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
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.RB_Date.AutoSize = True
        Me.RB_Date.Location = New System.Drawing.Point(189, 22)
        Me.RB_Date.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_Date.Name = "RB_Date"
        Me.RB_Date.Size = New System.Drawing.Size(57, 20)
        Me.RB_Date.TabIndex = 90
        Me.RB_Date.Text = "Date"
        Me.RB_Date.UseVisualStyleBackColor = True
        Me.RB_Date_ColumnName.AutoSize = True
        Me.RB_Date_ColumnName.Location = New System.Drawing.Point(37, 22)
        Me.RB_Date_ColumnName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_Date_ColumnName.Name = "RB_Date_ColumnName"
        Me.RB_Date_ColumnName.Size = New System.Drawing.Size(105, 20)
        Me.RB_Date_ColumnName.TabIndex = 91
        Me.RB_Date_ColumnName.Text = "Date Column"
        Me.RB_Date_ColumnName.UseVisualStyleBackColor = True
        Me.DTP_Date_Column_Value.Location = New System.Drawing.Point(203, 92)
        Me.DTP_Date_Column_Value.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DTP_Date_Column_Value.Name = "DTP_Date_Column_Value"
        Me.DTP_Date_Column_Value.Size = New System.Drawing.Size(279, 22)
        Me.DTP_Date_Column_Value.TabIndex = 103
        Me.DTP_Date_Column_Value.Visible = False
        Me.GroupBox16.SuspendLayout()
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
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.RB_VoucherType.AutoSize = True
        Me.RB_VoucherType.Location = New System.Drawing.Point(245, 22)
        Me.RB_VoucherType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_VoucherType.Name = "RB_VoucherType"
        Me.RB_VoucherType.Size = New System.Drawing.Size(113, 20)
        Me.RB_VoucherType.TabIndex = 90
        Me.RB_VoucherType.Text = "Voucher Type"
        Me.RB_VoucherType.UseVisualStyleBackColor = True
        Me.RB_VoucherType_Column.AutoSize = True
        Me.RB_VoucherType_Column.Location = New System.Drawing.Point(59, 22)
        Me.RB_VoucherType_Column.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RB_VoucherType_Column.Name = "RB_VoucherType_Column"
        Me.RB_VoucherType_Column.Size = New System.Drawing.Size(161, 20)
        Me.RB_VoucherType_Column.TabIndex = 91
        Me.RB_VoucherType_Column.Text = "Voucher Type Column"
        Me.RB_VoucherType_Column.UseVisualStyleBackColor = True
        Me.txt_VchType.Location = New System.Drawing.Point(24, 78)
        Me.txt_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_VchType.Name = "txt_VchType"
        Me.txt_VchType.Size = New System.Drawing.Size(76, 22)
        Me.txt_VchType.TabIndex = 83
        Me.txt_VchType.Visible = False
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(773, 17)
        Me.Chk_ISOptional.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(132, 20)
        Me.Chk_ISOptional.TabIndex = 85
        Me.Chk_ISOptional.Text = "Optional Voucher"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        Me.Chk_Dr_Amt_as_CC_DR.AutoSize = True
        Me.Chk_Dr_Amt_as_CC_DR.Location = New System.Drawing.Point(677, 17)
        Me.Chk_Dr_Amt_as_CC_DR.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Dr_Amt_as_CC_DR.Name = "Chk_Dr_Amt_as_CC_DR"
        Me.Chk_Dr_Amt_as_CC_DR.Size = New System.Drawing.Size(204, 20)
        Me.Chk_Dr_Amt_as_CC_DR.TabIndex = 74
        Me.Chk_Dr_Amt_as_CC_DR.Text = "Add Dr Amount as a CC Debit"
        Me.Chk_Dr_Amt_as_CC_DR.UseVisualStyleBackColor = True
        Me.Rb_Multiple.AutoSize = True
        Me.Rb_Multiple.Location = New System.Drawing.Point(9, 55)
        Me.Rb_Multiple.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Multiple.Name = "RB_Multiple"
        Me.Rb_Multiple.Size = New System.Drawing.Size(74, 20)
        Me.Rb_Multiple.TabIndex = 5
        Me.Rb_Multiple.TabStop = True
        Me.Rb_Multiple.Text = "Multiple"
        Me.Rb_Multiple.UseVisualStyleBackColor = True
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(495, 133)
        Me.Label77.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(144, 16)
        Me.Label77.TabIndex = 113
        Me.Label77.Text = "Ledgerwise Narration : "
        Me.Cbo_Conect2TallyVchType.FormattingEnabled = True
        Me.Cbo_Conect2TallyVchType.Location = New System.Drawing.Point(663, 65)
        Me.Cbo_Conect2TallyVchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_Conect2TallyVchType.Name = "Cbo_Conect2TallyVchType"
        Me.Cbo_Conect2TallyVchType.Size = New System.Drawing.Size(277, 24)
        Me.Cbo_Conect2TallyVchType.TabIndex = 111
        Me.Cbo_LedgerWiseNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerWiseNarration.FormattingEnabled = True
        Me.Cbo_LedgerWiseNarration.Location = New System.Drawing.Point(663, 129)
        Me.Cbo_LedgerWiseNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerWiseNarration.Name = "Cbo_LedgerWiseNarration"
        Me.Cbo_LedgerWiseNarration.Size = New System.Drawing.Size(277, 24)
        Me.Cbo_LedgerWiseNarration.TabIndex = 114
        Me.SlNo.FillWeight = 552.2842!
        Me.SlNo.HeaderText = "SlNo"
        Me.SlNo.MinimumWidth = 50
        Me.SlNo.Name = "SlNo"
        Me.SlNo.ReadOnly = True
        Me.SlNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SlNo.Width = 105
        Me.TrDate.FillWeight = 86.29442!
        Me.TrDate.HeaderText = "Date"
        Me.TrDate.MinimumWidth = 6
        Me.TrDate.Name = "TrDate"
        Me.TrDate.ReadOnly = True
        Me.TrDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TrDate.Width = 17
        Me.VchNumber.FillWeight = 86.29442!
        Me.VchNumber.HeaderText = "Vch No."
        Me.VchNumber.MinimumWidth = 6
        Me.VchNumber.Name = "VchNumber"
        Me.VchNumber.ReadOnly = True
        Me.VchNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchNumber.Width = 16
        Me.VchType.FillWeight = 86.29442!
        Me.VchType.HeaderText = "Vch Type"
        Me.VchType.MinimumWidth = 6
        Me.VchType.Name = "VchType"
        Me.VchType.ReadOnly = True
        Me.VchType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchType.Width = 17
        Me.PartyName.FillWeight = 86.29442!
        Me.PartyName.HeaderText = "Ledger Name"
        Me.PartyName.MinimumWidth = 6
        Me.PartyName.Name = "PartyName"
        Me.PartyName.ReadOnly = True
        Me.PartyName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyName.Width = 16
        Me.DebitAmt.DefaultCellStyle = DataGridViewCellStyle13
        Me.DebitAmt.FillWeight = 86.29442!
        Me.DebitAmt.HeaderText = "Debit Amt"
        Me.DebitAmt.MinimumWidth = 6
        Me.DebitAmt.Name = "DebitAmt"
        Me.DebitAmt.ReadOnly = True
        Me.DebitAmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DebitAmt.Width = 17
        Me.CreditAmount.DefaultCellStyle = DataGridViewCellStyle14
        Me.CreditAmount.FillWeight = 86.29442!
        Me.CreditAmount.HeaderText = "CreditAmount"
        Me.CreditAmount.MinimumWidth = 6
        Me.CreditAmount.Name = "CreditAmount"
        Me.CreditAmount.ReadOnly = True
        Me.CreditAmount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CreditAmount.Width = 16
        Me.TransType.FillWeight = 86.29442!
        Me.TransType.HeaderText = "TransType"
        Me.TransType.MinimumWidth = 6
        Me.TransType.Name = "TransType"
        Me.TransType.ReadOnly = True
        Me.TransType.Width = 16
        Me.PartyLedgerName.FillWeight = 86.29442!
        Me.PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.PartyLedgerName.MinimumWidth = 6
        Me.PartyLedgerName.Name = "PartyLedgerName"
        Me.PartyLedgerName.ReadOnly = True
        Me.PartyLedgerName.Width = 17
        Me.BuyerName.FillWeight = 86.29442!
        Me.BuyerName.HeaderText = "BuyerName"
        Me.BuyerName.MinimumWidth = 6
        Me.BuyerName.Name = "BuyerName"
        Me.BuyerName.ReadOnly = True
        Me.BuyerName.Width = 16
        Me.ValueDate.FillWeight = 86.29442!
        Me.ValueDate.HeaderText = "ValueDate"
        Me.ValueDate.MinimumWidth = 6
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.ReadOnly = True
        Me.ValueDate.Width = 17
        Me.EnteredBy.FillWeight = 86.29442!
        Me.EnteredBy.HeaderText = "EnteredBy"
        Me.EnteredBy.MinimumWidth = 6
        Me.EnteredBy.Name = "EnteredBy"
        Me.EnteredBy.ReadOnly = True
        Me.EnteredBy.Width = 17
        Me.InstNo.FillWeight = 86.29442!
        Me.InstNo.HeaderText = "InstNo"
        Me.InstNo.MinimumWidth = 6
        Me.InstNo.Name = "InstNo"
        Me.InstNo.ReadOnly = True
        Me.InstNo.Width = 16
        Me.BillDueDate.FillWeight = 86.29442!
        Me.BillDueDate.HeaderText = "BillDueDate"
        Me.BillDueDate.MinimumWidth = 6
        Me.BillDueDate.Name = "BillDueDate"
        Me.BillDueDate.ReadOnly = True
        Me.BillDueDate.Width = 17
        Me.GSTIN.FillWeight = 86.29442!
        Me.GSTIN.HeaderText = "GSTIN"
        Me.GSTIN.MinimumWidth = 6
        Me.GSTIN.Name = "GSTIN"
        Me.GSTIN.ReadOnly = True
        Me.GSTIN.Width = 16
        Me.GSTRegType.FillWeight = 86.29442!
        Me.GSTRegType.HeaderText = "GSTRegType"
        Me.GSTRegType.MinimumWidth = 6
        Me.GSTRegType.Name = "GSTRegType"
        Me.GSTRegType.ReadOnly = True
        Me.GSTRegType.Width = 16
        Me.PAN.FillWeight = 86.29442!
        Me.PAN.HeaderText = "PAN"
        Me.PAN.MinimumWidth = 6
        Me.PAN.Name = "PAN"
        Me.PAN.ReadOnly = True
        Me.PAN.Width = 17
        Me.VATTinNo.FillWeight = 86.29442!
        Me.VATTinNo.HeaderText = "VATTinNo"
        Me.VATTinNo.MinimumWidth = 6
        Me.VATTinNo.Name = "VATTinNo"
        Me.VATTinNo.ReadOnly = True
        Me.VATTinNo.Width = 16
        Me.CSTNo.FillWeight = 86.29442!
        Me.CSTNo.HeaderText = "CSTNo"
        Me.CSTNo.MinimumWidth = 6
        Me.CSTNo.Name = "CSTNo"
        Me.CSTNo.ReadOnly = True
        Me.CSTNo.Width = 17
        Me.Address1.FillWeight = 86.29442!
        Me.Address1.HeaderText = "Address1"
        Me.Address1.MinimumWidth = 6
        Me.Address1.Name = "Address1"
        Me.Address1.ReadOnly = True
        Me.Address1.Width = 16
        Me.Country.FillWeight = 86.29442!
        Me.Country.HeaderText = "Country"
        Me.Country.MinimumWidth = 6
        Me.Country.Name = "Country"
        Me.Country.ReadOnly = True
        Me.Country.Width = 17
        Me.StateName.FillWeight = 86.29442!
        Me.StateName.HeaderText = "StateName"
        Me.StateName.MinimumWidth = 6
        Me.StateName.Name = "StateName"
        Me.StateName.ReadOnly = True
        Me.StateName.Width = 16
        Me.PlaceOfSupply.FillWeight = 86.29442!
        Me.PlaceOfSupply.HeaderText = "PlaceofSupply"
        Me.PlaceOfSupply.MinimumWidth = 6
        Me.PlaceOfSupply.Name = "PlaceofSupply"
        Me.PlaceOfSupply.ReadOnly = True
        Me.PlaceOfSupply.Width = 17
        Me.CostCategory.FillWeight = 86.29442!
        Me.CostCategory.HeaderText = "CostCategory"
        Me.CostCategory.MinimumWidth = 6
        Me.CostCategory.Name = "CostCategory"
        Me.CostCategory.ReadOnly = True
        Me.CostCategory.Width = 16
        Me.CostCentre.FillWeight = 86.29442!
        Me.CostCentre.HeaderText = "CostCentre"
        Me.CostCentre.MinimumWidth = 6
        Me.CostCentre.Name = "CostCentre"
        Me.CostCentre.ReadOnly = True
        Me.CostCentre.Width = 17
        Me.CCDebit.FillWeight = 86.29442!
        Me.CCDebit.HeaderText = "CC Debit"
        Me.CCDebit.MinimumWidth = 6
        Me.CCDebit.Name = "CCDebit"
        Me.CCDebit.ReadOnly = True
        Me.CCDebit.Width = 16
        Me.CCCredit.FillWeight = 86.29442!
        Me.CCCredit.HeaderText = "CC Credit"
        Me.CCCredit.MinimumWidth = 6
        Me.CCCredit.Name = "CCCredit"
        Me.CCCredit.ReadOnly = True
        Me.CCCredit.Width = 17
        Me.BillType.FillWeight = 86.29442!
        Me.BillType.HeaderText = "BillType"
        Me.BillType.MinimumWidth = 6
        Me.BillType.Name = "BillType"
        Me.BillType.ReadOnly = True
        Me.BillType.Width = 16
        Me.BillRefName.FillWeight = 86.29442!
        Me.BillRefName.HeaderText = "Ref. Name"
        Me.BillRefName.MinimumWidth = 6
        Me.BillRefName.Name = "BillRefName"
        Me.BillRefName.ReadOnly = True
        Me.BillRefName.Width = 17
        Me.BWDebit.FillWeight = 86.29442!
        Me.BWDebit.HeaderText = "Bill Debit"
        Me.BWDebit.MinimumWidth = 6
        Me.BWDebit.Name = "BWDebit"
        Me.BWDebit.ReadOnly = True
        Me.BWDebit.Width = 17
        Me.BWCredit.FillWeight = 86.29442!
        Me.BWCredit.HeaderText = "Bill Credit"
        Me.BWCredit.MinimumWidth = 6
        Me.BWCredit.Name = "BWCredit"
        Me.BWCredit.ReadOnly = True
        Me.BWCredit.Width = 16
        Me.BillCreditPeriod.FillWeight = 86.29442!
        Me.BillCreditPeriod.HeaderText = "CreditPeriod"
        Me.BillCreditPeriod.MinimumWidth = 6
        Me.BillCreditPeriod.Name = "BillCreditPeriod"
        Me.BillCreditPeriod.ReadOnly = True
        Me.BillCreditPeriod.Width = 16
        Me.ItemName.HeaderText = "ItemName"
        Me.ItemName.MinimumWidth = 6
        Me.ItemName.Name = "ItemName"
        Me.ItemName.ReadOnly = True
        Me.ItemName.Width = 125
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.MinimumWidth = 6
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.Width = 125
        Me.Rate.HeaderText = "Rate"
        Me.Rate.MinimumWidth = 6
        Me.Rate.Name = "Rate"
        Me.Rate.ReadOnly = True
        Me.Rate.Width = 125
        Me.UOM.HeaderText = "UOM"
        Me.UOM.MinimumWidth = 6
        Me.UOM.Name = "UOM"
        Me.UOM.ReadOnly = True
        Me.UOM.Width = 125
        Me.ItemLedger.HeaderText = "Ledger (If item exists)"
        Me.ItemLedger.MinimumWidth = 6
        Me.ItemLedger.Name = "ItemLedger"
        Me.ItemLedger.ReadOnly = True
        Me.ItemLedger.Width = 125
        Me.Godown.HeaderText = "Godown"
        Me.Godown.MinimumWidth = 6
        Me.Godown.Name = "Godown"
        Me.Godown.ReadOnly = True
        Me.Godown.Width = 125
        Me.Narration.FillWeight = 86.29442!
        Me.Narration.HeaderText = "Narration"
        Me.Narration.MinimumWidth = 6
        Me.Narration.Name = "Narration"
        Me.Narration.ReadOnly = True
        Me.Narration.Width = 17
        Me.LedgerWiseNarration.HeaderText = "LedgerWiseNarration"
        Me.LedgerWiseNarration.MinimumWidth = 6
        Me.LedgerWiseNarration.Name = "LedgerWiseNarration"
        Me.LedgerWiseNarration.ReadOnly = True
        Me.LedgerWiseNarration.Width = 125
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.SuspendLayout()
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
        Me.TabControl1.ResumeLayout(False)
        Me.Input.SuspendLayout()
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.TableLayoutPanel4)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(1019, 611)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Select"
        Me.Input.ResumeLayout(False)
        Me.TableLayoutPanel4.SuspendLayout()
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
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox4.Controls.Add(Me.Txt_RoundOff)
        Me.GroupBox4.Controls.Add(Me.Chk_RoundOff)
        Me.GroupBox4.Controls.Add(Me.Cbo_LedgerWiseNarration)
        Me.GroupBox4.Controls.Add(Me.Label77)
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
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.cb_VchNumber)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.DTP_Date_Column_Value)
        Me.GroupBox4.Controls.Add(Me.Cbo_Conect2TallyVchType)
        Me.GroupBox4.Controls.Add(Me.cb_VchType)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 174)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(996, 423)
        Me.GroupBox4.TabIndex = 55
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select Fields :"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(166, 9)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(571, 14)
        Me.ProgressBar1.TabIndex = 50
        Me.btn_FillData.Location = New System.Drawing.Point(745, 36)
        Me.btn_FillData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FillData.Name = "btn_FillData"
        Me.btn_FillData.Size = New System.Drawing.Size(172, 28)
        Me.btn_FillData.TabIndex = 58
        Me.btn_FillData.Text = "Convert Data"
        Me.btn_FillData.UseVisualStyleBackColor = True
        Me.cb_VchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VchType.FormattingEnabled = True
        Me.cb_VchType.Items.AddRange(New Object() {"Sales", "Credit Note", "Purchase", "Debit Note"})
        Me.cb_VchType.Location = New System.Drawing.Point(663, 66)
        Me.cb_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VchType.Name = "cb_vchType"
        Me.cb_VchType.Size = New System.Drawing.Size(277, 24)
        Me.cb_VchType.TabIndex = 82
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(540, 70)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 16)
        Me.Label6.TabIndex = 81
        Me.Label6.Text = "Voucher Type :"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(145, 94)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Date : "
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(39, 54)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 16)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Ledger Name : "
        Me.cb_VchNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VchNumber.FormattingEnabled = True
        Me.cb_VchNumber.Location = New System.Drawing.Point(204, 123)
        Me.cb_VchNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VchNumber.Name = "cb_VchNumber"
        Me.cb_VchNumber.Size = New System.Drawing.Size(277, 24)
        Me.cb_VchNumber.TabIndex = 51
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(100, 126)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 16)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Voucher No : "
        Me.grp_BankDetails.SuspendLayout()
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
        Me.grp_BankDetails.ResumeLayout(False)
        Me.grp_BankDetails.PerformLayout()
        Me.chk_LoadTallyData.AutoSize = True
        Me.chk_LoadTallyData.Location = New System.Drawing.Point(585, 11)
        Me.chk_LoadTallyData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_LoadTallyData.Name = "chk_LoadTallyData"
        Me.chk_LoadTallyData.Size = New System.Drawing.Size(125, 20)
        Me.chk_LoadTallyData.TabIndex = 54
        Me.chk_LoadTallyData.Text = "Connect to Tally"
        Me.chk_LoadTallyData.UseVisualStyleBackColor = True
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(137, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Company Name : "
        Me.cb_CompanyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CompanyName.DropDownWidth = 100
        Me.cb_CompanyName.FormattingEnabled = True
        Me.cb_CompanyName.Location = New System.Drawing.Point(269, 15)
        Me.cb_CompanyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CompanyName.Name = "cb_CompanyName"
        Me.cb_CompanyName.Size = New System.Drawing.Size(293, 24)
        Me.cb_CompanyName.TabIndex = 45
        Me.cb_CompanyName.Visible = False
        Me.txt_CompanyName.Location = New System.Drawing.Point(269, 15)
        Me.txt_CompanyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_CompanyName.Name = "txt_CompanyName"
        Me.txt_CompanyName.Size = New System.Drawing.Size(293, 22)
        Me.txt_CompanyName.TabIndex = 46
        Me.txt_CompanyName.Text = "ABC Enterprises"
        Me.TabPage2.SuspendLayout()
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.dgv_SalesData)
        Me.TabPage2.Location = New System.Drawing.Point(4, 30)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(1019, 612)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Fill Data"
        Me.TabPage2.ResumeLayout(False)
        Me.tab_Statistics.SuspendLayout()
        Me.tab_Statistics.Controls.Add(Me.dgv_Statistics)
        Me.tab_Statistics.Location = New System.Drawing.Point(4, 30)
        Me.tab_Statistics.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_Statistics.Name = "tab_Statistics"
        Me.tab_Statistics.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab_Statistics.Size = New System.Drawing.Size(1019, 612)
        Me.tab_Statistics.TabIndex = 3
        Me.tab_Statistics.Text = "Statistics"
        Me.tab_Statistics.UseVisualStyleBackColor = True
        Me.tab_Statistics.ResumeLayout(False)
        CType(Me.dgv_Statistics, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.dgv_Statistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Col1.HeaderText = "Col1"
        Me.Col1.MinimumWidth = 6
        Me.Col1.Name = "Col1"
        Me.Col1.ReadOnly = True
        Me.Col2.DefaultCellStyle = DataGridViewCellStyle15
        Me.Col2.HeaderText = "Col2"
        Me.Col2.MinimumWidth = 6
        Me.Col2.Name = "Col2"
        Me.Col2.ReadOnly = True
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)             Or System.Windows.Forms.AnchorStyles.Left)             Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 741)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(1035, 38)
        Me.TableLayoutPanel3.TabIndex = 49
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_Cancel.Location = New System.Drawing.Point(910, 4)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(121, 33)
        Me.btn_Cancel.TabIndex = 38
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        Me.btn_FormView.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_FormView.Location = New System.Drawing.Point(573, 4)
        Me.btn_FormView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_FormView.Name = "btn_FormView"
        Me.btn_FormView.Size = New System.Drawing.Size(157, 33)
        Me.btn_FormView.TabIndex = 50
        Me.btn_FormView.Text = "Preview Vouchers"
        Me.btn_FormView.UseVisualStyleBackColor = True
        Me.btn_FormView.Visible = False
        Me.btn_Help.Dock = System.Windows.Forms.DockStyle.Top
        Me.btn_Help.Location = New System.Drawing.Point(4, 4)
        Me.btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(99, 33)
        Me.btn_Help.TabIndex = 41
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        Me.btn_DeleteUnwantedRows.Dock = System.Windows.Forms.DockStyle.Left
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(4, 36)
        Me.btn_DeleteUnwantedRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(109, 28)
        Me.btn_DeleteUnwantedRows.TabIndex = 49
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        Me.btn_DeleteUnwantedRows.Visible = False
        Me.btn_ExportToExcel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btn_ExportToExcel.Location = New System.Drawing.Point(577, 36)
        Me.btn_ExportToExcel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_ExportToExcel.Name = "btn_ExportToExcel"
        Me.btn_ExportToExcel.Size = New System.Drawing.Size(160, 28)
        Me.btn_ExportToExcel.TabIndex = 50
        Me.btn_ExportToExcel.Text = "Export to Excel"
        Me.btn_ExportToExcel.UseVisualStyleBackColor = True
        Me.btn_ExportToExcel.Visible = False
        Me.TableLayoutPanel5.SuspendLayout()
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
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox3.Controls.Add(Me.Rb_Multiple)
        Me.GroupBox3.Controls.Add(Me.rb_ImportBankStatement)
        Me.GroupBox3.Controls.Add(Me.rb_Activesheet)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 4)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(269, 91)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Sales Data:"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.rb_ImportBankStatement.AutoSize = True
        Me.rb_ImportBankStatement.Location = New System.Drawing.Point(189, 23)
        Me.rb_ImportBankStatement.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_ImportBankStatement.Name = "rb_ImportBankStatement"
        Me.rb_ImportBankStatement.Size = New System.Drawing.Size(61, 20)
        Me.rb_ImportBankStatement.TabIndex = 4
        Me.rb_ImportBankStatement.Text = "Open"
        Me.rb_ImportBankStatement.UseVisualStyleBackColor = True
        Me.rb_Activesheet.AutoSize = True
        Me.rb_Activesheet.Location = New System.Drawing.Point(9, 23)
        Me.rb_Activesheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Activesheet.Name = "rb_Activesheet"
        Me.rb_Activesheet.Size = New System.Drawing.Size(138, 20)
        Me.rb_Activesheet.TabIndex = 3
        Me.rb_Activesheet.Text = "Current Worksheet"
        Me.rb_Activesheet.UseVisualStyleBackColor = True
        Me.grp_BrowseData.SuspendLayout()
        Me.grp_BrowseData.Controls.Add(Me.btn_BrowsePath)
        Me.grp_BrowseData.Controls.Add(Me.txt_BrowsePath)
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
        Me.grp_BrowseData.ResumeLayout(False)
        Me.grp_BrowseData.PerformLayout()
        Me.btn_BrowsePath.Location = New System.Drawing.Point(365, 20)
        Me.btn_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_BrowsePath.Name = "btn_BrowsePath"
        Me.btn_BrowsePath.Size = New System.Drawing.Size(36, 28)
        Me.btn_BrowsePath.TabIndex = 1
        Me.btn_BrowsePath.Text = "Browse"
        Me.btn_BrowsePath.UseVisualStyleBackColor = True
        Me.txt_BrowsePath.Location = New System.Drawing.Point(344, 21)
        Me.txt_BrowsePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_BrowsePath.Name = "txt_BrowsePath"
        Me.txt_BrowsePath.ReadOnly = True
        Me.txt_BrowsePath.Size = New System.Drawing.Size(12, 22)
        Me.txt_BrowsePath.TabIndex = 2
        Me.cb_worksheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_worksheets.FormattingEnabled = True
        Me.cb_worksheets.Location = New System.Drawing.Point(365, 55)
        Me.cb_worksheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_worksheets.Name = "cb_worksheets"
        Me.cb_worksheets.Size = New System.Drawing.Size(33, 24)
        Me.cb_worksheets.TabIndex = 2
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 94)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Select Worksheet :"
        Me.TabPage1.SuspendLayout()
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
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
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.cb_PlaceOfSupply.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PlaceOfSupply.FormattingEnabled = True
        Me.cb_PlaceOfSupply.Location = New System.Drawing.Point(131, 16)
        Me.cb_PlaceOfSupply.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PlaceOfSupply.Name = "cb_PlaceOfSupply"
        Me.cb_PlaceOfSupply.Size = New System.Drawing.Size(211, 24)
        Me.cb_PlaceOfSupply.TabIndex = 53
        Me.cb_GSTRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTRegType.FormattingEnabled = True
        Me.cb_GSTRegType.Location = New System.Drawing.Point(777, 20)
        Me.cb_GSTRegType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTRegType.Name = "cb_GSTRegType"
        Me.cb_GSTRegType.Size = New System.Drawing.Size(211, 24)
        Me.cb_GSTRegType.TabIndex = 51
        Me.cb_GSTIN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTIN.FormattingEnabled = True
        Me.cb_GSTIN.Location = New System.Drawing.Point(117, 20)
        Me.cb_GSTIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTIN.Name = "cb_GSTIN"
        Me.cb_GSTIN.Size = New System.Drawing.Size(212, 24)
        Me.cb_GSTIN.TabIndex = 49
        CType(Me.dgv_SalesData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dgv_SalesData.AllowUserToAddRows = False
        Me.dgv_SalesData.AllowUserToDeleteRows = False
        Me.dgv_SalesData.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_SalesData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgv_SalesData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_SalesData.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgv_SalesData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_SalesData.Location = New System.Drawing.Point(4, 4)
        Me.dgv_SalesData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgv_SalesData.Name = "dgv_SalesData"
        Me.dgv_SalesData.ReadOnly = True
        Me.dgv_SalesData.RowHeadersWidth = 51
        Me.dgv_SalesData.Size = New System.Drawing.Size(1011, 604)
        Me.dgv_SalesData.TabIndex = 0
        CType(Me.dgv_SalesData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel6.SuspendLayout()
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
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel7.SuspendLayout()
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
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.GroupBox6.SuspendLayout()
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
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ErrorProvider1.ContainerControl = Me
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Txt_RoundOff.Enabled = False
        Me.Txt_RoundOff.Location = New System.Drawing.Point(632, 395)
        Me.Txt_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_RoundOff.Name = "Txt_RoundOff"
        Me.Txt_RoundOff.Size = New System.Drawing.Size(39, 22)
        Me.Txt_RoundOff.TabIndex = 116
        Me.Chk_RoundOff.AutoSize = True
        Me.Chk_RoundOff.Location = New System.Drawing.Point(529, 398)
        Me.Chk_RoundOff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RoundOff.Name = "Chk_RoundOff"
        Me.Chk_RoundOff.Size = New System.Drawing.Size(86, 20)
        Me.Chk_RoundOff.TabIndex = 115
        Me.Chk_RoundOff.Text = "Round off"
        Me.Chk_RoundOff.UseVisualStyleBackColor = True
        Me.Label84.AutoSize = True
        Me.Label84.ForeColor = System.Drawing.Color.Blue
        Me.Label84.Location = New System.Drawing.Point(605, 27)
        Me.Label84.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(65, 16)
        Me.Label84.TabIndex = 86
        Me.Label84.Text = "(Optional)"
        Me.Input.Controls.Add(Me.Panel3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Size = New System.Drawing.Size(1004, 130)
        Me.GroupBox14.Location = New System.Drawing.Point(4, 4)
        Me.grp_MultipleType.Location = New System.Drawing.Point(338, 4)
        Me.GroupBox9.Location = New System.Drawing.Point(516, 4)
        Me.grp_selectTypeofEntry.Location = New System.Drawing.Point(694, 4)
        Me.Panel3.Controls.Add(Me.btn_Next)
        Me.btn_Next.Location = New System.Drawing.Point(872, 4)
        Me.btn_Next.Name = "btn_Next"
        Me.btn_Next.Size = New System.Drawing.Size(120, 30)
        Me.btn_Next.Text = "Next"
        Me.Panel3.Controls.Add(Me.GroupBox14)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Text = "Transaction"
        Me.GroupBox14.Size = New System.Drawing.Size(326, 118)
        Me.GroupBox14.Controls.Add(Me.rb_Sales)
        Me.rb_Sales.Location = New System.Drawing.Point(8, 22)
        Me.rb_Sales.Name = "rb_Sales"
        Me.rb_Sales.Size = New System.Drawing.Size(150, 24)
        Me.rb_Sales.Text = "Sales"
        Me.GroupBox14.Controls.Add(Me.RB_SalesReturn)
        Me.RB_SalesReturn.Location = New System.Drawing.Point(164, 22)
        Me.RB_SalesReturn.Name = "RB_SalesReturn"
        Me.RB_SalesReturn.Size = New System.Drawing.Size(150, 24)
        Me.RB_SalesReturn.Text = "Sales Return"
        Me.GroupBox14.Controls.Add(Me.Rb_DeliveryNote)
        Me.Rb_DeliveryNote.Location = New System.Drawing.Point(8, 52)
        Me.Rb_DeliveryNote.Name = "Rb_DeliveryNote"
        Me.Rb_DeliveryNote.Size = New System.Drawing.Size(150, 24)
        Me.Rb_DeliveryNote.Text = "Delivery Note"
        Me.GroupBox14.Controls.Add(Me.RB_Sales_Purchase)
        Me.RB_Sales_Purchase.Location = New System.Drawing.Point(164, 52)
        Me.RB_Sales_Purchase.Name = "RB_Sales_Purchase"
        Me.RB_Sales_Purchase.Size = New System.Drawing.Size(150, 24)
        Me.RB_Sales_Purchase.Text = "Sales && Purchase"
        Me.GroupBox14.Controls.Add(Me.RB_Sales_Return)
        Me.RB_Sales_Return.Location = New System.Drawing.Point(8, 82)
        Me.RB_Sales_Return.Name = "RB_Sales_Return"
        Me.RB_Sales_Return.Size = New System.Drawing.Size(150, 24)
        Me.RB_Sales_Return.Text = "Sales && Return"
        Me.Panel3.Controls.Add(Me.grp_MultipleType)
        Me.grp_MultipleType.Name = "grp_MultipleType"
        Me.grp_MultipleType.Text = "Transactions per Voucher"
        Me.grp_MultipleType.Size = New System.Drawing.Size(170, 84)
        Me.grp_MultipleType.Controls.Add(Me.rb_SingleTrans)
        Me.rb_SingleTrans.Location = New System.Drawing.Point(8, 22)
        Me.rb_SingleTrans.Name = "rb_SingleTrans"
        Me.rb_SingleTrans.Size = New System.Drawing.Size(150, 24)
        Me.rb_SingleTrans.Text = "Single Trans"
        Me.grp_MultipleType.Controls.Add(Me.rb_MultipleTrans)
        Me.rb_MultipleTrans.Location = New System.Drawing.Point(8, 50)
        Me.rb_MultipleTrans.Name = "rb_MultipleTrans"
        Me.rb_MultipleTrans.Size = New System.Drawing.Size(150, 24)
        Me.rb_MultipleTrans.Text = "Multiple Trans"
        Me.Panel3.Controls.Add(Me.GroupBox9)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Text = "Multiple Entries In"
        Me.GroupBox9.Size = New System.Drawing.Size(170, 84)
        Me.GroupBox9.Controls.Add(Me.rb_MultipleRows)
        Me.rb_MultipleRows.Location = New System.Drawing.Point(8, 22)
        Me.rb_MultipleRows.Name = "rb_MultipleRows"
        Me.rb_MultipleRows.Size = New System.Drawing.Size(150, 24)
        Me.rb_MultipleRows.Text = "Multiple Rows"
        Me.GroupBox9.Controls.Add(Me.rb_MultipleColumns)
        Me.rb_MultipleColumns.Location = New System.Drawing.Point(8, 50)
        Me.rb_MultipleColumns.Name = "rb_MultipleColumns"
        Me.rb_MultipleColumns.Size = New System.Drawing.Size(150, 24)
        Me.rb_MultipleColumns.Text = "Multiple Columns"
        Me.Panel3.Controls.Add(Me.grp_selectTypeofEntry)
        Me.grp_selectTypeofEntry.Name = "grp_selectTypeofEntry"
        Me.grp_selectTypeofEntry.Text = "GST Ledgers"
        Me.grp_selectTypeofEntry.Size = New System.Drawing.Size(170, 84)
        Me.grp_selectTypeofEntry.Controls.Add(Me.rb_AutoEntry)
        Me.rb_AutoEntry.Location = New System.Drawing.Point(8, 22)
        Me.rb_AutoEntry.Name = "rb_AutoEntry"
        Me.rb_AutoEntry.Size = New System.Drawing.Size(150, 24)
        Me.rb_AutoEntry.Text = "Auto Entry"
        Me.grp_selectTypeofEntry.Controls.Add(Me.rb_ManualEntry)
        Me.rb_ManualEntry.Location = New System.Drawing.Point(8, 50)
        Me.rb_ManualEntry.Name = "rb_ManualEntry"
        Me.rb_ManualEntry.Size = New System.Drawing.Size(150, 24)
        Me.rb_ManualEntry.Text = "Manual Entry"
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "Tax Details"
        Me.TabPage3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(4, 1548)
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel8)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel8.ColumnCount = 5
        Me.TableLayoutPanel8.AutoSize = True
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(316, 252)
        Me.TableLayoutPanel8.Controls.Add(Me.Chk_Sales_TotalMultipleTransInSigleRow)
        Me.Chk_Sales_TotalMultipleTransInSigleRow.Name = "Chk_Sales_TotalMultipleTransInSigleRow"
        Me.Chk_Sales_TotalMultipleTransInSigleRow.AutoSize = True
        Me.Chk_Sales_TotalMultipleTransInSigleRow.Text = "Sales Total Multiple Trans In Sigle Row"
        Me.TableLayoutPanel8.Controls.Add(Me.Chk_HeaderAsLedgerName)
        Me.Chk_HeaderAsLedgerName.Name = "Chk_HeaderAsLedgerName"
        Me.Chk_HeaderAsLedgerName.AutoSize = True
        Me.Chk_HeaderAsLedgerName.Text = "Header As Ledger Name"
        Me.TableLayoutPanel8.Controls.Add(Me.Chk_AdditionalLedgers)
        Me.Chk_AdditionalLedgers.Name = "Chk_AdditionalLedgers"
        Me.Chk_AdditionalLedgers.AutoSize = True
        Me.Chk_AdditionalLedgers.Text = "Additional Ledgers"
        Me.TableLayoutPanel8.Controls.Add(Me.Chk_CGSTSGSTInSingle)
        Me.Chk_CGSTSGSTInSingle.Name = "Chk_CGSTSGSTInSingle"
        Me.Chk_CGSTSGSTInSingle.AutoSize = True
        Me.Chk_CGSTSGSTInSingle.Text = "CGSTSGSTIn Single"
        Me.TableLayoutPanel8.Controls.Add(Me.Chk_AddPartyDetails)
        Me.Chk_AddPartyDetails.Name = "Chk_AddPartyDetails"
        Me.Chk_AddPartyDetails.AutoSize = True
        Me.Chk_AddPartyDetails.Text = "Add Party Details"
        Me.TableLayoutPanel8.Controls.Add(Me.ch_BillWiseDetails)
        Me.ch_BillWiseDetails.Name = "ch_BillWiseDetails"
        Me.ch_BillWiseDetails.AutoSize = True
        Me.ch_BillWiseDetails.Text = "Bill Wise Details"
        Me.TableLayoutPanel8.Controls.Add(Me.chk_CostCentreDetails)
        Me.chk_CostCentreDetails.Name = "chk_CostCentreDetails"
        Me.chk_CostCentreDetails.AutoSize = True
        Me.chk_CostCentreDetails.Text = "Cost Centre Details"
        Me.TableLayoutPanel8.Controls.Add(Me.chk_InventoryDetails)
        Me.chk_InventoryDetails.Name = "chk_InventoryDetails"
        Me.chk_InventoryDetails.AutoSize = True
        Me.chk_InventoryDetails.Text = "Inventory Details"
        Me.TableLayoutPanel8.Controls.Add(Me.Btn_DeleteRows)
        Me.Btn_DeleteRows.Name = "Btn_DeleteRows"
        Me.Btn_DeleteRows.AutoSize = True
        Me.Btn_DeleteRows.Text = "Delete Rows"
        Me.TabPage3.Controls.Add(Me.Panel4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.AutoScroll = True
        Me.Grp_SingleEntry.Location = New System.Drawing.Point(4, 4)
        Me.grp_MultipleRowsEntry.Location = New System.Drawing.Point(4, 574)
        Me.grp_MultipleColumnsEntry.Location = New System.Drawing.Point(4, 1256)
        Me.Panel4.Controls.Add(Me.Grp_SingleEntry)
        Me.Grp_SingleEntry.Name = "Grp_SingleEntry"
        Me.Grp_SingleEntry.Text = "Single Entry"
        Me.Grp_SingleEntry.Size = New System.Drawing.Size(1007, 566)
        Me.Grp_SingleLedgers.Location = New System.Drawing.Point(8, 22)
        Me.GroupBox10.Location = New System.Drawing.Point(339, 22)
        Me.GroupBox11.Location = New System.Drawing.Point(670, 22)
        Me.GroupBox12.Location = New System.Drawing.Point(8, 220)
        Me.GroupBox13.Location = New System.Drawing.Point(339, 220)
        Me.GroupBox17.Location = New System.Drawing.Point(670, 220)
        Me.GroupBox18.Location = New System.Drawing.Point(8, 390)
        Me.Grp_SingleEntry.Controls.Add(Me.Grp_SingleLedgers)
        Me.Grp_SingleLedgers.Name = "Grp_SingleLedgers"
        Me.Grp_SingleLedgers.Text = "GST Sales"
        Me.Grp_SingleLedgers.Size = New System.Drawing.Size(325, 192)
        Me.Grp_SingleLedgers.Controls.Add(Me.chk_GSTSalesOPtion)
        Me.chk_GSTSalesOPtion.Location = New System.Drawing.Point(8, 22)
        Me.chk_GSTSalesOPtion.Name = "chk_GSTSalesOPtion"
        Me.chk_GSTSalesOPtion.Size = New System.Drawing.Size(300, 22)
        Me.chk_GSTSalesOPtion.Text = "Ledger from column"
        Me.Grp_SingleLedgers.Controls.Add(Me.chk_GSTSalesasHeader)
        Me.chk_GSTSalesasHeader.Location = New System.Drawing.Point(8, 48)
        Me.chk_GSTSalesasHeader.Name = "chk_GSTSalesasHeader"
        Me.chk_GSTSalesasHeader.Size = New System.Drawing.Size(300, 22)
        Me.chk_GSTSalesasHeader.Text = "Header as ledger"
        Me.Grp_SingleLedgers.Controls.Add(Me.Label69)
        Me.Label69.Location = New System.Drawing.Point(8, 77)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(120, 20)
        Me.Label69.Text = "Ledger Column :"
        Me.Grp_SingleLedgers.Controls.Add(Me.cb_GSTSales)
        Me.cb_GSTSales.Location = New System.Drawing.Point(133, 74)
        Me.cb_GSTSales.Name = "cb_GSTSales"
        Me.cb_GSTSales.Size = New System.Drawing.Size(180, 24)
        Me.cb_GSTSales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleLedgers.Controls.Add(Me.Label70)
        Me.Label70.Location = New System.Drawing.Point(8, 105)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(120, 20)
        Me.Label70.Text = "Ledger Name :"
        Me.Grp_SingleLedgers.Controls.Add(Me.txt_GSTSales)
        Me.txt_GSTSales.Location = New System.Drawing.Point(133, 102)
        Me.txt_GSTSales.Name = "txt_GSTSales"
        Me.txt_GSTSales.Size = New System.Drawing.Size(180, 24)
        Me.Grp_SingleLedgers.Controls.Add(Me.Label71)
        Me.Label71.Location = New System.Drawing.Point(8, 133)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(120, 20)
        Me.Label71.Text = "Sales Ref No :"
        Me.Grp_SingleLedgers.Controls.Add(Me.cb_SalesRefNo)
        Me.cb_SalesRefNo.Location = New System.Drawing.Point(133, 130)
        Me.cb_SalesRefNo.Name = "cb_SalesRefNo"
        Me.cb_SalesRefNo.Size = New System.Drawing.Size(180, 24)
        Me.cb_SalesRefNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleLedgers.Controls.Add(Me.Label72)
        Me.Label72.Location = New System.Drawing.Point(8, 161)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(120, 20)
        Me.Label72.Text = "Party Name :"
        Me.Grp_SingleLedgers.Controls.Add(Me.cb_PartyName)
        Me.cb_PartyName.Location = New System.Drawing.Point(133, 158)
        Me.cb_PartyName.Name = "cb_PartyName"
        Me.cb_PartyName.Size = New System.Drawing.Size(180, 24)
        Me.cb_PartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleEntry.Controls.Add(Me.GroupBox10)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Text = "IGST"
        Me.GroupBox10.Size = New System.Drawing.Size(325, 164)
        Me.GroupBox10.Controls.Add(Me.chk_IGSTOPtion)
        Me.chk_IGSTOPtion.Location = New System.Drawing.Point(8, 22)
        Me.chk_IGSTOPtion.Name = "chk_IGSTOPtion"
        Me.chk_IGSTOPtion.Size = New System.Drawing.Size(300, 22)
        Me.chk_IGSTOPtion.Text = "Ledger from column"
        Me.GroupBox10.Controls.Add(Me.chk_IGSTAsLedger)
        Me.chk_IGSTAsLedger.Location = New System.Drawing.Point(8, 48)
        Me.chk_IGSTAsLedger.Name = "chk_IGSTAsLedger"
        Me.chk_IGSTAsLedger.Size = New System.Drawing.Size(300, 22)
        Me.chk_IGSTAsLedger.Text = "Header as ledger"
        Me.GroupBox10.Controls.Add(Me.Label27)
        Me.Label27.Location = New System.Drawing.Point(8, 77)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(120, 20)
        Me.Label27.Text = "Ledger Column :"
        Me.GroupBox10.Controls.Add(Me.cb_IGSTLedger)
        Me.cb_IGSTLedger.Location = New System.Drawing.Point(133, 74)
        Me.cb_IGSTLedger.Name = "cb_IGSTLedger"
        Me.cb_IGSTLedger.Size = New System.Drawing.Size(180, 24)
        Me.cb_IGSTLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupBox10.Controls.Add(Me.Label28)
        Me.Label28.Location = New System.Drawing.Point(8, 105)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(120, 20)
        Me.Label28.Text = "Ledger Name :"
        Me.GroupBox10.Controls.Add(Me.txt_IGSTLedger)
        Me.txt_IGSTLedger.Location = New System.Drawing.Point(133, 102)
        Me.txt_IGSTLedger.Name = "txt_IGSTLedger"
        Me.txt_IGSTLedger.Size = New System.Drawing.Size(180, 24)
        Me.GroupBox10.Controls.Add(Me.Label29)
        Me.Label29.Location = New System.Drawing.Point(8, 133)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(120, 20)
        Me.Label29.Text = "Amount :"
        Me.GroupBox10.Controls.Add(Me.cb_IGSTAmt)
        Me.cb_IGSTAmt.Location = New System.Drawing.Point(133, 130)
        Me.cb_IGSTAmt.Name = "cb_IGSTAmt"
        Me.cb_IGSTAmt.Size = New System.Drawing.Size(180, 24)
        Me.cb_IGSTAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleEntry.Controls.Add(Me.GroupBox11)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Text = "CGST"
        Me.GroupBox11.Size = New System.Drawing.Size(325, 164)
        Me.GroupBox11.Controls.Add(Me.chk_CGSTOption)
        Me.chk_CGSTOption.Location = New System.Drawing.Point(8, 22)
        Me.chk_CGSTOption.Name = "chk_CGSTOption"
        Me.chk_CGSTOption.Size = New System.Drawing.Size(300, 22)
        Me.chk_CGSTOption.Text = "Ledger from column"
        Me.GroupBox11.Controls.Add(Me.chk_CGSTasHeader)
        Me.chk_CGSTasHeader.Location = New System.Drawing.Point(8, 48)
        Me.chk_CGSTasHeader.Name = "chk_CGSTasHeader"
        Me.chk_CGSTasHeader.Size = New System.Drawing.Size(300, 22)
        Me.chk_CGSTasHeader.Text = "Header as ledger"
        Me.GroupBox11.Controls.Add(Me.Label30)
        Me.Label30.Location = New System.Drawing.Point(8, 77)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(120, 20)
        Me.Label30.Text = "Ledger Column :"
        Me.GroupBox11.Controls.Add(Me.cb_CGSTLedger)
        Me.cb_CGSTLedger.Location = New System.Drawing.Point(133, 74)
        Me.cb_CGSTLedger.Name = "cb_CGSTLedger"
        Me.cb_CGSTLedger.Size = New System.Drawing.Size(180, 24)
        Me.cb_CGSTLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupBox11.Controls.Add(Me.Label32)
        Me.Label32.Location = New System.Drawing.Point(8, 105)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(120, 20)
        Me.Label32.Text = "Ledger Name :"
        Me.GroupBox11.Controls.Add(Me.txt_CGSTLedger)
        Me.txt_CGSTLedger.Location = New System.Drawing.Point(133, 102)
        Me.txt_CGSTLedger.Name = "txt_CGSTLedger"
        Me.txt_CGSTLedger.Size = New System.Drawing.Size(180, 24)
        Me.GroupBox11.Controls.Add(Me.Label33)
        Me.Label33.Location = New System.Drawing.Point(8, 133)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(120, 20)
        Me.Label33.Text = "Amount :"
        Me.GroupBox11.Controls.Add(Me.cb_CGSTAmt)
        Me.cb_CGSTAmt.Location = New System.Drawing.Point(133, 130)
        Me.cb_CGSTAmt.Name = "cb_CGSTAmt"
        Me.cb_CGSTAmt.Size = New System.Drawing.Size(180, 24)
        Me.cb_CGSTAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleEntry.Controls.Add(Me.GroupBox12)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Text = "SGST"
        Me.GroupBox12.Size = New System.Drawing.Size(325, 164)
        Me.GroupBox12.Controls.Add(Me.chk_SGSTOption)
        Me.chk_SGSTOption.Location = New System.Drawing.Point(8, 22)
        Me.chk_SGSTOption.Name = "chk_SGSTOption"
        Me.chk_SGSTOption.Size = New System.Drawing.Size(300, 22)
        Me.chk_SGSTOption.Text = "Ledger from column"
        Me.GroupBox12.Controls.Add(Me.chk_SGSTAsLedger)
        Me.chk_SGSTAsLedger.Location = New System.Drawing.Point(8, 48)
        Me.chk_SGSTAsLedger.Name = "chk_SGSTAsLedger"
        Me.chk_SGSTAsLedger.Size = New System.Drawing.Size(300, 22)
        Me.chk_SGSTAsLedger.Text = "Header as ledger"
        Me.GroupBox12.Controls.Add(Me.Label34)
        Me.Label34.Location = New System.Drawing.Point(8, 77)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(120, 20)
        Me.Label34.Text = "Ledger Column :"
        Me.GroupBox12.Controls.Add(Me.cb_SGSTLedger)
        Me.cb_SGSTLedger.Location = New System.Drawing.Point(133, 74)
        Me.cb_SGSTLedger.Name = "cb_SGSTLedger"
        Me.cb_SGSTLedger.Size = New System.Drawing.Size(180, 24)
        Me.cb_SGSTLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupBox12.Controls.Add(Me.Label35)
        Me.Label35.Location = New System.Drawing.Point(8, 105)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(120, 20)
        Me.Label35.Text = "Ledger Name :"
        Me.GroupBox12.Controls.Add(Me.txt_SGSTLedger)
        Me.txt_SGSTLedger.Location = New System.Drawing.Point(133, 102)
        Me.txt_SGSTLedger.Name = "txt_SGSTLedger"
        Me.txt_SGSTLedger.Size = New System.Drawing.Size(180, 24)
        Me.GroupBox12.Controls.Add(Me.Label36)
        Me.Label36.Location = New System.Drawing.Point(8, 133)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(120, 20)
        Me.Label36.Text = "Amount :"
        Me.GroupBox12.Controls.Add(Me.cb_SGSTAmt)
        Me.cb_SGSTAmt.Location = New System.Drawing.Point(133, 130)
        Me.cb_SGSTAmt.Name = "cb_SGSTAmt"
        Me.cb_SGSTAmt.Size = New System.Drawing.Size(180, 24)
        Me.cb_SGSTAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleEntry.Controls.Add(Me.GroupBox13)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Text = "Cess / Others"
        Me.GroupBox13.Size = New System.Drawing.Size(325, 164)
        Me.GroupBox13.Controls.Add(Me.chk_OthersOption)
        Me.chk_OthersOption.Location = New System.Drawing.Point(8, 22)
        Me.chk_OthersOption.Name = "chk_OthersOption"
        Me.chk_OthersOption.Size = New System.Drawing.Size(300, 22)
        Me.chk_OthersOption.Text = "Ledger from column"
        Me.GroupBox13.Controls.Add(Me.chk_CessAsHeader)
        Me.chk_CessAsHeader.Location = New System.Drawing.Point(8, 48)
        Me.chk_CessAsHeader.Name = "chk_CessAsHeader"
        Me.chk_CessAsHeader.Size = New System.Drawing.Size(300, 22)
        Me.chk_CessAsHeader.Text = "Header as ledger"
        Me.GroupBox13.Controls.Add(Me.Label37)
        Me.Label37.Location = New System.Drawing.Point(8, 77)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(120, 20)
        Me.Label37.Text = "Ledger Column :"
        Me.GroupBox13.Controls.Add(Me.cb_CessLedger)
        Me.cb_CessLedger.Location = New System.Drawing.Point(133, 74)
        Me.cb_CessLedger.Name = "cb_CessLedger"
        Me.cb_CessLedger.Size = New System.Drawing.Size(180, 24)
        Me.cb_CessLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupBox13.Controls.Add(Me.Label38)
        Me.Label38.Location = New System.Drawing.Point(8, 105)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(120, 20)
        Me.Label38.Text = "Ledger Name :"
        Me.GroupBox13.Controls.Add(Me.txt_CessLedger)
        Me.txt_CessLedger.Location = New System.Drawing.Point(133, 102)
        Me.txt_CessLedger.Name = "txt_CessLedger"
        Me.txt_CessLedger.Size = New System.Drawing.Size(180, 24)
        Me.GroupBox13.Controls.Add(Me.Label39)
        Me.Label39.Location = New System.Drawing.Point(8, 133)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(120, 20)
        Me.Label39.Text = "Amount :"
        Me.GroupBox13.Controls.Add(Me.cb_CessAmt)
        Me.cb_CessAmt.Location = New System.Drawing.Point(133, 130)
        Me.cb_CessAmt.Name = "cb_CessAmt"
        Me.cb_CessAmt.Size = New System.Drawing.Size(180, 24)
        Me.cb_CessAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleEntry.Controls.Add(Me.GroupBox17)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Text = "Discount"
        Me.GroupBox17.Size = New System.Drawing.Size(325, 164)
        Me.GroupBox17.Controls.Add(Me.chk_discountOption)
        Me.chk_discountOption.Location = New System.Drawing.Point(8, 22)
        Me.chk_discountOption.Name = "chk_discountOption"
        Me.chk_discountOption.Size = New System.Drawing.Size(300, 22)
        Me.chk_discountOption.Text = "Ledger from column"
        Me.GroupBox17.Controls.Add(Me.chk_discountAsHeader)
        Me.chk_discountAsHeader.Location = New System.Drawing.Point(8, 48)
        Me.chk_discountAsHeader.Name = "chk_discountAsHeader"
        Me.chk_discountAsHeader.Size = New System.Drawing.Size(300, 22)
        Me.chk_discountAsHeader.Text = "Header as ledger"
        Me.GroupBox17.Controls.Add(Me.Label75)
        Me.Label75.Location = New System.Drawing.Point(8, 77)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(120, 20)
        Me.Label75.Text = "Ledger Column :"
        Me.GroupBox17.Controls.Add(Me.cb_discountLedger)
        Me.cb_discountLedger.Location = New System.Drawing.Point(133, 74)
        Me.cb_discountLedger.Name = "cb_discountLedger"
        Me.cb_discountLedger.Size = New System.Drawing.Size(180, 24)
        Me.cb_discountLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupBox17.Controls.Add(Me.Label80)
        Me.Label80.Location = New System.Drawing.Point(8, 105)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(120, 20)
        Me.Label80.Text = "Ledger Name :"
        Me.GroupBox17.Controls.Add(Me.txt_DiscountLedger)
        Me.txt_DiscountLedger.Location = New System.Drawing.Point(133, 102)
        Me.txt_DiscountLedger.Name = "txt_DiscountLedger"
        Me.txt_DiscountLedger.Size = New System.Drawing.Size(180, 24)
        Me.GroupBox17.Controls.Add(Me.Label74)
        Me.Label74.Location = New System.Drawing.Point(8, 133)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(120, 20)
        Me.Label74.Text = "Discount Amt :"
        Me.GroupBox17.Controls.Add(Me.cb_discountAmt)
        Me.cb_discountAmt.Location = New System.Drawing.Point(133, 130)
        Me.cb_discountAmt.Name = "cb_discountAmt"
        Me.cb_discountAmt.Size = New System.Drawing.Size(180, 24)
        Me.cb_discountAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_SingleEntry.Controls.Add(Me.GroupBox18)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Text = "Round Off"
        Me.GroupBox18.Size = New System.Drawing.Size(325, 164)
        Me.GroupBox18.Controls.Add(Me.chk_roundoffOption)
        Me.chk_roundoffOption.Location = New System.Drawing.Point(8, 22)
        Me.chk_roundoffOption.Name = "chk_roundoffOption"
        Me.chk_roundoffOption.Size = New System.Drawing.Size(300, 22)
        Me.chk_roundoffOption.Text = "Ledger from column"
        Me.GroupBox18.Controls.Add(Me.chk_roundoffAsHeader)
        Me.chk_roundoffAsHeader.Location = New System.Drawing.Point(8, 48)
        Me.chk_roundoffAsHeader.Name = "chk_roundoffAsHeader"
        Me.chk_roundoffAsHeader.Size = New System.Drawing.Size(300, 22)
        Me.chk_roundoffAsHeader.Text = "Header as ledger"
        Me.GroupBox18.Controls.Add(Me.Label82)
        Me.Label82.Location = New System.Drawing.Point(8, 77)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(120, 20)
        Me.Label82.Text = "Ledger Column :"
        Me.GroupBox18.Controls.Add(Me.cb_roundoffLedger)
        Me.cb_roundoffLedger.Location = New System.Drawing.Point(133, 74)
        Me.cb_roundoffLedger.Name = "cb_roundoffLedger"
        Me.cb_roundoffLedger.Size = New System.Drawing.Size(180, 24)
        Me.cb_roundoffLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupBox18.Controls.Add(Me.Label81)
        Me.Label81.Location = New System.Drawing.Point(8, 105)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(120, 20)
        Me.Label81.Text = "Ledger Name :"
        Me.GroupBox18.Controls.Add(Me.txt_RoundOffLedger)
        Me.txt_RoundOffLedger.Location = New System.Drawing.Point(133, 102)
        Me.txt_RoundOffLedger.Name = "txt_RoundOffLedger"
        Me.txt_RoundOffLedger.Size = New System.Drawing.Size(180, 24)
        Me.GroupBox18.Controls.Add(Me.Label83)
        Me.Label83.Location = New System.Drawing.Point(8, 133)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(120, 20)
        Me.Label83.Text = "Amount :"
        Me.GroupBox18.Controls.Add(Me.cb_roundoffAmt)
        Me.cb_roundoffAmt.Location = New System.Drawing.Point(133, 130)
        Me.cb_roundoffAmt.Name = "cb_roundoffAmt"
        Me.cb_roundoffAmt.Size = New System.Drawing.Size(180, 24)
        Me.cb_roundoffAmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Panel4.Controls.Add(Me.grp_MultipleRowsEntry)
        Me.grp_MultipleRowsEntry.Name = "grp_MultipleRowsEntry"
        Me.grp_MultipleRowsEntry.Text = "Multiple Rows"
        Me.grp_MultipleRowsEntry.Size = New System.Drawing.Size(440, 678)
        Me.grp_SingleEntryMultiple.Location = New System.Drawing.Point(8, 22)
        Me.grp_AutoMultiple.Location = New System.Drawing.Point(8, 194)
        Me.grp_MultipleRowsEntry.Controls.Add(Me.grp_SingleEntryMultiple)
        Me.grp_SingleEntryMultiple.Name = "grp_SingleEntryMultiple"
        Me.grp_SingleEntryMultiple.Text = "Amount Columns"
        Me.grp_SingleEntryMultiple.Size = New System.Drawing.Size(325, 168)
        Me.grp_SingleEntryMultiple.Controls.Add(Me.Label31)
        Me.Label31.Location = New System.Drawing.Point(8, 25)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(120, 20)
        Me.Label31.Text = "GST Sales Amt :"
        Me.grp_SingleEntryMultiple.Controls.Add(Me.cb_GSTSalesAmt2)
        Me.cb_GSTSalesAmt2.Location = New System.Drawing.Point(133, 22)
        Me.cb_GSTSalesAmt2.Name = "cb_GSTSalesAmt2"
        Me.cb_GSTSalesAmt2.Size = New System.Drawing.Size(180, 24)
        Me.cb_GSTSalesAmt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_SingleEntryMultiple.Controls.Add(Me.Label23)
        Me.Label23.Location = New System.Drawing.Point(8, 53)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(120, 20)
        Me.Label23.Text = "Amount :"
        Me.grp_SingleEntryMultiple.Controls.Add(Me.cb_IGSTAmt2)
        Me.cb_IGSTAmt2.Location = New System.Drawing.Point(133, 50)
        Me.cb_IGSTAmt2.Name = "cb_IGSTAmt2"
        Me.cb_IGSTAmt2.Size = New System.Drawing.Size(180, 24)
        Me.cb_IGSTAmt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_SingleEntryMultiple.Controls.Add(Me.Label24)
        Me.Label24.Location = New System.Drawing.Point(8, 81)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(120, 20)
        Me.Label24.Text = "Amount :"
        Me.grp_SingleEntryMultiple.Controls.Add(Me.cb_CGSTAmt2)
        Me.cb_CGSTAmt2.Location = New System.Drawing.Point(133, 78)
        Me.cb_CGSTAmt2.Name = "cb_CGSTAmt2"
        Me.cb_CGSTAmt2.Size = New System.Drawing.Size(180, 24)
        Me.cb_CGSTAmt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_SingleEntryMultiple.Controls.Add(Me.Label25)
        Me.Label25.Location = New System.Drawing.Point(8, 109)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(120, 20)
        Me.Label25.Text = "Amount :"
        Me.grp_SingleEntryMultiple.Controls.Add(Me.cb_SGSTAmt2)
        Me.cb_SGSTAmt2.Location = New System.Drawing.Point(133, 106)
        Me.cb_SGSTAmt2.Name = "cb_SGSTAmt2"
        Me.cb_SGSTAmt2.Size = New System.Drawing.Size(180, 24)
        Me.cb_SGSTAmt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_SingleEntryMultiple.Controls.Add(Me.Label40)
        Me.Label40.Location = New System.Drawing.Point(8, 137)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(120, 20)
        Me.Label40.Text = "Amount :"
        Me.grp_SingleEntryMultiple.Controls.Add(Me.cb_CessAmt2)
        Me.cb_CessAmt2.Location = New System.Drawing.Point(133, 134)
        Me.cb_CessAmt2.Name = "cb_CessAmt2"
        Me.cb_CessAmt2.Size = New System.Drawing.Size(180, 24)
        Me.cb_CessAmt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_MultipleRowsEntry.Controls.Add(Me.grp_AutoMultiple)
        Me.grp_AutoMultiple.Name = "grp_AutoMultiple"
        Me.grp_AutoMultiple.Text = "Rate-wise Ledgers"
        Me.grp_AutoMultiple.Size = New System.Drawing.Size(420, 474)
        Me.grp_AutoMultiple.Controls.Add(Me.chk_ConnectToTallyTransType)
        Me.chk_ConnectToTallyTransType.Location = New System.Drawing.Point(8, 22)
        Me.chk_ConnectToTallyTransType.Name = "chk_ConnectToTallyTransType"
        Me.chk_ConnectToTallyTransType.Size = New System.Drawing.Size(300, 22)
        Me.chk_ConnectToTallyTransType.Text = "Connect To Tally Trans Type"
        Me.grp_AutoMultiple.Controls.Add(Me.rb_ParentIGST)
        Me.rb_ParentIGST.Location = New System.Drawing.Point(8, 48)
        Me.rb_ParentIGST.Name = "rb_ParentIGST"
        Me.rb_ParentIGST.Size = New System.Drawing.Size(150, 24)
        Me.rb_ParentIGST.Text = "Parent IGST"
        Me.grp_AutoMultiple.Controls.Add(Me.rb_ParentSGSTCGST)
        Me.rb_ParentSGSTCGST.Location = New System.Drawing.Point(8, 76)
        Me.rb_ParentSGSTCGST.Name = "rb_ParentSGSTCGST"
        Me.rb_ParentSGSTCGST.Size = New System.Drawing.Size(150, 24)
        Me.rb_ParentSGSTCGST.Text = "Parent SGSTCGST"
        Me.grp_AutoMultiple.Controls.Add(Me.Label41)
        Me.Label41.Location = New System.Drawing.Point(8, 107)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(120, 20)
        Me.Label41.Text = "Column To Segragate IGST :"
        Me.grp_AutoMultiple.Controls.Add(Me.cb_ColumnToSegragateIGST)
        Me.cb_ColumnToSegragateIGST.Location = New System.Drawing.Point(133, 104)
        Me.cb_ColumnToSegragateIGST.Name = "cb_ColumnToSegragateIGST"
        Me.cb_ColumnToSegragateIGST.Size = New System.Drawing.Size(180, 24)
        Me.cb_ColumnToSegragateIGST.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_AutoMultiple.Controls.Add(Me.dgv_SegrgatedDataIGST)
        Me.dgv_SegrgatedDataIGST.Location = New System.Drawing.Point(8, 132)
        Me.dgv_SegrgatedDataIGST.Name = "dgv_SegrgatedDataIGST"
        Me.dgv_SegrgatedDataIGST.Size = New System.Drawing.Size(400, 150)
        Me.grp_AutoMultiple.Controls.Add(Me.Label15)
        Me.Label15.Location = New System.Drawing.Point(8, 289)
        Me.grp_AutoMultiple.Controls.Add(Me.cb_ColumnToSegragateCGSTSGST)
        Me.cb_ColumnToSegragateCGSTSGST.Location = New System.Drawing.Point(133, 286)
        Me.cb_ColumnToSegragateCGSTSGST.Name = "cb_ColumnToSegragateCGSTSGST"
        Me.cb_ColumnToSegragateCGSTSGST.Size = New System.Drawing.Size(180, 24)
        Me.cb_ColumnToSegragateCGSTSGST.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.grp_AutoMultiple.Controls.Add(Me.dgv_SegrgatedDataCGSTSGST)
        Me.dgv_SegrgatedDataCGSTSGST.Location = New System.Drawing.Point(8, 314)
        Me.dgv_SegrgatedDataCGSTSGST.Name = "dgv_SegrgatedDataCGSTSGST"
        Me.dgv_SegrgatedDataCGSTSGST.Size = New System.Drawing.Size(400, 150)
        Me.Panel4.Controls.Add(Me.grp_MultipleColumnsEntry)
        Me.grp_MultipleColumnsEntry.Name = "grp_MultipleColumnsEntry"
        Me.grp_MultipleColumnsEntry.Text = "Amount Columns"
        Me.grp_MultipleColumnsEntry.Size = New System.Drawing.Size(420, 274)
        Me.grp_MultipleColumnsEntry.Controls.Add(Me.Label16)
        Me.Label16.Location = New System.Drawing.Point(8, 22)
        Me.grp_MultipleColumnsEntry.Controls.Add(Me.dgv_MutlipleColumnsEntry)
        Me.dgv_MutlipleColumnsEntry.Location = New System.Drawing.Point(8, 46)
        Me.dgv_MutlipleColumnsEntry.Name = "dgv_MutlipleColumnsEntry"
        Me.dgv_MutlipleColumnsEntry.Size = New System.Drawing.Size(400, 150)
        Me.grp_MultipleColumnsEntry.Controls.Add(Me.btn_AdditionalDetails)
        Me.btn_AdditionalDetails.Location = New System.Drawing.Point(8, 200)
        Me.btn_AdditionalDetails.Name = "btn_AdditionalDetails"
        Me.btn_AdditionalDetails.Size = New System.Drawing.Size(120, 30)
        Me.btn_AdditionalDetails.Text = "Additional Details"
        Me.grp_MultipleColumnsEntry.Controls.Add(Me.Btn_Mul_Next)
        Me.Btn_Mul_Next.Location = New System.Drawing.Point(8, 234)
        Me.Btn_Mul_Next.Name = "Btn_Mul_Next"
        Me.Btn_Mul_Next.Size = New System.Drawing.Size(120, 30)
        Me.Btn_Mul_Next.Text = "Mul Next"
        Me.dgv_SalesData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.VchNumber, Me.VchType, Me.PartyName, Me.DebitAmt, Me.GSTSales, Me.CreditAmount, Me.IGSTLedger, Me.IGST, Me.SGSTLedger, Me.SGST, Me.CGSTLedger, Me.CGST, Me.CessLedger, Me.Cess, Me.RoundOffLedger, Me.RoundOff, Me.DiscountLedger, Me.Discount, Me.PackingChargesLedger, Me.PackingCharges, Me.Ledger1, Me.LedgerAmt1, Me.Ledger2, Me.LedgerAmt2, Me.Ledger3, Me.LedgerAmt3, Me.Ledger4, Me.LedgerAmt4, Me.Ledger5, Me.LedgerAmt5, Me.Ledger6, Me.LedgerAmt6, Me.TransType, Me.PartyLedgerName, Me.BuyerName, Me.ValueDate, Me.SalesRefNo, Me.EnteredBy, Me.InstNo, Me.BillDueDate, Me.GSTIN, Me.GSTRegType, Me.PAN, Me.VATTinNo, Me.CSTNo, Me.Address1, Me.Address2, Me.Address3, Me.Country, Me.StateName, Me.PlaceOfSupply, Me.CostCategory, Me.CostCentre, Me.CCDebit, Me.CCCredit, Me.BillType, Me.BillRefName, Me.BWDebit, Me.BWCredit, Me.BillCreditPeriod, Me.ItemName, Me.Quantity, Me.Rate, Me.UOM, Me.ItemLedger, Me.Godown, Me.Narration, Me.LedgerWiseNarration, Me.Ledger7, Me.LedgerAmt7, Me.Ledger8, Me.LedgerAmt8, Me.Ledger9, Me.LedgerAmt9, Me.Ledger10, Me.LedgerAmt10, Me.MailingName, Me.PartyAddress1, Me.PartyAddress2, Me.PartyAddress3, Me.LedStateName, Me.CountryName, Me.PartyGSTIN, Me.Place_Of_Supply})
        Me.dgv_MutlipleColumnsEntry.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LedgerName})
        Me.GSTSales.HeaderText = "GSTSales"
        Me.GSTSales.Name = "GSTSales"
        Me.GSTSales.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.IGSTLedger.HeaderText = "IGSTLedger"
        Me.IGSTLedger.Name = "IGSTLedger"
        Me.IGSTLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.IGST.HeaderText = "IGST"
        Me.IGST.Name = "IGST"
        Me.IGST.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SGSTLedger.HeaderText = "SGSTLedger"
        Me.SGSTLedger.Name = "SGSTLedger"
        Me.SGSTLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SGST.HeaderText = "SGST"
        Me.SGST.Name = "SGST"
        Me.SGST.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CGSTLedger.HeaderText = "CGSTLedger"
        Me.CGSTLedger.Name = "CGSTLedger"
        Me.CGSTLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CGST.HeaderText = "CGST"
        Me.CGST.Name = "CGST"
        Me.CGST.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CessLedger.HeaderText = "CessLedger"
        Me.CessLedger.Name = "CessLedger"
        Me.CessLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Cess.HeaderText = "Cess"
        Me.Cess.Name = "Cess"
        Me.Cess.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RoundOffLedger.HeaderText = "RoundOffLedger"
        Me.RoundOffLedger.Name = "RoundOffLedger"
        Me.RoundOffLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RoundOff.HeaderText = "RoundOff"
        Me.RoundOff.Name = "RoundOff"
        Me.RoundOff.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DiscountLedger.HeaderText = "DiscountLedger"
        Me.DiscountLedger.Name = "DiscountLedger"
        Me.DiscountLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Discount.HeaderText = "Discount"
        Me.Discount.Name = "Discount"
        Me.Discount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PackingChargesLedger.HeaderText = "PackingChargesLedger"
        Me.PackingChargesLedger.Name = "PackingChargesLedger"
        Me.PackingChargesLedger.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PackingCharges.HeaderText = "PackingCharges"
        Me.PackingCharges.Name = "PackingCharges"
        Me.PackingCharges.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger1.HeaderText = "Ledger1"
        Me.Ledger1.Name = "Ledger1"
        Me.Ledger1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt1.HeaderText = "LedgerAmt1"
        Me.LedgerAmt1.Name = "LedgerAmt1"
        Me.LedgerAmt1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger2.HeaderText = "Ledger2"
        Me.Ledger2.Name = "Ledger2"
        Me.Ledger2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt2.HeaderText = "LedgerAmt2"
        Me.LedgerAmt2.Name = "LedgerAmt2"
        Me.LedgerAmt2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger3.HeaderText = "Ledger3"
        Me.Ledger3.Name = "Ledger3"
        Me.Ledger3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt3.HeaderText = "LedgerAmt3"
        Me.LedgerAmt3.Name = "LedgerAmt3"
        Me.LedgerAmt3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger4.HeaderText = "Ledger4"
        Me.Ledger4.Name = "Ledger4"
        Me.Ledger4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt4.HeaderText = "LedgerAmt4"
        Me.LedgerAmt4.Name = "LedgerAmt4"
        Me.LedgerAmt4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger5.HeaderText = "Ledger5"
        Me.Ledger5.Name = "Ledger5"
        Me.Ledger5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt5.HeaderText = "LedgerAmt5"
        Me.LedgerAmt5.Name = "LedgerAmt5"
        Me.LedgerAmt5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger6.HeaderText = "Ledger6"
        Me.Ledger6.Name = "Ledger6"
        Me.Ledger6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt6.HeaderText = "LedgerAmt6"
        Me.LedgerAmt6.Name = "LedgerAmt6"
        Me.LedgerAmt6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SalesRefNo.HeaderText = "SalesRefNo"
        Me.SalesRefNo.Name = "SalesRefNo"
        Me.SalesRefNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Address2.HeaderText = "Address2"
        Me.Address2.Name = "Address2"
        Me.Address2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Address3.HeaderText = "Address3"
        Me.Address3.Name = "Address3"
        Me.Address3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger7.HeaderText = "Ledger7"
        Me.Ledger7.Name = "Ledger7"
        Me.Ledger7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt7.HeaderText = "LedgerAmt7"
        Me.LedgerAmt7.Name = "LedgerAmt7"
        Me.LedgerAmt7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger8.HeaderText = "Ledger8"
        Me.Ledger8.Name = "Ledger8"
        Me.Ledger8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt8.HeaderText = "LedgerAmt8"
        Me.LedgerAmt8.Name = "LedgerAmt8"
        Me.LedgerAmt8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger9.HeaderText = "Ledger9"
        Me.Ledger9.Name = "Ledger9"
        Me.Ledger9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt9.HeaderText = "LedgerAmt9"
        Me.LedgerAmt9.Name = "LedgerAmt9"
        Me.LedgerAmt9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ledger10.HeaderText = "Ledger10"
        Me.Ledger10.Name = "Ledger10"
        Me.Ledger10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerAmt10.HeaderText = "LedgerAmt10"
        Me.LedgerAmt10.Name = "LedgerAmt10"
        Me.LedgerAmt10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MailingName.HeaderText = "MailingName"
        Me.MailingName.Name = "MailingName"
        Me.MailingName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyAddress1.HeaderText = "PartyAddress1"
        Me.PartyAddress1.Name = "PartyAddress1"
        Me.PartyAddress1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyAddress2.HeaderText = "PartyAddress2"
        Me.PartyAddress2.Name = "PartyAddress2"
        Me.PartyAddress2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyAddress3.HeaderText = "PartyAddress3"
        Me.PartyAddress3.Name = "PartyAddress3"
        Me.PartyAddress3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedStateName.HeaderText = "LedStateName"
        Me.LedStateName.Name = "LedStateName"
        Me.LedStateName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CountryName.HeaderText = "CountryName"
        Me.CountryName.Name = "CountryName"
        Me.CountryName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyGSTIN.HeaderText = "PartyGSTIN"
        Me.PartyGSTIN.Name = "PartyGSTIN"
        Me.PartyGSTIN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Place_Of_Supply.HeaderText = "Place_Of_Supply"
        Me.Place_Of_Supply.Name = "Place_Of_Supply"
        Me.Place_Of_Supply.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LedgerName.HeaderText = "LedgerName"
        Me.LedgerName.Name = "LedgerName"
        Me.LedgerName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cb_SelectDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectDate.FormattingEnabled = True
        Me.cb_SelectDate.Location = New System.Drawing.Point(203, 92)
        Me.cb_SelectDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SelectDate.Name = "cb_SelectDate"
        Me.cb_SelectDate.Size = New System.Drawing.Size(277, 24)
        Me.cb_SelectDate.TabIndex = 47
        Me.GroupBox4.Controls.Add(Me.cb_SelectDate)
        Me.cb_LedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerName.FormattingEnabled = True
        Me.cb_LedgerName.Location = New System.Drawing.Point(141, 54)
        Me.cb_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LedgerName.Name = "cb_LedgerName"
        Me.cb_LedgerName.Size = New System.Drawing.Size(277, 24)
        Me.cb_LedgerName.TabIndex = 53
        Me.GroupBox1.Controls.Add(Me.cb_LedgerName)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1043, 783)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "Frm_SalesData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sales"
    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btn_FillData As System.Windows.Forms.Button
    Friend WithEvents cb_VchType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cb_SelectDate As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cb_VchNumber As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grp_BankDetails As System.Windows.Forms.GroupBox
    Friend WithEvents chk_LoadTallyData As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cb_CompanyName As System.Windows.Forms.ComboBox
    Friend WithEvents txt_CompanyName As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tab_Statistics As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Statistics As System.Windows.Forms.DataGridView
    Friend WithEvents Col1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_FormView As System.Windows.Forms.Button
    Friend WithEvents btn_Help As System.Windows.Forms.Button
    Friend WithEvents btn_DeleteUnwantedRows As System.Windows.Forms.Button
    Friend WithEvents btn_ExportToExcel As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_ImportBankStatement As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Activesheet As System.Windows.Forms.RadioButton
    Friend WithEvents grp_BrowseData As System.Windows.Forms.GroupBox
    Friend WithEvents btn_BrowsePath As System.Windows.Forms.Button
    Friend WithEvents txt_BrowsePath As System.Windows.Forms.TextBox
    Friend WithEvents cb_worksheets As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cb_PlaceOfSupply As System.Windows.Forms.ComboBox
    Friend WithEvents cb_GSTRegType As System.Windows.Forms.ComboBox
    Friend WithEvents cb_GSTIN As System.Windows.Forms.ComboBox
    Friend WithEvents dgv_SalesData As System.Windows.Forms.DataGridView
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_MultipleTrans As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SingleTrans As System.Windows.Forms.RadioButton
    Friend WithEvents grp_selectTypeofEntry As System.Windows.Forms.GroupBox
    Friend WithEvents rb_AutoEntry As System.Windows.Forms.RadioButton
    Friend WithEvents rb_ManualEntry As System.Windows.Forms.RadioButton
    Friend WithEvents btn_Next As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents grp_MultipleType As System.Windows.Forms.GroupBox
End Class
