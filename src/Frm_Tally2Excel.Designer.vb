Partial Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Tally2Excel))
        Me.Rb_GSTR2 = New System.Windows.Forms.RadioButton()
        Me.Rb_GSTR1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Dgv_Purchase1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Txt_SGST = New System.Windows.Forms.TextBox()
        Me.Txt_Cess = New System.Windows.Forms.TextBox()
        Me.Chk_SGST_Check = New System.Windows.Forms.CheckBox()
        Me.Txt_CGST = New System.Windows.Forms.TextBox()
        Me.Chk_IGST_Check = New System.Windows.Forms.CheckBox()
        Me.Txt_IGST = New System.Windows.Forms.TextBox()
        Me.Chk_CGST_Check = New System.Windows.Forms.CheckBox()
        Me.Chk_Cess_Check = New System.Windows.Forms.CheckBox()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Rb_AutoLedContainsGST = New System.Windows.Forms.RadioButton()
        Me.Rb_Auto = New System.Windows.Forms.RadioButton()
        Me.Rb_Select = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.Rb_Active = New System.Windows.Forms.RadioButton()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Grp_Tally = New System.Windows.Forms.GroupBox()
        Me.Btn_help = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Dgv_Purchase1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Grp_Tally.SuspendLayout()
        Me.SuspendLayout()
        '
        'Rb_GSTR2
        '
        Me.Rb_GSTR2.AutoSize = True
        Me.Rb_GSTR2.Checked = True
        Me.Rb_GSTR2.Location = New System.Drawing.Point(72, 20)
        Me.Rb_GSTR2.Name = "Rb_GSTR2"
        Me.Rb_GSTR2.Size = New System.Drawing.Size(64, 17)
        Me.Rb_GSTR2.TabIndex = 56
        Me.Rb_GSTR2.TabStop = True
        Me.Rb_GSTR2.Text = "GSTR 2"
        Me.Rb_GSTR2.UseVisualStyleBackColor = True
        '
        'Rb_GSTR1
        '
        Me.Rb_GSTR1.AutoSize = True
        Me.Rb_GSTR1.Location = New System.Drawing.Point(201, 20)
        Me.Rb_GSTR1.Name = "Rb_GSTR1"
        Me.Rb_GSTR1.Size = New System.Drawing.Size(64, 17)
        Me.Rb_GSTR1.TabIndex = 55
        Me.Rb_GSTR1.Text = "GSTR 1"
        Me.Rb_GSTR1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_GSTR2)
        Me.GroupBox1.Controls.Add(Me.Rb_GSTR1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(374, 48)
        Me.GroupBox1.TabIndex = 57
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tally2Export :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(10, 158)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(316, 13)
        Me.Label5.TabIndex = 79
        Me.Label5.Text = "**Entered Ledgername should be matched with Tally Ledgername"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(6, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 77
        Me.Label4.Text = "(OPTIONAL)"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Dgv_Purchase1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Chk_Con_SelectAll)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Txt_SGST)
        Me.GroupBox2.Controls.Add(Me.Txt_Cess)
        Me.GroupBox2.Controls.Add(Me.Chk_SGST_Check)
        Me.GroupBox2.Controls.Add(Me.Txt_CGST)
        Me.GroupBox2.Controls.Add(Me.Chk_IGST_Check)
        Me.GroupBox2.Controls.Add(Me.Txt_IGST)
        Me.GroupBox2.Controls.Add(Me.Chk_CGST_Check)
        Me.GroupBox2.Controls.Add(Me.Chk_Cess_Check)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 233)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(374, 180)
        Me.GroupBox2.TabIndex = 62
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Custom GST Ledger Names :"
        '
        'Dgv_Purchase1
        '
        Me.Dgv_Purchase1.AllowUserToAddRows = False
        Me.Dgv_Purchase1.AllowUserToDeleteRows = False
        Me.Dgv_Purchase1.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Purchase1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Purchase1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.Column30, Me.Column31, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn18, Me.Column32, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.Column34, Me.Column33})
        Me.Dgv_Purchase1.Location = New System.Drawing.Point(172, 16)
        Me.Dgv_Purchase1.Name = "Dgv_Purchase1"
        Me.Dgv_Purchase1.ReadOnly = True
        Me.Dgv_Purchase1.Size = New System.Drawing.Size(32, 13)
        Me.Dgv_Purchase1.TabIndex = 80
        Me.Dgv_Purchase1.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "GSTIN_of_Supplier"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Invoice_Number"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Invoice_date"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Invoice_Value"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Place_Of_Supply"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'Column30
        '
        Me.Column30.HeaderText = "Reverse_Charge"
        Me.Column30.Name = "Column30"
        Me.Column30.ReadOnly = True
        '
        'Column31
        '
        Me.Column31.HeaderText = "Invoice_Type"
        Me.Column31.Name = "Column31"
        Me.Column31.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 350
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Taxable_Value"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 150
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "IGST"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "CGST"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "SGST"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        '
        'Column32
        '
        Me.Column32.HeaderText = "Cess"
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Ledger_Name"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "State"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "VchNo"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        '
        'Column34
        '
        Me.Column34.HeaderText = "Count_Val"
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        '
        'Column33
        '
        Me.Column33.HeaderText = "Ledger_Name"
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(281, 16)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Con_SelectAll.TabIndex = 78
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        Me.Chk_Con_SelectAll.Visible = False
        '
        'Txt_SGST
        '
        Me.Txt_SGST.Enabled = False
        Me.Txt_SGST.Location = New System.Drawing.Point(172, 44)
        Me.Txt_SGST.Name = "Txt_SGST"
        Me.Txt_SGST.Size = New System.Drawing.Size(179, 20)
        Me.Txt_SGST.TabIndex = 44
        '
        'Txt_Cess
        '
        Me.Txt_Cess.Enabled = False
        Me.Txt_Cess.Location = New System.Drawing.Point(172, 131)
        Me.Txt_Cess.Name = "Txt_Cess"
        Me.Txt_Cess.Size = New System.Drawing.Size(179, 20)
        Me.Txt_Cess.TabIndex = 50
        '
        'Chk_SGST_Check
        '
        Me.Chk_SGST_Check.AutoSize = True
        Me.Chk_SGST_Check.Location = New System.Drawing.Point(13, 44)
        Me.Chk_SGST_Check.Name = "Chk_SGST_Check"
        Me.Chk_SGST_Check.Size = New System.Drawing.Size(152, 17)
        Me.Chk_SGST_Check.TabIndex = 43
        Me.Chk_SGST_Check.Text = "SGST (Name of Ledger) = "
        Me.Chk_SGST_Check.UseVisualStyleBackColor = True
        '
        'Txt_CGST
        '
        Me.Txt_CGST.Enabled = False
        Me.Txt_CGST.Location = New System.Drawing.Point(172, 102)
        Me.Txt_CGST.Name = "Txt_CGST"
        Me.Txt_CGST.Size = New System.Drawing.Size(179, 20)
        Me.Txt_CGST.TabIndex = 49
        '
        'Chk_IGST_Check
        '
        Me.Chk_IGST_Check.AutoSize = True
        Me.Chk_IGST_Check.Location = New System.Drawing.Point(13, 73)
        Me.Chk_IGST_Check.Name = "Chk_IGST_Check"
        Me.Chk_IGST_Check.Size = New System.Drawing.Size(148, 17)
        Me.Chk_IGST_Check.TabIndex = 45
        Me.Chk_IGST_Check.Text = "IGST (Name of Ledger) = "
        Me.Chk_IGST_Check.UseVisualStyleBackColor = True
        '
        'Txt_IGST
        '
        Me.Txt_IGST.Enabled = False
        Me.Txt_IGST.Location = New System.Drawing.Point(172, 73)
        Me.Txt_IGST.Name = "Txt_IGST"
        Me.Txt_IGST.Size = New System.Drawing.Size(179, 20)
        Me.Txt_IGST.TabIndex = 48
        '
        'Chk_CGST_Check
        '
        Me.Chk_CGST_Check.AutoSize = True
        Me.Chk_CGST_Check.Location = New System.Drawing.Point(13, 102)
        Me.Chk_CGST_Check.Name = "Chk_CGST_Check"
        Me.Chk_CGST_Check.Size = New System.Drawing.Size(152, 17)
        Me.Chk_CGST_Check.TabIndex = 46
        Me.Chk_CGST_Check.Text = "CGST (Name of Ledger) = "
        Me.Chk_CGST_Check.UseVisualStyleBackColor = True
        '
        'Chk_Cess_Check
        '
        Me.Chk_Cess_Check.AutoSize = True
        Me.Chk_Cess_Check.Location = New System.Drawing.Point(13, 131)
        Me.Chk_Cess_Check.Name = "Chk_Cess_Check"
        Me.Chk_Cess_Check.Size = New System.Drawing.Size(146, 17)
        Me.Chk_Cess_Check.TabIndex = 47
        Me.Chk_Cess_Check.Text = "Cess (Name of Ledger) = "
        Me.Chk_Cess_Check.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(312, 17)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(39, 20)
        Me.Txt_Containing.TabIndex = 79
        Me.Txt_Containing.Visible = False
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.HorizontalScrollbar = True
        Me.Chk_Containing.Location = New System.Drawing.Point(13, 40)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(39, 19)
        Me.Chk_Containing.TabIndex = 78
        Me.Chk_Containing.Visible = False
        '
        'Rb_AutoLedContainsGST
        '
        Me.Rb_AutoLedContainsGST.AutoSize = True
        Me.Rb_AutoLedContainsGST.Checked = True
        Me.Rb_AutoLedContainsGST.Location = New System.Drawing.Point(78, 17)
        Me.Rb_AutoLedContainsGST.Name = "Rb_AutoLedContainsGST"
        Me.Rb_AutoLedContainsGST.Size = New System.Drawing.Size(226, 17)
        Me.Rb_AutoLedContainsGST.TabIndex = 77
        Me.Rb_AutoLedContainsGST.TabStop = True
        Me.Rb_AutoLedContainsGST.Text = "Auto (LedgerName containing ""GST"" only)"
        Me.Rb_AutoLedContainsGST.UseVisualStyleBackColor = True
        '
        'Rb_Auto
        '
        Me.Rb_Auto.AutoSize = True
        Me.Rb_Auto.Location = New System.Drawing.Point(78, 41)
        Me.Rb_Auto.Name = "Rb_Auto"
        Me.Rb_Auto.Size = New System.Drawing.Size(108, 17)
        Me.Rb_Auto.TabIndex = 43
        Me.Rb_Auto.Text = "Auto (All Ledgers)"
        Me.Rb_Auto.UseVisualStyleBackColor = True
        '
        'Rb_Select
        '
        Me.Rb_Select.AutoSize = True
        Me.Rb_Select.Location = New System.Drawing.Point(201, 41)
        Me.Rb_Select.Name = "Rb_Select"
        Me.Rb_Select.Size = New System.Drawing.Size(135, 17)
        Me.Rb_Select.TabIndex = 44
        Me.Rb_Select.Text = "Custom (Contains GST)"
        Me.Rb_Select.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Txt_Containing)
        Me.GroupBox3.Controls.Add(Me.Chk_Containing)
        Me.GroupBox3.Controls.Add(Me.Rb_AutoLedContainsGST)
        Me.GroupBox3.Controls.Add(Me.Rb_Auto)
        Me.GroupBox3.Controls.Add(Me.Rb_Select)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 165)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(374, 63)
        Me.GroupBox3.TabIndex = 61
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Option :"
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(304, 416)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 60
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(223, 416)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 59
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(217, 72)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(151, 20)
        Me.Dtp_EndDate.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(116, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Checked = True
        Me.Rb_Custom.Location = New System.Drawing.Point(78, 19)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(60, 17)
        Me.Rb_Custom.TabIndex = 1
        Me.Rb_Custom.TabStop = True
        Me.Rb_Custom.Text = "Custom"
        Me.Rb_Custom.UseVisualStyleBackColor = True
        '
        'Rb_Active
        '
        Me.Rb_Active.AutoSize = True
        Me.Rb_Active.Location = New System.Drawing.Point(177, 19)
        Me.Rb_Active.Name = "Rb_Active"
        Me.Rb_Active.Size = New System.Drawing.Size(55, 17)
        Me.Rb_Active.TabIndex = 0
        Me.Rb_Active.Text = "Active"
        Me.Rb_Active.UseVisualStyleBackColor = True
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(217, 44)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(151, 20)
        Me.Dtp_StartDate.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(88, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Grp_Tally
        '
        Me.Grp_Tally.Controls.Add(Me.Dtp_EndDate)
        Me.Grp_Tally.Controls.Add(Me.Label2)
        Me.Grp_Tally.Controls.Add(Me.Rb_Custom)
        Me.Grp_Tally.Controls.Add(Me.Rb_Active)
        Me.Grp_Tally.Controls.Add(Me.Dtp_StartDate)
        Me.Grp_Tally.Controls.Add(Me.Label6)
        Me.Grp_Tally.Location = New System.Drawing.Point(5, 60)
        Me.Grp_Tally.Name = "Grp_Tally"
        Me.Grp_Tally.Size = New System.Drawing.Size(374, 100)
        Me.Grp_Tally.TabIndex = 58
        Me.Grp_Tally.TabStop = False
        Me.Grp_Tally.Text = "Tally Software:"
        '
        'Btn_help
        '
        Me.Btn_help.Location = New System.Drawing.Point(5, 416)
        Me.Btn_help.Name = "Btn_help"
        Me.Btn_help.Size = New System.Drawing.Size(75, 23)
        Me.Btn_help.TabIndex = 63
        Me.Btn_help.Text = "Help"
        Me.Btn_help.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(86, 416)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 23)
        Me.Btn_QuickTip.TabIndex = 64
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Frm_Tally2Excel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(385, 441)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_help)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Grp_Tally)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Tally2Excel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tally2Excel"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Dgv_Purchase1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Grp_Tally.ResumeLayout(False)
        Me.Grp_Tally.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Rb_GSTR2 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_GSTR1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Con_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_SGST As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Cess As System.Windows.Forms.TextBox
    Friend WithEvents Chk_SGST_Check As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_CGST As System.Windows.Forms.TextBox
End Class
