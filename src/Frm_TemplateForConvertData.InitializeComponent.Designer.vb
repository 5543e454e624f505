Partial Class Frm_TemplateForConvertData
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TemplateForConvertData))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_CreditNote = New System.Windows.Forms.RadioButton()
        Me.rb_Purchase_Returns = New System.Windows.Forms.RadioButton()
        Me.rb_SalesReturns = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rb_Purchase = New System.Windows.Forms.RadioButton()
        Me.rb_Sales = New System.Windows.Forms.RadioButton()
        Me.Rb_ReceiptNote = New System.Windows.Forms.RadioButton()
        Me.Rb_DebitNote = New System.Windows.Forms.RadioButton()
        Me.rb_MapData = New System.Windows.Forms.RadioButton()
        Me.Rb_DeliveryNote = New System.Windows.Forms.RadioButton()
        Me.rb_Salaries = New System.Windows.Forms.RadioButton()
        Me.rb_Bank = New System.Windows.Forms.RadioButton()
        Me.rb_RctPmt = New System.Windows.Forms.RadioButton()
        Me.rb_Services = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grp_salesPurchase = New System.Windows.Forms.GroupBox()
        Me.rb_MultuRateCol = New System.Windows.Forms.RadioButton()
        Me.rb_SingleRateCol = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RB_Sales_Return = New System.Windows.Forms.RadioButton()
        Me.RB_Sales_Purchase = New System.Windows.Forms.RadioButton()
        Me.Rb_MultiCols = New System.Windows.Forms.RadioButton()
        Me.rb_MultiRows = New System.Windows.Forms.RadioButton()
        Me.grp_RctPymt = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rb_Pymt = New System.Windows.Forms.RadioButton()
        Me.rb_Rct = New System.Windows.Forms.RadioButton()
        Me.rb_RctPymt = New System.Windows.Forms.RadioButton()
        Me.Grp_Bank = New System.Windows.Forms.GroupBox()
        Me.RB_BnkStmt_MultipleOpt = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rb_DebitCreditCol = New System.Windows.Forms.RadioButton()
        Me.rb_SingleAmountCol = New System.Windows.Forms.RadioButton()
        Me.grp_Services = New System.Windows.Forms.GroupBox()
        Me.RB_JVwithAddLedger = New System.Windows.Forms.RadioButton()
        Me.RB_Dr_Cr_InSingleRow = New System.Windows.Forms.RadioButton()
        Me.rb_Format3 = New System.Windows.Forms.RadioButton()
        Me.rb_Format2 = New System.Windows.Forms.RadioButton()
        Me.rb_Format1 = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Btn_Open = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.rb_ReadyToFill = New System.Windows.Forms.RadioButton()
        Me.rb_SampleData = New System.Windows.Forms.RadioButton()
        Me.Btn_Download = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grp_salesPurchase.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grp_RctPymt.SuspendLayout()
        Me.Grp_Bank.SuspendLayout()
        Me.grp_Services.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_CreditNote)
        Me.GroupBox1.Controls.Add(Me.rb_Purchase_Returns)
        Me.GroupBox1.Controls.Add(Me.rb_SalesReturns)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.rb_Purchase)
        Me.GroupBox1.Controls.Add(Me.rb_Sales)
        Me.GroupBox1.Controls.Add(Me.Rb_ReceiptNote)
        Me.GroupBox1.Controls.Add(Me.Rb_DebitNote)
        Me.GroupBox1.Controls.Add(Me.rb_MapData)
        Me.GroupBox1.Controls.Add(Me.Rb_DeliveryNote)
        Me.GroupBox1.Controls.Add(Me.rb_Salaries)
        Me.GroupBox1.Controls.Add(Me.rb_Bank)
        Me.GroupBox1.Controls.Add(Me.rb_RctPmt)
        Me.GroupBox1.Controls.Add(Me.rb_Services)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(600, 183)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Type of Data :"
        '
        'Rb_CreditNote
        '
        Me.Rb_CreditNote.AutoSize = True
        Me.Rb_CreditNote.Location = New System.Drawing.Point(448, 90)
        Me.Rb_CreditNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_CreditNote.Name = "Rb_CreditNote"
        Me.Rb_CreditNote.Size = New System.Drawing.Size(95, 20)
        Me.Rb_CreditNote.TabIndex = 14
        Me.Rb_CreditNote.TabStop = True
        Me.Rb_CreditNote.Text = "Credit Note"
        Me.Rb_CreditNote.UseVisualStyleBackColor = True
        '
        'rb_Purchase_Returns
        '
        Me.rb_Purchase_Returns.AutoSize = True
        Me.rb_Purchase_Returns.Location = New System.Drawing.Point(267, 59)
        Me.rb_Purchase_Returns.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Purchase_Returns.Name = "rb_Purchase_Returns"
        Me.rb_Purchase_Returns.Size = New System.Drawing.Size(134, 20)
        Me.rb_Purchase_Returns.TabIndex = 10
        Me.rb_Purchase_Returns.TabStop = True
        Me.rb_Purchase_Returns.Text = "Purchase Returns"
        Me.rb_Purchase_Returns.UseVisualStyleBackColor = True
        '
        'rb_SalesReturns
        '
        Me.rb_SalesReturns.AutoSize = True
        Me.rb_SalesReturns.Location = New System.Drawing.Point(267, 28)
        Me.rb_SalesReturns.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SalesReturns.Name = "rb_SalesReturns"
        Me.rb_SalesReturns.Size = New System.Drawing.Size(112, 20)
        Me.rb_SalesReturns.TabIndex = 9
        Me.rb_SalesReturns.TabStop = True
        Me.rb_SalesReturns.Text = "Sales Returns"
        Me.rb_SalesReturns.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(5, 49)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "STEP 1:"
        '
        'rb_Purchase
        '
        Me.rb_Purchase.AutoSize = True
        Me.rb_Purchase.Location = New System.Drawing.Point(105, 59)
        Me.rb_Purchase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Purchase.Name = "rb_Purchase"
        Me.rb_Purchase.Size = New System.Drawing.Size(85, 20)
        Me.rb_Purchase.TabIndex = 2
        Me.rb_Purchase.TabStop = True
        Me.rb_Purchase.Text = "Purchase"
        Me.rb_Purchase.UseVisualStyleBackColor = True
        '
        'rb_Sales
        '
        Me.rb_Sales.AutoSize = True
        Me.rb_Sales.Location = New System.Drawing.Point(105, 28)
        Me.rb_Sales.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Sales.Name = "rb_Sales"
        Me.rb_Sales.Size = New System.Drawing.Size(63, 20)
        Me.rb_Sales.TabIndex = 0
        Me.rb_Sales.TabStop = True
        Me.rb_Sales.Text = "Sales"
        Me.rb_Sales.UseVisualStyleBackColor = True
        '
        'Rb_ReceiptNote
        '
        Me.Rb_ReceiptNote.AutoSize = True
        Me.Rb_ReceiptNote.Location = New System.Drawing.Point(448, 59)
        Me.Rb_ReceiptNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_ReceiptNote.Name = "Rb_ReceiptNote"
        Me.Rb_ReceiptNote.Size = New System.Drawing.Size(107, 20)
        Me.Rb_ReceiptNote.TabIndex = 12
        Me.Rb_ReceiptNote.TabStop = True
        Me.Rb_ReceiptNote.Text = "Receipt Note"
        Me.Rb_ReceiptNote.UseVisualStyleBackColor = True
        '
        'Rb_DebitNote
        '
        Me.Rb_DebitNote.AutoSize = True
        Me.Rb_DebitNote.Location = New System.Drawing.Point(267, 90)
        Me.Rb_DebitNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DebitNote.Name = "Rb_DebitNote"
        Me.Rb_DebitNote.Size = New System.Drawing.Size(92, 20)
        Me.Rb_DebitNote.TabIndex = 13
        Me.Rb_DebitNote.TabStop = True
        Me.Rb_DebitNote.Text = "Debit Note"
        Me.Rb_DebitNote.UseVisualStyleBackColor = True
        '
        'rb_MapData
        '
        Me.rb_MapData.AutoSize = True
        Me.rb_MapData.Location = New System.Drawing.Point(105, 151)
        Me.rb_MapData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_MapData.Name = "rb_MapData"
        Me.rb_MapData.Size = New System.Drawing.Size(115, 20)
        Me.rb_MapData.TabIndex = 8
        Me.rb_MapData.TabStop = True
        Me.rb_MapData.Text = "Map Vouchers"
        Me.rb_MapData.UseVisualStyleBackColor = True
        '
        'Rb_DeliveryNote
        '
        Me.Rb_DeliveryNote.AutoSize = True
        Me.Rb_DeliveryNote.Location = New System.Drawing.Point(448, 28)
        Me.Rb_DeliveryNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_DeliveryNote.Name = "Rb_DeliveryNote"
        Me.Rb_DeliveryNote.Size = New System.Drawing.Size(110, 20)
        Me.Rb_DeliveryNote.TabIndex = 11
        Me.Rb_DeliveryNote.TabStop = True
        Me.Rb_DeliveryNote.Text = "Delivery Note"
        Me.Rb_DeliveryNote.UseVisualStyleBackColor = True
        '
        'rb_Salaries
        '
        Me.rb_Salaries.AutoSize = True
        Me.rb_Salaries.Location = New System.Drawing.Point(448, 121)
        Me.rb_Salaries.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Salaries.Name = "rb_Salaries"
        Me.rb_Salaries.Size = New System.Drawing.Size(78, 20)
        Me.rb_Salaries.TabIndex = 4
        Me.rb_Salaries.TabStop = True
        Me.rb_Salaries.Text = "Salaries"
        Me.rb_Salaries.UseVisualStyleBackColor = True
        '
        'rb_Bank
        '
        Me.rb_Bank.AutoSize = True
        Me.rb_Bank.Location = New System.Drawing.Point(105, 121)
        Me.rb_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Bank.Name = "rb_Bank"
        Me.rb_Bank.Size = New System.Drawing.Size(100, 20)
        Me.rb_Bank.TabIndex = 1
        Me.rb_Bank.TabStop = True
        Me.rb_Bank.Text = "Bank / Cash"
        Me.rb_Bank.UseVisualStyleBackColor = True
        '
        'rb_RctPmt
        '
        Me.rb_RctPmt.AutoSize = True
        Me.rb_RctPmt.Location = New System.Drawing.Point(267, 121)
        Me.rb_RctPmt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_RctPmt.Name = "rb_RctPmt"
        Me.rb_RctPmt.Size = New System.Drawing.Size(88, 20)
        Me.rb_RctPmt.TabIndex = 5
        Me.rb_RctPmt.TabStop = True
        Me.rb_RctPmt.Text = "Rct / Pymt"
        Me.rb_RctPmt.UseVisualStyleBackColor = True
        '
        'rb_Services
        '
        Me.rb_Services.AutoSize = True
        Me.rb_Services.Location = New System.Drawing.Point(105, 90)
        Me.rb_Services.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Services.Name = "rb_Services"
        Me.rb_Services.Size = New System.Drawing.Size(116, 20)
        Me.rb_Services.TabIndex = 3
        Me.rb_Services.TabStop = True
        Me.rb_Services.Text = "Services/JV(s)"
        Me.rb_Services.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grp_salesPurchase)
        Me.GroupBox2.Controls.Add(Me.grp_RctPymt)
        Me.GroupBox2.Controls.Add(Me.Grp_Bank)
        Me.GroupBox2.Controls.Add(Me.grp_Services)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 194)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(600, 203)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Template type :"
        '
        'grp_salesPurchase
        '
        Me.grp_salesPurchase.Controls.Add(Me.rb_MultuRateCol)
        Me.grp_salesPurchase.Controls.Add(Me.rb_SingleRateCol)
        Me.grp_salesPurchase.Controls.Add(Me.Label5)
        Me.grp_salesPurchase.Controls.Add(Me.GroupBox5)
        Me.grp_salesPurchase.Location = New System.Drawing.Point(16, 20)
        Me.grp_salesPurchase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_salesPurchase.Name = "grp_salesPurchase"
        Me.grp_salesPurchase.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_salesPurchase.Size = New System.Drawing.Size(577, 178)
        Me.grp_salesPurchase.TabIndex = 3
        Me.grp_salesPurchase.TabStop = False
        '
        'rb_MultuRateCol
        '
        Me.rb_MultuRateCol.AutoSize = True
        Me.rb_MultuRateCol.Location = New System.Drawing.Point(284, 17)
        Me.rb_MultuRateCol.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_MultuRateCol.Name = "rb_MultuRateCol"
        Me.rb_MultuRateCol.Size = New System.Drawing.Size(106, 20)
        Me.rb_MultuRateCol.TabIndex = 1
        Me.rb_MultuRateCol.Text = "Multiple Rate"
        Me.rb_MultuRateCol.UseVisualStyleBackColor = True
        '
        'rb_SingleRateCol
        '
        Me.rb_SingleRateCol.AutoSize = True
        Me.rb_SingleRateCol.Checked = True
        Me.rb_SingleRateCol.Location = New System.Drawing.Point(97, 17)
        Me.rb_SingleRateCol.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleRateCol.Name = "rb_SingleRateCol"
        Me.rb_SingleRateCol.Size = New System.Drawing.Size(98, 20)
        Me.rb_SingleRateCol.TabIndex = 0
        Me.rb_SingleRateCol.TabStop = True
        Me.rb_SingleRateCol.Text = "Single Rate"
        Me.rb_SingleRateCol.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(12, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "STEP 2:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RB_Sales_Return)
        Me.GroupBox5.Controls.Add(Me.RB_Sales_Purchase)
        Me.GroupBox5.Controls.Add(Me.Rb_MultiCols)
        Me.GroupBox5.Controls.Add(Me.rb_MultiRows)
        Me.GroupBox5.Location = New System.Drawing.Point(89, 43)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(456, 129)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        '
        'RB_Sales_Return
        '
        Me.RB_Sales_Return.AutoSize = True
        Me.RB_Sales_Return.Location = New System.Drawing.Point(28, 101)
        Me.RB_Sales_Return.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_Sales_Return.Name = "RB_Sales_Return"
        Me.RB_Sales_Return.Size = New System.Drawing.Size(216, 20)
        Me.RB_Sales_Return.TabIndex = 3
        Me.RB_Sales_Return.TabStop = True
        Me.RB_Sales_Return.Text = "Sales && Returns in Single Sheet"
        Me.RB_Sales_Return.UseVisualStyleBackColor = True
        '
        'RB_Sales_Purchase
        '
        Me.RB_Sales_Purchase.AutoSize = True
        Me.RB_Sales_Purchase.Location = New System.Drawing.Point(28, 71)
        Me.RB_Sales_Purchase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_Sales_Purchase.Name = "RB_Sales_Purchase"
        Me.RB_Sales_Purchase.Size = New System.Drawing.Size(227, 20)
        Me.RB_Sales_Purchase.TabIndex = 2
        Me.RB_Sales_Purchase.TabStop = True
        Me.RB_Sales_Purchase.Text = "Sales && Purchase in Single Sheet"
        Me.RB_Sales_Purchase.UseVisualStyleBackColor = True
        '
        'Rb_MultiCols
        '
        Me.Rb_MultiCols.AutoSize = True
        Me.Rb_MultiCols.Location = New System.Drawing.Point(28, 43)
        Me.Rb_MultiCols.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_MultiCols.Name = "Rb_MultiCols"
        Me.Rb_MultiCols.Size = New System.Drawing.Size(253, 20)
        Me.Rb_MultiCols.TabIndex = 1
        Me.Rb_MultiCols.TabStop = True
        Me.Rb_MultiCols.Text = "Multiple GST rates in Multiple columns"
        Me.Rb_MultiCols.UseVisualStyleBackColor = True
        '
        'rb_MultiRows
        '
        Me.rb_MultiRows.AutoSize = True
        Me.rb_MultiRows.Checked = True
        Me.rb_MultiRows.Location = New System.Drawing.Point(28, 14)
        Me.rb_MultiRows.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_MultiRows.Name = "rb_MultiRows"
        Me.rb_MultiRows.Size = New System.Drawing.Size(231, 20)
        Me.rb_MultiRows.TabIndex = 0
        Me.rb_MultiRows.TabStop = True
        Me.rb_MultiRows.Text = "Multiple GST rates in Multiple rows"
        Me.rb_MultiRows.UseVisualStyleBackColor = True
        '
        'grp_RctPymt
        '
        Me.grp_RctPymt.Controls.Add(Me.Label1)
        Me.grp_RctPymt.Controls.Add(Me.rb_Pymt)
        Me.grp_RctPymt.Controls.Add(Me.rb_Rct)
        Me.grp_RctPymt.Controls.Add(Me.rb_RctPymt)
        Me.grp_RctPymt.Location = New System.Drawing.Point(16, 20)
        Me.grp_RctPymt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_RctPymt.Name = "grp_RctPymt"
        Me.grp_RctPymt.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_RctPymt.Size = New System.Drawing.Size(577, 172)
        Me.grp_RctPymt.TabIndex = 4
        Me.grp_RctPymt.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(59, 39)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "STEP 2:"
        '
        'rb_Pymt
        '
        Me.rb_Pymt.AutoSize = True
        Me.rb_Pymt.Location = New System.Drawing.Point(168, 119)
        Me.rb_Pymt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Pymt.Name = "rb_Pymt"
        Me.rb_Pymt.Size = New System.Drawing.Size(81, 20)
        Me.rb_Pymt.TabIndex = 2
        Me.rb_Pymt.TabStop = True
        Me.rb_Pymt.Text = "Payment"
        Me.rb_Pymt.UseVisualStyleBackColor = True
        '
        'rb_Rct
        '
        Me.rb_Rct.AutoSize = True
        Me.rb_Rct.Location = New System.Drawing.Point(168, 79)
        Me.rb_Rct.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Rct.Name = "rb_Rct"
        Me.rb_Rct.Size = New System.Drawing.Size(75, 20)
        Me.rb_Rct.TabIndex = 1
        Me.rb_Rct.TabStop = True
        Me.rb_Rct.Text = "Receipt"
        Me.rb_Rct.UseVisualStyleBackColor = True
        '
        'rb_RctPymt
        '
        Me.rb_RctPymt.AutoSize = True
        Me.rb_RctPymt.Checked = True
        Me.rb_RctPymt.Location = New System.Drawing.Point(168, 39)
        Me.rb_RctPymt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_RctPymt.Name = "rb_RctPymt"
        Me.rb_RctPymt.Size = New System.Drawing.Size(143, 20)
        Me.rb_RctPymt.TabIndex = 0
        Me.rb_RctPymt.TabStop = True
        Me.rb_RctPymt.Text = "Receipt && Payment"
        Me.rb_RctPymt.UseVisualStyleBackColor = True
        '
        'Grp_Bank
        '
        Me.Grp_Bank.Controls.Add(Me.RB_BnkStmt_MultipleOpt)
        Me.Grp_Bank.Controls.Add(Me.Label2)
        Me.Grp_Bank.Controls.Add(Me.rb_DebitCreditCol)
        Me.Grp_Bank.Controls.Add(Me.rb_SingleAmountCol)
        Me.Grp_Bank.Location = New System.Drawing.Point(16, 20)
        Me.Grp_Bank.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Bank.Name = "Grp_Bank"
        Me.Grp_Bank.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Bank.Size = New System.Drawing.Size(577, 172)
        Me.Grp_Bank.TabIndex = 2
        Me.Grp_Bank.TabStop = False
        '
        'RB_BnkStmt_MultipleOpt
        '
        Me.RB_BnkStmt_MultipleOpt.AutoSize = True
        Me.RB_BnkStmt_MultipleOpt.Location = New System.Drawing.Point(129, 112)
        Me.RB_BnkStmt_MultipleOpt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_BnkStmt_MultipleOpt.Name = "RB_BnkStmt_MultipleOpt"
        Me.RB_BnkStmt_MultipleOpt.Size = New System.Drawing.Size(178, 20)
        Me.RB_BnkStmt_MultipleOpt.TabIndex = 57
        Me.RB_BnkStmt_MultipleOpt.TabStop = True
        Me.RB_BnkStmt_MultipleOpt.Text = "Bank Statement - Multiple"
        Me.RB_BnkStmt_MultipleOpt.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(27, 34)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "STEP 2:"
        '
        'rb_DebitCreditCol
        '
        Me.rb_DebitCreditCol.AutoSize = True
        Me.rb_DebitCreditCol.Location = New System.Drawing.Point(129, 74)
        Me.rb_DebitCreditCol.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_DebitCreditCol.Name = "rb_DebitCreditCol"
        Me.rb_DebitCreditCol.Size = New System.Drawing.Size(220, 20)
        Me.rb_DebitCreditCol.TabIndex = 2
        Me.rb_DebitCreditCol.TabStop = True
        Me.rb_DebitCreditCol.Text = "Debit and Credit Amount Column"
        Me.rb_DebitCreditCol.UseVisualStyleBackColor = True
        '
        'rb_SingleAmountCol
        '
        Me.rb_SingleAmountCol.AutoSize = True
        Me.rb_SingleAmountCol.Checked = True
        Me.rb_SingleAmountCol.Location = New System.Drawing.Point(129, 34)
        Me.rb_SingleAmountCol.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SingleAmountCol.Name = "rb_SingleAmountCol"
        Me.rb_SingleAmountCol.Size = New System.Drawing.Size(162, 20)
        Me.rb_SingleAmountCol.TabIndex = 1
        Me.rb_SingleAmountCol.TabStop = True
        Me.rb_SingleAmountCol.Text = "Single Amount Column"
        Me.rb_SingleAmountCol.UseVisualStyleBackColor = True
        '
        'grp_Services
        '
        Me.grp_Services.Controls.Add(Me.RB_JVwithAddLedger)
        Me.grp_Services.Controls.Add(Me.RB_Dr_Cr_InSingleRow)
        Me.grp_Services.Controls.Add(Me.rb_Format3)
        Me.grp_Services.Controls.Add(Me.rb_Format2)
        Me.grp_Services.Controls.Add(Me.rb_Format1)
        Me.grp_Services.Controls.Add(Me.Label6)
        Me.grp_Services.Location = New System.Drawing.Point(16, 20)
        Me.grp_Services.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Services.Name = "grp_Services"
        Me.grp_Services.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grp_Services.Size = New System.Drawing.Size(577, 172)
        Me.grp_Services.TabIndex = 5
        Me.grp_Services.TabStop = False
        '
        'RB_JVwithAddLedger
        '
        Me.RB_JVwithAddLedger.AutoSize = True
        Me.RB_JVwithAddLedger.Location = New System.Drawing.Point(151, 138)
        Me.RB_JVwithAddLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_JVwithAddLedger.Name = "RB_JVwithAddLedger"
        Me.RB_JVwithAddLedger.Size = New System.Drawing.Size(223, 20)
        Me.RB_JVwithAddLedger.TabIndex = 62
        Me.RB_JVwithAddLedger.TabStop = True
        Me.RB_JVwithAddLedger.Text = "Sales JVs with Additional Ledger"
        Me.RB_JVwithAddLedger.UseVisualStyleBackColor = True
        '
        'RB_Dr_Cr_InSingleRow
        '
        Me.RB_Dr_Cr_InSingleRow.AutoSize = True
        Me.RB_Dr_Cr_InSingleRow.Location = New System.Drawing.Point(151, 108)
        Me.RB_Dr_Cr_InSingleRow.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RB_Dr_Cr_InSingleRow.Name = "RB_Dr_Cr_InSingleRow"
        Me.RB_Dr_Cr_InSingleRow.Size = New System.Drawing.Size(201, 20)
        Me.RB_Dr_Cr_InSingleRow.TabIndex = 61
        Me.RB_Dr_Cr_InSingleRow.TabStop = True
        Me.RB_Dr_Cr_InSingleRow.Text = "Debit && Credit in Single Rows"
        Me.RB_Dr_Cr_InSingleRow.UseVisualStyleBackColor = True
        '
        'rb_Format3
        '
        Me.rb_Format3.AutoSize = True
        Me.rb_Format3.Location = New System.Drawing.Point(151, 79)
        Me.rb_Format3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Format3.Name = "rb_Format3"
        Me.rb_Format3.Size = New System.Drawing.Size(248, 20)
        Me.rb_Format3.TabIndex = 60
        Me.rb_Format3.Text = "Expenses (Column as Ledger Name)"
        Me.rb_Format3.UseVisualStyleBackColor = True
        '
        'rb_Format2
        '
        Me.rb_Format2.AutoSize = True
        Me.rb_Format2.Location = New System.Drawing.Point(151, 49)
        Me.rb_Format2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Format2.Name = "rb_Format2"
        Me.rb_Format2.Size = New System.Drawing.Size(223, 20)
        Me.rb_Format2.TabIndex = 59
        Me.rb_Format2.Text = "Sales (Column as Ledger Name)"
        Me.rb_Format2.UseVisualStyleBackColor = True
        '
        'rb_Format1
        '
        Me.rb_Format1.AutoSize = True
        Me.rb_Format1.Checked = True
        Me.rb_Format1.Location = New System.Drawing.Point(151, 20)
        Me.rb_Format1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_Format1.Name = "rb_Format1"
        Me.rb_Format1.Size = New System.Drawing.Size(191, 20)
        Me.rb_Format1.TabIndex = 58
        Me.rb_Format1.TabStop = True
        Me.rb_Format1.Text = "Single Debit, Multiple Credit"
        Me.rb_Format1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(41, 21)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 57
        Me.Label6.Text = "STEP 2:"
        '
        'Btn_Open
        '
        Me.Btn_Open.Location = New System.Drawing.Point(393, 466)
        Me.Btn_Open.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Open.Name = "Btn_Open"
        Me.Btn_Open.Size = New System.Drawing.Size(100, 41)
        Me.Btn_Open.TabIndex = 2
        Me.Btn_Open.Text = "Open"
        Me.Btn_Open.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.Location = New System.Drawing.Point(501, 466)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(100, 41)
        Me.Btn_Close.TabIndex = 3
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.rb_ReadyToFill)
        Me.GroupBox3.Controls.Add(Me.rb_SampleData)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 405)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(600, 55)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Templates :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(12, 26)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 75
        Me.Label11.Text = "STEP 3:"
        '
        'rb_ReadyToFill
        '
        Me.rb_ReadyToFill.AutoSize = True
        Me.rb_ReadyToFill.Location = New System.Drawing.Point(301, 21)
        Me.rb_ReadyToFill.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_ReadyToFill.Name = "rb_ReadyToFill"
        Me.rb_ReadyToFill.Size = New System.Drawing.Size(103, 20)
        Me.rb_ReadyToFill.TabIndex = 5
        Me.rb_ReadyToFill.TabStop = True
        Me.rb_ReadyToFill.Text = "Ready to Fill"
        Me.rb_ReadyToFill.UseVisualStyleBackColor = True
        '
        'rb_SampleData
        '
        Me.rb_SampleData.AutoSize = True
        Me.rb_SampleData.Checked = True
        Me.rb_SampleData.Location = New System.Drawing.Point(141, 21)
        Me.rb_SampleData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rb_SampleData.Name = "rb_SampleData"
        Me.rb_SampleData.Size = New System.Drawing.Size(107, 20)
        Me.rb_SampleData.TabIndex = 4
        Me.rb_SampleData.TabStop = True
        Me.rb_SampleData.Text = "Sample Data"
        Me.rb_SampleData.UseVisualStyleBackColor = True
        '
        'Btn_Download
        '
        Me.Btn_Download.Location = New System.Drawing.Point(283, 466)
        Me.Btn_Download.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Download.Name = "Btn_Download"
        Me.Btn_Download.Size = New System.Drawing.Size(100, 41)
        Me.Btn_Download.TabIndex = 12
        Me.Btn_Download.Text = "Download"
        Me.Btn_Download.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(3, 466)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 41)
        Me.Btn_Help.TabIndex = 13
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(109, 466)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 41)
        Me.Btn_QuickTip.TabIndex = 5
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Frm_TemplateForConvertData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(610, 514)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Download)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_Open)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_TemplateForConvertData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formats"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.grp_salesPurchase.ResumeLayout(False)
        Me.grp_salesPurchase.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.grp_RctPymt.ResumeLayout(False)
        Me.grp_RctPymt.PerformLayout()
        Me.Grp_Bank.ResumeLayout(False)
        Me.Grp_Bank.PerformLayout()
        Me.grp_Services.ResumeLayout(False)
        Me.grp_Services.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
