<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_JournalType1))
        Me.Rb_Summary_Ext = New System.Windows.Forms.RadioButton()
        Me.Rb_Details_Ext = New System.Windows.Forms.RadioButton()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_SelectAll_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_JournalVoucher = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Dgv_JournalVoucher = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_TallyGateway_Ext = New System.Windows.Forms.RadioButton()
        Me.Grp_Ext_Period = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Ext = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DGV_Display_Ext = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_Custom_Ext = New System.Windows.Forms.RadioButton()
        Me.Rb_Group_Ext = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_JE_Group = New System.Windows.Forms.CheckBox()
        Me.Chk_JE_Summary = New System.Windows.Forms.CheckBox()
        Me.Chk_JE_Details = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Input.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Dgv_JournalVoucher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Ext_Period.SuspendLayout()
        CType(Me.DGV_Display_Ext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Rb_Summary_Ext
        Me.Rb_Summary_Ext.AutoSize = True
        Me.Rb_Summary_Ext.Location = New System.Drawing.Point(282, 187)
        Me.Rb_Summary_Ext.Name = "Rb_Summary_Ext"
        Me.Rb_Summary_Ext.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary_Ext.TabIndex = 22
        Me.Rb_Summary_Ext.Text = "Summary"
        Me.Rb_Summary_Ext.UseVisualStyleBackColor = True
        Me.Rb_Summary_Ext.Visible = False
        'Rb_Details_Ext
        Me.Rb_Details_Ext.AutoSize = True
        Me.Rb_Details_Ext.Location = New System.Drawing.Point(215, 186)
        Me.Rb_Details_Ext.Name = "Rb_Details_Ext"
        Me.Rb_Details_Ext.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details_Ext.TabIndex = 21
        Me.Rb_Details_Ext.Text = "Details"
        Me.Rb_Details_Ext.UseVisualStyleBackColor = True
        Me.Rb_Details_Ext.Visible = False
        'Input
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_SelectAll_Ext)
        Me.Input.Controls.Add(Me.Chk_JournalVoucher)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.Rb_Group_Ext)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Controls.Add(Me.Rb_Summary_Ext)
        Me.Input.Controls.Add(Me.Rb_Details_Ext)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(435, 211)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        'Chk_SelectAll_Ext
        Me.Chk_SelectAll_Ext.AutoSize = True
        Me.Chk_SelectAll_Ext.Location = New System.Drawing.Point(123, 187)
        Me.Chk_SelectAll_Ext.Name = "Chk_SelectAll_Ext"
        Me.Chk_SelectAll_Ext.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll_Ext.TabIndex = 46
        Me.Chk_SelectAll_Ext.Text = "Select All"
        Me.Chk_SelectAll_Ext.UseVisualStyleBackColor = True
        'Chk_JournalVoucher
        Me.Chk_JournalVoucher.AutoSize = True
        Me.Chk_JournalVoucher.Checked = True
        Me.Chk_JournalVoucher.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_JournalVoucher.Location = New System.Drawing.Point(7, 187)
        Me.Chk_JournalVoucher.Name = "Chk_JournalVoucher"
        Me.Chk_JournalVoucher.Size = New System.Drawing.Size(108, 17)
        Me.Chk_JournalVoucher.TabIndex = 44
        Me.Chk_JournalVoucher.Text = "Journal Vouchers"
        Me.Chk_JournalVoucher.UseVisualStyleBackColor = True
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.Dgv_JournalVoucher)
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway_Ext)
        Me.GroupBox3.Controls.Add(Me.Grp_Ext_Period)
        Me.GroupBox3.Controls.Add(Me.DGV_Display_Ext)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom_Ext)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(417, 119)
        Me.GroupBox3.TabIndex = 43
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period"
        'Dgv_JournalVoucher
        Me.Dgv_JournalVoucher.AllowUserToAddRows = False
        Me.Dgv_JournalVoucher.AllowUserToDeleteRows = False
        Me.Dgv_JournalVoucher.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_JournalVoucher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_JournalVoucher.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.DataGridViewTextBoxColumn1, Me.Column3, Me.Column4, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.Column7, Me.Column8, Me.Column9, Me.Column10})
        Me.Dgv_JournalVoucher.Location = New System.Drawing.Point(6, 51)
        Me.Dgv_JournalVoucher.Name = "Dgv_JournalVoucher"
        Me.Dgv_JournalVoucher.ReadOnly = True
        Me.Dgv_JournalVoucher.Size = New System.Drawing.Size(42, 31)
        Me.Dgv_JournalVoucher.TabIndex = 40
        Me.Dgv_JournalVoucher.Visible = False
        'Column1
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        'DataGridViewTextBoxColumn1
        Me.DataGridViewTextBoxColumn1.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        'Column3
        Me.Column3.HeaderText = "Vch Type"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 150
        'Column4
        Me.Column4.HeaderText = "Vch No."
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        'DataGridViewTextBoxColumn2
        Me.DataGridViewTextBoxColumn2.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        'DataGridViewTextBoxColumn3
        Me.DataGridViewTextBoxColumn3.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        'Column7
        Me.Column7.HeaderText = "PartyName"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        'Column8
        Me.Column8.HeaderText = "Narration"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        'Column9
        Me.Column9.HeaderText = "Parent"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        'Column10
        Me.Column10.HeaderText = "PrimaryGroup"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        'Rb_TallyGateway_Ext
        Me.Rb_TallyGateway_Ext.AutoSize = True
        Me.Rb_TallyGateway_Ext.Checked = True
        Me.Rb_TallyGateway_Ext.Location = New System.Drawing.Point(30, 19)
        Me.Rb_TallyGateway_Ext.Name = "Rb_TallyGateway_Ext"
        Me.Rb_TallyGateway_Ext.Size = New System.Drawing.Size(100, 17)
        Me.Rb_TallyGateway_Ext.TabIndex = 37
        Me.Rb_TallyGateway_Ext.TabStop = True
        Me.Rb_TallyGateway_Ext.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Ext.UseVisualStyleBackColor = True
        'Grp_Ext_Period
        Me.Grp_Ext_Period.Controls.Add(Me.Label2)
        Me.Grp_Ext_Period.Controls.Add(Me.Dtp_EndDate_Ext)
        Me.Grp_Ext_Period.Controls.Add(Me.Dtp_StartDate_Ext)
        Me.Grp_Ext_Period.Controls.Add(Me.Label1)
        Me.Grp_Ext_Period.Location = New System.Drawing.Point(107, 38)
        Me.Grp_Ext_Period.Name = "Grp_Ext_Period"
        Me.Grp_Ext_Period.Size = New System.Drawing.Size(300, 76)
        Me.Grp_Ext_Period.TabIndex = 39
        Me.Grp_Ext_Period.TabStop = False
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        'Dtp_EndDate_Ext
        Me.Dtp_EndDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Ext.Location = New System.Drawing.Point(120, 48)
        Me.Dtp_EndDate_Ext.Name = "Dtp_EndDate_Ext"
        Me.Dtp_EndDate_Ext.Size = New System.Drawing.Size(174, 20)
        Me.Dtp_EndDate_Ext.TabIndex = 30
        'Dtp_StartDate_Ext
        Me.Dtp_StartDate_Ext.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Ext.Location = New System.Drawing.Point(120, 13)
        Me.Dtp_StartDate_Ext.Name = "Dtp_StartDate_Ext"
        Me.Dtp_StartDate_Ext.Size = New System.Drawing.Size(174, 20)
        Me.Dtp_StartDate_Ext.TabIndex = 29
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Fin. Year Beginning :"
        'DGV_Display_Ext
        Me.DGV_Display_Ext.AllowUserToAddRows = False
        Me.DGV_Display_Ext.AllowUserToDeleteRows = False
        Me.DGV_Display_Ext.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_Ext.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Ext.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6})
        Me.DGV_Display_Ext.Location = New System.Drawing.Point(6, 86)
        Me.DGV_Display_Ext.Name = "DGV_Display_Ext"
        Me.DGV_Display_Ext.ReadOnly = True
        Me.DGV_Display_Ext.Size = New System.Drawing.Size(42, 27)
        Me.DGV_Display_Ext.TabIndex = 19
        Me.DGV_Display_Ext.Visible = False
        'Column2
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        'Column5
        Me.Column5.HeaderText = "Debit Amount"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        'Column6
        Me.Column6.HeaderText = "Credit Amount"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        'Rb_Custom_Ext
        Me.Rb_Custom_Ext.AutoSize = True
        Me.Rb_Custom_Ext.Location = New System.Drawing.Point(158, 19)
        Me.Rb_Custom_Ext.Name = "Rb_Custom_Ext"
        Me.Rb_Custom_Ext.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Custom_Ext.TabIndex = 38
        Me.Rb_Custom_Ext.Text = "Custom Period"
        Me.Rb_Custom_Ext.UseVisualStyleBackColor = True
        'Rb_Group_Ext
        Me.Rb_Group_Ext.AutoSize = True
        Me.Rb_Group_Ext.Location = New System.Drawing.Point(370, 186)
        Me.Rb_Group_Ext.Name = "Rb_Group_Ext"
        Me.Rb_Group_Ext.Size = New System.Drawing.Size(54, 17)
        Me.Rb_Group_Ext.TabIndex = 23
        Me.Rb_Group_Ext.Text = "Group"
        Me.Rb_Group_Ext.UseVisualStyleBackColor = True
        Me.Rb_Group_Ext.Visible = False
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Chk_JE_Group)
        Me.GroupBox1.Controls.Add(Me.Chk_JE_Summary)
        Me.GroupBox1.Controls.Add(Me.Chk_JE_Details)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 127)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(417, 55)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Options :"
        'Chk_JE_Group
        Me.Chk_JE_Group.AutoSize = True
        Me.Chk_JE_Group.Location = New System.Drawing.Point(275, 23)
        Me.Chk_JE_Group.Name = "Chk_JE_Group"
        Me.Chk_JE_Group.Size = New System.Drawing.Size(55, 17)
        Me.Chk_JE_Group.TabIndex = 26
        Me.Chk_JE_Group.Text = "Group"
        Me.Chk_JE_Group.UseVisualStyleBackColor = True
        'Chk_JE_Summary
        Me.Chk_JE_Summary.AutoSize = True
        Me.Chk_JE_Summary.Location = New System.Drawing.Point(169, 23)
        Me.Chk_JE_Summary.Name = "Chk_JE_Summary"
        Me.Chk_JE_Summary.Size = New System.Drawing.Size(69, 17)
        Me.Chk_JE_Summary.TabIndex = 25
        Me.Chk_JE_Summary.Text = "Summary"
        Me.Chk_JE_Summary.UseVisualStyleBackColor = True
        'Chk_JE_Details
        Me.Chk_JE_Details.AutoSize = True
        Me.Chk_JE_Details.Location = New System.Drawing.Point(71, 23)
        Me.Chk_JE_Details.Name = "Chk_JE_Details"
        Me.Chk_JE_Details.Size = New System.Drawing.Size(58, 17)
        Me.Chk_JE_Details.TabIndex = 24
        Me.Chk_JE_Details.Text = "Details"
        Me.Chk_JE_Details.UseVisualStyleBackColor = True
        'cmdCancel
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(366, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        'cmdHelp
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(3, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(74, 36)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        'cmdOK
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(286, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        'TableLayoutPanel2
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
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(443, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        'Btn_QuickTip
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(83, 3)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 36)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        'TableLayoutPanel1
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(449, 296)
        Me.TableLayoutPanel1.TabIndex = 14
        'TabControl1
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Excel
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
        Me.TabControl1.Size = New System.Drawing.Size(443, 242)
        Me.TabControl1.TabIndex = 4
        'ErrorProvider1
        Me.ErrorProvider1.ContainerControl = Me
        'Frm_JournalType1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 296)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_JournalType1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Journal - Extract of Register"
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Dgv_JournalVoucher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Ext_Period.ResumeLayout(False)
        Me.Grp_Ext_Period.PerformLayout()
        CType(Me.DGV_Display_Ext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Rb_Summary_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents DGV_Display_Ext As System.Windows.Forms.DataGridView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
