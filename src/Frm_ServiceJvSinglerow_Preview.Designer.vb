<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ServiceJvSinglerow_Preview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btn_CreateLedgers = New System.Windows.Forms.Button()
        Me.grp_CreateLedgers = New System.Windows.Forms.GroupBox()
        Me.rb_LoadTallyData = New System.Windows.Forms.RadioButton()
        Me.rb_Manual = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txt_BankName = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgv_PreviewData = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_Edit = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_FileName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rb_CurrentWB = New System.Windows.Forms.RadioButton()
        Me.rb_NewWorkbook = New System.Windows.Forms.RadioButton()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.btn_Close = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_DeleteUnwantedRows = New System.Windows.Forms.Button()
        Me.Btn_EditData = New System.Windows.Forms.Button()
        Me.btn_Validate = New System.Windows.Forms.Button()
        Me.btn_View = New System.Windows.Forms.Button()
        Me.CreateLedgerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm_InsertRowMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.cms_InsertRow = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SlNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Corresponding_Led = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VchNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Debit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.GSTRegisterationType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BuyerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnteredBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grp_CreateLedgers.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgv_PreviewData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.cms_InsertRow.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_CreateLedgers
        '
        Me.btn_CreateLedgers.Location = New System.Drawing.Point(11, 9)
        Me.btn_CreateLedgers.Name = "btn_CreateLedgers"
        Me.btn_CreateLedgers.Size = New System.Drawing.Size(107, 23)
        Me.btn_CreateLedgers.TabIndex = 53
        Me.btn_CreateLedgers.Text = "Create Ledgers"
        Me.btn_CreateLedgers.UseVisualStyleBackColor = True
        '
        'grp_CreateLedgers
        '
        Me.grp_CreateLedgers.Controls.Add(Me.btn_CreateLedgers)
        Me.grp_CreateLedgers.Location = New System.Drawing.Point(666, 3)
        Me.grp_CreateLedgers.Name = "grp_CreateLedgers"
        Me.grp_CreateLedgers.Size = New System.Drawing.Size(129, 38)
        Me.grp_CreateLedgers.TabIndex = 53
        Me.grp_CreateLedgers.TabStop = False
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rb_LoadTallyData)
        Me.GroupBox5.Controls.Add(Me.rb_Manual)
        Me.GroupBox5.Location = New System.Drawing.Point(377, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(283, 38)
        Me.GroupBox5.TabIndex = 52
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select Input Options :"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 56.41026!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 43.58974!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 172.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox5, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.grp_CreateLedgers, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(836, 44)
        Me.TableLayoutPanel4.TabIndex = 43
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txt_BankName)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(226, 38)
        Me.GroupBox3.TabIndex = 54
        Me.GroupBox3.TabStop = False
        '
        'txt_BankName
        '
        Me.txt_BankName.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.txt_BankName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_BankName.Location = New System.Drawing.Point(0, 9)
        Me.txt_BankName.Name = "txt_BankName"
        Me.txt_BankName.ReadOnly = True
        Me.txt_BankName.Size = New System.Drawing.Size(220, 22)
        Me.txt_BankName.TabIndex = 43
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
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 89.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(874, 583)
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
        Me.dgv_PreviewData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SlNo, Me.TrDate, Me.Corresponding_Led, Me.VchType, Me.VchNumber, Me.Debit, Me.Credit, Me.TransType, Me.CostCategory, Me.CostCentre, Me.CCDebit, Me.CCCredit, Me.BillType, Me.RefName, Me.BWDebit, Me.BWCredit, Me.CreditPeriod, Me.BillDueDate, Me.Narration, Me.LedgerWiseNarration, Me.ReferenceNo, Me.ValueDate, Me.ChequeNo, Me.PartyLedgerName, Me.Address, Me.StateName, Me.Country, Me.GSTIN, Me.PAN, Me.PlaceofSupply, Me.CSTNo, Me.VATTinNo, Me.SupplierDate, Me.SupplierInvoice, Me.IsAdvanceReceipt, Me.GSTRegisterationType, Me.BuyerName, Me.EnteredBy})
        Me.dgv_PreviewData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_PreviewData.EnableHeadersVisualStyles = False
        Me.dgv_PreviewData.Location = New System.Drawing.Point(3, 53)
        Me.dgv_PreviewData.Name = "dgv_PreviewData"
        Me.dgv_PreviewData.Size = New System.Drawing.Size(868, 401)
        Me.dgv_PreviewData.TabIndex = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 286.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 92.09039!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.909605!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 89.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Edit, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox2, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_Close, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.DataGridView1, 0, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 497)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(836, 83)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'btn_Edit
        '
        Me.btn_Edit.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btn_Edit.Location = New System.Drawing.Point(639, 48)
        Me.btn_Edit.Name = "btn_Edit"
        Me.btn_Edit.Size = New System.Drawing.Size(83, 32)
        Me.btn_Edit.TabIndex = 1
        Me.btn_Edit.Text = "Save"
        Me.btn_Edit.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_FileName)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.rb_CurrentWB)
        Me.GroupBox2.Controls.Add(Me.rb_NewWorkbook)
        Me.GroupBox2.Controls.Add(Me.txt_FolderPath)
        Me.GroupBox2.Controls.Add(Me.btn_BrowseForFolder)
        Me.GroupBox2.Location = New System.Drawing.Point(289, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(317, 77)
        Me.GroupBox2.TabIndex = 41
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Save In :"
        '
        'txt_FileName
        '
        Me.txt_FileName.Location = New System.Drawing.Point(79, 55)
        Me.txt_FileName.Name = "txt_FileName"
        Me.txt_FileName.Size = New System.Drawing.Size(238, 20)
        Me.txt_FileName.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "File Name :"
        '
        'rb_CurrentWB
        '
        Me.rb_CurrentWB.AutoSize = True
        Me.rb_CurrentWB.Checked = True
        Me.rb_CurrentWB.Location = New System.Drawing.Point(53, 11)
        Me.rb_CurrentWB.Name = "rb_CurrentWB"
        Me.rb_CurrentWB.Size = New System.Drawing.Size(112, 17)
        Me.rb_CurrentWB.TabIndex = 18
        Me.rb_CurrentWB.TabStop = True
        Me.rb_CurrentWB.Text = "Current Workbook"
        Me.rb_CurrentWB.UseVisualStyleBackColor = True
        '
        'rb_NewWorkbook
        '
        Me.rb_NewWorkbook.AutoSize = True
        Me.rb_NewWorkbook.Location = New System.Drawing.Point(204, 10)
        Me.rb_NewWorkbook.Name = "rb_NewWorkbook"
        Me.rb_NewWorkbook.Size = New System.Drawing.Size(100, 17)
        Me.rb_NewWorkbook.TabIndex = 1
        Me.rb_NewWorkbook.Text = "New Workbook"
        Me.rb_NewWorkbook.UseVisualStyleBackColor = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(16, 32)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(196, 20)
        Me.txt_FolderPath.TabIndex = 17
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(218, 30)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 16
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        '
        'btn_Close
        '
        Me.btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Close.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btn_Close.Location = New System.Drawing.Point(728, 48)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.Size = New System.Drawing.Size(105, 32)
        Me.btn_Close.TabIndex = 0
        Me.btn_Close.Text = "Close"
        Me.btn_Close.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(3, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(240, 77)
        Me.DataGridView1.TabIndex = 42
        Me.DataGridView1.Visible = False
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 4
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 53.55191!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.44809!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 79.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 128.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.btn_DeleteUnwantedRows, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Btn_EditData, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btn_Validate, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btn_View, 2, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 460)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(380, 27)
        Me.TableLayoutPanel5.TabIndex = 44
        '
        'btn_DeleteUnwantedRows
        '
        Me.btn_DeleteUnwantedRows.Location = New System.Drawing.Point(3, 3)
        Me.btn_DeleteUnwantedRows.Name = "btn_DeleteUnwantedRows"
        Me.btn_DeleteUnwantedRows.Size = New System.Drawing.Size(86, 21)
        Me.btn_DeleteUnwantedRows.TabIndex = 50
        Me.btn_DeleteUnwantedRows.Text = "Delete rows"
        Me.btn_DeleteUnwantedRows.UseVisualStyleBackColor = True
        '
        'Btn_EditData
        '
        Me.Btn_EditData.Location = New System.Drawing.Point(95, 3)
        Me.Btn_EditData.Name = "Btn_EditData"
        Me.Btn_EditData.Size = New System.Drawing.Size(74, 21)
        Me.Btn_EditData.TabIndex = 19
        Me.Btn_EditData.Text = "Edit"
        Me.Btn_EditData.UseVisualStyleBackColor = True
        '
        'btn_Validate
        '
        Me.btn_Validate.Location = New System.Drawing.Point(254, 3)
        Me.btn_Validate.Name = "btn_Validate"
        Me.btn_Validate.Size = New System.Drawing.Size(75, 21)
        Me.btn_Validate.TabIndex = 51
        Me.btn_Validate.Text = "Validate"
        Me.btn_Validate.UseVisualStyleBackColor = True
        '
        'btn_View
        '
        Me.btn_View.Location = New System.Drawing.Point(175, 3)
        Me.btn_View.Name = "btn_View"
        Me.btn_View.Size = New System.Drawing.Size(73, 21)
        Me.btn_View.TabIndex = 52
        Me.btn_View.Text = "View"
        Me.btn_View.UseVisualStyleBackColor = True
        '
        'CreateLedgerToolStripMenuItem
        '
        Me.CreateLedgerToolStripMenuItem.Name = "CreateLedgerToolStripMenuItem"
        Me.CreateLedgerToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CreateLedgerToolStripMenuItem.Text = "Create Ledger"
        '
        'PasteRowToolStripMenuItem
        '
        Me.PasteRowToolStripMenuItem.Name = "PasteRowToolStripMenuItem"
        Me.PasteRowToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.PasteRowToolStripMenuItem.Text = "Paste Row"
        '
        'CopyRowToolStripMenuItem
        '
        Me.CopyRowToolStripMenuItem.Name = "CopyRowToolStripMenuItem"
        Me.CopyRowToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CopyRowToolStripMenuItem.Text = "Copy Row"
        '
        'DeleteRowToolStripMenuItem
        '
        Me.DeleteRowToolStripMenuItem.Name = "DeleteRowToolStripMenuItem"
        Me.DeleteRowToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.DeleteRowToolStripMenuItem.Text = "Delete Row"
        '
        'tsm_InsertRowMenu
        '
        Me.tsm_InsertRowMenu.Name = "tsm_InsertRowMenu"
        Me.tsm_InsertRowMenu.Size = New System.Drawing.Size(147, 22)
        Me.tsm_InsertRowMenu.Text = "Insert Row"
        '
        'cms_InsertRow
        '
        Me.cms_InsertRow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_InsertRowMenu, Me.DeleteRowToolStripMenuItem, Me.CopyRowToolStripMenuItem, Me.PasteRowToolStripMenuItem, Me.CreateLedgerToolStripMenuItem, Me.ViewToolStripMenuItem})
        Me.cms_InsertRow.Name = "cms_InsertRow"
        Me.cms_InsertRow.Size = New System.Drawing.Size(148, 136)
        Me.cms_InsertRow.Text = "Insert Row"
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
        'Corresponding_Led
        '
        Me.Corresponding_Led.HeaderText = "Corresponding_Ledger"
        Me.Corresponding_Led.Name = "Corresponding_Led"
        Me.Corresponding_Led.Visible = False
        Me.Corresponding_Led.Width = 139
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
        'TransType
        '
        Me.TransType.HeaderText = "Trans Type(Cheque/Others)"
        Me.TransType.Items.AddRange(New Object() {"ATM", "Cash", "Cheque", "Card", "ECS", "Electronic Cheque", "Electronic DD/PO", "e-Fund Transfer", "Others"})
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
        Me.LedgerWiseNarration.HeaderText = "Ledger Wise Narration"
        Me.LedgerWiseNarration.Name = "LedgerWiseNarration"
        Me.LedgerWiseNarration.Visible = False
        Me.LedgerWiseNarration.Width = 138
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
        Me.GSTRegisterationType.Name = "GSTRegisterationType"
        Me.GSTRegisterationType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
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
        'Frm_ServiceJvSinglerow_Preview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(874, 583)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "Frm_ServiceJvSinglerow_Preview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Frm_Service/Jv_Preview"
        Me.grp_CreateLedgers.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgv_PreviewData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.cms_InsertRow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_CreateLedgers As Button
    Friend WithEvents grp_CreateLedgers As GroupBox
    Friend WithEvents rb_LoadTallyData As RadioButton
    Friend WithEvents rb_Manual As RadioButton
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txt_BankName As TextBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents dgv_PreviewData As DataGridView
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents btn_Edit As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txt_FileName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents rb_CurrentWB As RadioButton
    Friend WithEvents rb_NewWorkbook As RadioButton
    Friend WithEvents txt_FolderPath As TextBox
    Friend WithEvents btn_BrowseForFolder As Button
    Friend WithEvents btn_Close As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents btn_DeleteUnwantedRows As Button
    Friend WithEvents Btn_EditData As Button
    Friend WithEvents btn_Validate As Button
    Friend WithEvents btn_View As Button
    Friend WithEvents CreateLedgerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteRowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyRowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteRowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsm_InsertRowMenu As ToolStripMenuItem
    Friend WithEvents cms_InsertRow As ContextMenuStrip
    Friend WithEvents ViewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents SlNo As DataGridViewTextBoxColumn
    Friend WithEvents TrDate As DataGridViewTextBoxColumn
    Friend WithEvents Corresponding_Led As DataGridViewTextBoxColumn
    Friend WithEvents VchType As DataGridViewTextBoxColumn
    Friend WithEvents VchNumber As DataGridViewTextBoxColumn
    Friend WithEvents Debit As DataGridViewTextBoxColumn
    Friend WithEvents Credit As DataGridViewTextBoxColumn
    Friend WithEvents TransType As DataGridViewComboBoxColumn
    Friend WithEvents CostCategory As DataGridViewTextBoxColumn
    Friend WithEvents CostCentre As DataGridViewTextBoxColumn
    Friend WithEvents CCDebit As DataGridViewTextBoxColumn
    Friend WithEvents CCCredit As DataGridViewTextBoxColumn
    Friend WithEvents BillType As DataGridViewTextBoxColumn
    Friend WithEvents RefName As DataGridViewTextBoxColumn
    Friend WithEvents BWDebit As DataGridViewTextBoxColumn
    Friend WithEvents BWCredit As DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod As DataGridViewTextBoxColumn
    Friend WithEvents BillDueDate As DataGridViewTextBoxColumn
    Friend WithEvents Narration As DataGridViewTextBoxColumn
    Friend WithEvents LedgerWiseNarration As DataGridViewTextBoxColumn
    Friend WithEvents ReferenceNo As DataGridViewTextBoxColumn
    Friend WithEvents ValueDate As DataGridViewTextBoxColumn
    Friend WithEvents ChequeNo As DataGridViewTextBoxColumn
    Friend WithEvents PartyLedgerName As DataGridViewTextBoxColumn
    Friend WithEvents Address As DataGridViewTextBoxColumn
    Friend WithEvents StateName As DataGridViewTextBoxColumn
    Friend WithEvents Country As DataGridViewTextBoxColumn
    Friend WithEvents GSTIN As DataGridViewTextBoxColumn
    Friend WithEvents PAN As DataGridViewTextBoxColumn
    Friend WithEvents PlaceofSupply As DataGridViewTextBoxColumn
    Friend WithEvents CSTNo As DataGridViewTextBoxColumn
    Friend WithEvents VATTinNo As DataGridViewTextBoxColumn
    Friend WithEvents SupplierDate As DataGridViewTextBoxColumn
    Friend WithEvents SupplierInvoice As DataGridViewTextBoxColumn
    Friend WithEvents IsAdvanceReceipt As DataGridViewTextBoxColumn
    Friend WithEvents GSTRegisterationType As DataGridViewTextBoxColumn
    Friend WithEvents BuyerName As DataGridViewTextBoxColumn
    Friend WithEvents EnteredBy As DataGridViewTextBoxColumn
End Class
