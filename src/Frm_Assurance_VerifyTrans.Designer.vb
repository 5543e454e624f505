Partial Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Assurance_VerifyTrans))
        Me.Chk_Negativeledger = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Chk_HighLowTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_PendingAdvances = New System.Windows.Forms.CheckBox()
        Me.Chk_NegativeStock = New System.Windows.Forms.CheckBox()
        Me.Grp_Verf_Chrt_AC = New System.Windows.Forms.GroupBox()
        Me.DGV_FixedAssets = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Additional4FixedAssets = New System.Windows.Forms.CheckBox()
        Me.Chk_InterBankTrans1 = New System.Windows.Forms.CheckBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewParent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Periodic_Payment = New System.Windows.Forms.CheckBox()
        Me.lb_ArrangeSheets = New System.Windows.Forms.ListBox()
        Me.Chk_StockItemsUsedCurrentYear = New System.Windows.Forms.CheckBox()
        Me.Chk_Receivables = New System.Windows.Forms.CheckBox()
        Me.Chk_Payable = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Chk_RelatedParty = New System.Windows.Forms.CheckBox()
        Me.Chk_Acs_only_Cur_Year = New System.Windows.Forms.CheckBox()
        Me.Chk_SummaryofBalances = New System.Windows.Forms.CheckBox()
        Me.Chk_InterBankTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_Acs_Withonly_Bal = New System.Windows.Forms.CheckBox()
        Me.Chk_StockItemsNotUsedDuringYear = New System.Windows.Forms.CheckBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Inv_PartyName = New System.Windows.Forms.CheckBox()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.Rb_Inv_Details = New System.Windows.Forms.RadioButton()
        Me.Chk_Inv_OrderNoDate = New System.Windows.Forms.CheckBox()
        Me.Chk_Acs_Squard_year = New System.Windows.Forms.CheckBox()
        Me.Chk_Acs_NotUsed = New System.Windows.Forms.CheckBox()
        Me.Chk_NegStockDlyBrkUps = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_TrendLine = New System.Windows.Forms.CheckBox()
        Me.Chk_NegLedgerDlyBrkUps = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_PrimaryGrp = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_Inv_Narration = New System.Windows.Forms.CheckBox()
        Me.Chk_Overdue_Payables_Sum = New System.Windows.Forms.CheckBox()
        Me.Chk_Overdue_Receivables_Sum = New System.Windows.Forms.CheckBox()
        Me.Chk_FixedAssets = New System.Windows.Forms.CheckBox()
        Me.Chk_Overdue_Receivables = New System.Windows.Forms.CheckBox()
        Me.Chk_Overdue_Payables = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DGV_InventoryTab = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_YearBegin = New System.Windows.Forms.TextBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Inv = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Inv = New System.Windows.Forms.DateTimePicker()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_ListOfLedgers = New System.Windows.Forms.CheckedListBox()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Grp_Verf_Chrt_AC.SuspendLayout()
        CType(Me.DGV_FixedAssets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_InventoryTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Chk_Negativeledger
        '
        Me.Chk_Negativeledger.AutoSize = True
        Me.Chk_Negativeledger.Location = New System.Drawing.Point(16, 28)
        Me.Chk_Negativeledger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Negativeledger.Name = "Chk_Negativeledger"
        Me.Chk_Negativeledger.Size = New System.Drawing.Size(137, 20)
        Me.Chk_Negativeledger.TabIndex = 0
        Me.Chk_Negativeledger.Text = "Negative Ledgers"
        Me.Chk_Negativeledger.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(13, 441)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 44
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(572, 441)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 43
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(464, 441)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 31)
        Me.Btn_OK.TabIndex = 42
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Chk_HighLowTrans
        '
        Me.Chk_HighLowTrans.AutoSize = True
        Me.Chk_HighLowTrans.Location = New System.Drawing.Point(364, 191)
        Me.Chk_HighLowTrans.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_HighLowTrans.Name = "Chk_HighLowTrans"
        Me.Chk_HighLowTrans.Size = New System.Drawing.Size(254, 20)
        Me.Chk_HighLowTrans.TabIndex = 2
        Me.Chk_HighLowTrans.Text = "Hightest && Lowest Value Transactions"
        Me.Chk_HighLowTrans.UseVisualStyleBackColor = True
        '
        'Chk_PendingAdvances
        '
        Me.Chk_PendingAdvances.AutoSize = True
        Me.Chk_PendingAdvances.Location = New System.Drawing.Point(364, 28)
        Me.Chk_PendingAdvances.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PendingAdvances.Name = "Chk_PendingAdvances"
        Me.Chk_PendingAdvances.Size = New System.Drawing.Size(143, 20)
        Me.Chk_PendingAdvances.TabIndex = 2
        Me.Chk_PendingAdvances.Text = "Pending Advances"
        Me.Chk_PendingAdvances.UseVisualStyleBackColor = True
        '
        'Chk_NegativeStock
        '
        Me.Chk_NegativeStock.AutoSize = True
        Me.Chk_NegativeStock.Location = New System.Drawing.Point(16, 55)
        Me.Chk_NegativeStock.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_NegativeStock.Name = "Chk_NegativeStock"
        Me.Chk_NegativeStock.Size = New System.Drawing.Size(121, 20)
        Me.Chk_NegativeStock.TabIndex = 1
        Me.Chk_NegativeStock.Text = "Negative Stock"
        Me.Chk_NegativeStock.UseVisualStyleBackColor = True
        '
        'Grp_Verf_Chrt_AC
        '
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.DGV_FixedAssets)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Additional4FixedAssets)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_InterBankTrans1)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.DGV_DisplayExt)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Periodic_Payment)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.lb_ArrangeSheets)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_StockItemsUsedCurrentYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Receivables)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Payable)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_RelatedParty)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Acs_only_Cur_Year)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_SummaryofBalances)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_HighLowTrans)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_InterBankTrans)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Acs_Withonly_Bal)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_StockItemsNotUsedDuringYear)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_PendingAdvances)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Inv_PartyName)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.RTxt_XML1)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Rb_Inv_Details)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Inv_OrderNoDate)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Acs_Squard_year)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Acs_NotUsed)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegStockDlyBrkUps)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Inv_TrendLine)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegLedgerDlyBrkUps)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Inv_PrimaryGrp)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_NegativeStock)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Negativeledger)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Inv_Parent)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Inv_Narration)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Overdue_Payables_Sum)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_Overdue_Receivables_Sum)
        Me.Grp_Verf_Chrt_AC.Controls.Add(Me.Chk_FixedAssets)
        Me.Grp_Verf_Chrt_AC.Location = New System.Drawing.Point(15, 103)
        Me.Grp_Verf_Chrt_AC.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Name = "Grp_Verf_Chrt_AC"
        Me.Grp_Verf_Chrt_AC.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Verf_Chrt_AC.Size = New System.Drawing.Size(657, 300)
        Me.Grp_Verf_Chrt_AC.TabIndex = 41
        Me.Grp_Verf_Chrt_AC.TabStop = False
        Me.Grp_Verf_Chrt_AC.Text = "Verification of Transactions :"
        '
        'DGV_FixedAssets
        '
        Me.DGV_FixedAssets.AllowUserToAddRows = False
        Me.DGV_FixedAssets.AllowUserToDeleteRows = False
        Me.DGV_FixedAssets.BackgroundColor = System.Drawing.Color.White
        Me.DGV_FixedAssets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_FixedAssets.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19})
        Me.DGV_FixedAssets.Location = New System.Drawing.Point(280, 225)
        Me.DGV_FixedAssets.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_FixedAssets.Name = "DGV_FixedAssets"
        Me.DGV_FixedAssets.ReadOnly = True
        Me.DGV_FixedAssets.RowHeadersWidth = 51
        Me.DGV_FixedAssets.Size = New System.Drawing.Size(53, 22)
        Me.DGV_FixedAssets.TabIndex = 232
        Me.DGV_FixedAssets.Visible = False
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 350
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 125
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 125
        '
        'Chk_Additional4FixedAssets
        '
        Me.Chk_Additional4FixedAssets.AutoSize = True
        Me.Chk_Additional4FixedAssets.Enabled = False
        Me.Chk_Additional4FixedAssets.Location = New System.Drawing.Point(557, 110)
        Me.Chk_Additional4FixedAssets.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Additional4FixedAssets.Name = "Chk_Additional4FixedAssets"
        Me.Chk_Additional4FixedAssets.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Additional4FixedAssets.TabIndex = 220
        Me.Chk_Additional4FixedAssets.Text = "Additions"
        Me.Chk_Additional4FixedAssets.UseVisualStyleBackColor = True
        '
        'Chk_InterBankTrans1
        '
        Me.Chk_InterBankTrans1.AutoSize = True
        Me.Chk_InterBankTrans1.Location = New System.Drawing.Point(364, 272)
        Me.Chk_InterBankTrans1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_InterBankTrans1.Name = "Chk_InterBankTrans1"
        Me.Chk_InterBankTrans1.Size = New System.Drawing.Size(169, 20)
        Me.Chk_InterBankTrans1.TabIndex = 215
        Me.Chk_InterBankTrans1.Text = "Inter Bank Transactions"
        Me.Chk_InterBankTrans1.UseVisualStyleBackColor = True
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewParent, Me.PrimaryGroup})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(209, 82)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(52, 23)
        Me.DGV_DisplayExt.TabIndex = 219
        Me.DGV_DisplayExt.Visible = False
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
        Me.DataGridViewTextBoxColumn9.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 350
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 150
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "VchNumber"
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
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewParent
        '
        Me.DataGridViewParent.HeaderText = "Parent"
        Me.DataGridViewParent.MinimumWidth = 6
        Me.DataGridViewParent.Name = "DataGridViewParent"
        Me.DataGridViewParent.ReadOnly = True
        Me.DataGridViewParent.Width = 125
        '
        'PrimaryGroup
        '
        Me.PrimaryGroup.HeaderText = "PrimaryGroup"
        Me.PrimaryGroup.MinimumWidth = 6
        Me.PrimaryGroup.Name = "PrimaryGroup"
        Me.PrimaryGroup.ReadOnly = True
        Me.PrimaryGroup.Width = 125
        '
        'Chk_Periodic_Payment
        '
        Me.Chk_Periodic_Payment.AutoSize = True
        Me.Chk_Periodic_Payment.Location = New System.Drawing.Point(364, 245)
        Me.Chk_Periodic_Payment.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Periodic_Payment.Name = "Chk_Periodic_Payment"
        Me.Chk_Periodic_Payment.Size = New System.Drawing.Size(211, 20)
        Me.Chk_Periodic_Payment.TabIndex = 214
        Me.Chk_Periodic_Payment.Text = "Periodic Payments && Receipts"
        Me.Chk_Periodic_Payment.UseVisualStyleBackColor = True
        '
        'lb_ArrangeSheets
        '
        Me.lb_ArrangeSheets.FormattingEnabled = True
        Me.lb_ArrangeSheets.ItemHeight = 16
        Me.lb_ArrangeSheets.Location = New System.Drawing.Point(233, 169)
        Me.lb_ArrangeSheets.Margin = New System.Windows.Forms.Padding(4)
        Me.lb_ArrangeSheets.Name = "lb_ArrangeSheets"
        Me.lb_ArrangeSheets.Size = New System.Drawing.Size(36, 20)
        Me.lb_ArrangeSheets.TabIndex = 212
        Me.lb_ArrangeSheets.Visible = False
        '
        'Chk_StockItemsUsedCurrentYear
        '
        Me.Chk_StockItemsUsedCurrentYear.AutoSize = True
        Me.Chk_StockItemsUsedCurrentYear.Location = New System.Drawing.Point(364, 164)
        Me.Chk_StockItemsUsedCurrentYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_StockItemsUsedCurrentYear.Name = "Chk_StockItemsUsedCurrentYear"
        Me.Chk_StockItemsUsedCurrentYear.Size = New System.Drawing.Size(241, 20)
        Me.Chk_StockItemsUsedCurrentYear.TabIndex = 214
        Me.Chk_StockItemsUsedCurrentYear.Text = "Stock Items Used Only Current Year"
        Me.Chk_StockItemsUsedCurrentYear.UseVisualStyleBackColor = True
        '
        'Chk_Receivables
        '
        Me.Chk_Receivables.AutoSize = True
        Me.Chk_Receivables.Location = New System.Drawing.Point(16, 272)
        Me.Chk_Receivables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Receivables.Name = "Chk_Receivables"
        Me.Chk_Receivables.Size = New System.Drawing.Size(260, 20)
        Me.Chk_Receivables.TabIndex = 212
        Me.Chk_Receivables.Text = "Outstanding: Net Pending Receivables"
        Me.Chk_Receivables.UseVisualStyleBackColor = True
        '
        'Chk_Payable
        '
        Me.Chk_Payable.AutoSize = True
        Me.Chk_Payable.Location = New System.Drawing.Point(16, 245)
        Me.Chk_Payable.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Payable.Name = "Chk_Payable"
        Me.Chk_Payable.Size = New System.Drawing.Size(241, 20)
        Me.Chk_Payable.TabIndex = 213
        Me.Chk_Payable.Text = "Outstanding: Net Pending Payables"
        Me.Chk_Payable.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(275, 114)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(51, 21)
        Me.Chk_SelectLedger.TabIndex = 219
        Me.Chk_SelectLedger.Visible = False
        '
        'Chk_RelatedParty
        '
        Me.Chk_RelatedParty.AutoSize = True
        Me.Chk_RelatedParty.Location = New System.Drawing.Point(364, 218)
        Me.Chk_RelatedParty.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_RelatedParty.Name = "Chk_RelatedParty"
        Me.Chk_RelatedParty.Size = New System.Drawing.Size(254, 20)
        Me.Chk_RelatedParty.TabIndex = 218
        Me.Chk_RelatedParty.Text = "List of RelationType with Transactions"
        Me.Chk_RelatedParty.UseVisualStyleBackColor = True
        '
        'Chk_Acs_only_Cur_Year
        '
        Me.Chk_Acs_only_Cur_Year.AutoSize = True
        Me.Chk_Acs_only_Cur_Year.Location = New System.Drawing.Point(16, 191)
        Me.Chk_Acs_only_Cur_Year.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Acs_only_Cur_Year.Name = "Chk_Acs_only_Cur_Year"
        Me.Chk_Acs_only_Cur_Year.Size = New System.Drawing.Size(207, 20)
        Me.Chk_Acs_only_Cur_Year.TabIndex = 216
        Me.Chk_Acs_only_Cur_Year.Text = "A/cs used only in Current Year"
        Me.Chk_Acs_only_Cur_Year.UseVisualStyleBackColor = True
        '
        'Chk_SummaryofBalances
        '
        Me.Chk_SummaryofBalances.AutoSize = True
        Me.Chk_SummaryofBalances.Location = New System.Drawing.Point(16, 218)
        Me.Chk_SummaryofBalances.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SummaryofBalances.Name = "Chk_SummaryofBalances"
        Me.Chk_SummaryofBalances.Size = New System.Drawing.Size(241, 20)
        Me.Chk_SummaryofBalances.TabIndex = 217
        Me.Chk_SummaryofBalances.Text = "Summary of Balances as per Group"
        Me.Chk_SummaryofBalances.UseVisualStyleBackColor = True
        '
        'Chk_InterBankTrans
        '
        Me.Chk_InterBankTrans.AutoSize = True
        Me.Chk_InterBankTrans.Location = New System.Drawing.Point(16, 137)
        Me.Chk_InterBankTrans.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_InterBankTrans.Name = "Chk_InterBankTrans"
        Me.Chk_InterBankTrans.Size = New System.Drawing.Size(306, 20)
        Me.Chk_InterBankTrans.TabIndex = 48
        Me.Chk_InterBankTrans.Text = "Trans on Holidays/WeekOff/National Holidays"
        Me.Chk_InterBankTrans.UseVisualStyleBackColor = True
        '
        'Chk_Acs_Withonly_Bal
        '
        Me.Chk_Acs_Withonly_Bal.AutoSize = True
        Me.Chk_Acs_Withonly_Bal.Location = New System.Drawing.Point(16, 110)
        Me.Chk_Acs_Withonly_Bal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Acs_Withonly_Bal.Name = "Chk_Acs_Withonly_Bal"
        Me.Chk_Acs_Withonly_Bal.Size = New System.Drawing.Size(174, 20)
        Me.Chk_Acs_Withonly_Bal.TabIndex = 215
        Me.Chk_Acs_Withonly_Bal.Text = "A/cs with no transactions"
        Me.Chk_Acs_Withonly_Bal.UseVisualStyleBackColor = True
        '
        'Chk_StockItemsNotUsedDuringYear
        '
        Me.Chk_StockItemsNotUsedDuringYear.AutoSize = True
        Me.Chk_StockItemsNotUsedDuringYear.Location = New System.Drawing.Point(364, 137)
        Me.Chk_StockItemsNotUsedDuringYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_StockItemsNotUsedDuringYear.Name = "Chk_StockItemsNotUsedDuringYear"
        Me.Chk_StockItemsNotUsedDuringYear.Size = New System.Drawing.Size(232, 20)
        Me.Chk_StockItemsNotUsedDuringYear.TabIndex = 213
        Me.Chk_StockItemsNotUsedDuringYear.Text = "Stock Items Not Used During Year"
        Me.Chk_StockItemsNotUsedDuringYear.UseVisualStyleBackColor = True
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(275, 82)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(52, 23)
        Me.DGV_LedVch_Summary.TabIndex = 207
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
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "CorrLedgerName"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 125
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 125
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "VchNumber"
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
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'Chk_Inv_PartyName
        '
        Me.Chk_Inv_PartyName.AutoSize = True
        Me.Chk_Inv_PartyName.Checked = True
        Me.Chk_Inv_PartyName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Inv_PartyName.Location = New System.Drawing.Point(569, 82)
        Me.Chk_Inv_PartyName.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inv_PartyName.Name = "Chk_Inv_PartyName"
        Me.Chk_Inv_PartyName.Size = New System.Drawing.Size(46, 20)
        Me.Chk_Inv_PartyName.TabIndex = 193
        Me.Chk_Inv_PartyName.Text = "LN"
        Me.Chk_Inv_PartyName.UseVisualStyleBackColor = True
        Me.Chk_Inv_PartyName.Visible = False
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(224, 112)
        Me.RTxt_XML1.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(36, 22)
        Me.RTxt_XML1.TabIndex = 206
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'Rb_Inv_Details
        '
        Me.Rb_Inv_Details.AutoSize = True
        Me.Rb_Inv_Details.Checked = True
        Me.Rb_Inv_Details.Location = New System.Drawing.Point(569, 28)
        Me.Rb_Inv_Details.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Inv_Details.Name = "Rb_Inv_Details"
        Me.Rb_Inv_Details.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Inv_Details.TabIndex = 195
        Me.Rb_Inv_Details.TabStop = True
        Me.Rb_Inv_Details.Text = "Details"
        Me.Rb_Inv_Details.UseVisualStyleBackColor = True
        Me.Rb_Inv_Details.Visible = False
        '
        'Chk_Inv_OrderNoDate
        '
        Me.Chk_Inv_OrderNoDate.AutoSize = True
        Me.Chk_Inv_OrderNoDate.Location = New System.Drawing.Point(583, 272)
        Me.Chk_Inv_OrderNoDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inv_OrderNoDate.Name = "Chk_Inv_OrderNoDate"
        Me.Chk_Inv_OrderNoDate.Size = New System.Drawing.Size(59, 20)
        Me.Chk_Inv_OrderNoDate.TabIndex = 205
        Me.Chk_Inv_OrderNoDate.Text = "OND"
        Me.Chk_Inv_OrderNoDate.UseVisualStyleBackColor = True
        Me.Chk_Inv_OrderNoDate.Visible = False
        '
        'Chk_Acs_Squard_year
        '
        Me.Chk_Acs_Squard_year.AutoSize = True
        Me.ErrorProvider1.SetIconAlignment(Me.Chk_Acs_Squard_year, System.Windows.Forms.ErrorIconAlignment.TopRight)
        Me.Chk_Acs_Squard_year.Location = New System.Drawing.Point(16, 164)
        Me.Chk_Acs_Squard_year.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Acs_Squard_year.Name = "Chk_Acs_Squard_year"
        Me.Chk_Acs_Squard_year.Size = New System.Drawing.Size(198, 20)
        Me.Chk_Acs_Squard_year.TabIndex = 213
        Me.Chk_Acs_Squard_year.Text = "A/cs Squared off during year"
        Me.Chk_Acs_Squard_year.UseVisualStyleBackColor = True
        '
        'Chk_Acs_NotUsed
        '
        Me.Chk_Acs_NotUsed.AutoSize = True
        Me.Chk_Acs_NotUsed.Location = New System.Drawing.Point(16, 82)
        Me.Chk_Acs_NotUsed.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Acs_NotUsed.Name = "Chk_Acs_NotUsed"
        Me.Chk_Acs_NotUsed.Size = New System.Drawing.Size(116, 20)
        Me.Chk_Acs_NotUsed.TabIndex = 214
        Me.Chk_Acs_NotUsed.Text = "A/cs Not Used"
        Me.Chk_Acs_NotUsed.UseVisualStyleBackColor = True
        '
        'Chk_NegStockDlyBrkUps
        '
        Me.Chk_NegStockDlyBrkUps.AutoSize = True
        Me.Chk_NegStockDlyBrkUps.Enabled = False
        Me.Chk_NegStockDlyBrkUps.Location = New System.Drawing.Point(191, 55)
        Me.Chk_NegStockDlyBrkUps.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_NegStockDlyBrkUps.Name = "Chk_NegStockDlyBrkUps"
        Me.Chk_NegStockDlyBrkUps.Size = New System.Drawing.Size(90, 20)
        Me.Chk_NegStockDlyBrkUps.TabIndex = 194
        Me.Chk_NegStockDlyBrkUps.Text = "Dly brk-up"
        Me.Chk_NegStockDlyBrkUps.UseVisualStyleBackColor = True
        '
        'Chk_Inv_TrendLine
        '
        Me.Chk_Inv_TrendLine.AutoSize = True
        Me.Chk_Inv_TrendLine.Location = New System.Drawing.Point(569, 57)
        Me.Chk_Inv_TrendLine.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inv_TrendLine.Name = "Chk_Inv_TrendLine"
        Me.Chk_Inv_TrendLine.Size = New System.Drawing.Size(45, 20)
        Me.Chk_Inv_TrendLine.TabIndex = 202
        Me.Chk_Inv_TrendLine.Text = "TL"
        Me.Chk_Inv_TrendLine.UseVisualStyleBackColor = True
        Me.Chk_Inv_TrendLine.Visible = False
        '
        'Chk_NegLedgerDlyBrkUps
        '
        Me.Chk_NegLedgerDlyBrkUps.AutoSize = True
        Me.Chk_NegLedgerDlyBrkUps.Enabled = False
        Me.Chk_NegLedgerDlyBrkUps.Location = New System.Drawing.Point(191, 28)
        Me.Chk_NegLedgerDlyBrkUps.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_NegLedgerDlyBrkUps.Name = "Chk_NegLedgerDlyBrkUps"
        Me.Chk_NegLedgerDlyBrkUps.Size = New System.Drawing.Size(91, 20)
        Me.Chk_NegLedgerDlyBrkUps.TabIndex = 193
        Me.Chk_NegLedgerDlyBrkUps.Text = "Dly Brk-up"
        Me.Chk_NegLedgerDlyBrkUps.UseVisualStyleBackColor = True
        '
        'Chk_Inv_PrimaryGrp
        '
        Me.Chk_Inv_PrimaryGrp.AutoSize = True
        Me.Chk_Inv_PrimaryGrp.Location = New System.Drawing.Point(272, 197)
        Me.Chk_Inv_PrimaryGrp.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inv_PrimaryGrp.Name = "Chk_Inv_PrimaryGrp"
        Me.Chk_Inv_PrimaryGrp.Size = New System.Drawing.Size(48, 20)
        Me.Chk_Inv_PrimaryGrp.TabIndex = 204
        Me.Chk_Inv_PrimaryGrp.Text = "PG"
        Me.Chk_Inv_PrimaryGrp.UseVisualStyleBackColor = True
        Me.Chk_Inv_PrimaryGrp.Visible = False
        '
        'Chk_Inv_Parent
        '
        Me.Chk_Inv_Parent.AutoSize = True
        Me.Chk_Inv_Parent.Location = New System.Drawing.Point(272, 171)
        Me.Chk_Inv_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inv_Parent.Name = "Chk_Inv_Parent"
        Me.Chk_Inv_Parent.Size = New System.Drawing.Size(46, 20)
        Me.Chk_Inv_Parent.TabIndex = 203
        Me.Chk_Inv_Parent.Text = "Pa"
        Me.Chk_Inv_Parent.UseVisualStyleBackColor = True
        Me.Chk_Inv_Parent.Visible = False
        '
        'Chk_Inv_Narration
        '
        Me.Chk_Inv_Narration.AutoSize = True
        Me.Chk_Inv_Narration.Location = New System.Drawing.Point(272, 145)
        Me.Chk_Inv_Narration.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inv_Narration.Name = "Chk_Inv_Narration"
        Me.Chk_Inv_Narration.Size = New System.Drawing.Size(51, 20)
        Me.Chk_Inv_Narration.TabIndex = 201
        Me.Chk_Inv_Narration.Text = "Nar"
        Me.Chk_Inv_Narration.UseVisualStyleBackColor = True
        Me.Chk_Inv_Narration.Visible = False
        '
        'Chk_Overdue_Payables_Sum
        '
        Me.Chk_Overdue_Payables_Sum.AutoSize = True
        Me.Chk_Overdue_Payables_Sum.Location = New System.Drawing.Point(364, 55)
        Me.Chk_Overdue_Payables_Sum.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Overdue_Payables_Sum.Name = "Chk_Overdue_Payables_Sum"
        Me.Chk_Overdue_Payables_Sum.Size = New System.Drawing.Size(142, 20)
        Me.Chk_Overdue_Payables_Sum.TabIndex = 54
        Me.Chk_Overdue_Payables_Sum.Text = "Overdue Payables"
        Me.Chk_Overdue_Payables_Sum.UseVisualStyleBackColor = True
        '
        'Chk_Overdue_Receivables_Sum
        '
        Me.Chk_Overdue_Receivables_Sum.AutoSize = True
        Me.Chk_Overdue_Receivables_Sum.Location = New System.Drawing.Point(364, 82)
        Me.Chk_Overdue_Receivables_Sum.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Overdue_Receivables_Sum.Name = "Chk_Overdue_Receivables_Sum"
        Me.Chk_Overdue_Receivables_Sum.Size = New System.Drawing.Size(161, 20)
        Me.Chk_Overdue_Receivables_Sum.TabIndex = 53
        Me.Chk_Overdue_Receivables_Sum.Text = "Overdue Receivables"
        Me.Chk_Overdue_Receivables_Sum.UseVisualStyleBackColor = True
        '
        'Chk_FixedAssets
        '
        Me.Chk_FixedAssets.AutoSize = True
        Me.Chk_FixedAssets.Location = New System.Drawing.Point(364, 110)
        Me.Chk_FixedAssets.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_FixedAssets.Name = "Chk_FixedAssets"
        Me.Chk_FixedAssets.Size = New System.Drawing.Size(153, 20)
        Me.Chk_FixedAssets.TabIndex = 47
        Me.Chk_FixedAssets.Text = "Fixed Asset Analysis"
        Me.Chk_FixedAssets.UseVisualStyleBackColor = True
        '
        'Chk_Overdue_Receivables
        '
        Me.Chk_Overdue_Receivables.AutoSize = True
        Me.Chk_Overdue_Receivables.Location = New System.Drawing.Point(264, 430)
        Me.Chk_Overdue_Receivables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Overdue_Receivables.Name = "Chk_Overdue_Receivables"
        Me.Chk_Overdue_Receivables.Size = New System.Drawing.Size(139, 20)
        Me.Chk_Overdue_Receivables.TabIndex = 49
        Me.Chk_Overdue_Receivables.Text = "OD Rec.(Detailed)"
        Me.Chk_Overdue_Receivables.UseVisualStyleBackColor = True
        Me.Chk_Overdue_Receivables.Visible = False
        '
        'Chk_Overdue_Payables
        '
        Me.Chk_Overdue_Payables.AutoSize = True
        Me.Chk_Overdue_Payables.Location = New System.Drawing.Point(264, 409)
        Me.Chk_Overdue_Payables.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Overdue_Payables.Name = "Chk_Overdue_Payables"
        Me.Chk_Overdue_Payables.Size = New System.Drawing.Size(138, 20)
        Me.Chk_Overdue_Payables.TabIndex = 50
        Me.Chk_Overdue_Payables.Text = "OD Pay.(Detailed)"
        Me.Chk_Overdue_Payables.UseVisualStyleBackColor = True
        Me.Chk_Overdue_Payables.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(496, 84)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(44, 20)
        Me.DataGridView1.TabIndex = 208
        Me.DataGridView1.Visible = False
        '
        'DGV_InventoryTab
        '
        Me.DGV_InventoryTab.AllowUserToAddRows = False
        Me.DGV_InventoryTab.AllowUserToDeleteRows = False
        Me.DGV_InventoryTab.BackgroundColor = System.Drawing.Color.White
        Me.DGV_InventoryTab.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_InventoryTab.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50, Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52})
        Me.DGV_InventoryTab.Location = New System.Drawing.Point(455, 84)
        Me.DGV_InventoryTab.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_InventoryTab.Name = "DGV_InventoryTab"
        Me.DGV_InventoryTab.ReadOnly = True
        Me.DGV_InventoryTab.RowHeadersWidth = 51
        Me.DGV_InventoryTab.Size = New System.Drawing.Size(33, 20)
        Me.DGV_InventoryTab.TabIndex = 192
        Me.DGV_InventoryTab.Visible = False
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 350
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Items"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 125
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Qty_In"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 125
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Qty_Out"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "UOM"
        Me.DataGridViewTextBoxColumn40.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.Width = 125
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn41.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.Width = 125
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 150
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn43.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.Width = 125
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 125
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 125
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "Sales Ledger"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 125
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn48.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.Width = 125
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "OrderNo"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "OrderDate"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 125
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(269, 23)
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
        Me.GroupBox2.Location = New System.Drawing.Point(405, 10)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(245, 52)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Fin. Year Begin :"
        '
        'Txt_YearBegin
        '
        Me.Txt_YearBegin.Location = New System.Drawing.Point(135, 18)
        Me.Txt_YearBegin.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_YearBegin.MaxLength = 4
        Me.Txt_YearBegin.Name = "Txt_YearBegin"
        Me.Txt_YearBegin.Size = New System.Drawing.Size(100, 22)
        Me.Txt_YearBegin.TabIndex = 29
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(101, 23)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(659, 68)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(19, 26)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "STEP 1:"
        '
        'Dtp_EndDate_Inv
        '
        Me.Dtp_EndDate_Inv.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Inv.Location = New System.Drawing.Point(404, 84)
        Me.Dtp_EndDate_Inv.Margin = New System.Windows.Forms.Padding(4)
        Me.Dtp_EndDate_Inv.Name = "Dtp_EndDate_Inv"
        Me.Dtp_EndDate_Inv.Size = New System.Drawing.Size(41, 22)
        Me.Dtp_EndDate_Inv.TabIndex = 194
        Me.Dtp_EndDate_Inv.Visible = False
        '
        'Dtp_StartDate_Inv
        '
        Me.Dtp_StartDate_Inv.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Inv.Location = New System.Drawing.Point(353, 84)
        Me.Dtp_StartDate_Inv.Margin = New System.Windows.Forms.Padding(4)
        Me.Dtp_StartDate_Inv.Name = "Dtp_StartDate_Inv"
        Me.Dtp_StartDate_Inv.Size = New System.Drawing.Size(41, 22)
        Me.Dtp_StartDate_Inv.TabIndex = 193
        Me.Dtp_StartDate_Inv.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(144, 412)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 45
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(13, 412)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 47
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(260, 86)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "STEP 2:"
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(120, 441)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 49
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(611, 82)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(55, 22)
        Me.Txt_EndingPeriod.TabIndex = 209
        Me.Txt_EndingPeriod.Visible = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(548, 84)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(53, 22)
        Me.Txt_StartingPeriod.TabIndex = 208
        Me.Txt_StartingPeriod.Visible = False
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Checked = True
        Me.Chk_PrimaryGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(553, 412)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(112, 20)
        Me.Chk_PrimaryGroup.TabIndex = 211
        Me.Chk_PrimaryGroup.Text = "PrimaryGroup"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Checked = True
        Me.Chk_Parent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent.Location = New System.Drawing.Point(457, 412)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 210
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chk_ListOfLedgers
        '
        Me.Chk_ListOfLedgers.CheckOnClick = True
        Me.Chk_ListOfLedgers.FormattingEnabled = True
        Me.Chk_ListOfLedgers.HorizontalScrollbar = True
        Me.Chk_ListOfLedgers.Location = New System.Drawing.Point(64, 78)
        Me.Chk_ListOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ListOfLedgers.Name = "Chk_ListOfLedgers"
        Me.Chk_ListOfLedgers.Size = New System.Drawing.Size(59, 21)
        Me.Chk_ListOfLedgers.TabIndex = 212
        Me.Chk_ListOfLedgers.Visible = False
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(164, 76)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 24)
        Me.RTxt_XML.TabIndex = 231
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(404, 444)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod1.TabIndex = 232
        Me.Txt_StartingPeriod1.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(353, 444)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(51, 22)
        Me.Txt_EndingPeriod1.TabIndex = 233
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Frm_Assurance_VerifyTrans
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(677, 476)
        Me.Controls.Add(Me.Txt_StartingPeriod1)
        Me.Controls.Add(Me.Txt_EndingPeriod1)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Chk_ListOfLedgers)
        Me.Controls.Add(Me.Dtp_EndDate_Inv)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Dtp_StartDate_Inv)
        Me.Controls.Add(Me.Chk_Overdue_Payables)
        Me.Controls.Add(Me.Chk_Overdue_Receivables)
        Me.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Controls.Add(Me.DGV_InventoryTab)
        Me.Controls.Add(Me.Chk_Parent)
        Me.Controls.Add(Me.Txt_EndingPeriod)
        Me.Controls.Add(Me.Txt_StartingPeriod)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Grp_Verf_Chrt_AC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Assurance_VerifyTrans"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exceptions"
        Me.Grp_Verf_Chrt_AC.ResumeLayout(False)
        Me.Grp_Verf_Chrt_AC.PerformLayout()
        CType(Me.DGV_FixedAssets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_InventoryTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
