Partial Class Frm_GroupSummary
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_GroupSummary))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_TYB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_TYB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_TYB_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_PYB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_PYB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_PYB_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_Op_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_Op_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_Op_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_Cb_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_Cb_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_Cb_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_CT_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_CT_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CT_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Chk_DT_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_DT_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_DT_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_DOB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_DOB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_DOB_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Chk_DCB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_DCB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_DCB_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_COB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_COB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_COB_All = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Chk_CCB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_CCB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CCB_All = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll2 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll3 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll4 = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_AllSelection = New System.Windows.Forms.CheckBox()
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
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_TYB_Equal)
        Me.GroupBox1.Controls.Add(Me.Chk_TYB_Greater)
        Me.GroupBox1.Controls.Add(Me.Chk_TYB_All)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "This Year Balances:"
        '
        'Chk_TYB_Equal
        '
        Me.Chk_TYB_Equal.AutoSize = True
        Me.Chk_TYB_Equal.Location = New System.Drawing.Point(51, 31)
        Me.Chk_TYB_Equal.Name = "Chk_TYB_Equal"
        Me.Chk_TYB_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_TYB_Equal.TabIndex = 14
        Me.Chk_TYB_Equal.Text = "= 0"
        Me.Chk_TYB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_TYB_Greater
        '
        Me.Chk_TYB_Greater.AutoSize = True
        Me.Chk_TYB_Greater.Location = New System.Drawing.Point(108, 31)
        Me.Chk_TYB_Greater.Name = "Chk_TYB_Greater"
        Me.Chk_TYB_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_TYB_Greater.TabIndex = 15
        Me.Chk_TYB_Greater.Text = "<> 0"
        Me.Chk_TYB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_TYB_All
        '
        Me.Chk_TYB_All.AutoSize = True
        Me.Chk_TYB_All.Location = New System.Drawing.Point(167, 31)
        Me.Chk_TYB_All.Name = "Chk_TYB_All"
        Me.Chk_TYB_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_TYB_All.TabIndex = 16
        Me.Chk_TYB_All.Text = "All"
        Me.Chk_TYB_All.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_PYB_Equal)
        Me.GroupBox2.Controls.Add(Me.Chk_PYB_Greater)
        Me.GroupBox2.Controls.Add(Me.Chk_PYB_All)
        Me.GroupBox2.Location = New System.Drawing.Point(257, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Previous Year Balances:"
        '
        'Chk_PYB_Equal
        '
        Me.Chk_PYB_Equal.AutoSize = True
        Me.Chk_PYB_Equal.Location = New System.Drawing.Point(56, 31)
        Me.Chk_PYB_Equal.Name = "Chk_PYB_Equal"
        Me.Chk_PYB_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_PYB_Equal.TabIndex = 14
        Me.Chk_PYB_Equal.Text = "= 0"
        Me.Chk_PYB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_PYB_Greater
        '
        Me.Chk_PYB_Greater.AutoSize = True
        Me.Chk_PYB_Greater.Location = New System.Drawing.Point(114, 31)
        Me.Chk_PYB_Greater.Name = "Chk_PYB_Greater"
        Me.Chk_PYB_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_PYB_Greater.TabIndex = 15
        Me.Chk_PYB_Greater.Text = "<> 0"
        Me.Chk_PYB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_PYB_All
        '
        Me.Chk_PYB_All.AutoSize = True
        Me.Chk_PYB_All.Location = New System.Drawing.Point(171, 31)
        Me.Chk_PYB_All.Name = "Chk_PYB_All"
        Me.Chk_PYB_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_PYB_All.TabIndex = 16
        Me.Chk_PYB_All.Text = "All"
        Me.Chk_PYB_All.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_Op_Equal)
        Me.GroupBox3.Controls.Add(Me.Chk_Op_Greater)
        Me.GroupBox3.Controls.Add(Me.Chk_Op_All)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Opening Balances:"
        '
        'Chk_Op_Equal
        '
        Me.Chk_Op_Equal.AutoSize = True
        Me.Chk_Op_Equal.Location = New System.Drawing.Point(51, 32)
        Me.Chk_Op_Equal.Name = "Chk_Op_Equal"
        Me.Chk_Op_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_Op_Equal.TabIndex = 17
        Me.Chk_Op_Equal.Text = "= 0"
        Me.Chk_Op_Equal.UseVisualStyleBackColor = True
        '
        'Chk_Op_Greater
        '
        Me.Chk_Op_Greater.AutoSize = True
        Me.Chk_Op_Greater.Location = New System.Drawing.Point(108, 32)
        Me.Chk_Op_Greater.Name = "Chk_Op_Greater"
        Me.Chk_Op_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_Op_Greater.TabIndex = 18
        Me.Chk_Op_Greater.Text = "<> 0"
        Me.Chk_Op_Greater.UseVisualStyleBackColor = True
        '
        'Chk_Op_All
        '
        Me.Chk_Op_All.AutoSize = True
        Me.Chk_Op_All.Location = New System.Drawing.Point(167, 32)
        Me.Chk_Op_All.Name = "Chk_Op_All"
        Me.Chk_Op_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_Op_All.TabIndex = 19
        Me.Chk_Op_All.Text = "All"
        Me.Chk_Op_All.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_Cb_Equal)
        Me.GroupBox4.Controls.Add(Me.Chk_Cb_Greater)
        Me.GroupBox4.Controls.Add(Me.Chk_Cb_All)
        Me.GroupBox4.Location = New System.Drawing.Point(257, 88)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Closing Balances:"
        '
        'Chk_Cb_Equal
        '
        Me.Chk_Cb_Equal.AutoSize = True
        Me.Chk_Cb_Equal.Location = New System.Drawing.Point(56, 32)
        Me.Chk_Cb_Equal.Name = "Chk_Cb_Equal"
        Me.Chk_Cb_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_Cb_Equal.TabIndex = 17
        Me.Chk_Cb_Equal.Text = "= 0"
        Me.Chk_Cb_Equal.UseVisualStyleBackColor = True
        '
        'Chk_Cb_Greater
        '
        Me.Chk_Cb_Greater.AutoSize = True
        Me.Chk_Cb_Greater.Location = New System.Drawing.Point(113, 32)
        Me.Chk_Cb_Greater.Name = "Chk_Cb_Greater"
        Me.Chk_Cb_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_Cb_Greater.TabIndex = 18
        Me.Chk_Cb_Greater.Text = "<> 0"
        Me.Chk_Cb_Greater.UseVisualStyleBackColor = True
        '
        'Chk_Cb_All
        '
        Me.Chk_Cb_All.AutoSize = True
        Me.Chk_Cb_All.Location = New System.Drawing.Point(172, 32)
        Me.Chk_Cb_All.Name = "Chk_Cb_All"
        Me.Chk_Cb_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_Cb_All.TabIndex = 19
        Me.Chk_Cb_All.Text = "All"
        Me.Chk_Cb_All.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_CT_Equal)
        Me.GroupBox5.Controls.Add(Me.Chk_CT_Greater)
        Me.GroupBox5.Controls.Add(Me.Chk_CT_All)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 166)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Credit Totals:"
        '
        'Chk_CT_Equal
        '
        Me.Chk_CT_Equal.AutoSize = True
        Me.Chk_CT_Equal.Location = New System.Drawing.Point(51, 29)
        Me.Chk_CT_Equal.Name = "Chk_CT_Equal"
        Me.Chk_CT_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_CT_Equal.TabIndex = 20
        Me.Chk_CT_Equal.Text = "= 0"
        Me.Chk_CT_Equal.UseVisualStyleBackColor = True
        '
        'Chk_CT_Greater
        '
        Me.Chk_CT_Greater.AutoSize = True
        Me.Chk_CT_Greater.Location = New System.Drawing.Point(108, 29)
        Me.Chk_CT_Greater.Name = "Chk_CT_Greater"
        Me.Chk_CT_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_CT_Greater.TabIndex = 21
        Me.Chk_CT_Greater.Text = "<> 0"
        Me.Chk_CT_Greater.UseVisualStyleBackColor = True
        '
        'Chk_CT_All
        '
        Me.Chk_CT_All.AutoSize = True
        Me.Chk_CT_All.Location = New System.Drawing.Point(167, 29)
        Me.Chk_CT_All.Name = "Chk_CT_All"
        Me.Chk_CT_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_CT_All.TabIndex = 22
        Me.Chk_CT_All.Text = "All"
        Me.Chk_CT_All.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Chk_DT_Equal)
        Me.GroupBox6.Controls.Add(Me.Chk_DT_Greater)
        Me.GroupBox6.Controls.Add(Me.Chk_DT_All)
        Me.GroupBox6.Location = New System.Drawing.Point(257, 166)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Debit Totals:"
        '
        'Chk_DT_Equal
        '
        Me.Chk_DT_Equal.AutoSize = True
        Me.Chk_DT_Equal.Location = New System.Drawing.Point(56, 29)
        Me.Chk_DT_Equal.Name = "Chk_DT_Equal"
        Me.Chk_DT_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_DT_Equal.TabIndex = 20
        Me.Chk_DT_Equal.Text = "= 0"
        Me.Chk_DT_Equal.UseVisualStyleBackColor = True
        '
        'Chk_DT_Greater
        '
        Me.Chk_DT_Greater.AutoSize = True
        Me.Chk_DT_Greater.Location = New System.Drawing.Point(113, 29)
        Me.Chk_DT_Greater.Name = "Chk_DT_Greater"
        Me.Chk_DT_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_DT_Greater.TabIndex = 21
        Me.Chk_DT_Greater.Text = "<> 0"
        Me.Chk_DT_Greater.UseVisualStyleBackColor = True
        '
        'Chk_DT_All
        '
        Me.Chk_DT_All.AutoSize = True
        Me.Chk_DT_All.Location = New System.Drawing.Point(172, 29)
        Me.Chk_DT_All.Name = "Chk_DT_All"
        Me.Chk_DT_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_DT_All.TabIndex = 22
        Me.Chk_DT_All.Text = "All"
        Me.Chk_DT_All.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Chk_DOB_Equal)
        Me.GroupBox7.Controls.Add(Me.Chk_DOB_Greater)
        Me.GroupBox7.Controls.Add(Me.Chk_DOB_All)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 242)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox7.TabIndex = 3
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Debit Opening Balances:"
        '
        'Chk_DOB_Equal
        '
        Me.Chk_DOB_Equal.AutoSize = True
        Me.Chk_DOB_Equal.Location = New System.Drawing.Point(51, 30)
        Me.Chk_DOB_Equal.Name = "Chk_DOB_Equal"
        Me.Chk_DOB_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_DOB_Equal.TabIndex = 23
        Me.Chk_DOB_Equal.Text = "= 0"
        Me.Chk_DOB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_DOB_Greater
        '
        Me.Chk_DOB_Greater.AutoSize = True
        Me.Chk_DOB_Greater.Location = New System.Drawing.Point(108, 30)
        Me.Chk_DOB_Greater.Name = "Chk_DOB_Greater"
        Me.Chk_DOB_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_DOB_Greater.TabIndex = 24
        Me.Chk_DOB_Greater.Text = "<> 0"
        Me.Chk_DOB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_DOB_All
        '
        Me.Chk_DOB_All.AutoSize = True
        Me.Chk_DOB_All.Location = New System.Drawing.Point(167, 30)
        Me.Chk_DOB_All.Name = "Chk_DOB_All"
        Me.Chk_DOB_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_DOB_All.TabIndex = 25
        Me.Chk_DOB_All.Text = "All"
        Me.Chk_DOB_All.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Chk_DCB_Equal)
        Me.GroupBox8.Controls.Add(Me.Chk_DCB_Greater)
        Me.GroupBox8.Controls.Add(Me.Chk_DCB_All)
        Me.GroupBox8.Location = New System.Drawing.Point(257, 242)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Debit Closing Balances:"
        '
        'Chk_DCB_Equal
        '
        Me.Chk_DCB_Equal.AutoSize = True
        Me.Chk_DCB_Equal.Location = New System.Drawing.Point(55, 30)
        Me.Chk_DCB_Equal.Name = "Chk_DCB_Equal"
        Me.Chk_DCB_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_DCB_Equal.TabIndex = 23
        Me.Chk_DCB_Equal.Text = "= 0"
        Me.Chk_DCB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_DCB_Greater
        '
        Me.Chk_DCB_Greater.AutoSize = True
        Me.Chk_DCB_Greater.Location = New System.Drawing.Point(112, 30)
        Me.Chk_DCB_Greater.Name = "Chk_DCB_Greater"
        Me.Chk_DCB_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_DCB_Greater.TabIndex = 24
        Me.Chk_DCB_Greater.Text = "<> 0"
        Me.Chk_DCB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_DCB_All
        '
        Me.Chk_DCB_All.AutoSize = True
        Me.Chk_DCB_All.Location = New System.Drawing.Point(171, 30)
        Me.Chk_DCB_All.Name = "Chk_DCB_All"
        Me.Chk_DCB_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_DCB_All.TabIndex = 25
        Me.Chk_DCB_All.Text = "All"
        Me.Chk_DCB_All.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Chk_COB_Equal)
        Me.GroupBox9.Controls.Add(Me.Chk_COB_Greater)
        Me.GroupBox9.Controls.Add(Me.Chk_COB_All)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 318)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox9.TabIndex = 4
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Credit Opening Balances:"
        '
        'Chk_COB_Equal
        '
        Me.Chk_COB_Equal.AutoSize = True
        Me.Chk_COB_Equal.Location = New System.Drawing.Point(51, 30)
        Me.Chk_COB_Equal.Name = "Chk_COB_Equal"
        Me.Chk_COB_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_COB_Equal.TabIndex = 26
        Me.Chk_COB_Equal.Text = "= 0"
        Me.Chk_COB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_COB_Greater
        '
        Me.Chk_COB_Greater.AutoSize = True
        Me.Chk_COB_Greater.Location = New System.Drawing.Point(108, 30)
        Me.Chk_COB_Greater.Name = "Chk_COB_Greater"
        Me.Chk_COB_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_COB_Greater.TabIndex = 27
        Me.Chk_COB_Greater.Text = "<> 0"
        Me.Chk_COB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_COB_All
        '
        Me.Chk_COB_All.AutoSize = True
        Me.Chk_COB_All.Location = New System.Drawing.Point(167, 30)
        Me.Chk_COB_All.Name = "Chk_COB_All"
        Me.Chk_COB_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_COB_All.TabIndex = 28
        Me.Chk_COB_All.Text = "All"
        Me.Chk_COB_All.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Chk_CCB_Equal)
        Me.GroupBox10.Controls.Add(Me.Chk_CCB_Greater)
        Me.GroupBox10.Controls.Add(Me.Chk_CCB_All)
        Me.GroupBox10.Location = New System.Drawing.Point(257, 318)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(228, 70)
        Me.GroupBox10.TabIndex = 0
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Credit Closing Balances:"
        '
        'Chk_CCB_Equal
        '
        Me.Chk_CCB_Equal.AutoSize = True
        Me.Chk_CCB_Equal.Location = New System.Drawing.Point(55, 30)
        Me.Chk_CCB_Equal.Name = "Chk_CCB_Equal"
        Me.Chk_CCB_Equal.Size = New System.Drawing.Size(41, 17)
        Me.Chk_CCB_Equal.TabIndex = 26
        Me.Chk_CCB_Equal.Text = "= 0"
        Me.Chk_CCB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_CCB_Greater
        '
        Me.Chk_CCB_Greater.AutoSize = True
        Me.Chk_CCB_Greater.Location = New System.Drawing.Point(112, 30)
        Me.Chk_CCB_Greater.Name = "Chk_CCB_Greater"
        Me.Chk_CCB_Greater.Size = New System.Drawing.Size(47, 17)
        Me.Chk_CCB_Greater.TabIndex = 27
        Me.Chk_CCB_Greater.Text = "<> 0"
        Me.Chk_CCB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_CCB_All
        '
        Me.Chk_CCB_All.AutoSize = True
        Me.Chk_CCB_All.Location = New System.Drawing.Point(171, 30)
        Me.Chk_CCB_All.Name = "Chk_CCB_All"
        Me.Chk_CCB_All.Size = New System.Drawing.Size(37, 17)
        Me.Chk_CCB_All.TabIndex = 28
        Me.Chk_CCB_All.Text = "All"
        Me.Chk_CCB_All.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(12, 415)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Help.TabIndex = 5
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(353, 415)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 6
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(439, 415)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 7
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(496, 43)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SelectAll.TabIndex = 8
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll1
        '
        Me.Chk_SelectAll1.AutoSize = True
        Me.Chk_SelectAll1.Location = New System.Drawing.Point(496, 120)
        Me.Chk_SelectAll1.Name = "Chk_SelectAll1"
        Me.Chk_SelectAll1.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SelectAll1.TabIndex = 9
        Me.Chk_SelectAll1.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll2
        '
        Me.Chk_SelectAll2.AutoSize = True
        Me.Chk_SelectAll2.Location = New System.Drawing.Point(496, 195)
        Me.Chk_SelectAll2.Name = "Chk_SelectAll2"
        Me.Chk_SelectAll2.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SelectAll2.TabIndex = 10
        Me.Chk_SelectAll2.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll3
        '
        Me.Chk_SelectAll3.AutoSize = True
        Me.Chk_SelectAll3.Location = New System.Drawing.Point(496, 272)
        Me.Chk_SelectAll3.Name = "Chk_SelectAll3"
        Me.Chk_SelectAll3.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SelectAll3.TabIndex = 11
        Me.Chk_SelectAll3.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll4
        '
        Me.Chk_SelectAll4.AutoSize = True
        Me.Chk_SelectAll4.Location = New System.Drawing.Point(496, 348)
        Me.Chk_SelectAll4.Name = "Chk_SelectAll4"
        Me.Chk_SelectAll4.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SelectAll4.TabIndex = 12
        Me.Chk_SelectAll4.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(12, 394)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 13
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_AllSelection
        '
        Me.Chk_AllSelection.AutoSize = True
        Me.Chk_AllSelection.Location = New System.Drawing.Point(101, 394)
        Me.Chk_AllSelection.Name = "Chk_AllSelection"
        Me.Chk_AllSelection.Size = New System.Drawing.Size(70, 17)
        Me.Chk_AllSelection.TabIndex = 14
        Me.Chk_AllSelection.Text = "Select All"
        Me.Chk_AllSelection.UseVisualStyleBackColor = True
        '
        'Frm_GroupSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 445)
        Me.Controls.Add(Me.Chk_AllSelection)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_SelectAll4)
        Me.Controls.Add(Me.Chk_SelectAll3)
        Me.Controls.Add(Me.Chk_SelectAll2)
        Me.Controls.Add(Me.Chk_SelectAll1)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_GroupSummary"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Group Summary"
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
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
