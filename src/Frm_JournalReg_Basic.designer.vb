Partial Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_JournalReg_Basic))
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_Trans_PriGrp_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines_Vch = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway_Vch = New System.Windows.Forms.RadioButton()
        Me.Grp_Vch_Period = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom_Vch = New System.Windows.Forms.RadioButton()
        Me.Chk_PartyLedgerName_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration_Vch = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Rb_Summary_Vch = New System.Windows.Forms.RadioButton()
        Me.Rb_Details_Vch = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DGV_Display_Vch = New System.Windows.Forms.DataGridView()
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
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Grp_Vch_Period.SuspendLayout()
        CType(Me.DGV_Display_Vch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Party Name"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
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
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(376, 280)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_Trans_PriGrp_Vch)
        Me.Input.Controls.Add(Me.Chk_Trans_Parent_Vch)
        Me.Input.Controls.Add(Me.Chk_Trendlines_Vch)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.Chk_PartyLedgerName_Vch)
        Me.Input.Controls.Add(Me.Chk_Narration_Vch)
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Rb_Summary_Vch)
        Me.Input.Controls.Add(Me.Rb_Details_Vch)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Controls.Add(Me.DGV_Display_Vch)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(368, 249)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Chk_Trans_PriGrp_Vch
        '
        Me.Chk_Trans_PriGrp_Vch.AutoSize = True
        Me.Chk_Trans_PriGrp_Vch.Location = New System.Drawing.Point(132, 209)
        Me.Chk_Trans_PriGrp_Vch.Name = "Chk_Trans_PriGrp_Vch"
        Me.Chk_Trans_PriGrp_Vch.Size = New System.Drawing.Size(92, 17)
        Me.Chk_Trans_PriGrp_Vch.TabIndex = 173
        Me.Chk_Trans_PriGrp_Vch.Text = "Primary Group"
        Me.Chk_Trans_PriGrp_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent_Vch
        '
        Me.Chk_Trans_Parent_Vch.AutoSize = True
        Me.Chk_Trans_Parent_Vch.Location = New System.Drawing.Point(132, 191)
        Me.Chk_Trans_Parent_Vch.Name = "Chk_Trans_Parent_Vch"
        Me.Chk_Trans_Parent_Vch.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Trans_Parent_Vch.TabIndex = 172
        Me.Chk_Trans_Parent_Vch.Text = "Parent"
        Me.Chk_Trans_Parent_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Trendlines_Vch
        '
        Me.Chk_Trendlines_Vch.AutoSize = True
        Me.Chk_Trendlines_Vch.Location = New System.Drawing.Point(132, 227)
        Me.Chk_Trendlines_Vch.Name = "Chk_Trendlines_Vch"
        Me.Chk_Trendlines_Vch.Size = New System.Drawing.Size(75, 17)
        Me.Chk_Trendlines_Vch.TabIndex = 111
        Me.Chk_Trendlines_Vch.Text = "Trendlines"
        Me.Chk_Trendlines_Vch.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway_Vch)
        Me.GroupBox3.Controls.Add(Me.Grp_Vch_Period)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom_Vch)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(356, 105)
        Me.GroupBox3.TabIndex = 44
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period"
        '
        'Rb_TallyGateway_Vch
        '
        Me.Rb_TallyGateway_Vch.AutoSize = True
        Me.Rb_TallyGateway_Vch.Checked = True
        Me.Rb_TallyGateway_Vch.Location = New System.Drawing.Point(30, 19)
        Me.Rb_TallyGateway_Vch.Name = "Rb_TallyGateway_Vch"
        Me.Rb_TallyGateway_Vch.Size = New System.Drawing.Size(100, 17)
        Me.Rb_TallyGateway_Vch.TabIndex = 37
        Me.Rb_TallyGateway_Vch.TabStop = True
        Me.Rb_TallyGateway_Vch.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Vch.UseVisualStyleBackColor = True
        '
        'Grp_Vch_Period
        '
        Me.Grp_Vch_Period.Controls.Add(Me.Label2)
        Me.Grp_Vch_Period.Controls.Add(Me.Dtp_EndDate_Vch)
        Me.Grp_Vch_Period.Controls.Add(Me.Dtp_StartDate_Vch)
        Me.Grp_Vch_Period.Controls.Add(Me.Label6)
        Me.Grp_Vch_Period.Location = New System.Drawing.Point(99, 38)
        Me.Grp_Vch_Period.Name = "Grp_Vch_Period"
        Me.Grp_Vch_Period.Size = New System.Drawing.Size(254, 64)
        Me.Grp_Vch_Period.TabIndex = 39
        Me.Grp_Vch_Period.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Vch
        '
        Me.Dtp_EndDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Vch.Location = New System.Drawing.Point(120, 39)
        Me.Dtp_EndDate_Vch.Name = "Dtp_EndDate_Vch"
        Me.Dtp_EndDate_Vch.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_EndDate_Vch.TabIndex = 30
        '
        'Dtp_StartDate_Vch
        '
        Me.Dtp_StartDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Vch.Location = New System.Drawing.Point(120, 13)
        Me.Dtp_StartDate_Vch.Name = "Dtp_StartDate_Vch"
        Me.Dtp_StartDate_Vch.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_StartDate_Vch.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Rb_Custom_Vch
        '
        Me.Rb_Custom_Vch.AutoSize = True
        Me.Rb_Custom_Vch.Location = New System.Drawing.Point(158, 19)
        Me.Rb_Custom_Vch.Name = "Rb_Custom_Vch"
        Me.Rb_Custom_Vch.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Custom_Vch.TabIndex = 38
        Me.Rb_Custom_Vch.Text = "Custom Period"
        Me.Rb_Custom_Vch.UseVisualStyleBackColor = True
        '
        'Chk_PartyLedgerName_Vch
        '
        Me.Chk_PartyLedgerName_Vch.AutoSize = True
        Me.Chk_PartyLedgerName_Vch.Checked = True
        Me.Chk_PartyLedgerName_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedgerName_Vch.Location = New System.Drawing.Point(132, 173)
        Me.Chk_PartyLedgerName_Vch.Name = "Chk_PartyLedgerName_Vch"
        Me.Chk_PartyLedgerName_Vch.Size = New System.Drawing.Size(152, 17)
        Me.Chk_PartyLedgerName_Vch.TabIndex = 34
        Me.Chk_PartyLedgerName_Vch.Text = "Show Party Ledger Names"
        Me.Chk_PartyLedgerName_Vch.UseVisualStyleBackColor = True
        '
        'Chk_Narration_Vch
        '
        Me.Chk_Narration_Vch.AutoSize = True
        Me.Chk_Narration_Vch.Checked = True
        Me.Chk_Narration_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration_Vch.Location = New System.Drawing.Point(132, 155)
        Me.Chk_Narration_Vch.Name = "Chk_Narration_Vch"
        Me.Chk_Narration_Vch.Size = New System.Drawing.Size(104, 17)
        Me.Chk_Narration_Vch.TabIndex = 33
        Me.Chk_Narration_Vch.Text = "Show Narrations"
        Me.Chk_Narration_Vch.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(33, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Select the Optional Fields :"
        '
        'Rb_Summary_Vch
        '
        Me.Rb_Summary_Vch.AutoSize = True
        Me.Rb_Summary_Vch.Location = New System.Drawing.Point(216, 114)
        Me.Rb_Summary_Vch.Name = "Rb_Summary_Vch"
        Me.Rb_Summary_Vch.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary_Vch.TabIndex = 25
        Me.Rb_Summary_Vch.Text = "Summary"
        Me.Rb_Summary_Vch.UseVisualStyleBackColor = True
        '
        'Rb_Details_Vch
        '
        Me.Rb_Details_Vch.AutoSize = True
        Me.Rb_Details_Vch.Checked = True
        Me.Rb_Details_Vch.Location = New System.Drawing.Point(132, 114)
        Me.Rb_Details_Vch.Name = "Rb_Details_Vch"
        Me.Rb_Details_Vch.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details_Vch.TabIndex = 24
        Me.Rb_Details_Vch.TabStop = True
        Me.Rb_Details_Vch.Text = "Details"
        Me.Rb_Details_Vch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Display Option:"
        '
        'DGV_Display_Vch
        '
        Me.DGV_Display_Vch.AllowUserToAddRows = False
        Me.DGV_Display_Vch.AllowUserToDeleteRows = False
        Me.DGV_Display_Vch.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_Vch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Vch.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10})
        Me.DGV_Display_Vch.Location = New System.Drawing.Point(31, 161)
        Me.DGV_Display_Vch.Name = "DGV_Display_Vch"
        Me.DGV_Display_Vch.ReadOnly = True
        Me.DGV_Display_Vch.Size = New System.Drawing.Size(60, 34)
        Me.DGV_Display_Vch.TabIndex = 19
        Me.DGV_Display_Vch.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column3
        '
        Me.Column3.HeaderText = "Vch Type"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "Vch No."
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit Amount"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit Amount"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "PartyName"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "Narration"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "Parent"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column10
        '
        Me.Column10.HeaderText = "PrimaryGroup"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(382, 334)
        Me.TableLayoutPanel1.TabIndex = 15
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 289)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(376, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(83, 3)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 36)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(299, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(3, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(74, 36)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(219, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Frm_JournalReg_Basic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 334)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_JournalReg_Basic"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Journal Vouchers"
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Grp_Vch_Period.ResumeLayout(False)
        Me.Grp_Vch_Period.PerformLayout()
        CType(Me.DGV_Display_Vch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Rb_Summary_Vch As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details_Vch As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DGV_Display_Vch As System.Windows.Forms.DataGridView

End Class
