Partial Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_importIntegratedMasters))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.rb_Accounting = New System.Windows.Forms.RadioButton()
        Me.chkl_Masters = New System.Windows.Forms.CheckedListBox()
        Me.rb_Inventories = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chk_Attendance = New System.Windows.Forms.CheckBox()
        Me.chk_AllModuleMasters = New System.Windows.Forms.CheckBox()
        Me.chkl_ModulesMasters = New System.Windows.Forms.CheckedListBox()
        Me.chk_CostCentres = New System.Windows.Forms.CheckBox()
        Me.chk_BillWise = New System.Windows.Forms.CheckBox()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.grp_Import = New System.Windows.Forms.GroupBox()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_Tally = New System.Windows.Forms.RadioButton()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.chk_indexSheets = New System.Windows.Forms.CheckBox()
        Me.grp_Validate = New System.Windows.Forms.GroupBox()
        Me.txt_FileName = New System.Windows.Forms.TextBox()
        Me.lbl_fileNAme = New System.Windows.Forms.Label()
        Me.txt_folderNewWb = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForNewWB = New System.Windows.Forms.Button()
        Me.rb_NewWB = New System.Windows.Forms.RadioButton()
        Me.rb_Activeworkbook = New System.Windows.Forms.RadioButton()
        Me.chk_MandatoryData = New System.Windows.Forms.CheckBox()
        Me.grp_SelectType = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chk_withTallyData = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Rb_AlterStockGrp4StockItems = New System.Windows.Forms.RadioButton()
        Me.Rb_DeleteStockItems = New System.Windows.Forms.RadioButton()
        Me.Rb_AlterParentsOfLedgers = New System.Windows.Forms.RadioButton()
        Me.Rb_DeleteLedgers = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rb_Import = New System.Windows.Forms.RadioButton()
        Me.rb_Alter = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grp_Import.SuspendLayout()
        Me.grp_Validate.SuspendLayout()
        Me.grp_SelectType.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.chk_SelectAll)
        Me.GroupBox1.Controls.Add(Me.rb_Accounting)
        Me.GroupBox1.Controls.Add(Me.chkl_Masters)
        Me.GroupBox1.Controls.Add(Me.rb_Inventories)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 110)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(619, 137)
        Me.GroupBox1.TabIndex = 48
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Function :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(20, 44)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "STEP 1:"
        '
        'chk_SelectAll
        '
        Me.chk_SelectAll.AutoSize = True
        Me.chk_SelectAll.Location = New System.Drawing.Point(513, 71)
        Me.chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_SelectAll.Name = "chk_SelectAll"
        Me.chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.chk_SelectAll.TabIndex = 5
        Me.chk_SelectAll.Text = "Select All"
        Me.chk_SelectAll.UseVisualStyleBackColor = True
        '
        'rb_Accounting
        '
        Me.rb_Accounting.AutoSize = True
        Me.rb_Accounting.Location = New System.Drawing.Point(95, 32)
        Me.rb_Accounting.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Accounting.Name = "rb_Accounting"
        Me.rb_Accounting.Size = New System.Drawing.Size(94, 20)
        Me.rb_Accounting.TabIndex = 7
        Me.rb_Accounting.Text = "Accounting"
        Me.rb_Accounting.UseVisualStyleBackColor = True
        '
        'chkl_Masters
        '
        Me.chkl_Masters.CheckOnClick = True
        Me.chkl_Masters.FormattingEnabled = True
        Me.chkl_Masters.Location = New System.Drawing.Point(228, 12)
        Me.chkl_Masters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_Masters.Name = "chkl_Masters"
        Me.chkl_Masters.Size = New System.Drawing.Size(276, 106)
        Me.chkl_Masters.TabIndex = 4
        '
        'rb_Inventories
        '
        Me.rb_Inventories.AutoSize = True
        Me.rb_Inventories.Location = New System.Drawing.Point(95, 79)
        Me.rb_Inventories.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Inventories.Name = "rb_Inventories"
        Me.rb_Inventories.Size = New System.Drawing.Size(93, 20)
        Me.rb_Inventories.TabIndex = 8
        Me.rb_Inventories.Text = "Inventories"
        Me.rb_Inventories.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.chk_Attendance)
        Me.GroupBox4.Controls.Add(Me.chk_AllModuleMasters)
        Me.GroupBox4.Controls.Add(Me.chkl_ModulesMasters)
        Me.GroupBox4.Controls.Add(Me.chk_CostCentres)
        Me.GroupBox4.Controls.Add(Me.chk_BillWise)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 254)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(619, 139)
        Me.GroupBox4.TabIndex = 47
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select Modules :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(20, 53)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "STEP 2:"
        '
        'chk_Attendance
        '
        Me.chk_Attendance.AutoSize = True
        Me.chk_Attendance.Location = New System.Drawing.Point(95, 101)
        Me.chk_Attendance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_Attendance.Name = "chk_Attendance"
        Me.chk_Attendance.Size = New System.Drawing.Size(97, 20)
        Me.chk_Attendance.TabIndex = 8
        Me.chk_Attendance.Text = "Attendance"
        Me.chk_Attendance.UseVisualStyleBackColor = True
        '
        'chk_AllModuleMasters
        '
        Me.chk_AllModuleMasters.AutoSize = True
        Me.chk_AllModuleMasters.Location = New System.Drawing.Point(513, 52)
        Me.chk_AllModuleMasters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_AllModuleMasters.Name = "chk_AllModuleMasters"
        Me.chk_AllModuleMasters.Size = New System.Drawing.Size(85, 20)
        Me.chk_AllModuleMasters.TabIndex = 7
        Me.chk_AllModuleMasters.Text = "Select All"
        Me.chk_AllModuleMasters.UseVisualStyleBackColor = True
        '
        'chkl_ModulesMasters
        '
        Me.chkl_ModulesMasters.CheckOnClick = True
        Me.chkl_ModulesMasters.FormattingEnabled = True
        Me.chkl_ModulesMasters.Location = New System.Drawing.Point(228, 14)
        Me.chkl_ModulesMasters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkl_ModulesMasters.Name = "chkl_ModulesMasters"
        Me.chkl_ModulesMasters.Size = New System.Drawing.Size(276, 106)
        Me.chkl_ModulesMasters.TabIndex = 6
        '
        'chk_CostCentres
        '
        Me.chk_CostCentres.AutoSize = True
        Me.chk_CostCentres.Location = New System.Drawing.Point(95, 27)
        Me.chk_CostCentres.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_CostCentres.Name = "chk_CostCentres"
        Me.chk_CostCentres.Size = New System.Drawing.Size(105, 20)
        Me.chk_CostCentres.TabIndex = 2
        Me.chk_CostCentres.Text = "Cost Centres"
        Me.chk_CostCentres.UseVisualStyleBackColor = True
        '
        'chk_BillWise
        '
        Me.chk_BillWise.AutoSize = True
        Me.chk_BillWise.Location = New System.Drawing.Point(95, 65)
        Me.chk_BillWise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_BillWise.Name = "chk_BillWise"
        Me.chk_BillWise.Size = New System.Drawing.Size(82, 20)
        Me.chk_BillWise.TabIndex = 3
        Me.chk_BillWise.Text = "Bill-Wise"
        Me.chk_BillWise.UseVisualStyleBackColor = True
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(4, 588)
        Me.btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(111, 37)
        Me.btn_Help.TabIndex = 46
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'grp_Import
        '
        Me.grp_Import.Controls.Add(Me.rb_XML)
        Me.grp_Import.Controls.Add(Me.rb_Tally)
        Me.grp_Import.Controls.Add(Me.txt_FolderPath)
        Me.grp_Import.Controls.Add(Me.btn_BrowseForFolder)
        Me.grp_Import.Location = New System.Drawing.Point(17, 400)
        Me.grp_Import.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Import.Name = "grp_Import"
        Me.grp_Import.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Import.Size = New System.Drawing.Size(588, 100)
        Me.grp_Import.TabIndex = 45
        Me.grp_Import.TabStop = False
        Me.grp_Import.Text = "Import To :"
        Me.grp_Import.Visible = False
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(347, 27)
        Me.rb_XML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        Me.rb_Tally.Location = New System.Drawing.Point(135, 27)
        Me.rb_Tally.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Tally.Name = "rb_Tally"
        Me.rb_Tally.Size = New System.Drawing.Size(58, 20)
        Me.rb_Tally.TabIndex = 0
        Me.rb_Tally.TabStop = True
        Me.rb_Tally.Text = "Tally"
        Me.rb_Tally.UseVisualStyleBackColor = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(65, 60)
        Me.txt_FolderPath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(332, 22)
        Me.txt_FolderPath.TabIndex = 23
        Me.txt_FolderPath.Visible = False
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(415, 57)
        Me.btn_BrowseForFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(144, 28)
        Me.btn_BrowseForFolder.TabIndex = 22
        Me.btn_BrowseForFolder.Text = "Browse for Folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(512, 588)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(100, 37)
        Me.btn_Cancel.TabIndex = 44
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Ok
        '
        Me.btn_Ok.Location = New System.Drawing.Point(400, 588)
        Me.btn_Ok.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(100, 37)
        Me.btn_Ok.TabIndex = 43
        Me.btn_Ok.Text = "Ok"
        Me.btn_Ok.UseVisualStyleBackColor = True
        '
        'chk_indexSheets
        '
        Me.chk_indexSheets.AutoSize = True
        Me.chk_indexSheets.Location = New System.Drawing.Point(263, 575)
        Me.chk_indexSheets.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_indexSheets.Name = "chk_indexSheets"
        Me.chk_indexSheets.Size = New System.Drawing.Size(99, 20)
        Me.chk_indexSheets.TabIndex = 50
        Me.chk_indexSheets.Text = "Index Sheet"
        Me.chk_indexSheets.UseVisualStyleBackColor = True
        '
        'grp_Validate
        '
        Me.grp_Validate.Controls.Add(Me.txt_FileName)
        Me.grp_Validate.Controls.Add(Me.lbl_fileNAme)
        Me.grp_Validate.Controls.Add(Me.txt_folderNewWb)
        Me.grp_Validate.Controls.Add(Me.btn_BrowseForNewWB)
        Me.grp_Validate.Controls.Add(Me.rb_NewWB)
        Me.grp_Validate.Controls.Add(Me.rb_Activeworkbook)
        Me.grp_Validate.Location = New System.Drawing.Point(17, 458)
        Me.grp_Validate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Validate.Name = "grp_Validate"
        Me.grp_Validate.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Validate.Size = New System.Drawing.Size(588, 112)
        Me.grp_Validate.TabIndex = 49
        Me.grp_Validate.TabStop = False
        Me.grp_Validate.Text = "Display Results In :"
        '
        'txt_FileName
        '
        Me.txt_FileName.Location = New System.Drawing.Point(143, 80)
        Me.txt_FileName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_FileName.Name = "txt_FileName"
        Me.txt_FileName.Size = New System.Drawing.Size(255, 22)
        Me.txt_FileName.TabIndex = 15
        '
        'lbl_fileNAme
        '
        Me.lbl_fileNAme.AutoSize = True
        Me.lbl_fileNAme.Location = New System.Drawing.Point(61, 84)
        Me.lbl_fileNAme.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_fileNAme.Name = "lbl_fileNAme"
        Me.lbl_fileNAme.Size = New System.Drawing.Size(69, 16)
        Me.lbl_fileNAme.TabIndex = 14
        Me.lbl_fileNAme.Text = "Filename :"
        '
        'txt_folderNewWb
        '
        Me.txt_folderNewWb.Location = New System.Drawing.Point(65, 48)
        Me.txt_folderNewWb.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_folderNewWb.Name = "txt_folderNewWb"
        Me.txt_folderNewWb.ReadOnly = True
        Me.txt_folderNewWb.Size = New System.Drawing.Size(332, 22)
        Me.txt_folderNewWb.TabIndex = 13
        Me.txt_folderNewWb.Visible = False
        '
        'btn_BrowseForNewWB
        '
        Me.btn_BrowseForNewWB.Location = New System.Drawing.Point(415, 48)
        Me.btn_BrowseForNewWB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        Me.rb_NewWB.Location = New System.Drawing.Point(347, 20)
        Me.rb_NewWB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        Me.rb_Activeworkbook.Location = New System.Drawing.Point(135, 20)
        Me.rb_Activeworkbook.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Activeworkbook.Name = "rb_Activeworkbook"
        Me.rb_Activeworkbook.Size = New System.Drawing.Size(136, 20)
        Me.rb_Activeworkbook.TabIndex = 0
        Me.rb_Activeworkbook.TabStop = True
        Me.rb_Activeworkbook.Text = "Current Workbook"
        Me.rb_Activeworkbook.UseVisualStyleBackColor = True
        '
        'chk_MandatoryData
        '
        Me.chk_MandatoryData.AutoSize = True
        Me.chk_MandatoryData.Location = New System.Drawing.Point(135, 23)
        Me.chk_MandatoryData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_MandatoryData.Name = "chk_MandatoryData"
        Me.chk_MandatoryData.Size = New System.Drawing.Size(125, 20)
        Me.chk_MandatoryData.TabIndex = 52
        Me.chk_MandatoryData.Text = "Mandatory Data"
        Me.chk_MandatoryData.UseVisualStyleBackColor = True
        '
        'grp_SelectType
        '
        Me.grp_SelectType.Controls.Add(Me.Label3)
        Me.grp_SelectType.Controls.Add(Me.chk_withTallyData)
        Me.grp_SelectType.Controls.Add(Me.chk_MandatoryData)
        Me.grp_SelectType.Location = New System.Drawing.Point(17, 398)
        Me.grp_SelectType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_SelectType.Name = "grp_SelectType"
        Me.grp_SelectType.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_SelectType.Size = New System.Drawing.Size(588, 53)
        Me.grp_SelectType.TabIndex = 51
        Me.grp_SelectType.TabStop = False
        Me.grp_SelectType.Text = "Select Validation Type :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(20, 25)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "STEP 3:"
        '
        'chk_withTallyData
        '
        Me.chk_withTallyData.AutoSize = True
        Me.chk_withTallyData.Location = New System.Drawing.Point(347, 23)
        Me.chk_withTallyData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chk_withTallyData.Name = "chk_withTallyData"
        Me.chk_withTallyData.Size = New System.Drawing.Size(120, 20)
        Me.chk_withTallyData.TabIndex = 53
        Me.chk_withTallyData.Text = "With Tally Data"
        Me.chk_withTallyData.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Rb_AlterStockGrp4StockItems)
        Me.GroupBox5.Controls.Add(Me.Rb_DeleteStockItems)
        Me.GroupBox5.Controls.Add(Me.Rb_AlterParentsOfLedgers)
        Me.GroupBox5.Controls.Add(Me.Rb_DeleteLedgers)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.rb_Import)
        Me.GroupBox5.Controls.Add(Me.rb_Alter)
        Me.GroupBox5.Location = New System.Drawing.Point(4, 9)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(619, 95)
        Me.GroupBox5.TabIndex = 52
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select Task :"
        '
        'Rb_AlterStockGrp4StockItems
        '
        Me.Rb_AlterStockGrp4StockItems.AutoSize = True
        Me.Rb_AlterStockGrp4StockItems.Location = New System.Drawing.Point(345, 66)
        Me.Rb_AlterStockGrp4StockItems.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_AlterStockGrp4StockItems.Name = "Rb_AlterStockGrp4StockItems"
        Me.Rb_AlterStockGrp4StockItems.Size = New System.Drawing.Size(216, 20)
        Me.Rb_AlterStockGrp4StockItems.TabIndex = 12
        Me.Rb_AlterStockGrp4StockItems.TabStop = True
        Me.Rb_AlterStockGrp4StockItems.Text = "Alter StockGroup for StockItems"
        Me.Rb_AlterStockGrp4StockItems.UseVisualStyleBackColor = True
        '
        'Rb_DeleteStockItems
        '
        Me.Rb_DeleteStockItems.AutoSize = True
        Me.Rb_DeleteStockItems.Location = New System.Drawing.Point(145, 66)
        Me.Rb_DeleteStockItems.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DeleteStockItems.Name = "Rb_DeleteStockItems"
        Me.Rb_DeleteStockItems.Size = New System.Drawing.Size(137, 20)
        Me.Rb_DeleteStockItems.TabIndex = 11
        Me.Rb_DeleteStockItems.TabStop = True
        Me.Rb_DeleteStockItems.Text = "Delete StockItems"
        Me.Rb_DeleteStockItems.UseVisualStyleBackColor = True
        '
        'Rb_AlterParentsOfLedgers
        '
        Me.Rb_AlterParentsOfLedgers.AutoSize = True
        Me.Rb_AlterParentsOfLedgers.Location = New System.Drawing.Point(345, 39)
        Me.Rb_AlterParentsOfLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_AlterParentsOfLedgers.Name = "Rb_AlterParentsOfLedgers"
        Me.Rb_AlterParentsOfLedgers.Size = New System.Drawing.Size(168, 20)
        Me.Rb_AlterParentsOfLedgers.TabIndex = 10
        Me.Rb_AlterParentsOfLedgers.TabStop = True
        Me.Rb_AlterParentsOfLedgers.Text = "Alter Parent for Ledgers"
        Me.Rb_AlterParentsOfLedgers.UseVisualStyleBackColor = True
        '
        'Rb_DeleteLedgers
        '
        Me.Rb_DeleteLedgers.AutoSize = True
        Me.Rb_DeleteLedgers.Location = New System.Drawing.Point(145, 39)
        Me.Rb_DeleteLedgers.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DeleteLedgers.Name = "Rb_DeleteLedgers"
        Me.Rb_DeleteLedgers.Size = New System.Drawing.Size(121, 20)
        Me.Rb_DeleteLedgers.TabIndex = 9
        Me.Rb_DeleteLedgers.TabStop = True
        Me.Rb_DeleteLedgers.Text = "Delete Ledgers"
        Me.Rb_DeleteLedgers.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(11, 28)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "STEP 1:"
        '
        'rb_Import
        '
        Me.rb_Import.AutoSize = True
        Me.rb_Import.Checked = True
        Me.rb_Import.Location = New System.Drawing.Point(145, 12)
        Me.rb_Import.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Import.Name = "rb_Import"
        Me.rb_Import.Size = New System.Drawing.Size(65, 20)
        Me.rb_Import.TabIndex = 7
        Me.rb_Import.TabStop = True
        Me.rb_Import.Text = "Import"
        Me.rb_Import.UseVisualStyleBackColor = True
        '
        'rb_Alter
        '
        Me.rb_Alter.AutoSize = True
        Me.rb_Alter.Location = New System.Drawing.Point(345, 12)
        Me.rb_Alter.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Alter.Name = "rb_Alter"
        Me.rb_Alter.Size = New System.Drawing.Size(55, 20)
        Me.rb_Alter.TabIndex = 8
        Me.rb_Alter.TabStop = True
        Me.rb_Alter.Text = "Alter"
        Me.rb_Alter.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(123, 588)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 37)
        Me.Button1.TabIndex = 53
        Me.Button1.Text = "Quick Tip"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Frm_importIntegratedMasters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(629, 630)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.chk_indexSheets)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Ok)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.grp_Import)
        Me.Controls.Add(Me.grp_SelectType)
        Me.Controls.Add(Me.grp_Validate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_importIntegratedMasters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Module - Masters"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grp_Import.ResumeLayout(False)
        Me.grp_Import.PerformLayout()
        Me.grp_Validate.ResumeLayout(False)
        Me.grp_Validate.PerformLayout()
        Me.grp_SelectType.ResumeLayout(False)
        Me.grp_SelectType.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rb_Accounting As RadioButton
    Friend WithEvents rb_Inventories As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
End Class
