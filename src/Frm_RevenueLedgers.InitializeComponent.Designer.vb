Partial Class Frm_RevenueLedgers
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_RevenueLedgers))
        Me.Chk_TYB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_PYB_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_PYB_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_AllLedgers = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_TYBPYB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_OAVCr_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_OPCB_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Chk_ChINChOut_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_TYB_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_OpEqual = New System.Windows.Forms.CheckBox()
        Me.Chk_OpGreater = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Chk_COF_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_COF_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_ClEqual = New System.Windows.Forms.CheckBox()
        Me.Chk_ClGreater = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_CIF_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CIF_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_OAV_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_OAV_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_CrL_Greater = New System.Windows.Forms.CheckBox()
        Me.Chk_CrL_Equal = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_CPLT0 = New System.Windows.Forms.CheckBox()
        Me.Chk_CPGr0 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_OPLT0 = New System.Windows.Forms.CheckBox()
        Me.Chk_OPGr0 = New System.Windows.Forms.CheckBox()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chk_TYB_Greater
        '
        Me.Chk_TYB_Greater.AutoSize = True
        Me.Chk_TYB_Greater.Location = New System.Drawing.Point(160, 34)
        Me.Chk_TYB_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TYB_Greater.Name = "Chk_TYB_Greater"
        Me.Chk_TYB_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_TYB_Greater.TabIndex = 1
        Me.Chk_TYB_Greater.Text = "<> 0"
        Me.Chk_TYB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_PYB_Greater
        '
        Me.Chk_PYB_Greater.AutoSize = True
        Me.Chk_PYB_Greater.Location = New System.Drawing.Point(157, 34)
        Me.Chk_PYB_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PYB_Greater.Name = "Chk_PYB_Greater"
        Me.Chk_PYB_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_PYB_Greater.TabIndex = 1
        Me.Chk_PYB_Greater.Text = "<> 0"
        Me.Chk_PYB_Greater.UseVisualStyleBackColor = True
        '
        'Chk_PYB_Equal
        '
        Me.Chk_PYB_Equal.AutoSize = True
        Me.Chk_PYB_Equal.Location = New System.Drawing.Point(48, 34)
        Me.Chk_PYB_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PYB_Equal.Name = "Chk_PYB_Equal"
        Me.Chk_PYB_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_PYB_Equal.TabIndex = 0
        Me.Chk_PYB_Equal.Text = "= 0"
        Me.Chk_PYB_Equal.UseVisualStyleBackColor = True
        '
        'Chk_AllLedgers
        '
        Me.Chk_AllLedgers.AutoSize = True
        Me.Chk_AllLedgers.Checked = True
        Me.Chk_AllLedgers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_AllLedgers.Location = New System.Drawing.Point(45, 23)
        Me.Chk_AllLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_AllLedgers.Name = "Chk_AllLedgers"
        Me.Chk_AllLedgers.Size = New System.Drawing.Size(155, 20)
        Me.Chk_AllLedgers.TabIndex = 7
        Me.Chk_AllLedgers.Text = "All Revenue Ledgers"
        Me.Chk_AllLedgers.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(255, 60)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "STEP 2:"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label2)
        Me.GroupBox10.Controls.Add(Me.Rb_Display_Flds)
        Me.GroupBox10.Controls.Add(Me.Rb_Default)
        Me.GroupBox10.Location = New System.Drawing.Point(21, 6)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox10.Size = New System.Drawing.Size(547, 50)
        Me.GroupBox10.TabIndex = 65
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Select Option :"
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
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(329, 21)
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
        Me.Rb_Default.Location = New System.Drawing.Point(152, 21)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 0
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Chk_AllLedgers)
        Me.GroupBox9.Location = New System.Drawing.Point(181, 437)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(228, 62)
        Me.GroupBox9.TabIndex = 63
        Me.GroupBox9.TabStop = False
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(21, 465)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 62
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_TYBPYB_SelectAll
        '
        Me.Chk_TYBPYB_SelectAll.AutoSize = True
        Me.Chk_TYBPYB_SelectAll.Location = New System.Drawing.Point(575, 390)
        Me.Chk_TYBPYB_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TYBPYB_SelectAll.Name = "Chk_TYBPYB_SelectAll"
        Me.Chk_TYBPYB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_TYBPYB_SelectAll.TabIndex = 61
        Me.Chk_TYBPYB_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_OAVCr_SelectAll
        '
        Me.Chk_OAVCr_SelectAll.AutoSize = True
        Me.Chk_OAVCr_SelectAll.Location = New System.Drawing.Point(575, 229)
        Me.Chk_OAVCr_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OAVCr_SelectAll.Name = "Chk_OAVCr_SelectAll"
        Me.Chk_OAVCr_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_OAVCr_SelectAll.TabIndex = 59
        Me.Chk_OAVCr_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_OPCB_SelectAll
        '
        Me.Chk_OPCB_SelectAll.AutoSize = True
        Me.Chk_OPCB_SelectAll.Location = New System.Drawing.Point(576, 135)
        Me.Chk_OPCB_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPCB_SelectAll.Name = "Chk_OPCB_SelectAll"
        Me.Chk_OPCB_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_OPCB_SelectAll.TabIndex = 58
        Me.Chk_OPCB_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(21, 505)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 57
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(388, 505)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 28)
        Me.Btn_OK.TabIndex = 56
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(496, 505)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 55
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(21, 437)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Chk_PYB_Greater)
        Me.GroupBox8.Controls.Add(Me.Chk_PYB_Equal)
        Me.GroupBox8.Location = New System.Drawing.Point(307, 356)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox8.Size = New System.Drawing.Size(260, 74)
        Me.GroupBox8.TabIndex = 53
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Previous Year Balances :"
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(129, 505)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 64
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Chk_ChINChOut_SelectAll
        '
        Me.Chk_ChINChOut_SelectAll.AutoSize = True
        Me.Chk_ChINChOut_SelectAll.Location = New System.Drawing.Point(575, 310)
        Me.Chk_ChINChOut_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ChINChOut_SelectAll.Name = "Chk_ChINChOut_SelectAll"
        Me.Chk_ChINChOut_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_ChINChOut_SelectAll.TabIndex = 60
        Me.Chk_ChINChOut_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_TYB_Equal
        '
        Me.Chk_TYB_Equal.AutoSize = True
        Me.Chk_TYB_Equal.Location = New System.Drawing.Point(52, 34)
        Me.Chk_TYB_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_TYB_Equal.Name = "Chk_TYB_Equal"
        Me.Chk_TYB_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_TYB_Equal.TabIndex = 0
        Me.Chk_TYB_Equal.Text = "= 0"
        Me.Chk_TYB_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Chk_TYB_Greater)
        Me.GroupBox7.Controls.Add(Me.Chk_TYB_Equal)
        Me.GroupBox7.Location = New System.Drawing.Point(21, 356)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox7.Size = New System.Drawing.Size(260, 74)
        Me.GroupBox7.TabIndex = 52
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "This Year Balances :"
        '
        'Chk_OpEqual
        '
        Me.Chk_OpEqual.AutoSize = True
        Me.Chk_OpEqual.Location = New System.Drawing.Point(52, 38)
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
        Me.Chk_OpGreater.Location = New System.Drawing.Point(160, 38)
        Me.Chk_OpGreater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OpGreater.Name = "Chk_OpGreater"
        Me.Chk_OpGreater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_OpGreater.TabIndex = 5
        Me.Chk_OpGreater.Text = "<> 0"
        Me.Chk_OpGreater.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Chk_COF_Greater)
        Me.GroupBox6.Controls.Add(Me.Chk_COF_Equal)
        Me.GroupBox6.Location = New System.Drawing.Point(307, 274)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(260, 74)
        Me.GroupBox6.TabIndex = 51
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Cash OutFlow :"
        '
        'Chk_COF_Greater
        '
        Me.Chk_COF_Greater.AutoSize = True
        Me.Chk_COF_Greater.Location = New System.Drawing.Point(157, 36)
        Me.Chk_COF_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_COF_Greater.Name = "Chk_COF_Greater"
        Me.Chk_COF_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_COF_Greater.TabIndex = 1
        Me.Chk_COF_Greater.Text = "<> 0"
        Me.Chk_COF_Greater.UseVisualStyleBackColor = True
        '
        'Chk_COF_Equal
        '
        Me.Chk_COF_Equal.AutoSize = True
        Me.Chk_COF_Equal.Location = New System.Drawing.Point(48, 36)
        Me.Chk_COF_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_COF_Equal.Name = "Chk_COF_Equal"
        Me.Chk_COF_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_COF_Equal.TabIndex = 0
        Me.Chk_COF_Equal.Text = "= 0"
        Me.Chk_COF_Equal.UseVisualStyleBackColor = True
        '
        'Chk_ClEqual
        '
        Me.Chk_ClEqual.AutoSize = True
        Me.Chk_ClEqual.Location = New System.Drawing.Point(48, 38)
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
        Me.Chk_ClGreater.Location = New System.Drawing.Point(157, 38)
        Me.Chk_ClGreater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClGreater.Name = "Chk_ClGreater"
        Me.Chk_ClGreater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_ClGreater.TabIndex = 9
        Me.Chk_ClGreater.Text = "<> 0"
        Me.Chk_ClGreater.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_CIF_Greater)
        Me.GroupBox5.Controls.Add(Me.Chk_CIF_Equal)
        Me.GroupBox5.Location = New System.Drawing.Point(21, 274)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(260, 74)
        Me.GroupBox5.TabIndex = 50
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Cash InFlow :"
        '
        'Chk_CIF_Greater
        '
        Me.Chk_CIF_Greater.AutoSize = True
        Me.Chk_CIF_Greater.Location = New System.Drawing.Point(160, 36)
        Me.Chk_CIF_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CIF_Greater.Name = "Chk_CIF_Greater"
        Me.Chk_CIF_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CIF_Greater.TabIndex = 1
        Me.Chk_CIF_Greater.Text = "<> 0"
        Me.Chk_CIF_Greater.UseVisualStyleBackColor = True
        '
        'Chk_CIF_Equal
        '
        Me.Chk_CIF_Equal.AutoSize = True
        Me.Chk_CIF_Equal.Location = New System.Drawing.Point(52, 36)
        Me.Chk_CIF_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CIF_Equal.Name = "Chk_CIF_Equal"
        Me.Chk_CIF_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CIF_Equal.TabIndex = 0
        Me.Chk_CIF_Equal.Text = "= 0"
        Me.Chk_CIF_Equal.UseVisualStyleBackColor = True
        '
        'Chk_OAV_Greater
        '
        Me.Chk_OAV_Greater.AutoSize = True
        Me.Chk_OAV_Greater.Location = New System.Drawing.Point(160, 36)
        Me.Chk_OAV_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OAV_Greater.Name = "Chk_OAV_Greater"
        Me.Chk_OAV_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_OAV_Greater.TabIndex = 1
        Me.Chk_OAV_Greater.Text = "<> 0"
        Me.Chk_OAV_Greater.UseVisualStyleBackColor = True
        '
        'Chk_OAV_Equal
        '
        Me.Chk_OAV_Equal.AutoSize = True
        Me.Chk_OAV_Equal.Location = New System.Drawing.Point(52, 36)
        Me.Chk_OAV_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OAV_Equal.Name = "Chk_OAV_Equal"
        Me.Chk_OAV_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OAV_Equal.TabIndex = 0
        Me.Chk_OAV_Equal.Text = "= 0"
        Me.Chk_OAV_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_CrL_Greater)
        Me.GroupBox4.Controls.Add(Me.Chk_CrL_Equal)
        Me.GroupBox4.Location = New System.Drawing.Point(307, 193)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(260, 74)
        Me.GroupBox4.TabIndex = 49
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Credit Limits :"
        '
        'Chk_CrL_Greater
        '
        Me.Chk_CrL_Greater.AutoSize = True
        Me.Chk_CrL_Greater.Location = New System.Drawing.Point(157, 36)
        Me.Chk_CrL_Greater.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrL_Greater.Name = "Chk_CrL_Greater"
        Me.Chk_CrL_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_CrL_Greater.TabIndex = 1
        Me.Chk_CrL_Greater.Text = "<> 0"
        Me.Chk_CrL_Greater.UseVisualStyleBackColor = True
        '
        'Chk_CrL_Equal
        '
        Me.Chk_CrL_Equal.AutoSize = True
        Me.Chk_CrL_Equal.Location = New System.Drawing.Point(48, 36)
        Me.Chk_CrL_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CrL_Equal.Name = "Chk_CrL_Equal"
        Me.Chk_CrL_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CrL_Equal.TabIndex = 0
        Me.Chk_CrL_Equal.Text = "= 0"
        Me.Chk_CrL_Equal.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_OAV_Greater)
        Me.GroupBox3.Controls.Add(Me.Chk_OAV_Equal)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 193)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(260, 74)
        Me.GroupBox3.TabIndex = 48
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "On Account Values :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_CPLT0)
        Me.GroupBox2.Controls.Add(Me.Chk_CPGr0)
        Me.GroupBox2.Controls.Add(Me.Chk_ClEqual)
        Me.GroupBox2.Controls.Add(Me.Chk_ClGreater)
        Me.GroupBox2.Location = New System.Drawing.Point(307, 79)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(260, 107)
        Me.GroupBox2.TabIndex = 47
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Closing Balances :"
        '
        'Chk_CPLT0
        '
        Me.Chk_CPLT0.AutoSize = True
        Me.Chk_CPLT0.Location = New System.Drawing.Point(157, 68)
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
        Me.Chk_CPGr0.Location = New System.Drawing.Point(48, 68)
        Me.Chk_CPGr0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_CPGr0.Name = "Chk_CPGr0"
        Me.Chk_CPGr0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_CPGr0.TabIndex = 10
        Me.Chk_CPGr0.Text = "> 0"
        Me.Chk_CPGr0.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_OPLT0)
        Me.GroupBox1.Controls.Add(Me.Chk_OPGr0)
        Me.GroupBox1.Controls.Add(Me.Chk_OpEqual)
        Me.GroupBox1.Controls.Add(Me.Chk_OpGreater)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 79)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(260, 107)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Opening Balances :"
        '
        'Chk_OPLT0
        '
        Me.Chk_OPLT0.AutoSize = True
        Me.Chk_OPLT0.Location = New System.Drawing.Point(160, 68)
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
        Me.Chk_OPGr0.Location = New System.Drawing.Point(52, 68)
        Me.Chk_OPGr0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OPGr0.Name = "Chk_OPGr0"
        Me.Chk_OPGr0.Size = New System.Drawing.Size(46, 20)
        Me.Chk_OPGr0.TabIndex = 6
        Me.Chk_OPGr0.Text = "> 0"
        Me.Chk_OPGr0.UseVisualStyleBackColor = True
        '
        'Frm_RevenueLedgers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(607, 538)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_TYBPYB_SelectAll)
        Me.Controls.Add(Me.Chk_OAVCr_SelectAll)
        Me.Controls.Add(Me.Chk_OPCB_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Chk_ChINChOut_SelectAll)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_RevenueLedgers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Revenue Ledgers"
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
