Partial Class DayBook_Ledger
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DayBook_Ledger))
        Me.Chk_VoucherType = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Txt_FileName = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.DGV_Payroll = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Btn_LoadGroup = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Btn_Load = New System.Windows.Forms.Button()
        Me.Txt_LedgerName = New System.Windows.Forms.TextBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Grp_Contains = New System.Windows.Forms.GroupBox()
        Me.Txt_ContainOption = New System.Windows.Forms.TextBox()
        Me.Cbo_Filter = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Dgv_Ledger = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Browse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Payroll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        Me.Grp_Contains.SuspendLayout()
        CType(Me.Dgv_Ledger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Chk_VoucherType
        '
        Me.Chk_VoucherType.CheckOnClick = True
        Me.Chk_VoucherType.FormattingEnabled = True
        Me.Chk_VoucherType.Items.AddRange(New Object() {"ALL", "JOURNAL", "RECEIPT", "PAYMENT", "CONTRA", "SALES", "PURCHASE", "PAYROLL", "OTHER VOUCHER TYPES"})
        Me.Chk_VoucherType.Location = New System.Drawing.Point(189, 192)
        Me.Chk_VoucherType.Name = "Chk_VoucherType"
        Me.Chk_VoucherType.Size = New System.Drawing.Size(193, 139)
        Me.Chk_VoucherType.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Select the Voucher Type :"
        '
        'Txt_FileName
        '
        Me.Txt_FileName.Location = New System.Drawing.Point(80, 262)
        Me.Txt_FileName.Multiline = True
        Me.Txt_FileName.Name = "Txt_FileName"
        Me.Txt_FileName.ReadOnly = True
        Me.Txt_FileName.Size = New System.Drawing.Size(51, 20)
        Me.Txt_FileName.TabIndex = 8
        Me.Txt_FileName.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(540, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.DGV_Display, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 377)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(617, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        Me.DGV_Display.Location = New System.Drawing.Point(83, 3)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.Size = New System.Drawing.Size(35, 34)
        Me.DGV_Display.TabIndex = 9
        Me.DGV_Display.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Ledger Name"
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
        Me.Column4.HeaderText = "Vch Number"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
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
        'Column7
        '
        Me.Column7.HeaderText = "Party Ledger Name"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "Narration"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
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
        Me.cmdOK.Location = New System.Drawing.Point(460, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'DGV_Payroll
        '
        Me.DGV_Payroll.AllowUserToAddRows = False
        Me.DGV_Payroll.AllowUserToDeleteRows = False
        Me.DGV_Payroll.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Payroll.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Payroll.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16})
        Me.DGV_Payroll.Location = New System.Drawing.Point(29, 208)
        Me.DGV_Payroll.Name = "DGV_Payroll"
        Me.DGV_Payroll.ReadOnly = True
        Me.DGV_Payroll.Size = New System.Drawing.Size(83, 24)
        Me.DGV_Payroll.TabIndex = 10
        Me.DGV_Payroll.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 350
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch TYpe"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 150
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 350
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 150
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 150
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 150
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 150
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox3.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(24, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(358, 86)
        Me.GroupBox3.TabIndex = 47
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(70, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(165, 54)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(158, 20)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(165, 19)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(158, 20)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(42, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(623, 422)
        Me.TableLayoutPanel1.TabIndex = 10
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
        Me.TabControl1.Size = New System.Drawing.Size(617, 368)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Btn_LoadGroup)
        Me.Input.Controls.Add(Me.ComboBox1)
        Me.Input.Controls.Add(Me.Grp_Equal)
        Me.Input.Controls.Add(Me.Grp_Contains)
        Me.Input.Controls.Add(Me.Cbo_Filter)
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Dgv_Ledger)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.DGV_Payroll)
        Me.Input.Controls.Add(Me.Chk_VoucherType)
        Me.Input.Controls.Add(Me.Label2)
        Me.Input.Controls.Add(Me.Txt_FileName)
        Me.Input.Controls.Add(Me.Btn_Browse)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(609, 337)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Btn_LoadGroup
        '
        Me.Btn_LoadGroup.Location = New System.Drawing.Point(524, 42)
        Me.Btn_LoadGroup.Name = "Btn_LoadGroup"
        Me.Btn_LoadGroup.Size = New System.Drawing.Size(75, 23)
        Me.Btn_LoadGroup.TabIndex = 58
        Me.Btn_LoadGroup.Text = "Load Group"
        Me.Btn_LoadGroup.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(388, 16)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(213, 21)
        Me.ComboBox1.TabIndex = 57
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Btn_Load)
        Me.Grp_Equal.Controls.Add(Me.Txt_LedgerName)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(388, 67)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Size = New System.Drawing.Size(213, 264)
        Me.Grp_Equal.TabIndex = 56
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Select Options :"
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(23, 43)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(183, 184)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Btn_Load
        '
        Me.Btn_Load.Location = New System.Drawing.Point(23, 231)
        Me.Btn_Load.Name = "Btn_Load"
        Me.Btn_Load.Size = New System.Drawing.Size(89, 23)
        Me.Btn_Load.TabIndex = 51
        Me.Btn_Load.Text = "Load Ledger"
        Me.Btn_Load.UseVisualStyleBackColor = True
        Me.Btn_Load.Visible = False
        '
        'Txt_LedgerName
        '
        Me.Txt_LedgerName.Location = New System.Drawing.Point(118, 231)
        Me.Txt_LedgerName.Name = "Txt_LedgerName"
        Me.Txt_LedgerName.Size = New System.Drawing.Size(70, 20)
        Me.Txt_LedgerName.TabIndex = 11
        Me.Txt_LedgerName.Visible = False
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(23, 19)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'Grp_Contains
        '
        Me.Grp_Contains.Controls.Add(Me.Txt_ContainOption)
        Me.Grp_Contains.Location = New System.Drawing.Point(89, 42)
        Me.Grp_Contains.Name = "Grp_Contains"
        Me.Grp_Contains.Size = New System.Drawing.Size(282, 43)
        Me.Grp_Contains.TabIndex = 11
        Me.Grp_Contains.TabStop = False
        Me.Grp_Contains.Text = "Select Option :"
        '
        'Txt_ContainOption
        '
        Me.Txt_ContainOption.Location = New System.Drawing.Point(100, 13)
        Me.Txt_ContainOption.Name = "Txt_ContainOption"
        Me.Txt_ContainOption.Size = New System.Drawing.Size(158, 20)
        Me.Txt_ContainOption.TabIndex = 54
        '
        'Cbo_Filter
        '
        Me.Cbo_Filter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Filter.FormattingEnabled = True
        Me.Cbo_Filter.Location = New System.Drawing.Point(189, 16)
        Me.Cbo_Filter.Name = "Cbo_Filter"
        Me.Cbo_Filter.Size = New System.Drawing.Size(158, 21)
        Me.Cbo_Filter.TabIndex = 55
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(97, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Filter Options :"
        '
        'Dgv_Ledger
        '
        Me.Dgv_Ledger.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Ledger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Ledger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_Ledger.Location = New System.Drawing.Point(29, 288)
        Me.Dgv_Ledger.Name = "Dgv_Ledger"
        Me.Dgv_Ledger.Size = New System.Drawing.Size(131, 41)
        Me.Dgv_Ledger.TabIndex = 50
        Me.Dgv_Ledger.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "Ledger Name"
        Me.Column9.Name = "Column9"
        '
        'Btn_Browse
        '
        Me.Btn_Browse.Location = New System.Drawing.Point(29, 261)
        Me.Btn_Browse.Name = "Btn_Browse"
        Me.Btn_Browse.Size = New System.Drawing.Size(45, 20)
        Me.Btn_Browse.TabIndex = 7
        Me.Btn_Browse.Text = "Browse File"
        Me.Btn_Browse.UseVisualStyleBackColor = True
        Me.Btn_Browse.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 245)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select the Daybook Location :"
        Me.Label1.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch TYpe"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 150
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        '
        'DayBook_Ledger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 422)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DayBook_Ledger"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DayBook Ledger"
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Payroll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.Grp_Contains.ResumeLayout(False)
        Me.Grp_Contains.PerformLayout()
        CType(Me.Dgv_Ledger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
