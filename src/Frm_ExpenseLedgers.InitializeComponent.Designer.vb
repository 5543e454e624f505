Partial Class Frm_ExpenseLedgers
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ExpenseLedgers))
        Me.Chk_CC_No = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_TDSEAll_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_BWCC_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_TYQB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_OPCB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Chk_TYB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_TYB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_QB_Greater = New System.Windows.Forms.CheckBox()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Chk_QB_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_AllExpenseLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_CC_Yes = New System.Windows.Forms.CheckBox()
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
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_BW_Both = New System.Windows.Forms.CheckBox()
        Me.Chk_BW_No = New System.Windows.Forms.CheckBox()
        Me.Chk_BW_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Chk_CC_Both = New System.Windows.Forms.CheckBox()
        Me.Chk_TDS_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_TDS_No = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_TDS_Both = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.SuspendLayout()
        'Chk_CC_No
        Me.Chk_CC_No.AutoSize = True
        Me.Chk_CC_No.Location = New System.Drawing.Point(119, 36)
        Me.Chk_CC_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CC_No.Name = "Chk_CC_No"
        Me.Chk_CC_No.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CC_No.TabIndex = 1
        Me.Chk_CC_No.Text = "<> 0"
        Me.Chk_CC_No.UseVisualStyleBackColor = True
        'Chk_IndexSheet
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(11, 432)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 38
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        'Chk_TDSEAll_SelectAll
        Me.Chk_TDSEAll_SelectAll.AutoSize = True
        Me.Chk_TDSEAll_SelectAll.Location = New System.Drawing.Point(576, 384)
        Me.Chk_TDSEAll_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDSEAll_SelectAll.Name = "Chk_TDSEAll_SelectAll"
        Me.Chk_TDSEAll_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_TDSEAll_SelectAll.TabIndex = 37
        Me.Chk_TDSEAll_SelectAll.UseVisualStyleBackColor = True
        'Chk_BWCC_SelectAll
        Me.Chk_BWCC_SelectAll.AutoSize = True
        Me.Chk_BWCC_SelectAll.Location = New System.Drawing.Point(576, 304)
        Me.Chk_BWCC_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BWCC_SelectAll.Name = "Chk_BWCC_SelectAll"
        Me.Chk_BWCC_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_BWCC_SelectAll.TabIndex = 36
        Me.Chk_BWCC_SelectAll.UseVisualStyleBackColor = True
        'Chk_TYQB_SelectAll
        Me.Chk_TYQB_SelectAll.AutoSize = True
        Me.Chk_TYQB_SelectAll.Location = New System.Drawing.Point(576, 220)
        Me.Chk_TYQB_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TYQB_SelectAll.Name = "Chk_TYQB_SelectAll"
        Me.Chk_TYQB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_TYQB_SelectAll.TabIndex = 35
        Me.Chk_TYQB_SelectAll.UseVisualStyleBackColor = True
        'Chk_OPCB_SelectAll
        Me.Chk_OPCB_SelectAll.AutoSize = True
        Me.Chk_OPCB_SelectAll.Location = New System.Drawing.Point(576, 127)
        Me.Chk_OPCB_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPCB_SelectAll.Name = "Chk_OPCB_SelectAll"
        Me.Chk_OPCB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_OPCB_SelectAll.TabIndex = 34
        Me.Chk_OPCB_SelectAll.UseVisualStyleBackColor = True
        'Btn_Help
        Me.Btn_Help.Location = New System.Drawing.Point(11, 460)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 33
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        'Btn_OK
        Me.Btn_OK.Location = New System.Drawing.Point(388, 460)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 28)
        Me.Btn_OK.TabIndex = 32
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        'Chk_TYB_Greater
        Me.Chk_TYB_Greater.AutoSize = True
        Me.Chk_TYB_Greater.Location = New System.Drawing.Point(147, 34)
        Me.Chk_TYB_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TYB_Greater.Name = "Chk_TYB_Greater"
        Me.Chk_TYB_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_TYB_Greater.TabIndex = 1
        Me.Chk_TYB_Greater.Text = "<> 0"
        Me.Chk_TYB_Greater.UseVisualStyleBackColor = True
        'Chk_TYB_Equal
        Me.Chk_TYB_Equal.AutoSize = True
        Me.Chk_TYB_Equal.Location = New System.Drawing.Point(29, 34)
        Me.Chk_TYB_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TYB_Equal.Name = "Chk_TYB_Equal"
        Me.Chk_TYB_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_TYB_Equal.TabIndex = 0
        Me.Chk_TYB_Equal.Text = "= 0"
        Me.Chk_TYB_Equal.UseVisualStyleBackColor = True
        'Chk_QB_Greater
        Me.Chk_QB_Greater.AutoSize = True
        Me.Chk_QB_Greater.Location = New System.Drawing.Point(160, 34)
        Me.Chk_QB_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_QB_Greater.Name = "Chk_QB_Greater"
        Me.Chk_QB_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_QB_Greater.TabIndex = 1
        Me.Chk_QB_Greater.Text = "<> 0"
        Me.Chk_QB_Greater.UseVisualStyleBackColor = True
        'Btn_Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(496, 460)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 31
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        'Chk_SelectAll
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(141, 432)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 30
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        'GroupBox8
        Me.GroupBox8.Controls.Add(Me.Chk_QB_Greater)
        Me.GroupBox8.Controls.Add(Me.Chk_QB_Equal)
        Me.GroupBox8.Location = New System.Drawing.Point(296, 186)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(272, 74)
        Me.GroupBox8.TabIndex = 29
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "This Quarter Balances :"
        'Chk_QB_Equal
        Me.Chk_QB_Equal.AutoSize = True
        Me.Chk_QB_Equal.Location = New System.Drawing.Point(29, 34)
        Me.Chk_QB_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_QB_Equal.Name = "Chk_QB_Equal"
        Me.Chk_QB_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_QB_Equal.TabIndex = 0
        Me.Chk_QB_Equal.Text = "= 0"
        Me.Chk_QB_Equal.UseVisualStyleBackColor = True
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.Chk_TYB_Greater)
        Me.GroupBox7.Controls.Add(Me.Chk_TYB_Equal)
        Me.GroupBox7.Location = New System.Drawing.Point(11, 186)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(277, 74)
        Me.GroupBox7.TabIndex = 28
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "This Year Balances :"
        'Chk_AllExpenseLedgers
        Me.Chk_AllExpenseLedgers.AutoSize = True
        Me.Chk_AllExpenseLedgers.Checked = True
        Me.Chk_AllExpenseLedgers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_AllExpenseLedgers.Location = New System.Drawing.Point(60, 33)
        Me.Chk_AllExpenseLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AllExpenseLedgers.Name = "Chk_AllExpenseLedgers"
        Me.Chk_AllExpenseLedgers.Size = New System.Drawing.Size(153, 20)
        Me.Chk_AllExpenseLedgers.TabIndex = 7
        Me.Chk_AllExpenseLedgers.Text = "All Expense Ledgers"
        Me.Chk_AllExpenseLedgers.UseVisualStyleBackColor = True
        'Chk_CC_Yes
        Me.Chk_CC_Yes.AutoSize = True
        Me.Chk_CC_Yes.Location = New System.Drawing.Point(29, 36)
        Me.Chk_CC_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CC_Yes.Name = "Chk_CC_Yes"
        Me.Chk_CC_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CC_Yes.TabIndex = 0
        Me.Chk_CC_Yes.Text = "Yes"
        Me.Chk_CC_Yes.UseVisualStyleBackColor = True
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Chk_OPLT0)
        Me.GroupBox1.Controls.Add(Me.Chk_OPGr0)
        Me.GroupBox1.Controls.Add(Me.Chk_OpEqual)
        Me.GroupBox1.Controls.Add(Me.Chk_OpGreater)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 80)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(277, 97)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Opening Balances :"
        'Chk_OPLT0
        Me.Chk_OPLT0.AutoSize = True
        Me.Chk_OPLT0.Location = New System.Drawing.Point(147, 68)
        Me.Chk_OPLT0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPLT0.Name = "Chk_OPLT0"
        Me.Chk_OPLT0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OPLT0.TabIndex = 7
        Me.Chk_OPLT0.Text = "< 0"
        Me.Chk_OPLT0.UseVisualStyleBackColor = True
        'Chk_OPGr0
        Me.Chk_OPGr0.AutoSize = True
        Me.Chk_OPGr0.Location = New System.Drawing.Point(29, 68)
        Me.Chk_OPGr0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPGr0.Name = "Chk_OPGr0"
        Me.Chk_OPGr0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OPGr0.TabIndex = 6
        Me.Chk_OPGr0.Text = "> 0"
        Me.Chk_OPGr0.UseVisualStyleBackColor = True
        'Chk_OpEqual
        Me.Chk_OpEqual.AutoSize = True
        Me.Chk_OpEqual.Location = New System.Drawing.Point(29, 38)
        Me.Chk_OpEqual.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OpEqual.Name = "Chk_OpEqual"
        Me.Chk_OpEqual.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OpEqual.TabIndex = 4
        Me.Chk_OpEqual.Text = "= 0"
        Me.Chk_OpEqual.UseVisualStyleBackColor = True
        'Chk_OpGreater
        Me.Chk_OpGreater.AutoSize = True
        Me.Chk_OpGreater.Location = New System.Drawing.Point(147, 38)
        Me.Chk_OpGreater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OpGreater.Name = "Chk_OpGreater"
        Me.Chk_OpGreater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_OpGreater.TabIndex = 5
        Me.Chk_OpGreater.Text = "<> 0"
        Me.Chk_OpGreater.UseVisualStyleBackColor = True
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.Chk_CPLT0)
        Me.GroupBox2.Controls.Add(Me.Chk_CPGr0)
        Me.GroupBox2.Controls.Add(Me.Chk_ClEqual)
        Me.GroupBox2.Controls.Add(Me.Chk_ClGreater)
        Me.GroupBox2.Location = New System.Drawing.Point(296, 80)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(272, 97)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Closing Balances :"
        'Chk_CPLT0
        Me.Chk_CPLT0.AutoSize = True
        Me.Chk_CPLT0.Location = New System.Drawing.Point(160, 68)
        Me.Chk_CPLT0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CPLT0.Name = "Chk_CPLT0"
        Me.Chk_CPLT0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CPLT0.TabIndex = 11
        Me.Chk_CPLT0.Text = "< 0"
        Me.Chk_CPLT0.UseVisualStyleBackColor = True
        'Chk_CPGr0
        Me.Chk_CPGr0.AutoSize = True
        Me.Chk_CPGr0.Location = New System.Drawing.Point(29, 68)
        Me.Chk_CPGr0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CPGr0.Name = "Chk_CPGr0"
        Me.Chk_CPGr0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CPGr0.TabIndex = 10
        Me.Chk_CPGr0.Text = "> 0"
        Me.Chk_CPGr0.UseVisualStyleBackColor = True
        'Chk_ClEqual
        Me.Chk_ClEqual.AutoSize = True
        Me.Chk_ClEqual.Location = New System.Drawing.Point(29, 38)
        Me.Chk_ClEqual.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClEqual.Name = "Chk_ClEqual"
        Me.Chk_ClEqual.Size = New System.Drawing.Size(46, 20)
        Me.Chk_ClEqual.TabIndex = 8
        Me.Chk_ClEqual.Text = "= 0"
        Me.Chk_ClEqual.UseVisualStyleBackColor = True
        'Chk_ClGreater
        Me.Chk_ClGreater.AutoSize = True
        Me.Chk_ClGreater.Location = New System.Drawing.Point(160, 38)
        Me.Chk_ClGreater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClGreater.Name = "Chk_ClGreater"
        Me.Chk_ClGreater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_ClGreater.TabIndex = 9
        Me.Chk_ClGreater.Text = "<> 0"
        Me.Chk_ClGreater.UseVisualStyleBackColor = True
        'GroupBox9
        Me.GroupBox9.Controls.Add(Me.Chk_AllExpenseLedgers)
        Me.GroupBox9.Location = New System.Drawing.Point(296, 351)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(272, 74)
        Me.GroupBox9.TabIndex = 39
        Me.GroupBox9.TabStop = False
        'GroupBox5
        Me.GroupBox5.Controls.Add(Me.Chk_BW_Both)
        Me.GroupBox5.Controls.Add(Me.Chk_BW_No)
        Me.GroupBox5.Controls.Add(Me.Chk_BW_Yes)
        Me.GroupBox5.Location = New System.Drawing.Point(11, 268)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(277, 74)
        Me.GroupBox5.TabIndex = 26
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Bill-Wise :"
        'Chk_BW_Both
        Me.Chk_BW_Both.AutoSize = True
        Me.Chk_BW_Both.Location = New System.Drawing.Point(205, 36)
        Me.Chk_BW_Both.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BW_Both.Name = "Chk_BW_Both"
        Me.Chk_BW_Both.Size = New System.Drawing.Size(56, 20)
        Me.Chk_BW_Both.TabIndex = 2
        Me.Chk_BW_Both.Text = "Both"
        Me.Chk_BW_Both.UseVisualStyleBackColor = True
        'Chk_BW_No
        Me.Chk_BW_No.AutoSize = True
        Me.Chk_BW_No.Location = New System.Drawing.Point(124, 37)
        Me.Chk_BW_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BW_No.Name = "Chk_BW_No"
        Me.Chk_BW_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_BW_No.TabIndex = 1
        Me.Chk_BW_No.Text = "No"
        Me.Chk_BW_No.UseVisualStyleBackColor = True
        'Chk_BW_Yes
        Me.Chk_BW_Yes.AutoSize = True
        Me.Chk_BW_Yes.Location = New System.Drawing.Point(29, 36)
        Me.Chk_BW_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BW_Yes.Name = "Chk_BW_Yes"
        Me.Chk_BW_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_BW_Yes.TabIndex = 0
        Me.Chk_BW_Yes.Text = "Yes"
        Me.Chk_BW_Yes.UseVisualStyleBackColor = True
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.Chk_CC_Both)
        Me.GroupBox6.Controls.Add(Me.Chk_CC_No)
        Me.GroupBox6.Controls.Add(Me.Chk_CC_Yes)
        Me.GroupBox6.Location = New System.Drawing.Point(296, 268)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(272, 74)
        Me.GroupBox6.TabIndex = 27
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Cost Centre :"
        'Chk_CC_Both
        Me.Chk_CC_Both.AutoSize = True
        Me.Chk_CC_Both.Location = New System.Drawing.Point(200, 36)
        Me.Chk_CC_Both.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CC_Both.Name = "Chk_CC_Both"
        Me.Chk_CC_Both.Size = New System.Drawing.Size(56, 20)
        Me.Chk_CC_Both.TabIndex = 2
        Me.Chk_CC_Both.Text = "Both"
        Me.Chk_CC_Both.UseVisualStyleBackColor = True
        'Chk_TDS_Yes
        Me.Chk_TDS_Yes.AutoSize = True
        Me.Chk_TDS_Yes.Location = New System.Drawing.Point(29, 33)
        Me.Chk_TDS_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDS_Yes.Name = "Chk_TDS_Yes"
        Me.Chk_TDS_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_TDS_Yes.TabIndex = 0
        Me.Chk_TDS_Yes.Text = "Yes"
        Me.Chk_TDS_Yes.UseVisualStyleBackColor = True
        'Chk_TDS_No
        Me.Chk_TDS_No.AutoSize = True
        Me.Chk_TDS_No.Location = New System.Drawing.Point(124, 33)
        Me.Chk_TDS_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDS_No.Name = "Chk_TDS_No"
        Me.Chk_TDS_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_TDS_No.TabIndex = 1
        Me.Chk_TDS_No.Text = "No"
        Me.Chk_TDS_No.UseVisualStyleBackColor = True
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.Chk_TDS_Both)
        Me.GroupBox4.Controls.Add(Me.Chk_TDS_No)
        Me.GroupBox4.Controls.Add(Me.Chk_TDS_Yes)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 351)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(277, 74)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "TDS Expense :"
        'Chk_TDS_Both
        Me.Chk_TDS_Both.AutoSize = True
        Me.Chk_TDS_Both.Location = New System.Drawing.Point(205, 33)
        Me.Chk_TDS_Both.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TDS_Both.Name = "Chk_TDS_Both"
        Me.Chk_TDS_Both.Size = New System.Drawing.Size(56, 20)
        Me.Chk_TDS_Both.TabIndex = 2
        Me.Chk_TDS_Both.Text = "Both"
        Me.Chk_TDS_Both.UseVisualStyleBackColor = True
        'Btn_QuickTip
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(126, 460)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 40
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        'GroupBox13
        Me.GroupBox13.Controls.Add(Me.Rb_Display_Flds)
        Me.GroupBox13.Controls.Add(Me.Rb_Default)
        Me.GroupBox13.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox13.Size = New System.Drawing.Size(557, 50)
        Me.GroupBox13.TabIndex = 44
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Select Option :"
        'Rb_Display_Flds
        Me.Rb_Display_Flds.AutoSize = True
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(332, 18)
        Me.Rb_Display_Flds.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Display_Flds.Name = "Rb_Display_Flds"
        Me.Rb_Display_Flds.Size = New System.Drawing.Size(114, 20)
        Me.Rb_Display_Flds.TabIndex = 1
        Me.Rb_Display_Flds.Text = "Display Fields"
        Me.Rb_Display_Flds.UseVisualStyleBackColor = True
        'Rb_Default
        Me.Rb_Default.AutoSize = True
        Me.Rb_Default.Checked = True
        Me.Rb_Default.Location = New System.Drawing.Point(131, 18)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 0
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        'Frm_ExpenseLedgers
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(603, 495)
        Me.Controls.Add(Me.GroupBox13)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_TDSEAll_SelectAll)
        Me.Controls.Add(Me.Chk_BWCC_SelectAll)
        Me.Controls.Add(Me.Chk_TYQB_SelectAll)
        Me.Controls.Add(Me.Chk_OPCB_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox6)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_ExpenseLedgers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Expense Ledgers"
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
