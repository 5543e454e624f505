Partial Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SalesRegType2))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_SelectAll_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_SalesVoucher_Ext = New System.Windows.Forms.CheckBox()
        Me.Rb_Group_Ext = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DGV_SalesExtract = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_Custom_Ext = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway_Ext = New System.Windows.Forms.RadioButton()
        Me.DGV_Display_Ext = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Custom_Ext = New System.Windows.Forms.RadioButton()
        Me.Rb_Summary_Ext = New System.Windows.Forms.RadioButton()
        Me.Rb_Details_Ext = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_SE_Group = New System.Windows.Forms.CheckBox()
        Me.Chk_SE_Summary = New System.Windows.Forms.CheckBox()
        Me.Chk_SE_Details = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGV_SalesExtract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Custom_Ext.SuspendLayout()
        CType(Me.DGV_Display_Ext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(394, 296)
        Me.TableLayoutPanel1.TabIndex = 13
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 251)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(388, 42)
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
        Me.cmdCancel.Location = New System.Drawing.Point(311, 3)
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
        Me.cmdOK.Location = New System.Drawing.Point(231, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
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
        Me.TabControl1.Size = New System.Drawing.Size(388, 242)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_SelectAll_Ext)
        Me.Input.Controls.Add(Me.Chk_SalesVoucher_Ext)
        Me.Input.Controls.Add(Me.Rb_Group_Ext)
        Me.Input.Controls.Add(Me.GroupBox2)
        Me.Input.Controls.Add(Me.Rb_Summary_Ext)
        Me.Input.Controls.Add(Me.Rb_Details_Ext)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(380, 211)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Chk_SelectAll_Ext
        '
        Me.Chk_SelectAll_Ext.AutoSize = True
        Me.Chk_SelectAll_Ext.Location = New System.Drawing.Point(117, 188)
        Me.Chk_SelectAll_Ext.Name = "Chk_SelectAll_Ext"
        Me.Chk_SelectAll_Ext.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll_Ext.TabIndex = 43
        Me.Chk_SelectAll_Ext.Text = "Select All"
        Me.Chk_SelectAll_Ext.UseVisualStyleBackColor = True
        '
        'Chk_SalesVoucher_Ext
        '
        Me.Chk_SalesVoucher_Ext.AutoSize = True
        Me.Chk_SalesVoucher_Ext.Checked = True
        Me.Chk_SalesVoucher_Ext.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_SalesVoucher_Ext.Location = New System.Drawing.Point(8, 188)
        Me.Chk_SalesVoucher_Ext.Name = "Chk_SalesVoucher_Ext"
        Me.Chk_SalesVoucher_Ext.Size = New System.Drawing.Size(100, 17)
        Me.Chk_SalesVoucher_Ext.TabIndex = 42
        Me.Chk_SalesVoucher_Ext.Text = "Sales Vouchers"
        Me.Chk_SalesVoucher_Ext.UseVisualStyleBackColor = True
        '
        'Rb_Group_Ext
        '
        Me.Rb_Group_Ext.AutoSize = True
        Me.Rb_Group_Ext.Location = New System.Drawing.Point(321, 187)
        Me.Rb_Group_Ext.Name = "Rb_Group_Ext"
        Me.Rb_Group_Ext.Size = New System.Drawing.Size(54, 17)
        Me.Rb_Group_Ext.TabIndex = 26
        Me.Rb_Group_Ext.Text = "Group"
        Me.Rb_Group_Ext.UseVisualStyleBackColor = True
        Me.Rb_Group_Ext.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DGV_SalesExtract)
        Me.GroupBox2.Controls.Add(Me.Grp_Custom_Ext)
        Me.GroupBox2.Controls.Add(Me.Rb_TallyGateway_Ext)
        Me.GroupBox2.Controls.Add(Me.DGV_Display_Ext)
        Me.GroupBox2.Controls.Add(Me.Rb_Custom_Ext)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(367, 121)
        Me.GroupBox2.TabIndex = 41
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Period"
        '
        'DGV_SalesExtract
        '
        Me.DGV_SalesExtract.AllowUserToAddRows = False
        Me.DGV_SalesExtract.AllowUserToDeleteRows = False
        Me.DGV_SalesExtract.BackgroundColor = System.Drawing.Color.White
        Me.DGV_SalesExtract.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SalesExtract.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.DataGridViewTextBoxColumn9, Me.Column3, Me.Column4, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14})
        Me.DGV_SalesExtract.Location = New System.Drawing.Point(7, 51)
        Me.DGV_SalesExtract.Name = "DGV_SalesExtract"
        Me.DGV_SalesExtract.ReadOnly = True
        Me.DGV_SalesExtract.Size = New System.Drawing.Size(44, 21)
        Me.DGV_SalesExtract.TabIndex = 41
        Me.DGV_SalesExtract.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 350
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
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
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
        'Column11
        '
        Me.Column11.HeaderText = "PartyGSTIN"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        Me.Column12.HeaderText = "GST_Registration_Type"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column13
        '
        Me.Column13.HeaderText = "State"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        '
        'Column14
        '
        Me.Column14.HeaderText = "Place_of_Supply"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        '
        'Grp_Custom_Ext
        '
        Me.Grp_Custom_Ext.Controls.Add(Me.Label2)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_EndDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Dtp_StartDate_Ext)
        Me.Grp_Custom_Ext.Controls.Add(Me.Label6)
        Me.Grp_Custom_Ext.Location = New System.Drawing.Point(109, 42)
        Me.Grp_Custom_Ext.Name = "Grp_Custom_Ext"
        Me.Grp_Custom_Ext.Size = New System.Drawing.Size(254, 76)
        Me.Grp_Custom_Ext.TabIndex = 40
        Me.Grp_Custom_Ext.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Ext
        '
        Me.Dtp_EndDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Ext.Location = New System.Drawing.Point(120, 48)
        Me.Dtp_EndDate_Ext.Name = "Dtp_EndDate_Ext"
        Me.Dtp_EndDate_Ext.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_EndDate_Ext.TabIndex = 30
        '
        'Dtp_StartDate_Ext
        '
        Me.Dtp_StartDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Ext.Location = New System.Drawing.Point(120, 13)
        Me.Dtp_StartDate_Ext.Name = "Dtp_StartDate_Ext"
        Me.Dtp_StartDate_Ext.Size = New System.Drawing.Size(125, 20)
        Me.Dtp_StartDate_Ext.TabIndex = 29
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
        'Rb_TallyGateway_Ext
        '
        Me.Rb_TallyGateway_Ext.AutoSize = True
        Me.Rb_TallyGateway_Ext.Checked = True
        Me.Rb_TallyGateway_Ext.Location = New System.Drawing.Point(30, 19)
        Me.Rb_TallyGateway_Ext.Name = "Rb_TallyGateway_Ext"
        Me.Rb_TallyGateway_Ext.Size = New System.Drawing.Size(100, 17)
        Me.Rb_TallyGateway_Ext.TabIndex = 37
        Me.Rb_TallyGateway_Ext.TabStop = True
        Me.Rb_TallyGateway_Ext.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Ext.UseVisualStyleBackColor = True
        '
        'DGV_Display_Ext
        '
        Me.DGV_Display_Ext.AllowUserToAddRows = False
        Me.DGV_Display_Ext.AllowUserToDeleteRows = False
        Me.DGV_Display_Ext.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_Ext.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Ext.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6})
        Me.DGV_Display_Ext.Location = New System.Drawing.Point(56, 51)
        Me.DGV_Display_Ext.Name = "DGV_Display_Ext"
        Me.DGV_Display_Ext.ReadOnly = True
        Me.DGV_Display_Ext.Size = New System.Drawing.Size(44, 21)
        Me.DGV_Display_Ext.TabIndex = 19
        Me.DGV_Display_Ext.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Rb_Custom_Ext
        '
        Me.Rb_Custom_Ext.AutoSize = True
        Me.Rb_Custom_Ext.Location = New System.Drawing.Point(155, 19)
        Me.Rb_Custom_Ext.Name = "Rb_Custom_Ext"
        Me.Rb_Custom_Ext.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Custom_Ext.TabIndex = 38
        Me.Rb_Custom_Ext.Text = "Custom Period"
        Me.Rb_Custom_Ext.UseVisualStyleBackColor = True
        '
        'Rb_Summary_Ext
        '
        Me.Rb_Summary_Ext.AutoSize = True
        Me.Rb_Summary_Ext.Location = New System.Drawing.Point(257, 187)
        Me.Rb_Summary_Ext.Name = "Rb_Summary_Ext"
        Me.Rb_Summary_Ext.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary_Ext.TabIndex = 25
        Me.Rb_Summary_Ext.Text = "Summary"
        Me.Rb_Summary_Ext.UseVisualStyleBackColor = True
        Me.Rb_Summary_Ext.Visible = False
        '
        'Rb_Details_Ext
        '
        Me.Rb_Details_Ext.AutoSize = True
        Me.Rb_Details_Ext.Location = New System.Drawing.Point(199, 187)
        Me.Rb_Details_Ext.Name = "Rb_Details_Ext"
        Me.Rb_Details_Ext.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details_Ext.TabIndex = 24
        Me.Rb_Details_Ext.Text = "Details"
        Me.Rb_Details_Ext.UseVisualStyleBackColor = True
        Me.Rb_Details_Ext.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_SE_Group)
        Me.GroupBox1.Controls.Add(Me.Chk_SE_Summary)
        Me.GroupBox1.Controls.Add(Me.Chk_SE_Details)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 129)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(367, 54)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Option :"
        '
        'Chk_SE_Group
        '
        Me.Chk_SE_Group.AutoSize = True
        Me.Chk_SE_Group.Location = New System.Drawing.Point(262, 23)
        Me.Chk_SE_Group.Name = "Chk_SE_Group"
        Me.Chk_SE_Group.Size = New System.Drawing.Size(55, 17)
        Me.Chk_SE_Group.TabIndex = 29
        Me.Chk_SE_Group.Text = "Group"
        Me.Chk_SE_Group.UseVisualStyleBackColor = True
        '
        'Chk_SE_Summary
        '
        Me.Chk_SE_Summary.AutoSize = True
        Me.Chk_SE_Summary.Location = New System.Drawing.Point(157, 23)
        Me.Chk_SE_Summary.Name = "Chk_SE_Summary"
        Me.Chk_SE_Summary.Size = New System.Drawing.Size(69, 17)
        Me.Chk_SE_Summary.TabIndex = 28
        Me.Chk_SE_Summary.Text = "Summary"
        Me.Chk_SE_Summary.UseVisualStyleBackColor = True
        '
        'Chk_SE_Details
        '
        Me.Chk_SE_Details.AutoSize = True
        Me.Chk_SE_Details.Location = New System.Drawing.Point(62, 23)
        Me.Chk_SE_Details.Name = "Chk_SE_Details"
        Me.Chk_SE_Details.Size = New System.Drawing.Size(58, 17)
        Me.Chk_SE_Details.TabIndex = 27
        Me.Chk_SE_Details.Text = "Details"
        Me.Chk_SE_Details.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_SalesRegType2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 296)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_SalesRegType2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sales - Extract of Register"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DGV_SalesExtract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Custom_Ext.ResumeLayout(False)
        Me.Grp_Custom_Ext.PerformLayout()
        CType(Me.DGV_Display_Ext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button

End Class
