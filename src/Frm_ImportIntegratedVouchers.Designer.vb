Partial Class Frm_ImportIntegratedVouchers
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ImportIntegratedVouchers))
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.grp_import = New System.Windows.Forms.GroupBox()
        Me.chk_AutoNumberVchrs = New System.Windows.Forms.CheckBox()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_Tally = New System.Windows.Forms.RadioButton()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rb_Accounting = New System.Windows.Forms.RadioButton()
        Me.rb_Inventories = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_ISOptional = New System.Windows.Forms.CheckBox()
        Me.chk_CostCentres = New System.Windows.Forms.CheckBox()
        Me.chk_BillWise = New System.Windows.Forms.CheckBox()
        Me.grp_Validate = New System.Windows.Forms.GroupBox()
        Me.txt_FileName = New System.Windows.Forms.TextBox()
        Me.lbl_fileNAme = New System.Windows.Forms.Label()
        Me.txt_folderNewWb = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForNewWB = New System.Windows.Forms.Button()
        Me.rb_NewWB = New System.Windows.Forms.RadioButton()
        Me.rb_Activeworkbook = New System.Windows.Forms.RadioButton()
        Me.chk_indexSheets = New System.Windows.Forms.CheckBox()
        Me.grp_SelectType = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chk_withTallyData = New System.Windows.Forms.CheckBox()
        Me.chk_MandatoryData = New System.Windows.Forms.CheckBox()
        Me.DGV_Display2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BeforeImport = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AfterImport = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Difference = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chk_Attendance = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.grp_import.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grp_Validate.SuspendLayout()
        Me.grp_SelectType.SuspendLayout()
        CType(Me.DGV_Display2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(5, 453)
        Me.btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(103, 38)
        Me.btn_Help.TabIndex = 40
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'grp_import
        '
        Me.grp_import.Controls.Add(Me.chk_AutoNumberVchrs)
        Me.grp_import.Controls.Add(Me.rb_XML)
        Me.grp_import.Controls.Add(Me.rb_Tally)
        Me.grp_import.Controls.Add(Me.txt_FolderPath)
        Me.grp_import.Controls.Add(Me.btn_BrowseForFolder)
        Me.grp_import.Location = New System.Drawing.Point(5, 202)
        Me.grp_import.Margin = New System.Windows.Forms.Padding(4)
        Me.grp_import.Name = "grp_import"
        Me.grp_import.Padding = New System.Windows.Forms.Padding(4)
        Me.grp_import.Size = New System.Drawing.Size(569, 140)
        Me.grp_import.TabIndex = 39
        Me.grp_import.TabStop = False
        Me.grp_import.Text = "Import To :"
        '
        'chk_AutoNumberVchrs
        '
        Me.chk_AutoNumberVchrs.AutoSize = True
        Me.chk_AutoNumberVchrs.Location = New System.Drawing.Point(181, 108)
        Me.chk_AutoNumberVchrs.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_AutoNumberVchrs.Name = "chk_AutoNumberVchrs"
        Me.chk_AutoNumberVchrs.Size = New System.Drawing.Size(167, 20)
        Me.chk_AutoNumberVchrs.TabIndex = 24
        Me.chk_AutoNumberVchrs.Text = "Auto Number Vouchers"
        Me.chk_AutoNumberVchrs.UseVisualStyleBackColor = True
        Me.chk_AutoNumberVchrs.Visible = False
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(340, 28)
        Me.rb_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_XML.Name = "rb_XML"
        Me.rb_XML.Size = New System.Drawing.Size(54, 20)
        Me.rb_XML.TabIndex = 1
        Me.rb_XML.Text = "XML"
        Me.rb_XML.UseVisualStyleBackColor = True
        '
        'rb_Tally
        '
        Me.rb_Tally.AutoSize = True
        Me.rb_Tally.Checked = True
        Me.rb_Tally.Location = New System.Drawing.Point(120, 28)
        Me.rb_Tally.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Tally.Name = "rb_Tally"
        Me.rb_Tally.Size = New System.Drawing.Size(58, 20)
        Me.rb_Tally.TabIndex = 0
        Me.rb_Tally.TabStop = True
        Me.rb_Tally.Text = "Tally"
        Me.rb_Tally.UseVisualStyleBackColor = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(52, 66)
        Me.txt_FolderPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(332, 22)
        Me.txt_FolderPath.TabIndex = 23
        Me.txt_FolderPath.Visible = False
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(401, 63)
        Me.btn_BrowseForFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(144, 28)
        Me.btn_BrowseForFolder.TabIndex = 22
        Me.btn_BrowseForFolder.Text = "Browse for Folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(475, 453)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(100, 38)
        Me.btn_Cancel.TabIndex = 37
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Ok
        '
        Me.btn_Ok.Location = New System.Drawing.Point(367, 453)
        Me.btn_Ok.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(100, 38)
        Me.btn_Ok.TabIndex = 36
        Me.btn_Ok.Text = "Ok"
        Me.btn_Ok.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.rb_Accounting)
        Me.GroupBox1.Controls.Add(Me.rb_Inventories)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 2)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(569, 59)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Function :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(35, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "STEP 1:"
        '
        'rb_Accounting
        '
        Me.rb_Accounting.AutoSize = True
        Me.rb_Accounting.Checked = True
        Me.rb_Accounting.Location = New System.Drawing.Point(181, 23)
        Me.rb_Accounting.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Accounting.Name = "rb_Accounting"
        Me.rb_Accounting.Size = New System.Drawing.Size(94, 20)
        Me.rb_Accounting.TabIndex = 7
        Me.rb_Accounting.TabStop = True
        Me.rb_Accounting.Text = "Accounting"
        Me.rb_Accounting.UseVisualStyleBackColor = True
        '
        'rb_Inventories
        '
        Me.rb_Inventories.AutoSize = True
        Me.rb_Inventories.Location = New System.Drawing.Point(340, 23)
        Me.rb_Inventories.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Inventories.Name = "rb_Inventories"
        Me.rb_Inventories.Size = New System.Drawing.Size(93, 20)
        Me.rb_Inventories.TabIndex = 8
        Me.rb_Inventories.Text = "Inventories"
        Me.rb_Inventories.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_ISOptional)
        Me.GroupBox4.Controls.Add(Me.chk_CostCentres)
        Me.GroupBox4.Controls.Add(Me.chk_BillWise)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 69)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(569, 60)
        Me.GroupBox4.TabIndex = 41
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select Modules :"
        '
        'Chk_ISOptional
        '
        Me.Chk_ISOptional.AutoSize = True
        Me.Chk_ISOptional.Location = New System.Drawing.Point(354, 23)
        Me.Chk_ISOptional.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_ISOptional.Name = "Chk_ISOptional"
        Me.Chk_ISOptional.Size = New System.Drawing.Size(94, 20)
        Me.Chk_ISOptional.TabIndex = 4
        Me.Chk_ISOptional.Text = "IS Optional"
        Me.Chk_ISOptional.UseVisualStyleBackColor = True
        Me.Chk_ISOptional.Visible = False
        '
        'chk_CostCentres
        '
        Me.chk_CostCentres.AutoSize = True
        Me.chk_CostCentres.Location = New System.Drawing.Point(77, 23)
        Me.chk_CostCentres.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_CostCentres.Name = "chk_CostCentres"
        Me.chk_CostCentres.Size = New System.Drawing.Size(105, 20)
        Me.chk_CostCentres.TabIndex = 2
        Me.chk_CostCentres.Text = "Cost Centres"
        Me.chk_CostCentres.UseVisualStyleBackColor = True
        '
        'chk_BillWise
        '
        Me.chk_BillWise.AutoSize = True
        Me.chk_BillWise.Location = New System.Drawing.Point(239, 22)
        Me.chk_BillWise.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_BillWise.Name = "chk_BillWise"
        Me.chk_BillWise.Size = New System.Drawing.Size(82, 20)
        Me.chk_BillWise.TabIndex = 3
        Me.chk_BillWise.Text = "Bill-Wise"
        Me.chk_BillWise.UseVisualStyleBackColor = True
        '
        'grp_Validate
        '
        Me.grp_Validate.Controls.Add(Me.txt_FileName)
        Me.grp_Validate.Controls.Add(Me.lbl_fileNAme)
        Me.grp_Validate.Controls.Add(Me.txt_folderNewWb)
        Me.grp_Validate.Controls.Add(Me.btn_BrowseForNewWB)
        Me.grp_Validate.Controls.Add(Me.rb_NewWB)
        Me.grp_Validate.Controls.Add(Me.rb_Activeworkbook)
        Me.grp_Validate.Location = New System.Drawing.Point(5, 262)
        Me.grp_Validate.Margin = New System.Windows.Forms.Padding(4)
        Me.grp_Validate.Name = "grp_Validate"
        Me.grp_Validate.Padding = New System.Windows.Forms.Padding(4)
        Me.grp_Validate.Size = New System.Drawing.Size(569, 112)
        Me.grp_Validate.TabIndex = 61
        Me.grp_Validate.TabStop = False
        Me.grp_Validate.Text = "Display Results In :"
        '
        'txt_FileName
        '
        Me.txt_FileName.Location = New System.Drawing.Point(129, 80)
        Me.txt_FileName.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_FileName.Name = "txt_FileName"
        Me.txt_FileName.Size = New System.Drawing.Size(255, 22)
        Me.txt_FileName.TabIndex = 15
        '
        'lbl_fileNAme
        '
        Me.lbl_fileNAme.AutoSize = True
        Me.lbl_fileNAme.Location = New System.Drawing.Point(48, 84)
        Me.lbl_fileNAme.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_fileNAme.Name = "lbl_fileNAme"
        Me.lbl_fileNAme.Size = New System.Drawing.Size(69, 16)
        Me.lbl_fileNAme.TabIndex = 14
        Me.lbl_fileNAme.Text = "Filename :"
        '
        'txt_folderNewWb
        '
        Me.txt_folderNewWb.Location = New System.Drawing.Point(52, 48)
        Me.txt_folderNewWb.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_folderNewWb.Name = "txt_folderNewWb"
        Me.txt_folderNewWb.ReadOnly = True
        Me.txt_folderNewWb.Size = New System.Drawing.Size(332, 22)
        Me.txt_folderNewWb.TabIndex = 13
        Me.txt_folderNewWb.Visible = False
        '
        'btn_BrowseForNewWB
        '
        Me.btn_BrowseForNewWB.Location = New System.Drawing.Point(401, 48)
        Me.btn_BrowseForNewWB.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_BrowseForNewWB.Name = "btn_BrowseForNewWB"
        Me.btn_BrowseForNewWB.Size = New System.Drawing.Size(144, 28)
        Me.btn_BrowseForNewWB.TabIndex = 12
        Me.btn_BrowseForNewWB.Text = "Browse for Folder "
        Me.btn_BrowseForNewWB.UseVisualStyleBackColor = True
        Me.btn_BrowseForNewWB.Visible = False
        '
        'rb_NewWB
        '
        Me.rb_NewWB.AutoSize = True
        Me.rb_NewWB.Location = New System.Drawing.Point(340, 20)
        Me.rb_NewWB.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_NewWB.Name = "rb_NewWB"
        Me.rb_NewWB.Size = New System.Drawing.Size(121, 20)
        Me.rb_NewWB.TabIndex = 1
        Me.rb_NewWB.Text = "New Workbook"
        Me.rb_NewWB.UseVisualStyleBackColor = True
        '
        'rb_Activeworkbook
        '
        Me.rb_Activeworkbook.AutoSize = True
        Me.rb_Activeworkbook.Checked = True
        Me.rb_Activeworkbook.Location = New System.Drawing.Point(120, 20)
        Me.rb_Activeworkbook.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Activeworkbook.Name = "rb_Activeworkbook"
        Me.rb_Activeworkbook.Size = New System.Drawing.Size(136, 20)
        Me.rb_Activeworkbook.TabIndex = 0
        Me.rb_Activeworkbook.TabStop = True
        Me.rb_Activeworkbook.Text = "Current Workbook"
        Me.rb_Activeworkbook.UseVisualStyleBackColor = True
        '
        'chk_indexSheets
        '
        Me.chk_indexSheets.AutoSize = True
        Me.chk_indexSheets.Location = New System.Drawing.Point(5, 389)
        Me.chk_indexSheets.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_indexSheets.Name = "chk_indexSheets"
        Me.chk_indexSheets.Size = New System.Drawing.Size(99, 20)
        Me.chk_indexSheets.TabIndex = 62
        Me.chk_indexSheets.Text = "Index Sheet"
        Me.chk_indexSheets.UseVisualStyleBackColor = True
        '
        'grp_SelectType
        '
        Me.grp_SelectType.Controls.Add(Me.Label2)
        Me.grp_SelectType.Controls.Add(Me.chk_withTallyData)
        Me.grp_SelectType.Controls.Add(Me.chk_MandatoryData)
        Me.grp_SelectType.Location = New System.Drawing.Point(5, 202)
        Me.grp_SelectType.Margin = New System.Windows.Forms.Padding(4)
        Me.grp_SelectType.Name = "grp_SelectType"
        Me.grp_SelectType.Padding = New System.Windows.Forms.Padding(4)
        Me.grp_SelectType.Size = New System.Drawing.Size(569, 53)
        Me.grp_SelectType.TabIndex = 63
        Me.grp_SelectType.TabStop = False
        Me.grp_SelectType.Text = "Select Validation Type :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(35, 25)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "STEP 2:"
        '
        'chk_withTallyData
        '
        Me.chk_withTallyData.AutoSize = True
        Me.chk_withTallyData.Location = New System.Drawing.Point(340, 23)
        Me.chk_withTallyData.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_withTallyData.Name = "chk_withTallyData"
        Me.chk_withTallyData.Size = New System.Drawing.Size(120, 20)
        Me.chk_withTallyData.TabIndex = 53
        Me.chk_withTallyData.Text = "With Tally Data"
        Me.chk_withTallyData.UseVisualStyleBackColor = True
        '
        'chk_MandatoryData
        '
        Me.chk_MandatoryData.AutoSize = True
        Me.chk_MandatoryData.Location = New System.Drawing.Point(181, 23)
        Me.chk_MandatoryData.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_MandatoryData.Name = "chk_MandatoryData"
        Me.chk_MandatoryData.Size = New System.Drawing.Size(89, 20)
        Me.chk_MandatoryData.TabIndex = 52
        Me.chk_MandatoryData.Text = "Input Data"
        Me.chk_MandatoryData.UseVisualStyleBackColor = True
        '
        'DGV_Display2
        '
        Me.DGV_Display2.AllowUserToAddRows = False
        Me.DGV_Display2.AllowUserToDeleteRows = False
        Me.DGV_Display2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn12, Me.BeforeImport, Me.AfterImport, Me.Difference})
        Me.DGV_Display2.Location = New System.Drawing.Point(524, 380)
        Me.DGV_Display2.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display2.Name = "DGV_Display2"
        Me.DGV_Display2.ReadOnly = True
        Me.DGV_Display2.RowHeadersWidth = 51
        Me.DGV_Display2.Size = New System.Drawing.Size(51, 30)
        Me.DGV_Display2.TabIndex = 64
        Me.DGV_Display2.Visible = False
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Type of Voucher"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'BeforeImport
        '
        Me.BeforeImport.HeaderText = "BeforeImport"
        Me.BeforeImport.MinimumWidth = 6
        Me.BeforeImport.Name = "BeforeImport"
        Me.BeforeImport.ReadOnly = True
        Me.BeforeImport.Width = 350
        '
        'AfterImport
        '
        Me.AfterImport.HeaderText = "AfterImport"
        Me.AfterImport.MinimumWidth = 6
        Me.AfterImport.Name = "AfterImport"
        Me.AfterImport.ReadOnly = True
        Me.AfterImport.Width = 125
        '
        'Difference
        '
        Me.Difference.HeaderText = "Difference"
        Me.Difference.MinimumWidth = 6
        Me.Difference.Name = "Difference"
        Me.Difference.ReadOnly = True
        Me.Difference.Width = 125
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(460, 382)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(55, 27)
        Me.RTxt_XML.TabIndex = 65
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chk_Attendance)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 134)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(569, 60)
        Me.GroupBox2.TabIndex = 66
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Additional Modules :"
        '
        'chk_Attendance
        '
        Me.chk_Attendance.AutoSize = True
        Me.chk_Attendance.Location = New System.Drawing.Point(255, 23)
        Me.chk_Attendance.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_Attendance.Name = "chk_Attendance"
        Me.chk_Attendance.Size = New System.Drawing.Size(97, 20)
        Me.chk_Attendance.TabIndex = 3
        Me.chk_Attendance.Text = "Attendance"
        Me.chk_Attendance.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(116, 453)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 38)
        Me.Button1.TabIndex = 67
        Me.Button1.Text = "Quick Tip"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Frm_ImportIntegratedVouchers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(581, 495)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.RTxt_XML)
        Me.Controls.Add(Me.DGV_Display2)
        Me.Controls.Add(Me.chk_indexSheets)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Ok)
        Me.Controls.Add(Me.grp_SelectType)
        Me.Controls.Add(Me.grp_Validate)
        Me.Controls.Add(Me.grp_import)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_ImportIntegratedVouchers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import2Tally - Module"
        Me.grp_import.ResumeLayout(False)
        Me.grp_import.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grp_Validate.ResumeLayout(False)
        Me.grp_Validate.PerformLayout()
        Me.grp_SelectType.ResumeLayout(False)
        Me.grp_SelectType.PerformLayout()
        CType(Me.DGV_Display2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_Help As Button
    Friend WithEvents grp_import As GroupBox
    Friend WithEvents rb_XML As RadioButton
    Friend WithEvents rb_Tally As RadioButton
    Friend WithEvents txt_FolderPath As TextBox
    Friend WithEvents btn_BrowseForFolder As Button
    Friend WithEvents btn_Cancel As Button
    Friend WithEvents btn_Ok As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rb_Accounting As RadioButton
    Friend WithEvents rb_Inventories As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
End Class
