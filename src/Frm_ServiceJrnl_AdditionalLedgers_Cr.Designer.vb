Partial Class Frm_ServiceJrnl_AdditionalLedgers_Cr
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ServiceJrnl_AdditionalLedgers_Cr))
        Me.Chk_LedgerName2 = New System.Windows.Forms.CheckBox()
        Me.Cbo_LedgerName2 = New System.Windows.Forms.ComboBox()
        Me.RB_Ledger9_Cr = New System.Windows.Forms.RadioButton()
        Me.Chk_LedgerNameAmt3 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cb_GSTSales = New System.Windows.Forms.ComboBox()
        Me.txt_GSTSales = New System.Windows.Forms.TextBox()
        Me.cb_CrAmt_AdLeg = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RB_Ledger1_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger1_Dr = New System.Windows.Forms.RadioButton()
        Me.chk_GSTSalesasHeader = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chk_GSTSalesOPtion = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger9_Dr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger5_Dr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger10_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger10_Dr = New System.Windows.Forms.RadioButton()
        Me.Chk_LedgerNameAmt4 = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Chk_LedgerName4 = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Cbo_LedgerNameAmt2 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Cbo_LedgerNameAmt4 = New System.Windows.Forms.ComboBox()
        Me.Cbo_LedgerName4 = New System.Windows.Forms.ComboBox()
        Me.Txt_LedgerName4 = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger2_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger2_Dr = New System.Windows.Forms.RadioButton()
        Me.chk_IGSTAsLedger = New System.Windows.Forms.CheckBox()
        Me.cb_IGSTAmt_AdLeg = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chk_IGSTOPtion = New System.Windows.Forms.CheckBox()
        Me.cb_IGSTLedger = New System.Windows.Forms.ComboBox()
        Me.txt_IGSTLedger = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger3_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger3_Dr = New System.Windows.Forms.RadioButton()
        Me.chk_CGSTasHeader = New System.Windows.Forms.CheckBox()
        Me.cb_CGSTAmt_AdLeg = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chk_CGSTOption = New System.Windows.Forms.CheckBox()
        Me.cb_CGSTLedger = New System.Windows.Forms.ComboBox()
        Me.txt_CGSTLedger = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger4_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger4_Dr = New System.Windows.Forms.RadioButton()
        Me.chk_SGSTAsLedger = New System.Windows.Forms.CheckBox()
        Me.cb_SGSTAmt_AdLeg = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.chk_SGSTOption = New System.Windows.Forms.CheckBox()
        Me.cb_SGSTLedger = New System.Windows.Forms.ComboBox()
        Me.txt_SGSTLedger = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger5_Cr = New System.Windows.Forms.RadioButton()
        Me.chk_CessAsHeader = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cb_CessAmt_AdLeg = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.chk_OthersOption = New System.Windows.Forms.CheckBox()
        Me.cb_CessLedger = New System.Windows.Forms.ComboBox()
        Me.txt_CessLedger = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger6_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger6_Dr = New System.Windows.Forms.RadioButton()
        Me.chk_discountAsHeader = New System.Windows.Forms.CheckBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.chk_discountOption = New System.Windows.Forms.CheckBox()
        Me.cb_discountAmt_AdLeg = New System.Windows.Forms.ComboBox()
        Me.cb_discountLedger = New System.Windows.Forms.ComboBox()
        Me.txt_DiscountLedger = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger7_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger7_Dr = New System.Windows.Forms.RadioButton()
        Me.Chk_LedgerNameAmt1 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Chk_LedgerName1 = New System.Windows.Forms.CheckBox()
        Me.Cbo_LedgerNameAmt1 = New System.Windows.Forms.ComboBox()
        Me.Cbo_LedgerName1 = New System.Windows.Forms.ComboBox()
        Me.Txt_LedgerName1 = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RB_Ledger8_Cr = New System.Windows.Forms.RadioButton()
        Me.RB_Ledger8_Dr = New System.Windows.Forms.RadioButton()
        Me.Chk_LedgerNameAmt2 = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Txt_LedgerName2 = New System.Windows.Forms.TextBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Chk_LedgerName3 = New System.Windows.Forms.CheckBox()
        Me.Cbo_LedgerNameAmt3 = New System.Windows.Forms.ComboBox()
        Me.Cbo_LedgerName3 = New System.Windows.Forms.ComboBox()
        Me.Txt_LedgerName3 = New System.Windows.Forms.TextBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Chk_LedgerName2
        '
        Me.Chk_LedgerName2.AutoSize = True
        Me.Chk_LedgerName2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerName2.Location = New System.Drawing.Point(146, 35)
        Me.Chk_LedgerName2.Name = "Chk_LedgerName2"
        Me.Chk_LedgerName2.Size = New System.Drawing.Size(152, 17)
        Me.Chk_LedgerName2.TabIndex = 103
        Me.Chk_LedgerName2.Text = "Column with LedgerNames"
        Me.Chk_LedgerName2.UseVisualStyleBackColor = True
        '
        'Cbo_LedgerName2
        '
        Me.Cbo_LedgerName2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerName2.FormattingEnabled = True
        Me.Cbo_LedgerName2.Location = New System.Drawing.Point(111, 10)
        Me.Cbo_LedgerName2.Name = "Cbo_LedgerName2"
        Me.Cbo_LedgerName2.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerName2.TabIndex = 100
        Me.Cbo_LedgerName2.Visible = False
        '
        'RB_Ledger9_Cr
        '
        Me.RB_Ledger9_Cr.AutoSize = True
        Me.RB_Ledger9_Cr.Checked = True
        Me.RB_Ledger9_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger9_Cr.Location = New System.Drawing.Point(679, 13)
        Me.RB_Ledger9_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger9_Cr.Name = "RB_Ledger9_Cr"
        Me.RB_Ledger9_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger9_Cr.TabIndex = 106
        Me.RB_Ledger9_Cr.TabStop = True
        Me.RB_Ledger9_Cr.Text = "Cr"
        Me.RB_Ledger9_Cr.UseVisualStyleBackColor = True
        '
        'Chk_LedgerNameAmt3
        '
        Me.Chk_LedgerNameAmt3.AutoSize = True
        Me.Chk_LedgerNameAmt3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerNameAmt3.Location = New System.Drawing.Point(461, 35)
        Me.Chk_LedgerNameAmt3.Name = "Chk_LedgerNameAmt3"
        Me.Chk_LedgerNameAmt3.Size = New System.Drawing.Size(139, 17)
        Me.Chk_LedgerNameAmt3.TabIndex = 104
        Me.Chk_LedgerNameAmt3.Text = "Header as LedgerName"
        Me.Chk_LedgerNameAmt3.UseVisualStyleBackColor = True
        Me.Chk_LedgerNameAmt3.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(9, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 96
        Me.Label7.Text = "Ledger 1:"
        '
        'cb_GSTSales
        '
        Me.cb_GSTSales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GSTSales.FormattingEnabled = True
        Me.cb_GSTSales.Location = New System.Drawing.Point(105, 10)
        Me.cb_GSTSales.Name = "cb_GSTSales"
        Me.cb_GSTSales.Size = New System.Drawing.Size(190, 21)
        Me.cb_GSTSales.TabIndex = 97
        Me.cb_GSTSales.Visible = False
        '
        'txt_GSTSales
        '
        Me.txt_GSTSales.Location = New System.Drawing.Point(105, 10)
        Me.txt_GSTSales.Name = "txt_GSTSales"
        Me.txt_GSTSales.Size = New System.Drawing.Size(190, 20)
        Me.txt_GSTSales.TabIndex = 100
        '
        'cb_CrAmt_AdLeg
        '
        Me.cb_CrAmt_AdLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CrAmt_AdLeg.FormattingEnabled = True
        Me.cb_CrAmt_AdLeg.Location = New System.Drawing.Point(408, 10)
        Me.cb_CrAmt_AdLeg.Name = "cb_CrAmt_AdLeg"
        Me.cb_CrAmt_AdLeg.Size = New System.Drawing.Size(190, 21)
        Me.cb_CrAmt_AdLeg.TabIndex = 99
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoScroll = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(746, 30)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(441, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(237, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Select Specific Amount Column for Ledgernames"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(91, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(191, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter/Select Ledgernames as per Tally"
        '
        'RB_Ledger1_Cr
        '
        Me.RB_Ledger1_Cr.AutoSize = True
        Me.RB_Ledger1_Cr.Checked = True
        Me.RB_Ledger1_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger1_Cr.Location = New System.Drawing.Point(672, 12)
        Me.RB_Ledger1_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger1_Cr.Name = "RB_Ledger1_Cr"
        Me.RB_Ledger1_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger1_Cr.TabIndex = 104
        Me.RB_Ledger1_Cr.TabStop = True
        Me.RB_Ledger1_Cr.Text = "Cr"
        Me.RB_Ledger1_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger1_Dr
        '
        Me.RB_Ledger1_Dr.AutoSize = True
        Me.RB_Ledger1_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger1_Dr.Location = New System.Drawing.Point(623, 12)
        Me.RB_Ledger1_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger1_Dr.Name = "RB_Ledger1_Dr"
        Me.RB_Ledger1_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger1_Dr.TabIndex = 103
        Me.RB_Ledger1_Dr.Text = "Dr"
        Me.RB_Ledger1_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger1_Dr.Visible = False
        '
        'chk_GSTSalesasHeader
        '
        Me.chk_GSTSalesasHeader.AutoSize = True
        Me.chk_GSTSalesasHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_GSTSalesasHeader.Location = New System.Drawing.Point(457, 35)
        Me.chk_GSTSalesasHeader.Name = "chk_GSTSalesasHeader"
        Me.chk_GSTSalesasHeader.Size = New System.Drawing.Size(139, 17)
        Me.chk_GSTSalesasHeader.TabIndex = 102
        Me.chk_GSTSalesasHeader.Text = "Header as LedgerName"
        Me.chk_GSTSalesasHeader.UseVisualStyleBackColor = True
        Me.chk_GSTSalesasHeader.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(338, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 13)
        Me.Label9.TabIndex = 98
        Me.Label9.Text = "Amount : "
        '
        'chk_GSTSalesOPtion
        '
        Me.chk_GSTSalesOPtion.AutoSize = True
        Me.chk_GSTSalesOPtion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_GSTSalesOPtion.Location = New System.Drawing.Point(140, 34)
        Me.chk_GSTSalesOPtion.Name = "chk_GSTSalesOPtion"
        Me.chk_GSTSalesOPtion.Size = New System.Drawing.Size(152, 17)
        Me.chk_GSTSalesOPtion.TabIndex = 101
        Me.chk_GSTSalesOPtion.Text = "Column with LedgerNames"
        Me.chk_GSTSalesOPtion.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB_Ledger1_Cr)
        Me.GroupBox1.Controls.Add(Me.RB_Ledger1_Dr)
        Me.GroupBox1.Controls.Add(Me.chk_GSTSalesasHeader)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.chk_GSTSalesOPtion)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cb_GSTSales)
        Me.GroupBox1.Controls.Add(Me.txt_GSTSales)
        Me.GroupBox1.Controls.Add(Me.cb_CrAmt_AdLeg)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 39)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'RB_Ledger9_Dr
        '
        Me.RB_Ledger9_Dr.AutoSize = True
        Me.RB_Ledger9_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger9_Dr.Location = New System.Drawing.Point(630, 13)
        Me.RB_Ledger9_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger9_Dr.Name = "RB_Ledger9_Dr"
        Me.RB_Ledger9_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger9_Dr.TabIndex = 105
        Me.RB_Ledger9_Dr.Text = "Dr"
        Me.RB_Ledger9_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger9_Dr.Visible = False
        '
        'RB_Ledger5_Dr
        '
        Me.RB_Ledger5_Dr.AutoSize = True
        Me.RB_Ledger5_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger5_Dr.Location = New System.Drawing.Point(623, 13)
        Me.RB_Ledger5_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger5_Dr.Name = "RB_Ledger5_Dr"
        Me.RB_Ledger5_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger5_Dr.TabIndex = 105
        Me.RB_Ledger5_Dr.Text = "Dr"
        Me.RB_Ledger5_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger5_Dr.Visible = False
        '
        'RB_Ledger10_Cr
        '
        Me.RB_Ledger10_Cr.AutoSize = True
        Me.RB_Ledger10_Cr.Checked = True
        Me.RB_Ledger10_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger10_Cr.Location = New System.Drawing.Point(679, 13)
        Me.RB_Ledger10_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger10_Cr.Name = "RB_Ledger10_Cr"
        Me.RB_Ledger10_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger10_Cr.TabIndex = 106
        Me.RB_Ledger10_Cr.TabStop = True
        Me.RB_Ledger10_Cr.Text = "Cr"
        Me.RB_Ledger10_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger10_Dr
        '
        Me.RB_Ledger10_Dr.AutoSize = True
        Me.RB_Ledger10_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger10_Dr.Location = New System.Drawing.Point(630, 13)
        Me.RB_Ledger10_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger10_Dr.Name = "RB_Ledger10_Dr"
        Me.RB_Ledger10_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger10_Dr.TabIndex = 105
        Me.RB_Ledger10_Dr.Text = "Dr"
        Me.RB_Ledger10_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger10_Dr.Visible = False
        '
        'Chk_LedgerNameAmt4
        '
        Me.Chk_LedgerNameAmt4.AutoSize = True
        Me.Chk_LedgerNameAmt4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerNameAmt4.Location = New System.Drawing.Point(461, 35)
        Me.Chk_LedgerNameAmt4.Name = "Chk_LedgerNameAmt4"
        Me.Chk_LedgerNameAmt4.Size = New System.Drawing.Size(139, 17)
        Me.Chk_LedgerNameAmt4.TabIndex = 104
        Me.Chk_LedgerNameAmt4.Text = "Header as LedgerName"
        Me.Chk_LedgerNameAmt4.UseVisualStyleBackColor = True
        Me.Chk_LedgerNameAmt4.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label15.Location = New System.Drawing.Point(17, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(58, 13)
        Me.Label15.TabIndex = 98
        Me.Label15.Text = "Ledger 10:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label16.Location = New System.Drawing.Point(344, 14)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(52, 13)
        Me.Label16.TabIndex = 101
        Me.Label16.Text = "Amount : "
        '
        'Chk_LedgerName4
        '
        Me.Chk_LedgerName4.AutoSize = True
        Me.Chk_LedgerName4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerName4.Location = New System.Drawing.Point(146, 35)
        Me.Chk_LedgerName4.Name = "Chk_LedgerName4"
        Me.Chk_LedgerName4.Size = New System.Drawing.Size(152, 17)
        Me.Chk_LedgerName4.TabIndex = 103
        Me.Chk_LedgerName4.Text = "Column with LedgerNames"
        Me.Chk_LedgerName4.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 363)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(752, 41)
        Me.Panel1.TabIndex = 24
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 108.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Btn_Cancel, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Btn_OK, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label21, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(752, 41)
        Me.TableLayoutPanel3.TabIndex = 21
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Cancel.Location = New System.Drawing.Point(647, 3)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(102, 35)
        Me.Btn_Cancel.TabIndex = 0
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_OK.Location = New System.Drawing.Point(540, 3)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(101, 35)
        Me.Btn_OK.TabIndex = 1
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Blue
        Me.Label21.Location = New System.Drawing.Point(3, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(319, 26)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "*Additional Ledgers - Cr :" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Column With LedgerNames " & _
    "should be entered/selected"
        '
        'Cbo_LedgerNameAmt2
        '
        Me.Cbo_LedgerNameAmt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerNameAmt2.FormattingEnabled = True
        Me.Cbo_LedgerNameAmt2.Location = New System.Drawing.Point(414, 10)
        Me.Cbo_LedgerNameAmt2.Name = "Cbo_LedgerNameAmt2"
        Me.Cbo_LedgerNameAmt2.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerNameAmt2.TabIndex = 99
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(17, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 98
        Me.Label8.Text = "Ledger 9:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(752, 404)
        Me.Panel2.TabIndex = 25
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(752, 404)
        Me.Panel3.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoScroll = True
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox10, 0, 10)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox2, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox4, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox5, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox6, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox7, 0, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox8, 0, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox9, 0, 9)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 12
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(752, 404)
        Me.TableLayoutPanel2.TabIndex = 101
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.RB_Ledger10_Cr)
        Me.GroupBox10.Controls.Add(Me.RB_Ledger10_Dr)
        Me.GroupBox10.Controls.Add(Me.Chk_LedgerNameAmt4)
        Me.GroupBox10.Controls.Add(Me.Label15)
        Me.GroupBox10.Controls.Add(Me.Label16)
        Me.GroupBox10.Controls.Add(Me.Chk_LedgerName4)
        Me.GroupBox10.Controls.Add(Me.Cbo_LedgerNameAmt4)
        Me.GroupBox10.Controls.Add(Me.Cbo_LedgerName4)
        Me.GroupBox10.Controls.Add(Me.Txt_LedgerName4)
        Me.GroupBox10.Location = New System.Drawing.Point(3, 609)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox10.TabIndex = 10
        Me.GroupBox10.TabStop = False
        '
        'Cbo_LedgerNameAmt4
        '
        Me.Cbo_LedgerNameAmt4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerNameAmt4.FormattingEnabled = True
        Me.Cbo_LedgerNameAmt4.Location = New System.Drawing.Point(414, 10)
        Me.Cbo_LedgerNameAmt4.Name = "Cbo_LedgerNameAmt4"
        Me.Cbo_LedgerNameAmt4.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerNameAmt4.TabIndex = 99
        '
        'Cbo_LedgerName4
        '
        Me.Cbo_LedgerName4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerName4.FormattingEnabled = True
        Me.Cbo_LedgerName4.Location = New System.Drawing.Point(111, 10)
        Me.Cbo_LedgerName4.Name = "Cbo_LedgerName4"
        Me.Cbo_LedgerName4.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerName4.TabIndex = 100
        Me.Cbo_LedgerName4.Visible = False
        '
        'Txt_LedgerName4
        '
        Me.Txt_LedgerName4.Location = New System.Drawing.Point(111, 11)
        Me.Txt_LedgerName4.Name = "Txt_LedgerName4"
        Me.Txt_LedgerName4.Size = New System.Drawing.Size(190, 20)
        Me.Txt_LedgerName4.TabIndex = 102
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RB_Ledger2_Cr)
        Me.GroupBox2.Controls.Add(Me.RB_Ledger2_Dr)
        Me.GroupBox2.Controls.Add(Me.chk_IGSTAsLedger)
        Me.GroupBox2.Controls.Add(Me.cb_IGSTAmt_AdLeg)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.chk_IGSTOPtion)
        Me.GroupBox2.Controls.Add(Me.cb_IGSTLedger)
        Me.GroupBox2.Controls.Add(Me.txt_IGSTLedger)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 102)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'RB_Ledger2_Cr
        '
        Me.RB_Ledger2_Cr.AutoSize = True
        Me.RB_Ledger2_Cr.Checked = True
        Me.RB_Ledger2_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger2_Cr.Location = New System.Drawing.Point(672, 14)
        Me.RB_Ledger2_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger2_Cr.Name = "RB_Ledger2_Cr"
        Me.RB_Ledger2_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger2_Cr.TabIndex = 106
        Me.RB_Ledger2_Cr.TabStop = True
        Me.RB_Ledger2_Cr.Text = "Cr"
        Me.RB_Ledger2_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger2_Dr
        '
        Me.RB_Ledger2_Dr.AutoSize = True
        Me.RB_Ledger2_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger2_Dr.Location = New System.Drawing.Point(623, 14)
        Me.RB_Ledger2_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger2_Dr.Name = "RB_Ledger2_Dr"
        Me.RB_Ledger2_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger2_Dr.TabIndex = 105
        Me.RB_Ledger2_Dr.Text = "Dr"
        Me.RB_Ledger2_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger2_Dr.Visible = False
        '
        'chk_IGSTAsLedger
        '
        Me.chk_IGSTAsLedger.AutoSize = True
        Me.chk_IGSTAsLedger.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_IGSTAsLedger.Location = New System.Drawing.Point(457, 34)
        Me.chk_IGSTAsLedger.Name = "chk_IGSTAsLedger"
        Me.chk_IGSTAsLedger.Size = New System.Drawing.Size(139, 17)
        Me.chk_IGSTAsLedger.TabIndex = 104
        Me.chk_IGSTAsLedger.Text = "Header as LedgerName"
        Me.chk_IGSTAsLedger.UseVisualStyleBackColor = True
        Me.chk_IGSTAsLedger.Visible = False
        '
        'cb_IGSTAmt_AdLeg
        '
        Me.cb_IGSTAmt_AdLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_IGSTAmt_AdLeg.FormattingEnabled = True
        Me.cb_IGSTAmt_AdLeg.Location = New System.Drawing.Point(408, 10)
        Me.cb_IGSTAmt_AdLeg.Name = "cb_IGSTAmt_AdLeg"
        Me.cb_IGSTAmt_AdLeg.Size = New System.Drawing.Size(190, 21)
        Me.cb_IGSTAmt_AdLeg.TabIndex = 99
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(9, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(52, 13)
        Me.Label10.TabIndex = 98
        Me.Label10.Text = "Ledger 2:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label17.Location = New System.Drawing.Point(338, 11)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(52, 13)
        Me.Label17.TabIndex = 101
        Me.Label17.Text = "Amount : "
        '
        'chk_IGSTOPtion
        '
        Me.chk_IGSTOPtion.AutoSize = True
        Me.chk_IGSTOPtion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_IGSTOPtion.Location = New System.Drawing.Point(140, 34)
        Me.chk_IGSTOPtion.Name = "chk_IGSTOPtion"
        Me.chk_IGSTOPtion.Size = New System.Drawing.Size(152, 17)
        Me.chk_IGSTOPtion.TabIndex = 103
        Me.chk_IGSTOPtion.Text = "Column with LedgerNames"
        Me.chk_IGSTOPtion.UseVisualStyleBackColor = True
        '
        'cb_IGSTLedger
        '
        Me.cb_IGSTLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_IGSTLedger.FormattingEnabled = True
        Me.cb_IGSTLedger.Location = New System.Drawing.Point(105, 10)
        Me.cb_IGSTLedger.Name = "cb_IGSTLedger"
        Me.cb_IGSTLedger.Size = New System.Drawing.Size(190, 21)
        Me.cb_IGSTLedger.TabIndex = 100
        Me.cb_IGSTLedger.Visible = False
        '
        'txt_IGSTLedger
        '
        Me.txt_IGSTLedger.Location = New System.Drawing.Point(105, 10)
        Me.txt_IGSTLedger.Name = "txt_IGSTLedger"
        Me.txt_IGSTLedger.Size = New System.Drawing.Size(190, 20)
        Me.txt_IGSTLedger.TabIndex = 102
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RB_Ledger3_Cr)
        Me.GroupBox3.Controls.Add(Me.RB_Ledger3_Dr)
        Me.GroupBox3.Controls.Add(Me.chk_CGSTasHeader)
        Me.GroupBox3.Controls.Add(Me.cb_CGSTAmt_AdLeg)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.chk_CGSTOption)
        Me.GroupBox3.Controls.Add(Me.cb_CGSTLedger)
        Me.GroupBox3.Controls.Add(Me.txt_CGSTLedger)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 165)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'RB_Ledger3_Cr
        '
        Me.RB_Ledger3_Cr.AutoSize = True
        Me.RB_Ledger3_Cr.Checked = True
        Me.RB_Ledger3_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger3_Cr.Location = New System.Drawing.Point(672, 13)
        Me.RB_Ledger3_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger3_Cr.Name = "RB_Ledger3_Cr"
        Me.RB_Ledger3_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger3_Cr.TabIndex = 108
        Me.RB_Ledger3_Cr.TabStop = True
        Me.RB_Ledger3_Cr.Text = "Cr"
        Me.RB_Ledger3_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger3_Dr
        '
        Me.RB_Ledger3_Dr.AutoSize = True
        Me.RB_Ledger3_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger3_Dr.Location = New System.Drawing.Point(623, 13)
        Me.RB_Ledger3_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger3_Dr.Name = "RB_Ledger3_Dr"
        Me.RB_Ledger3_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger3_Dr.TabIndex = 107
        Me.RB_Ledger3_Dr.Text = "Dr"
        Me.RB_Ledger3_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger3_Dr.Visible = False
        '
        'chk_CGSTasHeader
        '
        Me.chk_CGSTasHeader.AutoSize = True
        Me.chk_CGSTasHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_CGSTasHeader.Location = New System.Drawing.Point(456, 35)
        Me.chk_CGSTasHeader.Name = "chk_CGSTasHeader"
        Me.chk_CGSTasHeader.Size = New System.Drawing.Size(139, 17)
        Me.chk_CGSTasHeader.TabIndex = 106
        Me.chk_CGSTasHeader.Text = "Header as LedgerName"
        Me.chk_CGSTasHeader.UseVisualStyleBackColor = True
        Me.chk_CGSTasHeader.Visible = False
        '
        'cb_CGSTAmt_AdLeg
        '
        Me.cb_CGSTAmt_AdLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CGSTAmt_AdLeg.FormattingEnabled = True
        Me.cb_CGSTAmt_AdLeg.Location = New System.Drawing.Point(408, 11)
        Me.cb_CGSTAmt_AdLeg.Name = "cb_CGSTAmt_AdLeg"
        Me.cb_CGSTAmt_AdLeg.Size = New System.Drawing.Size(190, 21)
        Me.cb_CGSTAmt_AdLeg.TabIndex = 101
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(9, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 100
        Me.Label12.Text = "Ledger 3:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label18.Location = New System.Drawing.Point(338, 14)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 103
        Me.Label18.Text = "Amount : "
        '
        'chk_CGSTOption
        '
        Me.chk_CGSTOption.AutoSize = True
        Me.chk_CGSTOption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_CGSTOption.Location = New System.Drawing.Point(143, 35)
        Me.chk_CGSTOption.Name = "chk_CGSTOption"
        Me.chk_CGSTOption.Size = New System.Drawing.Size(152, 17)
        Me.chk_CGSTOption.TabIndex = 105
        Me.chk_CGSTOption.Text = "Column with LedgerNames"
        Me.chk_CGSTOption.UseVisualStyleBackColor = True
        '
        'cb_CGSTLedger
        '
        Me.cb_CGSTLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CGSTLedger.FormattingEnabled = True
        Me.cb_CGSTLedger.Location = New System.Drawing.Point(105, 10)
        Me.cb_CGSTLedger.Name = "cb_CGSTLedger"
        Me.cb_CGSTLedger.Size = New System.Drawing.Size(190, 21)
        Me.cb_CGSTLedger.TabIndex = 102
        Me.cb_CGSTLedger.Visible = False
        '
        'txt_CGSTLedger
        '
        Me.txt_CGSTLedger.Location = New System.Drawing.Point(105, 10)
        Me.txt_CGSTLedger.Name = "txt_CGSTLedger"
        Me.txt_CGSTLedger.Size = New System.Drawing.Size(190, 20)
        Me.txt_CGSTLedger.TabIndex = 104
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RB_Ledger4_Cr)
        Me.GroupBox4.Controls.Add(Me.RB_Ledger4_Dr)
        Me.GroupBox4.Controls.Add(Me.chk_SGSTAsLedger)
        Me.GroupBox4.Controls.Add(Me.cb_SGSTAmt_AdLeg)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.chk_SGSTOption)
        Me.GroupBox4.Controls.Add(Me.cb_SGSTLedger)
        Me.GroupBox4.Controls.Add(Me.txt_SGSTLedger)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 228)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        '
        'RB_Ledger4_Cr
        '
        Me.RB_Ledger4_Cr.AutoSize = True
        Me.RB_Ledger4_Cr.Checked = True
        Me.RB_Ledger4_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger4_Cr.Location = New System.Drawing.Point(672, 12)
        Me.RB_Ledger4_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger4_Cr.Name = "RB_Ledger4_Cr"
        Me.RB_Ledger4_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger4_Cr.TabIndex = 106
        Me.RB_Ledger4_Cr.TabStop = True
        Me.RB_Ledger4_Cr.Text = "Cr"
        Me.RB_Ledger4_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger4_Dr
        '
        Me.RB_Ledger4_Dr.AutoSize = True
        Me.RB_Ledger4_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger4_Dr.Location = New System.Drawing.Point(623, 12)
        Me.RB_Ledger4_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger4_Dr.Name = "RB_Ledger4_Dr"
        Me.RB_Ledger4_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger4_Dr.TabIndex = 105
        Me.RB_Ledger4_Dr.Text = "Dr"
        Me.RB_Ledger4_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger4_Dr.Visible = False
        '
        'chk_SGSTAsLedger
        '
        Me.chk_SGSTAsLedger.AutoSize = True
        Me.chk_SGSTAsLedger.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_SGSTAsLedger.Location = New System.Drawing.Point(457, 35)
        Me.chk_SGSTAsLedger.Name = "chk_SGSTAsLedger"
        Me.chk_SGSTAsLedger.Size = New System.Drawing.Size(139, 17)
        Me.chk_SGSTAsLedger.TabIndex = 104
        Me.chk_SGSTAsLedger.Text = "Header as LedgerName"
        Me.chk_SGSTAsLedger.UseVisualStyleBackColor = True
        Me.chk_SGSTAsLedger.Visible = False
        '
        'cb_SGSTAmt_AdLeg
        '
        Me.cb_SGSTAmt_AdLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SGSTAmt_AdLeg.FormattingEnabled = True
        Me.cb_SGSTAmt_AdLeg.Location = New System.Drawing.Point(408, 9)
        Me.cb_SGSTAmt_AdLeg.Name = "cb_SGSTAmt_AdLeg"
        Me.cb_SGSTAmt_AdLeg.Size = New System.Drawing.Size(190, 21)
        Me.cb_SGSTAmt_AdLeg.TabIndex = 99
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(9, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 13)
        Me.Label11.TabIndex = 98
        Me.Label11.Text = "Ledger 4:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label19.Location = New System.Drawing.Point(338, 17)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(52, 13)
        Me.Label19.TabIndex = 101
        Me.Label19.Text = "Amount : "
        '
        'chk_SGSTOption
        '
        Me.chk_SGSTOption.AutoSize = True
        Me.chk_SGSTOption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_SGSTOption.Location = New System.Drawing.Point(140, 35)
        Me.chk_SGSTOption.Name = "chk_SGSTOption"
        Me.chk_SGSTOption.Size = New System.Drawing.Size(152, 17)
        Me.chk_SGSTOption.TabIndex = 103
        Me.chk_SGSTOption.Text = "Column with LedgerNames"
        Me.chk_SGSTOption.UseVisualStyleBackColor = True
        '
        'cb_SGSTLedger
        '
        Me.cb_SGSTLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_SGSTLedger.FormattingEnabled = True
        Me.cb_SGSTLedger.Location = New System.Drawing.Point(105, 10)
        Me.cb_SGSTLedger.Name = "cb_SGSTLedger"
        Me.cb_SGSTLedger.Size = New System.Drawing.Size(190, 21)
        Me.cb_SGSTLedger.TabIndex = 100
        Me.cb_SGSTLedger.Visible = False
        '
        'txt_SGSTLedger
        '
        Me.txt_SGSTLedger.Location = New System.Drawing.Point(105, 10)
        Me.txt_SGSTLedger.Name = "txt_SGSTLedger"
        Me.txt_SGSTLedger.Size = New System.Drawing.Size(190, 20)
        Me.txt_SGSTLedger.TabIndex = 102
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RB_Ledger5_Cr)
        Me.GroupBox5.Controls.Add(Me.RB_Ledger5_Dr)
        Me.GroupBox5.Controls.Add(Me.chk_CessAsHeader)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.cb_CessAmt_AdLeg)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.chk_OthersOption)
        Me.GroupBox5.Controls.Add(Me.cb_CessLedger)
        Me.GroupBox5.Controls.Add(Me.txt_CessLedger)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 292)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        '
        'RB_Ledger5_Cr
        '
        Me.RB_Ledger5_Cr.AutoSize = True
        Me.RB_Ledger5_Cr.Checked = True
        Me.RB_Ledger5_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger5_Cr.Location = New System.Drawing.Point(672, 13)
        Me.RB_Ledger5_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger5_Cr.Name = "RB_Ledger5_Cr"
        Me.RB_Ledger5_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger5_Cr.TabIndex = 106
        Me.RB_Ledger5_Cr.TabStop = True
        Me.RB_Ledger5_Cr.Text = "Cr"
        Me.RB_Ledger5_Cr.UseVisualStyleBackColor = True
        '
        'chk_CessAsHeader
        '
        Me.chk_CessAsHeader.AutoSize = True
        Me.chk_CessAsHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_CessAsHeader.Location = New System.Drawing.Point(455, 35)
        Me.chk_CessAsHeader.Name = "chk_CessAsHeader"
        Me.chk_CessAsHeader.Size = New System.Drawing.Size(139, 17)
        Me.chk_CessAsHeader.TabIndex = 104
        Me.chk_CessAsHeader.Text = "Header as LedgerName"
        Me.chk_CessAsHeader.UseVisualStyleBackColor = True
        Me.chk_CessAsHeader.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(9, 14)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 98
        Me.Label13.Text = "Ledger 5:"
        '
        'cb_CessAmt_AdLeg
        '
        Me.cb_CessAmt_AdLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CessAmt_AdLeg.FormattingEnabled = True
        Me.cb_CessAmt_AdLeg.Location = New System.Drawing.Point(408, 10)
        Me.cb_CessAmt_AdLeg.Name = "cb_CessAmt_AdLeg"
        Me.cb_CessAmt_AdLeg.Size = New System.Drawing.Size(190, 21)
        Me.cb_CessAmt_AdLeg.TabIndex = 99
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label20.Location = New System.Drawing.Point(338, 14)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(52, 13)
        Me.Label20.TabIndex = 101
        Me.Label20.Text = "Amount : "
        '
        'chk_OthersOption
        '
        Me.chk_OthersOption.AutoSize = True
        Me.chk_OthersOption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_OthersOption.Location = New System.Drawing.Point(140, 35)
        Me.chk_OthersOption.Name = "chk_OthersOption"
        Me.chk_OthersOption.Size = New System.Drawing.Size(152, 17)
        Me.chk_OthersOption.TabIndex = 103
        Me.chk_OthersOption.Text = "Column with LedgerNames"
        Me.chk_OthersOption.UseVisualStyleBackColor = True
        '
        'cb_CessLedger
        '
        Me.cb_CessLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_CessLedger.FormattingEnabled = True
        Me.cb_CessLedger.Location = New System.Drawing.Point(105, 9)
        Me.cb_CessLedger.Name = "cb_CessLedger"
        Me.cb_CessLedger.Size = New System.Drawing.Size(190, 21)
        Me.cb_CessLedger.TabIndex = 100
        Me.cb_CessLedger.Visible = False
        '
        'txt_CessLedger
        '
        Me.txt_CessLedger.Location = New System.Drawing.Point(105, 10)
        Me.txt_CessLedger.Name = "txt_CessLedger"
        Me.txt_CessLedger.Size = New System.Drawing.Size(190, 20)
        Me.txt_CessLedger.TabIndex = 102
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RB_Ledger6_Cr)
        Me.GroupBox6.Controls.Add(Me.RB_Ledger6_Dr)
        Me.GroupBox6.Controls.Add(Me.chk_discountAsHeader)
        Me.GroupBox6.Controls.Add(Me.Label74)
        Me.GroupBox6.Controls.Add(Me.Label75)
        Me.GroupBox6.Controls.Add(Me.chk_discountOption)
        Me.GroupBox6.Controls.Add(Me.cb_discountAmt_AdLeg)
        Me.GroupBox6.Controls.Add(Me.cb_discountLedger)
        Me.GroupBox6.Controls.Add(Me.txt_DiscountLedger)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 356)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        '
        'RB_Ledger6_Cr
        '
        Me.RB_Ledger6_Cr.AutoSize = True
        Me.RB_Ledger6_Cr.Checked = True
        Me.RB_Ledger6_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger6_Cr.Location = New System.Drawing.Point(679, 13)
        Me.RB_Ledger6_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger6_Cr.Name = "RB_Ledger6_Cr"
        Me.RB_Ledger6_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger6_Cr.TabIndex = 106
        Me.RB_Ledger6_Cr.TabStop = True
        Me.RB_Ledger6_Cr.Text = "Cr"
        Me.RB_Ledger6_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger6_Dr
        '
        Me.RB_Ledger6_Dr.AutoSize = True
        Me.RB_Ledger6_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger6_Dr.Location = New System.Drawing.Point(630, 13)
        Me.RB_Ledger6_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger6_Dr.Name = "RB_Ledger6_Dr"
        Me.RB_Ledger6_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger6_Dr.TabIndex = 105
        Me.RB_Ledger6_Dr.Text = "Dr"
        Me.RB_Ledger6_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger6_Dr.Visible = False
        '
        'chk_discountAsHeader
        '
        Me.chk_discountAsHeader.AutoSize = True
        Me.chk_discountAsHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_discountAsHeader.Location = New System.Drawing.Point(461, 35)
        Me.chk_discountAsHeader.Name = "chk_discountAsHeader"
        Me.chk_discountAsHeader.Size = New System.Drawing.Size(139, 17)
        Me.chk_discountAsHeader.TabIndex = 104
        Me.chk_discountAsHeader.Text = "Header as LedgerName"
        Me.chk_discountAsHeader.UseVisualStyleBackColor = True
        Me.chk_discountAsHeader.Visible = False
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label74.Location = New System.Drawing.Point(17, 15)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(52, 13)
        Me.Label74.TabIndex = 98
        Me.Label74.Text = "Ledger 6:"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label75.Location = New System.Drawing.Point(344, 14)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(52, 13)
        Me.Label75.TabIndex = 101
        Me.Label75.Text = "Amount : "
        '
        'chk_discountOption
        '
        Me.chk_discountOption.AutoSize = True
        Me.chk_discountOption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_discountOption.Location = New System.Drawing.Point(146, 35)
        Me.chk_discountOption.Name = "chk_discountOption"
        Me.chk_discountOption.Size = New System.Drawing.Size(152, 17)
        Me.chk_discountOption.TabIndex = 103
        Me.chk_discountOption.Text = "Column with LedgerNames"
        Me.chk_discountOption.UseVisualStyleBackColor = True
        '
        'cb_discountAmt_AdLeg
        '
        Me.cb_discountAmt_AdLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_discountAmt_AdLeg.FormattingEnabled = True
        Me.cb_discountAmt_AdLeg.Location = New System.Drawing.Point(414, 10)
        Me.cb_discountAmt_AdLeg.Name = "cb_discountAmt_AdLeg"
        Me.cb_discountAmt_AdLeg.Size = New System.Drawing.Size(190, 21)
        Me.cb_discountAmt_AdLeg.TabIndex = 99
        '
        'cb_discountLedger
        '
        Me.cb_discountLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_discountLedger.FormattingEnabled = True
        Me.cb_discountLedger.Location = New System.Drawing.Point(111, 10)
        Me.cb_discountLedger.Name = "cb_discountLedger"
        Me.cb_discountLedger.Size = New System.Drawing.Size(190, 21)
        Me.cb_discountLedger.TabIndex = 100
        Me.cb_discountLedger.Visible = False
        '
        'txt_DiscountLedger
        '
        Me.txt_DiscountLedger.Location = New System.Drawing.Point(111, 11)
        Me.txt_DiscountLedger.Name = "txt_DiscountLedger"
        Me.txt_DiscountLedger.Size = New System.Drawing.Size(190, 20)
        Me.txt_DiscountLedger.TabIndex = 102
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.RB_Ledger7_Cr)
        Me.GroupBox7.Controls.Add(Me.RB_Ledger7_Dr)
        Me.GroupBox7.Controls.Add(Me.Chk_LedgerNameAmt1)
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.Label4)
        Me.GroupBox7.Controls.Add(Me.Chk_LedgerName1)
        Me.GroupBox7.Controls.Add(Me.Cbo_LedgerNameAmt1)
        Me.GroupBox7.Controls.Add(Me.Cbo_LedgerName1)
        Me.GroupBox7.Controls.Add(Me.Txt_LedgerName1)
        Me.GroupBox7.Location = New System.Drawing.Point(3, 419)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox7.TabIndex = 7
        Me.GroupBox7.TabStop = False
        '
        'RB_Ledger7_Cr
        '
        Me.RB_Ledger7_Cr.AutoSize = True
        Me.RB_Ledger7_Cr.Checked = True
        Me.RB_Ledger7_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger7_Cr.Location = New System.Drawing.Point(679, 14)
        Me.RB_Ledger7_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger7_Cr.Name = "RB_Ledger7_Cr"
        Me.RB_Ledger7_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger7_Cr.TabIndex = 106
        Me.RB_Ledger7_Cr.TabStop = True
        Me.RB_Ledger7_Cr.Text = "Cr"
        Me.RB_Ledger7_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger7_Dr
        '
        Me.RB_Ledger7_Dr.AutoSize = True
        Me.RB_Ledger7_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger7_Dr.Location = New System.Drawing.Point(630, 14)
        Me.RB_Ledger7_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger7_Dr.Name = "RB_Ledger7_Dr"
        Me.RB_Ledger7_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger7_Dr.TabIndex = 105
        Me.RB_Ledger7_Dr.Text = "Dr"
        Me.RB_Ledger7_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger7_Dr.Visible = False
        '
        'Chk_LedgerNameAmt1
        '
        Me.Chk_LedgerNameAmt1.AutoSize = True
        Me.Chk_LedgerNameAmt1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerNameAmt1.Location = New System.Drawing.Point(461, 36)
        Me.Chk_LedgerNameAmt1.Name = "Chk_LedgerNameAmt1"
        Me.Chk_LedgerNameAmt1.Size = New System.Drawing.Size(139, 17)
        Me.Chk_LedgerNameAmt1.TabIndex = 104
        Me.Chk_LedgerNameAmt1.Text = "Header as LedgerName"
        Me.Chk_LedgerNameAmt1.UseVisualStyleBackColor = True
        Me.Chk_LedgerNameAmt1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(17, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 98
        Me.Label2.Text = "Ledger 7:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(344, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 101
        Me.Label4.Text = "Amount : "
        '
        'Chk_LedgerName1
        '
        Me.Chk_LedgerName1.AutoSize = True
        Me.Chk_LedgerName1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerName1.Location = New System.Drawing.Point(146, 36)
        Me.Chk_LedgerName1.Name = "Chk_LedgerName1"
        Me.Chk_LedgerName1.Size = New System.Drawing.Size(152, 17)
        Me.Chk_LedgerName1.TabIndex = 103
        Me.Chk_LedgerName1.Text = "Column with LedgerNames"
        Me.Chk_LedgerName1.UseVisualStyleBackColor = True
        '
        'Cbo_LedgerNameAmt1
        '
        Me.Cbo_LedgerNameAmt1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerNameAmt1.FormattingEnabled = True
        Me.Cbo_LedgerNameAmt1.Location = New System.Drawing.Point(414, 11)
        Me.Cbo_LedgerNameAmt1.Name = "Cbo_LedgerNameAmt1"
        Me.Cbo_LedgerNameAmt1.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerNameAmt1.TabIndex = 99
        '
        'Cbo_LedgerName1
        '
        Me.Cbo_LedgerName1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerName1.FormattingEnabled = True
        Me.Cbo_LedgerName1.Location = New System.Drawing.Point(111, 11)
        Me.Cbo_LedgerName1.Name = "Cbo_LedgerName1"
        Me.Cbo_LedgerName1.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerName1.TabIndex = 100
        Me.Cbo_LedgerName1.Visible = False
        '
        'Txt_LedgerName1
        '
        Me.Txt_LedgerName1.Location = New System.Drawing.Point(111, 12)
        Me.Txt_LedgerName1.Name = "Txt_LedgerName1"
        Me.Txt_LedgerName1.Size = New System.Drawing.Size(190, 20)
        Me.Txt_LedgerName1.TabIndex = 102
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RB_Ledger8_Cr)
        Me.GroupBox8.Controls.Add(Me.RB_Ledger8_Dr)
        Me.GroupBox8.Controls.Add(Me.Chk_LedgerNameAmt2)
        Me.GroupBox8.Controls.Add(Me.Label5)
        Me.GroupBox8.Controls.Add(Me.Label6)
        Me.GroupBox8.Controls.Add(Me.Chk_LedgerName2)
        Me.GroupBox8.Controls.Add(Me.Cbo_LedgerNameAmt2)
        Me.GroupBox8.Controls.Add(Me.Cbo_LedgerName2)
        Me.GroupBox8.Controls.Add(Me.Txt_LedgerName2)
        Me.GroupBox8.Location = New System.Drawing.Point(3, 483)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox8.TabIndex = 8
        Me.GroupBox8.TabStop = False
        '
        'RB_Ledger8_Cr
        '
        Me.RB_Ledger8_Cr.AutoSize = True
        Me.RB_Ledger8_Cr.Checked = True
        Me.RB_Ledger8_Cr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger8_Cr.Location = New System.Drawing.Point(679, 13)
        Me.RB_Ledger8_Cr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger8_Cr.Name = "RB_Ledger8_Cr"
        Me.RB_Ledger8_Cr.Size = New System.Drawing.Size(35, 17)
        Me.RB_Ledger8_Cr.TabIndex = 106
        Me.RB_Ledger8_Cr.TabStop = True
        Me.RB_Ledger8_Cr.Text = "Cr"
        Me.RB_Ledger8_Cr.UseVisualStyleBackColor = True
        '
        'RB_Ledger8_Dr
        '
        Me.RB_Ledger8_Dr.AutoSize = True
        Me.RB_Ledger8_Dr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RB_Ledger8_Dr.Location = New System.Drawing.Point(630, 13)
        Me.RB_Ledger8_Dr.Margin = New System.Windows.Forms.Padding(2)
        Me.RB_Ledger8_Dr.Name = "RB_Ledger8_Dr"
        Me.RB_Ledger8_Dr.Size = New System.Drawing.Size(36, 17)
        Me.RB_Ledger8_Dr.TabIndex = 105
        Me.RB_Ledger8_Dr.Text = "Dr"
        Me.RB_Ledger8_Dr.UseVisualStyleBackColor = True
        Me.RB_Ledger8_Dr.Visible = False
        '
        'Chk_LedgerNameAmt2
        '
        Me.Chk_LedgerNameAmt2.AutoSize = True
        Me.Chk_LedgerNameAmt2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerNameAmt2.Location = New System.Drawing.Point(461, 35)
        Me.Chk_LedgerNameAmt2.Name = "Chk_LedgerNameAmt2"
        Me.Chk_LedgerNameAmt2.Size = New System.Drawing.Size(139, 17)
        Me.Chk_LedgerNameAmt2.TabIndex = 104
        Me.Chk_LedgerNameAmt2.Text = "Header as LedgerName"
        Me.Chk_LedgerNameAmt2.UseVisualStyleBackColor = True
        Me.Chk_LedgerNameAmt2.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(17, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 98
        Me.Label5.Text = "Ledger 8:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(344, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.TabIndex = 101
        Me.Label6.Text = "Amount : "
        '
        'Txt_LedgerName2
        '
        Me.Txt_LedgerName2.Location = New System.Drawing.Point(111, 11)
        Me.Txt_LedgerName2.Name = "Txt_LedgerName2"
        Me.Txt_LedgerName2.Size = New System.Drawing.Size(190, 20)
        Me.Txt_LedgerName2.TabIndex = 102
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.RB_Ledger9_Cr)
        Me.GroupBox9.Controls.Add(Me.RB_Ledger9_Dr)
        Me.GroupBox9.Controls.Add(Me.Chk_LedgerNameAmt3)
        Me.GroupBox9.Controls.Add(Me.Label8)
        Me.GroupBox9.Controls.Add(Me.Label14)
        Me.GroupBox9.Controls.Add(Me.Chk_LedgerName3)
        Me.GroupBox9.Controls.Add(Me.Cbo_LedgerNameAmt3)
        Me.GroupBox9.Controls.Add(Me.Cbo_LedgerName3)
        Me.GroupBox9.Controls.Add(Me.Txt_LedgerName3)
        Me.GroupBox9.Location = New System.Drawing.Point(3, 546)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(730, 57)
        Me.GroupBox9.TabIndex = 9
        Me.GroupBox9.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label14.Location = New System.Drawing.Point(344, 14)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 13)
        Me.Label14.TabIndex = 101
        Me.Label14.Text = "Amount : "
        '
        'Chk_LedgerName3
        '
        Me.Chk_LedgerName3.AutoSize = True
        Me.Chk_LedgerName3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_LedgerName3.Location = New System.Drawing.Point(146, 35)
        Me.Chk_LedgerName3.Name = "Chk_LedgerName3"
        Me.Chk_LedgerName3.Size = New System.Drawing.Size(152, 17)
        Me.Chk_LedgerName3.TabIndex = 103
        Me.Chk_LedgerName3.Text = "Column with LedgerNames"
        Me.Chk_LedgerName3.UseVisualStyleBackColor = True
        '
        'Cbo_LedgerNameAmt3
        '
        Me.Cbo_LedgerNameAmt3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerNameAmt3.FormattingEnabled = True
        Me.Cbo_LedgerNameAmt3.Location = New System.Drawing.Point(414, 10)
        Me.Cbo_LedgerNameAmt3.Name = "Cbo_LedgerNameAmt3"
        Me.Cbo_LedgerNameAmt3.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerNameAmt3.TabIndex = 99
        '
        'Cbo_LedgerName3
        '
        Me.Cbo_LedgerName3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_LedgerName3.FormattingEnabled = True
        Me.Cbo_LedgerName3.Location = New System.Drawing.Point(111, 10)
        Me.Cbo_LedgerName3.Name = "Cbo_LedgerName3"
        Me.Cbo_LedgerName3.Size = New System.Drawing.Size(190, 21)
        Me.Cbo_LedgerName3.TabIndex = 100
        Me.Cbo_LedgerName3.Visible = False
        '
        'Txt_LedgerName3
        '
        Me.Txt_LedgerName3.Location = New System.Drawing.Point(111, 11)
        Me.Txt_LedgerName3.Name = "Txt_LedgerName3"
        Me.Txt_LedgerName3.Size = New System.Drawing.Size(190, 20)
        Me.Txt_LedgerName3.TabIndex = 102
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_ServiceJrnl_AdditionalLedgers_Cr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 404)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ServiceJrnl_AdditionalLedgers_Cr"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Additional Ledgers  - Cr"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
