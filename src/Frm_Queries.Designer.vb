Partial Class Frm_Queries
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Queries))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_Q2_OBAWCBG0 = New System.Windows.Forms.CheckBox()
        Me.Chk_Q1_OBACB0 = New System.Windows.Forms.CheckBox()
        Me.Chk_Q2_OBOCBG0 = New System.Windows.Forms.CheckBox()
        Me.Chk_Q2_OBACBG0 = New System.Windows.Forms.CheckBox()
        Me.Chk_Q1_OBOCB0 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_Q4_BWN = New System.Windows.Forms.CheckBox()
        Me.Chk_BillCreditPeriod = New System.Windows.Forms.CheckBox()
        Me.Chk_Q3_OAVG0 = New System.Windows.Forms.CheckBox()
        Me.Chk_Q3_OBG0 = New System.Windows.Forms.CheckBox()
        Me.Chk_Q4_BWY = New System.Windows.Forms.CheckBox()
        Me.Chk_Q3_CLG0 = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_RelationType = New System.Windows.Forms.CheckBox()
        Me.Chk_Q4_RPY = New System.Windows.Forms.CheckBox()
        Me.Chk_Q4_CCY = New System.Windows.Forms.CheckBox()
        Me.Chk_Q5_UnusedLed = New System.Windows.Forms.CheckBox()
        Me.Chk_Q5_NPan = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_Q1_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Q3_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Q4_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_SunCr_NotEql = New System.Windows.Forms.CheckBox()
        Me.Chk_SunDr_NotEql = New System.Windows.Forms.CheckBox()
        Me.Chk_SunCr_Eql = New System.Windows.Forms.CheckBox()
        Me.Chk_SunDr_Eql = New System.Windows.Forms.CheckBox()
        Me.Chk_Q6_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Q7_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Dgv_Display = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Q4_CCN = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_Q2_OBAWCBG0)
        Me.GroupBox1.Controls.Add(Me.Chk_Q1_OBACB0)
        Me.GroupBox1.Controls.Add(Me.Chk_Q2_OBOCBG0)
        Me.GroupBox1.Controls.Add(Me.Chk_Q2_OBACBG0)
        Me.GroupBox1.Controls.Add(Me.Chk_Q1_OBOCB0)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 94)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(567, 114)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Opening / Closing Balances :"
        '
        'Chk_Q2_OBAWCBG0
        '
        Me.Chk_Q2_OBAWCBG0.AutoSize = True
        Me.Chk_Q2_OBAWCBG0.Location = New System.Drawing.Point(372, 37)
        Me.Chk_Q2_OBAWCBG0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q2_OBAWCBG0.Name = "Chk_Q2_OBAWCBG0"
        Me.Chk_Q2_OBAWCBG0.Size = New System.Drawing.Size(157, 20)
        Me.Chk_Q2_OBAWCBG0.TabIndex = 2
        Me.Chk_Q2_OBAWCBG0.Text = "OB = CB where OB >0"
        Me.Chk_Q2_OBAWCBG0.UseVisualStyleBackColor = True
        '
        'Chk_Q1_OBACB0
        '
        Me.Chk_Q1_OBACB0.AutoSize = True
        Me.Chk_Q1_OBACB0.Location = New System.Drawing.Point(36, 37)
        Me.Chk_Q1_OBACB0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q1_OBACB0.Name = "Chk_Q1_OBACB0"
        Me.Chk_Q1_OBACB0.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Q1_OBACB0.TabIndex = 14
        Me.Chk_Q1_OBACB0.Text = "OB = 0 and CB = 0"
        Me.Chk_Q1_OBACB0.UseVisualStyleBackColor = True
        '
        'Chk_Q2_OBOCBG0
        '
        Me.Chk_Q2_OBOCBG0.AutoSize = True
        Me.Chk_Q2_OBOCBG0.Location = New System.Drawing.Point(207, 79)
        Me.Chk_Q2_OBOCBG0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q2_OBOCBG0.Name = "Chk_Q2_OBOCBG0"
        Me.Chk_Q2_OBOCBG0.Size = New System.Drawing.Size(124, 20)
        Me.Chk_Q2_OBOCBG0.TabIndex = 1
        Me.Chk_Q2_OBOCBG0.Text = "OB > 0 or CB > 0"
        Me.Chk_Q2_OBOCBG0.UseVisualStyleBackColor = True
        '
        'Chk_Q2_OBACBG0
        '
        Me.Chk_Q2_OBACBG0.AutoSize = True
        Me.Chk_Q2_OBACBG0.Location = New System.Drawing.Point(36, 79)
        Me.Chk_Q2_OBACBG0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q2_OBACBG0.Name = "Chk_Q2_OBACBG0"
        Me.Chk_Q2_OBACBG0.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Q2_OBACBG0.TabIndex = 0
        Me.Chk_Q2_OBACBG0.Text = "OB > 0 and CB > 0"
        Me.Chk_Q2_OBACBG0.UseVisualStyleBackColor = True
        '
        'Chk_Q1_OBOCB0
        '
        Me.Chk_Q1_OBOCB0.AutoSize = True
        Me.Chk_Q1_OBOCB0.Location = New System.Drawing.Point(207, 37)
        Me.Chk_Q1_OBOCB0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q1_OBOCB0.Name = "Chk_Q1_OBOCB0"
        Me.Chk_Q1_OBOCB0.Size = New System.Drawing.Size(124, 20)
        Me.Chk_Q1_OBOCB0.TabIndex = 15
        Me.Chk_Q1_OBOCB0.Text = "OB = 0 or CB = 0"
        Me.Chk_Q1_OBOCB0.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_Q4_BWN)
        Me.GroupBox3.Controls.Add(Me.Chk_BillCreditPeriod)
        Me.GroupBox3.Controls.Add(Me.Chk_Q3_OAVG0)
        Me.GroupBox3.Controls.Add(Me.Chk_Q3_OBG0)
        Me.GroupBox3.Controls.Add(Me.Chk_Q4_BWY)
        Me.GroupBox3.Controls.Add(Me.Chk_Q3_CLG0)
        Me.GroupBox3.Location = New System.Drawing.Point(25, 219)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(567, 105)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Credit Limit / Overdue / Bill wise:"
        '
        'Chk_Q4_BWN
        '
        Me.Chk_Q4_BWN.AutoSize = True
        Me.Chk_Q4_BWN.Location = New System.Drawing.Point(207, 70)
        Me.Chk_Q4_BWN.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q4_BWN.Name = "Chk_Q4_BWN"
        Me.Chk_Q4_BWN.Size = New System.Drawing.Size(128, 20)
        Me.Chk_Q4_BWN.TabIndex = 4
        Me.Chk_Q4_BWN.Text = "Bill wise On = No"
        Me.Chk_Q4_BWN.UseVisualStyleBackColor = True
        '
        'Chk_BillCreditPeriod
        '
        Me.Chk_BillCreditPeriod.AutoSize = True
        Me.Chk_BillCreditPeriod.Location = New System.Drawing.Point(372, 70)
        Me.Chk_BillCreditPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BillCreditPeriod.Name = "Chk_BillCreditPeriod"
        Me.Chk_BillCreditPeriod.Size = New System.Drawing.Size(128, 20)
        Me.Chk_BillCreditPeriod.TabIndex = 3
        Me.Chk_BillCreditPeriod.Text = "Bill Credit Period"
        Me.Chk_BillCreditPeriod.UseVisualStyleBackColor = True
        '
        'Chk_Q3_OAVG0
        '
        Me.Chk_Q3_OAVG0.AutoSize = True
        Me.Chk_Q3_OAVG0.Location = New System.Drawing.Point(372, 34)
        Me.Chk_Q3_OAVG0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q3_OAVG0.Name = "Chk_Q3_OAVG0"
        Me.Chk_Q3_OAVG0.Size = New System.Drawing.Size(155, 20)
        Me.Chk_Q3_OAVG0.TabIndex = 2
        Me.Chk_Q3_OAVG0.Text = "On Account Value > 0"
        Me.Chk_Q3_OAVG0.UseVisualStyleBackColor = True
        '
        'Chk_Q3_OBG0
        '
        Me.Chk_Q3_OBG0.AutoSize = True
        Me.Chk_Q3_OBG0.Location = New System.Drawing.Point(207, 34)
        Me.Chk_Q3_OBG0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q3_OBG0.Name = "Chk_Q3_OBG0"
        Me.Chk_Q3_OBG0.Size = New System.Drawing.Size(129, 20)
        Me.Chk_Q3_OBG0.TabIndex = 1
        Me.Chk_Q3_OBG0.Text = "Overdue Bills > 0"
        Me.Chk_Q3_OBG0.UseVisualStyleBackColor = True
        '
        'Chk_Q4_BWY
        '
        Me.Chk_Q4_BWY.AutoSize = True
        Me.Chk_Q4_BWY.Location = New System.Drawing.Point(36, 70)
        Me.Chk_Q4_BWY.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q4_BWY.Name = "Chk_Q4_BWY"
        Me.Chk_Q4_BWY.Size = New System.Drawing.Size(134, 20)
        Me.Chk_Q4_BWY.TabIndex = 0
        Me.Chk_Q4_BWY.Text = "Bill wise On = Yes"
        Me.Chk_Q4_BWY.UseVisualStyleBackColor = True
        '
        'Chk_Q3_CLG0
        '
        Me.Chk_Q3_CLG0.AutoSize = True
        Me.Chk_Q3_CLG0.Location = New System.Drawing.Point(36, 34)
        Me.Chk_Q3_CLG0.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q3_CLG0.Name = "Chk_Q3_CLG0"
        Me.Chk_Q3_CLG0.Size = New System.Drawing.Size(114, 20)
        Me.Chk_Q3_CLG0.TabIndex = 0
        Me.Chk_Q3_CLG0.Text = "Credit Limit > 0"
        Me.Chk_Q3_CLG0.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_RelationType)
        Me.GroupBox4.Controls.Add(Me.Chk_Q4_RPY)
        Me.GroupBox4.Location = New System.Drawing.Point(25, 335)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(567, 74)
        Me.GroupBox4.TabIndex = 15
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Relation Type :"
        '
        'Chk_RelationType
        '
        Me.Chk_RelationType.AutoSize = True
        Me.Chk_RelationType.Location = New System.Drawing.Point(36, 36)
        Me.Chk_RelationType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_RelationType.Name = "Chk_RelationType"
        Me.Chk_RelationType.Size = New System.Drawing.Size(114, 20)
        Me.Chk_RelationType.TabIndex = 3
        Me.Chk_RelationType.Text = "Relation Type"
        Me.Chk_RelationType.UseVisualStyleBackColor = True
        '
        'Chk_Q4_RPY
        '
        Me.Chk_Q4_RPY.AutoSize = True
        Me.Chk_Q4_RPY.Location = New System.Drawing.Point(207, 36)
        Me.Chk_Q4_RPY.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q4_RPY.Name = "Chk_Q4_RPY"
        Me.Chk_Q4_RPY.Size = New System.Drawing.Size(148, 20)
        Me.Chk_Q4_RPY.TabIndex = 1
        Me.Chk_Q4_RPY.Text = "Related Party = Yes"
        Me.Chk_Q4_RPY.UseVisualStyleBackColor = True
        '
        'Chk_Q4_CCY
        '
        Me.Chk_Q4_CCY.AutoSize = True
        Me.Chk_Q4_CCY.Location = New System.Drawing.Point(36, 36)
        Me.Chk_Q4_CCY.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q4_CCY.Name = "Chk_Q4_CCY"
        Me.Chk_Q4_CCY.Size = New System.Drawing.Size(142, 20)
        Me.Chk_Q4_CCY.TabIndex = 2
        Me.Chk_Q4_CCY.Text = "Cost Centres = Yes"
        Me.Chk_Q4_CCY.UseVisualStyleBackColor = True
        '
        'Chk_Q5_UnusedLed
        '
        Me.Chk_Q5_UnusedLed.AutoSize = True
        Me.Chk_Q5_UnusedLed.Location = New System.Drawing.Point(372, 69)
        Me.Chk_Q5_UnusedLed.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q5_UnusedLed.Name = "Chk_Q5_UnusedLed"
        Me.Chk_Q5_UnusedLed.Size = New System.Drawing.Size(129, 20)
        Me.Chk_Q5_UnusedLed.TabIndex = 4
        Me.Chk_Q5_UnusedLed.Text = "Unused Ledgers"
        Me.Chk_Q5_UnusedLed.UseVisualStyleBackColor = True
        '
        'Chk_Q5_NPan
        '
        Me.Chk_Q5_NPan.AutoSize = True
        Me.Chk_Q5_NPan.Location = New System.Drawing.Point(372, 36)
        Me.Chk_Q5_NPan.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q5_NPan.Name = "Chk_Q5_NPan"
        Me.Chk_Q5_NPan.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Q5_NPan.TabIndex = 3
        Me.Chk_Q5_NPan.Text = "Name on PAN"
        Me.Chk_Q5_NPan.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(25, 622)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 17
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_Q1_SelectAll
        '
        Me.Chk_Q1_SelectAll.AutoSize = True
        Me.Chk_Q1_SelectAll.Location = New System.Drawing.Point(600, 174)
        Me.Chk_Q1_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q1_SelectAll.Name = "Chk_Q1_SelectAll"
        Me.Chk_Q1_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Q1_SelectAll.TabIndex = 18
        Me.Chk_Q1_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Q3_SelectAll
        '
        Me.Chk_Q3_SelectAll.AutoSize = True
        Me.Chk_Q3_SelectAll.Location = New System.Drawing.Point(600, 289)
        Me.Chk_Q3_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q3_SelectAll.Name = "Chk_Q3_SelectAll"
        Me.Chk_Q3_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Q3_SelectAll.TabIndex = 20
        Me.Chk_Q3_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Q4_SelectAll
        '
        Me.Chk_Q4_SelectAll.AutoSize = True
        Me.Chk_Q4_SelectAll.Location = New System.Drawing.Point(600, 373)
        Me.Chk_Q4_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q4_SelectAll.Name = "Chk_Q4_SelectAll"
        Me.Chk_Q4_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Q4_SelectAll.TabIndex = 21
        Me.Chk_Q4_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(25, 650)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 23
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(412, 650)
        Me.Btn_Ok.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Ok.TabIndex = 24
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(520, 650)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 25
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(144, 622)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 26
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_Q5_UnusedLed)
        Me.GroupBox2.Controls.Add(Me.Chk_SunCr_NotEql)
        Me.GroupBox2.Controls.Add(Me.Chk_Q5_NPan)
        Me.GroupBox2.Controls.Add(Me.Chk_SunDr_NotEql)
        Me.GroupBox2.Controls.Add(Me.Chk_SunCr_Eql)
        Me.GroupBox2.Controls.Add(Me.Chk_SunDr_Eql)
        Me.GroupBox2.Location = New System.Drawing.Point(25, 505)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(567, 108)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sundry Debtors / Creditors Performance :"
        '
        'Chk_SunCr_NotEql
        '
        Me.Chk_SunCr_NotEql.AutoSize = True
        Me.Chk_SunCr_NotEql.Location = New System.Drawing.Point(207, 69)
        Me.Chk_SunCr_NotEql.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SunCr_NotEql.Name = "Chk_SunCr_NotEql"
        Me.Chk_SunCr_NotEql.Size = New System.Drawing.Size(110, 20)
        Me.Chk_SunCr_NotEql.TabIndex = 1
        Me.Chk_SunCr_NotEql.Text = "Creditors <> 0"
        Me.Chk_SunCr_NotEql.UseVisualStyleBackColor = True
        '
        'Chk_SunDr_NotEql
        '
        Me.Chk_SunDr_NotEql.AutoSize = True
        Me.Chk_SunDr_NotEql.Location = New System.Drawing.Point(207, 36)
        Me.Chk_SunDr_NotEql.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SunDr_NotEql.Name = "Chk_SunDr_NotEql"
        Me.Chk_SunDr_NotEql.Size = New System.Drawing.Size(104, 20)
        Me.Chk_SunDr_NotEql.TabIndex = 1
        Me.Chk_SunDr_NotEql.Text = "Debtors <> 0"
        Me.Chk_SunDr_NotEql.UseVisualStyleBackColor = True
        '
        'Chk_SunCr_Eql
        '
        Me.Chk_SunCr_Eql.AutoSize = True
        Me.Chk_SunCr_Eql.Location = New System.Drawing.Point(36, 69)
        Me.Chk_SunCr_Eql.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SunCr_Eql.Name = "Chk_SunCr_Eql"
        Me.Chk_SunCr_Eql.Size = New System.Drawing.Size(103, 20)
        Me.Chk_SunCr_Eql.TabIndex = 0
        Me.Chk_SunCr_Eql.Text = "Creditors = 0"
        Me.Chk_SunCr_Eql.UseVisualStyleBackColor = True
        '
        'Chk_SunDr_Eql
        '
        Me.Chk_SunDr_Eql.AutoSize = True
        Me.Chk_SunDr_Eql.Location = New System.Drawing.Point(36, 36)
        Me.Chk_SunDr_Eql.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SunDr_Eql.Name = "Chk_SunDr_Eql"
        Me.Chk_SunDr_Eql.Size = New System.Drawing.Size(97, 20)
        Me.Chk_SunDr_Eql.TabIndex = 0
        Me.Chk_SunDr_Eql.Text = "Debtors = 0"
        Me.Chk_SunDr_Eql.UseVisualStyleBackColor = True
        '
        'Chk_Q6_SelectAll
        '
        Me.Chk_Q6_SelectAll.AutoSize = True
        Me.Chk_Q6_SelectAll.Location = New System.Drawing.Point(600, 542)
        Me.Chk_Q6_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q6_SelectAll.Name = "Chk_Q6_SelectAll"
        Me.Chk_Q6_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Q6_SelectAll.TabIndex = 29
        Me.Chk_Q6_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Q7_SelectAll
        '
        Me.Chk_Q7_SelectAll.AutoSize = True
        Me.Chk_Q7_SelectAll.Location = New System.Drawing.Point(600, 462)
        Me.Chk_Q7_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q7_SelectAll.Name = "Chk_Q7_SelectAll"
        Me.Chk_Q7_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_Q7_SelectAll.TabIndex = 31
        Me.Chk_Q7_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Dgv_Display)
        Me.GroupBox6.Controls.Add(Me.Chk_Q4_CCN)
        Me.GroupBox6.Controls.Add(Me.Chk_Q4_CCY)
        Me.GroupBox6.Location = New System.Drawing.Point(25, 417)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(567, 74)
        Me.GroupBox6.TabIndex = 30
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Cost Centre :"
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.AllowUserToDeleteRows = False
        Me.Dgv_Display.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.Column8, Me.Column9})
        Me.Dgv_Display.Location = New System.Drawing.Point(387, 14)
        Me.Dgv_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.ReadOnly = True
        Me.Dgv_Display.RowHeadersWidth = 51
        Me.Dgv_Display.Size = New System.Drawing.Size(160, 43)
        Me.Dgv_Display.TabIndex = 23
        Me.Dgv_Display.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 200
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Op Bal Debit"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Clo Bal Debit"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Clo Bal Credit"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'Chk_Q4_CCN
        '
        Me.Chk_Q4_CCN.AutoSize = True
        Me.Chk_Q4_CCN.Location = New System.Drawing.Point(207, 36)
        Me.Chk_Q4_CCN.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Q4_CCN.Name = "Chk_Q4_CCN"
        Me.Chk_Q4_CCN.Size = New System.Drawing.Size(136, 20)
        Me.Chk_Q4_CCN.TabIndex = 4
        Me.Chk_Q4_CCN.Text = "Cost Centres = No"
        Me.Chk_Q4_CCN.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(132, 650)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 32
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.Rb_Display_Flds)
        Me.GroupBox7.Controls.Add(Me.Rb_Default)
        Me.GroupBox7.Location = New System.Drawing.Point(25, 9)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(567, 50)
        Me.GroupBox7.TabIndex = 33
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Select Option :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(44, 23)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "STEP 1:"
        '
        'Rb_Display_Flds
        '
        Me.Rb_Display_Flds.AutoSize = True
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(347, 21)
        Me.Rb_Display_Flds.Margin = New System.Windows.Forms.Padding(4)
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
        Me.Rb_Default.Location = New System.Drawing.Point(165, 21)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 0
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(284, 74)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "STEP 2:"
        '
        'Frm_Queries
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(632, 684)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Chk_Q7_SelectAll)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Chk_Q6_SelectAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Chk_Q4_SelectAll)
        Me.Controls.Add(Me.Chk_Q3_SelectAll)
        Me.Controls.Add(Me.Chk_Q1_SelectAll)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_Queries"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Queries"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
