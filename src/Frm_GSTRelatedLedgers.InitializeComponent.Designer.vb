Partial Class Frm_GSTRelatedLedgers
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_GSTRelatedLedgers))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_PG_All = New System.Windows.Forms.CheckBox()
        Me.Chk_PG_No = New System.Windows.Forms.CheckBox()
        Me.Chk_PG_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_GT_All = New System.Windows.Forms.CheckBox()
        Me.Chk_GT_No = New System.Windows.Forms.CheckBox()
        Me.Chk_GT_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_PGSTIN_All = New System.Windows.Forms.CheckBox()
        Me.Chk_PGSTIN_No = New System.Windows.Forms.CheckBox()
        Me.Chk_PGSTIN_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_S_All = New System.Windows.Forms.CheckBox()
        Me.Chk_S_No = New System.Windows.Forms.CheckBox()
        Me.Chk_S_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_GDH_All = New System.Windows.Forms.CheckBox()
        Me.Chk_GDH_No = New System.Windows.Forms.CheckBox()
        Me.Chk_GDH_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Chk_BT_All = New System.Windows.Forms.CheckBox()
        Me.Chk_BT_No = New System.Windows.Forms.CheckBox()
        Me.Chk_BT_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_TOS_All = New System.Windows.Forms.CheckBox()
        Me.Chk_TOS_No = New System.Windows.Forms.CheckBox()
        Me.Chk_TOS_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_NOS_All = New System.Windows.Forms.CheckBox()
        Me.Chk_NOS_No = New System.Windows.Forms.CheckBox()
        Me.Chk_NOS_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll2 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll3 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll4 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.btn_SelectFields = New System.Windows.Forms.Button()
        Me.txt_SelectedFields = New System.Windows.Forms.TextBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_PG_All)
        Me.GroupBox1.Controls.Add(Me.Chk_PG_No)
        Me.GroupBox1.Controls.Add(Me.Chk_PG_Yes)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 23)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(263, 84)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Primary Group (Available) :"
        '
        'Chk_PG_All
        '
        Me.Chk_PG_All.AutoSize = True
        Me.Chk_PG_All.Location = New System.Drawing.Point(195, 37)
        Me.Chk_PG_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PG_All.Name = "Chk_PG_All"
        Me.Chk_PG_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_PG_All.TabIndex = 2
        Me.Chk_PG_All.Text = "All"
        Me.Chk_PG_All.UseVisualStyleBackColor = True
        '
        'Chk_PG_No
        '
        Me.Chk_PG_No.AutoSize = True
        Me.Chk_PG_No.Location = New System.Drawing.Point(120, 37)
        Me.Chk_PG_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PG_No.Name = "Chk_PG_No"
        Me.Chk_PG_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_PG_No.TabIndex = 1
        Me.Chk_PG_No.Text = "No"
        Me.Chk_PG_No.UseVisualStyleBackColor = True
        '
        'Chk_PG_Yes
        '
        Me.Chk_PG_Yes.AutoSize = True
        Me.Chk_PG_Yes.Location = New System.Drawing.Point(32, 37)
        Me.Chk_PG_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PG_Yes.Name = "Chk_PG_Yes"
        Me.Chk_PG_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_PG_Yes.TabIndex = 0
        Me.Chk_PG_Yes.Text = "Yes"
        Me.Chk_PG_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_GT_All)
        Me.GroupBox2.Controls.Add(Me.Chk_GT_No)
        Me.GroupBox2.Controls.Add(Me.Chk_GT_Yes)
        Me.GroupBox2.Location = New System.Drawing.Point(309, 23)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(288, 84)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GST Type (Available) :"
        '
        'Chk_GT_All
        '
        Me.Chk_GT_All.AutoSize = True
        Me.Chk_GT_All.Location = New System.Drawing.Point(212, 36)
        Me.Chk_GT_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GT_All.Name = "Chk_GT_All"
        Me.Chk_GT_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_GT_All.TabIndex = 5
        Me.Chk_GT_All.Text = "All"
        Me.Chk_GT_All.UseVisualStyleBackColor = True
        '
        'Chk_GT_No
        '
        Me.Chk_GT_No.AutoSize = True
        Me.Chk_GT_No.Location = New System.Drawing.Point(132, 37)
        Me.Chk_GT_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GT_No.Name = "Chk_GT_No"
        Me.Chk_GT_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_GT_No.TabIndex = 4
        Me.Chk_GT_No.Text = "No"
        Me.Chk_GT_No.UseVisualStyleBackColor = True
        '
        'Chk_GT_Yes
        '
        Me.Chk_GT_Yes.AutoSize = True
        Me.Chk_GT_Yes.Location = New System.Drawing.Point(45, 37)
        Me.Chk_GT_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GT_Yes.Name = "Chk_GT_Yes"
        Me.Chk_GT_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_GT_Yes.TabIndex = 3
        Me.Chk_GT_Yes.Text = "Yes"
        Me.Chk_GT_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_PGSTIN_All)
        Me.GroupBox3.Controls.Add(Me.Chk_PGSTIN_No)
        Me.GroupBox3.Controls.Add(Me.Chk_PGSTIN_Yes)
        Me.GroupBox3.Location = New System.Drawing.Point(309, 126)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(288, 84)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Party GSTIN (Available) :"
        '
        'Chk_PGSTIN_All
        '
        Me.Chk_PGSTIN_All.AutoSize = True
        Me.Chk_PGSTIN_All.Location = New System.Drawing.Point(212, 38)
        Me.Chk_PGSTIN_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PGSTIN_All.Name = "Chk_PGSTIN_All"
        Me.Chk_PGSTIN_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_PGSTIN_All.TabIndex = 11
        Me.Chk_PGSTIN_All.Text = "All"
        Me.Chk_PGSTIN_All.UseVisualStyleBackColor = True
        '
        'Chk_PGSTIN_No
        '
        Me.Chk_PGSTIN_No.AutoSize = True
        Me.Chk_PGSTIN_No.Location = New System.Drawing.Point(132, 38)
        Me.Chk_PGSTIN_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PGSTIN_No.Name = "Chk_PGSTIN_No"
        Me.Chk_PGSTIN_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_PGSTIN_No.TabIndex = 10
        Me.Chk_PGSTIN_No.Text = "No"
        Me.Chk_PGSTIN_No.UseVisualStyleBackColor = True
        '
        'Chk_PGSTIN_Yes
        '
        Me.Chk_PGSTIN_Yes.AutoSize = True
        Me.Chk_PGSTIN_Yes.Location = New System.Drawing.Point(45, 39)
        Me.Chk_PGSTIN_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PGSTIN_Yes.Name = "Chk_PGSTIN_Yes"
        Me.Chk_PGSTIN_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_PGSTIN_Yes.TabIndex = 9
        Me.Chk_PGSTIN_Yes.Text = "Yes"
        Me.Chk_PGSTIN_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_S_All)
        Me.GroupBox4.Controls.Add(Me.Chk_S_No)
        Me.GroupBox4.Controls.Add(Me.Chk_S_Yes)
        Me.GroupBox4.Location = New System.Drawing.Point(23, 126)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(263, 84)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "State (Available) :"
        '
        'Chk_S_All
        '
        Me.Chk_S_All.AutoSize = True
        Me.Chk_S_All.Location = New System.Drawing.Point(195, 39)
        Me.Chk_S_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_S_All.Name = "Chk_S_All"
        Me.Chk_S_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_S_All.TabIndex = 8
        Me.Chk_S_All.Text = "All"
        Me.Chk_S_All.UseVisualStyleBackColor = True
        '
        'Chk_S_No
        '
        Me.Chk_S_No.AutoSize = True
        Me.Chk_S_No.Location = New System.Drawing.Point(120, 38)
        Me.Chk_S_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_S_No.Name = "Chk_S_No"
        Me.Chk_S_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_S_No.TabIndex = 7
        Me.Chk_S_No.Text = "No"
        Me.Chk_S_No.UseVisualStyleBackColor = True
        '
        'Chk_S_Yes
        '
        Me.Chk_S_Yes.AutoSize = True
        Me.Chk_S_Yes.Location = New System.Drawing.Point(32, 39)
        Me.Chk_S_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_S_Yes.Name = "Chk_S_Yes"
        Me.Chk_S_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_S_Yes.TabIndex = 6
        Me.Chk_S_Yes.Text = "Yes"
        Me.Chk_S_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_GDH_All)
        Me.GroupBox5.Controls.Add(Me.Chk_GDH_No)
        Me.GroupBox5.Controls.Add(Me.Chk_GDH_Yes)
        Me.GroupBox5.Location = New System.Drawing.Point(309, 234)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(288, 84)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "GST Duty Head (Available) :"
        '
        'Chk_GDH_All
        '
        Me.Chk_GDH_All.AutoSize = True
        Me.Chk_GDH_All.Location = New System.Drawing.Point(212, 36)
        Me.Chk_GDH_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GDH_All.Name = "Chk_GDH_All"
        Me.Chk_GDH_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_GDH_All.TabIndex = 17
        Me.Chk_GDH_All.Text = "All"
        Me.Chk_GDH_All.UseVisualStyleBackColor = True
        '
        'Chk_GDH_No
        '
        Me.Chk_GDH_No.AutoSize = True
        Me.Chk_GDH_No.Location = New System.Drawing.Point(132, 39)
        Me.Chk_GDH_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GDH_No.Name = "Chk_GDH_No"
        Me.Chk_GDH_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_GDH_No.TabIndex = 16
        Me.Chk_GDH_No.Text = "No"
        Me.Chk_GDH_No.UseVisualStyleBackColor = True
        '
        'Chk_GDH_Yes
        '
        Me.Chk_GDH_Yes.AutoSize = True
        Me.Chk_GDH_Yes.Location = New System.Drawing.Point(45, 36)
        Me.Chk_GDH_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GDH_Yes.Name = "Chk_GDH_Yes"
        Me.Chk_GDH_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_GDH_Yes.TabIndex = 15
        Me.Chk_GDH_Yes.Text = "Yes"
        Me.Chk_GDH_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Chk_BT_All)
        Me.GroupBox6.Controls.Add(Me.Chk_BT_No)
        Me.GroupBox6.Controls.Add(Me.Chk_BT_Yes)
        Me.GroupBox6.Location = New System.Drawing.Point(23, 234)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(263, 84)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Country (Available) :"
        '
        'Chk_BT_All
        '
        Me.Chk_BT_All.AutoSize = True
        Me.Chk_BT_All.Location = New System.Drawing.Point(195, 39)
        Me.Chk_BT_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BT_All.Name = "Chk_BT_All"
        Me.Chk_BT_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_BT_All.TabIndex = 14
        Me.Chk_BT_All.Text = "All"
        Me.Chk_BT_All.UseVisualStyleBackColor = True
        '
        'Chk_BT_No
        '
        Me.Chk_BT_No.AutoSize = True
        Me.Chk_BT_No.Location = New System.Drawing.Point(120, 38)
        Me.Chk_BT_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BT_No.Name = "Chk_BT_No"
        Me.Chk_BT_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_BT_No.TabIndex = 13
        Me.Chk_BT_No.Text = "No"
        Me.Chk_BT_No.UseVisualStyleBackColor = True
        '
        'Chk_BT_Yes
        '
        Me.Chk_BT_Yes.AutoSize = True
        Me.Chk_BT_Yes.Location = New System.Drawing.Point(32, 38)
        Me.Chk_BT_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_BT_Yes.Name = "Chk_BT_Yes"
        Me.Chk_BT_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_BT_Yes.TabIndex = 12
        Me.Chk_BT_Yes.Text = "Yes"
        Me.Chk_BT_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Chk_TOS_All)
        Me.GroupBox7.Controls.Add(Me.Chk_TOS_No)
        Me.GroupBox7.Controls.Add(Me.Chk_TOS_Yes)
        Me.GroupBox7.Location = New System.Drawing.Point(23, 336)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(263, 84)
        Me.GroupBox7.TabIndex = 7
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "GST Type of Supply (Available) :"
        '
        'Chk_TOS_All
        '
        Me.Chk_TOS_All.AutoSize = True
        Me.Chk_TOS_All.Location = New System.Drawing.Point(195, 38)
        Me.Chk_TOS_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TOS_All.Name = "Chk_TOS_All"
        Me.Chk_TOS_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_TOS_All.TabIndex = 23
        Me.Chk_TOS_All.Text = "All"
        Me.Chk_TOS_All.UseVisualStyleBackColor = True
        '
        'Chk_TOS_No
        '
        Me.Chk_TOS_No.AutoSize = True
        Me.Chk_TOS_No.Location = New System.Drawing.Point(120, 38)
        Me.Chk_TOS_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TOS_No.Name = "Chk_TOS_No"
        Me.Chk_TOS_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_TOS_No.TabIndex = 22
        Me.Chk_TOS_No.Text = "No"
        Me.Chk_TOS_No.UseVisualStyleBackColor = True
        '
        'Chk_TOS_Yes
        '
        Me.Chk_TOS_Yes.AutoSize = True
        Me.Chk_TOS_Yes.Location = New System.Drawing.Point(32, 37)
        Me.Chk_TOS_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TOS_Yes.Name = "Chk_TOS_Yes"
        Me.Chk_TOS_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_TOS_Yes.TabIndex = 21
        Me.Chk_TOS_Yes.Text = "Yes"
        Me.Chk_TOS_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Chk_NOS_All)
        Me.GroupBox9.Controls.Add(Me.Chk_NOS_No)
        Me.GroupBox9.Controls.Add(Me.Chk_NOS_Yes)
        Me.GroupBox9.Location = New System.Drawing.Point(309, 340)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(288, 84)
        Me.GroupBox9.TabIndex = 9
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "GST Nature of Supply (Available) :"
        '
        'Chk_NOS_All
        '
        Me.Chk_NOS_All.AutoSize = True
        Me.Chk_NOS_All.Location = New System.Drawing.Point(212, 34)
        Me.Chk_NOS_All.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NOS_All.Name = "Chk_NOS_All"
        Me.Chk_NOS_All.Size = New System.Drawing.Size(44, 20)
        Me.Chk_NOS_All.TabIndex = 29
        Me.Chk_NOS_All.Text = "All"
        Me.Chk_NOS_All.UseVisualStyleBackColor = True
        '
        'Chk_NOS_No
        '
        Me.Chk_NOS_No.AutoSize = True
        Me.Chk_NOS_No.Location = New System.Drawing.Point(132, 33)
        Me.Chk_NOS_No.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NOS_No.Name = "Chk_NOS_No"
        Me.Chk_NOS_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_NOS_No.TabIndex = 28
        Me.Chk_NOS_No.Text = "No"
        Me.Chk_NOS_No.UseVisualStyleBackColor = True
        '
        'Chk_NOS_Yes
        '
        Me.Chk_NOS_Yes.AutoSize = True
        Me.Chk_NOS_Yes.Location = New System.Drawing.Point(45, 33)
        Me.Chk_NOS_Yes.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_NOS_Yes.Name = "Chk_NOS_Yes"
        Me.Chk_NOS_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_NOS_Yes.TabIndex = 27
        Me.Chk_NOS_Yes.Text = "Yes"
        Me.Chk_NOS_Yes.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll1
        '
        Me.Chk_SelectAll1.AutoSize = True
        Me.Chk_SelectAll1.Location = New System.Drawing.Point(611, 60)
        Me.Chk_SelectAll1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll1.Name = "Chk_SelectAll1"
        Me.Chk_SelectAll1.Size = New System.Drawing.Size(18, 17)
        Me.Chk_SelectAll1.TabIndex = 10
        Me.Chk_SelectAll1.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll2
        '
        Me.Chk_SelectAll2.AutoSize = True
        Me.Chk_SelectAll2.Location = New System.Drawing.Point(611, 165)
        Me.Chk_SelectAll2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll2.Name = "Chk_SelectAll2"
        Me.Chk_SelectAll2.Size = New System.Drawing.Size(18, 17)
        Me.Chk_SelectAll2.TabIndex = 11
        Me.Chk_SelectAll2.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll3
        '
        Me.Chk_SelectAll3.AutoSize = True
        Me.Chk_SelectAll3.Location = New System.Drawing.Point(611, 273)
        Me.Chk_SelectAll3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll3.Name = "Chk_SelectAll3"
        Me.Chk_SelectAll3.Size = New System.Drawing.Size(18, 17)
        Me.Chk_SelectAll3.TabIndex = 12
        Me.Chk_SelectAll3.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll4
        '
        Me.Chk_SelectAll4.AutoSize = True
        Me.Chk_SelectAll4.Location = New System.Drawing.Point(611, 377)
        Me.Chk_SelectAll4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll4.Name = "Chk_SelectAll4"
        Me.Chk_SelectAll4.Size = New System.Drawing.Size(18, 17)
        Me.Chk_SelectAll4.TabIndex = 13
        Me.Chk_SelectAll4.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(55, 427)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 15
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(156, 427)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 16
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(8, 514)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 17
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(463, 514)
        Me.Btn_Ok.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Ok.TabIndex = 18
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(571, 514)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 19
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.GroupBox1)
        Me.GroupBox11.Controls.Add(Me.GroupBox2)
        Me.GroupBox11.Controls.Add(Me.GroupBox4)
        Me.GroupBox11.Controls.Add(Me.GroupBox3)
        Me.GroupBox11.Controls.Add(Me.Chk_IndexSheet)
        Me.GroupBox11.Controls.Add(Me.GroupBox6)
        Me.GroupBox11.Controls.Add(Me.Chk_SelectAll)
        Me.GroupBox11.Controls.Add(Me.GroupBox5)
        Me.GroupBox11.Controls.Add(Me.Chk_SelectAll4)
        Me.GroupBox11.Controls.Add(Me.GroupBox7)
        Me.GroupBox11.Controls.Add(Me.Chk_SelectAll3)
        Me.GroupBox11.Controls.Add(Me.Chk_SelectAll2)
        Me.GroupBox11.Controls.Add(Me.GroupBox9)
        Me.GroupBox11.Controls.Add(Me.Chk_SelectAll1)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 49)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox11.Size = New System.Drawing.Size(663, 462)
        Me.GroupBox11.TabIndex = 20
        Me.GroupBox11.TabStop = False
        '
        'btn_SelectFields
        '
        Me.btn_SelectFields.Location = New System.Drawing.Point(8, 14)
        Me.btn_SelectFields.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_SelectFields.Name = "btn_SelectFields"
        Me.btn_SelectFields.Size = New System.Drawing.Size(180, 28)
        Me.btn_SelectFields.TabIndex = 21
        Me.btn_SelectFields.Text = "Select Fields to Display"
        Me.btn_SelectFields.UseVisualStyleBackColor = True
        '
        'txt_SelectedFields
        '
        Me.txt_SelectedFields.Location = New System.Drawing.Point(201, 15)
        Me.txt_SelectedFields.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_SelectedFields.Name = "txt_SelectedFields"
        Me.txt_SelectedFields.ReadOnly = True
        Me.txt_SelectedFields.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txt_SelectedFields.Size = New System.Drawing.Size(468, 22)
        Me.txt_SelectedFields.TabIndex = 22
        Me.txt_SelectedFields.Visible = False
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(116, 514)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Frm_GSTRelatedLedgers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(679, 548)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.txt_SelectedFields)
        Me.Controls.Add(Me.btn_SelectFields)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Btn_Help)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_GSTRelatedLedgers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GST Related Ledgers"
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
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
