<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_SalesVchFormView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SalesVchFormView))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txt_VchTypes = New System.Windows.Forms.TextBox()
        Me.txt_PlaceOfSupply = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_GSTRegType = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txt_GSTIN = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_Description = New System.Windows.Forms.RichTextBox()
        Me.txt_Credit = New System.Windows.Forms.TextBox()
        Me.txt_Debit = New System.Windows.Forms.TextBox()
        Me.txt_VoucherNumber = New System.Windows.Forms.TextBox()
        Me.dtp_Date = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_LedgerName = New System.Windows.Forms.TextBox()
        Me.cb_LedgerName = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_Address = New System.Windows.Forms.RichTextBox()
        Me.txt_SupInvoice = New System.Windows.Forms.TextBox()
        Me.txt_SupDate = New System.Windows.Forms.TextBox()
        Me.txt_CostCentre = New System.Windows.Forms.TextBox()
        Me.txt_VAtTinNo = New System.Windows.Forms.TextBox()
        Me.txt_CSTNo = New System.Windows.Forms.TextBox()
        Me.txt_BuyerName = New System.Windows.Forms.TextBox()
        Me.txt_IsAdvRct = New System.Windows.Forms.TextBox()
        Me.txt_PAN = New System.Windows.Forms.TextBox()
        Me.txt_Country = New System.Windows.Forms.TextBox()
        Me.txt_Statename = New System.Windows.Forms.TextBox()
        Me.txt_PartyLedgerName = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_Previous = New System.Windows.Forms.Button()
        Me.btn_saveAndNext = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.dgv_SalesVchData = New System.Windows.Forms.DataGridView()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txt_TransactionType = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cb_TransType = New System.Windows.Forms.ComboBox()
        Me.cb_GStRegtype = New System.Windows.Forms.ComboBox()
        Me.txt_LedgerWiseNarration = New System.Windows.Forms.RichTextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txt_ReferenceNumber = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.dtp_ValueDate = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_EnteredBy = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txt_insNo = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cb_UOM = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txt_godown = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.cb_ItemName = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txt_Qty = New System.Windows.Forms.TextBox()
        Me.txt_Rate = New System.Windows.Forms.TextBox()
        Me.txt_LedgerItem = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.cb_BillType = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_RefName = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txt_BillDebit = New System.Windows.Forms.TextBox()
        Me.txt_BillCredit = New System.Windows.Forms.TextBox()
        Me.txt_CreditPeriod = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbl_CAt = New System.Windows.Forms.Label()
        Me.txt_CostCentres = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txt_CCDebit = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_CCCredit = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cb_CostCentres = New System.Windows.Forms.ComboBox()
        Me.txt_CostCategory = New System.Windows.Forms.TextBox()
        Me.cb_CostCategory = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.dgv_SalesVchData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txt_LedgerWiseNarration)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.cb_GStRegtype)
        Me.GroupBox1.Controls.Add(Me.txt_TransactionType)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cb_TransType)
        Me.GroupBox1.Controls.Add(Me.txt_VchTypes)
        Me.GroupBox1.Controls.Add(Me.txt_PlaceOfSupply)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.txt_GSTIN)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.txt_Description)
        Me.GroupBox1.Controls.Add(Me.txt_Credit)
        Me.GroupBox1.Controls.Add(Me.txt_Debit)
        Me.GroupBox1.Controls.Add(Me.txt_VoucherNumber)
        Me.GroupBox1.Controls.Add(Me.dtp_Date)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txt_LedgerName)
        Me.GroupBox1.Controls.Add(Me.cb_LedgerName)
        Me.GroupBox1.Controls.Add(Me.txt_GSTRegType)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(670, 318)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txt_VchTypes
        '
        Me.txt_VchTypes.Location = New System.Drawing.Point(125, 56)
        Me.txt_VchTypes.Name = "txt_VchTypes"
        Me.txt_VchTypes.Size = New System.Drawing.Size(197, 20)
        Me.txt_VchTypes.TabIndex = 24
        '
        'txt_PlaceOfSupply
        '
        Me.txt_PlaceOfSupply.Location = New System.Drawing.Point(126, 166)
        Me.txt_PlaceOfSupply.Name = "txt_PlaceOfSupply"
        Me.txt_PlaceOfSupply.Size = New System.Drawing.Size(197, 20)
        Me.txt_PlaceOfSupply.TabIndex = 21
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(29, 166)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(87, 13)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "Place of Supply :"
        '
        'txt_GSTRegType
        '
        Me.txt_GSTRegType.Location = New System.Drawing.Point(439, 131)
        Me.txt_GSTRegType.Name = "txt_GSTRegType"
        Me.txt_GSTRegType.Size = New System.Drawing.Size(197, 20)
        Me.txt_GSTRegType.TabIndex = 23
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(346, 134)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(85, 13)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = "GST Reg Type :"
        '
        'txt_GSTIN
        '
        Me.txt_GSTIN.Location = New System.Drawing.Point(125, 131)
        Me.txt_GSTIN.Name = "txt_GSTIN"
        Me.txt_GSTIN.Size = New System.Drawing.Size(197, 20)
        Me.txt_GSTIN.TabIndex = 19
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(29, 134)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(46, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "GSTIN :"
        '
        'txt_Description
        '
        Me.txt_Description.Location = New System.Drawing.Point(126, 201)
        Me.txt_Description.Name = "txt_Description"
        Me.txt_Description.Size = New System.Drawing.Size(509, 44)
        Me.txt_Description.TabIndex = 21
        Me.txt_Description.Text = ""
        '
        'txt_Credit
        '
        Me.txt_Credit.Location = New System.Drawing.Point(439, 95)
        Me.txt_Credit.Name = "txt_Credit"
        Me.txt_Credit.Size = New System.Drawing.Size(197, 20)
        Me.txt_Credit.TabIndex = 17
        '
        'txt_Debit
        '
        Me.txt_Debit.Location = New System.Drawing.Point(125, 95)
        Me.txt_Debit.Name = "txt_Debit"
        Me.txt_Debit.Size = New System.Drawing.Size(197, 20)
        Me.txt_Debit.TabIndex = 16
        '
        'txt_VoucherNumber
        '
        Me.txt_VoucherNumber.Location = New System.Drawing.Point(439, 60)
        Me.txt_VoucherNumber.Name = "txt_VoucherNumber"
        Me.txt_VoucherNumber.Size = New System.Drawing.Size(197, 20)
        Me.txt_VoucherNumber.TabIndex = 14
        '
        'dtp_Date
        '
        Me.dtp_Date.Location = New System.Drawing.Point(126, 20)
        Me.dtp_Date.Name = "dtp_Date"
        Me.dtp_Date.Size = New System.Drawing.Size(196, 20)
        Me.dtp_Date.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(346, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Credit :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(29, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Debit :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(346, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "VchNumber :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "VchType :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(346, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "LedgerName :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 204)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Narration :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Date :"
        '
        'txt_LedgerName
        '
        Me.txt_LedgerName.Location = New System.Drawing.Point(439, 23)
        Me.txt_LedgerName.Name = "txt_LedgerName"
        Me.txt_LedgerName.Size = New System.Drawing.Size(197, 20)
        Me.txt_LedgerName.TabIndex = 23
        '
        'cb_LedgerName
        '
        Me.cb_LedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_LedgerName.FormattingEnabled = True
        Me.cb_LedgerName.Location = New System.Drawing.Point(439, 23)
        Me.cb_LedgerName.Name = "cb_LedgerName"
        Me.cb_LedgerName.Size = New System.Drawing.Size(197, 21)
        Me.cb_LedgerName.TabIndex = 12
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 86.62421!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.3758!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(693, 417)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Dictionary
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
        Me.TabControl1.DisplayStyleProvider.Radius = 25
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(687, 355)
        Me.TabControl1.TabIndex = 48
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(679, 324)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(679, 324)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Additional details"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_EnteredBy)
        Me.GroupBox2.Controls.Add(Me.Label42)
        Me.GroupBox2.Controls.Add(Me.txt_insNo)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txt_ReferenceNumber)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.dtp_ValueDate)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txt_Address)
        Me.GroupBox2.Controls.Add(Me.txt_SupInvoice)
        Me.GroupBox2.Controls.Add(Me.txt_SupDate)
        Me.GroupBox2.Controls.Add(Me.txt_CostCentre)
        Me.GroupBox2.Controls.Add(Me.txt_VAtTinNo)
        Me.GroupBox2.Controls.Add(Me.txt_CSTNo)
        Me.GroupBox2.Controls.Add(Me.txt_BuyerName)
        Me.GroupBox2.Controls.Add(Me.txt_IsAdvRct)
        Me.GroupBox2.Controls.Add(Me.txt_PAN)
        Me.GroupBox2.Controls.Add(Me.txt_Country)
        Me.GroupBox2.Controls.Add(Me.txt_Statename)
        Me.GroupBox2.Controls.Add(Me.txt_PartyLedgerName)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(673, 318)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'txt_Address
        '
        Me.txt_Address.Location = New System.Drawing.Point(456, 15)
        Me.txt_Address.Name = "txt_Address"
        Me.txt_Address.Size = New System.Drawing.Size(197, 52)
        Me.txt_Address.TabIndex = 30
        Me.txt_Address.Text = ""
        '
        'txt_SupInvoice
        '
        Me.txt_SupInvoice.Location = New System.Drawing.Point(456, 177)
        Me.txt_SupInvoice.Name = "txt_SupInvoice"
        Me.txt_SupInvoice.Size = New System.Drawing.Size(197, 20)
        Me.txt_SupInvoice.TabIndex = 29
        '
        'txt_SupDate
        '
        Me.txt_SupDate.Location = New System.Drawing.Point(456, 145)
        Me.txt_SupDate.Name = "txt_SupDate"
        Me.txt_SupDate.Size = New System.Drawing.Size(197, 20)
        Me.txt_SupDate.TabIndex = 28
        '
        'txt_CostCentre
        '
        Me.txt_CostCentre.Location = New System.Drawing.Point(456, 111)
        Me.txt_CostCentre.Name = "txt_CostCentre"
        Me.txt_CostCentre.Size = New System.Drawing.Size(197, 20)
        Me.txt_CostCentre.TabIndex = 27
        '
        'txt_VAtTinNo
        '
        Me.txt_VAtTinNo.Location = New System.Drawing.Point(122, 177)
        Me.txt_VAtTinNo.Name = "txt_VAtTinNo"
        Me.txt_VAtTinNo.Size = New System.Drawing.Size(197, 20)
        Me.txt_VAtTinNo.TabIndex = 26
        '
        'txt_CSTNo
        '
        Me.txt_CSTNo.Location = New System.Drawing.Point(122, 114)
        Me.txt_CSTNo.Name = "txt_CSTNo"
        Me.txt_CSTNo.Size = New System.Drawing.Size(197, 20)
        Me.txt_CSTNo.TabIndex = 25
        '
        'txt_BuyerName
        '
        Me.txt_BuyerName.Location = New System.Drawing.Point(456, 82)
        Me.txt_BuyerName.Name = "txt_BuyerName"
        Me.txt_BuyerName.Size = New System.Drawing.Size(197, 20)
        Me.txt_BuyerName.TabIndex = 24
        '
        'txt_IsAdvRct
        '
        Me.txt_IsAdvRct.Location = New System.Drawing.Point(122, 211)
        Me.txt_IsAdvRct.Name = "txt_IsAdvRct"
        Me.txt_IsAdvRct.Size = New System.Drawing.Size(197, 20)
        Me.txt_IsAdvRct.TabIndex = 22
        '
        'txt_PAN
        '
        Me.txt_PAN.Location = New System.Drawing.Point(122, 145)
        Me.txt_PAN.Name = "txt_PAN"
        Me.txt_PAN.Size = New System.Drawing.Size(197, 20)
        Me.txt_PAN.TabIndex = 20
        '
        'txt_Country
        '
        Me.txt_Country.Location = New System.Drawing.Point(122, 82)
        Me.txt_Country.Name = "txt_Country"
        Me.txt_Country.Size = New System.Drawing.Size(197, 20)
        Me.txt_Country.TabIndex = 18
        '
        'txt_Statename
        '
        Me.txt_Statename.Location = New System.Drawing.Point(122, 51)
        Me.txt_Statename.Name = "txt_Statename"
        Me.txt_Statename.Size = New System.Drawing.Size(197, 20)
        Me.txt_Statename.TabIndex = 17
        '
        'txt_PartyLedgerName
        '
        Me.txt_PartyLedgerName.Location = New System.Drawing.Point(122, 19)
        Me.txt_PartyLedgerName.Name = "txt_PartyLedgerName"
        Me.txt_PartyLedgerName.Size = New System.Drawing.Size(197, 20)
        Me.txt_PartyLedgerName.TabIndex = 15
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(374, 85)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(71, 13)
        Me.Label25.TabIndex = 14
        Me.Label25.Text = "Buyer Name :"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(14, 214)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(101, 13)
        Me.Label23.TabIndex = 12
        Me.Label23.Text = "IsAdvanceReceipt :"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(356, 180)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(89, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Supplier Invoice :"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(368, 148)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(77, 13)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Supplier Date :"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(377, 114)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(68, 13)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Cost Centre :"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(43, 180)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(69, 13)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "VAT Tin No :"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(61, 111)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(51, 13)
        Me.Label18.TabIndex = 7
        Me.Label18.Text = "CST No :"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(77, 148)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(35, 13)
        Me.Label16.TabIndex = 5
        Me.Label16.Text = "PAN :"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(63, 85)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(49, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Country :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(43, 54)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(69, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "State Name :"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(394, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(51, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Address :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(17, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(98, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "PartyLedgerName :"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.11765!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.88235!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 104.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 72.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Previous, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_saveAndNext, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Cancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.dgv_SalesVchData, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 364)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(687, 50)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'btn_Previous
        '
        Me.btn_Previous.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Previous.Location = New System.Drawing.Point(3, 3)
        Me.btn_Previous.Name = "btn_Previous"
        Me.btn_Previous.Size = New System.Drawing.Size(91, 44)
        Me.btn_Previous.TabIndex = 1
        Me.btn_Previous.Text = "<< Prev"
        Me.btn_Previous.UseVisualStyleBackColor = True
        Me.btn_Previous.Visible = False
        '
        'btn_saveAndNext
        '
        Me.btn_saveAndNext.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_saveAndNext.Location = New System.Drawing.Point(513, 3)
        Me.btn_saveAndNext.Name = "btn_saveAndNext"
        Me.btn_saveAndNext.Size = New System.Drawing.Size(98, 44)
        Me.btn_saveAndNext.TabIndex = 0
        Me.btn_saveAndNext.Text = "Save && Next >>"
        Me.btn_saveAndNext.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Cancel.Location = New System.Drawing.Point(617, 3)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(67, 44)
        Me.btn_Cancel.TabIndex = 2
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'dgv_SalesVchData
        '
        Me.dgv_SalesVchData.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgv_SalesVchData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_SalesVchData.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgv_SalesVchData.Location = New System.Drawing.Point(100, 3)
        Me.dgv_SalesVchData.Name = "dgv_SalesVchData"
        Me.dgv_SalesVchData.Size = New System.Drawing.Size(73, 30)
        Me.dgv_SalesVchData.TabIndex = 3
        Me.dgv_SalesVchData.Visible = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'txt_TransactionType
        '
        Me.txt_TransactionType.Location = New System.Drawing.Point(439, 163)
        Me.txt_TransactionType.Name = "txt_TransactionType"
        Me.txt_TransactionType.Size = New System.Drawing.Size(197, 20)
        Me.txt_TransactionType.TabIndex = 30
        Me.txt_TransactionType.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(364, 166)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Trans Type :"
        '
        'cb_TransType
        '
        Me.cb_TransType.FormattingEnabled = True
        Me.cb_TransType.Items.AddRange(New Object() {"ATM", "Cash", "Cheque", "Card", "ECS", "Electronic Cheque", "Electronic DD/PO", "e-Fund Transfer", "Others"})
        Me.cb_TransType.Location = New System.Drawing.Point(439, 163)
        Me.cb_TransType.Name = "cb_TransType"
        Me.cb_TransType.Size = New System.Drawing.Size(196, 21)
        Me.cb_TransType.TabIndex = 31
        '
        'cb_GStRegtype
        '
        Me.cb_GStRegtype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GStRegtype.FormattingEnabled = True
        Me.cb_GStRegtype.Items.AddRange(New Object() {"Unknown", "Composition", "Consumer", "Regular", "Unregistered"})
        Me.cb_GStRegtype.Location = New System.Drawing.Point(439, 130)
        Me.cb_GStRegtype.Name = "cb_GStRegtype"
        Me.cb_GStRegtype.Size = New System.Drawing.Size(197, 21)
        Me.cb_GStRegtype.TabIndex = 32
        '
        'txt_LedgerWiseNarration
        '
        Me.txt_LedgerWiseNarration.Location = New System.Drawing.Point(126, 251)
        Me.txt_LedgerWiseNarration.Name = "txt_LedgerWiseNarration"
        Me.txt_LedgerWiseNarration.Size = New System.Drawing.Size(510, 44)
        Me.txt_LedgerWiseNarration.TabIndex = 34
        Me.txt_LedgerWiseNarration.Text = ""
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(4, 265)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(116, 13)
        Me.Label27.TabIndex = 33
        Me.Label27.Text = "Ledger wise Narration :"
        '
        'txt_ReferenceNumber
        '
        Me.txt_ReferenceNumber.Location = New System.Drawing.Point(456, 240)
        Me.txt_ReferenceNumber.Name = "txt_ReferenceNumber"
        Me.txt_ReferenceNumber.Size = New System.Drawing.Size(197, 20)
        Me.txt_ReferenceNumber.TabIndex = 40
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(365, 243)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(80, 13)
        Me.Label26.TabIndex = 39
        Me.Label26.Text = "Reference No :"
        '
        'dtp_ValueDate
        '
        Me.dtp_ValueDate.Location = New System.Drawing.Point(456, 211)
        Me.dtp_ValueDate.Name = "dtp_ValueDate"
        Me.dtp_ValueDate.Size = New System.Drawing.Size(197, 20)
        Me.dtp_ValueDate.TabIndex = 38
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(379, 214)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 13)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Value Date :"
        '
        'txt_EnteredBy
        '
        Me.txt_EnteredBy.Location = New System.Drawing.Point(122, 268)
        Me.txt_EnteredBy.Name = "txt_EnteredBy"
        Me.txt_EnteredBy.Size = New System.Drawing.Size(197, 20)
        Me.txt_EnteredBy.TabIndex = 44
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(47, 271)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(65, 13)
        Me.Label42.TabIndex = 43
        Me.Label42.Text = "Entered By :"
        '
        'txt_insNo
        '
        Me.txt_insNo.Location = New System.Drawing.Point(122, 240)
        Me.txt_insNo.Name = "txt_insNo"
        Me.txt_insNo.Size = New System.Drawing.Size(197, 20)
        Me.txt_insNo.TabIndex = 42
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(68, 243)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 41
        Me.Label10.Text = "Ins No :"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(679, 324)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Inv/CC/BW Details"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cb_UOM)
        Me.GroupBox5.Controls.Add(Me.Label41)
        Me.GroupBox5.Controls.Add(Me.txt_godown)
        Me.GroupBox5.Controls.Add(Me.Label36)
        Me.GroupBox5.Controls.Add(Me.cb_ItemName)
        Me.GroupBox5.Controls.Add(Me.Label37)
        Me.GroupBox5.Controls.Add(Me.Label38)
        Me.GroupBox5.Controls.Add(Me.Label39)
        Me.GroupBox5.Controls.Add(Me.Label40)
        Me.GroupBox5.Controls.Add(Me.txt_Qty)
        Me.GroupBox5.Controls.Add(Me.txt_Rate)
        Me.GroupBox5.Controls.Add(Me.txt_LedgerItem)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 207)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(654, 111)
        Me.GroupBox5.TabIndex = 58
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Bill Wise :"
        '
        'cb_UOM
        '
        Me.cb_UOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_UOM.FormattingEnabled = True
        Me.cb_UOM.Location = New System.Drawing.Point(430, 13)
        Me.cb_UOM.Name = "cb_UOM"
        Me.cb_UOM.Size = New System.Drawing.Size(197, 21)
        Me.cb_UOM.TabIndex = 53
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(371, 76)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(53, 13)
        Me.Label41.TabIndex = 51
        Me.Label41.Text = "Godown :"
        '
        'txt_godown
        '
        Me.txt_godown.Location = New System.Drawing.Point(430, 73)
        Me.txt_godown.Name = "txt_godown"
        Me.txt_godown.Size = New System.Drawing.Size(197, 20)
        Me.txt_godown.TabIndex = 52
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(303, 48)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(121, 13)
        Me.Label36.TabIndex = 48
        Me.Label36.Text = "Ledger (for Stock Item) :"
        '
        'cb_ItemName
        '
        Me.cb_ItemName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ItemName.FormattingEnabled = True
        Me.cb_ItemName.Items.AddRange(New Object() {"New Ref", "Agst Ref", "Advanced", "On Account"})
        Me.cb_ItemName.Location = New System.Drawing.Point(94, 13)
        Me.cb_ItemName.Name = "cb_ItemName"
        Me.cb_ItemName.Size = New System.Drawing.Size(197, 21)
        Me.cb_ItemName.TabIndex = 37
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(24, 17)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(64, 13)
        Me.Label37.TabIndex = 36
        Me.Label37.Text = "Item Name :"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(3, 76)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(85, 13)
        Me.Label38.TabIndex = 45
        Me.Label38.Text = "Rate/Tax Rate :"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(386, 17)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(38, 13)
        Me.Label39.TabIndex = 39
        Me.Label39.Text = "UOM :"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(36, 48)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(52, 13)
        Me.Label40.TabIndex = 42
        Me.Label40.Text = "Quantity :"
        '
        'txt_Qty
        '
        Me.txt_Qty.Location = New System.Drawing.Point(94, 45)
        Me.txt_Qty.Name = "txt_Qty"
        Me.txt_Qty.Size = New System.Drawing.Size(197, 20)
        Me.txt_Qty.TabIndex = 44
        '
        'txt_Rate
        '
        Me.txt_Rate.Location = New System.Drawing.Point(94, 73)
        Me.txt_Rate.Name = "txt_Rate"
        Me.txt_Rate.Size = New System.Drawing.Size(197, 20)
        Me.txt_Rate.TabIndex = 47
        '
        'txt_LedgerItem
        '
        Me.txt_LedgerItem.Location = New System.Drawing.Point(430, 45)
        Me.txt_LedgerItem.Name = "txt_LedgerItem"
        Me.txt_LedgerItem.Size = New System.Drawing.Size(197, 20)
        Me.txt_LedgerItem.TabIndex = 50
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label35)
        Me.GroupBox4.Controls.Add(Me.cb_BillType)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.Label34)
        Me.GroupBox4.Controls.Add(Me.txt_RefName)
        Me.GroupBox4.Controls.Add(Me.Label32)
        Me.GroupBox4.Controls.Add(Me.Label33)
        Me.GroupBox4.Controls.Add(Me.txt_BillDebit)
        Me.GroupBox4.Controls.Add(Me.txt_BillCredit)
        Me.GroupBox4.Controls.Add(Me.txt_CreditPeriod)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 92)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(654, 111)
        Me.GroupBox4.TabIndex = 57
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Bill Wise :"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(18, 80)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(73, 13)
        Me.Label35.TabIndex = 48
        Me.Label35.Text = "Credit Period :"
        '
        'cb_BillType
        '
        Me.cb_BillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BillType.FormattingEnabled = True
        Me.cb_BillType.Items.AddRange(New Object() {"New Ref", "Agst Ref", "Advanced", "On Account"})
        Me.cb_BillType.Location = New System.Drawing.Point(97, 14)
        Me.cb_BillType.Name = "cb_BillType"
        Me.cb_BillType.Size = New System.Drawing.Size(197, 21)
        Me.cb_BillType.TabIndex = 37
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(38, 17)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(53, 13)
        Me.Label31.TabIndex = 36
        Me.Label31.Text = "Bill Type :"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(371, 49)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(56, 13)
        Me.Label34.TabIndex = 45
        Me.Label34.Text = "Bill Credit :"
        '
        'txt_RefName
        '
        Me.txt_RefName.Location = New System.Drawing.Point(433, 19)
        Me.txt_RefName.Name = "txt_RefName"
        Me.txt_RefName.Size = New System.Drawing.Size(197, 20)
        Me.txt_RefName.TabIndex = 41
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(363, 22)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(64, 13)
        Me.Label32.TabIndex = 39
        Me.Label32.Text = "Ref. Name :"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(37, 49)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(54, 13)
        Me.Label33.TabIndex = 42
        Me.Label33.Text = "Bill Debit :"
        '
        'txt_BillDebit
        '
        Me.txt_BillDebit.Location = New System.Drawing.Point(97, 46)
        Me.txt_BillDebit.Name = "txt_BillDebit"
        Me.txt_BillDebit.Size = New System.Drawing.Size(197, 20)
        Me.txt_BillDebit.TabIndex = 44
        '
        'txt_BillCredit
        '
        Me.txt_BillCredit.Location = New System.Drawing.Point(433, 48)
        Me.txt_BillCredit.Name = "txt_BillCredit"
        Me.txt_BillCredit.Size = New System.Drawing.Size(197, 20)
        Me.txt_BillCredit.TabIndex = 47
        '
        'txt_CreditPeriod
        '
        Me.txt_CreditPeriod.Location = New System.Drawing.Point(97, 77)
        Me.txt_CreditPeriod.Name = "txt_CreditPeriod"
        Me.txt_CreditPeriod.Size = New System.Drawing.Size(197, 20)
        Me.txt_CreditPeriod.TabIndex = 50
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lbl_CAt)
        Me.GroupBox3.Controls.Add(Me.txt_CostCentres)
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.txt_CCDebit)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.txt_CCCredit)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.cb_CostCentres)
        Me.GroupBox3.Controls.Add(Me.txt_CostCategory)
        Me.GroupBox3.Controls.Add(Me.cb_CostCategory)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(654, 80)
        Me.GroupBox3.TabIndex = 56
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Cost Centres :"
        '
        'lbl_CAt
        '
        Me.lbl_CAt.AutoSize = True
        Me.lbl_CAt.Location = New System.Drawing.Point(13, 24)
        Me.lbl_CAt.Name = "lbl_CAt"
        Me.lbl_CAt.Size = New System.Drawing.Size(79, 13)
        Me.lbl_CAt.TabIndex = 24
        Me.lbl_CAt.Text = "Cost Category :"
        '
        'txt_CostCentres
        '
        Me.txt_CostCentres.Location = New System.Drawing.Point(433, 21)
        Me.txt_CostCentres.Name = "txt_CostCentres"
        Me.txt_CostCentres.Size = New System.Drawing.Size(197, 20)
        Me.txt_CostCentres.TabIndex = 29
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(359, 24)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(68, 13)
        Me.Label28.TabIndex = 27
        Me.Label28.Text = "Cost Centre :"
        '
        'txt_CCDebit
        '
        Me.txt_CCDebit.Location = New System.Drawing.Point(97, 51)
        Me.txt_CCDebit.Name = "txt_CCDebit"
        Me.txt_CCDebit.Size = New System.Drawing.Size(197, 20)
        Me.txt_CCDebit.TabIndex = 32
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(36, 54)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(55, 13)
        Me.Label29.TabIndex = 30
        Me.Label29.Text = "CC Debit :"
        '
        'txt_CCCredit
        '
        Me.txt_CCCredit.Location = New System.Drawing.Point(433, 51)
        Me.txt_CCCredit.Name = "txt_CCCredit"
        Me.txt_CCCredit.Size = New System.Drawing.Size(197, 20)
        Me.txt_CCCredit.TabIndex = 35
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(370, 54)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(57, 13)
        Me.Label30.TabIndex = 33
        Me.Label30.Text = "CC Credit :"
        '
        'cb_CostCentres
        '
        Me.cb_CostCentres.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCentres.FormattingEnabled = True
        Me.cb_CostCentres.Location = New System.Drawing.Point(433, 21)
        Me.cb_CostCentres.Name = "cb_CostCentres"
        Me.cb_CostCentres.Size = New System.Drawing.Size(197, 21)
        Me.cb_CostCentres.TabIndex = 28
        '
        'txt_CostCategory
        '
        Me.txt_CostCategory.Location = New System.Drawing.Point(97, 21)
        Me.txt_CostCategory.Name = "txt_CostCategory"
        Me.txt_CostCategory.Size = New System.Drawing.Size(197, 20)
        Me.txt_CostCategory.TabIndex = 26
        '
        'cb_CostCategory
        '
        Me.cb_CostCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CostCategory.FormattingEnabled = True
        Me.cb_CostCategory.Location = New System.Drawing.Point(97, 21)
        Me.cb_CostCategory.Name = "cb_CostCategory"
        Me.cb_CostCategory.Size = New System.Drawing.Size(197, 21)
        Me.cb_CostCategory.TabIndex = 25
        '
        'Frm_SalesVchFormView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(695, 418)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_SalesVchFormView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form View"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.dgv_SalesVchData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btn_Previous As System.Windows.Forms.Button
    Friend WithEvents btn_saveAndNext As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents txt_Description As System.Windows.Forms.RichTextBox
    Friend WithEvents txt_Credit As System.Windows.Forms.TextBox
    Friend WithEvents txt_Debit As System.Windows.Forms.TextBox
    Friend WithEvents txt_VoucherNumber As System.Windows.Forms.TextBox
    Friend WithEvents cb_LedgerName As System.Windows.Forms.ComboBox
    Friend WithEvents dtp_Date As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgv_SalesVchData As System.Windows.Forms.DataGridView
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_IsAdvRct As System.Windows.Forms.TextBox
    Friend WithEvents txt_PlaceOfSupply As System.Windows.Forms.TextBox
    Friend WithEvents txt_PAN As System.Windows.Forms.TextBox
    Friend WithEvents txt_GSTIN As System.Windows.Forms.TextBox
    Friend WithEvents txt_Country As System.Windows.Forms.TextBox
    Friend WithEvents txt_Statename As System.Windows.Forms.TextBox
    Friend WithEvents txt_PartyLedgerName As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_Address As System.Windows.Forms.RichTextBox
    Friend WithEvents txt_SupInvoice As System.Windows.Forms.TextBox
    Friend WithEvents txt_SupDate As System.Windows.Forms.TextBox
    Friend WithEvents txt_CostCentre As System.Windows.Forms.TextBox
    Friend WithEvents txt_VAtTinNo As System.Windows.Forms.TextBox
    Friend WithEvents txt_CSTNo As System.Windows.Forms.TextBox
    Friend WithEvents txt_BuyerName As System.Windows.Forms.TextBox
    Friend WithEvents txt_GSTRegType As System.Windows.Forms.TextBox
    Friend WithEvents txt_LedgerName As System.Windows.Forms.TextBox
    Friend WithEvents txt_VchTypes As System.Windows.Forms.TextBox
    Friend WithEvents txt_TransactionType As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cb_TransType As System.Windows.Forms.ComboBox
    Friend WithEvents cb_GStRegtype As System.Windows.Forms.ComboBox
    Friend WithEvents txt_LedgerWiseNarration As System.Windows.Forms.RichTextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txt_ReferenceNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents dtp_ValueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_EnteredBy As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents txt_insNo As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_UOM As System.Windows.Forms.ComboBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents txt_godown As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents cb_ItemName As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txt_Qty As System.Windows.Forms.TextBox
    Friend WithEvents txt_Rate As System.Windows.Forms.TextBox
    Friend WithEvents txt_LedgerItem As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cb_BillType As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txt_RefName As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txt_BillDebit As System.Windows.Forms.TextBox
    Friend WithEvents txt_BillCredit As System.Windows.Forms.TextBox
    Friend WithEvents txt_CreditPeriod As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_CAt As System.Windows.Forms.Label
    Friend WithEvents txt_CostCentres As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txt_CCDebit As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txt_CCCredit As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cb_CostCentres As System.Windows.Forms.ComboBox
    Friend WithEvents txt_CostCategory As System.Windows.Forms.TextBox
    Friend WithEvents cb_CostCategory As System.Windows.Forms.ComboBox
End Class
