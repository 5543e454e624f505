Partial Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_PayRoll_Transactions))
        Me.Chk_PartyLedgerName = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_Narration = New System.Windows.Forms.CheckBox()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Extract = New System.Windows.Forms.TabPage()
        Me.Grp_SelectOptions = New System.Windows.Forms.GroupBox()
        Me.Rb_SelectedOptions = New System.Windows.Forms.RadioButton()
        Me.Rb_DefaultOptions = New System.Windows.Forms.RadioButton()
        Me.Chk_Ext_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Grp_Payroll_Period = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Ext_StrDate = New System.Windows.Forms.DateTimePicker()
        Me.Ext_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Chk_Ext_Parent = New System.Windows.Forms.CheckBox()
        Me.Grp_SelectLedgers = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Cb_PrimaryGroupList = New System.Windows.Forms.ComboBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Rb_Exp_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_All_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Grp_SelectBy = New System.Windows.Forms.GroupBox()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Rb_Group = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Ext_Par_Clear = New System.Windows.Forms.Button()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup = New System.Windows.Forms.ComboBox()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Input.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Extract.SuspendLayout()
        Me.Grp_SelectOptions.SuspendLayout()
        Me.Grp_Payroll_Period.SuspendLayout()
        Me.Grp_SelectLedgers.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.Grp_SelectBy.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Containing.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chk_PartyLedgerName
        '
        Me.Chk_PartyLedgerName.AutoSize = True
        Me.Chk_PartyLedgerName.Location = New System.Drawing.Point(232, 299)
        Me.Chk_PartyLedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PartyLedgerName.Name = "Chk_PartyLedgerName"
        Me.Chk_PartyLedgerName.Size = New System.Drawing.Size(189, 20)
        Me.Chk_PartyLedgerName.TabIndex = 13
        Me.Chk_PartyLedgerName.Text = "Show Party Ledger Names"
        Me.Chk_PartyLedgerName.UseVisualStyleBackColor = True
        Me.Chk_PartyLedgerName.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 203)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Select the Optional Fields :"
        '
        'Chk_Narration
        '
        Me.Chk_Narration.AutoSize = True
        Me.Chk_Narration.Location = New System.Drawing.Point(356, 267)
        Me.Chk_Narration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Narration.Name = "Chk_Narration"
        Me.Chk_Narration.Size = New System.Drawing.Size(127, 20)
        Me.Chk_Narration.TabIndex = 12
        Me.Chk_Narration.Text = "Show Narrations"
        Me.Chk_Narration.UseVisualStyleBackColor = True
        Me.Chk_Narration.Visible = False
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_Trans_PriGrp)
        Me.Input.Controls.Add(Me.Chk_Trans_Parent)
        Me.Input.Controls.Add(Me.Chk_Trendlines)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.DGV_Display)
        Me.Input.Controls.Add(Me.Chk_PartyLedgerName)
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Chk_Narration)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(516, 493)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Chk_Trans_PriGrp
        '
        Me.Chk_Trans_PriGrp.AutoSize = True
        Me.Chk_Trans_PriGrp.Location = New System.Drawing.Point(232, 235)
        Me.Chk_Trans_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_PriGrp.Name = "Chk_Trans_PriGrp"
        Me.Chk_Trans_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp.TabIndex = 171
        Me.Chk_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent
        '
        Me.Chk_Trans_Parent.AutoSize = True
        Me.Chk_Trans_Parent.Location = New System.Drawing.Point(232, 203)
        Me.Chk_Trans_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trans_Parent.Name = "Chk_Trans_Parent"
        Me.Chk_Trans_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent.TabIndex = 170
        Me.Chk_Trans_Parent.Text = "Parent"
        Me.Chk_Trans_Parent.UseVisualStyleBackColor = True
        '
        'Chk_Trendlines
        '
        Me.Chk_Trendlines.AutoSize = True
        Me.Chk_Trendlines.Location = New System.Drawing.Point(232, 267)
        Me.Chk_Trendlines.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Trendlines.Name = "Chk_Trendlines"
        Me.Chk_Trendlines.Size = New System.Drawing.Size(93, 20)
        Me.Chk_Trendlines.TabIndex = 110
        Me.Chk_Trendlines.Text = "Trendlines"
        Me.Chk_Trendlines.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox3.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 16)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(477, 176)
        Me.GroupBox3.TabIndex = 47
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period"
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(417, 22)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(48, 22)
        Me.Txt_EndingPeriod.TabIndex = 41
        Me.Txt_EndingPeriod.Visible = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(357, 22)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(51, 22)
        Me.Txt_StartingPeriod.TabIndex = 40
        Me.Txt_StartingPeriod.Visible = False
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(40, 23)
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
        Me.GroupBox4.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox4.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Location = New System.Drawing.Point(132, 62)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(335, 94)
        Me.GroupBox4.TabIndex = 39
        Me.GroupBox4.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 59)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(160, 59)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(164, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(164, 22)
        Me.Dtp_StartDate.TabIndex = 29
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
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(200, 23)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10})
        Me.DGV_Display.Location = New System.Drawing.Point(28, 240)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(48, 33)
        Me.DGV_Display.TabIndex = 19
        Me.DGV_Display.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "Ledger Name"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column3
        '
        Me.Column3.HeaderText = "Vch Type"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "Vch Number"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "PartyLedgerName"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Narration"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Parent"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "PrimaryGroup"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(532, 594)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 539)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(524, 51)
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
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(421, 4)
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
        Me.cmdOK.Location = New System.Drawing.Point(314, 4)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 43)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.Extract)
        Me.TabControl1.DisplayStyle = Global.System.Windows.Forms.TabStyle.Chrome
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
        Me.TabControl1.Size = New System.Drawing.Size(524, 527)
        Me.TabControl1.TabIndex = 4
        '
        'Extract
        '
        Me.Extract.BackColor = System.Drawing.SystemColors.Control
        Me.Extract.Controls.Add(Me.Grp_SelectOptions)
        Me.Extract.Controls.Add(Me.Chk_Ext_PriGrp)
        Me.Extract.Controls.Add(Me.Grp_Payroll_Period)
        Me.Extract.Controls.Add(Me.Chk_Ext_Parent)
        Me.Extract.Controls.Add(Me.Grp_SelectLedgers)
        Me.Extract.Controls.Add(Me.Grp_Grouped)
        Me.Extract.Controls.Add(Me.Grp_Containing)
        Me.Extract.Controls.Add(Me.Grp_Equal)
        Me.Extract.Location = New System.Drawing.Point(4, 30)
        Me.Extract.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Extract.Name = "Extract"
        Me.Extract.Size = New System.Drawing.Size(516, 494)
        Me.Extract.TabIndex = 1
        Me.Extract.Text = "Extract"
        '
        'Grp_SelectOptions
        '
        Me.Grp_SelectOptions.Controls.Add(Me.Rb_SelectedOptions)
        Me.Grp_SelectOptions.Controls.Add(Me.Rb_DefaultOptions)
        Me.Grp_SelectOptions.Location = New System.Drawing.Point(25, 5)
        Me.Grp_SelectOptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectOptions.Name = "Grp_SelectOptions"
        Me.Grp_SelectOptions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectOptions.Size = New System.Drawing.Size(481, 43)
        Me.Grp_SelectOptions.TabIndex = 176
        Me.Grp_SelectOptions.TabStop = False
        Me.Grp_SelectOptions.Text = "Extract Using :"
        '
        'Rb_SelectedOptions
        '
        Me.Rb_SelectedOptions.AutoSize = True
        Me.Rb_SelectedOptions.Location = New System.Drawing.Point(268, 17)
        Me.Rb_SelectedOptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_SelectedOptions.Name = "Rb_SelectedOptions"
        Me.Rb_SelectedOptions.Size = New System.Drawing.Size(85, 20)
        Me.Rb_SelectedOptions.TabIndex = 1
        Me.Rb_SelectedOptions.Text = "DayBook"
        Me.Rb_SelectedOptions.UseVisualStyleBackColor = True
        '
        'Rb_DefaultOptions
        '
        Me.Rb_DefaultOptions.AutoSize = True
        Me.Rb_DefaultOptions.Checked = True
        Me.Rb_DefaultOptions.Location = New System.Drawing.Point(105, 17)
        Me.Rb_DefaultOptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DefaultOptions.Name = "Rb_DefaultOptions"
        Me.Rb_DefaultOptions.Size = New System.Drawing.Size(70, 20)
        Me.Rb_DefaultOptions.TabIndex = 0
        Me.Rb_DefaultOptions.TabStop = True
        Me.Rb_DefaultOptions.Text = "Default"
        Me.Rb_DefaultOptions.UseVisualStyleBackColor = True
        '
        'Chk_Ext_PriGrp
        '
        Me.Chk_Ext_PriGrp.AutoSize = True
        Me.Chk_Ext_PriGrp.Location = New System.Drawing.Point(127, 462)
        Me.Chk_Ext_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_PriGrp.Name = "Chk_Ext_PriGrp"
        Me.Chk_Ext_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Ext_PriGrp.TabIndex = 175
        Me.Chk_Ext_PriGrp.Text = "Primary Group"
        Me.Chk_Ext_PriGrp.UseVisualStyleBackColor = True
        '
        'Grp_Payroll_Period
        '
        Me.Grp_Payroll_Period.Controls.Add(Me.Label1)
        Me.Grp_Payroll_Period.Controls.Add(Me.Label5)
        Me.Grp_Payroll_Period.Controls.Add(Me.Ext_StrDate)
        Me.Grp_Payroll_Period.Controls.Add(Me.Ext_EndDate)
        Me.Grp_Payroll_Period.Location = New System.Drawing.Point(25, 54)
        Me.Grp_Payroll_Period.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Payroll_Period.Name = "Grp_Payroll_Period"
        Me.Grp_Payroll_Period.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Payroll_Period.Size = New System.Drawing.Size(481, 86)
        Me.Grp_Payroll_Period.TabIndex = 110
        Me.Grp_Payroll_Period.TabStop = False
        Me.Grp_Payroll_Period.Text = "Period"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 53)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fin. Year End :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(36, 23)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 16)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Fin. Year Beginning :"
        '
        'Ext_StrDate
        '
        Me.Ext_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_StrDate.Location = New System.Drawing.Point(193, 23)
        Me.Ext_StrDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Ext_StrDate.Name = "Ext_StrDate"
        Me.Ext_StrDate.Size = New System.Drawing.Size(199, 22)
        Me.Ext_StrDate.TabIndex = 29
        '
        'Ext_EndDate
        '
        Me.Ext_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_EndDate.Location = New System.Drawing.Point(193, 53)
        Me.Ext_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Ext_EndDate.Name = "Ext_EndDate"
        Me.Ext_EndDate.Size = New System.Drawing.Size(199, 22)
        Me.Ext_EndDate.TabIndex = 30
        '
        'Chk_Ext_Parent
        '
        Me.Chk_Ext_Parent.AutoSize = True
        Me.Chk_Ext_Parent.Location = New System.Drawing.Point(25, 462)
        Me.Chk_Ext_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Ext_Parent.Name = "Chk_Ext_Parent"
        Me.Chk_Ext_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Ext_Parent.TabIndex = 174
        Me.Chk_Ext_Parent.Text = "Parent"
        Me.Chk_Ext_Parent.UseVisualStyleBackColor = True
        '
        'Grp_SelectLedgers
        '
        Me.Grp_SelectLedgers.Controls.Add(Me.GroupBox9)
        Me.Grp_SelectLedgers.Controls.Add(Me.Rb_Exp_Ledgers)
        Me.Grp_SelectLedgers.Controls.Add(Me.Rb_All_Ledgers)
        Me.Grp_SelectLedgers.Controls.Add(Me.Grp_SelectBy)
        Me.Grp_SelectLedgers.Location = New System.Drawing.Point(25, 146)
        Me.Grp_SelectLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectLedgers.Name = "Grp_SelectLedgers"
        Me.Grp_SelectLedgers.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectLedgers.Size = New System.Drawing.Size(481, 98)
        Me.Grp_SelectLedgers.TabIndex = 109
        Me.Grp_SelectLedgers.TabStop = False
        Me.Grp_SelectLedgers.Text = "Select Ledgers :"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Cb_PrimaryGroupList)
        Me.GroupBox9.Controls.Add(Me.Chk_PrimaryGroup)
        Me.GroupBox9.Location = New System.Drawing.Point(204, 9)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(273, 42)
        Me.GroupBox9.TabIndex = 81
        Me.GroupBox9.TabStop = False
        '
        'Cb_PrimaryGroupList
        '
        Me.Cb_PrimaryGroupList.FormattingEnabled = True
        Me.Cb_PrimaryGroupList.Location = New System.Drawing.Point(96, 11)
        Me.Cb_PrimaryGroupList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Me.Cb_PrimaryGroupList.Size = New System.Drawing.Size(172, 24)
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
        Me.Rb_Exp_Ledgers.Location = New System.Drawing.Point(104, 22)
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
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Group)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(8, 50)
        Me.Grp_SelectBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Size = New System.Drawing.Size(455, 42)
        Me.Grp_SelectBy.TabIndex = 80
        Me.Grp_SelectBy.TabStop = False
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(303, 14)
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
        Me.Rb_Ledger.Location = New System.Drawing.Point(152, 14)
        Me.Rb_Ledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.DGV_DisplayExt)
        Me.Grp_Grouped.Controls.Add(Me.Btn_Ext_Par_Clear)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Location = New System.Drawing.Point(25, 251)
        Me.Grp_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Size = New System.Drawing.Size(481, 207)
        Me.Grp_Grouped.TabIndex = 107
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(8, 85)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(65, 26)
        Me.DGV_DisplayExt.TabIndex = 97
        Me.DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 125
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn40.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.Width = 125
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn41.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.Width = 125
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 125
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn54.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.Width = 125
        '
        'Btn_Ext_Par_Clear
        '
        Me.Btn_Ext_Par_Clear.Location = New System.Drawing.Point(352, 128)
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
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(352, 174)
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
        Me.Chk_Grpledger.Location = New System.Drawing.Point(100, 23)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(243, 157)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.FormattingEnabled = True
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(363, 34)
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
        Me.Grp_Containing.Location = New System.Drawing.Point(25, 251)
        Me.Grp_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Size = New System.Drawing.Size(481, 207)
        Me.Grp_Containing.TabIndex = 108
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(256, 17)
        Me.Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(81, 20)
        Me.Txt_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(164, 22)
        Me.Txt_Containing.TabIndex = 2
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(345, 180)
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
        Me.Chk_Containing.Location = New System.Drawing.Point(81, 48)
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
        Me.Grp_Equal.Location = New System.Drawing.Point(25, 251)
        Me.Grp_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Size = New System.Drawing.Size(481, 207)
        Me.Grp_Equal.TabIndex = 106
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(352, 178)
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
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(101, 47)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(243, 140)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(101, 17)
        Me.Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'Frm_PayRoll_Transactions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 594)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_PayRoll_Transactions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Payroll Transactions"
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Extract.ResumeLayout(False)
        Me.Extract.PerformLayout()
        Me.Grp_SelectOptions.ResumeLayout(False)
        Me.Grp_SelectOptions.PerformLayout()
        Me.Grp_Payroll_Period.ResumeLayout(False)
        Me.Grp_Payroll_Period.PerformLayout()
        Me.Grp_SelectLedgers.ResumeLayout(False)
        Me.Grp_SelectLedgers.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


End Class
