Partial Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    'NOTA: La procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_LedgerVoucherNew))
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_Ledgerwise = New System.Windows.Forms.CheckBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_criteria = New System.Windows.Forms.Button()
        Me.Btn_Clear = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Txt_Criteria = New System.Windows.Forms.TextBox()
        Me.Grp_SelectBy = New System.Windows.Forms.GroupBox()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Rb_Group = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Chk_Ext_VchType = New System.Windows.Forms.CheckedListBox()
        Me.Rb_SpecificVch = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_All = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup = New System.Windows.Forms.ComboBox()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_Narration = New System.Windows.Forms.CheckBox()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Chk_OBCB = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Vch_SelectAll = New System.Windows.Forms.CheckBox()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_SelectBy.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        Me.Grp_Containing.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(37, 234)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(66, 51)
        Me.Dgv_NoRecordLedger.TabIndex = 122
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.Name = "Column9"
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(162, 352)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 121
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_Ledgerwise
        '
        Me.Chk_Ledgerwise.AutoSize = True
        Me.Chk_Ledgerwise.Enabled = False
        Me.Chk_Ledgerwise.Location = New System.Drawing.Point(162, 317)
        Me.Chk_Ledgerwise.Name = "Chk_Ledgerwise"
        Me.Chk_Ledgerwise.Size = New System.Drawing.Size(195, 17)
        Me.Chk_Ledgerwise.TabIndex = 120
        Me.Chk_Ledgerwise.Text = "Separate worksheet for each ledger"
        Me.Chk_Ledgerwise.UseVisualStyleBackColor = True
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(37, 140)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(66, 34)
        Me.DGV_DisplayExt.TabIndex = 119
        Me.DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        '
        'Btn_criteria
        '
        Me.Btn_criteria.Location = New System.Drawing.Point(529, 371)
        Me.Btn_criteria.Name = "Btn_criteria"
        Me.Btn_criteria.Size = New System.Drawing.Size(75, 23)
        Me.Btn_criteria.TabIndex = 117
        Me.Btn_criteria.Text = "Criteria"
        Me.Btn_criteria.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Location = New System.Drawing.Point(258, 391)
        Me.Btn_Clear.Name = "Btn_Clear"
        Me.Btn_Clear.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Clear.TabIndex = 116
        Me.Btn_Clear.Text = "Clear"
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(63, 308)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 115
        Me.Label14.Text = "Include (Show) :"
        '
        'Txt_Criteria
        '
        Me.Txt_Criteria.Location = New System.Drawing.Point(259, 371)
        Me.Txt_Criteria.Name = "Txt_Criteria"
        Me.Txt_Criteria.Size = New System.Drawing.Size(266, 20)
        Me.Txt_Criteria.TabIndex = 112
        '
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Group)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(389, 11)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Size = New System.Drawing.Size(214, 53)
        Me.Grp_SelectBy.TabIndex = 111
        Me.Grp_SelectBy.TabStop = False
        Me.Grp_SelectBy.Text = "Select By :"
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(144, 23)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(66, 17)
        Me.Rb_Containing.TabIndex = 77
        Me.Rb_Containing.TabStop = True
        Me.Rb_Containing.Text = "Contains"
        Me.Rb_Containing.UseVisualStyleBackColor = True
        '
        'Rb_Group
        '
        Me.Rb_Group.AutoSize = True
        Me.Rb_Group.Location = New System.Drawing.Point(12, 23)
        Me.Rb_Group.Name = "Rb_Group"
        Me.Rb_Group.Size = New System.Drawing.Size(56, 17)
        Me.Rb_Group.TabIndex = 76
        Me.Rb_Group.Text = "Parent"
        Me.Rb_Group.UseVisualStyleBackColor = True
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(75, 23)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(63, 17)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Chk_Ext_VchType
        '
        Me.Chk_Ext_VchType.CheckOnClick = True
        Me.Chk_Ext_VchType.FormattingEnabled = True
        Me.Chk_Ext_VchType.Location = New System.Drawing.Point(162, 131)
        Me.Chk_Ext_VchType.Name = "Chk_Ext_VchType"
        Me.Chk_Ext_VchType.Size = New System.Drawing.Size(199, 154)
        Me.Chk_Ext_VchType.TabIndex = 106
        '
        'Rb_SpecificVch
        '
        Me.Rb_SpecificVch.AutoSize = True
        Me.Rb_SpecificVch.Location = New System.Drawing.Point(219, 106)
        Me.Rb_SpecificVch.Name = "Rb_SpecificVch"
        Me.Rb_SpecificVch.Size = New System.Drawing.Size(63, 17)
        Me.Rb_SpecificVch.TabIndex = 108
        Me.Rb_SpecificVch.Text = "Specific"
        Me.Rb_SpecificVch.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All
        '
        Me.Rb_Ext_All.AutoSize = True
        Me.Rb_Ext_All.Checked = True
        Me.Rb_Ext_All.Location = New System.Drawing.Point(162, 106)
        Me.Rb_Ext_All.Name = "Rb_Ext_All"
        Me.Rb_Ext_All.Size = New System.Drawing.Size(36, 17)
        Me.Rb_Ext_All.TabIndex = 107
        Me.Rb_Ext_All.TabStop = True
        Me.Rb_Ext_All.Text = "All"
        Me.Rb_Ext_All.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(34, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(113, 13)
        Me.Label9.TabIndex = 105
        Me.Label9.Text = "Select Voucher Type :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Txt_EndingPeriod)
        Me.GroupBox2.Controls.Add(Me.Txt_StartingPeriod)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 11)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 86)
        Me.GroupBox2.TabIndex = 104
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Period"
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(147, 54)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(199, 20)
        Me.Txt_EndingPeriod.TabIndex = 132
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(147, 19)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(199, 20)
        Me.Txt_StartingPeriod.TabIndex = 131
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(55, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Fin. Year End :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Fin. Year Beginning :"
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Location = New System.Drawing.Point(389, 68)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Size = New System.Drawing.Size(213, 264)
        Me.Grp_Grouped.TabIndex = 110
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(22, 234)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_GrpSelectAll.TabIndex = 76
        Me.Chk_GrpSelectAll.Text = "Select All"
        Me.Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(22, 43)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(183, 184)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.FormattingEnabled = True
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(22, 19)
        Me.Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Me.Cbo_LoadGroup.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_LoadGroup.TabIndex = 71
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Location = New System.Drawing.Point(389, 68)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Size = New System.Drawing.Size(213, 264)
        Me.Grp_Containing.TabIndex = 123
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(144, 18)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(61, 23)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(13, 20)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(124, 20)
        Me.Txt_Containing.TabIndex = 2
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(13, 233)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Con_SelectAll.TabIndex = 1
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.Location = New System.Drawing.Point(13, 43)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(192, 184)
        Me.Chk_Containing.TabIndex = 0
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(389, 68)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Size = New System.Drawing.Size(213, 264)
        Me.Grp_Equal.TabIndex = 109
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(22, 233)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(22, 43)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(183, 184)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(22, 19)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(183, 21)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(15, 414)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Help.TabIndex = 125
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(448, 414)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 126
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(529, 414)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 127
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_Narration
        '
        Me.Chk_Narration.AutoSize = True
        Me.Chk_Narration.Location = New System.Drawing.Point(162, 369)
        Me.Chk_Narration.Name = "Chk_Narration"
        Me.Chk_Narration.Size = New System.Drawing.Size(74, 17)
        Me.Chk_Narration.TabIndex = 128
        Me.Chk_Narration.Text = "Narrations"
        Me.Chk_Narration.UseVisualStyleBackColor = True
        Me.Chk_Narration.Visible = False
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(37, 189)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(43, 39)
        Me.RTxt_XML.TabIndex = 129
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.Column7, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.Column3})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(37, 335)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(40, 31)
        Me.DGV_LedVch_Summary.TabIndex = 130
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 350
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 350
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "Vch Number"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Narration"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(105, 403)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(58, 34)
        Me.Chk_SelectLedger1.TabIndex = 55
        Me.Chk_SelectLedger1.Visible = False
        '
        'Chk_OBCB
        '
        Me.Chk_OBCB.AutoSize = True
        Me.Chk_OBCB.Location = New System.Drawing.Point(162, 335)
        Me.Chk_OBCB.Name = "Chk_OBCB"
        Me.Chk_OBCB.Size = New System.Drawing.Size(152, 17)
        Me.Chk_OBCB.TabIndex = 131
        Me.Chk_OBCB.Text = "Opening/Closing Balances"
        Me.Chk_OBCB.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Width = 350
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        '
        'Chk_Vch_SelectAll
        '
        Me.Chk_Vch_SelectAll.AutoSize = True
        Me.Chk_Vch_SelectAll.Location = New System.Drawing.Point(162, 289)
        Me.Chk_Vch_SelectAll.Name = "Chk_Vch_SelectAll"
        Me.Chk_Vch_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Vch_SelectAll.TabIndex = 124
        Me.Chk_Vch_SelectAll.Text = "Select All"
        Me.Chk_Vch_SelectAll.UseVisualStyleBackColor = True
        '
        'Frm_LedgerVoucherNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 442)
        Me.Controls.Add(Me.Chk_OBCB)
        Me.Controls.Add(Me.Chk_SelectLedger1)
        Me.Controls.Add(Me.DGV_LedVch_Summary)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.Chk_Narration)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Chk_Vch_SelectAll)
        Me.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_Ledgerwise)
        Me.Controls.Add(Me.DGV_DisplayExt)
        Me.Controls.Add(Me.Btn_criteria)
        Me.Controls.Add(Me.Btn_Clear)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Txt_Criteria)
        Me.Controls.Add(Me.Grp_SelectBy)
        Me.Controls.Add(Me.Chk_Ext_VchType)
        Me.Controls.Add(Me.Rb_SpecificVch)
        Me.Controls.Add(Me.Rb_Ext_All)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Grp_Containing)
        Me.Controls.Add(Me.Grp_Equal)
        Me.Controls.Add(Me.Grp_Grouped)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_LedgerVoucherNew"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ledger Vouchers"
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
