Partial Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_BankBook))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_SeperateWorkSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_TransType = New System.Windows.Forms.CheckBox()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Chk_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.Chk_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_OBCB = New System.Windows.Forms.CheckBox()
        Me.Chk_BBOBCB = New System.Windows.Forms.CheckBox()
        Me.Grp_OBCB = New System.Windows.Forms.GroupBox()
        Me.Rb_Greater = New System.Windows.Forms.RadioButton()
        Me.Rb_All = New System.Windows.Forms.RadioButton()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Chk_PartyLedName = New System.Windows.Forms.CheckBox()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.DGV_Display1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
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
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.Grp_OBCB.SuspendLayout()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(267, 3)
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
        Me.cmdOK.Location = New System.Drawing.Point(187, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 296)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(344, 42)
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(350, 341)
        Me.TableLayoutPanel1.TabIndex = 17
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
        Me.TabControl1.Size = New System.Drawing.Size(344, 287)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_SeperateWorkSheet)
        Me.Input.Controls.Add(Me.Chk_TransType)
        Me.Input.Controls.Add(Me.Rb_Summary)
        Me.Input.Controls.Add(Me.Chk_Trans_PriGrp)
        Me.Input.Controls.Add(Me.Rb_Details)
        Me.Input.Controls.Add(Me.Chk_Trans_Parent)
        Me.Input.Controls.Add(Me.Chk_OBCB)
        Me.Input.Controls.Add(Me.Chk_BBOBCB)
        Me.Input.Controls.Add(Me.Grp_OBCB)
        Me.Input.Controls.Add(Me.Chk_Grpledger)
        Me.Input.Controls.Add(Me.Dtp_EndDate)
        Me.Input.Controls.Add(Me.Chk_PartyLedName)
        Me.Input.Controls.Add(Me.Dtp_StartDate)
        Me.Input.Controls.Add(Me.DGV_Display1)
        Me.Input.Controls.Add(Me.GroupBox6)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Controls.Add(Me.DGV_Display)
        Me.Input.Controls.Add(Me.RTxt_XML)
        Me.Input.Controls.Add(Me.Chk_ShowNarrations)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(336, 256)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Chk_SeperateWorkSheet
        '
        Me.Chk_SeperateWorkSheet.AutoSize = True
        Me.Chk_SeperateWorkSheet.Location = New System.Drawing.Point(132, 179)
        Me.Chk_SeperateWorkSheet.Name = "Chk_SeperateWorkSheet"
        Me.Chk_SeperateWorkSheet.Size = New System.Drawing.Size(198, 17)
        Me.Chk_SeperateWorkSheet.TabIndex = 169
        Me.Chk_SeperateWorkSheet.Text = "Separate Worksheet for each ledger"
        Me.Chk_SeperateWorkSheet.UseVisualStyleBackColor = True
        '
        'Chk_TransType
        '
        Me.Chk_TransType.AutoSize = True
        Me.Chk_TransType.Location = New System.Drawing.Point(132, 161)
        Me.Chk_TransType.Name = "Chk_TransType"
        Me.Chk_TransType.Size = New System.Drawing.Size(83, 17)
        Me.Chk_TransType.TabIndex = 168
        Me.Chk_TransType.Text = "Trans. Type"
        Me.Chk_TransType.UseVisualStyleBackColor = True
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(16, 232)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary.TabIndex = 22
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        Me.Rb_Summary.Visible = False
        '
        'Chk_Trans_PriGrp
        '
        Me.Chk_Trans_PriGrp.AutoSize = True
        Me.Chk_Trans_PriGrp.Location = New System.Drawing.Point(132, 143)
        Me.Chk_Trans_PriGrp.Name = "Chk_Trans_PriGrp"
        Me.Chk_Trans_PriGrp.Size = New System.Drawing.Size(92, 17)
        Me.Chk_Trans_PriGrp.TabIndex = 167
        Me.Chk_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Checked = True
        Me.Rb_Details.Location = New System.Drawing.Point(16, 209)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details.TabIndex = 21
        Me.Rb_Details.TabStop = True
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        Me.Rb_Details.Visible = False
        '
        'Chk_Trans_Parent
        '
        Me.Chk_Trans_Parent.AutoSize = True
        Me.Chk_Trans_Parent.Location = New System.Drawing.Point(132, 125)
        Me.Chk_Trans_Parent.Name = "Chk_Trans_Parent"
        Me.Chk_Trans_Parent.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Trans_Parent.TabIndex = 166
        Me.Chk_Trans_Parent.Text = "Parent"
        Me.Chk_Trans_Parent.UseVisualStyleBackColor = True
        '
        'Chk_OBCB
        '
        Me.Chk_OBCB.AutoSize = True
        Me.Chk_OBCB.Location = New System.Drawing.Point(16, 185)
        Me.Chk_OBCB.Name = "Chk_OBCB"
        Me.Chk_OBCB.Size = New System.Drawing.Size(101, 17)
        Me.Chk_OBCB.TabIndex = 56
        Me.Chk_OBCB.Text = "Op/Cls Balance"
        Me.Chk_OBCB.UseVisualStyleBackColor = True
        Me.Chk_OBCB.Visible = False
        '
        'Chk_BBOBCB
        '
        Me.Chk_BBOBCB.AutoSize = True
        Me.Chk_BBOBCB.Location = New System.Drawing.Point(132, 197)
        Me.Chk_BBOBCB.Name = "Chk_BBOBCB"
        Me.Chk_BBOBCB.Size = New System.Drawing.Size(158, 17)
        Me.Chk_BBOBCB.TabIndex = 59
        Me.Chk_BBOBCB.Text = "Opening / Closing Balances"
        Me.Chk_BBOBCB.UseVisualStyleBackColor = True
        '
        'Grp_OBCB
        '
        Me.Grp_OBCB.Controls.Add(Me.Rb_Greater)
        Me.Grp_OBCB.Controls.Add(Me.Rb_All)
        Me.Grp_OBCB.Location = New System.Drawing.Point(154, 216)
        Me.Grp_OBCB.Name = "Grp_OBCB"
        Me.Grp_OBCB.Size = New System.Drawing.Size(138, 37)
        Me.Grp_OBCB.TabIndex = 57
        Me.Grp_OBCB.TabStop = False
        Me.Grp_OBCB.Visible = False
        '
        'Rb_Greater
        '
        Me.Rb_Greater.AutoSize = True
        Me.Rb_Greater.Location = New System.Drawing.Point(75, 12)
        Me.Rb_Greater.Name = "Rb_Greater"
        Me.Rb_Greater.Size = New System.Drawing.Size(40, 17)
        Me.Rb_Greater.TabIndex = 56
        Me.Rb_Greater.Text = "> 0"
        Me.Rb_Greater.UseVisualStyleBackColor = True
        '
        'Rb_All
        '
        Me.Rb_All.AutoSize = True
        Me.Rb_All.Checked = True
        Me.Rb_All.Location = New System.Drawing.Point(19, 12)
        Me.Rb_All.Name = "Rb_All"
        Me.Rb_All.Size = New System.Drawing.Size(36, 17)
        Me.Rb_All.TabIndex = 55
        Me.Rb_All.TabStop = True
        Me.Rb_All.Text = "All"
        Me.Rb_All.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(61, 108)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(47, 19)
        Me.Chk_Grpledger.TabIndex = 18
        Me.Chk_Grpledger.Visible = False
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(275, 108)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(52, 20)
        Me.Dtp_EndDate.TabIndex = 30
        Me.Dtp_EndDate.Visible = False
        '
        'Chk_PartyLedName
        '
        Me.Chk_PartyLedName.AutoSize = True
        Me.Chk_PartyLedName.Checked = True
        Me.Chk_PartyLedName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedName.Location = New System.Drawing.Point(132, 107)
        Me.Chk_PartyLedName.Name = "Chk_PartyLedName"
        Me.Chk_PartyLedName.Size = New System.Drawing.Size(122, 17)
        Me.Chk_PartyLedName.TabIndex = 58
        Me.Chk_PartyLedName.Text = "Party Ledger Names"
        Me.Chk_PartyLedName.UseVisualStyleBackColor = True
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(275, 86)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(52, 20)
        Me.Dtp_StartDate.TabIndex = 29
        Me.Dtp_StartDate.Visible = False
        '
        'DGV_Display1
        '
        Me.DGV_Display1.AllowUserToAddRows = False
        Me.DGV_Display1.AllowUserToDeleteRows = False
        Me.DGV_Display1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn13, Me.Column3, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16})
        Me.DGV_Display1.Location = New System.Drawing.Point(61, 157)
        Me.DGV_Display1.Name = "DGV_Display1"
        Me.DGV_Display1.ReadOnly = True
        Me.DGV_Display1.Size = New System.Drawing.Size(47, 22)
        Me.DGV_Display1.TabIndex = 20
        Me.DGV_Display1.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 350
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Vch No"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Receipt"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Payment"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 350
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox6.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(315, 76)
        Me.GroupBox6.TabIndex = 39
        Me.GroupBox6.TabStop = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(120, 13)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(177, 20)
        Me.Txt_StartingPeriod.TabIndex = 18
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(120, 48)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(177, 20)
        Me.Txt_EndingPeriod.TabIndex = 19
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
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 86)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Include (Show) :"
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column8, Me.Column2, Me.Column1, Me.DataGridViewTextBoxColumn20, Me.Column11, Me.Column12, Me.Column4, Me.Column9, Me.Column5, Me.Column6, Me.Column7})
        Me.DGV_Display.Location = New System.Drawing.Point(12, 108)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.Size = New System.Drawing.Size(44, 24)
        Me.DGV_Display.TabIndex = 19
        Me.DGV_Display.Visible = False
        '
        'Column8
        '
        Me.Column8.HeaderText = "Date"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column1
        '
        Me.Column1.HeaderText = "Vch Type"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "Debit"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        Me.Column12.HeaderText = "Credit"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "PartyLedgerName"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "Narration"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "Parent"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "PrimaryGroup"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "Trans_Type"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(61, 130)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(47, 25)
        Me.RTxt_XML.TabIndex = 20
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Chk_ShowNarrations
        '
        Me.Chk_ShowNarrations.AutoSize = True
        Me.Chk_ShowNarrations.Checked = True
        Me.Chk_ShowNarrations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ShowNarrations.Location = New System.Drawing.Point(132, 89)
        Me.Chk_ShowNarrations.Name = "Chk_ShowNarrations"
        Me.Chk_ShowNarrations.Size = New System.Drawing.Size(74, 17)
        Me.Chk_ShowNarrations.TabIndex = 16
        Me.Chk_ShowNarrations.Text = "Narrations"
        Me.Chk_ShowNarrations.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Trans Dr"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Trans Cr"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Cl Dr"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Cl Cr"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 350
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        '
        'Frm_BankBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 341)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_BankBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bank Transactions"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.Grp_OBCB.ResumeLayout(False)
        Me.Grp_OBCB.PerformLayout()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
