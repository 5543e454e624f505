<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ContraRegisters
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ContraRegisters))
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_VoucherType = New System.Windows.Forms.CheckBox()
        Me.Chk_VoucherNumber = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyTaxRegNo = New System.Windows.Forms.CheckBox()
        Me.Chk_PAN = New System.Windows.Forms.CheckBox()
        Me.Chk_CSTNumber = New System.Windows.Forms.CheckBox()
        Me.Chk_ServiceTaxRegNo = New System.Windows.Forms.CheckBox()
        Me.Chk_ExRegNo = New System.Windows.Forms.CheckBox()
        Me.Chk_VoucherNarration = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_PartyAddr = New System.Windows.Forms.CheckBox()
        Me.Chk_VchRefNo = New System.Windows.Forms.CheckBox()
        Me.Chk_QuantityDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_Alternateunits = New System.Windows.Forms.CheckBox()
        Me.Chk_RateDetails = New System.Windows.Forms.CheckBox()
        Me.Chk_ItemValue = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Input.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Outwards Value"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Cls Value"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Cls Rate"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Cls Qty"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Outwards Perc"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Outwards Grs Profit"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Outwards Cons"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Outwards Rate"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Outwards Qty"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        '
        'Chk_VoucherType
        '
        Me.Chk_VoucherType.AutoSize = True
        Me.Chk_VoucherType.Location = New System.Drawing.Point(192, 29)
        Me.Chk_VoucherType.Name = "Chk_VoucherType"
        Me.Chk_VoucherType.Size = New System.Drawing.Size(93, 17)
        Me.Chk_VoucherType.TabIndex = 20
        Me.Chk_VoucherType.Text = "Voucher Type"
        Me.Chk_VoucherType.UseVisualStyleBackColor = True
        '
        'Chk_VoucherNumber
        '
        Me.Chk_VoucherNumber.AutoSize = True
        Me.Chk_VoucherNumber.Location = New System.Drawing.Point(313, 29)
        Me.Chk_VoucherNumber.Name = "Chk_VoucherNumber"
        Me.Chk_VoucherNumber.Size = New System.Drawing.Size(106, 17)
        Me.Chk_VoucherNumber.TabIndex = 21
        Me.Chk_VoucherNumber.Text = "Voucher Number"
        Me.Chk_VoucherNumber.UseVisualStyleBackColor = True
        '
        'Chk_PartyTaxRegNo
        '
        Me.Chk_PartyTaxRegNo.AutoSize = True
        Me.Chk_PartyTaxRegNo.Location = New System.Drawing.Point(313, 75)
        Me.Chk_PartyTaxRegNo.Name = "Chk_PartyTaxRegNo"
        Me.Chk_PartyTaxRegNo.Size = New System.Drawing.Size(177, 17)
        Me.Chk_PartyTaxRegNo.TabIndex = 26
        Me.Chk_PartyTaxRegNo.Text = "Party's Tax Registration Number"
        Me.Chk_PartyTaxRegNo.UseVisualStyleBackColor = True
        '
        'Chk_PAN
        '
        Me.Chk_PAN.AutoSize = True
        Me.Chk_PAN.Location = New System.Drawing.Point(192, 52)
        Me.Chk_PAN.Name = "Chk_PAN"
        Me.Chk_PAN.Size = New System.Drawing.Size(48, 17)
        Me.Chk_PAN.TabIndex = 27
        Me.Chk_PAN.Text = "PAN"
        Me.Chk_PAN.UseVisualStyleBackColor = True
        '
        'Chk_CSTNumber
        '
        Me.Chk_CSTNumber.AutoSize = True
        Me.Chk_CSTNumber.Location = New System.Drawing.Point(313, 52)
        Me.Chk_CSTNumber.Name = "Chk_CSTNumber"
        Me.Chk_CSTNumber.Size = New System.Drawing.Size(87, 17)
        Me.Chk_CSTNumber.TabIndex = 28
        Me.Chk_CSTNumber.Text = "CST Number"
        Me.Chk_CSTNumber.UseVisualStyleBackColor = True
        '
        'Chk_ServiceTaxRegNo
        '
        Me.Chk_ServiceTaxRegNo.AutoSize = True
        Me.Chk_ServiceTaxRegNo.Location = New System.Drawing.Point(313, 98)
        Me.Chk_ServiceTaxRegNo.Name = "Chk_ServiceTaxRegNo"
        Me.Chk_ServiceTaxRegNo.Size = New System.Drawing.Size(182, 17)
        Me.Chk_ServiceTaxRegNo.TabIndex = 29
        Me.Chk_ServiceTaxRegNo.Text = "Service Tax Registration Number"
        Me.Chk_ServiceTaxRegNo.UseVisualStyleBackColor = True
        '
        'Chk_ExRegNo
        '
        Me.Chk_ExRegNo.AutoSize = True
        Me.Chk_ExRegNo.Location = New System.Drawing.Point(24, 75)
        Me.Chk_ExRegNo.Name = "Chk_ExRegNo"
        Me.Chk_ExRegNo.Size = New System.Drawing.Size(156, 17)
        Me.Chk_ExRegNo.TabIndex = 30
        Me.Chk_ExRegNo.Text = "Excise Registration Number"
        Me.Chk_ExRegNo.UseVisualStyleBackColor = True
        '
        'Chk_VoucherNarration
        '
        Me.Chk_VoucherNarration.AutoSize = True
        Me.Chk_VoucherNarration.Location = New System.Drawing.Point(192, 75)
        Me.Chk_VoucherNarration.Name = "Chk_VoucherNarration"
        Me.Chk_VoucherNarration.Size = New System.Drawing.Size(112, 17)
        Me.Chk_VoucherNarration.TabIndex = 31
        Me.Chk_VoucherNarration.Text = "Voucher Narration"
        Me.Chk_VoucherNarration.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(6, 211)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 21
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Chk_SelectAll)
        Me.Input.Controls.Add(Me.GroupBox2)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Controls.Add(Me.DGV_Display)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(511, 266)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_PartyAddr)
        Me.GroupBox2.Controls.Add(Me.Chk_VoucherType)
        Me.GroupBox2.Controls.Add(Me.Chk_VoucherNumber)
        Me.GroupBox2.Controls.Add(Me.Chk_VchRefNo)
        Me.GroupBox2.Controls.Add(Me.Chk_PartyTaxRegNo)
        Me.GroupBox2.Controls.Add(Me.Chk_PAN)
        Me.GroupBox2.Controls.Add(Me.Chk_CSTNumber)
        Me.GroupBox2.Controls.Add(Me.Chk_ServiceTaxRegNo)
        Me.GroupBox2.Controls.Add(Me.Chk_ExRegNo)
        Me.GroupBox2.Controls.Add(Me.Chk_VoucherNarration)
        Me.GroupBox2.Controls.Add(Me.Chk_QuantityDetails)
        Me.GroupBox2.Controls.Add(Me.Chk_Alternateunits)
        Me.GroupBox2.Controls.Add(Me.Chk_RateDetails)
        Me.GroupBox2.Controls.Add(Me.Chk_ItemValue)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 61)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(498, 147)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show"
        '
        'Chk_PartyAddr
        '
        Me.Chk_PartyAddr.AutoSize = True
        Me.Chk_PartyAddr.Location = New System.Drawing.Point(24, 29)
        Me.Chk_PartyAddr.Name = "Chk_PartyAddr"
        Me.Chk_PartyAddr.Size = New System.Drawing.Size(91, 17)
        Me.Chk_PartyAddr.TabIndex = 19
        Me.Chk_PartyAddr.Text = "Party Address"
        Me.Chk_PartyAddr.UseVisualStyleBackColor = True
        '
        'Chk_VchRefNo
        '
        Me.Chk_VchRefNo.AutoSize = True
        Me.Chk_VchRefNo.Location = New System.Drawing.Point(24, 52)
        Me.Chk_VchRefNo.Name = "Chk_VchRefNo"
        Me.Chk_VchRefNo.Size = New System.Drawing.Size(159, 17)
        Me.Chk_VchRefNo.TabIndex = 24
        Me.Chk_VchRefNo.Text = "Voucher Reference Number"
        Me.Chk_VchRefNo.UseVisualStyleBackColor = True
        '
        'Chk_QuantityDetails
        '
        Me.Chk_QuantityDetails.AutoSize = True
        Me.Chk_QuantityDetails.Location = New System.Drawing.Point(24, 98)
        Me.Chk_QuantityDetails.Name = "Chk_QuantityDetails"
        Me.Chk_QuantityDetails.Size = New System.Drawing.Size(100, 17)
        Me.Chk_QuantityDetails.TabIndex = 35
        Me.Chk_QuantityDetails.Text = "Quantity Details"
        Me.Chk_QuantityDetails.UseVisualStyleBackColor = True
        '
        'Chk_Alternateunits
        '
        Me.Chk_Alternateunits.AutoSize = True
        Me.Chk_Alternateunits.Location = New System.Drawing.Point(192, 98)
        Me.Chk_Alternateunits.Name = "Chk_Alternateunits"
        Me.Chk_Alternateunits.Size = New System.Drawing.Size(95, 17)
        Me.Chk_Alternateunits.TabIndex = 36
        Me.Chk_Alternateunits.Text = "Alternate Units"
        Me.Chk_Alternateunits.UseVisualStyleBackColor = True
        '
        'Chk_RateDetails
        '
        Me.Chk_RateDetails.AutoSize = True
        Me.Chk_RateDetails.Location = New System.Drawing.Point(24, 121)
        Me.Chk_RateDetails.Name = "Chk_RateDetails"
        Me.Chk_RateDetails.Size = New System.Drawing.Size(84, 17)
        Me.Chk_RateDetails.TabIndex = 37
        Me.Chk_RateDetails.Text = "Rate Details"
        Me.Chk_RateDetails.UseVisualStyleBackColor = True
        '
        'Chk_ItemValue
        '
        Me.Chk_ItemValue.AutoSize = True
        Me.Chk_ItemValue.Location = New System.Drawing.Point(192, 121)
        Me.Chk_ItemValue.Name = "Chk_ItemValue"
        Me.Chk_ItemValue.Size = New System.Drawing.Size(76, 17)
        Me.Chk_ItemValue.TabIndex = 38
        Me.Chk_ItemValue.Text = "Item Value"
        Me.Chk_ItemValue.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_Summary)
        Me.GroupBox1.Controls.Add(Me.Rb_Details)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(498, 48)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Option"
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(178, 20)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary.TabIndex = 22
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Checked = True
        Me.Rb_Details.Location = New System.Drawing.Point(89, 21)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details.TabIndex = 21
        Me.Rb_Details.TabStop = True
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column6, Me.Column3, Me.Column4, Me.Column7, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.Column15, Me.Column16, Me.Column29, Me.Column30, Me.Column31, Me.Column32, Me.Column33})
        Me.DGV_Display.Location = New System.Drawing.Point(6, 229)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.Size = New System.Drawing.Size(498, 33)
        Me.DGV_Display.TabIndex = 19
        Me.DGV_Display.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        '
        '
        '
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
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(519, 297)
        Me.TabControl1.TabIndex = 4
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Inwards Value"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Inwards Rate"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Cl Cr"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Cl Dr"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Trans Cr"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Trans Dr"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 350
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(525, 351)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 306)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(519, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(442, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(3, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(74, 36)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(362, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Date"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column6
        '
        Me.Column6.HeaderText = "Particulars"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Address"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "Vch Type"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "Vch No"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column10
        '
        Me.Column10.HeaderText = "Vch Ref"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "TIN/Sales "
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        Me.Column12.HeaderText = "Service Tax"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column13
        '
        Me.Column13.HeaderText = "Ex Reg No"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        '
        'Column14
        '
        Me.Column14.HeaderText = "PAN No"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        '
        'Column15
        '
        Me.Column15.HeaderText = "CST No"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        '
        'Column16
        '
        Me.Column16.HeaderText = "Narr"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        '
        'Column29
        '
        Me.Column29.HeaderText = "Qty"
        Me.Column29.Name = "Column29"
        Me.Column29.ReadOnly = True
        '
        'Column30
        '
        Me.Column30.HeaderText = "Alt.Units"
        Me.Column30.Name = "Column30"
        Me.Column30.ReadOnly = True
        '
        'Column31
        '
        Me.Column31.HeaderText = "Rate"
        Me.Column31.Name = "Column31"
        Me.Column31.ReadOnly = True
        '
        'Column32
        '
        Me.Column32.HeaderText = "Value"
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        '
        'Column33
        '
        Me.Column33.HeaderText = "Gross Total"
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        '
        'Frm_ContraRegisters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 351)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ContraRegisters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registers - Columnar"
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_VoucherType As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VoucherNumber As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PartyTaxRegNo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PAN As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CSTNumber As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ServiceTaxRegNo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ExRegNo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VoucherNarration As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_QuantityDetails As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Alternateunits As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_RateDetails As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ItemValue As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Chk_PartyAddr As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VchRefNo As System.Windows.Forms.CheckBox
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
