Partial Class Frm_GroupConfig
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_GroupConfig))
        Me.Chk_ISL_No = New System.Windows.Forms.CheckBox()
        Me.Chk_IReser_No = New System.Windows.Forms.CheckBox()
        Me.Chk_IReser_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_IR_No = New System.Windows.Forms.CheckBox()
        Me.Chk_IR_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_AGP_No = New System.Windows.Forms.CheckBox()
        Me.Chk_AGP_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_ISLR_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IHCC_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IHBW_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Chk_ISL_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_IRAGP_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_IBWO_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_IBWO_No = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_HCC_No = New System.Windows.Forms.CheckBox()
        Me.Chk_HCC_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_HBW_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_HBW_No = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_ICCO_No = New System.Windows.Forms.CheckBox()
        Me.Chk_ICCO_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_IDPTNB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_IDP_No = New System.Windows.Forms.CheckBox()
        Me.Chk_IDP_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Chk_TNB_No = New System.Windows.Forms.CheckBox()
        Me.Chk_TNB_Yes = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Chk_AllGroupConfig = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chk_ISL_No
        '
        Me.Chk_ISL_No.AutoSize = True
        Me.Chk_ISL_No.Location = New System.Drawing.Point(144, 39)
        Me.Chk_ISL_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ISL_No.Name = "Chk_ISL_No"
        Me.Chk_ISL_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_ISL_No.TabIndex = 1
        Me.Chk_ISL_No.Text = "No"
        Me.Chk_ISL_No.UseVisualStyleBackColor = True
        '
        'Chk_IReser_No
        '
        Me.Chk_IReser_No.AutoSize = True
        Me.Chk_IReser_No.Location = New System.Drawing.Point(143, 39)
        Me.Chk_IReser_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IReser_No.Name = "Chk_IReser_No"
        Me.Chk_IReser_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_IReser_No.TabIndex = 1
        Me.Chk_IReser_No.Text = "No"
        Me.Chk_IReser_No.UseVisualStyleBackColor = True
        '
        'Chk_IReser_Yes
        '
        Me.Chk_IReser_Yes.AutoSize = True
        Me.Chk_IReser_Yes.Location = New System.Drawing.Point(59, 39)
        Me.Chk_IReser_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IReser_Yes.Name = "Chk_IReser_Yes"
        Me.Chk_IReser_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_IReser_Yes.TabIndex = 0
        Me.Chk_IReser_Yes.Text = "Yes"
        Me.Chk_IReser_Yes.UseVisualStyleBackColor = True
        '
        'Chk_IR_No
        '
        Me.Chk_IR_No.AutoSize = True
        Me.Chk_IR_No.Location = New System.Drawing.Point(144, 39)
        Me.Chk_IR_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IR_No.Name = "Chk_IR_No"
        Me.Chk_IR_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_IR_No.TabIndex = 1
        Me.Chk_IR_No.Text = "No"
        Me.Chk_IR_No.UseVisualStyleBackColor = True
        '
        'Chk_IR_Yes
        '
        Me.Chk_IR_Yes.AutoSize = True
        Me.Chk_IR_Yes.Location = New System.Drawing.Point(60, 39)
        Me.Chk_IR_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IR_Yes.Name = "Chk_IR_Yes"
        Me.Chk_IR_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_IR_Yes.TabIndex = 0
        Me.Chk_IR_Yes.Text = "Yes"
        Me.Chk_IR_Yes.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(24, 626)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 37
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_AGP_No
        '
        Me.Chk_AGP_No.AutoSize = True
        Me.Chk_AGP_No.Location = New System.Drawing.Point(143, 39)
        Me.Chk_AGP_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AGP_No.Name = "Chk_AGP_No"
        Me.Chk_AGP_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_AGP_No.TabIndex = 1
        Me.Chk_AGP_No.Text = "No"
        Me.Chk_AGP_No.UseVisualStyleBackColor = True
        '
        'Chk_AGP_Yes
        '
        Me.Chk_AGP_Yes.AutoSize = True
        Me.Chk_AGP_Yes.Location = New System.Drawing.Point(59, 39)
        Me.Chk_AGP_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AGP_Yes.Name = "Chk_AGP_Yes"
        Me.Chk_AGP_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_AGP_Yes.TabIndex = 0
        Me.Chk_AGP_Yes.Text = "Yes"
        Me.Chk_AGP_Yes.UseVisualStyleBackColor = True
        '
        'Chk_ISLR_SelectAll
        '
        Me.Chk_ISLR_SelectAll.AutoSize = True
        Me.Chk_ISLR_SelectAll.Location = New System.Drawing.Point(571, 308)
        Me.Chk_ISLR_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ISLR_SelectAll.Name = "Chk_ISLR_SelectAll"
        Me.Chk_ISLR_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_ISLR_SelectAll.TabIndex = 35
        Me.Chk_ISLR_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_IHCC_SelectAll
        '
        Me.Chk_IHCC_SelectAll.AutoSize = True
        Me.Chk_IHCC_SelectAll.Location = New System.Drawing.Point(571, 205)
        Me.Chk_IHCC_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IHCC_SelectAll.Name = "Chk_IHCC_SelectAll"
        Me.Chk_IHCC_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_IHCC_SelectAll.TabIndex = 34
        Me.Chk_IHCC_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_IHBW_SelectAll
        '
        Me.Chk_IHBW_SelectAll.AutoSize = True
        Me.Chk_IHBW_SelectAll.Location = New System.Drawing.Point(571, 108)
        Me.Chk_IHBW_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IHBW_SelectAll.Name = "Chk_IHBW_SelectAll"
        Me.Chk_IHBW_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_IHBW_SelectAll.TabIndex = 33
        Me.Chk_IHBW_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(11, 658)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 32
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(395, 658)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 28)
        Me.Btn_OK.TabIndex = 31
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(497, 658)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 30
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(143, 626)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 29
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Chk_IR_No)
        Me.GroupBox7.Controls.Add(Me.Chk_IR_Yes)
        Me.GroupBox7.Location = New System.Drawing.Point(24, 370)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox7.TabIndex = 27
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Is Revenue :"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Chk_AGP_No)
        Me.GroupBox8.Controls.Add(Me.Chk_AGP_Yes)
        Me.GroupBox8.Location = New System.Drawing.Point(308, 370)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox8.TabIndex = 28
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Affects Gross Profit :"
        '
        'Chk_ISL_Yes
        '
        Me.Chk_ISL_Yes.AutoSize = True
        Me.Chk_ISL_Yes.Location = New System.Drawing.Point(60, 39)
        Me.Chk_ISL_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ISL_Yes.Name = "Chk_ISL_Yes"
        Me.Chk_ISL_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_ISL_Yes.TabIndex = 0
        Me.Chk_ISL_Yes.Text = "Yes"
        Me.Chk_ISL_Yes.UseVisualStyleBackColor = True
        '
        'Chk_IRAGP_SelectAll
        '
        Me.Chk_IRAGP_SelectAll.AutoSize = True
        Me.Chk_IRAGP_SelectAll.Location = New System.Drawing.Point(571, 410)
        Me.Chk_IRAGP_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IRAGP_SelectAll.Name = "Chk_IRAGP_SelectAll"
        Me.Chk_IRAGP_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_IRAGP_SelectAll.TabIndex = 36
        Me.Chk_IRAGP_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_ISL_No)
        Me.GroupBox5.Controls.Add(Me.Chk_ISL_Yes)
        Me.GroupBox5.Location = New System.Drawing.Point(24, 269)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox5.TabIndex = 25
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Is Sub Ledger :"
        '
        'Chk_IBWO_Yes
        '
        Me.Chk_IBWO_Yes.AutoSize = True
        Me.Chk_IBWO_Yes.Location = New System.Drawing.Point(60, 38)
        Me.Chk_IBWO_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IBWO_Yes.Name = "Chk_IBWO_Yes"
        Me.Chk_IBWO_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_IBWO_Yes.TabIndex = 4
        Me.Chk_IBWO_Yes.Text = "Yes"
        Me.Chk_IBWO_Yes.UseVisualStyleBackColor = True
        '
        'Chk_IBWO_No
        '
        Me.Chk_IBWO_No.AutoSize = True
        Me.Chk_IBWO_No.Location = New System.Drawing.Point(144, 38)
        Me.Chk_IBWO_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IBWO_No.Name = "Chk_IBWO_No"
        Me.Chk_IBWO_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_IBWO_No.TabIndex = 5
        Me.Chk_IBWO_No.Text = "No"
        Me.Chk_IBWO_No.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_HCC_No)
        Me.GroupBox4.Controls.Add(Me.Chk_HCC_Yes)
        Me.GroupBox4.Location = New System.Drawing.Point(308, 167)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Has Cost Centres :"
        '
        'Chk_HCC_No
        '
        Me.Chk_HCC_No.AutoSize = True
        Me.Chk_HCC_No.Location = New System.Drawing.Point(143, 39)
        Me.Chk_HCC_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_HCC_No.Name = "Chk_HCC_No"
        Me.Chk_HCC_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_HCC_No.TabIndex = 1
        Me.Chk_HCC_No.Text = "No"
        Me.Chk_HCC_No.UseVisualStyleBackColor = True
        '
        'Chk_HCC_Yes
        '
        Me.Chk_HCC_Yes.AutoSize = True
        Me.Chk_HCC_Yes.Location = New System.Drawing.Point(59, 39)
        Me.Chk_HCC_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_HCC_Yes.Name = "Chk_HCC_Yes"
        Me.Chk_HCC_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_HCC_Yes.TabIndex = 0
        Me.Chk_HCC_Yes.Text = "Yes"
        Me.Chk_HCC_Yes.UseVisualStyleBackColor = True
        '
        'Chk_HBW_Yes
        '
        Me.Chk_HBW_Yes.AutoSize = True
        Me.Chk_HBW_Yes.Location = New System.Drawing.Point(59, 39)
        Me.Chk_HBW_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_HBW_Yes.Name = "Chk_HBW_Yes"
        Me.Chk_HBW_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_HBW_Yes.TabIndex = 8
        Me.Chk_HBW_Yes.Text = "Yes"
        Me.Chk_HBW_Yes.UseVisualStyleBackColor = True
        '
        'Chk_HBW_No
        '
        Me.Chk_HBW_No.AutoSize = True
        Me.Chk_HBW_No.Location = New System.Drawing.Point(143, 39)
        Me.Chk_HBW_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_HBW_No.Name = "Chk_HBW_No"
        Me.Chk_HBW_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_HBW_No.TabIndex = 9
        Me.Chk_HBW_No.Text = "No"
        Me.Chk_HBW_No.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Chk_IReser_No)
        Me.GroupBox6.Controls.Add(Me.Chk_IReser_Yes)
        Me.GroupBox6.Location = New System.Drawing.Point(308, 269)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox6.TabIndex = 26
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Is Reserved :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_ICCO_No)
        Me.GroupBox3.Controls.Add(Me.Chk_ICCO_Yes)
        Me.GroupBox3.Location = New System.Drawing.Point(24, 167)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Is Cost Centres On :"
        '
        'Chk_ICCO_No
        '
        Me.Chk_ICCO_No.AutoSize = True
        Me.Chk_ICCO_No.Location = New System.Drawing.Point(144, 39)
        Me.Chk_ICCO_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ICCO_No.Name = "Chk_ICCO_No"
        Me.Chk_ICCO_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_ICCO_No.TabIndex = 1
        Me.Chk_ICCO_No.Text = "No"
        Me.Chk_ICCO_No.UseVisualStyleBackColor = True
        '
        'Chk_ICCO_Yes
        '
        Me.Chk_ICCO_Yes.AutoSize = True
        Me.Chk_ICCO_Yes.Location = New System.Drawing.Point(60, 39)
        Me.Chk_ICCO_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ICCO_Yes.Name = "Chk_ICCO_Yes"
        Me.Chk_ICCO_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_ICCO_Yes.TabIndex = 0
        Me.Chk_ICCO_Yes.Text = "Yes"
        Me.Chk_ICCO_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_HBW_Yes)
        Me.GroupBox2.Controls.Add(Me.Chk_HBW_No)
        Me.GroupBox2.Location = New System.Drawing.Point(308, 70)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Has Bill-wise :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_IBWO_Yes)
        Me.GroupBox1.Controls.Add(Me.Chk_IBWO_No)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 70)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Is Bill-wise On :"
        '
        'Chk_IDPTNB_SelectAll
        '
        Me.Chk_IDPTNB_SelectAll.AutoSize = True
        Me.Chk_IDPTNB_SelectAll.Location = New System.Drawing.Point(571, 506)
        Me.Chk_IDPTNB_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IDPTNB_SelectAll.Name = "Chk_IDPTNB_SelectAll"
        Me.Chk_IDPTNB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_IDPTNB_SelectAll.TabIndex = 40
        Me.Chk_IDPTNB_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Chk_IDP_No)
        Me.GroupBox9.Controls.Add(Me.Chk_IDP_Yes)
        Me.GroupBox9.Location = New System.Drawing.Point(24, 468)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox9.TabIndex = 38
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Is Deemed Positive :"
        '
        'Chk_IDP_No
        '
        Me.Chk_IDP_No.AutoSize = True
        Me.Chk_IDP_No.Location = New System.Drawing.Point(144, 39)
        Me.Chk_IDP_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IDP_No.Name = "Chk_IDP_No"
        Me.Chk_IDP_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_IDP_No.TabIndex = 1
        Me.Chk_IDP_No.Text = "No"
        Me.Chk_IDP_No.UseVisualStyleBackColor = True
        '
        'Chk_IDP_Yes
        '
        Me.Chk_IDP_Yes.AutoSize = True
        Me.Chk_IDP_Yes.Location = New System.Drawing.Point(60, 39)
        Me.Chk_IDP_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IDP_Yes.Name = "Chk_IDP_Yes"
        Me.Chk_IDP_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_IDP_Yes.TabIndex = 0
        Me.Chk_IDP_Yes.Text = "Yes"
        Me.Chk_IDP_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Chk_TNB_No)
        Me.GroupBox10.Controls.Add(Me.Chk_TNB_Yes)
        Me.GroupBox10.Location = New System.Drawing.Point(308, 468)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Size = New System.Drawing.Size(253, 86)
        Me.GroupBox10.TabIndex = 39
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Track Negative Balances :"
        '
        'Chk_TNB_No
        '
        Me.Chk_TNB_No.AutoSize = True
        Me.Chk_TNB_No.Location = New System.Drawing.Point(143, 38)
        Me.Chk_TNB_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TNB_No.Name = "Chk_TNB_No"
        Me.Chk_TNB_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_TNB_No.TabIndex = 1
        Me.Chk_TNB_No.Text = "No"
        Me.Chk_TNB_No.UseVisualStyleBackColor = True
        '
        'Chk_TNB_Yes
        '
        Me.Chk_TNB_Yes.AutoSize = True
        Me.Chk_TNB_Yes.Location = New System.Drawing.Point(59, 39)
        Me.Chk_TNB_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TNB_Yes.Name = "Chk_TNB_Yes"
        Me.Chk_TNB_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_TNB_Yes.TabIndex = 0
        Me.Chk_TNB_Yes.Text = "Yes"
        Me.Chk_TNB_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Chk_AllGroupConfig)
        Me.GroupBox11.Location = New System.Drawing.Point(179, 557)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Size = New System.Drawing.Size(228, 62)
        Me.GroupBox11.TabIndex = 41
        Me.GroupBox11.TabStop = False
        '
        'Chk_AllGroupConfig
        '
        Me.Chk_AllGroupConfig.AutoSize = True
        Me.Chk_AllGroupConfig.Checked = True
        Me.Chk_AllGroupConfig.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_AllGroupConfig.Location = New System.Drawing.Point(45, 23)
        Me.Chk_AllGroupConfig.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AllGroupConfig.Name = "Chk_AllGroupConfig"
        Me.Chk_AllGroupConfig.Size = New System.Drawing.Size(125, 20)
        Me.Chk_AllGroupConfig.TabIndex = 7
        Me.Chk_AllGroupConfig.Text = "All Group Config"
        Me.Chk_AllGroupConfig.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(119, 658)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 42
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Rb_Display_Flds)
        Me.GroupBox13.Controls.Add(Me.Rb_Default)
        Me.GroupBox13.Location = New System.Drawing.Point(24, 9)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox13.Size = New System.Drawing.Size(537, 50)
        Me.GroupBox13.TabIndex = 43
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Select Option :"
        '
        'Rb_Display_Flds
        '
        Me.Rb_Display_Flds.AutoSize = True
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(343, 19)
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
        Me.Rb_Default.Location = New System.Drawing.Point(144, 19)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 0
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'Frm_GroupConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(607, 691)
        Me.Controls.Add(Me.GroupBox13)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.Chk_IDPTNB_SelectAll)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_ISLR_SelectAll)
        Me.Controls.Add(Me.Chk_IHCC_SelectAll)
        Me.Controls.Add(Me.Chk_IHBW_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.Chk_IRAGP_SelectAll)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_GroupConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Group Config"
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
