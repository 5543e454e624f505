Partial Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_CashBankTransation))
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_ShowNarrations = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.Rb_Ledgers = New System.Windows.Forms.RadioButton()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Vouchers = New System.Windows.Forms.RadioButton()
        Me.Grp_SelectOption = New System.Windows.Forms.GroupBox()
        Me.Rb_CashBankTransactions = New System.Windows.Forms.RadioButton()
        Me.Rb_BankTransactions = New System.Windows.Forms.RadioButton()
        Me.Rb_CashTransactions = New System.Windows.Forms.RadioButton()
        Me.Grp_CashBankTransations = New System.Windows.Forms.GroupBox()
        Me.Chk_CashBank_Summary = New System.Windows.Forms.CheckBox()
        Me.Chk_CashAndBank_TL = New System.Windows.Forms.CheckBox()
        Me.Chk_Columnar = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Rb_SL_Specific = New System.Windows.Forms.RadioButton()
        Me.Rb_SL_All = New System.Windows.Forms.RadioButton()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Chk_Details_Summary = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyLedName = New System.Windows.Forms.CheckBox()
        Me.Chk_TransType = New System.Windows.Forms.CheckBox()
        Me.Grp_OBCB = New System.Windows.Forms.GroupBox()
        Me.Rb_Greater = New System.Windows.Forms.RadioButton()
        Me.Rb_All = New System.Windows.Forms.RadioButton()
        Me.Chk_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Chk_BBOBCB = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Grp_BankTransactions = New System.Windows.Forms.GroupBox()
        Me.Chk_Bank_Summary = New System.Windows.Forms.CheckBox()
        Me.Txt_EndingPeriod_BT = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod_BT = New System.Windows.Forms.TextBox()
        Me.Chk_Bank_TL = New System.Windows.Forms.CheckBox()
        Me.Chk_Columnar1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SeperateWorkSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_TransType_BT = New System.Windows.Forms.CheckBox()
        Me.Rb_Summary_BT = New System.Windows.Forms.RadioButton()
        Me.Chk_PrimaryGrp_BT = New System.Windows.Forms.CheckBox()
        Me.Rb_Details_BT = New System.Windows.Forms.RadioButton()
        Me.Chk_Parent_BT = New System.Windows.Forms.CheckBox()
        Me.Chk_OldOBCB_BT = New System.Windows.Forms.CheckBox()
        Me.Chk_OBCB_BT = New System.Windows.Forms.CheckBox()
        Me.Grp_OBCB_BT = New System.Windows.Forms.GroupBox()
        Me.Rb_OBCBGrZero_BT = New System.Windows.Forms.RadioButton()
        Me.Rb_OBCBAll_BT = New System.Windows.Forms.RadioButton()
        Me.Chk_Grpledger_BT = New System.Windows.Forms.CheckedListBox()
        Me.Chk_PartyName_BT = New System.Windows.Forms.CheckBox()
        Me.DGV_Display1_BT = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate_BT = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_EndDate_BT = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DGV_Display_BT = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML_BT = New System.Windows.Forms.RichTextBox()
        Me.Chk_Narration_BT = New System.Windows.Forms.CheckBox()
        Me.Grp_CashTransactions = New System.Windows.Forms.GroupBox()
        Me.Chk_Cash_Summary = New System.Windows.Forms.CheckBox()
        Me.Txt_EndingPeriod_CT = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod_CT = New System.Windows.Forms.TextBox()
        Me.Chk_Cash_TL = New System.Windows.Forms.CheckBox()
        Me.Chk_Columnar2 = New System.Windows.Forms.CheckBox()
        Me.Chk_SeparateWorksheet = New System.Windows.Forms.CheckBox()
        Me.Chk_TransType_CT = New System.Windows.Forms.CheckBox()
        Me.Grp_OBCB_CT = New System.Windows.Forms.GroupBox()
        Me.Rb_OBCB_GrZero = New System.Windows.Forms.RadioButton()
        Me.Rb_OBCB_All = New System.Windows.Forms.RadioButton()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Chk_PrimaryGrp_CT = New System.Windows.Forms.CheckBox()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.Chk_Parent_CT = New System.Windows.Forms.CheckBox()
        Me.Chk_OBCB = New System.Windows.Forms.CheckBox()
        Me.Chk_CBOBCB = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyName_CT = New System.Windows.Forms.CheckBox()
        Me.DGV_Display1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DGV_Display_CT = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Dtp_EndDate_CT = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_CT = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Chk_Narration_CT = New System.Windows.Forms.CheckBox()
        Me.MonthWise = New System.Windows.Forms.TabPage()
        Me.DGV_CashAndBank = New System.Windows.Forms.DataGridView()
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
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Grp_SelectOption_MW = New System.Windows.Forms.GroupBox()
        Me.Rb_CashBankTransactions_MW = New System.Windows.Forms.RadioButton()
        Me.Rb_BankTransactions_MW = New System.Windows.Forms.RadioButton()
        Me.Rb_CashTransactions_MW = New System.Windows.Forms.RadioButton()
        Me.Grp_CashBankTransations_MW = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_Grpledger_MW_CashBank = New System.Windows.Forms.CheckedListBox()
        Me.Chk_SelectAll_MW_CashBank = New System.Windows.Forms.CheckBox()
        Me.Rb_SL_Specific_MW_CashBank = New System.Windows.Forms.RadioButton()
        Me.Rb_SL_All_MW_CashBank = New System.Windows.Forms.RadioButton()
        Me.Grp_Period_MW = New System.Windows.Forms.GroupBox()
        Me.Txt_FinYear_MW_CashBank = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Chk_ShowNarrations_MW_CashBank = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Chk_PartyLedName_MW_CashBank = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp_MW_CashBank = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent_MW_CashBank = New System.Windows.Forms.CheckBox()
        Me.Grp_BankTransactions_MW = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_Grpledger_MW1_Bank = New System.Windows.Forms.CheckedListBox()
        Me.Chk_SelectAll_MW1_Bank = New System.Windows.Forms.CheckBox()
        Me.Rb_SL_Specific_MW1_Bank = New System.Windows.Forms.RadioButton()
        Me.Rb_SL_All_MW1_Bank = New System.Windows.Forms.RadioButton()
        Me.Grp_Period_MW1 = New System.Windows.Forms.GroupBox()
        Me.Txt_FinYear_MW1_Bank = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Chk_ShowNarrations_MW1_Bank = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Chk_PartyLedName_MW1_Bank = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp_MW1_Bank = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent_MW1_Bank = New System.Windows.Forms.CheckBox()
        Me.Grp_CashTransactions_MW = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Chk_Grpledger_MW2_Cash = New System.Windows.Forms.CheckedListBox()
        Me.Chk_SelectAll_MW2_Cash = New System.Windows.Forms.CheckBox()
        Me.Rb_SL_Specific_MW2_Cash = New System.Windows.Forms.RadioButton()
        Me.Rb_SL_All_MW2_Cash = New System.Windows.Forms.RadioButton()
        Me.Grp_Period_MW2 = New System.Windows.Forms.GroupBox()
        Me.Txt_FinYear_MW2_Cash = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Chk_ShowNarrations_MW2_Cash = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Chk_PartyLedName_MW2_Cash = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp_MW2_Cash = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent_MW2_Cash = New System.Windows.Forms.CheckBox()
        Me.GroupBox6.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_SelectOption.SuspendLayout()
        Me.Grp_CashBankTransations.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_OBCB.SuspendLayout()
        Me.Grp_BankTransactions.SuspendLayout()
        Me.Grp_OBCB_BT.SuspendLayout()
        CType(Me.DGV_Display1_BT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV_Display_BT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_CashTransactions.SuspendLayout()
        Me.Grp_OBCB_CT.SuspendLayout()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.DGV_Display_CT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MonthWise.SuspendLayout()
        CType(Me.DGV_CashAndBank, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_SelectOption_MW.SuspendLayout()
        Me.Grp_CashBankTransations_MW.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.Grp_Period_MW.SuspendLayout()
        Me.Grp_BankTransactions_MW.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Grp_Period_MW1.SuspendLayout()
        Me.Grp_CashTransactions_MW.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.Grp_Period_MW2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox6.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox6.Location = New System.Drawing.Point(64, 21)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(569, 81)
        Me.GroupBox6.TabIndex = 39
        Me.GroupBox6.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(79, 50)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(41, 16)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(212, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(245, 22)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(212, 50)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(245, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(20, 79)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(81, 22)
        Me.Txt_StartingPeriod.TabIndex = 18
        Me.Txt_StartingPeriod.Visible = False
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(20, 114)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(81, 22)
        Me.Txt_EndingPeriod.TabIndex = 19
        Me.Txt_EndingPeriod.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(100, 314)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Include (Show) :"
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column8, Me.Column2, Me.Column1, Me.DataGridViewTextBoxColumn20, Me.Column12, Me.Column11, Me.Column4, Me.Column9, Me.Column5, Me.Column6, Me.Column7})
        Me.DGV_Display.Location = New System.Drawing.Point(104, 340)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(116, 30)
        Me.DGV_Display.TabIndex = 19
        Me.DGV_Display.Visible = False
        '
        'Column8
        '
        Me.Column8.HeaderText = "Date"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column1
        '
        Me.Column1.HeaderText = "Vch Type"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'Column12
        '
        Me.Column12.HeaderText = "Debit"
        Me.Column12.MinimumWidth = 6
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Credit"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'Column4
        '
        Me.Column4.HeaderText = "PartyLedgerName"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Narration"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'Column5
        '
        Me.Column5.HeaderText = "Parent"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "PrimaryGroup"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Trans_Type"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 350
        '
        'Chk_ShowNarrations
        '
        Me.Chk_ShowNarrations.AutoSize = True
        Me.Chk_ShowNarrations.Location = New System.Drawing.Point(276, 313)
        Me.Chk_ShowNarrations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowNarrations.Name = "Chk_ShowNarrations"
        Me.Chk_ShowNarrations.Size = New System.Drawing.Size(91, 20)
        Me.Chk_ShowNarrations.TabIndex = 16
        Me.Chk_ShowNarrations.Text = "Narrations"
        Me.Chk_ShowNarrations.UseVisualStyleBackColor = True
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
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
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
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(634, 4)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(99, 43)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(4, 4)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(99, 43)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(527, 4)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 43)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 629)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(737, 51)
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(745, 684)
        Me.TableLayoutPanel1.TabIndex = 18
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(737, 617)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GroupBox2)
        Me.Input.Controls.Add(Me.Grp_SelectOption)
        Me.Input.Controls.Add(Me.Grp_CashBankTransations)
        Me.Input.Controls.Add(Me.Grp_BankTransactions)
        Me.Input.Controls.Add(Me.Grp_CashTransactions)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(729, 583)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_ListOfLedgers)
        Me.GroupBox2.Controls.Add(Me.Rb_Ledgers)
        Me.GroupBox2.Controls.Add(Me.DGV_LedVch_Summary)
        Me.GroupBox2.Controls.Add(Me.Rb_Vouchers)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 73)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(707, 39)
        Me.GroupBox2.TabIndex = 175
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Results as per :"
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(633, 11)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(60, 21)
        Me.Chk_ListOfLedgers.TabIndex = 233
        Me.Chk_ListOfLedgers.Visible = False
        '
        'Rb_Ledgers
        '
        Me.Rb_Ledgers.AutoSize = True
        Me.Rb_Ledgers.Location = New System.Drawing.Point(456, 12)
        Me.Rb_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledgers.Name = "Rb_Ledgers"
        Me.Rb_Ledgers.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledgers.TabIndex = 1
        Me.Rb_Ledgers.TabStop = True
        Me.Rb_Ledgers.Text = "Ledgers"
        Me.Rb_Ledgers.UseVisualStyleBackColor = True
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50, Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(580, 12)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(45, 22)
        Me.DGV_LedVch_Summary.TabIndex = 232
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 350
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 125
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn54.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.Width = 125
        '
        'Rb_Vouchers
        '
        Me.Rb_Vouchers.AutoSize = True
        Me.Rb_Vouchers.Checked = True
        Me.Rb_Vouchers.Location = New System.Drawing.Point(253, 12)
        Me.Rb_Vouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Vouchers.Name = "Rb_Vouchers"
        Me.Rb_Vouchers.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Vouchers.TabIndex = 0
        Me.Rb_Vouchers.TabStop = True
        Me.Rb_Vouchers.Text = "Vouchers"
        Me.Rb_Vouchers.UseVisualStyleBackColor = True
        '
        'Grp_SelectOption
        '
        Me.Grp_SelectOption.Controls.Add(Me.Rb_CashBankTransactions)
        Me.Grp_SelectOption.Controls.Add(Me.Rb_BankTransactions)
        Me.Grp_SelectOption.Controls.Add(Me.Rb_CashTransactions)
        Me.Grp_SelectOption.Location = New System.Drawing.Point(9, 9)
        Me.Grp_SelectOption.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectOption.Name = "Grp_SelectOption"
        Me.Grp_SelectOption.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectOption.Size = New System.Drawing.Size(707, 58)
        Me.Grp_SelectOption.TabIndex = 174
        Me.Grp_SelectOption.TabStop = False
        Me.Grp_SelectOption.Text = "Select Options :"
        '
        'Rb_CashBankTransactions
        '
        Me.Rb_CashBankTransactions.AutoSize = True
        Me.Rb_CashBankTransactions.Checked = True
        Me.Rb_CashBankTransactions.Location = New System.Drawing.Point(64, 25)
        Me.Rb_CashBankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CashBankTransactions.Name = "Rb_CashBankTransactions"
        Me.Rb_CashBankTransactions.Size = New System.Drawing.Size(186, 20)
        Me.Rb_CashBankTransactions.TabIndex = 3
        Me.Rb_CashBankTransactions.TabStop = True
        Me.Rb_CashBankTransactions.Text = "Cash && Bank Transactions"
        Me.Rb_CashBankTransactions.UseVisualStyleBackColor = True
        '
        'Rb_BankTransactions
        '
        Me.Rb_BankTransactions.AutoSize = True
        Me.Rb_BankTransactions.Location = New System.Drawing.Point(527, 25)
        Me.Rb_BankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_BankTransactions.Name = "Rb_BankTransactions"
        Me.Rb_BankTransactions.Size = New System.Drawing.Size(140, 20)
        Me.Rb_BankTransactions.TabIndex = 2
        Me.Rb_BankTransactions.Text = "Bank Transactions"
        Me.Rb_BankTransactions.UseVisualStyleBackColor = True
        '
        'Rb_CashTransactions
        '
        Me.Rb_CashTransactions.AutoSize = True
        Me.Rb_CashTransactions.Location = New System.Drawing.Point(319, 25)
        Me.Rb_CashTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CashTransactions.Name = "Rb_CashTransactions"
        Me.Rb_CashTransactions.Size = New System.Drawing.Size(140, 20)
        Me.Rb_CashTransactions.TabIndex = 1
        Me.Rb_CashTransactions.Text = "Cash Transactions"
        Me.Rb_CashTransactions.UseVisualStyleBackColor = True
        '
        'Grp_CashBankTransations
        '
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_CashBank_Summary)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_CashAndBank_TL)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_Columnar)
        Me.Grp_CashBankTransations.Controls.Add(Me.GroupBox6)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_ShowNarrations)
        Me.Grp_CashBankTransations.Controls.Add(Me.DGV_Display)
        Me.Grp_CashBankTransations.Controls.Add(Me.GroupBox1)
        Me.Grp_CashBankTransations.Controls.Add(Me.Label1)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_Details_Summary)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_PartyLedName)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_TransType)
        Me.Grp_CashBankTransations.Controls.Add(Me.Grp_OBCB)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_Trans_PriGrp)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_BBOBCB)
        Me.Grp_CashBankTransations.Controls.Add(Me.Chk_Trans_Parent)
        Me.Grp_CashBankTransations.Location = New System.Drawing.Point(9, 119)
        Me.Grp_CashBankTransations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashBankTransations.Name = "Grp_CashBankTransations"
        Me.Grp_CashBankTransations.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashBankTransations.Size = New System.Drawing.Size(707, 455)
        Me.Grp_CashBankTransations.TabIndex = 173
        Me.Grp_CashBankTransations.TabStop = False
        Me.Grp_CashBankTransations.Text = "Cash && Bank Transactions :"
        '
        'Chk_CashBank_Summary
        '
        Me.Chk_CashBank_Summary.AutoSize = True
        Me.Chk_CashBank_Summary.Location = New System.Drawing.Point(276, 430)
        Me.Chk_CashBank_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashBank_Summary.Name = "Chk_CashBank_Summary"
        Me.Chk_CashBank_Summary.Size = New System.Drawing.Size(130, 20)
        Me.Chk_CashBank_Summary.TabIndex = 173
        Me.Chk_CashBank_Summary.Text = "Summary Report"
        Me.Chk_CashBank_Summary.UseVisualStyleBackColor = True
        '
        'Chk_CashAndBank_TL
        '
        Me.Chk_CashAndBank_TL.AutoSize = True
        Me.Chk_CashAndBank_TL.Location = New System.Drawing.Point(276, 406)
        Me.Chk_CashAndBank_TL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashAndBank_TL.Name = "Chk_CashAndBank_TL"
        Me.Chk_CashAndBank_TL.Size = New System.Drawing.Size(93, 20)
        Me.Chk_CashAndBank_TL.TabIndex = 172
        Me.Chk_CashAndBank_TL.Text = "Trendlines"
        Me.Chk_CashAndBank_TL.UseVisualStyleBackColor = True
        '
        'Chk_Columnar
        '
        Me.Chk_Columnar.AutoSize = True
        Me.Chk_Columnar.Location = New System.Drawing.Point(465, 313)
        Me.Chk_Columnar.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Columnar.Name = "Chk_Columnar"
        Me.Chk_Columnar.Size = New System.Drawing.Size(86, 20)
        Me.Chk_Columnar.TabIndex = 171
        Me.Chk_Columnar.Text = "Columnar"
        Me.Chk_Columnar.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox1.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox1.Controls.Add(Me.Chk_SelectAll)
        Me.GroupBox1.Controls.Add(Me.Rb_SL_Specific)
        Me.GroupBox1.Controls.Add(Me.Rb_SL_All)
        Me.GroupBox1.Controls.Add(Me.Chk_Grpledger)
        Me.GroupBox1.Location = New System.Drawing.Point(64, 108)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(569, 199)
        Me.GroupBox1.TabIndex = 170
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Ledgers :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(111, 164)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 19
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Rb_SL_Specific
        '
        Me.Rb_SL_Specific.AutoSize = True
        Me.Rb_SL_Specific.Location = New System.Drawing.Point(305, 15)
        Me.Rb_SL_Specific.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_Specific.Name = "Rb_SL_Specific"
        Me.Rb_SL_Specific.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SL_Specific.TabIndex = 1
        Me.Rb_SL_Specific.TabStop = True
        Me.Rb_SL_Specific.Text = "Specific"
        Me.Rb_SL_Specific.UseVisualStyleBackColor = True
        '
        'Rb_SL_All
        '
        Me.Rb_SL_All.AutoSize = True
        Me.Rb_SL_All.Checked = True
        Me.Rb_SL_All.Location = New System.Drawing.Point(212, 15)
        Me.Rb_SL_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_All.Name = "Rb_SL_All"
        Me.Rb_SL_All.Size = New System.Drawing.Size(43, 20)
        Me.Rb_SL_All.TabIndex = 0
        Me.Rb_SL_All.TabStop = True
        Me.Rb_SL_All.Text = "All"
        Me.Rb_SL_All.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(212, 50)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(317, 123)
        Me.Chk_Grpledger.TabIndex = 18
        Me.Chk_Grpledger.Visible = False
        '
        'Chk_Details_Summary
        '
        Me.Chk_Details_Summary.AutoSize = True
        Me.Chk_Details_Summary.Location = New System.Drawing.Point(465, 359)
        Me.Chk_Details_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Details_Summary.Name = "Chk_Details_Summary"
        Me.Chk_Details_Summary.Size = New System.Drawing.Size(138, 20)
        Me.Chk_Details_Summary.TabIndex = 169
        Me.Chk_Details_Summary.Text = "Details / Summary"
        Me.Chk_Details_Summary.UseVisualStyleBackColor = True
        '
        'Chk_PartyLedName
        '
        Me.Chk_PartyLedName.AutoSize = True
        Me.Chk_PartyLedName.Location = New System.Drawing.Point(276, 336)
        Me.Chk_PartyLedName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedName.Name = "Chk_PartyLedName"
        Me.Chk_PartyLedName.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyLedName.TabIndex = 58
        Me.Chk_PartyLedName.Text = "Party Ledger Names"
        Me.Chk_PartyLedName.UseVisualStyleBackColor = True
        '
        'Chk_TransType
        '
        Me.Chk_TransType.AutoSize = True
        Me.Chk_TransType.Location = New System.Drawing.Point(465, 336)
        Me.Chk_TransType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransType.Name = "Chk_TransType"
        Me.Chk_TransType.Size = New System.Drawing.Size(102, 20)
        Me.Chk_TransType.TabIndex = 168
        Me.Chk_TransType.Text = "Trans. Type"
        Me.Chk_TransType.UseVisualStyleBackColor = True
        '
        'Grp_OBCB
        '
        Me.Grp_OBCB.Controls.Add(Me.Rb_Greater)
        Me.Grp_OBCB.Controls.Add(Me.Rb_All)
        Me.Grp_OBCB.Location = New System.Drawing.Point(488, 402)
        Me.Grp_OBCB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OBCB.Name = "Grp_OBCB"
        Me.Grp_OBCB.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OBCB.Size = New System.Drawing.Size(184, 46)
        Me.Grp_OBCB.TabIndex = 57
        Me.Grp_OBCB.TabStop = False
        Me.Grp_OBCB.Visible = False
        '
        'Rb_Greater
        '
        Me.Rb_Greater.AutoSize = True
        Me.Rb_Greater.Location = New System.Drawing.Point(100, 15)
        Me.Rb_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Greater.Name = "Rb_Greater"
        Me.Rb_Greater.Size = New System.Drawing.Size(45, 20)
        Me.Rb_Greater.TabIndex = 56
        Me.Rb_Greater.Text = "> 0"
        Me.Rb_Greater.UseVisualStyleBackColor = True
        '
        'Rb_All
        '
        Me.Rb_All.AutoSize = True
        Me.Rb_All.Checked = True
        Me.Rb_All.Location = New System.Drawing.Point(25, 15)
        Me.Rb_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_All.Name = "Rb_All"
        Me.Rb_All.Size = New System.Drawing.Size(43, 20)
        Me.Rb_All.TabIndex = 55
        Me.Rb_All.TabStop = True
        Me.Rb_All.Text = "All"
        Me.Rb_All.UseVisualStyleBackColor = True
        '
        'Chk_Trans_PriGrp
        '
        Me.Chk_Trans_PriGrp.AutoSize = True
        Me.Chk_Trans_PriGrp.Location = New System.Drawing.Point(276, 383)
        Me.Chk_Trans_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp.Name = "Chk_Trans_PriGrp"
        Me.Chk_Trans_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp.TabIndex = 167
        Me.Chk_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_BBOBCB
        '
        Me.Chk_BBOBCB.AutoSize = True
        Me.Chk_BBOBCB.Location = New System.Drawing.Point(465, 383)
        Me.Chk_BBOBCB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BBOBCB.Name = "Chk_BBOBCB"
        Me.Chk_BBOBCB.Size = New System.Drawing.Size(195, 20)
        Me.Chk_BBOBCB.TabIndex = 59
        Me.Chk_BBOBCB.Text = "Opening / Closing Balances"
        Me.Chk_BBOBCB.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent
        '
        Me.Chk_Trans_Parent.AutoSize = True
        Me.Chk_Trans_Parent.Location = New System.Drawing.Point(276, 359)
        Me.Chk_Trans_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent.Name = "Chk_Trans_Parent"
        Me.Chk_Trans_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent.TabIndex = 166
        Me.Chk_Trans_Parent.Text = "Parent"
        Me.Chk_Trans_Parent.UseVisualStyleBackColor = True
        '
        'Grp_BankTransactions
        '
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_Bank_Summary)
        Me.Grp_BankTransactions.Controls.Add(Me.Txt_EndingPeriod_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Txt_StartingPeriod_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_Bank_TL)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_Columnar1)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_SeperateWorkSheet)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_TransType_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Rb_Summary_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_PrimaryGrp_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Rb_Details_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_Parent_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_OldOBCB_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_OBCB_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Grp_OBCB_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_Grpledger_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_PartyName_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.DGV_Display1_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.GroupBox3)
        Me.Grp_BankTransactions.Controls.Add(Me.Label9)
        Me.Grp_BankTransactions.Controls.Add(Me.DGV_Display_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.RTxt_XML_BT)
        Me.Grp_BankTransactions.Controls.Add(Me.Chk_Narration_BT)
        Me.Grp_BankTransactions.Location = New System.Drawing.Point(9, 119)
        Me.Grp_BankTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BankTransactions.Name = "Grp_BankTransactions"
        Me.Grp_BankTransactions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BankTransactions.Size = New System.Drawing.Size(707, 455)
        Me.Grp_BankTransactions.TabIndex = 172
        Me.Grp_BankTransactions.TabStop = False
        Me.Grp_BankTransactions.Text = "Bank Transactions :"
        '
        'Chk_Bank_Summary
        '
        Me.Chk_Bank_Summary.AutoSize = True
        Me.Chk_Bank_Summary.Location = New System.Drawing.Point(465, 149)
        Me.Chk_Bank_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Bank_Summary.Name = "Chk_Bank_Summary"
        Me.Chk_Bank_Summary.Size = New System.Drawing.Size(130, 20)
        Me.Chk_Bank_Summary.TabIndex = 191
        Me.Chk_Bank_Summary.Text = "Summary Report"
        Me.Chk_Bank_Summary.UseVisualStyleBackColor = True
        '
        'Txt_EndingPeriod_BT
        '
        Me.Txt_EndingPeriod_BT.Location = New System.Drawing.Point(577, 90)
        Me.Txt_EndingPeriod_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod_BT.Name = "Txt_EndingPeriod_BT"
        Me.Txt_EndingPeriod_BT.ReadOnly = True
        Me.Txt_EndingPeriod_BT.Size = New System.Drawing.Size(93, 22)
        Me.Txt_EndingPeriod_BT.TabIndex = 19
        Me.Txt_EndingPeriod_BT.Visible = False
        '
        'Txt_StartingPeriod_BT
        '
        Me.Txt_StartingPeriod_BT.Location = New System.Drawing.Point(577, 50)
        Me.Txt_StartingPeriod_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod_BT.Name = "Txt_StartingPeriod_BT"
        Me.Txt_StartingPeriod_BT.ReadOnly = True
        Me.Txt_StartingPeriod_BT.Size = New System.Drawing.Size(93, 22)
        Me.Txt_StartingPeriod_BT.TabIndex = 18
        Me.Txt_StartingPeriod_BT.Visible = False
        '
        'Chk_Bank_TL
        '
        Me.Chk_Bank_TL.AutoSize = True
        Me.Chk_Bank_TL.Location = New System.Drawing.Point(224, 311)
        Me.Chk_Bank_TL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Bank_TL.Name = "Chk_Bank_TL"
        Me.Chk_Bank_TL.Size = New System.Drawing.Size(93, 20)
        Me.Chk_Bank_TL.TabIndex = 190
        Me.Chk_Bank_TL.Text = "Trendlines"
        Me.Chk_Bank_TL.UseVisualStyleBackColor = True
        '
        'Chk_Columnar1
        '
        Me.Chk_Columnar1.AutoSize = True
        Me.Chk_Columnar1.Location = New System.Drawing.Point(224, 284)
        Me.Chk_Columnar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Columnar1.Name = "Chk_Columnar1"
        Me.Chk_Columnar1.Size = New System.Drawing.Size(86, 20)
        Me.Chk_Columnar1.TabIndex = 189
        Me.Chk_Columnar1.Text = "Columnar"
        Me.Chk_Columnar1.UseVisualStyleBackColor = True
        '
        'Chk_SeperateWorkSheet
        '
        Me.Chk_SeperateWorkSheet.AutoSize = True
        Me.Chk_SeperateWorkSheet.Location = New System.Drawing.Point(224, 338)
        Me.Chk_SeperateWorkSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SeperateWorkSheet.Name = "Chk_SeperateWorkSheet"
        Me.Chk_SeperateWorkSheet.Size = New System.Drawing.Size(246, 20)
        Me.Chk_SeperateWorkSheet.TabIndex = 188
        Me.Chk_SeperateWorkSheet.Text = "Separate Worksheet for each ledger"
        Me.Chk_SeperateWorkSheet.UseVisualStyleBackColor = True
        '
        'Chk_TransType_BT
        '
        Me.Chk_TransType_BT.AutoSize = True
        Me.Chk_TransType_BT.Location = New System.Drawing.Point(224, 257)
        Me.Chk_TransType_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransType_BT.Name = "Chk_TransType_BT"
        Me.Chk_TransType_BT.Size = New System.Drawing.Size(102, 20)
        Me.Chk_TransType_BT.TabIndex = 187
        Me.Chk_TransType_BT.Text = "Trans. Type"
        Me.Chk_TransType_BT.UseVisualStyleBackColor = True
        '
        'Rb_Summary_BT
        '
        Me.Rb_Summary_BT.AutoSize = True
        Me.Rb_Summary_BT.Location = New System.Drawing.Point(544, 318)
        Me.Rb_Summary_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Summary_BT.Name = "Rb_Summary_BT"
        Me.Rb_Summary_BT.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary_BT.TabIndex = 176
        Me.Rb_Summary_BT.Text = "Summary"
        Me.Rb_Summary_BT.UseVisualStyleBackColor = True
        Me.Rb_Summary_BT.Visible = False
        '
        'Chk_PrimaryGrp_BT
        '
        Me.Chk_PrimaryGrp_BT.AutoSize = True
        Me.Chk_PrimaryGrp_BT.Location = New System.Drawing.Point(224, 230)
        Me.Chk_PrimaryGrp_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGrp_BT.Name = "Chk_PrimaryGrp_BT"
        Me.Chk_PrimaryGrp_BT.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PrimaryGrp_BT.TabIndex = 186
        Me.Chk_PrimaryGrp_BT.Text = "Primary Group"
        Me.Chk_PrimaryGrp_BT.UseVisualStyleBackColor = True
        '
        'Rb_Details_BT
        '
        Me.Rb_Details_BT.AutoSize = True
        Me.Rb_Details_BT.Checked = True
        Me.Rb_Details_BT.Location = New System.Drawing.Point(544, 289)
        Me.Rb_Details_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Details_BT.Name = "Rb_Details_BT"
        Me.Rb_Details_BT.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details_BT.TabIndex = 175
        Me.Rb_Details_BT.TabStop = True
        Me.Rb_Details_BT.Text = "Details"
        Me.Rb_Details_BT.UseVisualStyleBackColor = True
        Me.Rb_Details_BT.Visible = False
        '
        'Chk_Parent_BT
        '
        Me.Chk_Parent_BT.AutoSize = True
        Me.Chk_Parent_BT.Location = New System.Drawing.Point(224, 203)
        Me.Chk_Parent_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent_BT.Name = "Chk_Parent_BT"
        Me.Chk_Parent_BT.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent_BT.TabIndex = 185
        Me.Chk_Parent_BT.Text = "Parent"
        Me.Chk_Parent_BT.UseVisualStyleBackColor = True
        '
        'Chk_OldOBCB_BT
        '
        Me.Chk_OldOBCB_BT.AutoSize = True
        Me.Chk_OldOBCB_BT.Location = New System.Drawing.Point(544, 260)
        Me.Chk_OldOBCB_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OldOBCB_BT.Name = "Chk_OldOBCB_BT"
        Me.Chk_OldOBCB_BT.Size = New System.Drawing.Size(123, 20)
        Me.Chk_OldOBCB_BT.TabIndex = 181
        Me.Chk_OldOBCB_BT.Text = "Op/Cls Balance"
        Me.Chk_OldOBCB_BT.UseVisualStyleBackColor = True
        Me.Chk_OldOBCB_BT.Visible = False
        '
        'Chk_OBCB_BT
        '
        Me.Chk_OBCB_BT.AutoSize = True
        Me.Chk_OBCB_BT.Location = New System.Drawing.Point(224, 366)
        Me.Chk_OBCB_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OBCB_BT.Name = "Chk_OBCB_BT"
        Me.Chk_OBCB_BT.Size = New System.Drawing.Size(195, 20)
        Me.Chk_OBCB_BT.TabIndex = 184
        Me.Chk_OBCB_BT.Text = "Opening / Closing Balances"
        Me.Chk_OBCB_BT.UseVisualStyleBackColor = True
        '
        'Grp_OBCB_BT
        '
        Me.Grp_OBCB_BT.Controls.Add(Me.Rb_OBCBGrZero_BT)
        Me.Grp_OBCB_BT.Controls.Add(Me.Rb_OBCBAll_BT)
        Me.Grp_OBCB_BT.Location = New System.Drawing.Point(253, 391)
        Me.Grp_OBCB_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OBCB_BT.Name = "Grp_OBCB_BT"
        Me.Grp_OBCB_BT.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OBCB_BT.Size = New System.Drawing.Size(184, 46)
        Me.Grp_OBCB_BT.TabIndex = 182
        Me.Grp_OBCB_BT.TabStop = False
        Me.Grp_OBCB_BT.Visible = False
        '
        'Rb_OBCBGrZero_BT
        '
        Me.Rb_OBCBGrZero_BT.AutoSize = True
        Me.Rb_OBCBGrZero_BT.Location = New System.Drawing.Point(100, 15)
        Me.Rb_OBCBGrZero_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_OBCBGrZero_BT.Name = "Rb_OBCBGrZero_BT"
        Me.Rb_OBCBGrZero_BT.Size = New System.Drawing.Size(45, 20)
        Me.Rb_OBCBGrZero_BT.TabIndex = 56
        Me.Rb_OBCBGrZero_BT.Text = "> 0"
        Me.Rb_OBCBGrZero_BT.UseVisualStyleBackColor = True
        '
        'Rb_OBCBAll_BT
        '
        Me.Rb_OBCBAll_BT.AutoSize = True
        Me.Rb_OBCBAll_BT.Checked = True
        Me.Rb_OBCBAll_BT.Location = New System.Drawing.Point(25, 15)
        Me.Rb_OBCBAll_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_OBCBAll_BT.Name = "Rb_OBCBAll_BT"
        Me.Rb_OBCBAll_BT.Size = New System.Drawing.Size(43, 20)
        Me.Rb_OBCBAll_BT.TabIndex = 55
        Me.Rb_OBCBAll_BT.TabStop = True
        Me.Rb_OBCBAll_BT.Text = "All"
        Me.Rb_OBCBAll_BT.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger_BT
        '
        Me.Chk_Grpledger_BT.FormattingEnabled = True
        Me.Chk_Grpledger_BT.Location = New System.Drawing.Point(43, 180)
        Me.Chk_Grpledger_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger_BT.Name = "Chk_Grpledger_BT"
        Me.Chk_Grpledger_BT.Size = New System.Drawing.Size(61, 21)
        Me.Chk_Grpledger_BT.TabIndex = 171
        Me.Chk_Grpledger_BT.Visible = False
        '
        'Chk_PartyName_BT
        '
        Me.Chk_PartyName_BT.AutoSize = True
        Me.Chk_PartyName_BT.Location = New System.Drawing.Point(224, 176)
        Me.Chk_PartyName_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyName_BT.Name = "Chk_PartyName_BT"
        Me.Chk_PartyName_BT.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyName_BT.TabIndex = 183
        Me.Chk_PartyName_BT.Text = "Party Ledger Names"
        Me.Chk_PartyName_BT.UseVisualStyleBackColor = True
        '
        'DGV_Display1_BT
        '
        Me.DGV_Display1_BT.AllowUserToAddRows = False
        Me.DGV_Display1_BT.AllowUserToDeleteRows = False
        Me.DGV_Display1_BT.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display1_BT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display1_BT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37})
        Me.DGV_Display1_BT.Location = New System.Drawing.Point(544, 346)
        Me.DGV_Display1_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display1_BT.Name = "DGV_Display1_BT"
        Me.DGV_Display1_BT.ReadOnly = True
        Me.DGV_Display1_BT.RowHeadersWidth = 51
        Me.DGV_Display1_BT.Size = New System.Drawing.Size(63, 27)
        Me.DGV_Display1_BT.TabIndex = 173
        Me.DGV_Display1_BT.Visible = False
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 350
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn34.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 125
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "Receipt"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Payment"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 350
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 125
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Dtp_StartDate_BT)
        Me.GroupBox3.Controls.Add(Me.Dtp_EndDate_BT)
        Me.GroupBox3.Location = New System.Drawing.Point(64, 34)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(505, 94)
        Me.GroupBox3.TabIndex = 179
        Me.GroupBox3.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(45, 59)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 16)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Fin. Year End :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 16)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 16)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Fin. Year Beginning :"
        '
        'Dtp_StartDate_BT
        '
        Me.Dtp_StartDate_BT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_BT.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate_BT.Name = "Dtp_StartDate_BT"
        Me.Dtp_StartDate_BT.Size = New System.Drawing.Size(228, 22)
        Me.Dtp_StartDate_BT.TabIndex = 177
        '
        'Dtp_EndDate_BT
        '
        Me.Dtp_EndDate_BT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_BT.Location = New System.Drawing.Point(160, 59)
        Me.Dtp_EndDate_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate_BT.Name = "Dtp_EndDate_BT"
        Me.Dtp_EndDate_BT.Size = New System.Drawing.Size(228, 22)
        Me.Dtp_EndDate_BT.TabIndex = 178
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(100, 145)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 16)
        Me.Label9.TabIndex = 180
        Me.Label9.Text = "Include (Show) :"
        '
        'DGV_Display_BT
        '
        Me.DGV_Display_BT.AllowUserToAddRows = False
        Me.DGV_Display_BT.AllowUserToDeleteRows = False
        Me.DGV_Display_BT.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_BT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_BT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48})
        Me.DGV_Display_BT.Location = New System.Drawing.Point(43, 251)
        Me.DGV_Display_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display_BT.Name = "DGV_Display_BT"
        Me.DGV_Display_BT.ReadOnly = True
        Me.DGV_Display_BT.RowHeadersWidth = 51
        Me.DGV_Display_BT.Size = New System.Drawing.Size(59, 30)
        Me.DGV_Display_BT.TabIndex = 172
        Me.DGV_Display_BT.Visible = False
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 125
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 350
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn40.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.Width = 125
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn41.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.Width = 125
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 125
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn43.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.Width = 125
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 125
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 125
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 125
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Trans_Type"
        Me.DataGridViewTextBoxColumn48.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.Width = 125
        '
        'RTxt_XML_BT
        '
        Me.RTxt_XML_BT.Location = New System.Drawing.Point(43, 212)
        Me.RTxt_XML_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML_BT.Name = "RTxt_XML_BT"
        Me.RTxt_XML_BT.Size = New System.Drawing.Size(61, 30)
        Me.RTxt_XML_BT.TabIndex = 174
        Me.RTxt_XML_BT.Text = ""
        Me.RTxt_XML_BT.Visible = False
        '
        'Chk_Narration_BT
        '
        Me.Chk_Narration_BT.AutoSize = True
        Me.Chk_Narration_BT.Location = New System.Drawing.Point(224, 149)
        Me.Chk_Narration_BT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Narration_BT.Name = "Chk_Narration_BT"
        Me.Chk_Narration_BT.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration_BT.TabIndex = 170
        Me.Chk_Narration_BT.Text = "Narrations"
        Me.Chk_Narration_BT.UseVisualStyleBackColor = True
        '
        'Grp_CashTransactions
        '
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_Cash_Summary)
        Me.Grp_CashTransactions.Controls.Add(Me.Txt_EndingPeriod_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.Txt_StartingPeriod_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_Cash_TL)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_Columnar2)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_SeparateWorksheet)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_TransType_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.Grp_OBCB_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.Rb_Summary)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_PrimaryGrp_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.Rb_Details)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_Parent_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_OBCB)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_CBOBCB)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_PartyName_CT)
        Me.Grp_CashTransactions.Controls.Add(Me.DGV_Display1)
        Me.Grp_CashTransactions.Controls.Add(Me.GroupBox5)
        Me.Grp_CashTransactions.Controls.Add(Me.Label5)
        Me.Grp_CashTransactions.Controls.Add(Me.Chk_Narration_CT)
        Me.Grp_CashTransactions.Location = New System.Drawing.Point(9, 119)
        Me.Grp_CashTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashTransactions.Name = "Grp_CashTransactions"
        Me.Grp_CashTransactions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashTransactions.Size = New System.Drawing.Size(707, 455)
        Me.Grp_CashTransactions.TabIndex = 171
        Me.Grp_CashTransactions.TabStop = False
        Me.Grp_CashTransactions.Text = "Cash Transactions :"
        '
        'Chk_Cash_Summary
        '
        Me.Chk_Cash_Summary.AutoSize = True
        Me.Chk_Cash_Summary.Location = New System.Drawing.Point(456, 154)
        Me.Chk_Cash_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Cash_Summary.Name = "Chk_Cash_Summary"
        Me.Chk_Cash_Summary.Size = New System.Drawing.Size(130, 20)
        Me.Chk_Cash_Summary.TabIndex = 192
        Me.Chk_Cash_Summary.Text = "Summary Report"
        Me.Chk_Cash_Summary.UseVisualStyleBackColor = True
        '
        'Txt_EndingPeriod_CT
        '
        Me.Txt_EndingPeriod_CT.Location = New System.Drawing.Point(569, 395)
        Me.Txt_EndingPeriod_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod_CT.Name = "Txt_EndingPeriod_CT"
        Me.Txt_EndingPeriod_CT.ReadOnly = True
        Me.Txt_EndingPeriod_CT.Size = New System.Drawing.Size(89, 22)
        Me.Txt_EndingPeriod_CT.TabIndex = 18
        Me.Txt_EndingPeriod_CT.Visible = False
        '
        'Txt_StartingPeriod_CT
        '
        Me.Txt_StartingPeriod_CT.Location = New System.Drawing.Point(569, 364)
        Me.Txt_StartingPeriod_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod_CT.Name = "Txt_StartingPeriod_CT"
        Me.Txt_StartingPeriod_CT.ReadOnly = True
        Me.Txt_StartingPeriod_CT.Size = New System.Drawing.Size(89, 22)
        Me.Txt_StartingPeriod_CT.TabIndex = 17
        Me.Txt_StartingPeriod_CT.Visible = False
        '
        'Chk_Cash_TL
        '
        Me.Chk_Cash_TL.AutoSize = True
        Me.Chk_Cash_TL.Location = New System.Drawing.Point(201, 316)
        Me.Chk_Cash_TL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Cash_TL.Name = "Chk_Cash_TL"
        Me.Chk_Cash_TL.Size = New System.Drawing.Size(93, 20)
        Me.Chk_Cash_TL.TabIndex = 191
        Me.Chk_Cash_TL.Text = "Trendlines"
        Me.Chk_Cash_TL.UseVisualStyleBackColor = True
        '
        'Chk_Columnar2
        '
        Me.Chk_Columnar2.AutoSize = True
        Me.Chk_Columnar2.Location = New System.Drawing.Point(201, 289)
        Me.Chk_Columnar2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Columnar2.Name = "Chk_Columnar2"
        Me.Chk_Columnar2.Size = New System.Drawing.Size(86, 20)
        Me.Chk_Columnar2.TabIndex = 190
        Me.Chk_Columnar2.Text = "Columnar"
        Me.Chk_Columnar2.UseVisualStyleBackColor = True
        '
        'Chk_SeparateWorksheet
        '
        Me.Chk_SeparateWorksheet.AutoSize = True
        Me.Chk_SeparateWorksheet.Location = New System.Drawing.Point(201, 343)
        Me.Chk_SeparateWorksheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SeparateWorksheet.Name = "Chk_SeparateWorksheet"
        Me.Chk_SeparateWorksheet.Size = New System.Drawing.Size(296, 20)
        Me.Chk_SeparateWorksheet.TabIndex = 183
        Me.Chk_SeparateWorksheet.Text = "Separate Worksheets for each Cash Account"
        Me.Chk_SeparateWorksheet.UseVisualStyleBackColor = True
        '
        'Chk_TransType_CT
        '
        Me.Chk_TransType_CT.AutoSize = True
        Me.Chk_TransType_CT.Location = New System.Drawing.Point(201, 262)
        Me.Chk_TransType_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TransType_CT.Name = "Chk_TransType_CT"
        Me.Chk_TransType_CT.Size = New System.Drawing.Size(102, 20)
        Me.Chk_TransType_CT.TabIndex = 182
        Me.Chk_TransType_CT.Text = "Trans. Type"
        Me.Chk_TransType_CT.UseVisualStyleBackColor = True
        '
        'Grp_OBCB_CT
        '
        Me.Grp_OBCB_CT.Controls.Add(Me.Rb_OBCB_GrZero)
        Me.Grp_OBCB_CT.Controls.Add(Me.Rb_OBCB_All)
        Me.Grp_OBCB_CT.Location = New System.Drawing.Point(228, 393)
        Me.Grp_OBCB_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OBCB_CT.Name = "Grp_OBCB_CT"
        Me.Grp_OBCB_CT.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OBCB_CT.Size = New System.Drawing.Size(184, 46)
        Me.Grp_OBCB_CT.TabIndex = 179
        Me.Grp_OBCB_CT.TabStop = False
        Me.Grp_OBCB_CT.Visible = False
        '
        'Rb_OBCB_GrZero
        '
        Me.Rb_OBCB_GrZero.AutoSize = True
        Me.Rb_OBCB_GrZero.Location = New System.Drawing.Point(100, 15)
        Me.Rb_OBCB_GrZero.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_OBCB_GrZero.Name = "Rb_OBCB_GrZero"
        Me.Rb_OBCB_GrZero.Size = New System.Drawing.Size(45, 20)
        Me.Rb_OBCB_GrZero.TabIndex = 56
        Me.Rb_OBCB_GrZero.Text = "> 0"
        Me.Rb_OBCB_GrZero.UseVisualStyleBackColor = True
        '
        'Rb_OBCB_All
        '
        Me.Rb_OBCB_All.AutoSize = True
        Me.Rb_OBCB_All.Checked = True
        Me.Rb_OBCB_All.Location = New System.Drawing.Point(25, 15)
        Me.Rb_OBCB_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_OBCB_All.Name = "Rb_OBCB_All"
        Me.Rb_OBCB_All.Size = New System.Drawing.Size(43, 20)
        Me.Rb_OBCB_All.TabIndex = 55
        Me.Rb_OBCB_All.TabStop = True
        Me.Rb_OBCB_All.Text = "All"
        Me.Rb_OBCB_All.UseVisualStyleBackColor = True
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(569, 336)
        Me.Rb_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary.TabIndex = 171
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        Me.Rb_Summary.Visible = False
        '
        'Chk_PrimaryGrp_CT
        '
        Me.Chk_PrimaryGrp_CT.AutoSize = True
        Me.Chk_PrimaryGrp_CT.Location = New System.Drawing.Point(201, 235)
        Me.Chk_PrimaryGrp_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGrp_CT.Name = "Chk_PrimaryGrp_CT"
        Me.Chk_PrimaryGrp_CT.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PrimaryGrp_CT.TabIndex = 181
        Me.Chk_PrimaryGrp_CT.Text = "Primary Group"
        Me.Chk_PrimaryGrp_CT.UseVisualStyleBackColor = True
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Checked = True
        Me.Rb_Details.Location = New System.Drawing.Point(569, 315)
        Me.Rb_Details.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details.TabIndex = 170
        Me.Rb_Details.TabStop = True
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        Me.Rb_Details.Visible = False
        '
        'Chk_Parent_CT
        '
        Me.Chk_Parent_CT.AutoSize = True
        Me.Chk_Parent_CT.Location = New System.Drawing.Point(201, 208)
        Me.Chk_Parent_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent_CT.Name = "Chk_Parent_CT"
        Me.Chk_Parent_CT.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent_CT.TabIndex = 180
        Me.Chk_Parent_CT.Text = "Parent"
        Me.Chk_Parent_CT.UseVisualStyleBackColor = True
        '
        'Chk_OBCB
        '
        Me.Chk_OBCB.AutoSize = True
        Me.Chk_OBCB.Location = New System.Drawing.Point(567, 293)
        Me.Chk_OBCB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OBCB.Name = "Chk_OBCB"
        Me.Chk_OBCB.Size = New System.Drawing.Size(123, 20)
        Me.Chk_OBCB.TabIndex = 175
        Me.Chk_OBCB.Text = "Op/Cls Balance"
        Me.Chk_OBCB.UseVisualStyleBackColor = True
        Me.Chk_OBCB.Visible = False
        '
        'Chk_CBOBCB
        '
        Me.Chk_CBOBCB.AutoSize = True
        Me.Chk_CBOBCB.Location = New System.Drawing.Point(201, 370)
        Me.Chk_CBOBCB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CBOBCB.Name = "Chk_CBOBCB"
        Me.Chk_CBOBCB.Size = New System.Drawing.Size(192, 20)
        Me.Chk_CBOBCB.TabIndex = 178
        Me.Chk_CBOBCB.Text = "Opening/Closing Balances "
        Me.Chk_CBOBCB.UseVisualStyleBackColor = True
        '
        'Chk_PartyName_CT
        '
        Me.Chk_PartyName_CT.AutoSize = True
        Me.Chk_PartyName_CT.Location = New System.Drawing.Point(201, 154)
        Me.Chk_PartyName_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyName_CT.Name = "Chk_PartyName_CT"
        Me.Chk_PartyName_CT.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyName_CT.TabIndex = 177
        Me.Chk_PartyName_CT.Text = "Party Ledger Names"
        Me.Chk_PartyName_CT.UseVisualStyleBackColor = True
        '
        'DGV_Display1
        '
        Me.DGV_Display1.AllowUserToAddRows = False
        Me.DGV_Display1.AllowUserToDeleteRows = False
        Me.DGV_Display1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn21})
        Me.DGV_Display1.Location = New System.Drawing.Point(565, 257)
        Me.DGV_Display1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display1.Name = "DGV_Display1"
        Me.DGV_Display1.ReadOnly = True
        Me.DGV_Display1.RowHeadersWidth = 51
        Me.DGV_Display1.Size = New System.Drawing.Size(41, 31)
        Me.DGV_Display1.TabIndex = 169
        Me.DGV_Display1.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 350
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Receipt"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Payment"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 125
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.DGV_Display_CT)
        Me.GroupBox5.Controls.Add(Me.RTxt_XML)
        Me.GroupBox5.Controls.Add(Me.Dtp_EndDate_CT)
        Me.GroupBox5.Controls.Add(Me.Dtp_StartDate_CT)
        Me.GroupBox5.Location = New System.Drawing.Point(65, 23)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(529, 111)
        Me.GroupBox5.TabIndex = 174
        Me.GroupBox5.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(45, 70)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 16)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Fin. Year End :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 26)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 16)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Fin. Year Beginning :"
        '
        'DGV_Display_CT
        '
        Me.DGV_Display_CT.AllowUserToAddRows = False
        Me.DGV_Display_CT.AllowUserToDeleteRows = False
        Me.DGV_Display_CT.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_CT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_CT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.Column10, Me.Column3, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30})
        Me.DGV_Display_CT.Location = New System.Drawing.Point(479, 64)
        Me.DGV_Display_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display_CT.Name = "DGV_Display_CT"
        Me.DGV_Display_CT.ReadOnly = True
        Me.DGV_Display_CT.RowHeadersWidth = 51
        Me.DGV_Display_CT.Size = New System.Drawing.Size(43, 31)
        Me.DGV_Display_CT.TabIndex = 19
        Me.DGV_Display_CT.Visible = False
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 125
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 350
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "Vch No"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Debit"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 125
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Trans_Type"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(479, 20)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(41, 30)
        Me.RTxt_XML.TabIndex = 26
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Dtp_EndDate_CT
        '
        Me.Dtp_EndDate_CT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_CT.Location = New System.Drawing.Point(163, 69)
        Me.Dtp_EndDate_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate_CT.Name = "Dtp_EndDate_CT"
        Me.Dtp_EndDate_CT.Size = New System.Drawing.Size(191, 22)
        Me.Dtp_EndDate_CT.TabIndex = 172
        '
        'Dtp_StartDate_CT
        '
        Me.Dtp_StartDate_CT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_CT.Location = New System.Drawing.Point(163, 23)
        Me.Dtp_StartDate_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate_CT.Name = "Dtp_StartDate_CT"
        Me.Dtp_StartDate_CT.Size = New System.Drawing.Size(191, 22)
        Me.Dtp_StartDate_CT.TabIndex = 173
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(73, 150)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 16)
        Me.Label5.TabIndex = 176
        Me.Label5.Text = "Include (Show) :"
        '
        'Chk_Narration_CT
        '
        Me.Chk_Narration_CT.AutoSize = True
        Me.Chk_Narration_CT.Location = New System.Drawing.Point(201, 181)
        Me.Chk_Narration_CT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Narration_CT.Name = "Chk_Narration_CT"
        Me.Chk_Narration_CT.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration_CT.TabIndex = 168
        Me.Chk_Narration_CT.Text = "Narrations"
        Me.Chk_Narration_CT.UseVisualStyleBackColor = True
        '
        'MonthWise
        '
        Me.MonthWise.BackColor = System.Drawing.SystemColors.Control
        Me.MonthWise.Controls.Add(Me.DGV_CashAndBank)
        Me.MonthWise.Controls.Add(Me.Chk_IndexSheet)
        Me.MonthWise.Controls.Add(Me.Grp_SelectOption_MW)
        Me.MonthWise.Controls.Add(Me.Grp_CashBankTransations_MW)
        Me.MonthWise.Controls.Add(Me.Grp_BankTransactions_MW)
        Me.MonthWise.Controls.Add(Me.Grp_CashTransactions_MW)
        Me.MonthWise.Location = New System.Drawing.Point(4, 30)
        Me.MonthWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MonthWise.Name = "MonthWise"
        Me.MonthWise.Size = New System.Drawing.Size(729, 584)
        Me.MonthWise.TabIndex = 1
        Me.MonthWise.Text = "Month-wise"
        '
        'DGV_CashAndBank
        '
        Me.DGV_CashAndBank.AllowUserToAddRows = False
        Me.DGV_CashAndBank.AllowUserToDeleteRows = False
        Me.DGV_CashAndBank.BackgroundColor = System.Drawing.Color.White
        Me.DGV_CashAndBank.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_CashAndBank.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64})
        Me.DGV_CashAndBank.Location = New System.Drawing.Point(165, 551)
        Me.DGV_CashAndBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_CashAndBank.Name = "DGV_CashAndBank"
        Me.DGV_CashAndBank.ReadOnly = True
        Me.DGV_CashAndBank.RowHeadersWidth = 51
        Me.DGV_CashAndBank.Size = New System.Drawing.Size(116, 21)
        Me.DGV_CashAndBank.TabIndex = 220
        Me.DGV_CashAndBank.Visible = False
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 125
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 350
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 125
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 125
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 125
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(9, 551)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 231
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Grp_SelectOption_MW
        '
        Me.Grp_SelectOption_MW.Controls.Add(Me.Rb_CashBankTransactions_MW)
        Me.Grp_SelectOption_MW.Controls.Add(Me.Rb_BankTransactions_MW)
        Me.Grp_SelectOption_MW.Controls.Add(Me.Rb_CashTransactions_MW)
        Me.Grp_SelectOption_MW.Location = New System.Drawing.Point(9, 17)
        Me.Grp_SelectOption_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectOption_MW.Name = "Grp_SelectOption_MW"
        Me.Grp_SelectOption_MW.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectOption_MW.Size = New System.Drawing.Size(707, 58)
        Me.Grp_SelectOption_MW.TabIndex = 175
        Me.Grp_SelectOption_MW.TabStop = False
        Me.Grp_SelectOption_MW.Text = "Select Options :"
        '
        'Rb_CashBankTransactions_MW
        '
        Me.Rb_CashBankTransactions_MW.AutoSize = True
        Me.Rb_CashBankTransactions_MW.Checked = True
        Me.Rb_CashBankTransactions_MW.Location = New System.Drawing.Point(64, 25)
        Me.Rb_CashBankTransactions_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CashBankTransactions_MW.Name = "Rb_CashBankTransactions_MW"
        Me.Rb_CashBankTransactions_MW.Size = New System.Drawing.Size(186, 20)
        Me.Rb_CashBankTransactions_MW.TabIndex = 3
        Me.Rb_CashBankTransactions_MW.TabStop = True
        Me.Rb_CashBankTransactions_MW.Text = "Cash && Bank Transactions"
        Me.Rb_CashBankTransactions_MW.UseVisualStyleBackColor = True
        '
        'Rb_BankTransactions_MW
        '
        Me.Rb_BankTransactions_MW.AutoSize = True
        Me.Rb_BankTransactions_MW.Location = New System.Drawing.Point(527, 25)
        Me.Rb_BankTransactions_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_BankTransactions_MW.Name = "Rb_BankTransactions_MW"
        Me.Rb_BankTransactions_MW.Size = New System.Drawing.Size(140, 20)
        Me.Rb_BankTransactions_MW.TabIndex = 2
        Me.Rb_BankTransactions_MW.Text = "Bank Transactions"
        Me.Rb_BankTransactions_MW.UseVisualStyleBackColor = True
        '
        'Rb_CashTransactions_MW
        '
        Me.Rb_CashTransactions_MW.AutoSize = True
        Me.Rb_CashTransactions_MW.Location = New System.Drawing.Point(319, 25)
        Me.Rb_CashTransactions_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CashTransactions_MW.Name = "Rb_CashTransactions_MW"
        Me.Rb_CashTransactions_MW.Size = New System.Drawing.Size(140, 20)
        Me.Rb_CashTransactions_MW.TabIndex = 1
        Me.Rb_CashTransactions_MW.Text = "Cash Transactions"
        Me.Rb_CashTransactions_MW.UseVisualStyleBackColor = True
        '
        'Grp_CashBankTransations_MW
        '
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.GroupBox7)
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.Grp_Period_MW)
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.Chk_ShowNarrations_MW_CashBank)
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.Label12)
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.Chk_PartyLedName_MW_CashBank)
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.Chk_Trans_PriGrp_MW_CashBank)
        Me.Grp_CashBankTransations_MW.Controls.Add(Me.Chk_Trans_Parent_MW_CashBank)
        Me.Grp_CashBankTransations_MW.Location = New System.Drawing.Point(9, 84)
        Me.Grp_CashBankTransations_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashBankTransations_MW.Name = "Grp_CashBankTransations_MW"
        Me.Grp_CashBankTransations_MW.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashBankTransations_MW.Size = New System.Drawing.Size(707, 464)
        Me.Grp_CashBankTransations_MW.TabIndex = 176
        Me.Grp_CashBankTransations_MW.TabStop = False
        Me.Grp_CashBankTransations_MW.Text = "Cash && Bank Transactions :"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Chk_Grpledger_MW_CashBank)
        Me.GroupBox7.Controls.Add(Me.Chk_SelectAll_MW_CashBank)
        Me.GroupBox7.Controls.Add(Me.Rb_SL_Specific_MW_CashBank)
        Me.GroupBox7.Controls.Add(Me.Rb_SL_All_MW_CashBank)
        Me.GroupBox7.Location = New System.Drawing.Point(68, 105)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(533, 238)
        Me.GroupBox7.TabIndex = 219
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Select Ledgers :"
        '
        'Chk_Grpledger_MW_CashBank
        '
        Me.Chk_Grpledger_MW_CashBank.CheckOnClick = True
        Me.Chk_Grpledger_MW_CashBank.FormattingEnabled = True
        Me.Chk_Grpledger_MW_CashBank.Location = New System.Drawing.Point(159, 53)
        Me.Chk_Grpledger_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger_MW_CashBank.Name = "Chk_Grpledger_MW_CashBank"
        Me.Chk_Grpledger_MW_CashBank.Size = New System.Drawing.Size(317, 157)
        Me.Chk_Grpledger_MW_CashBank.TabIndex = 20
        Me.Chk_Grpledger_MW_CashBank.Visible = False
        '
        'Chk_SelectAll_MW_CashBank
        '
        Me.Chk_SelectAll_MW_CashBank.AutoSize = True
        Me.Chk_SelectAll_MW_CashBank.Location = New System.Drawing.Point(57, 203)
        Me.Chk_SelectAll_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll_MW_CashBank.Name = "Chk_SelectAll_MW_CashBank"
        Me.Chk_SelectAll_MW_CashBank.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll_MW_CashBank.TabIndex = 19
        Me.Chk_SelectAll_MW_CashBank.Text = "Select All"
        Me.Chk_SelectAll_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Rb_SL_Specific_MW_CashBank
        '
        Me.Rb_SL_Specific_MW_CashBank.AutoSize = True
        Me.Rb_SL_Specific_MW_CashBank.Location = New System.Drawing.Point(317, 22)
        Me.Rb_SL_Specific_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_Specific_MW_CashBank.Name = "Rb_SL_Specific_MW_CashBank"
        Me.Rb_SL_Specific_MW_CashBank.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SL_Specific_MW_CashBank.TabIndex = 1
        Me.Rb_SL_Specific_MW_CashBank.TabStop = True
        Me.Rb_SL_Specific_MW_CashBank.Text = "Specific"
        Me.Rb_SL_Specific_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Rb_SL_All_MW_CashBank
        '
        Me.Rb_SL_All_MW_CashBank.AutoSize = True
        Me.Rb_SL_All_MW_CashBank.Checked = True
        Me.Rb_SL_All_MW_CashBank.Location = New System.Drawing.Point(159, 23)
        Me.Rb_SL_All_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_All_MW_CashBank.Name = "Rb_SL_All_MW_CashBank"
        Me.Rb_SL_All_MW_CashBank.Size = New System.Drawing.Size(43, 20)
        Me.Rb_SL_All_MW_CashBank.TabIndex = 0
        Me.Rb_SL_All_MW_CashBank.TabStop = True
        Me.Rb_SL_All_MW_CashBank.Text = "All"
        Me.Rb_SL_All_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Grp_Period_MW
        '
        Me.Grp_Period_MW.Controls.Add(Me.Txt_FinYear_MW_CashBank)
        Me.Grp_Period_MW.Controls.Add(Me.Label19)
        Me.Grp_Period_MW.Location = New System.Drawing.Point(68, 27)
        Me.Grp_Period_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_MW.Name = "Grp_Period_MW"
        Me.Grp_Period_MW.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_MW.Size = New System.Drawing.Size(533, 70)
        Me.Grp_Period_MW.TabIndex = 189
        Me.Grp_Period_MW.TabStop = False
        Me.Grp_Period_MW.Text = "Period :"
        '
        'Txt_FinYear_MW_CashBank
        '
        Me.Txt_FinYear_MW_CashBank.Location = New System.Drawing.Point(229, 31)
        Me.Txt_FinYear_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_FinYear_MW_CashBank.MaxLength = 4
        Me.Txt_FinYear_MW_CashBank.Name = "Txt_FinYear_MW_CashBank"
        Me.Txt_FinYear_MW_CashBank.ReadOnly = True
        Me.Txt_FinYear_MW_CashBank.Size = New System.Drawing.Size(171, 22)
        Me.Txt_FinYear_MW_CashBank.TabIndex = 74
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(56, 31)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(129, 16)
        Me.Label19.TabIndex = 28
        Me.Label19.Text = "Fin. Year Beginning :"
        '
        'Chk_ShowNarrations_MW_CashBank
        '
        Me.Chk_ShowNarrations_MW_CashBank.AutoSize = True
        Me.Chk_ShowNarrations_MW_CashBank.Location = New System.Drawing.Point(297, 350)
        Me.Chk_ShowNarrations_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowNarrations_MW_CashBank.Name = "Chk_ShowNarrations_MW_CashBank"
        Me.Chk_ShowNarrations_MW_CashBank.Size = New System.Drawing.Size(91, 20)
        Me.Chk_ShowNarrations_MW_CashBank.TabIndex = 16
        Me.Chk_ShowNarrations_MW_CashBank.Text = "Narrations"
        Me.Chk_ShowNarrations_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(152, 350)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 16)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "Include (Show) :"
        '
        'Chk_PartyLedName_MW_CashBank
        '
        Me.Chk_PartyLedName_MW_CashBank.AutoSize = True
        Me.Chk_PartyLedName_MW_CashBank.Location = New System.Drawing.Point(297, 377)
        Me.Chk_PartyLedName_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedName_MW_CashBank.Name = "Chk_PartyLedName_MW_CashBank"
        Me.Chk_PartyLedName_MW_CashBank.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyLedName_MW_CashBank.TabIndex = 58
        Me.Chk_PartyLedName_MW_CashBank.Text = "Party Ledger Names"
        Me.Chk_PartyLedName_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Chk_Trans_PriGrp_MW_CashBank
        '
        Me.Chk_Trans_PriGrp_MW_CashBank.AutoSize = True
        Me.Chk_Trans_PriGrp_MW_CashBank.Location = New System.Drawing.Point(297, 431)
        Me.Chk_Trans_PriGrp_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp_MW_CashBank.Name = "Chk_Trans_PriGrp_MW_CashBank"
        Me.Chk_Trans_PriGrp_MW_CashBank.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp_MW_CashBank.TabIndex = 167
        Me.Chk_Trans_PriGrp_MW_CashBank.Text = "Primary Group"
        Me.Chk_Trans_PriGrp_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent_MW_CashBank
        '
        Me.Chk_Trans_Parent_MW_CashBank.AutoSize = True
        Me.Chk_Trans_Parent_MW_CashBank.Location = New System.Drawing.Point(297, 404)
        Me.Chk_Trans_Parent_MW_CashBank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent_MW_CashBank.Name = "Chk_Trans_Parent_MW_CashBank"
        Me.Chk_Trans_Parent_MW_CashBank.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent_MW_CashBank.TabIndex = 166
        Me.Chk_Trans_Parent_MW_CashBank.Text = "Parent"
        Me.Chk_Trans_Parent_MW_CashBank.UseVisualStyleBackColor = True
        '
        'Grp_BankTransactions_MW
        '
        Me.Grp_BankTransactions_MW.Controls.Add(Me.GroupBox4)
        Me.Grp_BankTransactions_MW.Controls.Add(Me.Grp_Period_MW1)
        Me.Grp_BankTransactions_MW.Controls.Add(Me.Chk_ShowNarrations_MW1_Bank)
        Me.Grp_BankTransactions_MW.Controls.Add(Me.Label11)
        Me.Grp_BankTransactions_MW.Controls.Add(Me.Chk_PartyLedName_MW1_Bank)
        Me.Grp_BankTransactions_MW.Controls.Add(Me.Chk_Trans_PriGrp_MW1_Bank)
        Me.Grp_BankTransactions_MW.Controls.Add(Me.Chk_Trans_Parent_MW1_Bank)
        Me.Grp_BankTransactions_MW.Location = New System.Drawing.Point(9, 82)
        Me.Grp_BankTransactions_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BankTransactions_MW.Name = "Grp_BankTransactions_MW"
        Me.Grp_BankTransactions_MW.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_BankTransactions_MW.Size = New System.Drawing.Size(707, 464)
        Me.Grp_BankTransactions_MW.TabIndex = 219
        Me.Grp_BankTransactions_MW.TabStop = False
        Me.Grp_BankTransactions_MW.Text = "Bank Transactions :"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_Grpledger_MW1_Bank)
        Me.GroupBox4.Controls.Add(Me.Chk_SelectAll_MW1_Bank)
        Me.GroupBox4.Controls.Add(Me.Rb_SL_Specific_MW1_Bank)
        Me.GroupBox4.Controls.Add(Me.Rb_SL_All_MW1_Bank)
        Me.GroupBox4.Location = New System.Drawing.Point(87, 108)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(533, 238)
        Me.GroupBox4.TabIndex = 226
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select Ledgers :"
        '
        'Chk_Grpledger_MW1_Bank
        '
        Me.Chk_Grpledger_MW1_Bank.CheckOnClick = True
        Me.Chk_Grpledger_MW1_Bank.FormattingEnabled = True
        Me.Chk_Grpledger_MW1_Bank.Location = New System.Drawing.Point(159, 53)
        Me.Chk_Grpledger_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger_MW1_Bank.Name = "Chk_Grpledger_MW1_Bank"
        Me.Chk_Grpledger_MW1_Bank.Size = New System.Drawing.Size(317, 157)
        Me.Chk_Grpledger_MW1_Bank.TabIndex = 20
        Me.Chk_Grpledger_MW1_Bank.Visible = False
        '
        'Chk_SelectAll_MW1_Bank
        '
        Me.Chk_SelectAll_MW1_Bank.AutoSize = True
        Me.Chk_SelectAll_MW1_Bank.Location = New System.Drawing.Point(57, 203)
        Me.Chk_SelectAll_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll_MW1_Bank.Name = "Chk_SelectAll_MW1_Bank"
        Me.Chk_SelectAll_MW1_Bank.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll_MW1_Bank.TabIndex = 19
        Me.Chk_SelectAll_MW1_Bank.Text = "Select All"
        Me.Chk_SelectAll_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Rb_SL_Specific_MW1_Bank
        '
        Me.Rb_SL_Specific_MW1_Bank.AutoSize = True
        Me.Rb_SL_Specific_MW1_Bank.Location = New System.Drawing.Point(317, 22)
        Me.Rb_SL_Specific_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_Specific_MW1_Bank.Name = "Rb_SL_Specific_MW1_Bank"
        Me.Rb_SL_Specific_MW1_Bank.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SL_Specific_MW1_Bank.TabIndex = 1
        Me.Rb_SL_Specific_MW1_Bank.TabStop = True
        Me.Rb_SL_Specific_MW1_Bank.Text = "Specific"
        Me.Rb_SL_Specific_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Rb_SL_All_MW1_Bank
        '
        Me.Rb_SL_All_MW1_Bank.AutoSize = True
        Me.Rb_SL_All_MW1_Bank.Checked = True
        Me.Rb_SL_All_MW1_Bank.Location = New System.Drawing.Point(159, 23)
        Me.Rb_SL_All_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_All_MW1_Bank.Name = "Rb_SL_All_MW1_Bank"
        Me.Rb_SL_All_MW1_Bank.Size = New System.Drawing.Size(43, 20)
        Me.Rb_SL_All_MW1_Bank.TabIndex = 0
        Me.Rb_SL_All_MW1_Bank.TabStop = True
        Me.Rb_SL_All_MW1_Bank.Text = "All"
        Me.Rb_SL_All_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Grp_Period_MW1
        '
        Me.Grp_Period_MW1.Controls.Add(Me.Txt_FinYear_MW1_Bank)
        Me.Grp_Period_MW1.Controls.Add(Me.Label10)
        Me.Grp_Period_MW1.Location = New System.Drawing.Point(87, 31)
        Me.Grp_Period_MW1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_MW1.Name = "Grp_Period_MW1"
        Me.Grp_Period_MW1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_MW1.Size = New System.Drawing.Size(533, 70)
        Me.Grp_Period_MW1.TabIndex = 225
        Me.Grp_Period_MW1.TabStop = False
        Me.Grp_Period_MW1.Text = "Period :"
        '
        'Txt_FinYear_MW1_Bank
        '
        Me.Txt_FinYear_MW1_Bank.Location = New System.Drawing.Point(229, 31)
        Me.Txt_FinYear_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_FinYear_MW1_Bank.MaxLength = 4
        Me.Txt_FinYear_MW1_Bank.Name = "Txt_FinYear_MW1_Bank"
        Me.Txt_FinYear_MW1_Bank.ReadOnly = True
        Me.Txt_FinYear_MW1_Bank.Size = New System.Drawing.Size(171, 22)
        Me.Txt_FinYear_MW1_Bank.TabIndex = 74
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(56, 31)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(129, 16)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "Fin. Year Beginning :"
        '
        'Chk_ShowNarrations_MW1_Bank
        '
        Me.Chk_ShowNarrations_MW1_Bank.AutoSize = True
        Me.Chk_ShowNarrations_MW1_Bank.Location = New System.Drawing.Point(316, 353)
        Me.Chk_ShowNarrations_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowNarrations_MW1_Bank.Name = "Chk_ShowNarrations_MW1_Bank"
        Me.Chk_ShowNarrations_MW1_Bank.Size = New System.Drawing.Size(91, 20)
        Me.Chk_ShowNarrations_MW1_Bank.TabIndex = 220
        Me.Chk_ShowNarrations_MW1_Bank.Text = "Narrations"
        Me.Chk_ShowNarrations_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(171, 353)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 16)
        Me.Label11.TabIndex = 221
        Me.Label11.Text = "Include (Show) :"
        '
        'Chk_PartyLedName_MW1_Bank
        '
        Me.Chk_PartyLedName_MW1_Bank.AutoSize = True
        Me.Chk_PartyLedName_MW1_Bank.Location = New System.Drawing.Point(316, 380)
        Me.Chk_PartyLedName_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedName_MW1_Bank.Name = "Chk_PartyLedName_MW1_Bank"
        Me.Chk_PartyLedName_MW1_Bank.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyLedName_MW1_Bank.TabIndex = 222
        Me.Chk_PartyLedName_MW1_Bank.Text = "Party Ledger Names"
        Me.Chk_PartyLedName_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Chk_Trans_PriGrp_MW1_Bank
        '
        Me.Chk_Trans_PriGrp_MW1_Bank.AutoSize = True
        Me.Chk_Trans_PriGrp_MW1_Bank.Location = New System.Drawing.Point(316, 434)
        Me.Chk_Trans_PriGrp_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp_MW1_Bank.Name = "Chk_Trans_PriGrp_MW1_Bank"
        Me.Chk_Trans_PriGrp_MW1_Bank.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp_MW1_Bank.TabIndex = 224
        Me.Chk_Trans_PriGrp_MW1_Bank.Text = "Primary Group"
        Me.Chk_Trans_PriGrp_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent_MW1_Bank
        '
        Me.Chk_Trans_Parent_MW1_Bank.AutoSize = True
        Me.Chk_Trans_Parent_MW1_Bank.Location = New System.Drawing.Point(316, 407)
        Me.Chk_Trans_Parent_MW1_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent_MW1_Bank.Name = "Chk_Trans_Parent_MW1_Bank"
        Me.Chk_Trans_Parent_MW1_Bank.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent_MW1_Bank.TabIndex = 223
        Me.Chk_Trans_Parent_MW1_Bank.Text = "Parent"
        Me.Chk_Trans_Parent_MW1_Bank.UseVisualStyleBackColor = True
        '
        'Grp_CashTransactions_MW
        '
        Me.Grp_CashTransactions_MW.Controls.Add(Me.GroupBox8)
        Me.Grp_CashTransactions_MW.Controls.Add(Me.Grp_Period_MW2)
        Me.Grp_CashTransactions_MW.Controls.Add(Me.Chk_ShowNarrations_MW2_Cash)
        Me.Grp_CashTransactions_MW.Controls.Add(Me.Label14)
        Me.Grp_CashTransactions_MW.Controls.Add(Me.Chk_PartyLedName_MW2_Cash)
        Me.Grp_CashTransactions_MW.Controls.Add(Me.Chk_Trans_PriGrp_MW2_Cash)
        Me.Grp_CashTransactions_MW.Controls.Add(Me.Chk_Trans_Parent_MW2_Cash)
        Me.Grp_CashTransactions_MW.Location = New System.Drawing.Point(9, 82)
        Me.Grp_CashTransactions_MW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashTransactions_MW.Name = "Grp_CashTransactions_MW"
        Me.Grp_CashTransactions_MW.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CashTransactions_MW.Size = New System.Drawing.Size(707, 464)
        Me.Grp_CashTransactions_MW.TabIndex = 220
        Me.Grp_CashTransactions_MW.TabStop = False
        Me.Grp_CashTransactions_MW.Text = "Cash Transactions :"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Chk_Grpledger_MW2_Cash)
        Me.GroupBox8.Controls.Add(Me.Chk_SelectAll_MW2_Cash)
        Me.GroupBox8.Controls.Add(Me.Rb_SL_Specific_MW2_Cash)
        Me.GroupBox8.Controls.Add(Me.Rb_SL_All_MW2_Cash)
        Me.GroupBox8.Location = New System.Drawing.Point(84, 107)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(533, 238)
        Me.GroupBox8.TabIndex = 233
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Select Ledgers :"
        '
        'Chk_Grpledger_MW2_Cash
        '
        Me.Chk_Grpledger_MW2_Cash.CheckOnClick = True
        Me.Chk_Grpledger_MW2_Cash.FormattingEnabled = True
        Me.Chk_Grpledger_MW2_Cash.Location = New System.Drawing.Point(159, 53)
        Me.Chk_Grpledger_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger_MW2_Cash.Name = "Chk_Grpledger_MW2_Cash"
        Me.Chk_Grpledger_MW2_Cash.Size = New System.Drawing.Size(317, 157)
        Me.Chk_Grpledger_MW2_Cash.TabIndex = 20
        Me.Chk_Grpledger_MW2_Cash.Visible = False
        '
        'Chk_SelectAll_MW2_Cash
        '
        Me.Chk_SelectAll_MW2_Cash.AutoSize = True
        Me.Chk_SelectAll_MW2_Cash.Location = New System.Drawing.Point(57, 203)
        Me.Chk_SelectAll_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll_MW2_Cash.Name = "Chk_SelectAll_MW2_Cash"
        Me.Chk_SelectAll_MW2_Cash.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll_MW2_Cash.TabIndex = 19
        Me.Chk_SelectAll_MW2_Cash.Text = "Select All"
        Me.Chk_SelectAll_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Rb_SL_Specific_MW2_Cash
        '
        Me.Rb_SL_Specific_MW2_Cash.AutoSize = True
        Me.Rb_SL_Specific_MW2_Cash.Location = New System.Drawing.Point(317, 22)
        Me.Rb_SL_Specific_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_Specific_MW2_Cash.Name = "Rb_SL_Specific_MW2_Cash"
        Me.Rb_SL_Specific_MW2_Cash.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SL_Specific_MW2_Cash.TabIndex = 1
        Me.Rb_SL_Specific_MW2_Cash.TabStop = True
        Me.Rb_SL_Specific_MW2_Cash.Text = "Specific"
        Me.Rb_SL_Specific_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Rb_SL_All_MW2_Cash
        '
        Me.Rb_SL_All_MW2_Cash.AutoSize = True
        Me.Rb_SL_All_MW2_Cash.Checked = True
        Me.Rb_SL_All_MW2_Cash.Location = New System.Drawing.Point(159, 23)
        Me.Rb_SL_All_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SL_All_MW2_Cash.Name = "Rb_SL_All_MW2_Cash"
        Me.Rb_SL_All_MW2_Cash.Size = New System.Drawing.Size(43, 20)
        Me.Rb_SL_All_MW2_Cash.TabIndex = 0
        Me.Rb_SL_All_MW2_Cash.TabStop = True
        Me.Rb_SL_All_MW2_Cash.Text = "All"
        Me.Rb_SL_All_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Grp_Period_MW2
        '
        Me.Grp_Period_MW2.Controls.Add(Me.Txt_FinYear_MW2_Cash)
        Me.Grp_Period_MW2.Controls.Add(Me.Label13)
        Me.Grp_Period_MW2.Location = New System.Drawing.Point(84, 30)
        Me.Grp_Period_MW2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_MW2.Name = "Grp_Period_MW2"
        Me.Grp_Period_MW2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Period_MW2.Size = New System.Drawing.Size(533, 70)
        Me.Grp_Period_MW2.TabIndex = 232
        Me.Grp_Period_MW2.TabStop = False
        Me.Grp_Period_MW2.Text = "Period :"
        '
        'Txt_FinYear_MW2_Cash
        '
        Me.Txt_FinYear_MW2_Cash.Location = New System.Drawing.Point(229, 31)
        Me.Txt_FinYear_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_FinYear_MW2_Cash.MaxLength = 4
        Me.Txt_FinYear_MW2_Cash.Name = "Txt_FinYear_MW2_Cash"
        Me.Txt_FinYear_MW2_Cash.ReadOnly = True
        Me.Txt_FinYear_MW2_Cash.Size = New System.Drawing.Size(171, 22)
        Me.Txt_FinYear_MW2_Cash.TabIndex = 74
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(56, 31)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(129, 16)
        Me.Label13.TabIndex = 28
        Me.Label13.Text = "Fin. Year Beginning :"
        '
        'Chk_ShowNarrations_MW2_Cash
        '
        Me.Chk_ShowNarrations_MW2_Cash.AutoSize = True
        Me.Chk_ShowNarrations_MW2_Cash.Location = New System.Drawing.Point(313, 352)
        Me.Chk_ShowNarrations_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowNarrations_MW2_Cash.Name = "Chk_ShowNarrations_MW2_Cash"
        Me.Chk_ShowNarrations_MW2_Cash.Size = New System.Drawing.Size(91, 20)
        Me.Chk_ShowNarrations_MW2_Cash.TabIndex = 227
        Me.Chk_ShowNarrations_MW2_Cash.Text = "Narrations"
        Me.Chk_ShowNarrations_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(168, 352)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 16)
        Me.Label14.TabIndex = 228
        Me.Label14.Text = "Include (Show) :"
        '
        'Chk_PartyLedName_MW2_Cash
        '
        Me.Chk_PartyLedName_MW2_Cash.AutoSize = True
        Me.Chk_PartyLedName_MW2_Cash.Location = New System.Drawing.Point(313, 379)
        Me.Chk_PartyLedName_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedName_MW2_Cash.Name = "Chk_PartyLedName_MW2_Cash"
        Me.Chk_PartyLedName_MW2_Cash.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyLedName_MW2_Cash.TabIndex = 229
        Me.Chk_PartyLedName_MW2_Cash.Text = "Party Ledger Names"
        Me.Chk_PartyLedName_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Chk_Trans_PriGrp_MW2_Cash
        '
        Me.Chk_Trans_PriGrp_MW2_Cash.AutoSize = True
        Me.Chk_Trans_PriGrp_MW2_Cash.Location = New System.Drawing.Point(313, 433)
        Me.Chk_Trans_PriGrp_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp_MW2_Cash.Name = "Chk_Trans_PriGrp_MW2_Cash"
        Me.Chk_Trans_PriGrp_MW2_Cash.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp_MW2_Cash.TabIndex = 231
        Me.Chk_Trans_PriGrp_MW2_Cash.Text = "Primary Group"
        Me.Chk_Trans_PriGrp_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent_MW2_Cash
        '
        Me.Chk_Trans_Parent_MW2_Cash.AutoSize = True
        Me.Chk_Trans_Parent_MW2_Cash.Location = New System.Drawing.Point(313, 406)
        Me.Chk_Trans_Parent_MW2_Cash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent_MW2_Cash.Name = "Chk_Trans_Parent_MW2_Cash"
        Me.Chk_Trans_Parent_MW2_Cash.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent_MW2_Cash.TabIndex = 230
        Me.Chk_Trans_Parent_MW2_Cash.Text = "Parent"
        Me.Chk_Trans_Parent_MW2_Cash.UseVisualStyleBackColor = True
        '
        'Frm_CashBankTransation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(745, 684)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_CashBankTransation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cash & Bank Transations"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_SelectOption.ResumeLayout(False)
        Me.Grp_SelectOption.PerformLayout()
        Me.Grp_CashBankTransations.ResumeLayout(False)
        Me.Grp_CashBankTransations.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_OBCB.ResumeLayout(False)
        Me.Grp_OBCB.PerformLayout()
        Me.Grp_BankTransactions.ResumeLayout(False)
        Me.Grp_BankTransactions.PerformLayout()
        Me.Grp_OBCB_BT.ResumeLayout(False)
        Me.Grp_OBCB_BT.PerformLayout()
        CType(Me.DGV_Display1_BT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DGV_Display_BT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_CashTransactions.ResumeLayout(False)
        Me.Grp_CashTransactions.PerformLayout()
        Me.Grp_OBCB_CT.ResumeLayout(False)
        Me.Grp_OBCB_CT.PerformLayout()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.DGV_Display_CT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MonthWise.ResumeLayout(False)
        Me.MonthWise.PerformLayout()
        CType(Me.DGV_CashAndBank, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_SelectOption_MW.ResumeLayout(False)
        Me.Grp_SelectOption_MW.PerformLayout()
        Me.Grp_CashBankTransations_MW.ResumeLayout(False)
        Me.Grp_CashBankTransations_MW.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.Grp_Period_MW.ResumeLayout(False)
        Me.Grp_Period_MW.PerformLayout()
        Me.Grp_BankTransactions_MW.ResumeLayout(False)
        Me.Grp_BankTransactions_MW.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Grp_Period_MW1.ResumeLayout(False)
        Me.Grp_Period_MW1.PerformLayout()
        Me.Grp_CashTransactions_MW.ResumeLayout(False)
        Me.Grp_CashTransactions_MW.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.Grp_Period_MW2.ResumeLayout(False)
        Me.Grp_Period_MW2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
