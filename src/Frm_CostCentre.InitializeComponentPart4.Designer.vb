Partial Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_CostCentre))
        '
        'DataGridViewTextBoxColumn110
        '
        Me.DataGridViewTextBoxColumn110.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn110.Name = "DataGridViewTextBoxColumn110"
        Me.DataGridViewTextBoxColumn110.ReadOnly = True
        Me.DataGridViewTextBoxColumn110.Width = 125
        '
        'DataGridViewTextBoxColumn111
        '
        Me.DataGridViewTextBoxColumn111.HeaderText = "Voucher Type"
        Me.DataGridViewTextBoxColumn111.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn111.Name = "DataGridViewTextBoxColumn111"
        Me.DataGridViewTextBoxColumn111.ReadOnly = True
        Me.DataGridViewTextBoxColumn111.Width = 125
        '
        'DataGridViewTextBoxColumn112
        '
        Me.DataGridViewTextBoxColumn112.HeaderText = "Voucher Number"
        Me.DataGridViewTextBoxColumn112.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn112.Name = "DataGridViewTextBoxColumn112"
        Me.DataGridViewTextBoxColumn112.ReadOnly = True
        Me.DataGridViewTextBoxColumn112.Width = 125
        '
        'DataGridViewTextBoxColumn113
        '
        Me.DataGridViewTextBoxColumn113.HeaderText = "Category1"
        Me.DataGridViewTextBoxColumn113.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn113.Name = "DataGridViewTextBoxColumn113"
        Me.DataGridViewTextBoxColumn113.ReadOnly = True
        Me.DataGridViewTextBoxColumn113.Width = 125
        '
        'DataGridViewTextBoxColumn114
        '
        Me.DataGridViewTextBoxColumn114.HeaderText = "CostCentre1"
        Me.DataGridViewTextBoxColumn114.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn114.Name = "DataGridViewTextBoxColumn114"
        Me.DataGridViewTextBoxColumn114.ReadOnly = True
        Me.DataGridViewTextBoxColumn114.Width = 125
        '
        'DataGridViewTextBoxColumn115
        '
        Me.DataGridViewTextBoxColumn115.HeaderText = "CC_Debit1"
        Me.DataGridViewTextBoxColumn115.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn115.Name = "DataGridViewTextBoxColumn115"
        Me.DataGridViewTextBoxColumn115.ReadOnly = True
        Me.DataGridViewTextBoxColumn115.Width = 125
        '
        'DataGridViewTextBoxColumn116
        '
        Me.DataGridViewTextBoxColumn116.HeaderText = "CC_Credit1"
        Me.DataGridViewTextBoxColumn116.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn116.Name = "DataGridViewTextBoxColumn116"
        Me.DataGridViewTextBoxColumn116.ReadOnly = True
        Me.DataGridViewTextBoxColumn116.Width = 125
        '
        'DataGridViewTextBoxColumn117
        '
        Me.DataGridViewTextBoxColumn117.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn117.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn117.Name = "DataGridViewTextBoxColumn117"
        Me.DataGridViewTextBoxColumn117.ReadOnly = True
        Me.DataGridViewTextBoxColumn117.Width = 125
        '
        'DataGridViewTextBoxColumn118
        '
        Me.DataGridViewTextBoxColumn118.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn118.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn118.Name = "DataGridViewTextBoxColumn118"
        Me.DataGridViewTextBoxColumn118.ReadOnly = True
        Me.DataGridViewTextBoxColumn118.Width = 125
        '
        'DataGridViewTextBoxColumn119
        '
        Me.DataGridViewTextBoxColumn119.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn119.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn119.Name = "DataGridViewTextBoxColumn119"
        Me.DataGridViewTextBoxColumn119.ReadOnly = True
        Me.DataGridViewTextBoxColumn119.Width = 125
        '
        'DataGridViewTextBoxColumn120
        '
        Me.DataGridViewTextBoxColumn120.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn120.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn120.Name = "DataGridViewTextBoxColumn120"
        Me.DataGridViewTextBoxColumn120.ReadOnly = True
        Me.DataGridViewTextBoxColumn120.Width = 125
        '
        'DataGridViewTextBoxColumn121
        '
        Me.DataGridViewTextBoxColumn121.HeaderText = "CC_Parent"
        Me.DataGridViewTextBoxColumn121.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn121.Name = "DataGridViewTextBoxColumn121"
        Me.DataGridViewTextBoxColumn121.ReadOnly = True
        Me.DataGridViewTextBoxColumn121.Width = 125
        '
        'DataGridViewTextBoxColumn122
        '
        Me.DataGridViewTextBoxColumn122.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn122.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn122.Name = "DataGridViewTextBoxColumn122"
        Me.DataGridViewTextBoxColumn122.ReadOnly = True
        Me.DataGridViewTextBoxColumn122.Width = 125
        '
        'DataGridViewTextBoxColumn123
        '
        Me.DataGridViewTextBoxColumn123.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn123.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn123.Name = "DataGridViewTextBoxColumn123"
        Me.DataGridViewTextBoxColumn123.ReadOnly = True
        Me.DataGridViewTextBoxColumn123.Width = 125
        '
        'DataGridViewTextBoxColumn124
        '
        Me.DataGridViewTextBoxColumn124.HeaderText = "Category2"
        Me.DataGridViewTextBoxColumn124.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn124.Name = "DataGridViewTextBoxColumn124"
        Me.DataGridViewTextBoxColumn124.ReadOnly = True
        Me.DataGridViewTextBoxColumn124.Width = 125
        '
        'DataGridViewTextBoxColumn125
        '
        Me.DataGridViewTextBoxColumn125.HeaderText = "CostCentre2"
        Me.DataGridViewTextBoxColumn125.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn125.Name = "DataGridViewTextBoxColumn125"
        Me.DataGridViewTextBoxColumn125.ReadOnly = True
        Me.DataGridViewTextBoxColumn125.Width = 125
        '
        'DataGridViewTextBoxColumn126
        '
        Me.DataGridViewTextBoxColumn126.HeaderText = "CC_Debit2"
        Me.DataGridViewTextBoxColumn126.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn126.Name = "DataGridViewTextBoxColumn126"
        Me.DataGridViewTextBoxColumn126.ReadOnly = True
        Me.DataGridViewTextBoxColumn126.Width = 125
        '
        'DataGridViewTextBoxColumn127
        '
        Me.DataGridViewTextBoxColumn127.HeaderText = "CC_Credit2"
        Me.DataGridViewTextBoxColumn127.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn127.Name = "DataGridViewTextBoxColumn127"
        Me.DataGridViewTextBoxColumn127.ReadOnly = True
        Me.DataGridViewTextBoxColumn127.Width = 125
        '
        'DataGridViewTextBoxColumn128
        '
        Me.DataGridViewTextBoxColumn128.HeaderText = "Category3"
        Me.DataGridViewTextBoxColumn128.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn128.Name = "DataGridViewTextBoxColumn128"
        Me.DataGridViewTextBoxColumn128.ReadOnly = True
        Me.DataGridViewTextBoxColumn128.Width = 125
        '
        'DataGridViewTextBoxColumn129
        '
        Me.DataGridViewTextBoxColumn129.HeaderText = "CostCentre3"
        Me.DataGridViewTextBoxColumn129.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn129.Name = "DataGridViewTextBoxColumn129"
        Me.DataGridViewTextBoxColumn129.ReadOnly = True
        Me.DataGridViewTextBoxColumn129.Width = 125
        '
        'DataGridViewTextBoxColumn130
        '
        Me.DataGridViewTextBoxColumn130.HeaderText = "CC_Debit3"
        Me.DataGridViewTextBoxColumn130.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn130.Name = "DataGridViewTextBoxColumn130"
        Me.DataGridViewTextBoxColumn130.ReadOnly = True
        Me.DataGridViewTextBoxColumn130.Width = 125
        '
        'DataGridViewTextBoxColumn131
        '
        Me.DataGridViewTextBoxColumn131.HeaderText = "CC_Credit3"
        Me.DataGridViewTextBoxColumn131.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn131.Name = "DataGridViewTextBoxColumn131"
        Me.DataGridViewTextBoxColumn131.ReadOnly = True
        Me.DataGridViewTextBoxColumn131.Width = 125
        '
        'DataGridViewTextBoxColumn132
        '
        Me.DataGridViewTextBoxColumn132.HeaderText = "Category4"
        Me.DataGridViewTextBoxColumn132.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn132.Name = "DataGridViewTextBoxColumn132"
        Me.DataGridViewTextBoxColumn132.ReadOnly = True
        Me.DataGridViewTextBoxColumn132.Width = 125
        '
        'DataGridViewTextBoxColumn133
        '
        Me.DataGridViewTextBoxColumn133.HeaderText = "CostCentre4"
        Me.DataGridViewTextBoxColumn133.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn133.Name = "DataGridViewTextBoxColumn133"
        Me.DataGridViewTextBoxColumn133.ReadOnly = True
        Me.DataGridViewTextBoxColumn133.Width = 125
        '
        'DataGridViewTextBoxColumn134
        '
        Me.DataGridViewTextBoxColumn134.HeaderText = "CC_Debit4"
        Me.DataGridViewTextBoxColumn134.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn134.Name = "DataGridViewTextBoxColumn134"
        Me.DataGridViewTextBoxColumn134.ReadOnly = True
        Me.DataGridViewTextBoxColumn134.Width = 125
        '
        'DataGridViewTextBoxColumn135
        '
        Me.DataGridViewTextBoxColumn135.HeaderText = "CC_Credit4"
        Me.DataGridViewTextBoxColumn135.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn135.Name = "DataGridViewTextBoxColumn135"
        Me.DataGridViewTextBoxColumn135.ReadOnly = True
        Me.DataGridViewTextBoxColumn135.Width = 125
        '
        'DataGridViewTextBoxColumn136
        '
        Me.DataGridViewTextBoxColumn136.HeaderText = "CC_Parent1"
        Me.DataGridViewTextBoxColumn136.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn136.Name = "DataGridViewTextBoxColumn136"
        Me.DataGridViewTextBoxColumn136.ReadOnly = True
        Me.DataGridViewTextBoxColumn136.Width = 125
        '
        'DataGridViewTextBoxColumn137
        '
        Me.DataGridViewTextBoxColumn137.HeaderText = "CC_Parent2"
        Me.DataGridViewTextBoxColumn137.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn137.Name = "DataGridViewTextBoxColumn137"
        Me.DataGridViewTextBoxColumn137.ReadOnly = True
        Me.DataGridViewTextBoxColumn137.Width = 125
        '
        'DataGridViewTextBoxColumn138
        '
        Me.DataGridViewTextBoxColumn138.HeaderText = "CC_Parent3"
        Me.DataGridViewTextBoxColumn138.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn138.Name = "DataGridViewTextBoxColumn138"
        Me.DataGridViewTextBoxColumn138.ReadOnly = True
        Me.DataGridViewTextBoxColumn138.Width = 125
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.CC_Rb_RowWise)
        Me.GroupBox13.Controls.Add(Me.CC_Rb_ColumnWise)
        Me.GroupBox13.Location = New System.Drawing.Point(19, 207)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox13.Size = New System.Drawing.Size(164, 73)
        Me.GroupBox13.TabIndex = 190
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Visible = False
        '
        'CC_Rb_RowWise
        '
        Me.CC_Rb_RowWise.AutoSize = True
        Me.CC_Rb_RowWise.Location = New System.Drawing.Point(19, 44)
        Me.CC_Rb_RowWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_RowWise.Name = "CC_Rb_RowWise"
        Me.CC_Rb_RowWise.Size = New System.Drawing.Size(90, 20)
        Me.CC_Rb_RowWise.TabIndex = 3
        Me.CC_Rb_RowWise.Text = "Row-Wise"
        Me.CC_Rb_RowWise.UseVisualStyleBackColor = True
        '
        'CC_Rb_ColumnWise
        '
        Me.CC_Rb_ColumnWise.AutoSize = True
        Me.CC_Rb_ColumnWise.Checked = True
        Me.CC_Rb_ColumnWise.Location = New System.Drawing.Point(19, 16)
        Me.CC_Rb_ColumnWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_ColumnWise.Name = "CC_Rb_ColumnWise"
        Me.CC_Rb_ColumnWise.Size = New System.Drawing.Size(108, 20)
        Me.CC_Rb_ColumnWise.TabIndex = 2
        Me.CC_Rb_ColumnWise.TabStop = True
        Me.CC_Rb_ColumnWise.Text = "Column-Wise"
        Me.CC_Rb_ColumnWise.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 187)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(127, 16)
        Me.Label10.TabIndex = 163
        Me.Label10.Text = "Cost Centre (Order) :"
        Me.Label10.Visible = False
        '
        'CC_Chk_Trans_CC_Parent
        '
        Me.CC_Chk_Trans_CC_Parent.AutoSize = True
        Me.CC_Chk_Trans_CC_Parent.Location = New System.Drawing.Point(203, 442)
        Me.CC_Chk_Trans_CC_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Trans_CC_Parent.Name = "CC_Chk_Trans_CC_Parent"
        Me.CC_Chk_Trans_CC_Parent.Size = New System.Drawing.Size(140, 20)
        Me.CC_Chk_Trans_CC_Parent.TabIndex = 188
        Me.CC_Chk_Trans_CC_Parent.Text = "Cost Centre Parent"
        Me.CC_Chk_Trans_CC_Parent.UseVisualStyleBackColor = True
        '
        'CC_Chk_Trans_PriGrp
        '
        Me.CC_Chk_Trans_PriGrp.AutoSize = True
        Me.CC_Chk_Trans_PriGrp.Location = New System.Drawing.Point(203, 417)
        Me.CC_Chk_Trans_PriGrp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Trans_PriGrp.Name = "CC_Chk_Trans_PriGrp"
        Me.CC_Chk_Trans_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.CC_Chk_Trans_PriGrp.TabIndex = 187
        Me.CC_Chk_Trans_PriGrp.Text = "Primary Group"
        Me.CC_Chk_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_SeperateWorkSheet
        '
        Me.Chk_SeperateWorkSheet.AutoSize = True
        Me.Chk_SeperateWorkSheet.Location = New System.Drawing.Point(203, 393)
        Me.Chk_SeperateWorkSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SeperateWorkSheet.Name = "Chk_SeperateWorkSheet"
        Me.Chk_SeperateWorkSheet.Size = New System.Drawing.Size(68, 20)
        Me.Chk_SeperateWorkSheet.TabIndex = 186
        Me.Chk_SeperateWorkSheet.Text = "Parent"
        Me.Chk_SeperateWorkSheet.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Cbo_Extract_Parent)
        Me.GroupBox14.Controls.Add(Me.Rb_CC_Parent)
        Me.GroupBox14.Controls.Add(Me.Label27)
        Me.GroupBox14.Controls.Add(Me.CC_Rb_Containing)
        Me.GroupBox14.Controls.Add(Me.CC_Rb_Centre)
        Me.GroupBox14.Controls.Add(Me.CC_Rb_Category)
        Me.GroupBox14.Location = New System.Drawing.Point(505, 9)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox14.Size = New System.Drawing.Size(305, 106)
        Me.GroupBox14.TabIndex = 184
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Cost :"
        '
        'Cbo_Extract_Parent
        '
        Me.Cbo_Extract_Parent.FormattingEnabled = True
        Me.Cbo_Extract_Parent.Location = New System.Drawing.Point(49, 73)
        Me.Cbo_Extract_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_Extract_Parent.Name = "Cbo_Extract_Parent"
        Me.Cbo_Extract_Parent.Size = New System.Drawing.Size(227, 24)
        Me.Cbo_Extract_Parent.TabIndex = 79
        Me.Cbo_Extract_Parent.Visible = False
        '
        'Rb_CC_Parent
        '
        Me.Rb_CC_Parent.AutoSize = True
        Me.Rb_CC_Parent.Location = New System.Drawing.Point(49, 44)
        Me.Rb_CC_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CC_Parent.Name = "Rb_CC_Parent"
        Me.Rb_CC_Parent.Size = New System.Drawing.Size(67, 20)
        Me.Rb_CC_Parent.TabIndex = 78
        Me.Rb_CC_Parent.TabStop = True
        Me.Rb_CC_Parent.Text = "Parent"
        Me.Rb_CC_Parent.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.Blue
        Me.Label27.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label27.Location = New System.Drawing.Point(124, -2)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(56, 16)
        Me.Label27.TabIndex = 244
        Me.Label27.Text = "STEP 2:"
        '
        'CC_Rb_Containing
        '
        Me.CC_Rb_Containing.AutoSize = True
        Me.CC_Rb_Containing.Location = New System.Drawing.Point(183, 44)
        Me.CC_Rb_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_Containing.Name = "CC_Rb_Containing"
        Me.CC_Rb_Containing.Size = New System.Drawing.Size(80, 20)
        Me.CC_Rb_Containing.TabIndex = 77
        Me.CC_Rb_Containing.TabStop = True
        Me.CC_Rb_Containing.Text = "Contains"
        Me.CC_Rb_Containing.UseVisualStyleBackColor = True
        '
        'CC_Rb_Centre
        '
        Me.CC_Rb_Centre.AutoSize = True
        Me.CC_Rb_Centre.Location = New System.Drawing.Point(183, 18)
        Me.CC_Rb_Centre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_Centre.Name = "CC_Rb_Centre"
        Me.CC_Rb_Centre.Size = New System.Drawing.Size(67, 20)
        Me.CC_Rb_Centre.TabIndex = 75
        Me.CC_Rb_Centre.Text = "Centre"
        Me.CC_Rb_Centre.UseVisualStyleBackColor = True
        '
        'CC_Rb_Category
        '
        Me.CC_Rb_Category.AutoSize = True
        Me.CC_Rb_Category.Location = New System.Drawing.Point(49, 20)
        Me.CC_Rb_Category.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Rb_Category.Name = "CC_Rb_Category"
        Me.CC_Rb_Category.Size = New System.Drawing.Size(83, 20)
        Me.CC_Rb_Category.TabIndex = 76
        Me.CC_Rb_Category.Text = "Category"
        Me.CC_Rb_Category.UseVisualStyleBackColor = True
        '
        'CC_Txt_StartingPeriod1
        '
        Me.CC_Txt_StartingPeriod1.Location = New System.Drawing.Point(75, 463)
        Me.CC_Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Txt_StartingPeriod1.Name = "CC_Txt_StartingPeriod1"
        Me.CC_Txt_StartingPeriod1.ReadOnly = True
        Me.CC_Txt_StartingPeriod1.Size = New System.Drawing.Size(59, 22)
        Me.CC_Txt_StartingPeriod1.TabIndex = 169
        Me.CC_Txt_StartingPeriod1.Visible = False
        '
        'CC_Txt_EndingPeriod1
        '
        Me.CC_Txt_EndingPeriod1.Location = New System.Drawing.Point(19, 463)
        Me.CC_Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Txt_EndingPeriod1.Name = "CC_Txt_EndingPeriod1"
        Me.CC_Txt_EndingPeriod1.ReadOnly = True
        Me.CC_Txt_EndingPeriod1.Size = New System.Drawing.Size(53, 22)
        Me.CC_Txt_EndingPeriod1.TabIndex = 170
        Me.CC_Txt_EndingPeriod1.Visible = False
        '
        'CC_Txt_UserPath
        '
        Me.CC_Txt_UserPath.Location = New System.Drawing.Point(19, 495)
        Me.CC_Txt_UserPath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Txt_UserPath.Name = "CC_Txt_UserPath"
        Me.CC_Txt_UserPath.Size = New System.Drawing.Size(115, 22)
        Me.CC_Txt_UserPath.TabIndex = 183
        Me.CC_Txt_UserPath.Visible = False
        '
        'CC_Dgv_NoRecordLedger
        '
        Me.CC_Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.CC_Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CC_Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn80})
        Me.CC_Dgv_NoRecordLedger.Location = New System.Drawing.Point(75, 427)
        Me.CC_Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Dgv_NoRecordLedger.Name = "CC_Dgv_NoRecordLedger"
        Me.CC_Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.CC_Dgv_NoRecordLedger.Size = New System.Drawing.Size(60, 28)
        Me.CC_Dgv_NoRecordLedger.TabIndex = 181
        Me.CC_Dgv_NoRecordLedger.Visible = False
        '
        'DataGridViewTextBoxColumn80
        '
        Me.DataGridViewTextBoxColumn80.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn80.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80"
        Me.DataGridViewTextBoxColumn80.Width = 125
        '
        'CC_Chk_IndexSheet
        '
        Me.CC_Chk_IndexSheet.AutoSize = True
        Me.CC_Chk_IndexSheet.Location = New System.Drawing.Point(203, 368)
        Me.CC_Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_IndexSheet.Name = "CC_Chk_IndexSheet"
        Me.CC_Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.CC_Chk_IndexSheet.TabIndex = 180
        Me.CC_Chk_IndexSheet.Text = "Index Sheet"
        Me.CC_Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'CC_DGV_DisplayExt
        '
        Me.CC_DGV_DisplayExt.AllowUserToAddRows = False
        Me.CC_DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.CC_DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.CC_DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CC_DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn81, Me.DataGridViewTextBoxColumn82, Me.DataGridViewTextBoxColumn83, Me.DataGridViewTextBoxColumn84, Me.DataGridViewTextBoxColumn85, Me.DataGridViewTextBoxColumn86, Me.DataGridViewTextBoxColumn87, Me.DataGridViewTextBoxColumn88, Me.DataGridViewTextBoxColumn89, Me.DataGridViewTextBoxColumn90, Me.DataGridViewTextBoxColumn91, Me.DataGridViewTextBoxColumn92, Me.DataGridViewTextBoxColumn93, Me.DataGridViewTextBoxColumn94, Me.DataGridViewTextBoxColumn95, Me.DataGridViewTextBoxColumn96, Me.DataGridViewTextBoxColumn97, Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn101, Me.DataGridViewTextBoxColumn102, Me.DataGridViewTextBoxColumn103, Me.DataGridViewTextBoxColumn104, Me.DataGridViewTextBoxColumn105, Me.DataGridViewTextBoxColumn106, Me.DataGridViewTextBoxColumn107, Me.DataGridViewTextBoxColumn108})
        Me.CC_DGV_DisplayExt.Location = New System.Drawing.Point(19, 427)
        Me.CC_DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_DGV_DisplayExt.Name = "CC_DGV_DisplayExt"
        Me.CC_DGV_DisplayExt.ReadOnly = True
        Me.CC_DGV_DisplayExt.RowHeadersWidth = 51
        Me.CC_DGV_DisplayExt.Size = New System.Drawing.Size(55, 28)
        Me.CC_DGV_DisplayExt.TabIndex = 179
        Me.CC_DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn81
        '
        Me.DataGridViewTextBoxColumn81.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn81.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn81.Name = "DataGridViewTextBoxColumn81"
        Me.DataGridViewTextBoxColumn81.ReadOnly = True
        Me.DataGridViewTextBoxColumn81.Width = 125
        '
        'DataGridViewTextBoxColumn82
        '
        Me.DataGridViewTextBoxColumn82.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn82.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn82.Name = "DataGridViewTextBoxColumn82"
        Me.DataGridViewTextBoxColumn82.ReadOnly = True
        Me.DataGridViewTextBoxColumn82.Width = 350
        '
        'DataGridViewTextBoxColumn83
        '
        Me.DataGridViewTextBoxColumn83.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn83.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn83.Name = "DataGridViewTextBoxColumn83"
        Me.DataGridViewTextBoxColumn83.ReadOnly = True
        Me.DataGridViewTextBoxColumn83.Width = 150
        '
        'DataGridViewTextBoxColumn84
        '
        Me.DataGridViewTextBoxColumn84.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn84.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn84.Name = "DataGridViewTextBoxColumn84"
        Me.DataGridViewTextBoxColumn84.ReadOnly = True
        Me.DataGridViewTextBoxColumn84.Width = 125
        '
        'DataGridViewTextBoxColumn85
        '
        Me.DataGridViewTextBoxColumn85.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn85.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn85.Name = "DataGridViewTextBoxColumn85"
        Me.DataGridViewTextBoxColumn85.ReadOnly = True
        Me.DataGridViewTextBoxColumn85.Width = 125
        '
        'DataGridViewTextBoxColumn86
        '
        Me.DataGridViewTextBoxColumn86.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn86.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn86.Name = "DataGridViewTextBoxColumn86"
        Me.DataGridViewTextBoxColumn86.ReadOnly = True
        Me.DataGridViewTextBoxColumn86.Width = 125
        '
        'DataGridViewTextBoxColumn87
        '
        Me.DataGridViewTextBoxColumn87.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn87.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn87.Name = "DataGridViewTextBoxColumn87"
        Me.DataGridViewTextBoxColumn87.ReadOnly = True
        Me.DataGridViewTextBoxColumn87.Width = 125
        '
        'DataGridViewTextBoxColumn88
        '
        Me.DataGridViewTextBoxColumn88.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn88.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn88.Name = "DataGridViewTextBoxColumn88"
        Me.DataGridViewTextBoxColumn88.ReadOnly = True
        Me.DataGridViewTextBoxColumn88.Width = 125
        '
        'DataGridViewTextBoxColumn89
        '
        Me.DataGridViewTextBoxColumn89.HeaderText = "Category1"
        Me.DataGridViewTextBoxColumn89.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn89.Name = "DataGridViewTextBoxColumn89"
        Me.DataGridViewTextBoxColumn89.ReadOnly = True
        Me.DataGridViewTextBoxColumn89.Width = 125
        '
        'DataGridViewTextBoxColumn90
        '
        Me.DataGridViewTextBoxColumn90.HeaderText = "Cost Centre1"
        Me.DataGridViewTextBoxColumn90.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn90.Name = "DataGridViewTextBoxColumn90"
        Me.DataGridViewTextBoxColumn90.ReadOnly = True
        Me.DataGridViewTextBoxColumn90.Width = 125
        '
        'DataGridViewTextBoxColumn91
        '
        Me.DataGridViewTextBoxColumn91.HeaderText = "Debit1"
        Me.DataGridViewTextBoxColumn91.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn91.Name = "DataGridViewTextBoxColumn91"
        Me.DataGridViewTextBoxColumn91.ReadOnly = True
        Me.DataGridViewTextBoxColumn91.Width = 125
        '
        'DataGridViewTextBoxColumn92
        '
        Me.DataGridViewTextBoxColumn92.HeaderText = "Credit1"
        Me.DataGridViewTextBoxColumn92.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn92.Name = "DataGridViewTextBoxColumn92"
        Me.DataGridViewTextBoxColumn92.ReadOnly = True
        Me.DataGridViewTextBoxColumn92.Width = 125
        '
        'DataGridViewTextBoxColumn93
        '
        Me.DataGridViewTextBoxColumn93.HeaderText = "Category2"
        Me.DataGridViewTextBoxColumn93.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn93.Name = "DataGridViewTextBoxColumn93"
        Me.DataGridViewTextBoxColumn93.ReadOnly = True
        Me.DataGridViewTextBoxColumn93.Width = 125
        '
        'DataGridViewTextBoxColumn94
        '
        Me.DataGridViewTextBoxColumn94.HeaderText = "Cost Centre2"
        Me.DataGridViewTextBoxColumn94.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn94.Name = "DataGridViewTextBoxColumn94"
        Me.DataGridViewTextBoxColumn94.ReadOnly = True
        Me.DataGridViewTextBoxColumn94.Width = 125
        '
        'DataGridViewTextBoxColumn95
        '
        Me.DataGridViewTextBoxColumn95.HeaderText = "Debit2"
        Me.DataGridViewTextBoxColumn95.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn95.Name = "DataGridViewTextBoxColumn95"
        Me.DataGridViewTextBoxColumn95.ReadOnly = True
        Me.DataGridViewTextBoxColumn95.Width = 125
        '
        'DataGridViewTextBoxColumn96
        '
        Me.DataGridViewTextBoxColumn96.HeaderText = "Credit2"
        Me.DataGridViewTextBoxColumn96.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn96.Name = "DataGridViewTextBoxColumn96"
        Me.DataGridViewTextBoxColumn96.ReadOnly = True
        Me.DataGridViewTextBoxColumn96.Width = 125
        '
        'DataGridViewTextBoxColumn97
        '
        Me.DataGridViewTextBoxColumn97.HeaderText = "Category3"
        Me.DataGridViewTextBoxColumn97.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn97.Name = "DataGridViewTextBoxColumn97"
        Me.DataGridViewTextBoxColumn97.ReadOnly = True
        Me.DataGridViewTextBoxColumn97.Width = 125
        '
        'DataGridViewTextBoxColumn98
        '
        Me.DataGridViewTextBoxColumn98.HeaderText = "Cost Centre3"
        Me.DataGridViewTextBoxColumn98.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98"
        Me.DataGridViewTextBoxColumn98.ReadOnly = True
        Me.DataGridViewTextBoxColumn98.Width = 125
        '
        'DataGridViewTextBoxColumn99
        '
        Me.DataGridViewTextBoxColumn99.HeaderText = "Debit3"
        Me.DataGridViewTextBoxColumn99.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        Me.DataGridViewTextBoxColumn99.ReadOnly = True
        Me.DataGridViewTextBoxColumn99.Width = 125
        '
        'DataGridViewTextBoxColumn100
        '
        Me.DataGridViewTextBoxColumn100.HeaderText = "Credit3"
        Me.DataGridViewTextBoxColumn100.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100"
        Me.DataGridViewTextBoxColumn100.ReadOnly = True
        Me.DataGridViewTextBoxColumn100.Width = 125
        '
        'DataGridViewTextBoxColumn101
        '
        Me.DataGridViewTextBoxColumn101.HeaderText = "Category4"
        Me.DataGridViewTextBoxColumn101.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101"
        Me.DataGridViewTextBoxColumn101.ReadOnly = True
        Me.DataGridViewTextBoxColumn101.Width = 125
        '
        'DataGridViewTextBoxColumn102
        '
        Me.DataGridViewTextBoxColumn102.HeaderText = "Cost Centre4"
        Me.DataGridViewTextBoxColumn102.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102"
        Me.DataGridViewTextBoxColumn102.ReadOnly = True
        Me.DataGridViewTextBoxColumn102.Width = 125
        '
        'DataGridViewTextBoxColumn103
        '
        Me.DataGridViewTextBoxColumn103.HeaderText = "Debit4"
        Me.DataGridViewTextBoxColumn103.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        Me.DataGridViewTextBoxColumn103.ReadOnly = True
        Me.DataGridViewTextBoxColumn103.Width = 125
        '
        'DataGridViewTextBoxColumn104
        '
        Me.DataGridViewTextBoxColumn104.HeaderText = "Credit4"
        Me.DataGridViewTextBoxColumn104.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn104.Name = "DataGridViewTextBoxColumn104"
        Me.DataGridViewTextBoxColumn104.ReadOnly = True
        Me.DataGridViewTextBoxColumn104.Width = 125
        '
        'DataGridViewTextBoxColumn105
        '
        Me.DataGridViewTextBoxColumn105.HeaderText = "Category5"
        Me.DataGridViewTextBoxColumn105.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn105.Name = "DataGridViewTextBoxColumn105"
        Me.DataGridViewTextBoxColumn105.ReadOnly = True
        Me.DataGridViewTextBoxColumn105.Width = 125
        '
        'DataGridViewTextBoxColumn106
        '
        Me.DataGridViewTextBoxColumn106.HeaderText = "Cost Centre5"
        Me.DataGridViewTextBoxColumn106.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn106.Name = "DataGridViewTextBoxColumn106"
        Me.DataGridViewTextBoxColumn106.ReadOnly = True
        Me.DataGridViewTextBoxColumn106.Width = 125
        '
        'DataGridViewTextBoxColumn107
        '
        Me.DataGridViewTextBoxColumn107.HeaderText = "Debit5"
        Me.DataGridViewTextBoxColumn107.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn107.Name = "DataGridViewTextBoxColumn107"
        Me.DataGridViewTextBoxColumn107.ReadOnly = True
        Me.DataGridViewTextBoxColumn107.Width = 125
        '
        'DataGridViewTextBoxColumn108
        '
        Me.DataGridViewTextBoxColumn108.HeaderText = "Credit5"
        Me.DataGridViewTextBoxColumn108.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn108.Name = "DataGridViewTextBoxColumn108"
        Me.DataGridViewTextBoxColumn108.ReadOnly = True
        Me.DataGridViewTextBoxColumn108.Width = 125
        '
        'CC_Btn_criteria
        '
        Me.CC_Btn_criteria.Location = New System.Drawing.Point(712, 464)
        Me.CC_Btn_criteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Btn_criteria.Name = "CC_Btn_criteria"
        Me.CC_Btn_criteria.Size = New System.Drawing.Size(100, 28)
        Me.CC_Btn_criteria.TabIndex = 178
        Me.CC_Btn_criteria.Text = "Criteria"
        Me.CC_Btn_criteria.UseVisualStyleBackColor = True
        '
        'CC_Btn_Clear
        '
        Me.CC_Btn_Clear.Location = New System.Drawing.Point(364, 492)
        Me.CC_Btn_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Btn_Clear.Name = "CC_Btn_Clear"
        Me.CC_Btn_Clear.Size = New System.Drawing.Size(100, 28)
        Me.CC_Btn_Clear.TabIndex = 177
        Me.CC_Btn_Clear.Text = "Clear"
        Me.CC_Btn_Clear.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(71, 320)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 16)
        Me.Label12.TabIndex = 176
        Me.Label12.Text = "Include (Show) :"
        '
        'CC_Chk_PartyName1
        '
        Me.CC_Chk_PartyName1.AutoSize = True
        Me.CC_Chk_PartyName1.Location = New System.Drawing.Point(203, 343)
        Me.CC_Chk_PartyName1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_PartyName1.Name = "CC_Chk_PartyName1"
        Me.CC_Chk_PartyName1.Size = New System.Drawing.Size(107, 20)
        Me.CC_Chk_PartyName1.TabIndex = 175
        Me.CC_Chk_PartyName1.Text = "Party Names"
        Me.CC_Chk_PartyName1.UseVisualStyleBackColor = True
        '
        'CC_Chk_Narration1
        '
        Me.CC_Chk_Narration1.AutoSize = True
        Me.CC_Chk_Narration1.Location = New System.Drawing.Point(203, 319)
        Me.CC_Chk_Narration1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Narration1.Name = "CC_Chk_Narration1"
        Me.CC_Chk_Narration1.Size = New System.Drawing.Size(91, 20)
        Me.CC_Chk_Narration1.TabIndex = 174
        Me.CC_Chk_Narration1.Text = "Narrations"
        Me.CC_Chk_Narration1.UseVisualStyleBackColor = True
        '
        'CC_Txt_Criteria
        '
        Me.CC_Txt_Criteria.Location = New System.Drawing.Point(364, 465)
        Me.CC_Txt_Criteria.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Txt_Criteria.Name = "CC_Txt_Criteria"
        Me.CC_Txt_Criteria.Size = New System.Drawing.Size(341, 22)
        Me.CC_Txt_Criteria.TabIndex = 173
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label17)
        Me.GroupBox15.Controls.Add(Me.Label18)
        Me.GroupBox15.Controls.Add(Me.Label28)
        Me.GroupBox15.Controls.Add(Me.CC_Ext_StrDate)
        Me.GroupBox15.Controls.Add(Me.CC_Ext_EndDate)
        Me.GroupBox15.Location = New System.Drawing.Point(7, 10)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox15.Size = New System.Drawing.Size(480, 105)
        Me.GroupBox15.TabIndex = 164
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Period"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(73, 65)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(93, 16)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Fin. Year End :"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(36, 23)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(129, 16)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "Fin. Year Beginning :"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.Blue
        Me.Label28.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label28.Location = New System.Drawing.Point(9, 48)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(56, 16)
        Me.Label28.TabIndex = 243
        Me.Label28.Text = "STEP 1:"
        '
        'CC_Ext_StrDate
        '
        Me.CC_Ext_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.CC_Ext_StrDate.Location = New System.Drawing.Point(196, 23)
        Me.CC_Ext_StrDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Ext_StrDate.Name = "CC_Ext_StrDate"
        Me.CC_Ext_StrDate.Size = New System.Drawing.Size(264, 22)
        Me.CC_Ext_StrDate.TabIndex = 29
        '
        'CC_Ext_EndDate
        '
        Me.CC_Ext_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.CC_Ext_EndDate.Location = New System.Drawing.Point(196, 65)
        Me.CC_Ext_EndDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Ext_EndDate.Name = "CC_Ext_EndDate"
        Me.CC_Ext_EndDate.Size = New System.Drawing.Size(264, 22)
        Me.CC_Ext_EndDate.TabIndex = 30
        '
        'Grp_Contains
        '
        Me.Grp_Contains.Controls.Add(Me.CC_Btn_LoadLedger)
        Me.Grp_Contains.Controls.Add(Me.CC_Txt_Containing)
        Me.Grp_Contains.Controls.Add(Me.CC_Chk_Con_SelectAll)
        Me.Grp_Contains.Controls.Add(Me.CC_Chk_Containing)
        Me.Grp_Contains.Location = New System.Drawing.Point(505, 116)
        Me.Grp_Contains.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Contains.Name = "Grp_Contains"
        Me.Grp_Contains.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Contains.Size = New System.Drawing.Size(305, 325)
        Me.Grp_Contains.TabIndex = 182
        Me.Grp_Contains.TabStop = False
        Me.Grp_Contains.Text = "Containing :"
        '
        'CC_Btn_LoadLedger
        '
        Me.CC_Btn_LoadLedger.Location = New System.Drawing.Point(201, 22)
        Me.CC_Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Btn_LoadLedger.Name = "CC_Btn_LoadLedger"
        Me.CC_Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.CC_Btn_LoadLedger.TabIndex = 3
        Me.CC_Btn_LoadLedger.Text = "Show"
        Me.CC_Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'CC_Txt_Containing
        '
        Me.CC_Txt_Containing.Location = New System.Drawing.Point(27, 25)
        Me.CC_Txt_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Txt_Containing.Name = "CC_Txt_Containing"
        Me.CC_Txt_Containing.Size = New System.Drawing.Size(164, 22)
        Me.CC_Txt_Containing.TabIndex = 2
        '
        'CC_Chk_Con_SelectAll
        '
        Me.CC_Chk_Con_SelectAll.AutoSize = True
        Me.CC_Chk_Con_SelectAll.Location = New System.Drawing.Point(27, 287)
        Me.CC_Chk_Con_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Con_SelectAll.Name = "CC_Chk_Con_SelectAll"
        Me.CC_Chk_Con_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.CC_Chk_Con_SelectAll.TabIndex = 1
        Me.CC_Chk_Con_SelectAll.Text = "Select All"
        Me.CC_Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'CC_Chk_Containing
        '
        Me.CC_Chk_Containing.CheckOnClick = True
        Me.CC_Chk_Containing.FormattingEnabled = True
        Me.CC_Chk_Containing.HorizontalScrollbar = True
        Me.CC_Chk_Containing.Location = New System.Drawing.Point(27, 53)
        Me.CC_Chk_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Containing.Name = "CC_Chk_Containing"
        Me.CC_Chk_Containing.Size = New System.Drawing.Size(255, 191)
        Me.CC_Chk_Containing.TabIndex = 0
        '
        'Grp_CostCentre
        '
        Me.Grp_CostCentre.Controls.Add(Me.CC_Chk_SelectAll)
        Me.Grp_CostCentre.Controls.Add(Me.CC_Chk_SelectLedger)
        Me.Grp_CostCentre.Controls.Add(Me.CC_Cbo_LedgerName)
        Me.Grp_CostCentre.Location = New System.Drawing.Point(505, 116)
        Me.Grp_CostCentre.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentre.Name = "Grp_CostCentre"
        Me.Grp_CostCentre.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_CostCentre.Size = New System.Drawing.Size(305, 325)
        Me.Grp_CostCentre.TabIndex = 171
        Me.Grp_CostCentre.TabStop = False
        Me.Grp_CostCentre.Text = "Cost Centre :"
        '
        'CC_Chk_SelectAll
        '
        Me.CC_Chk_SelectAll.AutoSize = True
        Me.CC_Chk_SelectAll.Location = New System.Drawing.Point(33, 287)
        Me.CC_Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_SelectAll.Name = "CC_Chk_SelectAll"
        Me.CC_Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.CC_Chk_SelectAll.TabIndex = 54
        Me.CC_Chk_SelectAll.Text = "Select All"
        Me.CC_Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'CC_Chk_SelectLedger
        '
        Me.CC_Chk_SelectLedger.CheckOnClick = True
        Me.CC_Chk_SelectLedger.FormattingEnabled = True
        Me.CC_Chk_SelectLedger.HorizontalScrollbar = True
        Me.CC_Chk_SelectLedger.Location = New System.Drawing.Point(33, 53)
        Me.CC_Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_SelectLedger.Name = "CC_Chk_SelectLedger"
        Me.CC_Chk_SelectLedger.Size = New System.Drawing.Size(243, 191)
        Me.CC_Chk_SelectLedger.TabIndex = 53
        '
        'CC_Cbo_LedgerName
        '
        Me.CC_Cbo_LedgerName.FormattingEnabled = True
        Me.CC_Cbo_LedgerName.Location = New System.Drawing.Point(33, 23)
        Me.CC_Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Cbo_LedgerName.Name = "CC_Cbo_LedgerName"
        Me.CC_Cbo_LedgerName.Size = New System.Drawing.Size(243, 24)
        Me.CC_Cbo_LedgerName.TabIndex = 52
        '
        'Grp_Category
        '
        Me.Grp_Category.Controls.Add(Me.CC_Btn_Ext_Par_Clear)
        Me.Grp_Category.Controls.Add(Me.CC_Chk_GrpSelectAll)
        Me.Grp_Category.Controls.Add(Me.CC_Chk_Grpledger)
        Me.Grp_Category.Controls.Add(Me.CC_Cbo_LoadGroup)
        Me.Grp_Category.Location = New System.Drawing.Point(505, 116)
        Me.Grp_Category.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Category.Name = "Grp_Category"
        Me.Grp_Category.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Category.Size = New System.Drawing.Size(305, 325)
        Me.Grp_Category.TabIndex = 172
        Me.Grp_Category.TabStop = False
        Me.Grp_Category.Text = "Cost Category :"
        '
        'CC_Btn_Ext_Par_Clear
        '
        Me.CC_Btn_Ext_Par_Clear.Location = New System.Drawing.Point(192, 287)
        Me.CC_Btn_Ext_Par_Clear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Btn_Ext_Par_Clear.Name = "CC_Btn_Ext_Par_Clear"
        Me.CC_Btn_Ext_Par_Clear.Size = New System.Drawing.Size(87, 28)
        Me.CC_Btn_Ext_Par_Clear.TabIndex = 80
        Me.CC_Btn_Ext_Par_Clear.Text = "Clear"
        Me.CC_Btn_Ext_Par_Clear.UseVisualStyleBackColor = True
        '
        'CC_Chk_GrpSelectAll
        '
        Me.CC_Chk_GrpSelectAll.AutoSize = True
        Me.CC_Chk_GrpSelectAll.Location = New System.Drawing.Point(35, 288)
        Me.CC_Chk_GrpSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_GrpSelectAll.Name = "CC_Chk_GrpSelectAll"
        Me.CC_Chk_GrpSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.CC_Chk_GrpSelectAll.TabIndex = 76
        Me.CC_Chk_GrpSelectAll.Text = "Select All"
        Me.CC_Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'CC_Chk_Grpledger
        '
        Me.CC_Chk_Grpledger.CheckOnClick = True
        Me.CC_Chk_Grpledger.FormattingEnabled = True
        Me.CC_Chk_Grpledger.HorizontalScrollbar = True
        Me.CC_Chk_Grpledger.Location = New System.Drawing.Point(35, 53)
        Me.CC_Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Chk_Grpledger.Name = "CC_Chk_Grpledger"
        Me.CC_Chk_Grpledger.Size = New System.Drawing.Size(243, 191)
        Me.CC_Chk_Grpledger.TabIndex = 75
        '
        'CC_Cbo_LoadGroup
        '
        Me.CC_Cbo_LoadGroup.FormattingEnabled = True
        Me.CC_Cbo_LoadGroup.Location = New System.Drawing.Point(35, 23)
        Me.CC_Cbo_LoadGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CC_Cbo_LoadGroup.Name = "CC_Cbo_LoadGroup"
        Me.CC_Cbo_LoadGroup.Size = New System.Drawing.Size(243, 24)
        Me.CC_Cbo_LoadGroup.TabIndex = 71
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Voucher Type"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Voucher Number"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Cost Centre Category"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Width = 125
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Cost Centre"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Width = 125
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.Width = 125
        '
        'Frm_CostCentre
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(839, 628)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_CostCentre"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cost Centre Transactions"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Grp_SelectOption.ResumeLayout(False)
        Me.Grp_SelectOption.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        CType(Me.DGV_CCLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.M_Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.M_DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.M_Grp_Grouped.ResumeLayout(False)
        Me.M_Grp_Grouped.PerformLayout()
        Me.M_Grp_Containing.ResumeLayout(False)
        Me.M_Grp_Containing.PerformLayout()
        Me.M_Grp_Equal.ResumeLayout(False)
        Me.M_Grp_Equal.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        CType(Me.CC_Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CC_DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.Grp_Contains.ResumeLayout(False)
        Me.Grp_Contains.PerformLayout()
        Me.Grp_CostCentre.ResumeLayout(False)
        Me.Grp_CostCentre.PerformLayout()
        Me.Grp_Category.ResumeLayout(False)
        Me.Grp_Category.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
