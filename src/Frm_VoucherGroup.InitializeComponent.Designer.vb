Partial Class Frm_VoucherGroup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_VoucherGroup))
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_OPLT0 = New System.Windows.Forms.CheckBox()
        Me.Chk_OPGr0 = New System.Windows.Forms.CheckBox()
        Me.Chk_OpEqual = New System.Windows.Forms.CheckBox()
        Me.Chk_OpGreater = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_CPLT0 = New System.Windows.Forms.CheckBox()
        Me.Chk_CPGr0 = New System.Windows.Forms.CheckBox()
        Me.Chk_ClEqual = New System.Windows.Forms.CheckBox()
        Me.Chk_ClGreater = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_DOB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_DOB_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_DCB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_DCB_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_DR_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_DR_Greater = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Chk_Cr_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_Cr_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_CrOpBal_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CrOpBal_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Chk_CrClsBal_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CrClsBal_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_CashInflow_greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CashInflow_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Chk_CashOutflow_Gretaer = New System.Windows.Forms.CheckBox()
        Me.Chk_CashOutflow_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Chk_Over_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_Over_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_OPCB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_DRCROCB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_DrCRTotal_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_CrOPCb_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_ChInOut_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Over_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Chk_AllLedgerGroups = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(400, 615)
        Me.Btn_Ok.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Ok.TabIndex = 0
        Me.Btn_Ok.Text = "OK"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(508, 615)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 1
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(25, 615)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 2
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_OPLT0)
        Me.GroupBox1.Controls.Add(Me.Chk_OPGr0)
        Me.GroupBox1.Controls.Add(Me.Chk_OpEqual)
        Me.GroupBox1.Controls.Add(Me.Chk_OpGreater)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 75)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(267, 98)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Opening Balances :"
        '
        'Chk_OPLT0
        '
        Me.Chk_OPLT0.AutoSize = True
        Me.Chk_OPLT0.Location = New System.Drawing.Point(147, 66)
        Me.Chk_OPLT0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPLT0.Name = "Chk_OPLT0"
        Me.Chk_OPLT0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OPLT0.TabIndex = 7
        Me.Chk_OPLT0.Text = "< 0"
        Me.Chk_OPLT0.UseVisualStyleBackColor = True
        '
        'Chk_OPGr0
        '
        Me.Chk_OPGr0.AutoSize = True
        Me.Chk_OPGr0.Location = New System.Drawing.Point(45, 66)
        Me.Chk_OPGr0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPGr0.Name = "Chk_OPGr0"
        Me.Chk_OPGr0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OPGr0.TabIndex = 6
        Me.Chk_OPGr0.Text = "> 0"
        Me.Chk_OPGr0.UseVisualStyleBackColor = True
        '
        'Chk_OpEqual
        '
        Me.Chk_OpEqual.AutoSize = True
        Me.Chk_OpEqual.Location = New System.Drawing.Point(45, 37)
        Me.Chk_OpEqual.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OpEqual.Name = "Chk_OpEqual"
        Me.Chk_OpEqual.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OpEqual.TabIndex = 4
        Me.Chk_OpEqual.Text = "= 0"
        Me.Chk_OpEqual.UseVisualStyleBackColor = True
        '
        'Chk_OpGreater
        '
        Me.Chk_OpGreater.AutoSize = True
        Me.Chk_OpGreater.Location = New System.Drawing.Point(147, 37)
        Me.Chk_OpGreater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OpGreater.Name = "Chk_OpGreater"
        Me.Chk_OpGreater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_OpGreater.TabIndex = 5
        Me.Chk_OpGreater.Text = "<> 0"
        Me.Chk_OpGreater.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_CPLT0)
        Me.GroupBox2.Controls.Add(Me.Chk_CPGr0)
        Me.GroupBox2.Controls.Add(Me.Chk_ClEqual)
        Me.GroupBox2.Controls.Add(Me.Chk_ClGreater)
        Me.GroupBox2.Location = New System.Drawing.Point(311, 75)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(267, 98)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Closing Balances :"
        '
        'Chk_CPLT0
        '
        Me.Chk_CPLT0.AutoSize = True
        Me.Chk_CPLT0.Location = New System.Drawing.Point(153, 66)
        Me.Chk_CPLT0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CPLT0.Name = "Chk_CPLT0"
        Me.Chk_CPLT0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CPLT0.TabIndex = 11
        Me.Chk_CPLT0.Text = "< 0"
        Me.Chk_CPLT0.UseVisualStyleBackColor = True
        '
        'Chk_CPGr0
        '
        Me.Chk_CPGr0.AutoSize = True
        Me.Chk_CPGr0.Location = New System.Drawing.Point(40, 66)
        Me.Chk_CPGr0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CPGr0.Name = "Chk_CPGr0"
        Me.Chk_CPGr0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CPGr0.TabIndex = 10
        Me.Chk_CPGr0.Text = "> 0"
        Me.Chk_CPGr0.UseVisualStyleBackColor = True
        '
        'Chk_ClEqual
        '
        Me.Chk_ClEqual.AutoSize = True
        Me.Chk_ClEqual.Location = New System.Drawing.Point(40, 37)
        Me.Chk_ClEqual.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClEqual.Name = "Chk_ClEqual"
        Me.Chk_ClEqual.Size = New System.Drawing.Size(46, 20)
        Me.Chk_ClEqual.TabIndex = 8
        Me.Chk_ClEqual.Text = "= 0"
        Me.Chk_ClEqual.UseVisualStyleBackColor = True
        '
        'Chk_ClGreater
        '
        Me.Chk_ClGreater.AutoSize = True
        Me.Chk_ClGreater.Location = New System.Drawing.Point(153, 37)
        Me.Chk_ClGreater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClGreater.Name = "Chk_ClGreater"
        Me.Chk_ClGreater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_ClGreater.TabIndex = 9
        Me.Chk_ClGreater.Text = "<> 0"
        Me.Chk_ClGreater.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(157, 587)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 4
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_DOB_Greater)
        Me.GroupBox3.Controls.Add(Me.Chk_DOB_Equal)
        Me.GroupBox3.Location = New System.Drawing.Point(25, 181)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Debit Opening Balances :"
        '
        'Chk_DOB_Greater
        '
        Me.Chk_DOB_Greater.AutoSize = True
        Me.Chk_DOB_Greater.Location = New System.Drawing.Point(147, 33)
        Me.Chk_DOB_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DOB_Greater.Name = "Chk_DOB_Greater"
        Me.Chk_DOB_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_DOB_Greater.TabIndex = 1
        Me.Chk_DOB_Greater.Text = "<> 0"
        Me.Chk_DOB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_DOB_Equal
        '
        Me.Chk_DOB_Equal.AutoSize = True
        Me.Chk_DOB_Equal.Location = New System.Drawing.Point(45, 33)
        Me.Chk_DOB_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DOB_Equal.Name = "Chk_DOB_Equal"
        Me.Chk_DOB_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_DOB_Equal.TabIndex = 0
        Me.Chk_DOB_Equal.Text = "= 0"
        Me.Chk_DOB_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_DCB_Greater)
        Me.GroupBox4.Controls.Add(Me.Chk_DCB_Equal)
        Me.GroupBox4.Location = New System.Drawing.Point(312, 181)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Debit Closing Balances :"
        '
        'Chk_DCB_Greater
        '
        Me.Chk_DCB_Greater.AutoSize = True
        Me.Chk_DCB_Greater.Location = New System.Drawing.Point(152, 33)
        Me.Chk_DCB_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DCB_Greater.Name = "Chk_DCB_Greater"
        Me.Chk_DCB_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_DCB_Greater.TabIndex = 1
        Me.Chk_DCB_Greater.Text = "<> 0"
        Me.Chk_DCB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_DCB_Equal
        '
        Me.Chk_DCB_Equal.AutoSize = True
        Me.Chk_DCB_Equal.Location = New System.Drawing.Point(39, 33)
        Me.Chk_DCB_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DCB_Equal.Name = "Chk_DCB_Equal"
        Me.Chk_DCB_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_DCB_Equal.TabIndex = 0
        Me.Chk_DCB_Equal.Text = "= 0"
        Me.Chk_DCB_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_DR_Equal)
        Me.GroupBox5.Controls.Add(Me.Chk_DR_Greater)
        Me.GroupBox5.Location = New System.Drawing.Point(27, 262)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Debit Totals :"
        '
        'Chk_DR_Equal
        '
        Me.Chk_DR_Equal.AutoSize = True
        Me.Chk_DR_Equal.Location = New System.Drawing.Point(44, 34)
        Me.Chk_DR_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DR_Equal.Name = "Chk_DR_Equal"
        Me.Chk_DR_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_DR_Equal.TabIndex = 6
        Me.Chk_DR_Equal.Text = "= 0"
        Me.Chk_DR_Equal.UseVisualStyleBackColor = True
        '
        'Chk_DR_Greater
        '
        Me.Chk_DR_Greater.AutoSize = True
        Me.Chk_DR_Greater.Location = New System.Drawing.Point(145, 34)
        Me.Chk_DR_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DR_Greater.Name = "Chk_DR_Greater"
        Me.Chk_DR_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_DR_Greater.TabIndex = 7
        Me.Chk_DR_Greater.Text = "<> 0"
        Me.Chk_DR_Greater.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Chk_Cr_Greater)
        Me.GroupBox6.Controls.Add(Me.Chk_Cr_Equal)
        Me.GroupBox6.Location = New System.Drawing.Point(311, 262)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Credit Totals :"
        '
        'Chk_Cr_Greater
        '
        Me.Chk_Cr_Greater.AutoSize = True
        Me.Chk_Cr_Greater.Location = New System.Drawing.Point(153, 34)
        Me.Chk_Cr_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Cr_Greater.Name = "Chk_Cr_Greater"
        Me.Chk_Cr_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_Cr_Greater.TabIndex = 1
        Me.Chk_Cr_Greater.Text = "<> 0"
        Me.Chk_Cr_Greater.UseVisualStyleBackColor = True
        '
        'Chk_Cr_Equal
        '
        Me.Chk_Cr_Equal.AutoSize = True
        Me.Chk_Cr_Equal.Location = New System.Drawing.Point(40, 34)
        Me.Chk_Cr_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Cr_Equal.Name = "Chk_Cr_Equal"
        Me.Chk_Cr_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_Cr_Equal.TabIndex = 0
        Me.Chk_Cr_Equal.Text = "= 0"
        Me.Chk_Cr_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Chk_CrOpBal_Greater)
        Me.GroupBox7.Controls.Add(Me.Chk_CrOpBal_Equal)
        Me.GroupBox7.Location = New System.Drawing.Point(27, 343)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Credit Opening Balances :"
        '
        'Chk_CrOpBal_Greater
        '
        Me.Chk_CrOpBal_Greater.AutoSize = True
        Me.Chk_CrOpBal_Greater.Location = New System.Drawing.Point(145, 37)
        Me.Chk_CrOpBal_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrOpBal_Greater.Name = "Chk_CrOpBal_Greater"
        Me.Chk_CrOpBal_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CrOpBal_Greater.TabIndex = 1
        Me.Chk_CrOpBal_Greater.Text = "<> 0"
        Me.Chk_CrOpBal_Greater.UseVisualStyleBackColor = True
        '
        'Chk_CrOpBal_Equal
        '
        Me.Chk_CrOpBal_Equal.AutoSize = True
        Me.Chk_CrOpBal_Equal.Location = New System.Drawing.Point(44, 37)
        Me.Chk_CrOpBal_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrOpBal_Equal.Name = "Chk_CrOpBal_Equal"
        Me.Chk_CrOpBal_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CrOpBal_Equal.TabIndex = 0
        Me.Chk_CrOpBal_Equal.Text = "= 0"
        Me.Chk_CrOpBal_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Chk_CrClsBal_Greater)
        Me.GroupBox8.Controls.Add(Me.Chk_CrClsBal_Equal)
        Me.GroupBox8.Location = New System.Drawing.Point(311, 343)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Credit Closing Balances :"
        '
        'Chk_CrClsBal_Greater
        '
        Me.Chk_CrClsBal_Greater.AutoSize = True
        Me.Chk_CrClsBal_Greater.Location = New System.Drawing.Point(153, 37)
        Me.Chk_CrClsBal_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrClsBal_Greater.Name = "Chk_CrClsBal_Greater"
        Me.Chk_CrClsBal_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CrClsBal_Greater.TabIndex = 1
        Me.Chk_CrClsBal_Greater.Text = "<> 0"
        Me.Chk_CrClsBal_Greater.UseVisualStyleBackColor = True
        '
        'Chk_CrClsBal_Equal
        '
        Me.Chk_CrClsBal_Equal.AutoSize = True
        Me.Chk_CrClsBal_Equal.Location = New System.Drawing.Point(40, 37)
        Me.Chk_CrClsBal_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrClsBal_Equal.Name = "Chk_CrClsBal_Equal"
        Me.Chk_CrClsBal_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CrClsBal_Equal.TabIndex = 0
        Me.Chk_CrClsBal_Equal.Text = "= 0"
        Me.Chk_CrClsBal_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Chk_CashInflow_greater)
        Me.GroupBox9.Controls.Add(Me.Chk_CashInflow_Equal)
        Me.GroupBox9.Location = New System.Drawing.Point(25, 425)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Cash Inflow :"
        '
        'Chk_CashInflow_greater
        '
        Me.Chk_CashInflow_greater.AutoSize = True
        Me.Chk_CashInflow_greater.Location = New System.Drawing.Point(147, 36)
        Me.Chk_CashInflow_greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashInflow_greater.Name = "Chk_CashInflow_greater"
        Me.Chk_CashInflow_greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CashInflow_greater.TabIndex = 1
        Me.Chk_CashInflow_greater.Text = "<> 0"
        Me.Chk_CashInflow_greater.UseVisualStyleBackColor = True
        '
        'Chk_CashInflow_Equal
        '
        Me.Chk_CashInflow_Equal.AutoSize = True
        Me.Chk_CashInflow_Equal.Location = New System.Drawing.Point(45, 36)
        Me.Chk_CashInflow_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashInflow_Equal.Name = "Chk_CashInflow_Equal"
        Me.Chk_CashInflow_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CashInflow_Equal.TabIndex = 0
        Me.Chk_CashInflow_Equal.Text = "= 0"
        Me.Chk_CashInflow_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Chk_CashOutflow_Gretaer)
        Me.GroupBox10.Controls.Add(Me.Chk_CashOutflow_Equal)
        Me.GroupBox10.Location = New System.Drawing.Point(312, 425)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox10.TabIndex = 0
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Cash Outflow :"
        '
        'Chk_CashOutflow_Gretaer
        '
        Me.Chk_CashOutflow_Gretaer.AutoSize = True
        Me.Chk_CashOutflow_Gretaer.Location = New System.Drawing.Point(152, 36)
        Me.Chk_CashOutflow_Gretaer.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashOutflow_Gretaer.Name = "Chk_CashOutflow_Gretaer"
        Me.Chk_CashOutflow_Gretaer.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CashOutflow_Gretaer.TabIndex = 1
        Me.Chk_CashOutflow_Gretaer.Text = "<> 0"
        Me.Chk_CashOutflow_Gretaer.UseVisualStyleBackColor = True
        '
        'Chk_CashOutflow_Equal
        '
        Me.Chk_CashOutflow_Equal.AutoSize = True
        Me.Chk_CashOutflow_Equal.Location = New System.Drawing.Point(39, 36)
        Me.Chk_CashOutflow_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CashOutflow_Equal.Name = "Chk_CashOutflow_Equal"
        Me.Chk_CashOutflow_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CashOutflow_Equal.TabIndex = 0
        Me.Chk_CashOutflow_Equal.Text = "= 0"
        Me.Chk_CashOutflow_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Chk_Over_Greater)
        Me.GroupBox11.Controls.Add(Me.Chk_Over_Equal)
        Me.GroupBox11.Location = New System.Drawing.Point(25, 506)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Size = New System.Drawing.Size(267, 74)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Overdue Bills :"
        '
        'Chk_Over_Greater
        '
        Me.Chk_Over_Greater.AutoSize = True
        Me.Chk_Over_Greater.Location = New System.Drawing.Point(147, 36)
        Me.Chk_Over_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Over_Greater.Name = "Chk_Over_Greater"
        Me.Chk_Over_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_Over_Greater.TabIndex = 1
        Me.Chk_Over_Greater.Text = "<> 0"
        Me.Chk_Over_Greater.UseVisualStyleBackColor = True
        '
        'Chk_Over_Equal
        '
        Me.Chk_Over_Equal.AutoSize = True
        Me.Chk_Over_Equal.Location = New System.Drawing.Point(45, 36)
        Me.Chk_Over_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Over_Equal.Name = "Chk_Over_Equal"
        Me.Chk_Over_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_Over_Equal.TabIndex = 0
        Me.Chk_Over_Equal.Text = "= 0"
        Me.Chk_Over_Equal.UseVisualStyleBackColor = True
        '
        'Chk_OPCB_SelectAll
        '
        Me.Chk_OPCB_SelectAll.AutoSize = True
        Me.Chk_OPCB_SelectAll.Location = New System.Drawing.Point(588, 126)
        Me.Chk_OPCB_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPCB_SelectAll.Name = "Chk_OPCB_SelectAll"
        Me.Chk_OPCB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_OPCB_SelectAll.TabIndex = 6
        Me.Chk_OPCB_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_DRCROCB_SelectAll
        '
        Me.Chk_DRCROCB_SelectAll.AutoSize = True
        Me.Chk_DRCROCB_SelectAll.Location = New System.Drawing.Point(587, 215)
        Me.Chk_DRCROCB_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DRCROCB_SelectAll.Name = "Chk_DRCROCB_SelectAll"
        Me.Chk_DRCROCB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_DRCROCB_SelectAll.TabIndex = 7
        Me.Chk_DRCROCB_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_DrCRTotal_SelectAll
        '
        Me.Chk_DrCRTotal_SelectAll.AutoSize = True
        Me.Chk_DrCRTotal_SelectAll.Location = New System.Drawing.Point(587, 297)
        Me.Chk_DrCRTotal_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_DrCRTotal_SelectAll.Name = "Chk_DrCRTotal_SelectAll"
        Me.Chk_DrCRTotal_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_DrCRTotal_SelectAll.TabIndex = 8
        Me.Chk_DrCRTotal_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_CrOPCb_SelectAll
        '
        Me.Chk_CrOPCb_SelectAll.AutoSize = True
        Me.Chk_CrOPCb_SelectAll.Location = New System.Drawing.Point(588, 380)
        Me.Chk_CrOPCb_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrOPCb_SelectAll.Name = "Chk_CrOPCb_SelectAll"
        Me.Chk_CrOPCb_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_CrOPCb_SelectAll.TabIndex = 9
        Me.Chk_CrOPCb_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_ChInOut_SelectAll
        '
        Me.Chk_ChInOut_SelectAll.AutoSize = True
        Me.Chk_ChInOut_SelectAll.Location = New System.Drawing.Point(588, 460)
        Me.Chk_ChInOut_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ChInOut_SelectAll.Name = "Chk_ChInOut_SelectAll"
        Me.Chk_ChInOut_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_ChInOut_SelectAll.TabIndex = 10
        Me.Chk_ChInOut_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Over_SelectAll
        '
        Me.Chk_Over_SelectAll.AutoSize = True
        Me.Chk_Over_SelectAll.Location = New System.Drawing.Point(312, 543)
        Me.Chk_Over_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Over_SelectAll.Name = "Chk_Over_SelectAll"
        Me.Chk_Over_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Over_SelectAll.TabIndex = 11
        Me.Chk_Over_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(25, 587)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 12
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Chk_AllLedgerGroups)
        Me.GroupBox12.Location = New System.Drawing.Point(349, 506)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox12.Size = New System.Drawing.Size(228, 74)
        Me.GroupBox12.TabIndex = 22
        Me.GroupBox12.TabStop = False
        '
        'Chk_AllLedgerGroups
        '
        Me.Chk_AllLedgerGroups.AutoSize = True
        Me.Chk_AllLedgerGroups.Checked = True
        Me.Chk_AllLedgerGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_AllLedgerGroups.Location = New System.Drawing.Point(45, 30)
        Me.Chk_AllLedgerGroups.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AllLedgerGroups.Name = "Chk_AllLedgerGroups"
        Me.Chk_AllLedgerGroups.Size = New System.Drawing.Size(137, 20)
        Me.Chk_AllLedgerGroups.TabIndex = 7
        Me.Chk_AllLedgerGroups.Text = "All Ledger Groups"
        Me.Chk_AllLedgerGroups.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(135, 615)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Rb_Display_Flds)
        Me.GroupBox13.Controls.Add(Me.Rb_Default)
        Me.GroupBox13.Location = New System.Drawing.Point(27, 9)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox13.Size = New System.Drawing.Size(551, 50)
        Me.GroupBox13.TabIndex = 36
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Select Option :"
        '
        'Rb_Display_Flds
        '
        Me.Rb_Display_Flds.AutoSize = True
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(320, 18)
        Me.Rb_Display_Flds.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Display_Flds.Name = "Rb_Display_Flds"
        Me.Rb_Display_Flds.Size = New System.Drawing.Size(114, 20)
        Me.Rb_Display_Flds.TabIndex = 1
        Me.Rb_Display_Flds.Text = "Display Fields"
        Me.Rb_Display_Flds.UseVisualStyleBackColor = True
        '
        'Rb_Default
        '
        Me.Rb_Default.AutoSize = True
        Me.Rb_Default.Checked = True
        Me.Rb_Default.Location = New System.Drawing.Point(140, 18)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 0
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'Frm_VoucherGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(621, 650)
        Me.Controls.Add(Me.GroupBox13)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_Over_SelectAll)
        Me.Controls.Add(Me.Chk_ChInOut_SelectAll)
        Me.Controls.Add(Me.Chk_CrOPCb_SelectAll)
        Me.Controls.Add(Me.Chk_DrCRTotal_SelectAll)
        Me.Controls.Add(Me.Chk_DRCROCB_SelectAll)
        Me.Controls.Add(Me.Chk_OPCB_SelectAll)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_VoucherGroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ledger Groups"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
