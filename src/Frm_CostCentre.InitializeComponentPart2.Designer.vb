Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        'DataGridViewTextBoxColumn150
        '
        Me.DataGridViewTextBoxColumn150.Name = "DataGridViewTextBoxColumn150"
        Me.DataGridViewTextBoxColumn150.ReadOnly = True
        Me.DataGridViewTextBoxColumn150.Width = 125
        '
        'DataGridViewTextBoxColumn151
        '
        Me.DataGridViewTextBoxColumn151.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn151.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn151.Name = "DataGridViewTextBoxColumn151"
        Me.DataGridViewTextBoxColumn151.ReadOnly = True
        Me.DataGridViewTextBoxColumn151.Width = 125
        '
        'DataGridViewTextBoxColumn152
        '
        Me.DataGridViewTextBoxColumn152.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn152.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152"
        Me.DataGridViewTextBoxColumn152.ReadOnly = True
        Me.DataGridViewTextBoxColumn152.Width = 125
        '
        'DataGridViewTextBoxColumn153
        '
        Me.DataGridViewTextBoxColumn153.HeaderText = "CC_Parent"
        Me.DataGridViewTextBoxColumn153.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153"
        Me.DataGridViewTextBoxColumn153.ReadOnly = True
        Me.DataGridViewTextBoxColumn153.Width = 125
        '
        'DataGridViewTextBoxColumn154
        '
        Me.DataGridViewTextBoxColumn154.HeaderText = "CC_Parent1"
        Me.DataGridViewTextBoxColumn154.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn154.Name = "DataGridViewTextBoxColumn154"
        Me.DataGridViewTextBoxColumn154.ReadOnly = True
        Me.DataGridViewTextBoxColumn154.Width = 125
        '
        'DataGridViewTextBoxColumn155
        '
        Me.DataGridViewTextBoxColumn155.HeaderText = "CC_Parent2"
        Me.DataGridViewTextBoxColumn155.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn155.Name = "DataGridViewTextBoxColumn155"
        Me.DataGridViewTextBoxColumn155.ReadOnly = True
        Me.DataGridViewTextBoxColumn155.Width = 125
        '
        'DataGridViewTextBoxColumn156
        '
        Me.DataGridViewTextBoxColumn156.HeaderText = "CC_Parent3"
        Me.DataGridViewTextBoxColumn156.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn156.Name = "DataGridViewTextBoxColumn156"
        Me.DataGridViewTextBoxColumn156.ReadOnly = True
        Me.DataGridViewTextBoxColumn156.Width = 125
        '
        'Chk_Trans_Ledgers
        '
        Me.Chk_Trans_Ledgers.CheckOnClick = True
        Me.Chk_Trans_Ledgers.FormattingEnabled = True
        Me.Chk_Trans_Ledgers.HorizontalScrollbar = True
        Me.Chk_Trans_Ledgers.Location = New System.Drawing.Point(16, 32)
        Me.Chk_Trans_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Ledgers.Name = "Chk_Trans_Ledgers"
        Me.Chk_Trans_Ledgers.Size = New System.Drawing.Size(104, 38)
        Me.Chk_Trans_Ledgers.TabIndex = 164
        Me.Chk_Trans_Ledgers.Visible = False
        '
        'Chk_Trans_CC_Parent
        '
        Me.Chk_Trans_CC_Parent.AutoSize = True
        Me.Chk_Trans_CC_Parent.Location = New System.Drawing.Point(240, 117)
        Me.Chk_Trans_CC_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_CC_Parent.Name = "Chk_Trans_CC_Parent"
        Me.Chk_Trans_CC_Parent.Size = New System.Drawing.Size(140, 20)
        Me.Chk_Trans_CC_Parent.TabIndex = 163
        Me.Chk_Trans_CC_Parent.Text = "Cost Centre Parent"
        Me.Chk_Trans_CC_Parent.UseVisualStyleBackColor = True
        '
        'Chk_Trans_PriGrp
        '
        Me.Chk_Trans_PriGrp.AutoSize = True
        Me.Chk_Trans_PriGrp.Location = New System.Drawing.Point(240, 94)
        Me.Chk_Trans_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp.Name = "Chk_Trans_PriGrp"
        Me.Chk_Trans_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp.TabIndex = 162
        Me.Chk_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent
        '
        Me.Chk_Trans_Parent.AutoSize = True
        Me.Chk_Trans_Parent.Location = New System.Drawing.Point(240, 70)
        Me.Chk_Trans_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent.Name = "Chk_Trans_Parent"
        Me.Chk_Trans_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent.TabIndex = 161
        Me.Chk_Trans_Parent.Text = "Parent"
        Me.Chk_Trans_Parent.UseVisualStyleBackColor = True
        '
        'Chk_Narration
        '
        Me.Chk_Narration.AutoSize = True
        Me.Chk_Narration.Checked = True
        Me.Chk_Narration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration.Location = New System.Drawing.Point(240, 23)
        Me.Chk_Narration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Narration.Name = "Chk_Narration"
        Me.Chk_Narration.Size = New System.Drawing.Size(127, 20)
        Me.Chk_Narration.TabIndex = 12
        Me.Chk_Narration.Text = "Show Narrations"
        Me.Chk_Narration.UseVisualStyleBackColor = True
        '
        'Chk_PartyLedgerName
        '
        Me.Chk_PartyLedgerName.AutoSize = True
        Me.Chk_PartyLedgerName.Checked = True
        Me.Chk_PartyLedgerName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedgerName.Location = New System.Drawing.Point(240, 47)
        Me.Chk_PartyLedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedgerName.Name = "Chk_PartyLedgerName"
        Me.Chk_PartyLedgerName.Size = New System.Drawing.Size(189, 20)
        Me.Chk_PartyLedgerName.TabIndex = 13
        Me.Chk_PartyLedgerName.Text = "Show Party Ledger Names"
        Me.Chk_PartyLedgerName.UseVisualStyleBackColor = True
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.AllowUserToDeleteRows = False
        Me.Dgv_Display.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.Col_VchNo, Me.Col_CostCentreCategory, Me.Col_CostCentre, Me.Col_DebitAmount, Me.Col_CreditAmount, Me.Col_Narration, Me.Col_PartyLedgerName, Me.Column19, Me.Column20, Me.Column21, Me.Column22, Me.Column23, Me.Column24, Me.Column25, Me.Column26, Me.Column27, Me.Column28, Me.Column29, Me.Column30, Me.Column31, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.Column56, Me.Column57, Me.Column58})
        Me.Dgv_Display.GridColor = System.Drawing.Color.Gray
        Me.Dgv_Display.Location = New System.Drawing.Point(535, 23)
        Me.Dgv_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.ReadOnly = True
        Me.Dgv_Display.RowHeadersWidth = 51
        Me.Dgv_Display.Size = New System.Drawing.Size(109, 54)
        Me.Dgv_Display.TabIndex = 19
        Me.Dgv_Display.Visible = False
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Date"
        Me.Col_Date.MinimumWidth = 6
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        Me.Col_Date.Width = 125
        '
        'Col_LedgerName
        '
        Me.Col_LedgerName.HeaderText = "Ledger Name"
        Me.Col_LedgerName.MinimumWidth = 6
        Me.Col_LedgerName.Name = "Col_LedgerName"
        Me.Col_LedgerName.ReadOnly = True
        Me.Col_LedgerName.Width = 125
        '
        'Col_VchType
        '
        Me.Col_VchType.HeaderText = "Voucher Type"
        Me.Col_VchType.MinimumWidth = 6
        Me.Col_VchType.Name = "Col_VchType"
        Me.Col_VchType.ReadOnly = True
        Me.Col_VchType.Width = 125
        '
        'Col_VchNo
        '
        Me.Col_VchNo.HeaderText = "Voucher Number"
        Me.Col_VchNo.MinimumWidth = 6
        Me.Col_VchNo.Name = "Col_VchNo"
        Me.Col_VchNo.ReadOnly = True
        Me.Col_VchNo.Width = 125
        '
        'Col_CostCentreCategory
        '
        Me.Col_CostCentreCategory.HeaderText = "Category1"
        Me.Col_CostCentreCategory.MinimumWidth = 6
        Me.Col_CostCentreCategory.Name = "Col_CostCentreCategory"
        Me.Col_CostCentreCategory.ReadOnly = True
        Me.Col_CostCentreCategory.Width = 125
        '
        'Col_CostCentre
        '
        Me.Col_CostCentre.HeaderText = "CostCentre1"
        Me.Col_CostCentre.MinimumWidth = 6
        Me.Col_CostCentre.Name = "Col_CostCentre"
        Me.Col_CostCentre.ReadOnly = True
        Me.Col_CostCentre.Width = 125
        '
        'Col_DebitAmount
        '
        Me.Col_DebitAmount.HeaderText = "CC_Debit1"
        Me.Col_DebitAmount.MinimumWidth = 6
        Me.Col_DebitAmount.Name = "Col_DebitAmount"
        Me.Col_DebitAmount.ReadOnly = True
        Me.Col_DebitAmount.Width = 125
        '
        'Col_CreditAmount
        '
        Me.Col_CreditAmount.HeaderText = "CC_Credit1"
        Me.Col_CreditAmount.MinimumWidth = 6
        Me.Col_CreditAmount.Name = "Col_CreditAmount"
        Me.Col_CreditAmount.ReadOnly = True
        Me.Col_CreditAmount.Width = 125
        '
        'Col_Narration
        '
        Me.Col_Narration.HeaderText = "Narration"
        Me.Col_Narration.MinimumWidth = 6
        Me.Col_Narration.Name = "Col_Narration"
        Me.Col_Narration.ReadOnly = True
        Me.Col_Narration.Width = 125
        '
        'Col_PartyLedgerName
        '
        Me.Col_PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.Col_PartyLedgerName.MinimumWidth = 6
        Me.Col_PartyLedgerName.Name = "Col_PartyLedgerName"
        Me.Col_PartyLedgerName.ReadOnly = True
        Me.Col_PartyLedgerName.Width = 125
        '
        'Column19
        '
        Me.Column19.HeaderText = "Parent"
        Me.Column19.MinimumWidth = 6
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.Width = 125
        '
        'Column20
        '
        Me.Column20.HeaderText = "PrimaryGroup"
        Me.Column20.MinimumWidth = 6
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.Width = 125
        '
        'Column21
        '
        Me.Column21.HeaderText = "CC_Parent"
        Me.Column21.MinimumWidth = 6
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Width = 125
        '
        'Column22
        '
        Me.Column22.HeaderText = "Debit"
        Me.Column22.MinimumWidth = 6
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        Me.Column22.Width = 125
        '
        'Column23
        '
        Me.Column23.HeaderText = "Credit"
        Me.Column23.MinimumWidth = 6
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        Me.Column23.Width = 125
        '
        'Column24
        '
        Me.Column24.HeaderText = "Category2"
        Me.Column24.MinimumWidth = 6
        Me.Column24.Name = "Column24"
        Me.Column24.ReadOnly = True
        Me.Column24.Width = 125
        '
        'Column25
        '
        Me.Column25.HeaderText = "CostCentre2"
        Me.Column25.MinimumWidth = 6
        Me.Column25.Name = "Column25"
        Me.Column25.ReadOnly = True
        Me.Column25.Width = 125
        '
        'Column26
        '
        Me.Column26.HeaderText = "CC_Debit2"
        Me.Column26.MinimumWidth = 6
        Me.Column26.Name = "Column26"
        Me.Column26.ReadOnly = True
        Me.Column26.Width = 125
        '
        'Column27
        '
        Me.Column27.HeaderText = "CC_Credit2"
        Me.Column27.MinimumWidth = 6
        Me.Column27.Name = "Column27"
        Me.Column27.ReadOnly = True
        Me.Column27.Width = 125
        '
        'Column28
        '
        Me.Column28.HeaderText = "Category3"
        Me.Column28.MinimumWidth = 6
        Me.Column28.Name = "Column28"
        Me.Column28.ReadOnly = True
        Me.Column28.Width = 125
        '
        'Column29
        '
        Me.Column29.HeaderText = "CostCentre3"
        Me.Column29.MinimumWidth = 6
        Me.Column29.Name = "Column29"
        Me.Column29.ReadOnly = True
        Me.Column29.Width = 125
        '
        'Column30
        '
        Me.Column30.HeaderText = "CC_Debit3"
        Me.Column30.MinimumWidth = 6
        Me.Column30.Name = "Column30"
        Me.Column30.ReadOnly = True
        Me.Column30.Width = 125
        '
        'Column31
        '
        Me.Column31.HeaderText = "CC_Credit3"
        Me.Column31.MinimumWidth = 6
        Me.Column31.Name = "Column31"
        Me.Column31.ReadOnly = True
        Me.Column31.Width = 125
        '
        'Column48
        '
        Me.Column48.HeaderText = "Category4"
        Me.Column48.MinimumWidth = 6
        Me.Column48.Name = "Column48"
        Me.Column48.ReadOnly = True
        Me.Column48.Width = 125
        '
        'Column49
        '
        Me.Column49.HeaderText = "CostCentre4"
        Me.Column49.MinimumWidth = 6
        Me.Column49.Name = "Column49"
        Me.Column49.ReadOnly = True
        Me.Column49.Width = 125
        '
        'Column50
        '
        Me.Column50.HeaderText = "CC_Debit4"
        Me.Column50.MinimumWidth = 6
        Me.Column50.Name = "Column50"
        Me.Column50.ReadOnly = True
        Me.Column50.Width = 125
        '
        'Column51
        '
        Me.Column51.HeaderText = "CC_Credit4"
        Me.Column51.MinimumWidth = 6
        Me.Column51.Name = "Column51"
        Me.Column51.ReadOnly = True
        Me.Column51.Width = 125
        '
        'Column56
        '
        Me.Column56.HeaderText = "CC_Parent1"
        Me.Column56.MinimumWidth = 6
        Me.Column56.Name = "Column56"
        Me.Column56.ReadOnly = True
        Me.Column56.Width = 125
        '
        'Column57
        '
        Me.Column57.HeaderText = "CC_Parent2"
        Me.Column57.MinimumWidth = 6
        Me.Column57.Name = "Column57"
        Me.Column57.ReadOnly = True
        Me.Column57.Width = 125
        '
        'Column58
        '
        Me.Column58.HeaderText = "CC_Parent3"
        Me.Column58.MinimumWidth = 6
        Me.Column58.Name = "Column58"
        Me.Column58.ReadOnly = True
        Me.Column58.Width = 125
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_AllVouchers)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox3.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 84)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(780, 144)
        Me.GroupBox3.TabIndex = 47
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period"
        '
        'Rb_AllVouchers
        '
        Me.Rb_AllVouchers.AutoSize = True
        Me.Rb_AllVouchers.Location = New System.Drawing.Point(535, 20)
        Me.Rb_AllVouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_AllVouchers.Name = "Rb_AllVouchers"
        Me.Rb_AllVouchers.Size = New System.Drawing.Size(106, 20)
        Me.Rb_AllVouchers.TabIndex = 47
        Me.Rb_AllVouchers.TabStop = True
        Me.Rb_AllVouchers.Text = "CC Vouchers"
        Me.Rb_AllVouchers.UseVisualStyleBackColor = True
        Me.Rb_AllVouchers.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(8, 30)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 42
        Me.Label13.Text = "STEP 2:"
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(673, 63)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(48, 22)
        Me.Txt_EndingPeriod.TabIndex = 12
        Me.Txt_EndingPeriod.Visible = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(673, 95)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod.TabIndex = 11
        Me.Txt_StartingPeriod.Visible = False
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(100, 20)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox4.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox4.Location = New System.Drawing.Point(240, 52)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(425, 81)
        Me.GroupBox4.TabIndex = 39
        Me.GroupBox4.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 49)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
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
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(161, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(241, 22)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(161, 49)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(241, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(329, 20)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox16)
        Me.TabPage1.Controls.Add(Me.Rb_Ext_CCVouchers)
        Me.TabPage1.Controls.Add(Me.Label29)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Chk_CC_Parent)
        Me.TabPage1.Controls.Add(Me.Chk_Ext_PriGrp)
        Me.TabPage1.Controls.Add(Me.Chk_Ext_Parent)
        Me.TabPage1.Controls.Add(Me.Chk_Trendlines)
        Me.TabPage1.Controls.Add(Me.Chk_Ext_SelectAll)
        Me.TabPage1.Controls.Add(Me.Chk_CostCentre1)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.Txt_StartingPeriod1)
        Me.TabPage1.Controls.Add(Me.Txt_EndingPeriod1)
        Me.TabPage1.Controls.Add(Me.Txt_UserPath)
        Me.TabPage1.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.TabPage1.Controls.Add(Me.Chk_Ledgerwise)
        Me.TabPage1.Controls.Add(Me.DGV_DisplayExt)
        Me.TabPage1.Controls.Add(Me.Btn_criteria)
        Me.TabPage1.Controls.Add(Me.Btn_Clear)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Chk_PartyName1)
        Me.TabPage1.Controls.Add(Me.Chk_Narration1)
        Me.TabPage1.Controls.Add(Me.Txt_Criteria)
        Me.TabPage1.Controls.Add(Me.Chk_Ext_VchType)
        Me.TabPage1.Controls.Add(Me.Rb_Ext_Select)
        Me.TabPage1.Controls.Add(Me.Rb_Ext_All)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.GroupBox11)
        Me.TabPage1.Controls.Add(Me.Grp_Grouped)
        Me.TabPage1.Controls.Add(Me.Grp_Containing)
        Me.TabPage1.Controls.Add(Me.Grp_Equal)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(823, 527)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Extract"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Chk_Ext_CCVouchers)
        Me.GroupBox16.Controls.Add(Me.Chk_Ext_CCTransactions)
        Me.GroupBox16.Controls.Add(Me.Label33)
        Me.GroupBox16.Location = New System.Drawing.Point(7, 10)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox16.Size = New System.Drawing.Size(480, 41)
        Me.GroupBox16.TabIndex = 214
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Details :"
        '
        'Chk_Ext_CCVouchers
        '
        Me.Chk_Ext_CCVouchers.AutoSize = True
        Me.Chk_Ext_CCVouchers.Location = New System.Drawing.Point(301, 14)
        Me.Chk_Ext_CCVouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_CCVouchers.Name = "Chk_Ext_CCVouchers"
        Me.Chk_Ext_CCVouchers.Size = New System.Drawing.Size(158, 20)
        Me.Chk_Ext_CCVouchers.TabIndex = 45
        Me.Chk_Ext_CCVouchers.Text = "Cost Centre Vouchers"
        Me.Chk_Ext_CCVouchers.UseVisualStyleBackColor = True
        '
        'Chk_Ext_CCTransactions
        '
        Me.Chk_Ext_CCTransactions.AutoSize = True
        Me.Chk_Ext_CCTransactions.Checked = True
        Me.Chk_Ext_CCTransactions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Ext_CCTransactions.Location = New System.Drawing.Point(93, 14)
        Me.Chk_Ext_CCTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_CCTransactions.Name = "Chk_Ext_CCTransactions"
        Me.Chk_Ext_CCTransactions.Size = New System.Drawing.Size(179, 20)
        Me.Chk_Ext_CCTransactions.TabIndex = 44
        Me.Chk_Ext_CCTransactions.Text = "Cost Centre Transactions"
        Me.Chk_Ext_CCTransactions.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.ForeColor = System.Drawing.Color.Blue
        Me.Label33.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label33.Location = New System.Drawing.Point(15, 18)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(56, 16)
        Me.Label33.TabIndex = 43
        Me.Label33.Text = "STEP 1:"
        '
        'Rb_Ext_CCVouchers
        '
        Me.Rb_Ext_CCVouchers.AutoSize = True
        Me.Rb_Ext_CCVouchers.Location = New System.Drawing.Point(505, 439)
        Me.Rb_Ext_CCVouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ext_CCVouchers.Name = "Rb_Ext_CCVouchers"
        Me.Rb_Ext_CCVouchers.Size = New System.Drawing.Size(157, 20)
        Me.Rb_Ext_CCVouchers.TabIndex = 1
        Me.Rb_Ext_CCVouchers.Text = "Cost Centre Vouchers"
        Me.Rb_Ext_CCVouchers.UseVisualStyleBackColor = True
        Me.Rb_Ext_CCVouchers.Visible = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.Blue
        Me.Label29.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label29.Location = New System.Drawing.Point(605, 498)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(93, 16)
        Me.Label29.TabIndex = 213
        Me.Label29.Text = "(CUSTOMIZE)"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Blue
        Me.Label21.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label21.Location = New System.Drawing.Point(35, 154)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(56, 16)
        Me.Label21.TabIndex = 212
        Me.Label21.Text = "STEP 4:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.Blue
        Me.Label20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label20.Location = New System.Drawing.Point(45, 331)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(56, 16)
        Me.Label20.TabIndex = 211
        Me.Label20.Text = "STEP 5:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Rb_Ext_RowWise)
        Me.GroupBox5.Controls.Add(Me.Rb_Ext_ColWise)
        Me.GroupBox5.Location = New System.Drawing.Point(203, 347)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(267, 41)
        Me.GroupBox5.TabIndex = 209
        Me.GroupBox5.TabStop = False
        '
        'Rb_Ext_RowWise
        '
        Me.Rb_Ext_RowWise.AutoSize = True
        Me.Rb_Ext_RowWise.Location = New System.Drawing.Point(149, 12)
        Me.Rb_Ext_RowWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ext_RowWise.Name = "Rb_Ext_RowWise"
        Me.Rb_Ext_RowWise.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Ext_RowWise.TabIndex = 3
        Me.Rb_Ext_RowWise.Text = "Row-Wise"
        Me.Rb_Ext_RowWise.UseVisualStyleBackColor = True
        '
        'Rb_Ext_ColWise
        '
        Me.Rb_Ext_ColWise.AutoSize = True
        Me.Rb_Ext_ColWise.Checked = True
        Me.Rb_Ext_ColWise.Location = New System.Drawing.Point(8, 12)
        Me.Rb_Ext_ColWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ext_ColWise.Name = "Rb_Ext_ColWise"
        Me.Rb_Ext_ColWise.Size = New System.Drawing.Size(108, 20)
        Me.Rb_Ext_ColWise.TabIndex = 2
        Me.Rb_Ext_ColWise.TabStop = True
        Me.Rb_Ext_ColWise.Text = "Column-Wise"
        Me.Rb_Ext_ColWise.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(45, 358)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 16)
        Me.Label3.TabIndex = 208
        Me.Label3.Text = "Cost Centre (Order) :"
        '
        'Chk_CC_Parent
        '
        Me.Chk_CC_Parent.AutoSize = True
        Me.Chk_CC_Parent.Location = New System.Drawing.Point(203, 438)
        Me.Chk_CC_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CC_Parent.Name = "Chk_CC_Parent"
        Me.Chk_CC_Parent.Size = New System.Drawing.Size(140, 20)
        Me.Chk_CC_Parent.TabIndex = 207
        Me.Chk_CC_Parent.Text = "Cost Centre Parent"
        Me.Chk_CC_Parent.UseVisualStyleBackColor = True
        '
        'Chk_Ext_PriGrp
        '
        Me.Chk_Ext_PriGrp.AutoSize = True
        Me.Chk_Ext_PriGrp.Location = New System.Drawing.Point(375, 416)
        Me.Chk_Ext_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_PriGrp.Name = "Chk_Ext_PriGrp"
        Me.Chk_Ext_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Ext_PriGrp.TabIndex = 205
        Me.Chk_Ext_PriGrp.Text = "Primary Group"
        Me.Chk_Ext_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_Ext_Parent
        '
        Me.Chk_Ext_Parent.AutoSize = True
        Me.Chk_Ext_Parent.Location = New System.Drawing.Point(375, 394)
        Me.Chk_Ext_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_Parent.Name = "Chk_Ext_Parent"
        Me.Chk_Ext_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Ext_Parent.TabIndex = 204
        Me.Chk_Ext_Parent.Text = "Parent"
        Me.Chk_Ext_Parent.UseVisualStyleBackColor = True
        '
        'Chk_Trendlines
        '
        Me.Chk_Trendlines.AutoSize = True
        Me.Chk_Trendlines.Location = New System.Drawing.Point(203, 460)
        Me.Chk_Trendlines.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trendlines.Name = "Chk_Trendlines"
        Me.Chk_Trendlines.Size = New System.Drawing.Size(93, 20)
        Me.Chk_Trendlines.TabIndex = 202
        Me.Chk_Trendlines.Text = "Trendlines"
        Me.Chk_Trendlines.UseVisualStyleBackColor = True
        '
        'Chk_Ext_SelectAll
        '
        Me.Chk_Ext_SelectAll.AutoSize = True
        Me.Chk_Ext_SelectAll.Location = New System.Drawing.Point(203, 324)
        Me.Chk_Ext_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_SelectAll.Name = "Chk_Ext_SelectAll"
        Me.Chk_Ext_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Ext_SelectAll.TabIndex = 201
        Me.Chk_Ext_SelectAll.Text = "Select All"
        Me.Chk_Ext_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_CostCentre1
        '
        Me.Chk_CostCentre1.AutoSize = True
        Me.Chk_CostCentre1.Checked = True
        Me.Chk_CostCentre1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_CostCentre1.Location = New System.Drawing.Point(35, 468)
        Me.Chk_CostCentre1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CostCentre1.Name = "Chk_CostCentre1"
        Me.Chk_CostCentre1.Size = New System.Drawing.Size(98, 20)
        Me.Chk_CostCentre1.TabIndex = 200
        Me.Chk_CostCentre1.Text = "Cost Centre"
        Me.Chk_CostCentre1.UseVisualStyleBackColor = True
        Me.Chk_CostCentre1.Visible = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Rb_Ext_Revenue)
        Me.GroupBox8.Controls.Add(Me.GroupBox9)
        Me.GroupBox8.Controls.Add(Me.Rb_Exp_Ledgers)
        Me.GroupBox8.Controls.Add(Me.Rb_All_Ledgers)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.Grp_SelectBy)
        Me.GroupBox8.Location = New System.Drawing.Point(505, 5)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(305, 138)
        Me.GroupBox8.TabIndex = 199
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Select Ledgers :"
        '
        'Rb_Ext_Revenue
        '
        Me.Rb_Ext_Revenue.AutoSize = True
        Me.Rb_Ext_Revenue.Location = New System.Drawing.Point(205, 23)
        Me.Rb_Ext_Revenue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ext_Revenue.Name = "Rb_Ext_Revenue"
        Me.Rb_Ext_Revenue.Size = New System.Drawing.Size(83, 20)
        Me.Rb_Ext_Revenue.TabIndex = 211
        Me.Rb_Ext_Revenue.Text = "Revenue"
        Me.Rb_Ext_Revenue.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Cb_PrimaryGroupList)
        Me.GroupBox9.Controls.Add(Me.Chk_PrimaryGroup)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 44)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(289, 42)
        Me.GroupBox9.TabIndex = 81
        Me.GroupBox9.TabStop = False
        '
        'Cb_PrimaryGroupList
        '
        Me.Cb_PrimaryGroupList.FormattingEnabled = True
        Me.Cb_PrimaryGroupList.Location = New System.Drawing.Point(96, 11)
        Me.Cb_PrimaryGroupList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Me.Cb_PrimaryGroupList.Size = New System.Drawing.Size(188, 24)
        Me.Cb_PrimaryGroupList.TabIndex = 1
        Me.Cb_PrimaryGroupList.Visible = False
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(9, 14)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(81, 20)
        Me.Chk_PrimaryGroup.TabIndex = 0
        Me.Chk_PrimaryGroup.Text = "Prm. Grp"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Rb_Exp_Ledgers
        '
        Me.Rb_Exp_Ledgers.AutoSize = True
        Me.Rb_Exp_Ledgers.Location = New System.Drawing.Point(97, 23)
        Me.Rb_Exp_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Exp_Ledgers.Name = "Rb_Exp_Ledgers"
        Me.Rb_Exp_Ledgers.Size = New System.Drawing.Size(81, 20)
        Me.Rb_Exp_Ledgers.TabIndex = 1
        Me.Rb_Exp_Ledgers.Text = "Expense"
        Me.Rb_Exp_Ledgers.UseVisualStyleBackColor = True
        '
        'Rb_All_Ledgers
        '
        Me.Rb_All_Ledgers.AutoSize = True
        Me.Rb_All_Ledgers.Checked = True
        Me.Rb_All_Ledgers.Location = New System.Drawing.Point(24, 23)
        Me.Rb_All_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_All_Ledgers.Name = "Rb_All_Ledgers"
        Me.Rb_All_Ledgers.Size = New System.Drawing.Size(43, 20)
        Me.Rb_All_Ledgers.TabIndex = 0
        Me.Rb_All_Ledgers.TabStop = True
        Me.Rb_All_Ledgers.Text = "All"
        Me.Rb_All_Ledgers.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.Blue
        Me.Label19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label19.Location = New System.Drawing.Point(139, 1)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(56, 16)
        Me.Label19.TabIndex = 210
        Me.Label19.Text = "STEP 3:"
        '
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Group)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(8, 87)
        Me.Grp_SelectBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Size = New System.Drawing.Size(289, 42)
        Me.Grp_SelectBy.TabIndex = 80
        Me.Grp_SelectBy.TabStop = False
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(192, 14)
        Me.Rb_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Containing.TabIndex = 77
        Me.Rb_Containing.TabStop = True
        Me.Rb_Containing.Text = "Contains"
        Me.Rb_Containing.UseVisualStyleBackColor = True
        '
        'Rb_Group
        '
        Me.Rb_Group.AutoSize = True
        Me.Rb_Group.Location = New System.Drawing.Point(16, 14)
        Me.Rb_Group.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Group.Name = "Rb_Group"
        Me.Rb_Group.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Group.TabIndex = 76
        Me.Rb_Group.Text = "Parent"
        Me.Rb_Group.UseVisualStyleBackColor = True
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(100, 14)
        Me.Rb_Ledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(36, 234)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(60, 22)
        Me.Txt_StartingPeriod1.TabIndex = 180
        Me.Txt_StartingPeriod1.Visible = False
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(105, 234)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(59, 22)
        Me.Txt_EndingPeriod1.TabIndex = 181
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Txt_UserPath
        '
        Me.Txt_UserPath.Location = New System.Drawing.Point(132, 266)
        Me.Txt_UserPath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_UserPath.Name = "Txt_UserPath"
        Me.Txt_UserPath.Size = New System.Drawing.Size(60, 22)
        Me.Txt_UserPath.TabIndex = 198
        Me.Txt_UserPath.Visible = False
        '
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(36, 266)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(88, 34)
        Me.Dgv_NoRecordLedger.TabIndex = 194
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
        '
        'Chk_Ledgerwise
        '
        Me.Chk_Ledgerwise.AutoSize = True
        Me.Chk_Ledgerwise.Location = New System.Drawing.Point(35, 497)
        Me.Chk_Ledgerwise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ledgerwise.Name = "Chk_Ledgerwise"
        Me.Chk_Ledgerwise.Size = New System.Drawing.Size(149, 20)
        Me.Chk_Ledgerwise.TabIndex = 192
        Me.Chk_Ledgerwise.Text = "Separate worksheet"
        Me.Chk_Ledgerwise.UseVisualStyleBackColor = True
        Me.Chk_Ledgerwise.Visible = False
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn65, Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.DataGridViewTextBoxColumn68, Me.DataGridViewTextBoxColumn73, Me.DataGridViewTextBoxColumn74, Me.Column75, Me.Column1, Me.Column2, Me.Column3})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(35, 414)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(88, 42)
        Me.DGV_DisplayExt.TabIndex = 191
        Me.DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn54.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.Width = 350
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "VoucherType"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 150
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "VoucherNumber"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 125
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 125
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 125
        '
        'Column32
        '
        Me.Column32.HeaderText = "Category1"
        Me.Column32.MinimumWidth = 6
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        Me.Column32.Width = 125
        '
        'Column33
        '
        Me.Column33.HeaderText = "CostCentre1"
        Me.Column33.MinimumWidth = 6
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        Me.Column33.Width = 125
        '
        'Column34
        '
        Me.Column34.HeaderText = "Debit1"
        Me.Column34.MinimumWidth = 6
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        Me.Column34.Width = 125
        '
        'Column35
        '
        Me.Column35.HeaderText = "Credit1"
        Me.Column35.MinimumWidth = 6
        Me.Column35.Name = "Column35"
        Me.Column35.ReadOnly = True
        Me.Column35.Width = 125
        '
        'Column36
        '
        Me.Column36.HeaderText = "Category2"
        Me.Column36.MinimumWidth = 6
        Me.Column36.Name = "Column36"
        Me.Column36.ReadOnly = True
        Me.Column36.Width = 125
        '
        'Column37
        '
        Me.Column37.HeaderText = "CostCentre2"
        Me.Column37.MinimumWidth = 6
        Me.Column37.Name = "Column37"
        Me.Column37.ReadOnly = True
        Me.Column37.Width = 125
        '
        'Column38
        '
        Me.Column38.HeaderText = "Debit2"
        Me.Column38.MinimumWidth = 6
        Me.Column38.Name = "Column38"
        Me.Column38.ReadOnly = True
        Me.Column38.Width = 125
        '
        'Column39
        '
        Me.Column39.HeaderText = "Credit2"
        Me.Column39.MinimumWidth = 6
        Me.Column39.Name = "Column39"
        Me.Column39.ReadOnly = True
        Me.Column39.Width = 125
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "Category3"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 125
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "CostCentre3"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Debit3"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "Credit3"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'DataGridViewTextBoxColumn65
        '
        Me.DataGridViewTextBoxColumn65.HeaderText = "Category4"
        Me.DataGridViewTextBoxColumn65.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn65.ReadOnly = True
        Me.DataGridViewTextBoxColumn65.Width = 125
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "CostCentre4"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "Debit4"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.ReadOnly = True
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'DataGridViewTextBoxColumn68
        '
        Me.DataGridViewTextBoxColumn68.HeaderText = "Credit4"
        Me.DataGridViewTextBoxColumn68.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn68.ReadOnly = True
        Me.DataGridViewTextBoxColumn68.Width = 125
        '
        'DataGridViewTextBoxColumn73
        '
        Me.DataGridViewTextBoxColumn73.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn73.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn73.ReadOnly = True
        Me.DataGridViewTextBoxColumn73.Width = 125
        '
        'DataGridViewTextBoxColumn74
        '
        Me.DataGridViewTextBoxColumn74.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn74.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn74.ReadOnly = True
        Me.DataGridViewTextBoxColumn74.Width = 125
        '
        'Column75
        '
        Me.Column75.HeaderText = "CC_Parent"
        Me.Column75.MinimumWidth = 6
        Me.Column75.Name = "Column75"
        Me.Column75.ReadOnly = True
        Me.Column75.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "CC_Parent1"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "CC_Parent2"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "CC_Parent3"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Btn_criteria
        '
        Me.Btn_criteria.Location = New System.Drawing.Point(712, 464)
        Me.Btn_criteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_criteria.Name = "Btn_criteria"
        Me.Btn_criteria.Size = New System.Drawing.Size(100, 28)
        Me.Btn_criteria.TabIndex = 189
        Me.Btn_criteria.Text = "Criteria"
        Me.Btn_criteria.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Location = New System.Drawing.Point(351, 490)
        Me.Btn_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Clear.Name = "Btn_Clear"
        Me.Btn_Clear.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Clear.TabIndex = 188
        Me.Btn_Clear.Text = "Clear"
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(71, 388)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 16)
        Me.Label14.TabIndex = 187
        Me.Label14.Text = "Include (Show) :"
        '
        'Chk_PartyName1
        '
        Me.Chk_PartyName1.AutoSize = True
        Me.Chk_PartyName1.Checked = True
        Me.Chk_PartyName1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyName1.Location = New System.Drawing.Point(203, 416)
        Me.Chk_PartyName1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyName1.Name = "Chk_PartyName1"
        Me.Chk_PartyName1.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyName1.TabIndex = 186
        Me.Chk_PartyName1.Text = "Party Ledger Names"
        Me.Chk_PartyName1.UseVisualStyleBackColor = True
        '
        'Chk_Narration1
        '
        Me.Chk_Narration1.AutoSize = True
        Me.Chk_Narration1.Checked = True
        Me.Chk_Narration1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration1.Location = New System.Drawing.Point(203, 394)
        Me.Chk_Narration1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Narration1.Name = "Chk_Narration1"
        Me.Chk_Narration1.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration1.TabIndex = 185
        Me.Chk_Narration1.Text = "Narrations"
        Me.Chk_Narration1.UseVisualStyleBackColor = True
        '
        'Txt_Criteria
        '
        Me.Txt_Criteria.Location = New System.Drawing.Point(352, 465)
        Me.Txt_Criteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_Criteria.Name = "Txt_Criteria"
        Me.Txt_Criteria.Size = New System.Drawing.Size(353, 22)
        Me.Txt_Criteria.TabIndex = 184
        '
        'Chk_Ext_VchType
        '
        Me.Chk_Ext_VchType.CheckOnClick = True
        Me.Chk_Ext_VchType.FormattingEnabled = True
        Me.Chk_Ext_VchType.Location = New System.Drawing.Point(203, 185)
        Me.Chk_Ext_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_VchType.Name = "Chk_Ext_VchType"
        Me.Chk_Ext_VchType.Size = New System.Drawing.Size(264, 123)
        Me.Chk_Ext_VchType.TabIndex = 177
        '
        'Rb_Ext_Select
        '
        Me.Rb_Ext_Select.AutoSize = True
        Me.Rb_Ext_Select.Location = New System.Drawing.Point(279, 154)
        Me.Rb_Ext_Select.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ext_Select.Name = "Rb_Ext_Select"
        Me.Rb_Ext_Select.Size = New System.Drawing.Size(76, 20)
        Me.Rb_Ext_Select.TabIndex = 179
        Me.Rb_Ext_Select.Text = "Specific"
        Me.Rb_Ext_Select.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All
        '
        Me.Rb_Ext_All.AutoSize = True
        Me.Rb_Ext_All.Checked = True
        Me.Rb_Ext_All.Location = New System.Drawing.Point(203, 154)
        Me.Rb_Ext_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ext_All.Name = "Rb_Ext_All"
        Me.Rb_Ext_All.Size = New System.Drawing.Size(43, 20)
        Me.Rb_Ext_All.TabIndex = 178
        Me.Rb_Ext_All.TabStop = True
        Me.Rb_Ext_All.Text = "All"
        Me.Rb_Ext_All.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(32, 176)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(139, 16)
        Me.Label9.TabIndex = 176
        Me.Label9.Text = "Select Voucher Type :"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label22)
        Me.GroupBox11.Controls.Add(Me.Label7)
        Me.GroupBox11.Controls.Add(Me.Label8)
        Me.GroupBox11.Controls.Add(Me.Ext_StrDate)
        Me.GroupBox11.Controls.Add(Me.Ext_EndDate)
        Me.GroupBox11.Location = New System.Drawing.Point(7, 57)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Size = New System.Drawing.Size(480, 89)
        Me.GroupBox11.TabIndex = 175
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Period"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Blue
        Me.Label22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label22.Location = New System.Drawing.Point(8, 44)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(56, 16)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "STEP 2:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(73, 55)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 16)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Fin. Year End :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(36, 23)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 16)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Fin. Year Beginning :"
        '
        'Ext_StrDate
        '
        Me.Ext_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_StrDate.Location = New System.Drawing.Point(196, 23)
        Me.Ext_StrDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Ext_StrDate.Name = "Ext_StrDate"
        Me.Ext_StrDate.Size = New System.Drawing.Size(264, 22)
        Me.Ext_StrDate.TabIndex = 29
        '
        'Ext_EndDate
        '
        Me.Ext_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_EndDate.Location = New System.Drawing.Point(196, 55)
        Me.Ext_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Ext_EndDate.Name = "Ext_EndDate"
        Me.Ext_EndDate.Size = New System.Drawing.Size(264, 22)
        Me.Ext_EndDate.TabIndex = 30
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.Btn_Ext_Par_Clear)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Location = New System.Drawing.Point(505, 150)
        Me.Grp_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Size = New System.Drawing.Size(305, 287)
        Me.Grp_Grouped.TabIndex = 183
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'Btn_Ext_Par_Clear
        '
        Me.Btn_Ext_Par_Clear.Location = New System.Drawing.Point(192, 249)
        Me.Btn_Ext_Par_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Ext_Par_Clear.Name = "Btn_Ext_Par_Clear"
        Me.Btn_Ext_Par_Clear.Size = New System.Drawing.Size(87, 28)
        Me.Btn_Ext_Par_Clear.TabIndex = 80
        Me.Btn_Ext_Par_Clear.Text = "Clear"
        Me.Btn_Ext_Par_Clear.UseVisualStyleBackColor = True
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(35, 251)
        Me.Chk_GrpSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_GrpSelectAll.TabIndex = 76
        Me.Chk_GrpSelectAll.Text = "Select All"
        Me.Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.HorizontalScrollbar = True
    End Sub
End Class
