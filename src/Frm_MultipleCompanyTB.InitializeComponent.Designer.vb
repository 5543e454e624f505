Partial Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_MultipleCompanyTB))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.chk_consCount = New System.Windows.Forms.CheckBox()
        Me.Chk_Append = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAllInclude = New System.Windows.Forms.CheckBox()
        Me.chk_Consolidate = New System.Windows.Forms.CheckBox()
        Me.Grp_OrderBy = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Cbo_OrderBy = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.rb_Ascending = New System.Windows.Forms.RadioButton()
        Me.rb_Descending = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Btn_Selectpath = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.Txt_WorkBookName = New System.Windows.Forms.TextBox()
        Me.Rb_ActiveWorkbook = New System.Windows.Forms.RadioButton()
        Me.Rb_NewWorkbook = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Chk_PriGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowPerc = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowOpBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowClBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowTrans = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_LedgerwithGroup = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Rb_Grouped = New System.Windows.Forms.RadioButton()
        Me.Rb_LedgerWise = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lstSelFlds = New System.Windows.Forms.ListBox()
        Me.ChkLB_AppendFiles = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Chlb_SummaryFld = New System.Windows.Forms.CheckedListBox()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_TrailBalance = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chk_SelectAllCompanies = New System.Windows.Forms.CheckBox()
        Me.lstRelationAppendFiles = New System.Windows.Forms.ListBox()
        Me.Clb_ListOfCompanies = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboAppendSecondaryFile = New System.Windows.Forms.ComboBox()
        Me.cboAppendPrimaryFile = New System.Windows.Forms.ComboBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.Grp_OrderBy.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_TrailBalance, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 52.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(676, 764)
        Me.TableLayoutPanel1.TabIndex = 17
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 716)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(668, 44)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(111, 4)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 36)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(565, 4)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(99, 36)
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
        Me.cmdHelp.Size = New System.Drawing.Size(99, 36)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(458, 4)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(668, 704)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GroupBox6)
        Me.Input.Controls.Add(Me.GroupBox8)
        Me.Input.Controls.Add(Me.Grp_OrderBy)
        Me.Input.Controls.Add(Me.GroupBox4)
        Me.Input.Controls.Add(Me.GroupBox2)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(660, 670)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox6.Controls.Add(Me.GroupBox10)
        Me.GroupBox6.Controls.Add(Me.Rb_Custom)
        Me.GroupBox6.Location = New System.Drawing.Point(9, 7)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(636, 116)
        Me.GroupBox6.TabIndex = 191
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Period"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(52, 18)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 76
        Me.Label9.Text = "STEP 1:"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(129, 16)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label7)
        Me.GroupBox10.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox10.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox10.Controls.Add(Me.Label8)
        Me.GroupBox10.Enabled = False
        Me.GroupBox10.Location = New System.Drawing.Point(231, 34)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Size = New System.Drawing.Size(339, 74)
        Me.GroupBox10.TabIndex = 39
        Me.GroupBox10.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(45, 43)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 16)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Fin. Year End :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(160, 43)
        Me.Dtp_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate.TabIndex = 29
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
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(311, 16)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.GroupBox9)
        Me.GroupBox8.Controls.Add(Me.Chk_IndexSheet)
        Me.GroupBox8.Controls.Add(Me.chk_consCount)
        Me.GroupBox8.Controls.Add(Me.Chk_Append)
        Me.GroupBox8.Controls.Add(Me.Chk_SelectAllInclude)
        Me.GroupBox8.Controls.Add(Me.chk_Consolidate)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 417)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(640, 62)
        Me.GroupBox8.TabIndex = 190
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Include :"
        '
        'GroupBox9
        '
        Me.GroupBox9.Location = New System.Drawing.Point(9, -128)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(392, 118)
        Me.GroupBox9.TabIndex = 36
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "GroupBox9"
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(131, 15)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 42
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'chk_consCount
        '
        Me.chk_consCount.AutoSize = True
        Me.chk_consCount.Location = New System.Drawing.Point(131, 36)
        Me.chk_consCount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_consCount.Name = "chk_consCount"
        Me.chk_consCount.Size = New System.Drawing.Size(63, 20)
        Me.chk_consCount.TabIndex = 188
        Me.chk_consCount.Text = "Count"
        Me.chk_consCount.UseVisualStyleBackColor = True
        Me.chk_consCount.Visible = False
        '
        'Chk_Append
        '
        Me.Chk_Append.AutoSize = True
        Me.Chk_Append.Checked = True
        Me.Chk_Append.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Append.Location = New System.Drawing.Point(256, 15)
        Me.Chk_Append.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Append.Name = "Chk_Append"
        Me.Chk_Append.Size = New System.Drawing.Size(77, 20)
        Me.Chk_Append.TabIndex = 43
        Me.Chk_Append.Text = "Append"
        Me.Chk_Append.UseVisualStyleBackColor = True
        Me.Chk_Append.Visible = False
        '
        'Chk_SelectAllInclude
        '
        Me.Chk_SelectAllInclude.AutoSize = True
        Me.Chk_SelectAllInclude.Location = New System.Drawing.Point(488, 36)
        Me.Chk_SelectAllInclude.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAllInclude.Name = "Chk_SelectAllInclude"
        Me.Chk_SelectAllInclude.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAllInclude.TabIndex = 187
        Me.Chk_SelectAllInclude.Text = "Select All"
        Me.Chk_SelectAllInclude.UseVisualStyleBackColor = True
        Me.Chk_SelectAllInclude.Visible = False
        '
        'chk_Consolidate
        '
        Me.chk_Consolidate.AutoSize = True
        Me.chk_Consolidate.Checked = True
        Me.chk_Consolidate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_Consolidate.Location = New System.Drawing.Point(367, 15)
        Me.chk_Consolidate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Consolidate.Name = "chk_Consolidate"
        Me.chk_Consolidate.Size = New System.Drawing.Size(101, 20)
        Me.chk_Consolidate.TabIndex = 185
        Me.chk_Consolidate.Text = "Consolidate"
        Me.chk_Consolidate.UseVisualStyleBackColor = True
        Me.chk_Consolidate.Visible = False
        '
        'Grp_OrderBy
        '
        Me.Grp_OrderBy.Controls.Add(Me.Label3)
        Me.Grp_OrderBy.Controls.Add(Me.Cbo_OrderBy)
        Me.Grp_OrderBy.Controls.Add(Me.GroupBox7)
        Me.Grp_OrderBy.Controls.Add(Me.rb_Ascending)
        Me.Grp_OrderBy.Controls.Add(Me.rb_Descending)
        Me.Grp_OrderBy.Location = New System.Drawing.Point(9, 486)
        Me.Grp_OrderBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OrderBy.Name = "Grp_OrderBy"
        Me.Grp_OrderBy.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_OrderBy.Size = New System.Drawing.Size(640, 57)
        Me.Grp_OrderBy.TabIndex = 189
        Me.Grp_OrderBy.TabStop = False
        Me.Grp_OrderBy.Text = "Order By :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(52, 23)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "STEP 5:"
        '
        'Cbo_OrderBy
        '
        Me.Cbo_OrderBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_OrderBy.FormattingEnabled = True
        Me.Cbo_OrderBy.Items.AddRange(New Object() {"Ledger Name", "Parent", "Closing Debit", "Closing Credit"})
        Me.Cbo_OrderBy.Location = New System.Drawing.Point(409, 20)
        Me.Cbo_OrderBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_OrderBy.Name = "Cbo_OrderBy"
        Me.Cbo_OrderBy.Size = New System.Drawing.Size(171, 24)
        Me.Cbo_OrderBy.TabIndex = 40
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(9, -128)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(392, 118)
        Me.GroupBox7.TabIndex = 36
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "GroupBox7"
        '
        'rb_Ascending
        '
        Me.rb_Ascending.AutoSize = True
        Me.rb_Ascending.Checked = True
        Me.rb_Ascending.Location = New System.Drawing.Point(129, 21)
        Me.rb_Ascending.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Ascending.Name = "rb_Ascending"
        Me.rb_Ascending.Size = New System.Drawing.Size(92, 20)
        Me.rb_Ascending.TabIndex = 24
        Me.rb_Ascending.TabStop = True
        Me.rb_Ascending.Text = "Ascending"
        Me.rb_Ascending.UseVisualStyleBackColor = True
        '
        'rb_Descending
        '
        Me.rb_Descending.AutoSize = True
        Me.rb_Descending.Location = New System.Drawing.Point(269, 21)
        Me.rb_Descending.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Descending.Name = "rb_Descending"
        Me.rb_Descending.Size = New System.Drawing.Size(101, 20)
        Me.rb_Descending.TabIndex = 23
        Me.rb_Descending.Text = "Descending"
        Me.rb_Descending.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Btn_Selectpath)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Txt_FolderPath)
        Me.GroupBox4.Controls.Add(Me.Txt_WorkBookName)
        Me.GroupBox4.Controls.Add(Me.Rb_ActiveWorkbook)
        Me.GroupBox4.Controls.Add(Me.Rb_NewWorkbook)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 550)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(636, 110)
        Me.GroupBox4.TabIndex = 186
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Display Result :"
        '
        'Btn_Selectpath
        '
        Me.Btn_Selectpath.Location = New System.Drawing.Point(481, 41)
        Me.Btn_Selectpath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Selectpath.Name = "Btn_Selectpath"
        Me.Btn_Selectpath.Size = New System.Drawing.Size(100, 27)
        Me.Btn_Selectpath.TabIndex = 81
        Me.Btn_Selectpath.Text = "Select path"
        Me.Btn_Selectpath.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(121, 75)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(116, 16)
        Me.Label6.TabIndex = 80
        Me.Label6.Text = "Workbook Name :"
        '
        'Txt_FolderPath
        '
        Me.Txt_FolderPath.Location = New System.Drawing.Point(125, 43)
        Me.Txt_FolderPath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_FolderPath.Name = "Txt_FolderPath"
        Me.Txt_FolderPath.Size = New System.Drawing.Size(347, 22)
        Me.Txt_FolderPath.TabIndex = 79
        '
        'Txt_WorkBookName
        '
        Me.Txt_WorkBookName.Location = New System.Drawing.Point(255, 75)
        Me.Txt_WorkBookName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_WorkBookName.Name = "Txt_WorkBookName"
        Me.Txt_WorkBookName.Size = New System.Drawing.Size(217, 22)
        Me.Txt_WorkBookName.TabIndex = 12
        '
        'Rb_ActiveWorkbook
        '
        Me.Rb_ActiveWorkbook.AutoSize = True
        Me.Rb_ActiveWorkbook.Checked = True
        Me.Rb_ActiveWorkbook.Location = New System.Drawing.Point(129, 15)
        Me.Rb_ActiveWorkbook.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_ActiveWorkbook.Name = "Rb_ActiveWorkbook"
        Me.Rb_ActiveWorkbook.Size = New System.Drawing.Size(131, 20)
        Me.Rb_ActiveWorkbook.TabIndex = 12
        Me.Rb_ActiveWorkbook.TabStop = True
        Me.Rb_ActiveWorkbook.Text = "Active Workbook"
        Me.Rb_ActiveWorkbook.UseVisualStyleBackColor = True
        '
        'Rb_NewWorkbook
        '
        Me.Rb_NewWorkbook.AutoSize = True
        Me.Rb_NewWorkbook.Location = New System.Drawing.Point(315, 15)
        Me.Rb_NewWorkbook.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_NewWorkbook.Name = "Rb_NewWorkbook"
        Me.Rb_NewWorkbook.Size = New System.Drawing.Size(121, 20)
        Me.Rb_NewWorkbook.TabIndex = 13
        Me.Rb_NewWorkbook.Text = "New Workbook"
        Me.Rb_NewWorkbook.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Chk_PriGroup)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowPerc)
        Me.GroupBox2.Controls.Add(Me.Chk_Parent)
        Me.GroupBox2.Controls.Add(Me.Chk_SelectAll)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowOpBal)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowClBal)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowTrans)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 324)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(641, 86)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(53, 17)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "STEP 4:"
        '
        'Chk_PriGroup
        '
        Me.Chk_PriGroup.AutoSize = True
        Me.Chk_PriGroup.Checked = True
        Me.Chk_PriGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PriGroup.Location = New System.Drawing.Point(487, 38)
        Me.Chk_PriGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PriGroup.Name = "Chk_PriGroup"
        Me.Chk_PriGroup.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PriGroup.TabIndex = 42
        Me.Chk_PriGroup.Text = "Primary Group" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Chk_PriGroup.UseVisualStyleBackColor = True
        Me.Chk_PriGroup.Visible = False
        '
        'Chk_ShowPerc
        '
        Me.Chk_ShowPerc.AutoSize = True
        Me.Chk_ShowPerc.Location = New System.Drawing.Point(312, 38)
        Me.Chk_ShowPerc.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowPerc.Name = "Chk_ShowPerc"
        Me.Chk_ShowPerc.Size = New System.Drawing.Size(106, 20)
        Me.Chk_ShowPerc.TabIndex = 21
        Me.Chk_ShowPerc.Text = "Percentages"
        Me.Chk_ShowPerc.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Checked = True
        Me.Chk_Parent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent.Location = New System.Drawing.Point(487, 16)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Parent.TabIndex = 41
        Me.Chk_Parent.Text = "Parent"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        Me.Chk_Parent.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(487, 60)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 26
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_ShowOpBal
        '
        Me.Chk_ShowOpBal.AutoSize = True
        Me.Chk_ShowOpBal.Location = New System.Drawing.Point(129, 16)
        Me.Chk_ShowOpBal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowOpBal.Name = "Chk_ShowOpBal"
        Me.Chk_ShowOpBal.Size = New System.Drawing.Size(133, 20)
        Me.Chk_ShowOpBal.TabIndex = 16
        Me.Chk_ShowOpBal.Text = "Opening Balance"
        Me.Chk_ShowOpBal.UseVisualStyleBackColor = True
        '
        'Chk_ShowClBal
        '
        Me.Chk_ShowClBal.AutoSize = True
        Me.Chk_ShowClBal.Checked = True
        Me.Chk_ShowClBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ShowClBal.Location = New System.Drawing.Point(312, 16)
        Me.Chk_ShowClBal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowClBal.Name = "Chk_ShowClBal"
        Me.Chk_ShowClBal.Size = New System.Drawing.Size(127, 20)
        Me.Chk_ShowClBal.TabIndex = 17
        Me.Chk_ShowClBal.Text = "Closing Balance"
        Me.Chk_ShowClBal.UseVisualStyleBackColor = True
        '
        'Chk_ShowTrans
        '
        Me.Chk_ShowTrans.AutoSize = True
        Me.Chk_ShowTrans.Location = New System.Drawing.Point(129, 38)
        Me.Chk_ShowTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowTrans.Name = "Chk_ShowTrans"
        Me.Chk_ShowTrans.Size = New System.Drawing.Size(107, 20)
        Me.Chk_ShowTrans.TabIndex = 18
        Me.Chk_ShowTrans.Text = "Transactions"
        Me.Chk_ShowTrans.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_LedgerwithGroup)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.Rb_Grouped)
        Me.GroupBox1.Controls.Add(Me.Rb_LedgerWise)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 266)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(641, 50)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Option :"
        '
        'Rb_LedgerwithGroup
        '
        Me.Rb_LedgerwithGroup.AutoSize = True
        Me.Rb_LedgerwithGroup.Location = New System.Drawing.Point(401, 20)
        Me.Rb_LedgerwithGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_LedgerwithGroup.Name = "Rb_LedgerwithGroup"
        Me.Rb_LedgerwithGroup.Size = New System.Drawing.Size(143, 20)
        Me.Rb_LedgerwithGroup.TabIndex = 37
        Me.Rb_LedgerwithGroup.Text = "Ledger with Groups"
        Me.Rb_LedgerwithGroup.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(53, 22)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "STEP 3:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(9, -128)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(392, 118)
        Me.GroupBox5.TabIndex = 36
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "GroupBox5"
        '
        'Rb_Grouped
        '
        Me.Rb_Grouped.AutoSize = True
        Me.Rb_Grouped.Location = New System.Drawing.Point(268, 20)
        Me.Rb_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Grouped.Name = "Rb_Grouped"
        Me.Rb_Grouped.Size = New System.Drawing.Size(96, 20)
        Me.Rb_Grouped.TabIndex = 24
        Me.Rb_Grouped.Text = "Group-wise"
        Me.Rb_Grouped.UseVisualStyleBackColor = True
        '
        'Rb_LedgerWise
        '
        Me.Rb_LedgerWise.AutoSize = True
        Me.Rb_LedgerWise.Checked = True
        Me.Rb_LedgerWise.Location = New System.Drawing.Point(131, 20)
        Me.Rb_LedgerWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_LedgerWise.Name = "Rb_LedgerWise"
        Me.Rb_LedgerWise.Size = New System.Drawing.Size(102, 20)
        Me.Rb_LedgerWise.TabIndex = 23
        Me.Rb_LedgerWise.TabStop = True
        Me.Rb_LedgerWise.Text = "Ledger-wise"
        Me.Rb_LedgerWise.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lstSelFlds)
        Me.GroupBox3.Controls.Add(Me.ChkLB_AppendFiles)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Chlb_SummaryFld)
        Me.GroupBox3.Controls.Add(Me.DGV_Display)
        Me.GroupBox3.Controls.Add(Me.Dgv_TrailBalance)
        Me.GroupBox3.Controls.Add(Me.chk_SelectAllCompanies)
        Me.GroupBox3.Controls.Add(Me.lstRelationAppendFiles)
        Me.GroupBox3.Controls.Add(Me.Clb_ListOfCompanies)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.cboAppendSecondaryFile)
        Me.GroupBox3.Controls.Add(Me.cboAppendPrimaryFile)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 130)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(637, 128)
        Me.GroupBox3.TabIndex = 40
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Companies :"
        '
        'lstSelFlds
        '
        Me.lstSelFlds.FormattingEnabled = True
        Me.lstSelFlds.ItemHeight = 16
        Me.lstSelFlds.Location = New System.Drawing.Point(165, 94)
        Me.lstSelFlds.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lstSelFlds.Name = "lstSelFlds"
        Me.lstSelFlds.Size = New System.Drawing.Size(44, 20)
        Me.lstSelFlds.TabIndex = 182
        Me.lstSelFlds.Visible = False
        '
        'ChkLB_AppendFiles
        '
        Me.ChkLB_AppendFiles.FormattingEnabled = True
        Me.ChkLB_AppendFiles.Location = New System.Drawing.Point(99, 94)
        Me.ChkLB_AppendFiles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ChkLB_AppendFiles.Name = "ChkLB_AppendFiles"
        Me.ChkLB_AppendFiles.Size = New System.Drawing.Size(57, 21)
        Me.ChkLB_AppendFiles.TabIndex = 184
        Me.ChkLB_AppendFiles.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(55, 20)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 75
        Me.Label2.Text = "STEP 2:"
        '
        'Chlb_SummaryFld
        '
        Me.Chlb_SummaryFld.CheckOnClick = True
        Me.Chlb_SummaryFld.FormattingEnabled = True
        Me.Chlb_SummaryFld.Location = New System.Drawing.Point(5, 94)
        Me.Chlb_SummaryFld.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chlb_SummaryFld.Name = "Chlb_SummaryFld"
        Me.Chlb_SummaryFld.Size = New System.Drawing.Size(88, 21)
        Me.Chlb_SummaryFld.TabIndex = 24
        Me.Chlb_SummaryFld.Visible = False
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31})
        Me.DGV_Display.Location = New System.Drawing.Point(99, 62)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(59, 30)
        Me.DGV_Display.TabIndex = 27
        Me.DGV_Display.Visible = False
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Ledger_Name"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 350
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 125
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Primary_Group"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Op_Debit"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Op_Credit"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Trans_Debit_Perc"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 125
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Trans_Credit_Perc"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Cls_Debit"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Cls_Credit"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'Dgv_TrailBalance
        '
        Me.Dgv_TrailBalance.AllowUserToAddRows = False
        Me.Dgv_TrailBalance.AllowUserToDeleteRows = False
        Me.Dgv_TrailBalance.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_TrailBalance.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_TrailBalance.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.Column1, Me.DataGridViewTextBoxColumn12, Me.Column2, Me.Column8, Me.Column9})
        Me.Dgv_TrailBalance.Location = New System.Drawing.Point(165, 62)
        Me.Dgv_TrailBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Dgv_TrailBalance.Name = "Dgv_TrailBalance"
        Me.Dgv_TrailBalance.ReadOnly = True
        Me.Dgv_TrailBalance.RowHeadersWidth = 51
        Me.Dgv_TrailBalance.Size = New System.Drawing.Size(59, 28)
        Me.Dgv_TrailBalance.TabIndex = 25
        Me.Dgv_TrailBalance.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Ledger_Name"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 200
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Opening_Debit"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Opening_Credit"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "Trans_Debit_Perc"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 200
        '
        'Column2
        '
        Me.Column2.HeaderText = "Trans_Credit_Perc"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Closing_Debit"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Closing_Credit"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'chk_SelectAllCompanies
        '
        Me.chk_SelectAllCompanies.AutoSize = True
        Me.chk_SelectAllCompanies.Location = New System.Drawing.Point(536, 96)
        Me.chk_SelectAllCompanies.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_SelectAllCompanies.Name = "chk_SelectAllCompanies"
        Me.chk_SelectAllCompanies.Size = New System.Drawing.Size(85, 20)
        Me.chk_SelectAllCompanies.TabIndex = 23
        Me.chk_SelectAllCompanies.Text = "Select All"
        Me.chk_SelectAllCompanies.UseVisualStyleBackColor = True
        '
        'lstRelationAppendFiles
        '
        Me.lstRelationAppendFiles.FormattingEnabled = True
        Me.lstRelationAppendFiles.ItemHeight = 16
        Me.lstRelationAppendFiles.Location = New System.Drawing.Point(9, 39)
        Me.lstRelationAppendFiles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lstRelationAppendFiles.Name = "lstRelationAppendFiles"
        Me.lstRelationAppendFiles.Size = New System.Drawing.Size(40, 20)
        Me.lstRelationAppendFiles.TabIndex = 183
        Me.lstRelationAppendFiles.Visible = False
        '
        'Clb_ListOfCompanies
        '
        Me.Clb_ListOfCompanies.CheckOnClick = True
        Me.Clb_ListOfCompanies.FormattingEnabled = True
        Me.Clb_ListOfCompanies.Location = New System.Drawing.Point(232, 20)
        Me.Clb_ListOfCompanies.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Clb_ListOfCompanies.Name = "Clb_ListOfCompanies"
        Me.Clb_ListOfCompanies.Size = New System.Drawing.Size(291, 89)
        Me.Clb_ListOfCompanies.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 42)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "List of Companies :"
        '
        'cboAppendSecondaryFile
        '
        Me.cboAppendSecondaryFile.FormattingEnabled = True
        Me.cboAppendSecondaryFile.Location = New System.Drawing.Point(5, 65)
        Me.cboAppendSecondaryFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboAppendSecondaryFile.Name = "cboAppendSecondaryFile"
        Me.cboAppendSecondaryFile.Size = New System.Drawing.Size(40, 24)
        Me.cboAppendSecondaryFile.TabIndex = 180
        Me.cboAppendSecondaryFile.Visible = False
        '
        'cboAppendPrimaryFile
        '
        Me.cboAppendPrimaryFile.FormattingEnabled = True
        Me.cboAppendPrimaryFile.Location = New System.Drawing.Point(53, 65)
        Me.cboAppendPrimaryFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboAppendPrimaryFile.Name = "cboAppendPrimaryFile"
        Me.cboAppendPrimaryFile.Size = New System.Drawing.Size(40, 24)
        Me.cboAppendPrimaryFile.TabIndex = 181
        Me.cboAppendPrimaryFile.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 125
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Primary_Group"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 125
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Op_Debit"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Op_Credit"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Trans_Debit"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Trans_Debit_Perc"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Opening_Debit"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Opening_Credit"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.Width = 350
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Op_Debit"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Cls_Debit"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.Width = 200
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Cls_Credit"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.Width = 125
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Closing_Debit"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.Width = 125
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Closing_Credit"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.Width = 125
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
        Me.Column6.HeaderText = "Primary_Group"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Op_Credit"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Column4
        '
        Me.Column4.HeaderText = "Trans_Debit"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "Trans_Debit_Perc"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Trans_Credit"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Trans_Credit_Perc"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'Frm_MultipleCompanyTB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 764)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_MultipleCompanyTB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TB for Multiple Companies"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.Grp_OrderBy.ResumeLayout(False)
        Me.Grp_OrderBy.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_TrailBalance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
