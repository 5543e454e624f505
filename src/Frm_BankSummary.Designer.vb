Partial Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_BankSummary))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_ShowNetTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowOpBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowClBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowAllAcs = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Rb_Grouped = New System.Windows.Forms.RadioButton()
        Me.Rb_LedgerWise = New System.Windows.Forms.RadioButton()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(509, 510)
        Me.TableLayoutPanel1.TabIndex = 15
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 455)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(501, 51)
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
        Me.cmdCancel.Location = New System.Drawing.Point(398, 4)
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
        Me.cmdOK.Location = New System.Drawing.Point(291, 4)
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
        Me.TabControl1.DisplayStyle = CType(5, System.Windows.Forms.TabStyle)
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(501, 443)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GroupBox4)
        Me.Input.Controls.Add(Me.Chk_SelectAll)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.GroupBox2)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Controls.Add(Me.DGV_Display)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(493, 409)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.Rb_Custom)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 7)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(475, 146)
        Me.GroupBox4.TabIndex = 47
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Period"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(9, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "STEP 1:"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(89, 23)
        Me.Rb_TallyGateway.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway.TabIndex = 37
        Me.Rb_TallyGateway.TabStop = True
        Me.Rb_TallyGateway.Text = "Active Fin. Year"
        Me.Rb_TallyGateway.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox5.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Location = New System.Drawing.Point(132, 47)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(339, 94)
        Me.GroupBox5.TabIndex = 39
        Me.GroupBox5.TabStop = False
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
        Me.Rb_Custom.Location = New System.Drawing.Point(261, 23)
        Me.Rb_Custom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom.TabIndex = 38
        Me.Rb_Custom.Text = "Custom Period"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(9, 378)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 26
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Rb_Summary)
        Me.GroupBox3.Controls.Add(Me.Rb_Details)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 214)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(469, 42)
        Me.GroupBox3.TabIndex = 25
        Me.GroupBox3.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "STEP 3:"
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(260, 14)
        Me.Rb_Summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary.TabIndex = 22
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Location = New System.Drawing.Point(88, 14)
        Me.Rb_Details.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details.TabIndex = 21
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_ShowNetTrans)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowOpBal)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowClBal)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowTrans)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowAllAcs)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 256)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(469, 117)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show"
        '
        'Chk_ShowNetTrans
        '
        Me.Chk_ShowNetTrans.AutoSize = True
        Me.Chk_ShowNetTrans.Location = New System.Drawing.Point(88, 89)
        Me.Chk_ShowNetTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowNetTrans.Name = "Chk_ShowNetTrans"
        Me.Chk_ShowNetTrans.Size = New System.Drawing.Size(134, 20)
        Me.Chk_ShowNetTrans.TabIndex = 20
        Me.Chk_ShowNetTrans.Text = "Nett Transactions"
        Me.Chk_ShowNetTrans.UseVisualStyleBackColor = True
        '
        'Chk_ShowOpBal
        '
        Me.Chk_ShowOpBal.AutoSize = True
        Me.Chk_ShowOpBal.Location = New System.Drawing.Point(88, 28)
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
        Me.Chk_ShowClBal.Location = New System.Drawing.Point(88, 59)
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
        Me.Chk_ShowTrans.Location = New System.Drawing.Point(260, 28)
        Me.Chk_ShowTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowTrans.Name = "Chk_ShowTrans"
        Me.Chk_ShowTrans.Size = New System.Drawing.Size(107, 20)
        Me.Chk_ShowTrans.TabIndex = 18
        Me.Chk_ShowTrans.Text = "Transactions"
        Me.Chk_ShowTrans.UseVisualStyleBackColor = True
        '
        'Chk_ShowAllAcs
        '
        Me.Chk_ShowAllAcs.AutoSize = True
        Me.Chk_ShowAllAcs.Location = New System.Drawing.Point(260, 59)
        Me.Chk_ShowAllAcs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowAllAcs.Name = "Chk_ShowAllAcs"
        Me.Chk_ShowAllAcs.Size = New System.Drawing.Size(102, 20)
        Me.Chk_ShowAllAcs.TabIndex = 19
        Me.Chk_ShowAllAcs.Text = "All Accounts"
        Me.Chk_ShowAllAcs.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Rb_Grouped)
        Me.GroupBox1.Controls.Add(Me.Rb_LedgerWise)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 162)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(469, 50)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Option"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(8, 25)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "STEP 2:"
        '
        'Rb_Grouped
        '
        Me.Rb_Grouped.AutoSize = True
        Me.Rb_Grouped.Location = New System.Drawing.Point(260, 22)
        Me.Rb_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Grouped.Name = "Rb_Grouped"
        Me.Rb_Grouped.Size = New System.Drawing.Size(81, 20)
        Me.Rb_Grouped.TabIndex = 24
        Me.Rb_Grouped.Text = "Grouped"
        Me.Rb_Grouped.UseVisualStyleBackColor = True
        '
        'Rb_LedgerWise
        '
        Me.Rb_LedgerWise.AutoSize = True
        Me.Rb_LedgerWise.Checked = True
        Me.Rb_LedgerWise.Location = New System.Drawing.Point(88, 22)
        Me.Rb_LedgerWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_LedgerWise.Name = "Rb_LedgerWise"
        Me.Rb_LedgerWise.Size = New System.Drawing.Size(105, 20)
        Me.Rb_LedgerWise.TabIndex = 23
        Me.Rb_LedgerWise.TabStop = True
        Me.Rb_LedgerWise.Text = "Ledger Wise"
        Me.Rb_LedgerWise.UseVisualStyleBackColor = True
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6, Me.Column1, Me.Column3, Me.Column4, Me.Column7})
        Me.DGV_Display.Location = New System.Drawing.Point(140, 380)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(117, 18)
        Me.DGV_Display.TabIndex = 19
        Me.DGV_Display.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column5
        '
        Me.Column5.HeaderText = "Op Dr"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Op Cr"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "Trans Dr"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Trans Cr"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Column4
        '
        Me.Column4.HeaderText = "Cls Dr"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Cls Cr"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 125
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 125
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Trans Dr"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Trans Cr"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Cl Dr"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Cl Cr"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'Frm_BankSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(509, 510)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_BankSummary"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bank Group Summary"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
