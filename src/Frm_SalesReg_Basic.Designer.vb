Partial Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SalesReg_Basic))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Chk_PlaceofSupply_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_StateName_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_GSTRegType_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyGSTIN_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent_Vch = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines_Vch = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway_Vch = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomVch = New System.Windows.Forms.GroupBox()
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
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MonthWise = New System.Windows.Forms.TabPage()
        Me.Grp_Equal1 = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName1 = New System.Windows.Forms.ComboBox()
        Me.Grp_OptionalFlds = New System.Windows.Forms.GroupBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DisplayMonthWise = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_MW_Narration = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_PartyGSTIN = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_PlaceofSupply = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_GSTRegType = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_StateName = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_PartyLedgerName = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_MW_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Grp_DisplayOptions = New System.Windows.Forms.GroupBox()
        Me.Rb_MW_Details = New System.Windows.Forms.RadioButton()
        Me.Rb_MW_Summary = New System.Windows.Forms.RadioButton()
        Me.Grp_Period = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Txt_FinYear = New System.Windows.Forms.TextBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout
        Me.Input.SuspendLayout
        Me.GroupBox3.SuspendLayout
        Me.Grp_CustomVch.SuspendLayout
        CType(Me.DGV_Display_Vch,System.ComponentModel.ISupportInitialize).BeginInit
        Me.MonthWise.SuspendLayout
        Me.Grp_Equal1.SuspendLayout
        Me.Grp_OptionalFlds.SuspendLayout
        CType(Me.DGV_DisplayExt,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.DGV_DisplayMonthWise,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Grp_DisplayOptions.SuspendLayout
        Me.Grp_Period.SuspendLayout
        Me.SuspendLayout
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(549, 341)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 296)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(543, 42)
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
        Me.Btn_QuickTip.UseVisualStyleBackColor = true
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(466, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = true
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
        Me.cmdHelp.UseVisualStyleBackColor = true
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(386, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = true
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.MonthWise)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127,Byte),Integer), CType(CType(157,Byte),Integer), CType(CType(185,Byte),Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = false
        Me.TabControl1.DisplayStyleProvider.HotTrack = true
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = false
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = true
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(543, 287)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_PlaceofSupply_Vch)
        Me.Input.Controls.Add(Me.Chk_StateName_Vch)
        Me.Input.Controls.Add(Me.Chk_GSTRegType_Vch)
        Me.Input.Controls.Add(Me.Chk_PartyGSTIN_Vch)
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
        Me.Input.Size = New System.Drawing.Size(535, 256)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Chk_PlaceofSupply_Vch
        '
        Me.Chk_PlaceofSupply_Vch.AutoSize = true
        Me.Chk_PlaceofSupply_Vch.Checked = true
        Me.Chk_PlaceofSupply_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PlaceofSupply_Vch.Location = New System.Drawing.Point(310, 215)
        Me.Chk_PlaceofSupply_Vch.Name = "Chk_PlaceofSupply_Vch"
        Me.Chk_PlaceofSupply_Vch.Size = New System.Drawing.Size(100, 17)
        Me.Chk_PlaceofSupply_Vch.TabIndex = 173
        Me.Chk_PlaceofSupply_Vch.Text = "Place of Supply"
        Me.Chk_PlaceofSupply_Vch.UseVisualStyleBackColor = true
        '
        'Chk_StateName_Vch
        '
        Me.Chk_StateName_Vch.AutoSize = true
        Me.Chk_StateName_Vch.Checked = true
        Me.Chk_StateName_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_StateName_Vch.Location = New System.Drawing.Point(310, 197)
        Me.Chk_StateName_Vch.Name = "Chk_StateName_Vch"
        Me.Chk_StateName_Vch.Size = New System.Drawing.Size(51, 17)
        Me.Chk_StateName_Vch.TabIndex = 172
        Me.Chk_StateName_Vch.Text = "State"
        Me.Chk_StateName_Vch.UseVisualStyleBackColor = true
        '
        'Chk_GSTRegType_Vch
        '
        Me.Chk_GSTRegType_Vch.AutoSize = true
        Me.Chk_GSTRegType_Vch.Checked = true
        Me.Chk_GSTRegType_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_GSTRegType_Vch.Location = New System.Drawing.Point(310, 179)
        Me.Chk_GSTRegType_Vch.Name = "Chk_GSTRegType_Vch"
        Me.Chk_GSTRegType_Vch.Size = New System.Drawing.Size(107, 17)
        Me.Chk_GSTRegType_Vch.TabIndex = 171
        Me.Chk_GSTRegType_Vch.Text = "GST Regn. Type"
        Me.Chk_GSTRegType_Vch.UseVisualStyleBackColor = true
        '
        'Chk_PartyGSTIN_Vch
        '
        Me.Chk_PartyGSTIN_Vch.AutoSize = true
        Me.Chk_PartyGSTIN_Vch.Checked = true
        Me.Chk_PartyGSTIN_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyGSTIN_Vch.Location = New System.Drawing.Point(310, 161)
        Me.Chk_PartyGSTIN_Vch.Name = "Chk_PartyGSTIN_Vch"
        Me.Chk_PartyGSTIN_Vch.Size = New System.Drawing.Size(86, 17)
        Me.Chk_PartyGSTIN_Vch.TabIndex = 170
        Me.Chk_PartyGSTIN_Vch.Text = "Party GSTIN"
        Me.Chk_PartyGSTIN_Vch.UseVisualStyleBackColor = true
        '
        'Chk_Trans_PriGrp_Vch
        '
        Me.Chk_Trans_PriGrp_Vch.AutoSize = true
        Me.Chk_Trans_PriGrp_Vch.Location = New System.Drawing.Point(174, 215)
        Me.Chk_Trans_PriGrp_Vch.Name = "Chk_Trans_PriGrp_Vch"
        Me.Chk_Trans_PriGrp_Vch.Size = New System.Drawing.Size(92, 17)
        Me.Chk_Trans_PriGrp_Vch.TabIndex = 169
        Me.Chk_Trans_PriGrp_Vch.Text = "Primary Group"
        Me.Chk_Trans_PriGrp_Vch.UseVisualStyleBackColor = true
        '
        'Chk_Trans_Parent_Vch
        '
        Me.Chk_Trans_Parent_Vch.AutoSize = true
        Me.Chk_Trans_Parent_Vch.Location = New System.Drawing.Point(174, 197)
        Me.Chk_Trans_Parent_Vch.Name = "Chk_Trans_Parent_Vch"
        Me.Chk_Trans_Parent_Vch.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Trans_Parent_Vch.TabIndex = 168
        Me.Chk_Trans_Parent_Vch.Text = "Parent"
        Me.Chk_Trans_Parent_Vch.UseVisualStyleBackColor = true
        '
        'Chk_Trendlines_Vch
        '
        Me.Chk_Trendlines_Vch.AutoSize = true
        Me.Chk_Trendlines_Vch.Location = New System.Drawing.Point(174, 233)
        Me.Chk_Trendlines_Vch.Name = "Chk_Trendlines_Vch"
        Me.Chk_Trendlines_Vch.Size = New System.Drawing.Size(75, 17)
        Me.Chk_Trendlines_Vch.TabIndex = 110
        Me.Chk_Trendlines_Vch.Text = "Trendlines"
        Me.Chk_Trendlines_Vch.UseVisualStyleBackColor = true
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway_Vch)
        Me.GroupBox3.Controls.Add(Me.Grp_CustomVch)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom_Vch)
        Me.GroupBox3.Location = New System.Drawing.Point(72, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(356, 107)
        Me.GroupBox3.TabIndex = 46
        Me.GroupBox3.TabStop = false
        Me.GroupBox3.Text = "Period"
        '
        'Rb_TallyGateway_Vch
        '
        Me.Rb_TallyGateway_Vch.AutoSize = true
        Me.Rb_TallyGateway_Vch.Checked = true
        Me.Rb_TallyGateway_Vch.Location = New System.Drawing.Point(30, 19)
        Me.Rb_TallyGateway_Vch.Name = "Rb_TallyGateway_Vch"
        Me.Rb_TallyGateway_Vch.Size = New System.Drawing.Size(100, 17)
        Me.Rb_TallyGateway_Vch.TabIndex = 37
        Me.Rb_TallyGateway_Vch.TabStop = true
        Me.Rb_TallyGateway_Vch.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Vch.UseVisualStyleBackColor = true
        '
        'Grp_CustomVch
        '
        Me.Grp_CustomVch.Controls.Add(Me.Label2)
        Me.Grp_CustomVch.Controls.Add(Me.Dtp_EndDate_Vch)
        Me.Grp_CustomVch.Controls.Add(Me.Dtp_StartDate_Vch)
        Me.Grp_CustomVch.Controls.Add(Me.Label6)
        Me.Grp_CustomVch.Location = New System.Drawing.Point(99, 38)
        Me.Grp_CustomVch.Name = "Grp_CustomVch"
        Me.Grp_CustomVch.Size = New System.Drawing.Size(254, 65)
        Me.Grp_CustomVch.TabIndex = 39
        Me.Grp_CustomVch.TabStop = false
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(34, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Vch
        '
        Me.Dtp_EndDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Vch.Location = New System.Drawing.Point(120, 38)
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
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(6, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Rb_Custom_Vch
        '
        Me.Rb_Custom_Vch.AutoSize = true
        Me.Rb_Custom_Vch.Location = New System.Drawing.Point(154, 19)
        Me.Rb_Custom_Vch.Name = "Rb_Custom_Vch"
        Me.Rb_Custom_Vch.Size = New System.Drawing.Size(93, 17)
        Me.Rb_Custom_Vch.TabIndex = 38
        Me.Rb_Custom_Vch.Text = "Custom Period"
        Me.Rb_Custom_Vch.UseVisualStyleBackColor = true
        '
        'Chk_PartyLedgerName_Vch
        '
        Me.Chk_PartyLedgerName_Vch.AutoSize = true
        Me.Chk_PartyLedgerName_Vch.Checked = true
        Me.Chk_PartyLedgerName_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedgerName_Vch.Location = New System.Drawing.Point(174, 179)
        Me.Chk_PartyLedgerName_Vch.Name = "Chk_PartyLedgerName_Vch"
        Me.Chk_PartyLedgerName_Vch.Size = New System.Drawing.Size(116, 17)
        Me.Chk_PartyLedgerName_Vch.TabIndex = 28
        Me.Chk_PartyLedgerName_Vch.Text = "Show Party Names"
        Me.Chk_PartyLedgerName_Vch.UseVisualStyleBackColor = true
        '
        'Chk_Narration_Vch
        '
        Me.Chk_Narration_Vch.AutoSize = true
        Me.Chk_Narration_Vch.Checked = true
        Me.Chk_Narration_Vch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration_Vch.Location = New System.Drawing.Point(174, 161)
        Me.Chk_Narration_Vch.Name = "Chk_Narration_Vch"
        Me.Chk_Narration_Vch.Size = New System.Drawing.Size(104, 17)
        Me.Chk_Narration_Vch.TabIndex = 27
        Me.Chk_Narration_Vch.Text = "Show Narrations"
        Me.Chk_Narration_Vch.UseVisualStyleBackColor = true
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(75, 141)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Select the Optional Fields :"
        '
        'Rb_Summary_Vch
        '
        Me.Rb_Summary_Vch.AutoSize = true
        Me.Rb_Summary_Vch.Location = New System.Drawing.Point(258, 116)
        Me.Rb_Summary_Vch.Name = "Rb_Summary_Vch"
        Me.Rb_Summary_Vch.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary_Vch.TabIndex = 25
        Me.Rb_Summary_Vch.Text = "Summary"
        Me.Rb_Summary_Vch.UseVisualStyleBackColor = true
        '
        'Rb_Details_Vch
        '
        Me.Rb_Details_Vch.AutoSize = true
        Me.Rb_Details_Vch.Checked = true
        Me.Rb_Details_Vch.Location = New System.Drawing.Point(174, 116)
        Me.Rb_Details_Vch.Name = "Rb_Details_Vch"
        Me.Rb_Details_Vch.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details_Vch.TabIndex = 24
        Me.Rb_Details_Vch.TabStop = true
        Me.Rb_Details_Vch.Text = "Details"
        Me.Rb_Details_Vch.UseVisualStyleBackColor = true
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(75, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Display Option:"
        '
        'DGV_Display_Vch
        '
        Me.DGV_Display_Vch.AllowUserToAddRows = false
        Me.DGV_Display_Vch.AllowUserToDeleteRows = false
        Me.DGV_Display_Vch.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display_Vch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Vch.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14})
        Me.DGV_Display_Vch.Location = New System.Drawing.Point(78, 161)
        Me.DGV_Display_Vch.Name = "DGV_Display_Vch"
        Me.DGV_Display_Vch.ReadOnly = true
        Me.DGV_Display_Vch.Size = New System.Drawing.Size(61, 21)
        Me.DGV_Display_Vch.TabIndex = 19
        Me.DGV_Display_Vch.Visible = false
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = true
        '
        'Column2
        '
        Me.Column2.HeaderText = "Particulars"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = true
        Me.Column2.Width = 350
        '
        'Column3
        '
        Me.Column3.HeaderText = "Vch Type"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = true
        Me.Column3.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "Vch No."
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = true
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit Amount"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = true
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit Amount"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = true
        '
        'Column7
        '
        Me.Column7.HeaderText = "PartyName"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = true
        '
        'Column8
        '
        Me.Column8.HeaderText = "Narration"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = true
        '
        'Column9
        '
        Me.Column9.HeaderText = "Parent"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = true
        '
        'Column10
        '
        Me.Column10.HeaderText = "PrimaryGroup"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = true
        '
        'Column11
        '
        Me.Column11.HeaderText = "PartyGSTIN"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = true
        '
        'Column12
        '
        Me.Column12.HeaderText = "GST_Registration_Type"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = true
        '
        'Column13
        '
        Me.Column13.HeaderText = "State"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = true
        '
        'Column14
        '
        Me.Column14.HeaderText = "Place_of_Supply"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = true
        '
        'MonthWise
        '
        Me.MonthWise.BackColor = System.Drawing.SystemColors.Control
        Me.MonthWise.Controls.Add(Me.Grp_Equal1)
        Me.MonthWise.Controls.Add(Me.Grp_OptionalFlds)
        Me.MonthWise.Controls.Add(Me.Grp_DisplayOptions)
        Me.MonthWise.Controls.Add(Me.Grp_Period)
        Me.MonthWise.Location = New System.Drawing.Point(4, 27)
        Me.MonthWise.Name = "MonthWise"
        Me.MonthWise.Size = New System.Drawing.Size(535, 256)
        Me.MonthWise.TabIndex = 1
        Me.MonthWise.Text = "Month-wise"
        '
        'Grp_Equal1
        '
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectAll1)
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectLedger1)
        Me.Grp_Equal1.Controls.Add(Me.Cbo_LedgerName1)
        Me.Grp_Equal1.Location = New System.Drawing.Point(334, 8)
        Me.Grp_Equal1.Name = "Grp_Equal1"
        Me.Grp_Equal1.Size = New System.Drawing.Size(195, 236)
        Me.Grp_Equal1.TabIndex = 184
        Me.Grp_Equal1.TabStop = false
        Me.Grp_Equal1.Text = "Ledgers under Sundry Debtors :"
        '
        'Chk_SelectAll1
        '
        Me.Chk_SelectAll1.AutoSize = true
        Me.Chk_SelectAll1.Location = New System.Drawing.Point(7, 211)
        Me.Chk_SelectAll1.Name = "Chk_SelectAll1"
        Me.Chk_SelectAll1.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll1.TabIndex = 54
        Me.Chk_SelectAll1.Text = "Select All"
        Me.Chk_SelectAll1.UseVisualStyleBackColor = true
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.CheckOnClick = true
        Me.Chk_SelectLedger1.FormattingEnabled = true
        Me.Chk_SelectLedger1.HorizontalScrollbar = true
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(7, 52)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(183, 154)
        Me.Chk_SelectLedger1.TabIndex = 53
        '
        'Cbo_LedgerName1
        '
        Me.Cbo_LedgerName1.FormattingEnabled = true
        Me.Cbo_LedgerName1.Location = New System.Drawing.Point(7, 23)
        Me.Cbo_LedgerName1.Name = "Cbo_LedgerName1"
        Me.Cbo_LedgerName1.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_LedgerName1.TabIndex = 52
        '
        'Grp_OptionalFlds
        '
        Me.Grp_OptionalFlds.Controls.Add(Me.DGV_DisplayExt)
        Me.Grp_OptionalFlds.Controls.Add(Me.DGV_DisplayMonthWise)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_Narration)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_PartyGSTIN)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_PlaceofSupply)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_GSTRegType)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_StateName)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_PartyLedgerName)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_Trans_Parent)
        Me.Grp_OptionalFlds.Controls.Add(Me.Chk_MW_Trans_PriGrp)
        Me.Grp_OptionalFlds.Location = New System.Drawing.Point(5, 120)
        Me.Grp_OptionalFlds.Name = "Grp_OptionalFlds"
        Me.Grp_OptionalFlds.Size = New System.Drawing.Size(323, 124)
        Me.Grp_OptionalFlds.TabIndex = 183
        Me.Grp_OptionalFlds.TabStop = false
        Me.Grp_OptionalFlds.Text = "Select the Optional Fields :"
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = false
        Me.DGV_DisplayExt.AllowUserToDeleteRows = false
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(6, 67)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = true
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(54, 39)
        Me.DGV_DisplayExt.TabIndex = 183
        Me.DGV_DisplayExt.Visible = false
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = true
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = true
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = true
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = true
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = true
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = true
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = true
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = true
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = true
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = true
        '
        'DGV_DisplayMonthWise
        '
        Me.DGV_DisplayMonthWise.AllowUserToAddRows = false
        Me.DGV_DisplayMonthWise.AllowUserToDeleteRows = false
        Me.DGV_DisplayMonthWise.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayMonthWise.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayMonthWise.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21})
        Me.DGV_DisplayMonthWise.Location = New System.Drawing.Point(6, 23)
        Me.DGV_DisplayMonthWise.Name = "DGV_DisplayMonthWise"
        Me.DGV_DisplayMonthWise.ReadOnly = true
        Me.DGV_DisplayMonthWise.Size = New System.Drawing.Size(54, 39)
        Me.DGV_DisplayMonthWise.TabIndex = 182
        Me.DGV_DisplayMonthWise.Visible = false
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = true
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = true
        Me.DataGridViewTextBoxColumn9.Width = 350
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = true
        Me.DataGridViewTextBoxColumn10.Width = 150
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = true
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = true
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = true
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = true
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = true
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = true
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = true
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "PartyGSTIN"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = true
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "GST_Registration_Type"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = true
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "State"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = true
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Place_of_Supply"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = true
        '
        'Chk_MW_Narration
        '
        Me.Chk_MW_Narration.AutoSize = true
        Me.Chk_MW_Narration.Checked = true
        Me.Chk_MW_Narration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_Narration.Location = New System.Drawing.Point(74, 23)
        Me.Chk_MW_Narration.Name = "Chk_MW_Narration"
        Me.Chk_MW_Narration.Size = New System.Drawing.Size(104, 17)
        Me.Chk_MW_Narration.TabIndex = 174
        Me.Chk_MW_Narration.Text = "Show Narrations"
        Me.Chk_MW_Narration.UseVisualStyleBackColor = true
        '
        'Chk_MW_PartyGSTIN
        '
        Me.Chk_MW_PartyGSTIN.AutoSize = true
        Me.Chk_MW_PartyGSTIN.Checked = true
        Me.Chk_MW_PartyGSTIN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_PartyGSTIN.Location = New System.Drawing.Point(203, 23)
        Me.Chk_MW_PartyGSTIN.Name = "Chk_MW_PartyGSTIN"
        Me.Chk_MW_PartyGSTIN.Size = New System.Drawing.Size(86, 17)
        Me.Chk_MW_PartyGSTIN.TabIndex = 178
        Me.Chk_MW_PartyGSTIN.Text = "Party GSTIN"
        Me.Chk_MW_PartyGSTIN.UseVisualStyleBackColor = true
        '
        'Chk_MW_PlaceofSupply
        '
        Me.Chk_MW_PlaceofSupply.AutoSize = true
        Me.Chk_MW_PlaceofSupply.Checked = true
        Me.Chk_MW_PlaceofSupply.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_PlaceofSupply.Location = New System.Drawing.Point(203, 89)
        Me.Chk_MW_PlaceofSupply.Name = "Chk_MW_PlaceofSupply"
        Me.Chk_MW_PlaceofSupply.Size = New System.Drawing.Size(100, 17)
        Me.Chk_MW_PlaceofSupply.TabIndex = 181
        Me.Chk_MW_PlaceofSupply.Text = "Place of Supply"
        Me.Chk_MW_PlaceofSupply.UseVisualStyleBackColor = true
        '
        'Chk_MW_GSTRegType
        '
        Me.Chk_MW_GSTRegType.AutoSize = true
        Me.Chk_MW_GSTRegType.Checked = true
        Me.Chk_MW_GSTRegType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_GSTRegType.Location = New System.Drawing.Point(203, 45)
        Me.Chk_MW_GSTRegType.Name = "Chk_MW_GSTRegType"
        Me.Chk_MW_GSTRegType.Size = New System.Drawing.Size(107, 17)
        Me.Chk_MW_GSTRegType.TabIndex = 179
        Me.Chk_MW_GSTRegType.Text = "GST Regn. Type"
        Me.Chk_MW_GSTRegType.UseVisualStyleBackColor = true
        '
        'Chk_MW_StateName
        '
        Me.Chk_MW_StateName.AutoSize = true
        Me.Chk_MW_StateName.Checked = true
        Me.Chk_MW_StateName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_StateName.Location = New System.Drawing.Point(203, 67)
        Me.Chk_MW_StateName.Name = "Chk_MW_StateName"
        Me.Chk_MW_StateName.Size = New System.Drawing.Size(51, 17)
        Me.Chk_MW_StateName.TabIndex = 180
        Me.Chk_MW_StateName.Text = "State"
        Me.Chk_MW_StateName.UseVisualStyleBackColor = true
        '
        'Chk_MW_PartyLedgerName
        '
        Me.Chk_MW_PartyLedgerName.AutoSize = true
        Me.Chk_MW_PartyLedgerName.Checked = true
        Me.Chk_MW_PartyLedgerName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_MW_PartyLedgerName.Location = New System.Drawing.Point(74, 45)
        Me.Chk_MW_PartyLedgerName.Name = "Chk_MW_PartyLedgerName"
        Me.Chk_MW_PartyLedgerName.Size = New System.Drawing.Size(116, 17)
        Me.Chk_MW_PartyLedgerName.TabIndex = 175
        Me.Chk_MW_PartyLedgerName.Text = "Show Party Names"
        Me.Chk_MW_PartyLedgerName.UseVisualStyleBackColor = true
        '
        'Chk_MW_Trans_Parent
        '
        Me.Chk_MW_Trans_Parent.AutoSize = true
        Me.Chk_MW_Trans_Parent.Location = New System.Drawing.Point(74, 67)
        Me.Chk_MW_Trans_Parent.Name = "Chk_MW_Trans_Parent"
        Me.Chk_MW_Trans_Parent.Size = New System.Drawing.Size(57, 17)
        Me.Chk_MW_Trans_Parent.TabIndex = 176
        Me.Chk_MW_Trans_Parent.Text = "Parent"
        Me.Chk_MW_Trans_Parent.UseVisualStyleBackColor = true
        '
        'Chk_MW_Trans_PriGrp
        '
        Me.Chk_MW_Trans_PriGrp.AutoSize = true
        Me.Chk_MW_Trans_PriGrp.Location = New System.Drawing.Point(74, 89)
        Me.Chk_MW_Trans_PriGrp.Name = "Chk_MW_Trans_PriGrp"
        Me.Chk_MW_Trans_PriGrp.Size = New System.Drawing.Size(92, 17)
        Me.Chk_MW_Trans_PriGrp.TabIndex = 177
        Me.Chk_MW_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_MW_Trans_PriGrp.UseVisualStyleBackColor = true
        '
        'Grp_DisplayOptions
        '
        Me.Grp_DisplayOptions.Controls.Add(Me.Rb_MW_Details)
        Me.Grp_DisplayOptions.Controls.Add(Me.Rb_MW_Summary)
        Me.Grp_DisplayOptions.Location = New System.Drawing.Point(5, 67)
        Me.Grp_DisplayOptions.Name = "Grp_DisplayOptions"
        Me.Grp_DisplayOptions.Size = New System.Drawing.Size(323, 45)
        Me.Grp_DisplayOptions.TabIndex = 182
        Me.Grp_DisplayOptions.TabStop = false
        Me.Grp_DisplayOptions.Text = "Display Option:"
        '
        'Rb_MW_Details
        '
        Me.Rb_MW_Details.AutoSize = true
        Me.Rb_MW_Details.Checked = true
        Me.Rb_MW_Details.Location = New System.Drawing.Point(74, 19)
        Me.Rb_MW_Details.Name = "Rb_MW_Details"
        Me.Rb_MW_Details.Size = New System.Drawing.Size(57, 17)
        Me.Rb_MW_Details.TabIndex = 53
        Me.Rb_MW_Details.TabStop = true
        Me.Rb_MW_Details.Text = "Details"
        Me.Rb_MW_Details.UseVisualStyleBackColor = true
        '
        'Rb_MW_Summary
        '
        Me.Rb_MW_Summary.AutoSize = true
        Me.Rb_MW_Summary.Location = New System.Drawing.Point(203, 19)
        Me.Rb_MW_Summary.Name = "Rb_MW_Summary"
        Me.Rb_MW_Summary.Size = New System.Drawing.Size(68, 17)
        Me.Rb_MW_Summary.TabIndex = 54
        Me.Rb_MW_Summary.Text = "Summary"
        Me.Rb_MW_Summary.UseVisualStyleBackColor = true
        '
        'Grp_Period
        '
        Me.Grp_Period.Controls.Add(Me.Label4)
        Me.Grp_Period.Controls.Add(Me.Txt_FinYear)
        Me.Grp_Period.Location = New System.Drawing.Point(5, 10)
        Me.Grp_Period.Name = "Grp_Period"
        Me.Grp_Period.Size = New System.Drawing.Size(323, 49)
        Me.Grp_Period.TabIndex = 51
        Me.Grp_Period.TabStop = false
        Me.Grp_Period.Text = "Period :"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(37, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 13)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "Fin. Year Beginning :"
        '
        'Txt_FinYear
        '
        Me.Txt_FinYear.Location = New System.Drawing.Point(155, 18)
        Me.Txt_FinYear.MaxLength = 4
        Me.Txt_FinYear.Name = "Txt_FinYear"
        Me.Txt_FinYear.ReadOnly = true
        Me.Txt_FinYear.Size = New System.Drawing.Size(116, 20)
        Me.Txt_FinYear.TabIndex = 74
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Party Name"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 350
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
        Me.DataGridViewTextBoxColumn7.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        '
        'Frm_SalesReg_Basic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(549, 341)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "Frm_SalesReg_Basic"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sales Vouchers"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.TableLayoutPanel2.ResumeLayout(false)
        Me.TabControl1.ResumeLayout(false)
        Me.Input.ResumeLayout(false)
        Me.Input.PerformLayout
        Me.GroupBox3.ResumeLayout(false)
        Me.GroupBox3.PerformLayout
        Me.Grp_CustomVch.ResumeLayout(false)
        Me.Grp_CustomVch.PerformLayout
        CType(Me.DGV_Display_Vch,System.ComponentModel.ISupportInitialize).EndInit
        Me.MonthWise.ResumeLayout(false)
        Me.Grp_Equal1.ResumeLayout(false)
        Me.Grp_Equal1.PerformLayout
        Me.Grp_OptionalFlds.ResumeLayout(false)
        Me.Grp_OptionalFlds.PerformLayout
        CType(Me.DGV_DisplayExt,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.DGV_DisplayMonthWise,System.ComponentModel.ISupportInitialize).EndInit
        Me.Grp_DisplayOptions.ResumeLayout(false)
        Me.Grp_DisplayOptions.PerformLayout
        Me.Grp_Period.ResumeLayout(false)
        Me.Grp_Period.PerformLayout
        Me.ResumeLayout(false)

End Sub

End Class
