Partial Class Frm_ConfigureAndCreate
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ConfigureAndCreate))
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Tab_CombineColumns = New System.Windows.Forms.TabPage()
        Me.grp_CombineColumnNames = New System.Windows.Forms.GroupBox()
        Me.chk_SelectAllCombineColumns = New System.Windows.Forms.CheckBox()
        Me.chk_DeleteCombinedColumns = New System.Windows.Forms.CheckBox()
        Me.dgv_combineColumns = New System.Windows.Forms.DataGridView()
        Me.ColumnNames = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Delimiter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OtherDelim = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txt_others = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cb_CombineWith = New System.Windows.Forms.ComboBox()
        Me.btn_CombineColumnsNew = New System.Windows.Forms.Button()
        Me.txt_ColumnName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkl_selectColumnstoCombine = New System.Windows.Forms.CheckedListBox()
        Me.Tab_TotalMultipleColumns = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.grp_TotalColumns = New System.Windows.Forms.GroupBox()
        Me.dgv_TotalMultipleColumns = New System.Windows.Forms.DataGridView()
        Me.ColNamesTotalMultipleCols = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewColNameMultipleCols = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chk_DeleteColumnAddedColumns = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_TotalColName = New System.Windows.Forms.TextBox()
        Me.btn_NextColumnToAdd = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkl_TotalColumns = New System.Windows.Forms.CheckedListBox()
        Me.Tab_TotalMultipleRows = New System.Windows.Forms.TabPage()
        Me.grp_TotalMultipleRows = New System.Windows.Forms.GroupBox()
        Me.chkl_DeleteColumnAddedRows = New System.Windows.Forms.CheckBox()
        Me.dgv_TotalMultipleRows = New System.Windows.Forms.DataGridView()
        Me.NewColumnName1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnName1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChklIndex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkl_ColumnsToBeAdded = New System.Windows.Forms.CheckedListBox()
        Me.cb_SumRowsBasedOn = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Tab_RenameColumns = New System.Windows.Forms.TabPage()
        Me.grp_RenameColumns = New System.Windows.Forms.GroupBox()
        Me.dgv_renameColumns = New System.Windows.Forms.DataGridView()
        Me.RenameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chkl_rowIndex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkl_RenameColumns = New System.Windows.Forms.CheckedListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Tab_DeleteColumns = New System.Windows.Forms.TabPage()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkl_DeleteSelectedColumns = New System.Windows.Forms.CheckedListBox()
        Me.Tab_FixDate = New System.Windows.Forms.TabPage()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.chkl_DateColumnsToBeFixed = New System.Windows.Forms.CheckedListBox()
        Me.chk_CombineColumns = New System.Windows.Forms.CheckBox()
        Me.chk_RenameColumns = New System.Windows.Forms.CheckBox()
        Me.chk_TotalMultipleColumns = New System.Windows.Forms.CheckBox()
        Me.chk_TotalMutipleRows = New System.Windows.Forms.CheckBox()
        Me.chk_DeleteSelectedColumns = New System.Windows.Forms.CheckBox()
        Me.chk_RemoveColumnsWithBlankRows = New System.Windows.Forms.CheckBox()
        Me.chk_RemoveBlanRowsWithNoVAlues = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chk_FixDateWithCorrectFormat = New System.Windows.Forms.CheckBox()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.btn_SaveConfiguration = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.txt_SettingsType = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cb_settingsType = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.Tab_CombineColumns.SuspendLayout()
        Me.grp_CombineColumnNames.SuspendLayout()
        CType(Me.dgv_combineColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_TotalMultipleColumns.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grp_TotalColumns.SuspendLayout()
        CType(Me.dgv_TotalMultipleColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_TotalMultipleRows.SuspendLayout()
        Me.grp_TotalMultipleRows.SuspendLayout()
        CType(Me.dgv_TotalMultipleRows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_RenameColumns.SuspendLayout()
        Me.grp_RenameColumns.SuspendLayout()
        CType(Me.dgv_renameColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_DeleteColumns.SuspendLayout()
        Me.Tab_FixDate.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Tab_CombineColumns)
        Me.TabControl1.Controls.Add(Me.Tab_TotalMultipleColumns)
        Me.TabControl1.Controls.Add(Me.Tab_TotalMultipleRows)
        Me.TabControl1.Controls.Add(Me.Tab_RenameColumns)
        Me.TabControl1.Controls.Add(Me.Tab_DeleteColumns)
        Me.TabControl1.Controls.Add(Me.Tab_FixDate)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1.0!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 25
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 146)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(609, 318)
        Me.TabControl1.TabIndex = 4
        '
        'Tab_CombineColumns
        '
        Me.Tab_CombineColumns.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_CombineColumns.Controls.Add(Me.grp_CombineColumnNames)
        Me.Tab_CombineColumns.Location = New System.Drawing.Point(4, 27)
        Me.Tab_CombineColumns.Name = "Tab_CombineColumns"
        Me.Tab_CombineColumns.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_CombineColumns.Size = New System.Drawing.Size(601, 287)
        Me.Tab_CombineColumns.TabIndex = 0
        Me.Tab_CombineColumns.Text = "Combine Columns"
        '
        'grp_CombineColumnNames
        '
        Me.grp_CombineColumnNames.Controls.Add(Me.chk_SelectAllCombineColumns)
        Me.grp_CombineColumnNames.Controls.Add(Me.chk_DeleteCombinedColumns)
        Me.grp_CombineColumnNames.Controls.Add(Me.dgv_combineColumns)
        Me.grp_CombineColumnNames.Controls.Add(Me.txt_others)
        Me.grp_CombineColumnNames.Controls.Add(Me.Label3)
        Me.grp_CombineColumnNames.Controls.Add(Me.cb_CombineWith)
        Me.grp_CombineColumnNames.Controls.Add(Me.btn_CombineColumnsNew)
        Me.grp_CombineColumnNames.Controls.Add(Me.txt_ColumnName)
        Me.grp_CombineColumnNames.Controls.Add(Me.Label2)
        Me.grp_CombineColumnNames.Controls.Add(Me.Label1)
        Me.grp_CombineColumnNames.Controls.Add(Me.chkl_selectColumnstoCombine)
        Me.grp_CombineColumnNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_CombineColumnNames.Location = New System.Drawing.Point(3, 3)
        Me.grp_CombineColumnNames.Name = "grp_CombineColumnNames"
        Me.grp_CombineColumnNames.Size = New System.Drawing.Size(595, 281)
        Me.grp_CombineColumnNames.TabIndex = 4
        Me.grp_CombineColumnNames.TabStop = False
        Me.grp_CombineColumnNames.Text = "Combine Column Names:"
        '
        'chk_SelectAllCombineColumns
        '
        Me.chk_SelectAllCombineColumns.AutoSize = True
        Me.chk_SelectAllCombineColumns.Location = New System.Drawing.Point(26, 248)
        Me.chk_SelectAllCombineColumns.Name = "chk_SelectAllCombineColumns"
        Me.chk_SelectAllCombineColumns.Size = New System.Drawing.Size(70, 17)
        Me.chk_SelectAllCombineColumns.TabIndex = 10
        Me.chk_SelectAllCombineColumns.Text = "Select All"
        Me.chk_SelectAllCombineColumns.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SelectAllCombineColumns.UseVisualStyleBackColor = True
        '
        'chk_DeleteCombinedColumns
        '
        Me.chk_DeleteCombinedColumns.AutoSize = True
        Me.chk_DeleteCombinedColumns.Location = New System.Drawing.Point(381, 170)
        Me.chk_DeleteCombinedColumns.Name = "chk_DeleteCombinedColumns"
        Me.chk_DeleteCombinedColumns.Size = New System.Drawing.Size(149, 17)
        Me.chk_DeleteCombinedColumns.TabIndex = 9
        Me.chk_DeleteCombinedColumns.Text = "Delete Columns combined"
        Me.chk_DeleteCombinedColumns.UseVisualStyleBackColor = True
        '
        'dgv_combineColumns
        '
        Me.dgv_combineColumns.AllowUserToAddRows = False
        Me.dgv_combineColumns.AllowUserToDeleteRows = False
        Me.dgv_combineColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_combineColumns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnNames, Me.Delimiter, Me.NewColumnName, Me.OtherDelim})
        Me.dgv_combineColumns.Location = New System.Drawing.Point(351, 207)
        Me.dgv_combineColumns.Name = "dgv_combineColumns"
        Me.dgv_combineColumns.ReadOnly = True
        Me.dgv_combineColumns.Size = New System.Drawing.Size(45, 35)
        Me.dgv_combineColumns.TabIndex = 8
        Me.dgv_combineColumns.Visible = False
        '
        'ColumnNames
        '
        Me.ColumnNames.HeaderText = "ColumnNames"
        Me.ColumnNames.Name = "ColumnNames"
        Me.ColumnNames.ReadOnly = True
        '
        'Delimiter
        '
        Me.Delimiter.HeaderText = "Delimiter"
        Me.Delimiter.Name = "Delimiter"
        Me.Delimiter.ReadOnly = True
        '
        'NewColumnName
        '
        Me.NewColumnName.HeaderText = "NewColumnName"
        Me.NewColumnName.Name = "NewColumnName"
        Me.NewColumnName.ReadOnly = True
        '
        'OtherDelim
        '
        Me.OtherDelim.HeaderText = "OtherDelim"
        Me.OtherDelim.Name = "OtherDelim"
        Me.OtherDelim.ReadOnly = True
        '
        'txt_others
        '
        Me.txt_others.Location = New System.Drawing.Point(381, 70)
        Me.txt_others.Name = "txt_others"
        Me.txt_others.Size = New System.Drawing.Size(121, 20)
        Me.txt_others.TabIndex = 7
        Me.txt_others.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(281, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Column  Delimiter :"
        '
        'cb_CombineWith
        '
        Me.cb_CombineWith.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CombineWith.FormattingEnabled = True
        Me.cb_CombineWith.Items.AddRange(New Object() {"None", "Space", "-", ",", "/", "\", ";", ":", "Others"})
        Me.cb_CombineWith.Location = New System.Drawing.Point(381, 43)
        Me.cb_CombineWith.Name = "cb_CombineWith"
        Me.cb_CombineWith.Size = New System.Drawing.Size(121, 21)
        Me.cb_CombineWith.TabIndex = 5
        '
        'btn_CombineColumnsNew
        '
        Me.btn_CombineColumnsNew.Location = New System.Drawing.Point(454, 242)
        Me.btn_CombineColumnsNew.Name = "btn_CombineColumnsNew"
        Me.btn_CombineColumnsNew.Size = New System.Drawing.Size(92, 23)
        Me.btn_CombineColumnsNew.TabIndex = 4
        Me.btn_CombineColumnsNew.Text = "Next Column"
        Me.btn_CombineColumnsNew.UseVisualStyleBackColor = True
        '
        'txt_ColumnName
        '
        Me.txt_ColumnName.Location = New System.Drawing.Point(381, 125)
        Me.txt_ColumnName.Name = "txt_ColumnName"
        Me.txt_ColumnName.Size = New System.Drawing.Size(165, 20)
        Me.txt_ColumnName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(268, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "New Column Name :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select Columns to combine:"
        '
        'chkl_selectColumnstoCombine
        '
        Me.chkl_selectColumnstoCombine.CheckOnClick = True
        Me.chkl_selectColumnstoCombine.FormattingEnabled = True
        Me.chkl_selectColumnstoCombine.Location = New System.Drawing.Point(26, 43)
        Me.chkl_selectColumnstoCombine.Name = "chkl_selectColumnstoCombine"
        Me.chkl_selectColumnstoCombine.Size = New System.Drawing.Size(215, 199)
        Me.chkl_selectColumnstoCombine.TabIndex = 0
        '
        'Tab_TotalMultipleColumns
        '
        Me.Tab_TotalMultipleColumns.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_TotalMultipleColumns.Controls.Add(Me.Panel2)
        Me.Tab_TotalMultipleColumns.Location = New System.Drawing.Point(4, 27)
        Me.Tab_TotalMultipleColumns.Name = "Tab_TotalMultipleColumns"
        Me.Tab_TotalMultipleColumns.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_TotalMultipleColumns.Size = New System.Drawing.Size(601, 287)
        Me.Tab_TotalMultipleColumns.TabIndex = 2
        Me.Tab_TotalMultipleColumns.Text = "Total Multiple Columns"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.grp_TotalColumns)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(595, 281)
        Me.Panel2.TabIndex = 0
        '
        'grp_TotalColumns
        '
        Me.grp_TotalColumns.Controls.Add(Me.dgv_TotalMultipleColumns)
        Me.grp_TotalColumns.Controls.Add(Me.chk_DeleteColumnAddedColumns)
        Me.grp_TotalColumns.Controls.Add(Me.Label8)
        Me.grp_TotalColumns.Controls.Add(Me.txt_TotalColName)
        Me.grp_TotalColumns.Controls.Add(Me.btn_NextColumnToAdd)
        Me.grp_TotalColumns.Controls.Add(Me.Label6)
        Me.grp_TotalColumns.Controls.Add(Me.chkl_TotalColumns)
        Me.grp_TotalColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_TotalColumns.Location = New System.Drawing.Point(0, 0)
        Me.grp_TotalColumns.Name = "grp_TotalColumns"
        Me.grp_TotalColumns.Size = New System.Drawing.Size(595, 281)
        Me.grp_TotalColumns.TabIndex = 6
        Me.grp_TotalColumns.TabStop = False
        Me.grp_TotalColumns.Text = "Total Multiple Columns :"
        '
        'dgv_TotalMultipleColumns
        '
        Me.dgv_TotalMultipleColumns.AllowUserToAddRows = False
        Me.dgv_TotalMultipleColumns.AllowUserToDeleteRows = False
        Me.dgv_TotalMultipleColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_TotalMultipleColumns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColNamesTotalMultipleCols, Me.NewColNameMultipleCols})
        Me.dgv_TotalMultipleColumns.Location = New System.Drawing.Point(515, 19)
        Me.dgv_TotalMultipleColumns.Name = "dgv_TotalMultipleColumns"
        Me.dgv_TotalMultipleColumns.ReadOnly = True
        Me.dgv_TotalMultipleColumns.Size = New System.Drawing.Size(34, 30)
        Me.dgv_TotalMultipleColumns.TabIndex = 11
        Me.dgv_TotalMultipleColumns.Visible = False
        '
        'ColNamesTotalMultipleCols
        '
        Me.ColNamesTotalMultipleCols.HeaderText = "ColumnNames"
        Me.ColNamesTotalMultipleCols.Name = "ColNamesTotalMultipleCols"
        Me.ColNamesTotalMultipleCols.ReadOnly = True
        '
        'NewColNameMultipleCols
        '
        Me.NewColNameMultipleCols.HeaderText = "NewColumnName"
        Me.NewColNameMultipleCols.Name = "NewColNameMultipleCols"
        Me.NewColNameMultipleCols.ReadOnly = True
        '
        'chk_DeleteColumnAddedColumns
        '
        Me.chk_DeleteColumnAddedColumns.AutoSize = True
        Me.chk_DeleteColumnAddedColumns.Location = New System.Drawing.Point(344, 142)
        Me.chk_DeleteColumnAddedColumns.Name = "chk_DeleteColumnAddedColumns"
        Me.chk_DeleteColumnAddedColumns.Size = New System.Drawing.Size(134, 17)
        Me.chk_DeleteColumnAddedColumns.TabIndex = 10
        Me.chk_DeleteColumnAddedColumns.Text = "Delete Columns Added"
        Me.chk_DeleteColumnAddedColumns.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(259, 117)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(79, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Column Name :"
        '
        'txt_TotalColName
        '
        Me.txt_TotalColName.Location = New System.Drawing.Point(344, 114)
        Me.txt_TotalColName.Name = "txt_TotalColName"
        Me.txt_TotalColName.Size = New System.Drawing.Size(174, 20)
        Me.txt_TotalColName.TabIndex = 7
        '
        'btn_NextColumnToAdd
        '
        Me.btn_NextColumnToAdd.Location = New System.Drawing.Point(453, 252)
        Me.btn_NextColumnToAdd.Name = "btn_NextColumnToAdd"
        Me.btn_NextColumnToAdd.Size = New System.Drawing.Size(105, 23)
        Me.btn_NextColumnToAdd.TabIndex = 6
        Me.btn_NextColumnToAdd.Text = "Next Column"
        Me.btn_NextColumnToAdd.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(31, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(125, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Select Columns to Total :"
        '
        'chkl_TotalColumns
        '
        Me.chkl_TotalColumns.CheckOnClick = True
        Me.chkl_TotalColumns.FormattingEnabled = True
        Me.chkl_TotalColumns.Location = New System.Drawing.Point(34, 54)
        Me.chkl_TotalColumns.Name = "chkl_TotalColumns"
        Me.chkl_TotalColumns.Size = New System.Drawing.Size(208, 169)
        Me.chkl_TotalColumns.TabIndex = 0
        '
        'Tab_TotalMultipleRows
        '
        Me.Tab_TotalMultipleRows.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_TotalMultipleRows.Controls.Add(Me.grp_TotalMultipleRows)
        Me.Tab_TotalMultipleRows.Location = New System.Drawing.Point(4, 27)
        Me.Tab_TotalMultipleRows.Name = "Tab_TotalMultipleRows"
        Me.Tab_TotalMultipleRows.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_TotalMultipleRows.Size = New System.Drawing.Size(601, 287)
        Me.Tab_TotalMultipleRows.TabIndex = 3
        Me.Tab_TotalMultipleRows.Text = "Total Multiple Rows"
        '
        'grp_TotalMultipleRows
        '
        Me.grp_TotalMultipleRows.Controls.Add(Me.chkl_DeleteColumnAddedRows)
        Me.grp_TotalMultipleRows.Controls.Add(Me.dgv_TotalMultipleRows)
        Me.grp_TotalMultipleRows.Controls.Add(Me.Label11)
        Me.grp_TotalMultipleRows.Controls.Add(Me.Label10)
        Me.grp_TotalMultipleRows.Controls.Add(Me.chkl_ColumnsToBeAdded)
        Me.grp_TotalMultipleRows.Controls.Add(Me.cb_SumRowsBasedOn)
        Me.grp_TotalMultipleRows.Controls.Add(Me.Label9)
        Me.grp_TotalMultipleRows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_TotalMultipleRows.Location = New System.Drawing.Point(3, 3)
        Me.grp_TotalMultipleRows.Name = "grp_TotalMultipleRows"
        Me.grp_TotalMultipleRows.Size = New System.Drawing.Size(595, 281)
        Me.grp_TotalMultipleRows.TabIndex = 7
        Me.grp_TotalMultipleRows.TabStop = False
        Me.grp_TotalMultipleRows.Text = "Total Multiple Rows for Selected Columns :"
        '
        'chkl_DeleteColumnAddedRows
        '
        Me.chkl_DeleteColumnAddedRows.AutoSize = True
        Me.chkl_DeleteColumnAddedRows.Location = New System.Drawing.Point(209, 257)
        Me.chkl_DeleteColumnAddedRows.Name = "chkl_DeleteColumnAddedRows"
        Me.chkl_DeleteColumnAddedRows.Size = New System.Drawing.Size(134, 17)
        Me.chkl_DeleteColumnAddedRows.TabIndex = 11
        Me.chkl_DeleteColumnAddedRows.Text = "Delete Columns Added"
        Me.chkl_DeleteColumnAddedRows.UseVisualStyleBackColor = True
        '
        'dgv_TotalMultipleRows
        '
        Me.dgv_TotalMultipleRows.AllowUserToAddRows = False
        Me.dgv_TotalMultipleRows.AllowUserToDeleteRows = False
        Me.dgv_TotalMultipleRows.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_TotalMultipleRows.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgv_TotalMultipleRows.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_TotalMultipleRows.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NewColumnName1, Me.ColumnName1, Me.ChklIndex})
        Me.dgv_TotalMultipleRows.Location = New System.Drawing.Point(304, 67)
        Me.dgv_TotalMultipleRows.Name = "dgv_TotalMultipleRows"
        Me.dgv_TotalMultipleRows.Size = New System.Drawing.Size(217, 182)
        Me.dgv_TotalMultipleRows.TabIndex = 6
        '
        'NewColumnName1
        '
        Me.NewColumnName1.HeaderText = "NewColumnName"
        Me.NewColumnName1.Name = "NewColumnName1"
        '
        'ColumnName1
        '
        Me.ColumnName1.HeaderText = "ColumnName"
        Me.ColumnName1.Name = "ColumnName1"
        Me.ColumnName1.Visible = False
        '
        'ChklIndex
        '
        Me.ChklIndex.HeaderText = "ChklIndex"
        Me.ChklIndex.Name = "ChklIndex"
        Me.ChklIndex.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(301, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(127, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Enter new column name :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(29, 45)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Select the columns to be Added :"
        '
        'chkl_ColumnsToBeAdded
        '
        Me.chkl_ColumnsToBeAdded.FormattingEnabled = True
        Me.chkl_ColumnsToBeAdded.Location = New System.Drawing.Point(31, 67)
        Me.chkl_ColumnsToBeAdded.Name = "chkl_ColumnsToBeAdded"
        Me.chkl_ColumnsToBeAdded.Size = New System.Drawing.Size(215, 184)
        Me.chkl_ColumnsToBeAdded.TabIndex = 2
        '
        'cb_SumRowsBasedOn
        '
        Me.cb_SumRowsBasedOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SumRowsBasedOn.FormattingEnabled = True
        Me.cb_SumRowsBasedOn.Location = New System.Drawing.Point(199, 19)
        Me.cb_SumRowsBasedOn.Name = "cb_SumRowsBasedOn"
        Me.cb_SumRowsBasedOn.Size = New System.Drawing.Size(180, 21)
        Me.cb_SumRowsBasedOn.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(87, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Sum rows based on :"
        '
        'Tab_RenameColumns
        '
        Me.Tab_RenameColumns.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_RenameColumns.Controls.Add(Me.grp_RenameColumns)
        Me.Tab_RenameColumns.Location = New System.Drawing.Point(4, 27)
        Me.Tab_RenameColumns.Name = "Tab_RenameColumns"
        Me.Tab_RenameColumns.Size = New System.Drawing.Size(601, 287)
        Me.Tab_RenameColumns.TabIndex = 4
        Me.Tab_RenameColumns.Text = "Rename Columns"
        '
        'grp_RenameColumns
        '
        Me.grp_RenameColumns.Controls.Add(Me.dgv_renameColumns)
        Me.grp_RenameColumns.Controls.Add(Me.chkl_RenameColumns)
        Me.grp_RenameColumns.Controls.Add(Me.Label5)
        Me.grp_RenameColumns.Controls.Add(Me.Label4)
        Me.grp_RenameColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_RenameColumns.Location = New System.Drawing.Point(0, 0)
        Me.grp_RenameColumns.Name = "grp_RenameColumns"
        Me.grp_RenameColumns.Size = New System.Drawing.Size(601, 287)
        Me.grp_RenameColumns.TabIndex = 5
        Me.grp_RenameColumns.TabStop = False
        Me.grp_RenameColumns.Text = "Rename Columns :"
        '
        'dgv_renameColumns
        '
        Me.dgv_renameColumns.AllowUserToAddRows = False
        Me.dgv_renameColumns.AllowUserToDeleteRows = False
        Me.dgv_renameColumns.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_renameColumns.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgv_renameColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_renameColumns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RenameColumn, Me.Chkl_rowIndex, Me.ColumnName})
        Me.dgv_renameColumns.Location = New System.Drawing.Point(283, 54)
        Me.dgv_renameColumns.Name = "dgv_renameColumns"
        Me.dgv_renameColumns.Size = New System.Drawing.Size(240, 169)
        Me.dgv_renameColumns.TabIndex = 3
        '
        'RenameColumn
        '
        Me.RenameColumn.HeaderText = "Rename Column"
        Me.RenameColumn.Name = "RenameColumn"
        '
        'Chkl_rowIndex
        '
        Me.Chkl_rowIndex.HeaderText = "Chkl_rowIndex"
        Me.Chkl_rowIndex.Name = "Chkl_rowIndex"
        Me.Chkl_rowIndex.Visible = False
        '
        'ColumnName
        '
        Me.ColumnName.HeaderText = "ColumnName"
        Me.ColumnName.Name = "ColumnName"
        Me.ColumnName.Visible = False
        '
        'chkl_RenameColumns
        '
        Me.chkl_RenameColumns.CheckOnClick = True
        Me.chkl_RenameColumns.FormattingEnabled = True
        Me.chkl_RenameColumns.Location = New System.Drawing.Point(28, 54)
        Me.chkl_RenameColumns.Name = "chkl_RenameColumns"
        Me.chkl_RenameColumns.Size = New System.Drawing.Size(207, 169)
        Me.chkl_RenameColumns.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(286, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Rename as :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(141, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select Columns to Rename :"
        '
        'Tab_DeleteColumns
        '
        Me.Tab_DeleteColumns.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_DeleteColumns.Controls.Add(Me.Label12)
        Me.Tab_DeleteColumns.Controls.Add(Me.chkl_DeleteSelectedColumns)
        Me.Tab_DeleteColumns.Location = New System.Drawing.Point(4, 27)
        Me.Tab_DeleteColumns.Name = "Tab_DeleteColumns"
        Me.Tab_DeleteColumns.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_DeleteColumns.Size = New System.Drawing.Size(601, 287)
        Me.Tab_DeleteColumns.TabIndex = 5
        Me.Tab_DeleteColumns.Text = "Delete Columns"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(199, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(153, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Select Columns to be Deleted :"
        '
        'chkl_DeleteSelectedColumns
        '
        Me.chkl_DeleteSelectedColumns.FormattingEnabled = True
        Me.chkl_DeleteSelectedColumns.Location = New System.Drawing.Point(175, 56)
        Me.chkl_DeleteSelectedColumns.Name = "chkl_DeleteSelectedColumns"
        Me.chkl_DeleteSelectedColumns.Size = New System.Drawing.Size(215, 184)
        Me.chkl_DeleteSelectedColumns.TabIndex = 3
        '
        'Tab_FixDate
        '
        Me.Tab_FixDate.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_FixDate.Controls.Add(Me.Label13)
        Me.Tab_FixDate.Controls.Add(Me.chkl_DateColumnsToBeFixed)
        Me.Tab_FixDate.Location = New System.Drawing.Point(4, 27)
        Me.Tab_FixDate.Name = "Tab_FixDate"
        Me.Tab_FixDate.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_FixDate.Size = New System.Drawing.Size(601, 287)
        Me.Tab_FixDate.TabIndex = 6
        Me.Tab_FixDate.Text = "Fix Date"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(178, 34)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(204, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Select Date columns to be Fixed (format) :"
        '
        'chkl_DateColumnsToBeFixed
        '
        Me.chkl_DateColumnsToBeFixed.FormattingEnabled = True
        Me.chkl_DateColumnsToBeFixed.Location = New System.Drawing.Point(173, 67)
        Me.chkl_DateColumnsToBeFixed.Name = "chkl_DateColumnsToBeFixed"
        Me.chkl_DateColumnsToBeFixed.Size = New System.Drawing.Size(215, 184)
        Me.chkl_DateColumnsToBeFixed.TabIndex = 5
        '
        'chk_CombineColumns
        '
        Me.chk_CombineColumns.AutoSize = True
        Me.chk_CombineColumns.Location = New System.Drawing.Point(57, 19)
        Me.chk_CombineColumns.Name = "chk_CombineColumns"
        Me.chk_CombineColumns.Size = New System.Drawing.Size(110, 17)
        Me.chk_CombineColumns.TabIndex = 5
        Me.chk_CombineColumns.Text = "Combine Columns"
        Me.chk_CombineColumns.UseVisualStyleBackColor = True
        '
        'chk_RenameColumns
        '
        Me.chk_RenameColumns.AutoSize = True
        Me.chk_RenameColumns.Location = New System.Drawing.Point(57, 86)
        Me.chk_RenameColumns.Name = "chk_RenameColumns"
        Me.chk_RenameColumns.Size = New System.Drawing.Size(109, 17)
        Me.chk_RenameColumns.TabIndex = 6
        Me.chk_RenameColumns.Text = "Rename Columns"
        Me.chk_RenameColumns.UseVisualStyleBackColor = True
        '
        'chk_TotalMultipleColumns
        '
        Me.chk_TotalMultipleColumns.AutoSize = True
        Me.chk_TotalMultipleColumns.Location = New System.Drawing.Point(57, 42)
        Me.chk_TotalMultipleColumns.Name = "chk_TotalMultipleColumns"
        Me.chk_TotalMultipleColumns.Size = New System.Drawing.Size(132, 17)
        Me.chk_TotalMultipleColumns.TabIndex = 7
        Me.chk_TotalMultipleColumns.Text = "Total Multiple Columns"
        Me.chk_TotalMultipleColumns.UseVisualStyleBackColor = True
        '
        'chk_TotalMutipleRows
        '
        Me.chk_TotalMutipleRows.AutoSize = True
        Me.chk_TotalMutipleRows.Location = New System.Drawing.Point(57, 63)
        Me.chk_TotalMutipleRows.Name = "chk_TotalMutipleRows"
        Me.chk_TotalMutipleRows.Size = New System.Drawing.Size(119, 17)
        Me.chk_TotalMutipleRows.TabIndex = 8
        Me.chk_TotalMutipleRows.Text = "Total Multiple Rows"
        Me.chk_TotalMutipleRows.UseVisualStyleBackColor = True
        '
        'chk_DeleteSelectedColumns
        '
        Me.chk_DeleteSelectedColumns.AutoSize = True
        Me.chk_DeleteSelectedColumns.Location = New System.Drawing.Point(254, 19)
        Me.chk_DeleteSelectedColumns.Name = "chk_DeleteSelectedColumns"
        Me.chk_DeleteSelectedColumns.Size = New System.Drawing.Size(145, 17)
        Me.chk_DeleteSelectedColumns.TabIndex = 9
        Me.chk_DeleteSelectedColumns.Text = "Delete Selected Columns"
        Me.chk_DeleteSelectedColumns.UseVisualStyleBackColor = True
        '
        'chk_RemoveColumnsWithBlankRows
        '
        Me.chk_RemoveColumnsWithBlankRows.AutoSize = True
        Me.chk_RemoveColumnsWithBlankRows.Location = New System.Drawing.Point(254, 86)
        Me.chk_RemoveColumnsWithBlankRows.Name = "chk_RemoveColumnsWithBlankRows"
        Me.chk_RemoveColumnsWithBlankRows.Size = New System.Drawing.Size(173, 17)
        Me.chk_RemoveColumnsWithBlankRows.TabIndex = 10
        Me.chk_RemoveColumnsWithBlankRows.Text = "Remove Blank/Empty Columns"
        Me.chk_RemoveColumnsWithBlankRows.UseVisualStyleBackColor = True
        '
        'chk_RemoveBlanRowsWithNoVAlues
        '
        Me.chk_RemoveBlanRowsWithNoVAlues.AutoSize = True
        Me.chk_RemoveBlanRowsWithNoVAlues.Location = New System.Drawing.Point(254, 65)
        Me.chk_RemoveBlanRowsWithNoVAlues.Name = "chk_RemoveBlanRowsWithNoVAlues"
        Me.chk_RemoveBlanRowsWithNoVAlues.Size = New System.Drawing.Size(160, 17)
        Me.chk_RemoveBlanRowsWithNoVAlues.TabIndex = 11
        Me.chk_RemoveBlanRowsWithNoVAlues.Text = "Remove Blank/Empty Rows"
        Me.chk_RemoveBlanRowsWithNoVAlues.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chk_FixDateWithCorrectFormat)
        Me.GroupBox1.Controls.Add(Me.chk_RemoveBlanRowsWithNoVAlues)
        Me.GroupBox1.Controls.Add(Me.chk_DeleteSelectedColumns)
        Me.GroupBox1.Controls.Add(Me.chk_RemoveColumnsWithBlankRows)
        Me.GroupBox1.Controls.Add(Me.chk_CombineColumns)
        Me.GroupBox1.Controls.Add(Me.chk_RenameColumns)
        Me.GroupBox1.Controls.Add(Me.chk_TotalMutipleRows)
        Me.GroupBox1.Controls.Add(Me.chk_TotalMultipleColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 109)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Type of Settings :"
        '
        'chk_FixDateWithCorrectFormat
        '
        Me.chk_FixDateWithCorrectFormat.AutoSize = True
        Me.chk_FixDateWithCorrectFormat.Location = New System.Drawing.Point(254, 42)
        Me.chk_FixDateWithCorrectFormat.Name = "chk_FixDateWithCorrectFormat"
        Me.chk_FixDateWithCorrectFormat.Size = New System.Drawing.Size(192, 17)
        Me.chk_FixDateWithCorrectFormat.TabIndex = 12
        Me.chk_FixDateWithCorrectFormat.Text = "Fix Date column with correct format"
        Me.chk_FixDateWithCorrectFormat.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(533, 471)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 29)
        Me.btn_Cancel.TabIndex = 5
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(452, 471)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 29)
        Me.Btn_Ok.TabIndex = 6
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'btn_SaveConfiguration
        '
        Me.btn_SaveConfiguration.Location = New System.Drawing.Point(335, 471)
        Me.btn_SaveConfiguration.Name = "btn_SaveConfiguration"
        Me.btn_SaveConfiguration.Size = New System.Drawing.Size(111, 29)
        Me.btn_SaveConfiguration.TabIndex = 7
        Me.btn_SaveConfiguration.Text = "Save Configuration"
        Me.btn_SaveConfiguration.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(7, 471)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 29)
        Me.Button5.TabIndex = 8
        Me.Button5.Text = "Help"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'txt_SettingsType
        '
        Me.txt_SettingsType.Location = New System.Drawing.Point(124, 7)
        Me.txt_SettingsType.Name = "txt_SettingsType"
        Me.txt_SettingsType.Size = New System.Drawing.Size(175, 20)
        Me.txt_SettingsType.TabIndex = 9
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(106, 13)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "Enter Settings Type :"
        '
        'cb_settingsType
        '
        Me.cb_settingsType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_settingsType.FormattingEnabled = True
        Me.cb_settingsType.Location = New System.Drawing.Point(428, 7)
        Me.cb_settingsType.Name = "cb_settingsType"
        Me.cb_settingsType.Size = New System.Drawing.Size(179, 21)
        Me.cb_settingsType.TabIndex = 11
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(311, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(111, 13)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "Select Settings Type :"
        '
        'Frm_ConfigureAndCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 505)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.cb_settingsType)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txt_SettingsType)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.btn_SaveConfiguration)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ConfigureAndCreate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configure & Create"
        Me.TabControl1.ResumeLayout(False)
        Me.Tab_CombineColumns.ResumeLayout(False)
        Me.grp_CombineColumnNames.ResumeLayout(False)
        Me.grp_CombineColumnNames.PerformLayout()
        CType(Me.dgv_combineColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_TotalMultipleColumns.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.grp_TotalColumns.ResumeLayout(False)
        Me.grp_TotalColumns.PerformLayout()
        CType(Me.dgv_TotalMultipleColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_TotalMultipleRows.ResumeLayout(False)
        Me.grp_TotalMultipleRows.ResumeLayout(False)
        Me.grp_TotalMultipleRows.PerformLayout()
        CType(Me.dgv_TotalMultipleRows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_RenameColumns.ResumeLayout(False)
        Me.grp_RenameColumns.ResumeLayout(False)
        Me.grp_RenameColumns.PerformLayout()
        CType(Me.dgv_renameColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_DeleteColumns.ResumeLayout(False)
        Me.Tab_DeleteColumns.PerformLayout()
        Me.Tab_FixDate.ResumeLayout(False)
        Me.Tab_FixDate.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
