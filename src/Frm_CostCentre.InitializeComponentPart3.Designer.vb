Partial Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()

        Me.Chk_Grpledger.Location = New System.Drawing.Point(35, 34)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(243, 174)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.FormattingEnabled = True
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(161, 250)
        Me.Cbo_LoadGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Me.Cbo_LoadGroup.Size = New System.Drawing.Size(29, 24)
        Me.Cbo_LoadGroup.TabIndex = 71
        Me.Cbo_LoadGroup.Visible = False
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Location = New System.Drawing.Point(505, 150)
        Me.Grp_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Size = New System.Drawing.Size(305, 287)
        Me.Grp_Containing.TabIndex = 195
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(201, 30)
        Me.Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(27, 32)
        Me.Txt_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(164, 22)
        Me.Txt_Containing.TabIndex = 2
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(27, 255)
        Me.Chk_Con_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Con_SelectAll.TabIndex = 1
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.HorizontalScrollbar = True
        Me.Chk_Containing.Location = New System.Drawing.Point(27, 60)
        Me.Chk_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(255, 140)
        Me.Chk_Containing.TabIndex = 0
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(505, 150)
        Me.Grp_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Size = New System.Drawing.Size(305, 287)
        Me.Grp_Equal.TabIndex = 182
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(33, 255)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(33, 62)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(243, 140)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(33, 32)
        Me.Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox18)
        Me.TabPage2.Controls.Add(Me.Label30)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.M_Chk_CC_Parent)
        Me.TabPage2.Controls.Add(Me.M_Chk_Ext_PriGrp)
        Me.TabPage2.Controls.Add(Me.M_Chk_Ext_Parent)
        Me.TabPage2.Controls.Add(Me.M_Chk_Trendlines)
        Me.TabPage2.Controls.Add(Me.M_Chk_Ext_SelectAll)
        Me.TabPage2.Controls.Add(Me.M_Chk_CostCentre1)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.M_Txt_StartingPeriod1)
        Me.TabPage2.Controls.Add(Me.M_Txt_EndingPeriod1)
        Me.TabPage2.Controls.Add(Me.M_Txt_UserPath)
        Me.TabPage2.Controls.Add(Me.M_Dgv_NoRecordLedger)
        Me.TabPage2.Controls.Add(Me.M_Chk_Ledgerwise)
        Me.TabPage2.Controls.Add(Me.M_DGV_DisplayExt)
        Me.TabPage2.Controls.Add(Me.M_Btn_criteria)
        Me.TabPage2.Controls.Add(Me.M_Btn_Clear)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.M_Chk_PartyName1)
        Me.TabPage2.Controls.Add(Me.M_Chk_Narration1)
        Me.TabPage2.Controls.Add(Me.M_Txt_Criteria)
        Me.TabPage2.Controls.Add(Me.M_Chk_Ext_VchType)
        Me.TabPage2.Controls.Add(Me.M_Rb_Ext_Select)
        Me.TabPage2.Controls.Add(Me.M_Rb_Ext_All)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Controls.Add(Me.M_Grp_Grouped)
        Me.TabPage2.Controls.Add(Me.M_Grp_Containing)
        Me.TabPage2.Controls.Add(Me.M_Grp_Equal)
        Me.TabPage2.Location = New System.Drawing.Point(4, 30)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(823, 527)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Month-wise"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.Rb_Monthly_CCVouchers)
        Me.GroupBox18.Controls.Add(Me.Rb_Monthly_CCTransactions)
        Me.GroupBox18.Location = New System.Drawing.Point(7, 10)
        Me.GroupBox18.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox18.Size = New System.Drawing.Size(480, 55)
        Me.GroupBox18.TabIndex = 244
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Details :"
        '
        'Rb_Monthly_CCVouchers
        '
        Me.Rb_Monthly_CCVouchers.AutoSize = True
        Me.Rb_Monthly_CCVouchers.Location = New System.Drawing.Point(291, 22)
        Me.Rb_Monthly_CCVouchers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Monthly_CCVouchers.Name = "Rb_Monthly_CCVouchers"
        Me.Rb_Monthly_CCVouchers.Size = New System.Drawing.Size(157, 20)
        Me.Rb_Monthly_CCVouchers.TabIndex = 1
        Me.Rb_Monthly_CCVouchers.Text = "Cost Centre Vouchers"
        Me.Rb_Monthly_CCVouchers.UseVisualStyleBackColor = True
        '
        'Rb_Monthly_CCTransactions
        '
        Me.Rb_Monthly_CCTransactions.AutoSize = True
        Me.Rb_Monthly_CCTransactions.Checked = True
        Me.Rb_Monthly_CCTransactions.Location = New System.Drawing.Point(67, 22)
        Me.Rb_Monthly_CCTransactions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Monthly_CCTransactions.Name = "Rb_Monthly_CCTransactions"
        Me.Rb_Monthly_CCTransactions.Size = New System.Drawing.Size(178, 20)
        Me.Rb_Monthly_CCTransactions.TabIndex = 0
        Me.Rb_Monthly_CCTransactions.TabStop = True
        Me.Rb_Monthly_CCTransactions.Text = "Cost Centre Transactions"
        Me.Rb_Monthly_CCTransactions.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.ForeColor = System.Drawing.Color.Blue
        Me.Label30.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label30.Location = New System.Drawing.Point(605, 501)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(93, 16)
        Me.Label30.TabIndex = 243
        Me.Label30.Text = "(CUSTOMIZE)"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.Blue
        Me.Label23.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label23.Location = New System.Drawing.Point(45, 334)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(56, 16)
        Me.Label23.TabIndex = 242
        Me.Label23.Text = "STEP 3:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.Blue
        Me.Label24.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label24.Location = New System.Drawing.Point(120, 155)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(56, 16)
        Me.Label24.TabIndex = 241
        Me.Label24.Text = "STEP 2:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.M_Rb_Ext_RowWise)
        Me.GroupBox1.Controls.Add(Me.M_Rb_Ext_ColWise)
        Me.GroupBox1.Location = New System.Drawing.Point(203, 345)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(267, 41)
        Me.GroupBox1.TabIndex = 239
        Me.GroupBox1.TabStop = False
        '
        'M_Rb_Ext_RowWise
        '
        Me.M_Rb_Ext_RowWise.AutoSize = True
        Me.M_Rb_Ext_RowWise.Location = New System.Drawing.Point(149, 12)
        Me.M_Rb_Ext_RowWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Ext_RowWise.Name = "M_Rb_Ext_RowWise"
        Me.M_Rb_Ext_RowWise.Size = New System.Drawing.Size(90, 20)
        Me.M_Rb_Ext_RowWise.TabIndex = 3
        Me.M_Rb_Ext_RowWise.Text = "Row-Wise"
        Me.M_Rb_Ext_RowWise.UseVisualStyleBackColor = True
        '
        'M_Rb_Ext_ColWise
        '
        Me.M_Rb_Ext_ColWise.AutoSize = True
        Me.M_Rb_Ext_ColWise.Checked = True
        Me.M_Rb_Ext_ColWise.Location = New System.Drawing.Point(8, 12)
        Me.M_Rb_Ext_ColWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Ext_ColWise.Name = "M_Rb_Ext_ColWise"
        Me.M_Rb_Ext_ColWise.Size = New System.Drawing.Size(108, 20)
        Me.M_Rb_Ext_ColWise.TabIndex = 2
        Me.M_Rb_Ext_ColWise.TabStop = True
        Me.M_Rb_Ext_ColWise.Text = "Column-Wise"
        Me.M_Rb_Ext_ColWise.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 356)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 16)
        Me.Label1.TabIndex = 238
        Me.Label1.Text = "Cost Centre (Order) :"
        '
        'M_Chk_CC_Parent
        '
        Me.M_Chk_CC_Parent.AutoSize = True
        Me.M_Chk_CC_Parent.Location = New System.Drawing.Point(203, 442)
        Me.M_Chk_CC_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_CC_Parent.Name = "M_Chk_CC_Parent"
        Me.M_Chk_CC_Parent.Size = New System.Drawing.Size(140, 20)
        Me.M_Chk_CC_Parent.TabIndex = 237
        Me.M_Chk_CC_Parent.Text = "Cost Centre Parent"
        Me.M_Chk_CC_Parent.UseVisualStyleBackColor = True
        '
        'M_Chk_Ext_PriGrp
        '
        Me.M_Chk_Ext_PriGrp.AutoSize = True
        Me.M_Chk_Ext_PriGrp.Location = New System.Drawing.Point(375, 420)
        Me.M_Chk_Ext_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Ext_PriGrp.Name = "M_Chk_Ext_PriGrp"
        Me.M_Chk_Ext_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.M_Chk_Ext_PriGrp.TabIndex = 236
        Me.M_Chk_Ext_PriGrp.Text = "Primary Group"
        Me.M_Chk_Ext_PriGrp.UseVisualStyleBackColor = True
        '
        'M_Chk_Ext_Parent
        '
        Me.M_Chk_Ext_Parent.AutoSize = True
        Me.M_Chk_Ext_Parent.Location = New System.Drawing.Point(375, 398)
        Me.M_Chk_Ext_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Ext_Parent.Name = "M_Chk_Ext_Parent"
        Me.M_Chk_Ext_Parent.Size = New System.Drawing.Size(68, 20)
        Me.M_Chk_Ext_Parent.TabIndex = 235
        Me.M_Chk_Ext_Parent.Text = "Parent"
        Me.M_Chk_Ext_Parent.UseVisualStyleBackColor = True
        '
        'M_Chk_Trendlines
        '
        Me.M_Chk_Trendlines.AutoSize = True
        Me.M_Chk_Trendlines.Location = New System.Drawing.Point(203, 464)
        Me.M_Chk_Trendlines.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Trendlines.Name = "M_Chk_Trendlines"
        Me.M_Chk_Trendlines.Size = New System.Drawing.Size(93, 20)
        Me.M_Chk_Trendlines.TabIndex = 234
        Me.M_Chk_Trendlines.Text = "Trendlines"
        Me.M_Chk_Trendlines.UseVisualStyleBackColor = True
        Me.M_Chk_Trendlines.Visible = False
        '
        'M_Chk_Ext_SelectAll
        '
        Me.M_Chk_Ext_SelectAll.AutoSize = True
        Me.M_Chk_Ext_SelectAll.Location = New System.Drawing.Point(203, 322)
        Me.M_Chk_Ext_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Ext_SelectAll.Name = "M_Chk_Ext_SelectAll"
        Me.M_Chk_Ext_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.M_Chk_Ext_SelectAll.TabIndex = 233
        Me.M_Chk_Ext_SelectAll.Text = "Select All"
        Me.M_Chk_Ext_SelectAll.UseVisualStyleBackColor = True
        '
        'M_Chk_CostCentre1
        '
        Me.M_Chk_CostCentre1.AutoSize = True
        Me.M_Chk_CostCentre1.Checked = True
        Me.M_Chk_CostCentre1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.M_Chk_CostCentre1.Location = New System.Drawing.Point(36, 297)
        Me.M_Chk_CostCentre1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_CostCentre1.Name = "M_Chk_CostCentre1"
        Me.M_Chk_CostCentre1.Size = New System.Drawing.Size(98, 20)
        Me.M_Chk_CostCentre1.TabIndex = 232
        Me.M_Chk_CostCentre1.Text = "Cost Centre"
        Me.M_Chk_CostCentre1.UseVisualStyleBackColor = True
        Me.M_Chk_CostCentre1.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Rb_MonthlyRevenue)
        Me.GroupBox7.Controls.Add(Me.GroupBox10)
        Me.GroupBox7.Controls.Add(Me.M_Rb_Exp_Ledgers)
        Me.GroupBox7.Controls.Add(Me.M_Rb_All_Ledgers)
        Me.GroupBox7.Controls.Add(Me.Label25)
        Me.GroupBox7.Controls.Add(Me.GroupBox12)
        Me.GroupBox7.Location = New System.Drawing.Point(505, 10)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(305, 138)
        Me.GroupBox7.TabIndex = 231
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Select Ledgers :"
        '
        'Rb_MonthlyRevenue
        '
        Me.Rb_MonthlyRevenue.AutoSize = True
        Me.Rb_MonthlyRevenue.Location = New System.Drawing.Point(209, 21)
        Me.Rb_MonthlyRevenue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MonthlyRevenue.Name = "Rb_MonthlyRevenue"
        Me.Rb_MonthlyRevenue.Size = New System.Drawing.Size(83, 20)
        Me.Rb_MonthlyRevenue.TabIndex = 241
        Me.Rb_MonthlyRevenue.Text = "Revenue"
        Me.Rb_MonthlyRevenue.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.M_Cb_PrimaryGroupList)
        Me.GroupBox10.Controls.Add(Me.M_Chk_PrimaryGroup)
        Me.GroupBox10.Location = New System.Drawing.Point(8, 44)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Size = New System.Drawing.Size(289, 42)
        Me.GroupBox10.TabIndex = 81
        Me.GroupBox10.TabStop = False
        '
        'M_Cb_PrimaryGroupList
        '
        Me.M_Cb_PrimaryGroupList.FormattingEnabled = True
        Me.M_Cb_PrimaryGroupList.Location = New System.Drawing.Point(96, 11)
        Me.M_Cb_PrimaryGroupList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Cb_PrimaryGroupList.Name = "M_Cb_PrimaryGroupList"
        Me.M_Cb_PrimaryGroupList.Size = New System.Drawing.Size(188, 24)
        Me.M_Cb_PrimaryGroupList.TabIndex = 1
        Me.M_Cb_PrimaryGroupList.Visible = False
        '
        'M_Chk_PrimaryGroup
        '
        Me.M_Chk_PrimaryGroup.AutoSize = True
        Me.M_Chk_PrimaryGroup.Location = New System.Drawing.Point(9, 14)
        Me.M_Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_PrimaryGroup.Name = "M_Chk_PrimaryGroup"
        Me.M_Chk_PrimaryGroup.Size = New System.Drawing.Size(81, 20)
        Me.M_Chk_PrimaryGroup.TabIndex = 0
        Me.M_Chk_PrimaryGroup.Text = "Prm. Grp"
        Me.M_Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'M_Rb_Exp_Ledgers
        '
        Me.M_Rb_Exp_Ledgers.AutoSize = True
        Me.M_Rb_Exp_Ledgers.Location = New System.Drawing.Point(100, 21)
        Me.M_Rb_Exp_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Exp_Ledgers.Name = "M_Rb_Exp_Ledgers"
        Me.M_Rb_Exp_Ledgers.Size = New System.Drawing.Size(81, 20)
        Me.M_Rb_Exp_Ledgers.TabIndex = 1
        Me.M_Rb_Exp_Ledgers.Text = "Expense"
        Me.M_Rb_Exp_Ledgers.UseVisualStyleBackColor = True
        '
        'M_Rb_All_Ledgers
        '
        Me.M_Rb_All_Ledgers.AutoSize = True
        Me.M_Rb_All_Ledgers.Checked = True
        Me.M_Rb_All_Ledgers.Location = New System.Drawing.Point(24, 21)
        Me.M_Rb_All_Ledgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_All_Ledgers.Name = "M_Rb_All_Ledgers"
        Me.M_Rb_All_Ledgers.Size = New System.Drawing.Size(43, 20)
        Me.M_Rb_All_Ledgers.TabIndex = 0
        Me.M_Rb_All_Ledgers.TabStop = True
        Me.M_Rb_All_Ledgers.Text = "All"
        Me.M_Rb_All_Ledgers.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label25.Location = New System.Drawing.Point(157, -1)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(56, 16)
        Me.Label25.TabIndex = 240
        Me.Label25.Text = "STEP 1:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.M_Rb_Containing)
        Me.GroupBox12.Controls.Add(Me.M_Rb_Group)
        Me.GroupBox12.Controls.Add(Me.M_Rb_Ledger)
        Me.GroupBox12.Location = New System.Drawing.Point(8, 87)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox12.Size = New System.Drawing.Size(289, 42)
        Me.GroupBox12.TabIndex = 80
        Me.GroupBox12.TabStop = False
        '
        'M_Rb_Containing
        '
        Me.M_Rb_Containing.AutoSize = True
        Me.M_Rb_Containing.Location = New System.Drawing.Point(192, 14)
        Me.M_Rb_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Containing.Name = "M_Rb_Containing"
        Me.M_Rb_Containing.Size = New System.Drawing.Size(80, 20)
        Me.M_Rb_Containing.TabIndex = 77
        Me.M_Rb_Containing.TabStop = True
        Me.M_Rb_Containing.Text = "Contains"
        Me.M_Rb_Containing.UseVisualStyleBackColor = True
        '
        'M_Rb_Group
        '
        Me.M_Rb_Group.AutoSize = True
        Me.M_Rb_Group.Location = New System.Drawing.Point(16, 14)
        Me.M_Rb_Group.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Group.Name = "M_Rb_Group"
        Me.M_Rb_Group.Size = New System.Drawing.Size(67, 20)
        Me.M_Rb_Group.TabIndex = 76
        Me.M_Rb_Group.Text = "Parent"
        Me.M_Rb_Group.UseVisualStyleBackColor = True
        '
        'M_Rb_Ledger
        '
        Me.M_Rb_Ledger.AutoSize = True
        Me.M_Rb_Ledger.Location = New System.Drawing.Point(100, 14)
        Me.M_Rb_Ledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Ledger.Name = "M_Rb_Ledger"
        Me.M_Rb_Ledger.Size = New System.Drawing.Size(78, 20)
        Me.M_Rb_Ledger.TabIndex = 75
        Me.M_Rb_Ledger.Text = "Ledgers"
        Me.M_Rb_Ledger.UseVisualStyleBackColor = True
        '
        'M_Txt_StartingPeriod1
        '
        Me.M_Txt_StartingPeriod1.Location = New System.Drawing.Point(36, 223)
        Me.M_Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Txt_StartingPeriod1.Name = "M_Txt_StartingPeriod1"
        Me.M_Txt_StartingPeriod1.ReadOnly = True
        Me.M_Txt_StartingPeriod1.Size = New System.Drawing.Size(60, 22)
        Me.M_Txt_StartingPeriod1.TabIndex = 215
        Me.M_Txt_StartingPeriod1.Visible = False
        '
        'M_Txt_EndingPeriod1
        '
        Me.M_Txt_EndingPeriod1.Location = New System.Drawing.Point(105, 223)
        Me.M_Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Txt_EndingPeriod1.Name = "M_Txt_EndingPeriod1"
        Me.M_Txt_EndingPeriod1.ReadOnly = True
        Me.M_Txt_EndingPeriod1.Size = New System.Drawing.Size(59, 22)
        Me.M_Txt_EndingPeriod1.TabIndex = 216
        Me.M_Txt_EndingPeriod1.Visible = False
        '
        'M_Txt_UserPath
        '
        Me.M_Txt_UserPath.Location = New System.Drawing.Point(132, 255)
        Me.M_Txt_UserPath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Txt_UserPath.Name = "M_Txt_UserPath"
        Me.M_Txt_UserPath.Size = New System.Drawing.Size(60, 22)
        Me.M_Txt_UserPath.TabIndex = 230
        Me.M_Txt_UserPath.Visible = False
        '
        'M_Dgv_NoRecordLedger
        '
        Me.M_Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.M_Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.M_Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn19})
        Me.M_Dgv_NoRecordLedger.Location = New System.Drawing.Point(36, 255)
        Me.M_Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Dgv_NoRecordLedger.Name = "M_Dgv_NoRecordLedger"
        Me.M_Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.M_Dgv_NoRecordLedger.Size = New System.Drawing.Size(88, 34)
        Me.M_Dgv_NoRecordLedger.TabIndex = 228
        Me.M_Dgv_NoRecordLedger.Visible = False
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.Width = 125
        '
        'M_Chk_Ledgerwise
        '
        Me.M_Chk_Ledgerwise.AutoSize = True
        Me.M_Chk_Ledgerwise.Location = New System.Drawing.Point(36, 484)
        Me.M_Chk_Ledgerwise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Ledgerwise.Name = "M_Chk_Ledgerwise"
        Me.M_Chk_Ledgerwise.Size = New System.Drawing.Size(149, 20)
        Me.M_Chk_Ledgerwise.TabIndex = 226
        Me.M_Chk_Ledgerwise.Text = "Separate worksheet"
        Me.M_Chk_Ledgerwise.UseVisualStyleBackColor = True
        Me.M_Chk_Ledgerwise.Visible = False
        '
        'M_DGV_DisplayExt
        '
        Me.M_DGV_DisplayExt.AllowUserToAddRows = False
        Me.M_DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.M_DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.M_DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.M_DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49})
        Me.M_DGV_DisplayExt.Location = New System.Drawing.Point(36, 434)
        Me.M_DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_DGV_DisplayExt.Name = "M_DGV_DisplayExt"
        Me.M_DGV_DisplayExt.ReadOnly = True
        Me.M_DGV_DisplayExt.RowHeadersWidth = 51
        Me.M_DGV_DisplayExt.Size = New System.Drawing.Size(88, 42)
        Me.M_DGV_DisplayExt.TabIndex = 225
        Me.M_DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 125
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 350
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "VoucherType"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 150
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "VoucherNumber"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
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
        Me.DataGridViewTextBoxColumn26.HeaderText = "Party Ledger Name"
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
        Me.DataGridViewTextBoxColumn28.HeaderText = "Category1"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "CostCentre1"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Debit1"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Credit1"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Category2"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "CostCentre2"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Debit2"
        Me.DataGridViewTextBoxColumn34.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 125
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "Credit2"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Category3"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 125
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "CostCentre3"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 125
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Debit3"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 125
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Credit3"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Category4"
        Me.DataGridViewTextBoxColumn40.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.Width = 125
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "CostCentre4"
        Me.DataGridViewTextBoxColumn41.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.Width = 125
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Debit4"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 125
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Credit4"
        Me.DataGridViewTextBoxColumn43.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.Width = 125
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 125
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 125
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "CC_Parent"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 125
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "CC_Parent1"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "CC_Parent2"
        Me.DataGridViewTextBoxColumn48.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.Width = 125
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "CC_Parent3"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
        '
        'M_Btn_criteria
        '
        Me.M_Btn_criteria.Location = New System.Drawing.Point(712, 466)
        Me.M_Btn_criteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Btn_criteria.Name = "M_Btn_criteria"
        Me.M_Btn_criteria.Size = New System.Drawing.Size(100, 28)
        Me.M_Btn_criteria.TabIndex = 224
        Me.M_Btn_criteria.Text = "Criteria"
        Me.M_Btn_criteria.UseVisualStyleBackColor = True
        '
        'M_Btn_Clear
        '
        Me.M_Btn_Clear.Location = New System.Drawing.Point(351, 492)
        Me.M_Btn_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Btn_Clear.Name = "M_Btn_Clear"
        Me.M_Btn_Clear.Size = New System.Drawing.Size(100, 28)
        Me.M_Btn_Clear.TabIndex = 223
        Me.M_Btn_Clear.Text = "Clear"
        Me.M_Btn_Clear.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(71, 391)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 222
        Me.Label4.Text = "Include (Show) :"
        '
        'M_Chk_PartyName1
        '
        Me.M_Chk_PartyName1.AutoSize = True
        Me.M_Chk_PartyName1.Checked = True
        Me.M_Chk_PartyName1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.M_Chk_PartyName1.Location = New System.Drawing.Point(203, 420)
        Me.M_Chk_PartyName1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_PartyName1.Name = "M_Chk_PartyName1"
        Me.M_Chk_PartyName1.Size = New System.Drawing.Size(153, 20)
        Me.M_Chk_PartyName1.TabIndex = 221
        Me.M_Chk_PartyName1.Text = "Party Ledger Names"
        Me.M_Chk_PartyName1.UseVisualStyleBackColor = True
        '
        'M_Chk_Narration1
        '
        Me.M_Chk_Narration1.AutoSize = True
        Me.M_Chk_Narration1.Checked = True
        Me.M_Chk_Narration1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.M_Chk_Narration1.Location = New System.Drawing.Point(203, 398)
        Me.M_Chk_Narration1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Narration1.Name = "M_Chk_Narration1"
        Me.M_Chk_Narration1.Size = New System.Drawing.Size(91, 20)
        Me.M_Chk_Narration1.TabIndex = 220
        Me.M_Chk_Narration1.Text = "Narrations"
        Me.M_Chk_Narration1.UseVisualStyleBackColor = True
        '
        'M_Txt_Criteria
        '
        Me.M_Txt_Criteria.Location = New System.Drawing.Point(352, 468)
        Me.M_Txt_Criteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Txt_Criteria.Name = "M_Txt_Criteria"
        Me.M_Txt_Criteria.Size = New System.Drawing.Size(353, 22)
        Me.M_Txt_Criteria.TabIndex = 219
        '
        'M_Chk_Ext_VchType
        '
        Me.M_Chk_Ext_VchType.CheckOnClick = True
        Me.M_Chk_Ext_VchType.FormattingEnabled = True
        Me.M_Chk_Ext_VchType.Location = New System.Drawing.Point(203, 182)
        Me.M_Chk_Ext_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Ext_VchType.Name = "M_Chk_Ext_VchType"
        Me.M_Chk_Ext_VchType.Size = New System.Drawing.Size(264, 123)
        Me.M_Chk_Ext_VchType.TabIndex = 212
        '
        'M_Rb_Ext_Select
        '
        Me.M_Rb_Ext_Select.AutoSize = True
        Me.M_Rb_Ext_Select.Location = New System.Drawing.Point(279, 151)
        Me.M_Rb_Ext_Select.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Ext_Select.Name = "M_Rb_Ext_Select"
        Me.M_Rb_Ext_Select.Size = New System.Drawing.Size(76, 20)
        Me.M_Rb_Ext_Select.TabIndex = 214
        Me.M_Rb_Ext_Select.Text = "Specific"
        Me.M_Rb_Ext_Select.UseVisualStyleBackColor = True
        '
        'M_Rb_Ext_All
        '
        Me.M_Rb_Ext_All.AutoSize = True
        Me.M_Rb_Ext_All.Checked = True
        Me.M_Rb_Ext_All.Location = New System.Drawing.Point(203, 151)
        Me.M_Rb_Ext_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Rb_Ext_All.Name = "M_Rb_Ext_All"
        Me.M_Rb_Ext_All.Size = New System.Drawing.Size(43, 20)
        Me.M_Rb_Ext_All.TabIndex = 213
        Me.M_Rb_Ext_All.TabStop = True
        Me.M_Rb_Ext_All.Text = "All"
        Me.M_Rb_Ext_All.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 182)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(139, 16)
        Me.Label5.TabIndex = 211
        Me.Label5.Text = "Select Voucher Type :"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.M_CC_Txt_FinYear)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Location = New System.Drawing.Point(7, 73)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(480, 68)
        Me.GroupBox6.TabIndex = 157
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Period"
        '
        'M_CC_Txt_FinYear
        '
        Me.M_CC_Txt_FinYear.Location = New System.Drawing.Point(196, 27)
        Me.M_CC_Txt_FinYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_CC_Txt_FinYear.MaxLength = 4
        Me.M_CC_Txt_FinYear.Name = "M_CC_Txt_FinYear"
        Me.M_CC_Txt_FinYear.ReadOnly = True
        Me.M_CC_Txt_FinYear.Size = New System.Drawing.Size(153, 22)
        Me.M_CC_Txt_FinYear.TabIndex = 76
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(36, 27)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(129, 16)
        Me.Label11.TabIndex = 75
        Me.Label11.Text = "Fin. Year Beginning :"
        '
        'M_Grp_Grouped
        '
        Me.M_Grp_Grouped.Controls.Add(Me.M_Btn_Ext_Par_Clear)
        Me.M_Grp_Grouped.Controls.Add(Me.M_Chk_GrpSelectAll)
        Me.M_Grp_Grouped.Controls.Add(Me.M_Chk_Grpledger)
        Me.M_Grp_Grouped.Controls.Add(Me.M_Cbo_LoadGroup)
        Me.M_Grp_Grouped.Location = New System.Drawing.Point(505, 155)
        Me.M_Grp_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Grp_Grouped.Name = "M_Grp_Grouped"
        Me.M_Grp_Grouped.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Grp_Grouped.Size = New System.Drawing.Size(305, 287)
        Me.M_Grp_Grouped.TabIndex = 218
        Me.M_Grp_Grouped.TabStop = False
        Me.M_Grp_Grouped.Text = "Parent :"
        '
        'M_Btn_Ext_Par_Clear
        '
        Me.M_Btn_Ext_Par_Clear.Location = New System.Drawing.Point(192, 249)
        Me.M_Btn_Ext_Par_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Btn_Ext_Par_Clear.Name = "M_Btn_Ext_Par_Clear"
        Me.M_Btn_Ext_Par_Clear.Size = New System.Drawing.Size(87, 28)
        Me.M_Btn_Ext_Par_Clear.TabIndex = 80
        Me.M_Btn_Ext_Par_Clear.Text = "Clear"
        Me.M_Btn_Ext_Par_Clear.UseVisualStyleBackColor = True
        '
        'M_Chk_GrpSelectAll
        '
        Me.M_Chk_GrpSelectAll.AutoSize = True
        Me.M_Chk_GrpSelectAll.Location = New System.Drawing.Point(35, 251)
        Me.M_Chk_GrpSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_GrpSelectAll.Name = "M_Chk_GrpSelectAll"
        Me.M_Chk_GrpSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.M_Chk_GrpSelectAll.TabIndex = 76
        Me.M_Chk_GrpSelectAll.Text = "Select All"
        Me.M_Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'M_Chk_Grpledger
        '
        Me.M_Chk_Grpledger.CheckOnClick = True
        Me.M_Chk_Grpledger.FormattingEnabled = True
        Me.M_Chk_Grpledger.HorizontalScrollbar = True
        Me.M_Chk_Grpledger.Location = New System.Drawing.Point(35, 34)
        Me.M_Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Grpledger.Name = "M_Chk_Grpledger"
        Me.M_Chk_Grpledger.Size = New System.Drawing.Size(243, 174)
        Me.M_Chk_Grpledger.TabIndex = 75
        '
        'M_Cbo_LoadGroup
        '
        Me.M_Cbo_LoadGroup.FormattingEnabled = True
        Me.M_Cbo_LoadGroup.Location = New System.Drawing.Point(161, 250)
        Me.M_Cbo_LoadGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Cbo_LoadGroup.Name = "M_Cbo_LoadGroup"
        Me.M_Cbo_LoadGroup.Size = New System.Drawing.Size(29, 24)
        Me.M_Cbo_LoadGroup.TabIndex = 71
        Me.M_Cbo_LoadGroup.Visible = False
        '
        'M_Grp_Containing
        '
        Me.M_Grp_Containing.Controls.Add(Me.M_Btn_LoadLedger)
        Me.M_Grp_Containing.Controls.Add(Me.M_Txt_Containing)
        Me.M_Grp_Containing.Controls.Add(Me.M_Chk_Con_SelectAll)
        Me.M_Grp_Containing.Controls.Add(Me.M_Chk_Containing)
        Me.M_Grp_Containing.Location = New System.Drawing.Point(505, 155)
        Me.M_Grp_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Grp_Containing.Name = "M_Grp_Containing"
        Me.M_Grp_Containing.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Grp_Containing.Size = New System.Drawing.Size(305, 287)
        Me.M_Grp_Containing.TabIndex = 229
        Me.M_Grp_Containing.TabStop = False
        Me.M_Grp_Containing.Text = "Containing :"
        '
        'M_Btn_LoadLedger
        '
        Me.M_Btn_LoadLedger.Location = New System.Drawing.Point(201, 30)
        Me.M_Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Btn_LoadLedger.Name = "M_Btn_LoadLedger"
        Me.M_Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.M_Btn_LoadLedger.TabIndex = 3
        Me.M_Btn_LoadLedger.Text = "Show"
        Me.M_Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'M_Txt_Containing
        '
        Me.M_Txt_Containing.Location = New System.Drawing.Point(27, 32)
        Me.M_Txt_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Txt_Containing.Name = "M_Txt_Containing"
        Me.M_Txt_Containing.Size = New System.Drawing.Size(164, 22)
        Me.M_Txt_Containing.TabIndex = 2
        '
        'M_Chk_Con_SelectAll
        '
        Me.M_Chk_Con_SelectAll.AutoSize = True
        Me.M_Chk_Con_SelectAll.Location = New System.Drawing.Point(27, 255)
        Me.M_Chk_Con_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Con_SelectAll.Name = "M_Chk_Con_SelectAll"
        Me.M_Chk_Con_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.M_Chk_Con_SelectAll.TabIndex = 1
        Me.M_Chk_Con_SelectAll.Text = "Select All"
        Me.M_Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'M_Chk_Containing
        '
        Me.M_Chk_Containing.CheckOnClick = True
        Me.M_Chk_Containing.FormattingEnabled = True
        Me.M_Chk_Containing.HorizontalScrollbar = True
        Me.M_Chk_Containing.Location = New System.Drawing.Point(27, 60)
        Me.M_Chk_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_Containing.Name = "M_Chk_Containing"
        Me.M_Chk_Containing.Size = New System.Drawing.Size(255, 140)
        Me.M_Chk_Containing.TabIndex = 0
        '
        'M_Grp_Equal
        '
        Me.M_Grp_Equal.Controls.Add(Me.M_Chk_SelectAll)
        Me.M_Grp_Equal.Controls.Add(Me.M_Chk_SelectLedger)
        Me.M_Grp_Equal.Controls.Add(Me.M_Cbo_LedgerName)
        Me.M_Grp_Equal.Location = New System.Drawing.Point(505, 155)
        Me.M_Grp_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Grp_Equal.Name = "M_Grp_Equal"
        Me.M_Grp_Equal.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Grp_Equal.Size = New System.Drawing.Size(305, 287)
        Me.M_Grp_Equal.TabIndex = 217
        Me.M_Grp_Equal.TabStop = False
        Me.M_Grp_Equal.Text = "Ledger :"
        '
        'M_Chk_SelectAll
        '
        Me.M_Chk_SelectAll.AutoSize = True
        Me.M_Chk_SelectAll.Location = New System.Drawing.Point(33, 255)
        Me.M_Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_SelectAll.Name = "M_Chk_SelectAll"
        Me.M_Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.M_Chk_SelectAll.TabIndex = 54
        Me.M_Chk_SelectAll.Text = "Select All"
        Me.M_Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'M_Chk_SelectLedger
        '
        Me.M_Chk_SelectLedger.CheckOnClick = True
        Me.M_Chk_SelectLedger.FormattingEnabled = True
        Me.M_Chk_SelectLedger.HorizontalScrollbar = True
        Me.M_Chk_SelectLedger.Location = New System.Drawing.Point(33, 62)
        Me.M_Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Chk_SelectLedger.Name = "M_Chk_SelectLedger"
        Me.M_Chk_SelectLedger.Size = New System.Drawing.Size(243, 140)
        Me.M_Chk_SelectLedger.TabIndex = 53
        '
        'M_Cbo_LedgerName
        '
        Me.M_Cbo_LedgerName.FormattingEnabled = True
        Me.M_Cbo_LedgerName.Location = New System.Drawing.Point(33, 32)
        Me.M_Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.M_Cbo_LedgerName.Name = "M_Cbo_LedgerName"
        Me.M_Cbo_LedgerName.Size = New System.Drawing.Size(243, 24)
        Me.M_Cbo_LedgerName.TabIndex = 52
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Label31)
        Me.TabPage3.Controls.Add(Me.Label26)
        Me.TabPage3.Controls.Add(Me.Chk_Vch_SelectAll)
        Me.TabPage3.Controls.Add(Me.CC_Chk_Ext_VchType)
        Me.TabPage3.Controls.Add(Me.CC_Rb_Ext_Select)
        Me.TabPage3.Controls.Add(Me.CC_Rb_Ext_All)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.DataGridView1)
        Me.TabPage3.Controls.Add(Me.GroupBox13)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.CC_Chk_Trans_CC_Parent)
        Me.TabPage3.Controls.Add(Me.CC_Chk_Trans_PriGrp)
        Me.TabPage3.Controls.Add(Me.Chk_SeperateWorkSheet)
        Me.TabPage3.Controls.Add(Me.GroupBox14)
        Me.TabPage3.Controls.Add(Me.CC_Txt_StartingPeriod1)
        Me.TabPage3.Controls.Add(Me.CC_Txt_EndingPeriod1)
        Me.TabPage3.Controls.Add(Me.CC_Txt_UserPath)
        Me.TabPage3.Controls.Add(Me.CC_Dgv_NoRecordLedger)
        Me.TabPage3.Controls.Add(Me.CC_Chk_IndexSheet)
        Me.TabPage3.Controls.Add(Me.CC_DGV_DisplayExt)
        Me.TabPage3.Controls.Add(Me.CC_Btn_criteria)
        Me.TabPage3.Controls.Add(Me.CC_Btn_Clear)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Controls.Add(Me.CC_Chk_PartyName1)
        Me.TabPage3.Controls.Add(Me.CC_Chk_Narration1)
        Me.TabPage3.Controls.Add(Me.CC_Txt_Criteria)
        Me.TabPage3.Controls.Add(Me.GroupBox15)
        Me.TabPage3.Controls.Add(Me.Grp_Contains)
        Me.TabPage3.Controls.Add(Me.Grp_CostCentre)
        Me.TabPage3.Controls.Add(Me.Grp_Category)
        Me.TabPage3.Location = New System.Drawing.Point(4, 30)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(823, 527)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Cost Category"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.ForeColor = System.Drawing.Color.Blue
        Me.Label31.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label31.Location = New System.Drawing.Point(601, 500)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(93, 16)
        Me.Label31.TabIndex = 246
        Me.Label31.Text = "(CUSTOMIZE)"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label26.Location = New System.Drawing.Point(16, 129)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(56, 16)
        Me.Label26.TabIndex = 245
        Me.Label26.Text = "STEP 3:"
        '
        'Chk_Vch_SelectAll
        '
        Me.Chk_Vch_SelectAll.AutoSize = True
        Me.Chk_Vch_SelectAll.Location = New System.Drawing.Point(203, 286)
        Me.Chk_Vch_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Vch_SelectAll.Name = "Chk_Vch_SelectAll"
        Me.Chk_Vch_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Vch_SelectAll.TabIndex = 196
        Me.Chk_Vch_SelectAll.Text = "Select All"
        Me.Chk_Vch_SelectAll.UseVisualStyleBackColor = True
        Me.Chk_Vch_SelectAll.Visible = False
        '
        'CC_Chk_Ext_VchType
        '
        Me.CC_Chk_Ext_VchType.CheckOnClick = True
        Me.CC_Chk_Ext_VchType.FormattingEnabled = True
        Me.CC_Chk_Ext_VchType.Location = New System.Drawing.Point(203, 161)
        Me.CC_Chk_Ext_VchType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Ext_VchType.Name = "CC_Chk_Ext_VchType"
        Me.CC_Chk_Ext_VchType.Size = New System.Drawing.Size(264, 106)
        Me.CC_Chk_Ext_VchType.TabIndex = 193
        Me.CC_Chk_Ext_VchType.Visible = False
        '
        'CC_Rb_Ext_Select
        '
        Me.CC_Rb_Ext_Select.AutoSize = True
        Me.CC_Rb_Ext_Select.Location = New System.Drawing.Point(279, 129)
        Me.CC_Rb_Ext_Select.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_Ext_Select.Name = "CC_Rb_Ext_Select"
        Me.CC_Rb_Ext_Select.Size = New System.Drawing.Size(76, 20)
        Me.CC_Rb_Ext_Select.TabIndex = 195
        Me.CC_Rb_Ext_Select.Text = "Specific"
        Me.CC_Rb_Ext_Select.UseVisualStyleBackColor = True
        '
        'CC_Rb_Ext_All
        '
        Me.CC_Rb_Ext_All.AutoSize = True
        Me.CC_Rb_Ext_All.Checked = True
        Me.CC_Rb_Ext_All.Location = New System.Drawing.Point(203, 129)
        Me.CC_Rb_Ext_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_Ext_All.Name = "CC_Rb_Ext_All"
        Me.CC_Rb_Ext_All.Size = New System.Drawing.Size(43, 20)
        Me.CC_Rb_Ext_All.TabIndex = 194
        Me.CC_Rb_Ext_All.TabStop = True
        Me.CC_Rb_Ext_All.Text = "All"
        Me.CC_Rb_Ext_All.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(32, 155)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(139, 16)
        Me.Label16.TabIndex = 192
        Me.Label16.Text = "Select Voucher Type :"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn109, Me.DataGridViewTextBoxColumn110, Me.DataGridViewTextBoxColumn111, Me.DataGridViewTextBoxColumn112, Me.DataGridViewTextBoxColumn113, Me.DataGridViewTextBoxColumn114, Me.DataGridViewTextBoxColumn115, Me.DataGridViewTextBoxColumn116, Me.DataGridViewTextBoxColumn117, Me.DataGridViewTextBoxColumn118, Me.DataGridViewTextBoxColumn119, Me.DataGridViewTextBoxColumn120, Me.DataGridViewTextBoxColumn121, Me.DataGridViewTextBoxColumn122, Me.DataGridViewTextBoxColumn123, Me.DataGridViewTextBoxColumn124, Me.DataGridViewTextBoxColumn125, Me.DataGridViewTextBoxColumn126, Me.DataGridViewTextBoxColumn127, Me.DataGridViewTextBoxColumn128, Me.DataGridViewTextBoxColumn129, Me.DataGridViewTextBoxColumn130, Me.DataGridViewTextBoxColumn131, Me.DataGridViewTextBoxColumn132, Me.DataGridViewTextBoxColumn133, Me.DataGridViewTextBoxColumn134, Me.DataGridViewTextBoxColumn135, Me.DataGridViewTextBoxColumn136, Me.DataGridViewTextBoxColumn137, Me.DataGridViewTextBoxColumn138})
        Me.DataGridView1.GridColor = System.Drawing.Color.Gray
        Me.DataGridView1.Location = New System.Drawing.Point(20, 383)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(116, 36)
        Me.DataGridView1.TabIndex = 191
        Me.DataGridView1.Visible = False
        '
        'DataGridViewTextBoxColumn109
        '
        Me.DataGridViewTextBoxColumn109.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn109.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn109.Name = "DataGridViewTextBoxColumn109"
        Me.DataGridViewTextBoxColumn109.ReadOnly = True
        Me.DataGridViewTextBoxColumn109.Width = 125
        '
        'DataGridViewTextBoxColumn110
        '
        Me.DataGridViewTextBoxColumn110.HeaderText = "Ledger Name"
    End Sub

End Class
