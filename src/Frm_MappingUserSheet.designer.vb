Partial Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_MappingUserSheet))
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.txt_companyName = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cb_SelectConfigSettings = New System.Windows.Forms.ComboBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.rb_Multiple = New System.Windows.Forms.RadioButton()
        Me.rb_DRCRLedger = New System.Windows.Forms.RadioButton()
        Me.rb_SingleLedger = New System.Windows.Forms.RadioButton()
        Me.Panel_MultipleLedgers = New System.Windows.Forms.Panel()
        Me.chkl_OtherLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.cb_PartyLedgerName = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Panel_DRCRLedger = New System.Windows.Forms.Panel()
        Me.cb_CRLedger = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cb_DebitLedger = New System.Windows.Forms.ComboBox()
        Me.lbl_SecondLedgerName = New System.Windows.Forms.Label()
        Me.Panel_SingleLedger = New System.Windows.Forms.Panel()
        Me.cb_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chk_Accounting = New System.Windows.Forms.CheckBox()
        Me.chk_CostCentre = New System.Windows.Forms.CheckBox()
        Me.chk_Inventory = New System.Windows.Forms.CheckBox()
        Me.chk_BillWise = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cb_VoucherNarration = New System.Windows.Forms.ComboBox()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.cb_VchNumber = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cb_VchType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_SelectDate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Grp_DRCRColumns = New System.Windows.Forms.GroupBox()
        Me.PAnel_SPlitBY = New System.Windows.Forms.Panel()
        Me.rb_NegativeSign = New System.Windows.Forms.RadioButton()
        Me.rb_DRCR = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rb_TwoColDrCr = New System.Windows.Forms.RadioButton()
        Me.cb_Credit = New System.Windows.Forms.ComboBox()
        Me.rb_OneColDrCr = New System.Windows.Forms.RadioButton()
        Me.lbl_depAmt = New System.Windows.Forms.Label()
        Me.lbl_withdrAmt = New System.Windows.Forms.Label()
        Me.cb_Debit = New System.Windows.Forms.ComboBox()
        Me.Grp_DRCRLEdgerAmount = New System.Windows.Forms.GroupBox()
        Me.cb_DRCRLedgerAmount = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Grp_Inventory = New System.Windows.Forms.GroupBox()
        Me.cb_Godown = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cb_LedgerItem = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cb_Rate = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cb_Qty = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cb_UOM = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cb_ItemName = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Grp_CostCentres = New System.Windows.Forms.GroupBox()
        Me.Chk_Dr_Amt_as_CC_DR = New System.Windows.Forms.CheckBox()
        Me.cb_CCCredit = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cb_CostCentre = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cb_CCDebit = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cb_Category = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Grp_BillWise = New System.Windows.Forms.GroupBox()
        Me.cb_CreditPeriod = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cb_BWCredit = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cb_RefName = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cb_BWDebit = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cb_BillType = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.cb_BillDueDate = New System.Windows.Forms.ComboBox()
        Me.lbl_BillDueDate = New System.Windows.Forms.Label()
        Me.cb_PartyName = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cb_ValueDate = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cb_InstNo = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cb_EnteredBy = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.cb_RefNo = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cb_BuyerName = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cb_GSTIN = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cb_CSTNo = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cb_GSTRegType = New System.Windows.Forms.ComboBox()
        Me.cb_Pan = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cb_VatTinNo = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cb_Address2 = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.cb_Address3 = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.cb_Address1 = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.cb_Country = New System.Windows.Forms.ComboBox()
        Me.cb_StateName = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.cb_PlaceOfSupply = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cb_LedgerWiseNarration = New System.Windows.Forms.ComboBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cb_InvoiceDate = New System.Windows.Forms.ComboBox()
        Me.cb_B2CCustNameUnregisteredDealerDiscount = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cb_InvoiceNum = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.cb_BatchNum = New System.Windows.Forms.ComboBox()
        Me.cb_TermsOfDelivery = New System.Windows.Forms.ComboBox()
        Me.cb_TermsOfPayment = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.cb_OrderDate = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.cb_TransporterNameReasonCode = New System.Windows.Forms.ComboBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.cb_OrderNo = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.cb_LRNo = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cb_DestinationBuyerDNDate = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.cb_DelRecDate = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cb_DelRecNoteNo = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btn_SaveConfiguration = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.Panel_MultipleLedgers.SuspendLayout()
        Me.Panel_DRCRLedger.SuspendLayout()
        Me.Panel_SingleLedger.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_DRCRColumns.SuspendLayout()
        Me.PAnel_SPlitBY.SuspendLayout()
        Me.Grp_DRCRLEdgerAmount.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Grp_Inventory.SuspendLayout()
        Me.Grp_CostCentres.SuspendLayout()
        Me.Grp_BillWise.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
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
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(812, 652)
        Me.TabControl1.TabIndex = 3
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.txt_companyName)
        Me.Input.Controls.Add(Me.Label58)
        Me.Input.Controls.Add(Me.GroupBox7)
        Me.Input.Controls.Add(Me.GroupBox8)
        Me.Input.Controls.Add(Me.GroupBox6)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Controls.Add(Me.Grp_DRCRColumns)
        Me.Input.Controls.Add(Me.Grp_DRCRLEdgerAmount)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(804, 618)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Mandatory - Acc"
        '
        'txt_companyName
        '
        Me.txt_companyName.Location = New System.Drawing.Point(511, 27)
        Me.txt_companyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_companyName.Name = "txt_companyName"
        Me.txt_companyName.Size = New System.Drawing.Size(248, 22)
        Me.txt_companyName.TabIndex = 76
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(347, 31)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(145, 16)
        Me.Label58.TabIndex = 75
        Me.Label58.Text = "Enter Company Name :"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cb_SelectConfigSettings)
        Me.GroupBox7.Location = New System.Drawing.Point(9, 7)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(299, 64)
        Me.GroupBox7.TabIndex = 74
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Select Configuration :"
        '
        'cb_SelectConfigSettings
        '
        Me.cb_SelectConfigSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectConfigSettings.FormattingEnabled = True
        Me.cb_SelectConfigSettings.Location = New System.Drawing.Point(17, 23)
        Me.cb_SelectConfigSettings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SelectConfigSettings.Name = "cb_SelectConfigSettings"
        Me.cb_SelectConfigSettings.Size = New System.Drawing.Size(264, 24)
        Me.cb_SelectConfigSettings.TabIndex = 4
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rb_Multiple)
        Me.GroupBox8.Controls.Add(Me.rb_DRCRLedger)
        Me.GroupBox8.Controls.Add(Me.rb_SingleLedger)
        Me.GroupBox8.Controls.Add(Me.Panel_MultipleLedgers)
        Me.GroupBox8.Controls.Add(Me.Panel_DRCRLedger)
        Me.GroupBox8.Controls.Add(Me.Panel_SingleLedger)
        Me.GroupBox8.Location = New System.Drawing.Point(7, 234)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(784, 249)
        Me.GroupBox8.TabIndex = 72
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Select Ledger Column Type :"
        '
        'rb_Multiple
        '
        Me.rb_Multiple.AutoSize = True
        Me.rb_Multiple.Location = New System.Drawing.Point(619, 22)
        Me.rb_Multiple.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Multiple.Name = "rb_Multiple"
        Me.rb_Multiple.Size = New System.Drawing.Size(74, 20)
        Me.rb_Multiple.TabIndex = 10
        Me.rb_Multiple.Text = "Multiple"
        Me.rb_Multiple.UseVisualStyleBackColor = True
        '
        'rb_DRCRLedger
        '
        Me.rb_DRCRLedger.AutoSize = True
        Me.rb_DRCRLedger.Location = New System.Drawing.Point(301, 22)
        Me.rb_DRCRLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_DRCRLedger.Name = "rb_DRCRLedger"
        Me.rb_DRCRLedger.Size = New System.Drawing.Size(162, 20)
        Me.rb_DRCRLedger.TabIndex = 9
        Me.rb_DRCRLedger.Text = "Dr Ledger && Cr Ledger"
        Me.rb_DRCRLedger.UseVisualStyleBackColor = True
        '
        'rb_SingleLedger
        '
        Me.rb_SingleLedger.AutoSize = True
        Me.rb_SingleLedger.Checked = True
        Me.rb_SingleLedger.Location = New System.Drawing.Point(96, 22)
        Me.rb_SingleLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleLedger.Name = "rb_SingleLedger"
        Me.rb_SingleLedger.Size = New System.Drawing.Size(66, 20)
        Me.rb_SingleLedger.TabIndex = 8
        Me.rb_SingleLedger.TabStop = True
        Me.rb_SingleLedger.Text = "Single"
        Me.rb_SingleLedger.UseVisualStyleBackColor = True
        '
        'Panel_MultipleLedgers
        '
        Me.Panel_MultipleLedgers.Controls.Add(Me.chkl_OtherLedgers)
        Me.Panel_MultipleLedgers.Controls.Add(Me.Label54)
        Me.Panel_MultipleLedgers.Controls.Add(Me.cb_PartyLedgerName)
        Me.Panel_MultipleLedgers.Controls.Add(Me.Label53)
        Me.Panel_MultipleLedgers.Location = New System.Drawing.Point(8, 50)
        Me.Panel_MultipleLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel_MultipleLedgers.Name = "Panel_MultipleLedgers"
        Me.Panel_MultipleLedgers.Size = New System.Drawing.Size(768, 190)
        Me.Panel_MultipleLedgers.TabIndex = 12
        Me.Panel_MultipleLedgers.Visible = False
        '
        'chkl_OtherLedgers
        '
        Me.chkl_OtherLedgers.CheckOnClick = True
        Me.chkl_OtherLedgers.FormattingEnabled = True
        Me.chkl_OtherLedgers.Location = New System.Drawing.Point(441, 31)
        Me.chkl_OtherLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_OtherLedgers.Name = "chkl_OtherLedgers"
        Me.chkl_OtherLedgers.Size = New System.Drawing.Size(317, 123)
        Me.chkl_OtherLedgers.TabIndex = 7
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(437, 7)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(201, 16)
        Me.Label54.TabIndex = 6
        Me.Label54.Text = "Other Ledger Columns (with amt):"
        '
        'cb_PartyLedgerName
        '
        Me.cb_PartyLedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PartyLedgerName.FormattingEnabled = True
        Me.cb_PartyLedgerName.Location = New System.Drawing.Point(24, 31)
        Me.cb_PartyLedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PartyLedgerName.Name = "cb_PartyLedgerName"
        Me.cb_PartyLedgerName.Size = New System.Drawing.Size(264, 24)
        Me.cb_PartyLedgerName.TabIndex = 5
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(20, 7)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(130, 16)
        Me.Label53.TabIndex = 4
        Me.Label53.Text = "Party Ledger Name :"
        '
        'Panel_DRCRLedger
        '
        Me.Panel_DRCRLedger.Controls.Add(Me.cb_CRLedger)
        Me.Panel_DRCRLedger.Controls.Add(Me.Label6)
        Me.Panel_DRCRLedger.Controls.Add(Me.cb_DebitLedger)
        Me.Panel_DRCRLedger.Controls.Add(Me.lbl_SecondLedgerName)
        Me.Panel_DRCRLedger.Location = New System.Drawing.Point(8, 60)
        Me.Panel_DRCRLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel_DRCRLedger.Name = "Panel_DRCRLedger"
        Me.Panel_DRCRLedger.Size = New System.Drawing.Size(768, 73)
        Me.Panel_DRCRLedger.TabIndex = 8
        '
        'cb_CRLedger
        '
        Me.cb_CRLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CRLedger.FormattingEnabled = True
        Me.cb_CRLedger.Location = New System.Drawing.Point(495, 26)
        Me.cb_CRLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CRLedger.Name = "cb_CRLedger"
        Me.cb_CRLedger.Size = New System.Drawing.Size(264, 24)
        Me.cb_CRLedger.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(405, 30)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Cr Ledger :"
        '
        'cb_DebitLedger
        '
        Me.cb_DebitLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DebitLedger.FormattingEnabled = True
        Me.cb_DebitLedger.Location = New System.Drawing.Point(111, 26)
        Me.cb_DebitLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DebitLedger.Name = "cb_DebitLedger"
        Me.cb_DebitLedger.Size = New System.Drawing.Size(264, 24)
        Me.cb_DebitLedger.TabIndex = 12
        '
        'lbl_SecondLedgerName
        '
        Me.lbl_SecondLedgerName.AutoSize = True
        Me.lbl_SecondLedgerName.Location = New System.Drawing.Point(24, 30)
        Me.lbl_SecondLedgerName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_SecondLedgerName.Name = "lbl_SecondLedgerName"
        Me.lbl_SecondLedgerName.Size = New System.Drawing.Size(73, 16)
        Me.lbl_SecondLedgerName.TabIndex = 11
        Me.lbl_SecondLedgerName.Text = "Dr Ledger :"
        '
        'Panel_SingleLedger
        '
        Me.Panel_SingleLedger.Controls.Add(Me.cb_LedgerName)
        Me.Panel_SingleLedger.Controls.Add(Me.Label4)
        Me.Panel_SingleLedger.Location = New System.Drawing.Point(8, 60)
        Me.Panel_SingleLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel_SingleLedger.Name = "Panel_SingleLedger"
        Me.Panel_SingleLedger.Size = New System.Drawing.Size(768, 73)
        Me.Panel_SingleLedger.TabIndex = 11
        '
        'cb_LedgerName
        '
        Me.cb_LedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerName.FormattingEnabled = True
        Me.cb_LedgerName.Location = New System.Drawing.Point(271, 23)
        Me.cb_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LedgerName.Name = "cb_LedgerName"
        Me.cb_LedgerName.Size = New System.Drawing.Size(264, 24)
        Me.cb_LedgerName.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(164, 27)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Ledger Name :"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chk_Accounting)
        Me.GroupBox6.Controls.Add(Me.chk_CostCentre)
        Me.GroupBox6.Controls.Add(Me.chk_Inventory)
        Me.GroupBox6.Controls.Add(Me.chk_BillWise)
        Me.GroupBox6.Location = New System.Drawing.Point(9, 79)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(783, 55)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Select Type :"
        '
        'chk_Accounting
        '
        Me.chk_Accounting.AutoSize = True
        Me.chk_Accounting.Checked = True
        Me.chk_Accounting.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_Accounting.Enabled = False
        Me.chk_Accounting.Location = New System.Drawing.Point(59, 23)
        Me.chk_Accounting.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Accounting.Name = "chk_Accounting"
        Me.chk_Accounting.Size = New System.Drawing.Size(95, 20)
        Me.chk_Accounting.TabIndex = 4
        Me.chk_Accounting.Text = "Accounting"
        Me.chk_Accounting.UseVisualStyleBackColor = True
        '
        'chk_CostCentre
        '
        Me.chk_CostCentre.AutoSize = True
        Me.chk_CostCentre.Location = New System.Drawing.Point(429, 23)
        Me.chk_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_CostCentre.Name = "chk_CostCentre"
        Me.chk_CostCentre.Size = New System.Drawing.Size(98, 20)
        Me.chk_CostCentre.TabIndex = 2
        Me.chk_CostCentre.Text = "Cost Centre"
        Me.chk_CostCentre.UseVisualStyleBackColor = True
        '
        'chk_Inventory
        '
        Me.chk_Inventory.AutoSize = True
        Me.chk_Inventory.Location = New System.Drawing.Point(248, 23)
        Me.chk_Inventory.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Inventory.Name = "chk_Inventory"
        Me.chk_Inventory.Size = New System.Drawing.Size(83, 20)
        Me.chk_Inventory.TabIndex = 1
        Me.chk_Inventory.Text = "Inventory"
        Me.chk_Inventory.UseVisualStyleBackColor = True
        '
        'chk_BillWise
        '
        Me.chk_BillWise.AutoSize = True
        Me.chk_BillWise.Location = New System.Drawing.Point(632, 23)
        Me.chk_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_BillWise.Name = "chk_BillWise"
        Me.chk_BillWise.Size = New System.Drawing.Size(81, 20)
        Me.chk_BillWise.TabIndex = 3
        Me.chk_BillWise.Text = "Bill Wise"
        Me.chk_BillWise.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.cb_VoucherNarration)
        Me.GroupBox1.Controls.Add(Me.Chk_ISOptional)
        Me.GroupBox1.Controls.Add(Me.cb_VchNumber)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cb_VchType)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cb_SelectDate)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 138)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(784, 90)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Accounting Fields :"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(420, 57)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(68, 16)
        Me.Label21.TabIndex = 87
        Me.Label21.Text = "Narration :"
        '
        'cb_VoucherNarration
        '
        Me.cb_VoucherNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VoucherNarration.FormattingEnabled = True
        Me.cb_VoucherNarration.Location = New System.Drawing.Point(503, 53)
        Me.cb_VoucherNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VoucherNarration.Name = "cb_VoucherNarration"
        Me.cb_VoucherNarration.Size = New System.Drawing.Size(264, 24)
        Me.cb_VoucherNarration.TabIndex = 88
        '
        'Chk_ISOptional
        '
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(537, 55)
        Me.Chk_ISOptional.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(132, 20)
        Me.Chk_ISOptional.TabIndex = 86
        Me.Chk_ISOptional.Text = "Optional Voucher"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        Me.Chk_ISOptional.Visible = False
        '
        'cb_VchNumber
        '
        Me.cb_VchNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VchNumber.FormattingEnabled = True
        Me.cb_VchNumber.Location = New System.Drawing.Point(119, 52)
        Me.cb_VchNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VchNumber.Name = "cb_VchNumber"
        Me.cb_VchNumber.Size = New System.Drawing.Size(260, 24)
        Me.cb_VchNumber.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(41, 55)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Vch No. :"
        '
        'cb_VchType
        '
        Me.cb_VchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VchType.FormattingEnabled = True
        Me.cb_VchType.Location = New System.Drawing.Point(503, 18)
        Me.cb_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VchType.Name = "cb_VchType"
        Me.cb_VchType.Size = New System.Drawing.Size(264, 24)
        Me.cb_VchType.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(412, 22)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Vchr Type :"
        '
        'cb_SelectDate
        '
        Me.cb_SelectDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SelectDate.FormattingEnabled = True
        Me.cb_SelectDate.Location = New System.Drawing.Point(119, 18)
        Me.cb_SelectDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_SelectDate.Name = "cb_SelectDate"
        Me.cb_SelectDate.Size = New System.Drawing.Size(260, 24)
        Me.cb_SelectDate.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 22)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Date :"
        '
        'Grp_DRCRColumns
        '
        Me.Grp_DRCRColumns.Controls.Add(Me.PAnel_SPlitBY)
        Me.Grp_DRCRColumns.Controls.Add(Me.rb_TwoColDrCr)
        Me.Grp_DRCRColumns.Controls.Add(Me.cb_Credit)
        Me.Grp_DRCRColumns.Controls.Add(Me.rb_OneColDrCr)
        Me.Grp_DRCRColumns.Controls.Add(Me.lbl_depAmt)
        Me.Grp_DRCRColumns.Controls.Add(Me.lbl_withdrAmt)
        Me.Grp_DRCRColumns.Controls.Add(Me.cb_Debit)
        Me.Grp_DRCRColumns.Location = New System.Drawing.Point(7, 492)
        Me.Grp_DRCRColumns.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DRCRColumns.Name = "Grp_DRCRColumns"
        Me.Grp_DRCRColumns.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DRCRColumns.Size = New System.Drawing.Size(784, 114)
        Me.Grp_DRCRColumns.TabIndex = 71
        Me.Grp_DRCRColumns.TabStop = False
        Me.Grp_DRCRColumns.Text = "Dr / Cr Columns :"
        '
        'PAnel_SPlitBY
        '
        Me.PAnel_SPlitBY.Controls.Add(Me.rb_NegativeSign)
        Me.PAnel_SPlitBY.Controls.Add(Me.rb_DRCR)
        Me.PAnel_SPlitBY.Controls.Add(Me.Label5)
        Me.PAnel_SPlitBY.Location = New System.Drawing.Point(191, 41)
        Me.PAnel_SPlitBY.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PAnel_SPlitBY.Name = "PAnel_SPlitBY"
        Me.PAnel_SPlitBY.Size = New System.Drawing.Size(432, 33)
        Me.PAnel_SPlitBY.TabIndex = 72
        '
        'rb_NegativeSign
        '
        Me.rb_NegativeSign.AutoSize = True
        Me.rb_NegativeSign.Location = New System.Drawing.Point(231, 6)
        Me.rb_NegativeSign.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_NegativeSign.Name = "rb_NegativeSign"
        Me.rb_NegativeSign.Size = New System.Drawing.Size(113, 20)
        Me.rb_NegativeSign.TabIndex = 2
        Me.rb_NegativeSign.Text = "Negative Sign"
        Me.rb_NegativeSign.UseVisualStyleBackColor = True
        '
        'rb_DRCR
        '
        Me.rb_DRCR.AutoSize = True
        Me.rb_DRCR.Checked = True
        Me.rb_DRCR.Location = New System.Drawing.Point(111, 6)
        Me.rb_DRCR.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_DRCR.Name = "rb_DRCR"
        Me.rb_DRCR.Size = New System.Drawing.Size(71, 20)
        Me.rb_DRCR.TabIndex = 1
        Me.rb_DRCR.TabStop = True
        Me.rb_DRCR.Text = "DR/CR"
        Me.rb_DRCR.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 7)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Split By :"
        '
        'rb_TwoColDrCr
        '
        Me.rb_TwoColDrCr.AutoSize = True
        Me.rb_TwoColDrCr.Checked = True
        Me.rb_TwoColDrCr.Location = New System.Drawing.Point(277, 12)
        Me.rb_TwoColDrCr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_TwoColDrCr.Name = "rb_TwoColDrCr"
        Me.rb_TwoColDrCr.Size = New System.Drawing.Size(54, 20)
        Me.rb_TwoColDrCr.TabIndex = 71
        Me.rb_TwoColDrCr.TabStop = True
        Me.rb_TwoColDrCr.Text = "Two"
        Me.rb_TwoColDrCr.UseVisualStyleBackColor = True
        '
        'cb_Credit
        '
        Me.cb_Credit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Credit.FormattingEnabled = True
        Me.cb_Credit.Location = New System.Drawing.Point(511, 81)
        Me.cb_Credit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Credit.Name = "cb_Credit"
        Me.cb_Credit.Size = New System.Drawing.Size(264, 24)
        Me.cb_Credit.TabIndex = 11
        '
        'rb_OneColDrCr
        '
        Me.rb_OneColDrCr.AutoSize = True
        Me.rb_OneColDrCr.Location = New System.Drawing.Point(455, 12)
        Me.rb_OneColDrCr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_OneColDrCr.Name = "rb_OneColDrCr"
        Me.rb_OneColDrCr.Size = New System.Drawing.Size(53, 20)
        Me.rb_OneColDrCr.TabIndex = 70
        Me.rb_OneColDrCr.Text = "One"
        Me.rb_OneColDrCr.UseVisualStyleBackColor = True
        '
        'lbl_depAmt
        '
        Me.lbl_depAmt.AutoSize = True
        Me.lbl_depAmt.Location = New System.Drawing.Point(16, 85)
        Me.lbl_depAmt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_depAmt.Name = "lbl_depAmt"
        Me.lbl_depAmt.Size = New System.Drawing.Size(74, 16)
        Me.lbl_depAmt.TabIndex = 52
        Me.lbl_depAmt.Text = "Debit Amt : "
        '
        'lbl_withdrAmt
        '
        Me.lbl_withdrAmt.AutoSize = True
        Me.lbl_withdrAmt.Location = New System.Drawing.Point(417, 85)
        Me.lbl_withdrAmt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_withdrAmt.Name = "lbl_withdrAmt"
        Me.lbl_withdrAmt.Size = New System.Drawing.Size(77, 16)
        Me.lbl_withdrAmt.TabIndex = 50
        Me.lbl_withdrAmt.Text = "Credit Amt : "
        '
        'cb_Debit
        '
        Me.cb_Debit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Debit.FormattingEnabled = True
        Me.cb_Debit.Location = New System.Drawing.Point(119, 81)
        Me.cb_Debit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Debit.Name = "cb_Debit"
        Me.cb_Debit.Size = New System.Drawing.Size(260, 24)
        Me.cb_Debit.TabIndex = 9
        '
        'Grp_DRCRLEdgerAmount
        '
        Me.Grp_DRCRLEdgerAmount.Controls.Add(Me.cb_DRCRLedgerAmount)
        Me.Grp_DRCRLEdgerAmount.Controls.Add(Me.Label52)
        Me.Grp_DRCRLEdgerAmount.Location = New System.Drawing.Point(7, 489)
        Me.Grp_DRCRLEdgerAmount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DRCRLEdgerAmount.Name = "Grp_DRCRLEdgerAmount"
        Me.Grp_DRCRLEdgerAmount.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_DRCRLEdgerAmount.Size = New System.Drawing.Size(784, 112)
        Me.Grp_DRCRLEdgerAmount.TabIndex = 73
        Me.Grp_DRCRLEdgerAmount.TabStop = False
        Me.Grp_DRCRLEdgerAmount.Text = "Amount Column :"
        '
        'cb_DRCRLedgerAmount
        '
        Me.cb_DRCRLedgerAmount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DRCRLedgerAmount.FormattingEnabled = True
        Me.cb_DRCRLedgerAmount.Location = New System.Drawing.Point(309, 38)
        Me.cb_DRCRLedgerAmount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DRCRLedgerAmount.Name = "cb_DRCRLedgerAmount"
        Me.cb_DRCRLedgerAmount.Size = New System.Drawing.Size(264, 24)
        Me.cb_DRCRLedgerAmount.TabIndex = 51
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(232, 42)
        Me.Label52.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(61, 16)
        Me.Label52.TabIndex = 52
        Me.Label52.Text = "Amount : "
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Grp_Inventory)
        Me.TabPage3.Controls.Add(Me.Grp_CostCentres)
        Me.TabPage3.Controls.Add(Me.Grp_BillWise)
        Me.TabPage3.Location = New System.Drawing.Point(4, 30)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(804, 618)
        Me.TabPage3.TabIndex = 4
        Me.TabPage3.Text = "Mandatory - Inv/CC/BW"
        '
        'Grp_Inventory
        '
        Me.Grp_Inventory.Controls.Add(Me.cb_Godown)
        Me.Grp_Inventory.Controls.Add(Me.Label57)
        Me.Grp_Inventory.Controls.Add(Me.cb_LedgerItem)
        Me.Grp_Inventory.Controls.Add(Me.Label11)
        Me.Grp_Inventory.Controls.Add(Me.cb_Rate)
        Me.Grp_Inventory.Controls.Add(Me.Label9)
        Me.Grp_Inventory.Controls.Add(Me.cb_Qty)
        Me.Grp_Inventory.Controls.Add(Me.Label10)
        Me.Grp_Inventory.Controls.Add(Me.cb_UOM)
        Me.Grp_Inventory.Controls.Add(Me.Label8)
        Me.Grp_Inventory.Controls.Add(Me.cb_ItemName)
        Me.Grp_Inventory.Controls.Add(Me.Label7)
        Me.Grp_Inventory.Location = New System.Drawing.Point(7, 15)
        Me.Grp_Inventory.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inventory.Name = "Grp_Inventory"
        Me.Grp_Inventory.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Inventory.Size = New System.Drawing.Size(784, 116)
        Me.Grp_Inventory.TabIndex = 4
        Me.Grp_Inventory.TabStop = False
        Me.Grp_Inventory.Text = "Inventory Fields :"
        Me.Grp_Inventory.Visible = False
        '
        'cb_Godown
        '
        Me.cb_Godown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Godown.FormattingEnabled = True
        Me.cb_Godown.Location = New System.Drawing.Point(507, 81)
        Me.cb_Godown.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Godown.Name = "cb_Godown"
        Me.cb_Godown.Size = New System.Drawing.Size(264, 24)
        Me.cb_Godown.TabIndex = 17
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(429, 85)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(63, 16)
        Me.Label57.TabIndex = 16
        Me.Label57.Text = "Godown :"
        '
        'cb_LedgerItem
        '
        Me.cb_LedgerItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerItem.FormattingEnabled = True
        Me.cb_LedgerItem.Location = New System.Drawing.Point(123, 81)
        Me.cb_LedgerItem.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LedgerItem.Name = "cb_LedgerItem"
        Me.cb_LedgerItem.Size = New System.Drawing.Size(260, 24)
        Me.cb_LedgerItem.TabIndex = 15
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(41, 85)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Ledger :"
        '
        'cb_Rate
        '
        Me.cb_Rate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Rate.FormattingEnabled = True
        Me.cb_Rate.Location = New System.Drawing.Point(507, 48)
        Me.cb_Rate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Rate.Name = "cb_Rate"
        Me.cb_Rate.Size = New System.Drawing.Size(264, 24)
        Me.cb_Rate.TabIndex = 13
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(451, 52)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(42, 16)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Rate :"
        '
        'cb_Qty
        '
        Me.cb_Qty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Qty.FormattingEnabled = True
        Me.cb_Qty.Location = New System.Drawing.Point(123, 48)
        Me.cb_Qty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Qty.Name = "cb_Qty"
        Me.cb_Qty.Size = New System.Drawing.Size(260, 24)
        Me.cb_Qty.TabIndex = 11
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 52)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 16)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Quantity :"
        '
        'cb_UOM
        '
        Me.cb_UOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_UOM.FormattingEnabled = True
        Me.cb_UOM.Location = New System.Drawing.Point(507, 15)
        Me.cb_UOM.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_UOM.Name = "cb_UOM"
        Me.cb_UOM.Size = New System.Drawing.Size(264, 24)
        Me.cb_UOM.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(448, 18)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "UOM :"
        '
        'cb_ItemName
        '
        Me.cb_ItemName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ItemName.FormattingEnabled = True
        Me.cb_ItemName.Location = New System.Drawing.Point(123, 15)
        Me.cb_ItemName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ItemName.Name = "cb_ItemName"
        Me.cb_ItemName.Size = New System.Drawing.Size(260, 24)
        Me.cb_ItemName.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 18)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Item Name :"
        '
        'Grp_CostCentres
        '
        Me.Grp_CostCentres.Controls.Add(Me.Chk_Dr_Amt_as_CC_DR)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CCCredit)
        Me.Grp_CostCentres.Controls.Add(Me.Label13)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CostCentre)
        Me.Grp_CostCentres.Controls.Add(Me.Label14)
        Me.Grp_CostCentres.Controls.Add(Me.cb_CCDebit)
        Me.Grp_CostCentres.Controls.Add(Me.Label15)
        Me.Grp_CostCentres.Controls.Add(Me.cb_Category)
        Me.Grp_CostCentres.Controls.Add(Me.Label16)
        Me.Grp_CostCentres.Location = New System.Drawing.Point(7, 144)
        Me.Grp_CostCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentres.Name = "Grp_CostCentres"
        Me.Grp_CostCentres.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentres.Size = New System.Drawing.Size(784, 86)
        Me.Grp_CostCentres.TabIndex = 5
        Me.Grp_CostCentres.TabStop = False
        Me.Grp_CostCentres.Text = "Cost Centre Fields :"
        Me.Grp_CostCentres.Visible = False
        '
        'Chk_Dr_Amt_as_CC_DR
        '
        Me.Chk_Dr_Amt_as_CC_DR.AutoSize = True
        Me.Chk_Dr_Amt_as_CC_DR.Location = New System.Drawing.Point(567, 20)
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
        Me.cb_CCCredit.Location = New System.Drawing.Point(381, 50)
        Me.cb_CCCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCCredit.Name = "cb_CCCredit"
        Me.cb_CCCredit.Size = New System.Drawing.Size(177, 24)
        Me.cb_CCCredit.TabIndex = 13
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(320, 54)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 16)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Credit :"
        '
        'cb_CostCentre
        '
        Me.cb_CostCentre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCentre.FormattingEnabled = True
        Me.cb_CostCentre.Location = New System.Drawing.Point(120, 50)
        Me.cb_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CostCentre.Name = "cb_CostCentre"
        Me.cb_CostCentre.Size = New System.Drawing.Size(183, 24)
        Me.cb_CostCentre.TabIndex = 11
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(9, 54)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(82, 16)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "Cost Centre :"
        '
        'cb_CCDebit
        '
        Me.cb_CCDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CCDebit.FormattingEnabled = True
        Me.cb_CCDebit.Location = New System.Drawing.Point(381, 17)
        Me.cb_CCDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CCDebit.Name = "cb_CCDebit"
        Me.cb_CCDebit.Size = New System.Drawing.Size(177, 24)
        Me.cb_CCDebit.TabIndex = 9
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(323, 21)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 16)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "Debit :"
        '
        'cb_Category
        '
        Me.cb_Category.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Category.FormattingEnabled = True
        Me.cb_Category.Location = New System.Drawing.Point(120, 17)
        Me.cb_Category.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Category.Name = "cb_Category"
        Me.cb_Category.Size = New System.Drawing.Size(183, 24)
        Me.cb_Category.TabIndex = 7
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(19, 21)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 16)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Catgegory :"
        '
        'Grp_BillWise
        '
        Me.Grp_BillWise.Controls.Add(Me.cb_CreditPeriod)
        Me.Grp_BillWise.Controls.Add(Me.Label12)
        Me.Grp_BillWise.Controls.Add(Me.cb_BWCredit)
        Me.Grp_BillWise.Controls.Add(Me.Label17)
        Me.Grp_BillWise.Controls.Add(Me.cb_RefName)
        Me.Grp_BillWise.Controls.Add(Me.Label18)
        Me.Grp_BillWise.Controls.Add(Me.cb_BWDebit)
        Me.Grp_BillWise.Controls.Add(Me.Label19)
        Me.Grp_BillWise.Controls.Add(Me.cb_BillType)
        Me.Grp_BillWise.Controls.Add(Me.Label20)
        Me.Grp_BillWise.Location = New System.Drawing.Point(8, 246)
        Me.Grp_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Name = "Grp_BillWise"
        Me.Grp_BillWise.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BillWise.Size = New System.Drawing.Size(784, 114)
        Me.Grp_BillWise.TabIndex = 6
        Me.Grp_BillWise.TabStop = False
        Me.Grp_BillWise.Text = "Bill Wise Fields :"
        Me.Grp_BillWise.Visible = False
        '
        'cb_CreditPeriod
        '
        Me.cb_CreditPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CreditPeriod.FormattingEnabled = True
        Me.cb_CreditPeriod.Location = New System.Drawing.Point(123, 81)
        Me.cb_CreditPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CreditPeriod.Name = "cb_CreditPeriod"
        Me.cb_CreditPeriod.Size = New System.Drawing.Size(260, 24)
        Me.cb_CreditPeriod.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 85)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(91, 16)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Credit Period :"
        '
        'cb_BWCredit
        '
        Me.cb_BWCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWCredit.FormattingEnabled = True
        Me.cb_BWCredit.Location = New System.Drawing.Point(507, 50)
        Me.cb_BWCredit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWCredit.Name = "cb_BWCredit"
        Me.cb_BWCredit.Size = New System.Drawing.Size(264, 24)
        Me.cb_BWCredit.TabIndex = 13
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(445, 54)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 16)
        Me.Label17.TabIndex = 12
        Me.Label17.Text = "Credit :"
        '
        'cb_RefName
        '
        Me.cb_RefName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_RefName.FormattingEnabled = True
        Me.cb_RefName.Location = New System.Drawing.Point(123, 50)
        Me.cb_RefName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_RefName.Name = "cb_RefName"
        Me.cb_RefName.Size = New System.Drawing.Size(260, 24)
        Me.cb_RefName.TabIndex = 11
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(17, 54)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(77, 16)
        Me.Label18.TabIndex = 10
        Me.Label18.Text = "Ref. Name :"
        '
        'cb_BWDebit
        '
        Me.cb_BWDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BWDebit.FormattingEnabled = True
        Me.cb_BWDebit.Location = New System.Drawing.Point(507, 17)
        Me.cb_BWDebit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BWDebit.Name = "cb_BWDebit"
        Me.cb_BWDebit.Size = New System.Drawing.Size(264, 24)
        Me.cb_BWDebit.TabIndex = 9
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(448, 21)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(45, 16)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Debit :"
        '
        'cb_BillType
        '
        Me.cb_BillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillType.FormattingEnabled = True
        Me.cb_BillType.Location = New System.Drawing.Point(123, 17)
        Me.cb_BillType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillType.Name = "cb_BillType"
        Me.cb_BillType.Size = New System.Drawing.Size(260, 24)
        Me.cb_BillType.TabIndex = 7
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(32, 21)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(66, 16)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "Bill Type :"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Panel2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 30)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(804, 618)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Accounting Optional"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.GroupBox4)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(4, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(796, 610)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cb_TransType)
        Me.GroupBox5.Controls.Add(Me.Label51)
        Me.GroupBox5.Controls.Add(Me.cb_BillDueDate)
        Me.GroupBox5.Controls.Add(Me.lbl_BillDueDate)
        Me.GroupBox5.Controls.Add(Me.cb_PartyName)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.cb_ValueDate)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.cb_InstNo)
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.cb_EnteredBy)
        Me.GroupBox5.Controls.Add(Me.Label38)
        Me.GroupBox5.Controls.Add(Me.cb_RefNo)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.cb_BuyerName)
        Me.GroupBox5.Controls.Add(Me.Label36)
        Me.GroupBox5.Location = New System.Drawing.Point(4, 6)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(783, 171)
        Me.GroupBox5.TabIndex = 39
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "General :"
        '
        'cb_TransType
        '
        Me.cb_TransType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransType.FormattingEnabled = True
        Me.cb_TransType.Location = New System.Drawing.Point(112, 26)
        Me.cb_TransType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TransType.Name = "cb_TransType"
        Me.cb_TransType.Size = New System.Drawing.Size(264, 24)
        Me.cb_TransType.TabIndex = 39
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(15, 30)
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
        Me.cb_BillDueDate.Location = New System.Drawing.Point(504, 127)
        Me.cb_BillDueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BillDueDate.Name = "cb_BillDueDate"
        Me.cb_BillDueDate.Size = New System.Drawing.Size(264, 24)
        Me.cb_BillDueDate.TabIndex = 37
        Me.cb_BillDueDate.Visible = False
        '
        'lbl_BillDueDate
        '
        Me.lbl_BillDueDate.AutoSize = True
        Me.lbl_BillDueDate.Location = New System.Drawing.Point(396, 130)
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
        Me.cb_PartyName.Location = New System.Drawing.Point(504, 26)
        Me.cb_PartyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PartyName.Name = "cb_PartyName"
        Me.cb_PartyName.Size = New System.Drawing.Size(264, 24)
        Me.cb_PartyName.TabIndex = 13
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(405, 30)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(84, 16)
        Me.Label24.TabIndex = 12
        Me.Label24.Text = "Party Name :"
        '
        'cb_ValueDate
        '
        Me.cb_ValueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ValueDate.FormattingEnabled = True
        Me.cb_ValueDate.Location = New System.Drawing.Point(504, 60)
        Me.cb_ValueDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_ValueDate.Name = "cb_ValueDate"
        Me.cb_ValueDate.Size = New System.Drawing.Size(264, 24)
        Me.cb_ValueDate.TabIndex = 11
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(408, 64)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 16)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "Value Date :"
        '
        'cb_InstNo
        '
        Me.cb_InstNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InstNo.FormattingEnabled = True
        Me.cb_InstNo.Location = New System.Drawing.Point(112, 127)
        Me.cb_InstNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_InstNo.Name = "cb_InstNo"
        Me.cb_InstNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_InstNo.TabIndex = 7
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(37, 130)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(57, 16)
        Me.Label23.TabIndex = 6
        Me.Label23.Text = "Inst. No :"
        '
        'cb_EnteredBy
        '
        Me.cb_EnteredBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_EnteredBy.FormattingEnabled = True
        Me.cb_EnteredBy.Location = New System.Drawing.Point(504, 94)
        Me.cb_EnteredBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_EnteredBy.Name = "cb_EnteredBy"
        Me.cb_EnteredBy.Size = New System.Drawing.Size(264, 24)
        Me.cb_EnteredBy.TabIndex = 35
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(409, 97)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(79, 16)
        Me.Label38.TabIndex = 34
        Me.Label38.Text = "Entered By :"
        '
        'cb_RefNo
        '
        Me.cb_RefNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_RefNo.FormattingEnabled = True
        Me.cb_RefNo.Location = New System.Drawing.Point(112, 94)
        Me.cb_RefNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_RefNo.Name = "cb_RefNo"
        Me.cb_RefNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_RefNo.TabIndex = 5
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(37, 97)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 16)
        Me.Label22.TabIndex = 4
        Me.Label22.Text = "Ref. No :"
        '
        'cb_BuyerName
        '
        Me.cb_BuyerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BuyerName.FormattingEnabled = True
        Me.cb_BuyerName.Location = New System.Drawing.Point(112, 60)
        Me.cb_BuyerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BuyerName.Name = "cb_BuyerName"
        Me.cb_BuyerName.Size = New System.Drawing.Size(264, 24)
        Me.cb_BuyerName.TabIndex = 31
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(11, 64)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(88, 16)
        Me.Label36.TabIndex = 30
        Me.Label36.Text = "Buyer Name :"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cb_GSTIN)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.cb_CSTNo)
        Me.GroupBox4.Controls.Add(Me.Label34)
        Me.GroupBox4.Controls.Add(Me.cb_GSTRegType)
        Me.GroupBox4.Controls.Add(Me.cb_Pan)
        Me.GroupBox4.Controls.Add(Me.Label35)
        Me.GroupBox4.Controls.Add(Me.Label33)
        Me.GroupBox4.Controls.Add(Me.cb_VatTinNo)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 268)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(783, 129)
        Me.GroupBox4.TabIndex = 38
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Identification Number :"
        '
        'cb_GSTIN
        '
        Me.cb_GSTIN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTIN.FormattingEnabled = True
        Me.cb_GSTIN.Location = New System.Drawing.Point(112, 23)
        Me.cb_GSTIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTIN.Name = "cb_GSTIN"
        Me.cb_GSTIN.Size = New System.Drawing.Size(264, 24)
        Me.cb_GSTIN.TabIndex = 23
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(43, 27)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(54, 16)
        Me.Label30.TabIndex = 22
        Me.Label30.Text = "GSTIN :"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(57, 60)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(41, 16)
        Me.Label29.TabIndex = 24
        Me.Label29.Text = "PAN :"
        '
        'cb_CSTNo
        '
        Me.cb_CSTNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CSTNo.FormattingEnabled = True
        Me.cb_CSTNo.Location = New System.Drawing.Point(112, 91)
        Me.cb_CSTNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_CSTNo.Name = "cb_CSTNo"
        Me.cb_CSTNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_CSTNo.TabIndex = 25
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(36, 95)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(61, 16)
        Me.Label34.TabIndex = 26
        Me.Label34.Text = "CST No :"
        '
        'cb_GSTRegType
        '
        Me.cb_GSTRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTRegType.FormattingEnabled = True
        Me.cb_GSTRegType.Location = New System.Drawing.Point(504, 23)
        Me.cb_GSTRegType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_GSTRegType.Name = "cb_GSTRegType"
        Me.cb_GSTRegType.Size = New System.Drawing.Size(264, 24)
        Me.cb_GSTRegType.TabIndex = 33
        '
        'cb_Pan
        '
        Me.cb_Pan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Pan.FormattingEnabled = True
        Me.cb_Pan.Location = New System.Drawing.Point(112, 57)
        Me.cb_Pan.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Pan.Name = "cb_Pan"
        Me.cb_Pan.Size = New System.Drawing.Size(264, 24)
        Me.cb_Pan.TabIndex = 27
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(385, 27)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(105, 16)
        Me.Label35.TabIndex = 32
        Me.Label35.Text = "GST Reg Type :"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(403, 60)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(86, 16)
        Me.Label33.TabIndex = 28
        Me.Label33.Text = "VAT TIN No :"
        '
        'cb_VatTinNo
        '
        Me.cb_VatTinNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_VatTinNo.FormattingEnabled = True
        Me.cb_VatTinNo.Location = New System.Drawing.Point(504, 57)
        Me.cb_VatTinNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_VatTinNo.Name = "cb_VatTinNo"
        Me.cb_VatTinNo.Size = New System.Drawing.Size(264, 24)
        Me.cb_VatTinNo.TabIndex = 29
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cb_Address2)
        Me.GroupBox3.Controls.Add(Me.Label56)
        Me.GroupBox3.Controls.Add(Me.cb_Address3)
        Me.GroupBox3.Controls.Add(Me.Label55)
        Me.GroupBox3.Controls.Add(Me.cb_Address1)
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.cb_Country)
        Me.GroupBox3.Controls.Add(Me.cb_StateName)
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.cb_PlaceOfSupply)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 415)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(783, 121)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Location :"
        '
        'cb_Address2
        '
        Me.cb_Address2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address2.FormattingEnabled = True
        Me.cb_Address2.Location = New System.Drawing.Point(504, 21)
        Me.cb_Address2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Address2.Name = "cb_Address2"
        Me.cb_Address2.Size = New System.Drawing.Size(264, 24)
        Me.cb_Address2.TabIndex = 25
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(416, 25)
        Me.Label56.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(74, 16)
        Me.Label56.TabIndex = 24
        Me.Label56.Text = "Address 2 :"
        '
        'cb_Address3
        '
        Me.cb_Address3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address3.FormattingEnabled = True
        Me.cb_Address3.Location = New System.Drawing.Point(112, 54)
        Me.cb_Address3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Address3.Name = "cb_Address3"
        Me.cb_Address3.Size = New System.Drawing.Size(264, 24)
        Me.cb_Address3.TabIndex = 23
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(24, 58)
        Me.Label55.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(74, 16)
        Me.Label55.TabIndex = 22
        Me.Label55.Text = "Address 3 :"
        '
        'cb_Address1
        '
        Me.cb_Address1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Address1.FormattingEnabled = True
        Me.cb_Address1.Location = New System.Drawing.Point(112, 21)
        Me.cb_Address1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Address1.Name = "cb_Address1"
        Me.cb_Address1.Size = New System.Drawing.Size(264, 24)
        Me.cb_Address1.TabIndex = 15
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(24, 25)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(74, 16)
        Me.Label27.TabIndex = 14
        Me.Label27.Text = "Address 1 :"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(432, 58)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(58, 16)
        Me.Label32.TabIndex = 18
        Me.Label32.Text = "Country :"
        '
        'cb_Country
        '
        Me.cb_Country.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Country.FormattingEnabled = True
        Me.cb_Country.Location = New System.Drawing.Point(504, 54)
        Me.cb_Country.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_Country.Name = "cb_Country"
        Me.cb_Country.Size = New System.Drawing.Size(264, 24)
        Me.cb_Country.TabIndex = 19
        '
        'cb_StateName
        '
        Me.cb_StateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_StateName.FormattingEnabled = True
        Me.cb_StateName.Location = New System.Drawing.Point(112, 87)
        Me.cb_StateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_StateName.Name = "cb_StateName"
        Me.cb_StateName.Size = New System.Drawing.Size(264, 24)
        Me.cb_StateName.TabIndex = 17
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(16, 91)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(81, 16)
        Me.Label28.TabIndex = 16
        Me.Label28.Text = "StateName :"
        '
        'cb_PlaceOfSupply
        '
        Me.cb_PlaceOfSupply.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PlaceOfSupply.FormattingEnabled = True
        Me.cb_PlaceOfSupply.Location = New System.Drawing.Point(504, 87)
        Me.cb_PlaceOfSupply.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_PlaceOfSupply.Name = "cb_PlaceOfSupply"
        Me.cb_PlaceOfSupply.Size = New System.Drawing.Size(264, 24)
        Me.cb_PlaceOfSupply.TabIndex = 21
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(380, 91)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(107, 16)
        Me.Label31.TabIndex = 20
        Me.Label31.Text = "Place of Supply :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.cb_LedgerWiseNarration)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 190)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(783, 65)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Narration :"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(7, 28)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(91, 16)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "Ledger-Wise :"
        '
        'cb_LedgerWiseNarration
        '
        Me.cb_LedgerWiseNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerWiseNarration.FormattingEnabled = True
        Me.cb_LedgerWiseNarration.Location = New System.Drawing.Point(112, 25)
        Me.cb_LedgerWiseNarration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LedgerWiseNarration.Name = "cb_LedgerWiseNarration"
        Me.cb_LedgerWiseNarration.Size = New System.Drawing.Size(264, 24)
        Me.cb_LedgerWiseNarration.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Panel3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(804, 618)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Inventory Optional"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cb_InvoiceDate)
        Me.Panel3.Controls.Add(Me.cb_B2CCustNameUnregisteredDealerDiscount)
        Me.Panel3.Controls.Add(Me.Label45)
        Me.Panel3.Controls.Add(Me.Label49)
        Me.Panel3.Controls.Add(Me.cb_InvoiceNum)
        Me.Panel3.Controls.Add(Me.Label50)
        Me.Panel3.Controls.Add(Me.Label47)
        Me.Panel3.Controls.Add(Me.Label48)
        Me.Panel3.Controls.Add(Me.cb_BatchNum)
        Me.Panel3.Controls.Add(Me.cb_TermsOfDelivery)
        Me.Panel3.Controls.Add(Me.cb_TermsOfPayment)
        Me.Panel3.Controls.Add(Me.Label37)
        Me.Panel3.Controls.Add(Me.cb_OrderDate)
        Me.Panel3.Controls.Add(Me.Label39)
        Me.Panel3.Controls.Add(Me.cb_TransporterNameReasonCode)
        Me.Panel3.Controls.Add(Me.Label40)
        Me.Panel3.Controls.Add(Me.cb_OrderNo)
        Me.Panel3.Controls.Add(Me.Label41)
        Me.Panel3.Controls.Add(Me.cb_LRNo)
        Me.Panel3.Controls.Add(Me.Label42)
        Me.Panel3.Controls.Add(Me.cb_DestinationBuyerDNDate)
        Me.Panel3.Controls.Add(Me.Label43)
        Me.Panel3.Controls.Add(Me.cb_DelRecDate)
        Me.Panel3.Controls.Add(Me.Label44)
        Me.Panel3.Controls.Add(Me.cb_DelRecNoteNo)
        Me.Panel3.Controls.Add(Me.Label46)
        Me.Panel3.Location = New System.Drawing.Point(5, 21)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(787, 464)
        Me.Panel3.TabIndex = 37
        '
        'cb_InvoiceDate
        '
        Me.cb_InvoiceDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InvoiceDate.FormattingEnabled = True
        Me.cb_InvoiceDate.Location = New System.Drawing.Point(377, 383)
        Me.cb_InvoiceDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_InvoiceDate.Name = "cb_InvoiceDate"
        Me.cb_InvoiceDate.Size = New System.Drawing.Size(308, 24)
        Me.cb_InvoiceDate.TabIndex = 61
        '
        'cb_B2CCustNameUnregisteredDealerDiscount
        '
        Me.cb_B2CCustNameUnregisteredDealerDiscount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_B2CCustNameUnregisteredDealerDiscount.FormattingEnabled = True
        Me.cb_B2CCustNameUnregisteredDealerDiscount.Location = New System.Drawing.Point(377, 416)
        Me.cb_B2CCustNameUnregisteredDealerDiscount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_B2CCustNameUnregisteredDealerDiscount.Name = "cb_B2CCustNameUnregisteredDealerDiscount"
        Me.cb_B2CCustNameUnregisteredDealerDiscount.Size = New System.Drawing.Size(308, 24)
        Me.cb_B2CCustNameUnregisteredDealerDiscount.TabIndex = 39
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(24, 420)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(320, 16)
        Me.Label45.TabIndex = 38
        Me.Label45.Text = "B2C Customer Name/Unregistered Dealer/Discount :"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(268, 386)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(88, 16)
        Me.Label49.TabIndex = 60
        Me.Label49.Text = "Invoice Date :"
        '
        'cb_InvoiceNum
        '
        Me.cb_InvoiceNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InvoiceNum.FormattingEnabled = True
        Me.cb_InvoiceNum.Location = New System.Drawing.Point(377, 350)
        Me.cb_InvoiceNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_InvoiceNum.Name = "cb_InvoiceNum"
        Me.cb_InvoiceNum.Size = New System.Drawing.Size(308, 24)
        Me.cb_InvoiceNum.TabIndex = 59
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(280, 353)
        Me.Label50.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(77, 16)
        Me.Label50.TabIndex = 58
        Me.Label50.Text = "Invoice No :"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(289, 320)
        Me.Label47.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(68, 16)
        Me.Label47.TabIndex = 57
        Me.Label47.Text = "Batch No :"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(240, 287)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(119, 16)
        Me.Label48.TabIndex = 56
        Me.Label48.Text = "Terms of Delivery :"
        '
        'cb_BatchNum
        '
        Me.cb_BatchNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BatchNum.FormattingEnabled = True
        Me.cb_BatchNum.Location = New System.Drawing.Point(377, 316)
        Me.cb_BatchNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_BatchNum.Name = "cb_BatchNum"
        Me.cb_BatchNum.Size = New System.Drawing.Size(308, 24)
        Me.cb_BatchNum.TabIndex = 55
        '
        'cb_TermsOfDelivery
        '
        Me.cb_TermsOfDelivery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TermsOfDelivery.FormattingEnabled = True
        Me.cb_TermsOfDelivery.Location = New System.Drawing.Point(377, 283)
        Me.cb_TermsOfDelivery.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TermsOfDelivery.Name = "cb_TermsOfDelivery"
        Me.cb_TermsOfDelivery.Size = New System.Drawing.Size(308, 24)
        Me.cb_TermsOfDelivery.TabIndex = 54
        '
        'cb_TermsOfPayment
        '
        Me.cb_TermsOfPayment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TermsOfPayment.FormattingEnabled = True
        Me.cb_TermsOfPayment.Location = New System.Drawing.Point(377, 250)
        Me.cb_TermsOfPayment.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TermsOfPayment.Name = "cb_TermsOfPayment"
        Me.cb_TermsOfPayment.Size = New System.Drawing.Size(308, 24)
        Me.cb_TermsOfPayment.TabIndex = 53
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(236, 254)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(122, 16)
        Me.Label37.TabIndex = 52
        Me.Label37.Text = "Terms of Payment :"
        '
        'cb_OrderDate
        '
        Me.cb_OrderDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_OrderDate.FormattingEnabled = True
        Me.cb_OrderDate.Location = New System.Drawing.Point(377, 217)
        Me.cb_OrderDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_OrderDate.Name = "cb_OrderDate"
        Me.cb_OrderDate.Size = New System.Drawing.Size(308, 24)
        Me.cb_OrderDate.TabIndex = 51
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(280, 220)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(79, 16)
        Me.Label39.TabIndex = 50
        Me.Label39.Text = "Order Date :"
        '
        'cb_TransporterNameReasonCode
        '
        Me.cb_TransporterNameReasonCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransporterNameReasonCode.FormattingEnabled = True
        Me.cb_TransporterNameReasonCode.Location = New System.Drawing.Point(377, 117)
        Me.cb_TransporterNameReasonCode.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_TransporterNameReasonCode.Name = "cb_TransporterNameReasonCode"
        Me.cb_TransporterNameReasonCode.Size = New System.Drawing.Size(308, 24)
        Me.cb_TransporterNameReasonCode.TabIndex = 49
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(143, 121)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(211, 16)
        Me.Label40.TabIndex = 48
        Me.Label40.Text = "Transporter Name/Reason Code :"
        '
        'cb_OrderNo
        '
        Me.cb_OrderNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_OrderNo.FormattingEnabled = True
        Me.cb_OrderNo.Location = New System.Drawing.Point(377, 183)
        Me.cb_OrderNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_OrderNo.Name = "cb_OrderNo"
        Me.cb_OrderNo.Size = New System.Drawing.Size(308, 24)
        Me.cb_OrderNo.TabIndex = 47
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(292, 187)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(68, 16)
        Me.Label41.TabIndex = 46
        Me.Label41.Text = "Order No :"
        '
        'cb_LRNo
        '
        Me.cb_LRNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LRNo.FormattingEnabled = True
        Me.cb_LRNo.Location = New System.Drawing.Point(377, 84)
        Me.cb_LRNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_LRNo.Name = "cb_LRNo"
        Me.cb_LRNo.Size = New System.Drawing.Size(308, 24)
        Me.cb_LRNo.TabIndex = 45
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(277, 87)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(81, 16)
        Me.Label42.TabIndex = 44
        Me.Label42.Text = "LR Number :"
        '
        'cb_DestinationBuyerDNDate
        '
        Me.cb_DestinationBuyerDNDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DestinationBuyerDNDate.FormattingEnabled = True
        Me.cb_DestinationBuyerDNDate.Location = New System.Drawing.Point(377, 150)
        Me.cb_DestinationBuyerDNDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DestinationBuyerDNDate.Name = "cb_DestinationBuyerDNDate"
        Me.cb_DestinationBuyerDNDate.Size = New System.Drawing.Size(308, 24)
        Me.cb_DestinationBuyerDNDate.TabIndex = 43
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(161, 154)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(187, 16)
        Me.Label43.TabIndex = 42
        Me.Label43.Text = "Destination / Buyers DN Date :"
        '
        'cb_DelRecDate
        '
        Me.cb_DelRecDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DelRecDate.FormattingEnabled = True
        Me.cb_DelRecDate.Location = New System.Drawing.Point(377, 50)
        Me.cb_DelRecDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DelRecDate.Name = "cb_DelRecDate"
        Me.cb_DelRecDate.Size = New System.Drawing.Size(308, 24)
        Me.cb_DelRecDate.TabIndex = 41
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(200, 54)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(152, 16)
        Me.Label44.TabIndex = 40
        Me.Label44.Text = "Delivery / Receipt Date :"
        '
        'cb_DelRecNoteNo
        '
        Me.cb_DelRecNoteNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DelRecNoteNo.FormattingEnabled = True
        Me.cb_DelRecNoteNo.Location = New System.Drawing.Point(377, 17)
        Me.cb_DelRecNoteNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cb_DelRecNoteNo.Name = "cb_DelRecNoteNo"
        Me.cb_DelRecNoteNo.Size = New System.Drawing.Size(308, 24)
        Me.cb_DelRecNoteNo.TabIndex = 37
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(173, 21)
        Me.Label46.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(176, 16)
        Me.Label46.TabIndex = 36
        Me.Label46.Text = "Delivery / Receipt Note No. :"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 93.29806!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.70194!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(820, 708)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.btn_SaveConfiguration)
        Me.Panel1.Controls.Add(Me.Btn_Ok)
        Me.Panel1.Controls.Add(Me.Btn_Close)
        Me.Panel1.Controls.Add(Me.Btn_Help)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 664)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(812, 40)
        Me.Panel1.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(108, 1)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 39)
        Me.Button1.TabIndex = 53
        Me.Button1.Text = "Quick Tip"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btn_SaveConfiguration
        '
        Me.btn_SaveConfiguration.Location = New System.Drawing.Point(415, 2)
        Me.btn_SaveConfiguration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_SaveConfiguration.Name = "btn_SaveConfiguration"
        Me.btn_SaveConfiguration.Size = New System.Drawing.Size(179, 38)
        Me.btn_SaveConfiguration.TabIndex = 3
        Me.btn_SaveConfiguration.Text = "Save Configuration"
        Me.btn_SaveConfiguration.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_Ok.Location = New System.Drawing.Point(596, 0)
        Me.Btn_Ok.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(116, 40)
        Me.Btn_Ok.TabIndex = 2
        Me.Btn_Ok.Text = "Convert"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_Close.Location = New System.Drawing.Point(712, 0)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(100, 40)
        Me.Btn_Close.TabIndex = 1
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_Help.Location = New System.Drawing.Point(0, 0)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 40)
        Me.Btn_Help.TabIndex = 0
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_MappingUserSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(820, 708)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_MappingUserSheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Map Vouchers"
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.Panel_MultipleLedgers.ResumeLayout(False)
        Me.Panel_MultipleLedgers.PerformLayout()
        Me.Panel_DRCRLedger.ResumeLayout(False)
        Me.Panel_DRCRLedger.PerformLayout()
        Me.Panel_SingleLedger.ResumeLayout(False)
        Me.Panel_SingleLedger.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_DRCRColumns.ResumeLayout(False)
        Me.Grp_DRCRColumns.PerformLayout()
        Me.PAnel_SPlitBY.ResumeLayout(False)
        Me.PAnel_SPlitBY.PerformLayout()
        Me.Grp_DRCRLEdgerAmount.ResumeLayout(False)
        Me.Grp_DRCRLEdgerAmount.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Grp_Inventory.ResumeLayout(False)
        Me.Grp_Inventory.PerformLayout()
        Me.Grp_CostCentres.ResumeLayout(False)
        Me.Grp_CostCentres.PerformLayout()
        Me.Grp_BillWise.ResumeLayout(False)
        Me.Grp_BillWise.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
