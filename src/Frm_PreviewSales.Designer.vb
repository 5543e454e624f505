Partial Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_PreviewSales))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgv_PreviewData = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rb_LoadTallyData = New System.Windows.Forms.RadioButton()
        Me.rb_Manual = New System.Windows.Forms.RadioButton()
        Me.grp_CreateLedgers = New System.Windows.Forms.GroupBox()
        Me.btn_VchType = New System.Windows.Forms.Button()
        Me.btn_CreateLedgers = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_FileName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rb_CurrentWorkbook = New System.Windows.Forms.RadioButton()
        Me.rb_NewWB = New System.Windows.Forms.RadioButton()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.btn_Close = New System.Windows.Forms.Button()
        Me.btn_Edit = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_DeleteUnwantedRows = New System.Windows.Forms.Button()
        Me.Btn_EditData = New System.Windows.Forms.Button()
        Me.btn_View = New System.Windows.Forms.Button()
        Me.btn_Validate = New System.Windows.Forms.Button()
        Me.RB_Excelsheet = New System.Windows.Forms.RadioButton()
        Me.RB_XML = New System.Windows.Forms.RadioButton()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.cms_InsertRow = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsm_InsertRowMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateLedgerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SlNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UOM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Debit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.CostCategory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostCentre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CCDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CCCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RefName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BWDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BWCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillDueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Narration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedgerWiseNarration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ReferenceNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChequeNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyLedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Address = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Country = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlaceofSupply = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CSTNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VATTinNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SupplierDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SupplierInvoice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsAdvanceReceipt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GSTRegisterationType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.BuyerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnteredBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Godown = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MailingName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyAddress1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyAddress2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyAddress3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LedStateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CountryName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartyGSTIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Place_Of_Supply = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgv_PreviewData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grp_CreateLedgers.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.cms_InsertRow.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgv_PreviewData, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel5, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 96.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(849, 534)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'dgv_PreviewData
        '
        Me.dgv_PreviewData.AllowUserToAddRows = False
        Me.dgv_PreviewData.AllowUserToDeleteRows = False
        Me.dgv_PreviewData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgv_PreviewData.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_PreviewData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_PreviewData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_PreviewData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.ItemName, Me.Quantity, Me.Rate, Me.UOM, Me.VchType, Me.VchNumber, Me.Debit, Me.Credit, Me.LedgerItem, Me.TransType, Me.CostCategory, Me.CostCentre, Me.CCDebit, Me.CCCredit, Me.BillType, Me.RefName, Me.BWDebit, Me.BWCredit, Me.CreditPeriod, Me.BillDueDate, Me.Narration, Me.LedgerWiseNarration, Me.ReferenceNo, Me.ValueDate, Me.ChequeNo, Me.PartyLedgerName, Me.Address, Me.StateName, Me.Country, Me.GSTIN, Me.PAN, Me.PlaceofSupply, Me.CSTNo, Me.VATTinNo, Me.SupplierDate, Me.SupplierInvoice, Me.IsAdvanceReceipt, Me.GSTRegisterationType, Me.BuyerName, Me.EnteredBy, Me.Godown, Me.MailingName, Me.PartyAddress1, Me.PartyAddress2, Me.PartyAddress3, Me.LedStateName, Me.CountryName, Me.PartyGSTIN, Me.Place_Of_Supply})
        Me.dgv_PreviewData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_PreviewData.EnableHeadersVisualStyles = False
        Me.dgv_PreviewData.Location = New System.Drawing.Point(3, 62)
        Me.dgv_PreviewData.Name = "dgv_PreviewData"
        Me.dgv_PreviewData.Size = New System.Drawing.Size(843, 337)
        Me.dgv_PreviewData.TabIndex = 0
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.64945!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.35055!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 336.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.CheckBox1, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox5, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.grp_CreateLedgers, 2, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(843, 53)
        Me.TableLayoutPanel4.TabIndex = 43
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(3, 3)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox1.TabIndex = 56
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rb_LoadTallyData)
        Me.GroupBox5.Controls.Add(Me.rb_Manual)
        Me.GroupBox5.Location = New System.Drawing.Point(229, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(274, 47)
        Me.GroupBox5.TabIndex = 52
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select Input Options :"
        '
        'rb_LoadTallyData
        '
        Me.rb_LoadTallyData.AutoSize = True
        Me.rb_LoadTallyData.Location = New System.Drawing.Point(158, 17)
        Me.rb_LoadTallyData.Name = "rb_LoadTallyData"
        Me.rb_LoadTallyData.Size = New System.Drawing.Size(102, 17)
        Me.rb_LoadTallyData.TabIndex = 52
        Me.rb_LoadTallyData.TabStop = True
        Me.rb_LoadTallyData.Text = "Connect to Tally"
        Me.rb_LoadTallyData.UseVisualStyleBackColor = True
        '
        'rb_Manual
        '
        Me.rb_Manual.AutoSize = True
        Me.rb_Manual.Checked = True
        Me.rb_Manual.Location = New System.Drawing.Point(67, 17)
        Me.rb_Manual.Name = "rb_Manual"
        Me.rb_Manual.Size = New System.Drawing.Size(60, 17)
        Me.rb_Manual.TabIndex = 51
        Me.rb_Manual.TabStop = True
        Me.rb_Manual.Text = "Manual"
        Me.rb_Manual.UseVisualStyleBackColor = True
        '
        'grp_CreateLedgers
        '
        Me.grp_CreateLedgers.Controls.Add(Me.btn_VchType)
        Me.grp_CreateLedgers.Controls.Add(Me.btn_CreateLedgers)
        Me.grp_CreateLedgers.Location = New System.Drawing.Point(509, 3)
        Me.grp_CreateLedgers.Name = "grp_CreateLedgers"
        Me.grp_CreateLedgers.Size = New System.Drawing.Size(273, 47)
        Me.grp_CreateLedgers.TabIndex = 53
        Me.grp_CreateLedgers.TabStop = False
        Me.grp_CreateLedgers.Text = "Create"
        '
        'btn_VchType
        '
        Me.btn_VchType.Location = New System.Drawing.Point(138, 17)
        Me.btn_VchType.Name = "btn_VchType"
        Me.btn_VchType.Size = New System.Drawing.Size(107, 23)
        Me.btn_VchType.TabIndex = 55
        Me.btn_VchType.Text = "Voucher Types"
        Me.btn_VchType.UseVisualStyleBackColor = True
        '
        'btn_CreateLedgers
        '
        Me.btn_CreateLedgers.Location = New System.Drawing.Point(21, 17)
        Me.btn_CreateLedgers.Name = "btn_CreateLedgers"
        Me.btn_CreateLedgers.Size = New System.Drawing.Size(107, 23)
        Me.btn_CreateLedgers.TabIndex = 53
        Me.btn_CreateLedgers.Text = "Create Ledgers"
        Me.btn_CreateLedgers.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 223.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 81.79551!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.20449!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 87.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 119.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox2, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Close, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Edit, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.DataGridView1, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 441)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(843, 90)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_FileName)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.rb_CurrentWorkbook)
        Me.GroupBox2.Controls.Add(Me.rb_NewWB)
        Me.GroupBox2.Controls.Add(Me.txt_FolderPath)
        Me.GroupBox2.Controls.Add(Me.btn_BrowseForFolder)
        Me.GroupBox2.Location = New System.Drawing.Point(226, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(323, 84)
        Me.GroupBox2.TabIndex = 41
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Save In :"
        '
        'txt_FileName
        '
        Me.txt_FileName.Location = New System.Drawing.Point(80, 59)
        Me.txt_FileName.Name = "txt_FileName"
        Me.txt_FileName.Size = New System.Drawing.Size(238, 20)
        Me.txt_FileName.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "File Name :"
        '
        'rb_CurrentWorkbook
        '
        Me.rb_CurrentWorkbook.AutoSize = True
        Me.rb_CurrentWorkbook.Checked = True
        Me.rb_CurrentWorkbook.Location = New System.Drawing.Point(50, 12)
        Me.rb_CurrentWorkbook.Name = "rb_CurrentWorkbook"
        Me.rb_CurrentWorkbook.Size = New System.Drawing.Size(112, 17)
        Me.rb_CurrentWorkbook.TabIndex = 18
        Me.rb_CurrentWorkbook.TabStop = True
        Me.rb_CurrentWorkbook.Text = "Current Workbook"
        Me.rb_CurrentWorkbook.UseVisualStyleBackColor = True
        '
        'rb_NewWB
        '
        Me.rb_NewWB.AutoSize = True
        Me.rb_NewWB.Location = New System.Drawing.Point(208, 12)
        Me.rb_NewWB.Name = "rb_NewWB"
        Me.rb_NewWB.Size = New System.Drawing.Size(100, 17)
        Me.rb_NewWB.TabIndex = 1
        Me.rb_NewWB.Text = "New Workbook"
        Me.rb_NewWB.UseVisualStyleBackColor = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(20, 32)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(196, 20)
        Me.txt_FolderPath.TabIndex = 17
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(222, 30)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 16
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        '
        'btn_Close
        '
        Me.btn_Close.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btn_Close.Location = New System.Drawing.Point(726, 55)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.Size = New System.Drawing.Size(114, 32)
        Me.btn_Close.TabIndex = 0
        Me.btn_Close.Text = "Close"
        Me.btn_Close.UseVisualStyleBackColor = True
        '
        'btn_Edit
        '
        Me.btn_Edit.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btn_Edit.Location = New System.Drawing.Point(639, 55)
        Me.btn_Edit.Name = "btn_Edit"
        Me.btn_Edit.Size = New System.Drawing.Size(81, 32)
        Me.btn_Edit.TabIndex = 1
        Me.btn_Edit.Text = "Save"
        Me.btn_Edit.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(564, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(67, 84)
        Me.DataGridView1.TabIndex = 42
        Me.DataGridView1.Visible = False
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 6
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.78947!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.09774!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.22556!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.41353!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.62617!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.18692!))
        Me.TableLayoutPanel5.Controls.Add(Me.btn_DeleteUnwantedRows, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Btn_EditData, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btn_View, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btn_Validate, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.RB_Excelsheet, 4, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.RB_XML, 5, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 405)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(535, 30)
        Me.TableLayoutPanel5.TabIndex = 44
        '
        'btn_DeleteUnwantedRows
        '
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(3, 3)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(78, 23)
        Me.btn_DeleteUnwantedRows.TabIndex = 50
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        '
        'Btn_EditData
        '
        Me.Btn_EditData.Location = New System.Drawing.Point(87, 3)
        Me.Btn_EditData.Name = "Btn_EditData"
        Me.Btn_EditData.Size = New System.Drawing.Size(67, 24)
        Me.Btn_EditData.TabIndex = 19
        Me.Btn_EditData.Text = "Edit"
        Me.Btn_EditData.UseVisualStyleBackColor = True
        '
        'btn_View
        '
        Me.btn_View.Location = New System.Drawing.Point(162, 3)
        Me.btn_View.Name = "btn_View"
        Me.btn_View.Size = New System.Drawing.Size(73, 24)
        Me.btn_View.TabIndex = 52
        Me.btn_View.Text = "View"
        Me.btn_View.UseVisualStyleBackColor = True
        '
        'btn_Validate
        '
        Me.btn_Validate.Location = New System.Drawing.Point(243, 3)
        Me.btn_Validate.Name = "btn_Validate"
        Me.btn_Validate.Size = New System.Drawing.Size(75, 24)
        Me.btn_Validate.TabIndex = 51
        Me.btn_Validate.Text = "Validate"
        Me.btn_Validate.UseVisualStyleBackColor = True
        '
        'RB_Excelsheet
        '
        Me.RB_Excelsheet.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.RB_Excelsheet.AutoSize = True
        Me.RB_Excelsheet.Checked = True
        Me.RB_Excelsheet.Location = New System.Drawing.Point(344, 6)
        Me.RB_Excelsheet.Name = "RB_Excelsheet"
        Me.RB_Excelsheet.Size = New System.Drawing.Size(79, 17)
        Me.RB_Excelsheet.TabIndex = 53
        Me.RB_Excelsheet.TabStop = True
        Me.RB_Excelsheet.Text = "ExcelSheet"
        Me.RB_Excelsheet.UseVisualStyleBackColor = True
        '
        'RB_XML
        '
        Me.RB_XML.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RB_XML.AutoSize = True
        Me.RB_XML.Location = New System.Drawing.Point(457, 6)
        Me.RB_XML.Name = "RB_XML"
        Me.RB_XML.Size = New System.Drawing.Size(47, 17)
        Me.RB_XML.TabIndex = 54
        Me.RB_XML.Text = "XML"
        Me.RB_XML.UseVisualStyleBackColor = True
        '
        'cms_InsertRow
        '
        Me.cms_InsertRow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_InsertRowMenu, Me.DeleteRowToolStripMenuItem, Me.CopyRowToolStripMenuItem, Me.PasteRowToolStripMenuItem, Me.CreateLedgerToolStripMenuItem, Me.ViewToolStripMenuItem})
        Me.cms_InsertRow.Name = "cms_InsertRow"
        Me.cms_InsertRow.Size = New System.Drawing.Size(148, 136)
        Me.cms_InsertRow.Text = "Insert Row"
        '
        'tsm_InsertRowMenu
        '
        Me.tsm_InsertRowMenu.Name = "tsm_InsertRowMenu"
        Me.tsm_InsertRowMenu.Size = New System.Drawing.Size(147, 22)
        Me.tsm_InsertRowMenu.Text = "Insert Row"
        '
        'DeleteRowToolStripMenuItem
        '
        Me.DeleteRowToolStripMenuItem.Name = "DeleteRowToolStripMenuItem"
        Me.DeleteRowToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.DeleteRowToolStripMenuItem.Text = "Delete Row"
        '
        'CopyRowToolStripMenuItem
        '
        Me.CopyRowToolStripMenuItem.Name = "CopyRowToolStripMenuItem"
        Me.CopyRowToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CopyRowToolStripMenuItem.Text = "Copy Row"
        '
        'PasteRowToolStripMenuItem
        '
        Me.PasteRowToolStripMenuItem.Name = "PasteRowToolStripMenuItem"
        Me.PasteRowToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.PasteRowToolStripMenuItem.Text = "Paste Row"
        '
        'CreateLedgerToolStripMenuItem
        '
        Me.CreateLedgerToolStripMenuItem.Name = "CreateLedgerToolStripMenuItem"
        Me.CreateLedgerToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CreateLedgerToolStripMenuItem.Text = "Create Ledger"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'SlNo
        '
        Me.SlNo.HeaderText = "Trans Id"
        Me.SlNo.Name = "SlNo"
        Me.SlNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SlNo.Width = 52
        '
        'TrDate
        '
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.Format = "d"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.TrDate.DefaultCellStyle = DataGridViewCellStyle2
        Me.TrDate.HeaderText = "Date"
        Me.TrDate.Name = "TrDate"
        Me.TrDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TrDate.Width = 36
        '
        'ItemName
        '
        Me.ItemName.HeaderText = "Item Name"
        Me.ItemName.Name = "ItemName"
        Me.ItemName.Visible = False
        Me.ItemName.Width = 83
        '
        'Quantity
        '
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        Me.Quantity.Visible = False
        Me.Quantity.Width = 71
        '
        'Rate
        '
        Me.Rate.HeaderText = "Rate/ Tax Rate"
        Me.Rate.Name = "Rate"
        Me.Rate.Visible = False
        Me.Rate.Width = 107
        '
        'UOM
        '
        Me.UOM.HeaderText = "UOM"
        Me.UOM.Name = "UOM"
        Me.UOM.Visible = False
        Me.UOM.Width = 57
        '
        'VchType
        '
        Me.VchType.HeaderText = "VchType"
        Me.VchType.Name = "VchType"
        Me.VchType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchType.Width = 56
        '
        'VchNumber
        '
        Me.VchNumber.HeaderText = "VchNumber"
        Me.VchNumber.Name = "VchNumber"
        Me.VchNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VchNumber.Width = 69
        '
        'Debit
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.Debit.DefaultCellStyle = DataGridViewCellStyle3
        Me.Debit.HeaderText = "Debit"
        Me.Debit.Name = "Debit"
        Me.Debit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Debit.Width = 38
        '
        'Credit
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Credit.DefaultCellStyle = DataGridViewCellStyle4
        Me.Credit.HeaderText = "Credit"
        Me.Credit.Name = "Credit"
        Me.Credit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Credit.Width = 40
        '
        'LedgerItem
        '
        Me.LedgerItem.HeaderText = "Ledger(For Stock Item)"
        Me.LedgerItem.Name = "LedgerItem"
        Me.LedgerItem.Visible = False
        Me.LedgerItem.Width = 140
        '
        'TransType
        '
        Me.TransType.HeaderText = "Trans Type(Cheque/Others)"
        Me.TransType.Items.AddRange(New Object() {"ATM", "Cash", "Cheque", "Card", "ECS", "Electronic Cheque", "Electronic DD/PO", "Same Bank Transfer", "Others"})
        Me.TransType.Name = "TransType"
        Me.TransType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TransType.Visible = False
        Me.TransType.Width = 146
        '
        'CostCategory
        '
        Me.CostCategory.HeaderText = "Cost Category"
        Me.CostCategory.Name = "CostCategory"
        Me.CostCategory.Visible = False
        Me.CostCategory.Width = 98
        '
        'CostCentre
        '
        Me.CostCentre.HeaderText = "Cost Centre"
        Me.CostCentre.Name = "CostCentre"
        Me.CostCentre.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CostCentre.Visible = False
        Me.CostCentre.Width = 68
        '
        'CCDebit
        '
        Me.CCDebit.HeaderText = "CC Debit"
        Me.CCDebit.Name = "CCDebit"
        Me.CCDebit.Visible = False
        Me.CCDebit.Width = 74
        '
        'CCCredit
        '
        Me.CCCredit.HeaderText = "CC Credit"
        Me.CCCredit.Name = "CCCredit"
        Me.CCCredit.Visible = False
        Me.CCCredit.Width = 76
        '
        'BillType
        '
        Me.BillType.HeaderText = "BillType"
        Me.BillType.Name = "BillType"
        Me.BillType.Visible = False
        Me.BillType.Width = 69
        '
        'RefName
        '
        Me.RefName.HeaderText = "Ref. Name"
        Me.RefName.Name = "RefName"
        Me.RefName.Visible = False
        Me.RefName.Width = 83
        '
        'BWDebit
        '
        Me.BWDebit.HeaderText = "Bill Debit"
        Me.BWDebit.Name = "BWDebit"
        Me.BWDebit.Visible = False
        Me.BWDebit.Width = 73
        '
        'BWCredit
        '
        Me.BWCredit.HeaderText = "Bill Credit"
        Me.BWCredit.Name = "BWCredit"
        Me.BWCredit.Visible = False
        Me.BWCredit.Width = 75
        '
        'CreditPeriod
        '
        Me.CreditPeriod.HeaderText = "CreditPeriod"
        Me.CreditPeriod.Name = "CreditPeriod"
        Me.CreditPeriod.Visible = False
        Me.CreditPeriod.Width = 89
        '
        'BillDueDate
        '
        Me.BillDueDate.HeaderText = "Bill Due Date"
        Me.BillDueDate.Name = "BillDueDate"
        Me.BillDueDate.Visible = False
        Me.BillDueDate.Width = 94
        '
        'Narration
        '
        Me.Narration.HeaderText = "Narration"
        Me.Narration.Name = "Narration"
        Me.Narration.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Narration.Visible = False
        Me.Narration.Width = 56
        '
        'LedgerWiseNarration
        '
        Me.LedgerWiseNarration.HeaderText = "LedgerWiseNarration"
        Me.LedgerWiseNarration.Name = "LedgerWiseNarration"
        Me.LedgerWiseNarration.Visible = False
        Me.LedgerWiseNarration.Width = 132
        '
        'ReferenceNo
        '
        Me.ReferenceNo.HeaderText = "Reference No"
        Me.ReferenceNo.Name = "ReferenceNo"
        Me.ReferenceNo.Visible = False
        Me.ReferenceNo.Width = 99
        '
        'ValueDate
        '
        DataGridViewCellStyle5.Format = "d"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.ValueDate.DefaultCellStyle = DataGridViewCellStyle5
        Me.ValueDate.HeaderText = "Value Date"
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ValueDate.Visible = False
        Me.ValueDate.Width = 66
        '
        'ChequeNo
        '
        Me.ChequeNo.HeaderText = "Inst No"
        Me.ChequeNo.Name = "ChequeNo"
        Me.ChequeNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChequeNo.Visible = False
        Me.ChequeNo.Width = 47
        '
        'PartyLedgerName
        '
        Me.PartyLedgerName.HeaderText = "PartyLedgerName"
        Me.PartyLedgerName.Name = "PartyLedgerName"
        Me.PartyLedgerName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartyLedgerName.Visible = False
        Me.PartyLedgerName.Width = 98
        '
        'Address
        '
        Me.Address.HeaderText = "Address"
        Me.Address.Name = "Address"
        Me.Address.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Address.Visible = False
        Me.Address.Width = 51
        '
        'StateName
        '
        Me.StateName.HeaderText = "State Name"
        Me.StateName.Name = "StateName"
        Me.StateName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StateName.Visible = False
        Me.StateName.Width = 69
        '
        'Country
        '
        Me.Country.HeaderText = "Country"
        Me.Country.Name = "Country"
        Me.Country.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Country.Visible = False
        Me.Country.Width = 49
        '
        'GSTIN
        '
        Me.GSTIN.HeaderText = "GSTIN"
        Me.GSTIN.Name = "GSTIN"
        Me.GSTIN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GSTIN.Visible = False
        Me.GSTIN.Width = 46
        '
        'PAN
        '
        Me.PAN.HeaderText = "PAN"
        Me.PAN.Name = "PAN"
        Me.PAN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PAN.Visible = False
        Me.PAN.Width = 35
        '
        'PlaceofSupply
        '
        Me.PlaceofSupply.HeaderText = "Place of Supply"
        Me.PlaceofSupply.Name = "PlaceofSupply"
        Me.PlaceofSupply.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PlaceofSupply.Visible = False
        Me.PlaceofSupply.Width = 87
        '
        'CSTNo
        '
        Me.CSTNo.HeaderText = "CST No"
        Me.CSTNo.Name = "CSTNo"
        Me.CSTNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CSTNo.Visible = False
        Me.CSTNo.Width = 51
        '
        'VATTinNo
        '
        Me.VATTinNo.HeaderText = "VAT Tin No"
        Me.VATTinNo.Name = "VATTinNo"
        Me.VATTinNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VATTinNo.Visible = False
        Me.VATTinNo.Width = 69
        '
        'SupplierDate
        '
        Me.SupplierDate.HeaderText = "Supplier Date"
        Me.SupplierDate.Name = "SupplierDate"
        Me.SupplierDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SupplierDate.Visible = False
        Me.SupplierDate.Width = 77
        '
        'SupplierInvoice
        '
        Me.SupplierInvoice.HeaderText = "Supplier Invoice"
        Me.SupplierInvoice.Name = "SupplierInvoice"
        Me.SupplierInvoice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SupplierInvoice.Visible = False
        Me.SupplierInvoice.Width = 89
        '
        'IsAdvanceReceipt
        '
        Me.IsAdvanceReceipt.HeaderText = "IsAdvanceReceipt"
        Me.IsAdvanceReceipt.Name = "IsAdvanceReceipt"
        Me.IsAdvanceReceipt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.IsAdvanceReceipt.Visible = False
        Me.IsAdvanceReceipt.Width = 101
        '
        'GSTRegisterationType
        '
        Me.GSTRegisterationType.HeaderText = "GST Registration Type"
        Me.GSTRegisterationType.Items.AddRange(New Object() {"Unknown", "Composition", "Consumer", "Regular", "Unregistered"})
        Me.GSTRegisterationType.Name = "GSTRegisterationType"
        Me.GSTRegisterationType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GSTRegisterationType.Visible = False
        Me.GSTRegisterationType.Width = 121
        '
        'BuyerName
        '
        Me.BuyerName.HeaderText = "Buyer Name"
        Me.BuyerName.Name = "BuyerName"
        Me.BuyerName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.BuyerName.Visible = False
        Me.BuyerName.Width = 71
        '
        'EnteredBy
        '
        Me.EnteredBy.HeaderText = "Entered By"
        Me.EnteredBy.Name = "EnteredBy"
        Me.EnteredBy.Visible = False
        Me.EnteredBy.Width = 84
        '
        'Godown
        '
        Me.Godown.HeaderText = "Godown"
        Me.Godown.Name = "Godown"
        Me.Godown.Visible = False
        Me.Godown.Width = 72
        '
        'MailingName
        '
        Me.MailingName.HeaderText = "MailingName"
        Me.MailingName.Name = "MailingName"
        Me.MailingName.Visible = False
        Me.MailingName.Width = 93
        '
        'PartyAddress1
        '
        Me.PartyAddress1.HeaderText = "Address1"
        Me.PartyAddress1.Name = "PartyAddress1"
        Me.PartyAddress1.Visible = False
        Me.PartyAddress1.Width = 76
        '
        'PartyAddress2
        '
        Me.PartyAddress2.HeaderText = "Address2"
        Me.PartyAddress2.Name = "PartyAddress2"
        Me.PartyAddress2.Visible = False
        Me.PartyAddress2.Width = 76
        '
        'PartyAddress3
        '
        Me.PartyAddress3.HeaderText = "Address3"
        Me.PartyAddress3.Name = "PartyAddress3"
        Me.PartyAddress3.Visible = False
        Me.PartyAddress3.Width = 76
        '
        'LedStateName
        '
        Me.LedStateName.HeaderText = "StateName"
        Me.LedStateName.Name = "LedStateName"
        Me.LedStateName.Visible = False
        Me.LedStateName.Width = 85
        '
        'CountryName
        '
        Me.CountryName.HeaderText = "CountryName"
        Me.CountryName.Name = "CountryName"
        Me.CountryName.Visible = False
        Me.CountryName.Width = 96
        '
        'PartyGSTIN
        '
        Me.PartyGSTIN.HeaderText = "PartyGSTIN"
        Me.PartyGSTIN.Name = "PartyGSTIN"
        Me.PartyGSTIN.Visible = False
        Me.PartyGSTIN.Width = 89
        '
        'Place_Of_Supply
        '
        Me.Place_Of_Supply.HeaderText = "PlaceOfSupply"
        Me.Place_Of_Supply.Name = "Place_Of_Supply"
        Me.Place_Of_Supply.Visible = False
        Me.Place_Of_Supply.Width = 102
        '
        'Frm_PreviewSales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(849, 534)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frm_PreviewSales"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preview"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgv_PreviewData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.grp_CreateLedgers.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.cms_InsertRow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
