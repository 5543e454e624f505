<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TCAAT_Sparklines_2nd3rdConditions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TCAAT_Sparklines_2nd3rdConditions))
        Me.rb_Column = New System.Windows.Forms.RadioButton()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Grp_Column4TrendLine = New System.Windows.Forms.GroupBox()
        Me.Rb_TL_Descending = New System.Windows.Forms.RadioButton()
        Me.Cbo_ColumnForTrendlines = New System.Windows.Forms.ComboBox()
        Me.Rb_TL_Ascending = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rb_DebitOrCreditColumn = New System.Windows.Forms.RadioButton()
        Me.Rb_DebitCreditBalances_Separate = New System.Windows.Forms.RadioButton()
        Me.Rb_DebitFirstCreditSecond = New System.Windows.Forms.RadioButton()
        Me.Grp_SelectOptions = New System.Windows.Forms.GroupBox()
        Me.Rb_Descending = New System.Windows.Forms.RadioButton()
        Me.Rb_Ascending = New System.Windows.Forms.RadioButton()
        Me.Cbo_TrendlineBasedOn = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Rb_CombineDrCrInSingleColumn = New System.Windows.Forms.RadioButton()
        Me.Grp_DebitCreditInSepSheet = New System.Windows.Forms.GroupBox()
        Me.Grp_DrCrInSame = New System.Windows.Forms.GroupBox()
        Me.Rb_DrCr_CreditMinusDebit = New System.Windows.Forms.RadioButton()
        Me.Rb_DrCr_DebitMinusCredit = New System.Windows.Forms.RadioButton()
        Me.Chk_DrCrInSameTransactions = New System.Windows.Forms.CheckBox()
        Me.tabCtrlNumericStrat = New System.Windows.Forms.CustomTabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.rb_SparkLine = New System.Windows.Forms.RadioButton()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Grp_TrendCondition = New System.Windows.Forms.GroupBox()
        Me.Chk_Variances = New System.Windows.Forms.CheckBox()
        Me.Chk_Count_Occurrence = New System.Windows.Forms.CheckBox()
        Me.txt_Resultcondition = New System.Windows.Forms.TextBox()
        Me.txt_TrendCondtion = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Chk_MVF = New System.Windows.Forms.CheckBox()
        Me.Chk_Maximum = New System.Windows.Forms.CheckBox()
        Me.Chk_Minimum = New System.Windows.Forms.CheckBox()
        Me.Chk_Average = New System.Windows.Forms.CheckBox()
        Me.Chk_Sum = New System.Windows.Forms.CheckBox()
        Me.Chk_Count = New System.Windows.Forms.CheckBox()
        Me.Grp_Sparklines = New System.Windows.Forms.GroupBox()
        Me.rb_winLoss = New System.Windows.Forms.RadioButton()
        Me.rb_Lines = New System.Windows.Forms.RadioButton()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Input.SuspendLayout()
        Me.Grp_Column4TrendLine.SuspendLayout()
        Me.Grp_SelectOptions.SuspendLayout()
        Me.Grp_DebitCreditInSepSheet.SuspendLayout()
        Me.Grp_DrCrInSame.SuspendLayout()
        Me.tabCtrlNumericStrat.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Grp_TrendCondition.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Grp_Sparklines.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rb_Column
        '
        Me.rb_Column.AutoSize = True
        Me.rb_Column.Location = New System.Drawing.Point(155, 21)
        Me.rb_Column.Name = "rb_Column"
        Me.rb_Column.Size = New System.Drawing.Size(60, 17)
        Me.rb_Column.TabIndex = 1
        Me.rb_Column.TabStop = True
        Me.rb_Column.Text = "Column"
        Me.rb_Column.UseVisualStyleBackColor = True
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlNumericStratIndex"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Grp_Column4TrendLine)
        Me.Input.Controls.Add(Me.Rb_DebitOrCreditColumn)
        Me.Input.Controls.Add(Me.Rb_DebitCreditBalances_Separate)
        Me.Input.Controls.Add(Me.Rb_DebitFirstCreditSecond)
        Me.Input.Controls.Add(Me.Grp_SelectOptions)
        Me.Input.Controls.Add(Me.Rb_CombineDrCrInSingleColumn)
        Me.Input.Controls.Add(Me.Grp_DebitCreditInSepSheet)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(410, 354)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Grp_Column4TrendLine
        '
        Me.Grp_Column4TrendLine.Controls.Add(Me.Rb_TL_Descending)
        Me.Grp_Column4TrendLine.Controls.Add(Me.Cbo_ColumnForTrendlines)
        Me.Grp_Column4TrendLine.Controls.Add(Me.Rb_TL_Ascending)
        Me.Grp_Column4TrendLine.Controls.Add(Me.Label2)
        Me.Grp_Column4TrendLine.Enabled = False
        Me.Grp_Column4TrendLine.Location = New System.Drawing.Point(17, 108)
        Me.Grp_Column4TrendLine.Name = "Grp_Column4TrendLine"
        Me.Grp_Column4TrendLine.Size = New System.Drawing.Size(352, 65)
        Me.Grp_Column4TrendLine.TabIndex = 18
        Me.Grp_Column4TrendLine.TabStop = False
        '
        'Rb_TL_Descending
        '
        Me.Rb_TL_Descending.AutoSize = True
        Me.Rb_TL_Descending.Checked = True
        Me.Rb_TL_Descending.Location = New System.Drawing.Point(257, 42)
        Me.Rb_TL_Descending.Name = "Rb_TL_Descending"
        Me.Rb_TL_Descending.Size = New System.Drawing.Size(82, 17)
        Me.Rb_TL_Descending.TabIndex = 9
        Me.Rb_TL_Descending.TabStop = True
        Me.Rb_TL_Descending.Text = "Descending"
        Me.Rb_TL_Descending.UseVisualStyleBackColor = True
        '
        'Cbo_ColumnForTrendlines
        '
        Me.Cbo_ColumnForTrendlines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_ColumnForTrendlines.FormattingEnabled = True
        Me.Cbo_ColumnForTrendlines.Items.AddRange(New Object() {"Debit", "Credit"})
        Me.Cbo_ColumnForTrendlines.Location = New System.Drawing.Point(148, 15)
        Me.Cbo_ColumnForTrendlines.Name = "Cbo_ColumnForTrendlines"
        Me.Cbo_ColumnForTrendlines.Size = New System.Drawing.Size(191, 21)
        Me.Cbo_ColumnForTrendlines.TabIndex = 7
        '
        'Rb_TL_Ascending
        '
        Me.Rb_TL_Ascending.AutoSize = True
        Me.Rb_TL_Ascending.Location = New System.Drawing.Point(148, 42)
        Me.Rb_TL_Ascending.Name = "Rb_TL_Ascending"
        Me.Rb_TL_Ascending.Size = New System.Drawing.Size(75, 17)
        Me.Rb_TL_Ascending.TabIndex = 8
        Me.Rb_TL_Ascending.Text = "Ascending"
        Me.Rb_TL_Ascending.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Column for Trendline :"
        '
        'Rb_DebitOrCreditColumn
        '
        Me.Rb_DebitOrCreditColumn.AutoSize = True
        Me.Rb_DebitOrCreditColumn.Location = New System.Drawing.Point(17, 86)
        Me.Rb_DebitOrCreditColumn.Name = "Rb_DebitOrCreditColumn"
        Me.Rb_DebitOrCreditColumn.Size = New System.Drawing.Size(125, 17)
        Me.Rb_DebitOrCreditColumn.TabIndex = 30
        Me.Rb_DebitOrCreditColumn.Text = "Debit / Credit column"
        Me.Rb_DebitOrCreditColumn.UseVisualStyleBackColor = True
        '
        'Rb_DebitCreditBalances_Separate
        '
        Me.Rb_DebitCreditBalances_Separate.AutoSize = True
        Me.Rb_DebitCreditBalances_Separate.Location = New System.Drawing.Point(17, 222)
        Me.Rb_DebitCreditBalances_Separate.Name = "Rb_DebitCreditBalances_Separate"
        Me.Rb_DebitCreditBalances_Separate.Size = New System.Drawing.Size(298, 17)
        Me.Rb_DebitCreditBalances_Separate.TabIndex = 1
        Me.Rb_DebitCreditBalances_Separate.Text = "Debit, Credit and Debit/Credit Balances in separate pages"
        Me.Rb_DebitCreditBalances_Separate.UseVisualStyleBackColor = True
        '
        'Rb_DebitFirstCreditSecond
        '
        Me.Rb_DebitFirstCreditSecond.AutoSize = True
        Me.Rb_DebitFirstCreditSecond.Location = New System.Drawing.Point(17, 262)
        Me.Rb_DebitFirstCreditSecond.Name = "Rb_DebitFirstCreditSecond"
        Me.Rb_DebitFirstCreditSecond.Size = New System.Drawing.Size(294, 17)
        Me.Rb_DebitFirstCreditSecond.TabIndex = 29
        Me.Rb_DebitFirstCreditSecond.TabStop = True
        Me.Rb_DebitFirstCreditSecond.Text = "Debit Balances first and then followed by Credit Balances"
        Me.Rb_DebitFirstCreditSecond.UseVisualStyleBackColor = True
        '
        'Grp_SelectOptions
        '
        Me.Grp_SelectOptions.Controls.Add(Me.Rb_Descending)
        Me.Grp_SelectOptions.Controls.Add(Me.Rb_Ascending)
        Me.Grp_SelectOptions.Controls.Add(Me.Cbo_TrendlineBasedOn)
        Me.Grp_SelectOptions.Controls.Add(Me.Label1)
        Me.Grp_SelectOptions.Location = New System.Drawing.Point(6, 8)
        Me.Grp_SelectOptions.Name = "Grp_SelectOptions"
        Me.Grp_SelectOptions.Size = New System.Drawing.Size(398, 71)
        Me.Grp_SelectOptions.TabIndex = 26
        Me.Grp_SelectOptions.TabStop = False
        Me.Grp_SelectOptions.Text = "Select Options :"
        '
        'Rb_Descending
        '
        Me.Rb_Descending.AutoSize = True
        Me.Rb_Descending.Location = New System.Drawing.Point(268, 47)
        Me.Rb_Descending.Name = "Rb_Descending"
        Me.Rb_Descending.Size = New System.Drawing.Size(82, 17)
        Me.Rb_Descending.TabIndex = 5
        Me.Rb_Descending.Text = "Descending"
        Me.Rb_Descending.UseVisualStyleBackColor = True
        '
        'Rb_Ascending
        '
        Me.Rb_Ascending.AutoSize = True
        Me.Rb_Ascending.Checked = True
        Me.Rb_Ascending.Location = New System.Drawing.Point(159, 47)
        Me.Rb_Ascending.Name = "Rb_Ascending"
        Me.Rb_Ascending.Size = New System.Drawing.Size(75, 17)
        Me.Rb_Ascending.TabIndex = 4
        Me.Rb_Ascending.TabStop = True
        Me.Rb_Ascending.Text = "Ascending"
        Me.Rb_Ascending.UseVisualStyleBackColor = True
        '
        'Cbo_TrendlineBasedOn
        '
        Me.Cbo_TrendlineBasedOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_TrendlineBasedOn.FormattingEnabled = True
        Me.Cbo_TrendlineBasedOn.Items.AddRange(New Object() {"LedgerName", "VchType"})
        Me.Cbo_TrendlineBasedOn.Location = New System.Drawing.Point(159, 21)
        Me.Cbo_TrendlineBasedOn.Name = "Cbo_TrendlineBasedOn"
        Me.Cbo_TrendlineBasedOn.Size = New System.Drawing.Size(191, 21)
        Me.Cbo_TrendlineBasedOn.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Trendline Based On :"
        '
        'Rb_CombineDrCrInSingleColumn
        '
        Me.Rb_CombineDrCrInSingleColumn.AutoSize = True
        Me.Rb_CombineDrCrInSingleColumn.Location = New System.Drawing.Point(17, 180)
        Me.Rb_CombineDrCrInSingleColumn.Name = "Rb_CombineDrCrInSingleColumn"
        Me.Rb_CombineDrCrInSingleColumn.Size = New System.Drawing.Size(251, 17)
        Me.Rb_CombineDrCrInSingleColumn.TabIndex = 3
        Me.Rb_CombineDrCrInSingleColumn.Text = "Combine Debits and Credits into a single column"
        Me.Rb_CombineDrCrInSingleColumn.UseVisualStyleBackColor = True
        '
        'Grp_DebitCreditInSepSheet
        '
        Me.Grp_DebitCreditInSepSheet.Controls.Add(Me.Grp_DrCrInSame)
        Me.Grp_DebitCreditInSepSheet.Controls.Add(Me.Chk_DrCrInSameTransactions)
        Me.Grp_DebitCreditInSepSheet.Enabled = False
        Me.Grp_DebitCreditInSepSheet.Location = New System.Drawing.Point(17, 284)
        Me.Grp_DebitCreditInSepSheet.Name = "Grp_DebitCreditInSepSheet"
        Me.Grp_DebitCreditInSepSheet.Size = New System.Drawing.Size(387, 67)
        Me.Grp_DebitCreditInSepSheet.TabIndex = 2
        Me.Grp_DebitCreditInSepSheet.TabStop = False
        '
        'Grp_DrCrInSame
        '
        Me.Grp_DrCrInSame.Controls.Add(Me.Rb_DrCr_CreditMinusDebit)
        Me.Grp_DrCrInSame.Controls.Add(Me.Rb_DrCr_DebitMinusCredit)
        Me.Grp_DrCrInSame.Enabled = False
        Me.Grp_DrCrInSame.Location = New System.Drawing.Point(38, 31)
        Me.Grp_DrCrInSame.Name = "Grp_DrCrInSame"
        Me.Grp_DrCrInSame.Size = New System.Drawing.Size(301, 31)
        Me.Grp_DrCrInSame.TabIndex = 2
        Me.Grp_DrCrInSame.TabStop = False
        '
        'Rb_DrCr_CreditMinusDebit
        '
        Me.Rb_DrCr_CreditMinusDebit.AutoSize = True
        Me.Rb_DrCr_CreditMinusDebit.Location = New System.Drawing.Point(158, 10)
        Me.Rb_DrCr_CreditMinusDebit.Name = "Rb_DrCr_CreditMinusDebit"
        Me.Rb_DrCr_CreditMinusDebit.Size = New System.Drawing.Size(86, 17)
        Me.Rb_DrCr_CreditMinusDebit.TabIndex = 1
        Me.Rb_DrCr_CreditMinusDebit.TabStop = True
        Me.Rb_DrCr_CreditMinusDebit.Text = "Credit - Debit"
        Me.Rb_DrCr_CreditMinusDebit.UseVisualStyleBackColor = True
        '
        'Rb_DrCr_DebitMinusCredit
        '
        Me.Rb_DrCr_DebitMinusCredit.AutoSize = True
        Me.Rb_DrCr_DebitMinusCredit.Location = New System.Drawing.Point(38, 10)
        Me.Rb_DrCr_DebitMinusCredit.Name = "Rb_DrCr_DebitMinusCredit"
        Me.Rb_DrCr_DebitMinusCredit.Size = New System.Drawing.Size(86, 17)
        Me.Rb_DrCr_DebitMinusCredit.TabIndex = 0
        Me.Rb_DrCr_DebitMinusCredit.TabStop = True
        Me.Rb_DrCr_DebitMinusCredit.Text = "Debit - Credit"
        Me.Rb_DrCr_DebitMinusCredit.UseVisualStyleBackColor = True
        '
        'Chk_DrCrInSameTransactions
        '
        Me.Chk_DrCrInSameTransactions.AutoSize = True
        Me.Chk_DrCrInSameTransactions.Location = New System.Drawing.Point(38, 12)
        Me.Chk_DrCrInSameTransactions.Name = "Chk_DrCrInSameTransactions"
        Me.Chk_DrCrInSameTransactions.Size = New System.Drawing.Size(196, 17)
        Me.Chk_DrCrInSameTransactions.TabIndex = 1
        Me.Chk_DrCrInSameTransactions.Text = "Debit && Credit In Same Transactions"
        Me.Chk_DrCrInSameTransactions.UseVisualStyleBackColor = True
        '
        'tabCtrlNumericStrat
        '
        Me.tabCtrlNumericStrat.Controls.Add(Me.Input)
        Me.tabCtrlNumericStrat.Controls.Add(Me.TabPage3)
        Me.tabCtrlNumericStrat.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.tabCtrlNumericStrat.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.tabCtrlNumericStrat.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.tabCtrlNumericStrat.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.tabCtrlNumericStrat.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.tabCtrlNumericStrat.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.tabCtrlNumericStrat.DisplayStyleProvider.FocusTrack = False
        Me.tabCtrlNumericStrat.DisplayStyleProvider.HotTrack = True
        Me.tabCtrlNumericStrat.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Opacity = CType(1.0!, Single)
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Overlap = 16
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Radius = 16
        Me.tabCtrlNumericStrat.DisplayStyleProvider.ShowTabCloser = False
        Me.tabCtrlNumericStrat.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.tabCtrlNumericStrat.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.tabCtrlNumericStrat.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.tabCtrlNumericStrat.HotTrack = True
        Me.tabCtrlNumericStrat.Location = New System.Drawing.Point(3, 2)
        Me.tabCtrlNumericStrat.Name = "tabCtrlNumericStrat"
        Me.tabCtrlNumericStrat.SelectedIndex = 0
        Me.tabCtrlNumericStrat.Size = New System.Drawing.Size(418, 385)
        Me.tabCtrlNumericStrat.TabIndex = 17
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.rb_SparkLine)
        Me.TabPage3.Controls.Add(Me.Chk_SelectAll)
        Me.TabPage3.Controls.Add(Me.Grp_TrendCondition)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.Grp_Sparklines)
        Me.TabPage3.Location = New System.Drawing.Point(4, 27)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(410, 354)
        Me.TabPage3.TabIndex = 5
        Me.TabPage3.Text = "Options"
        '
        'rb_SparkLine
        '
        Me.rb_SparkLine.AutoSize = True
        Me.rb_SparkLine.Checked = True
        Me.rb_SparkLine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rb_SparkLine.Location = New System.Drawing.Point(184, 173)
        Me.rb_SparkLine.Name = "rb_SparkLine"
        Me.rb_SparkLine.Size = New System.Drawing.Size(74, 17)
        Me.rb_SparkLine.TabIndex = 43
        Me.rb_SparkLine.TabStop = True
        Me.rb_SparkLine.Text = "Sparklines"
        Me.rb_SparkLine.UseVisualStyleBackColor = True
        Me.rb_SparkLine.Visible = False
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_SelectAll.Location = New System.Drawing.Point(338, 173)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 76
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Grp_TrendCondition
        '
        Me.Grp_TrendCondition.Controls.Add(Me.Chk_Variances)
        Me.Grp_TrendCondition.Controls.Add(Me.Chk_Count_Occurrence)
        Me.Grp_TrendCondition.Controls.Add(Me.txt_Resultcondition)
        Me.Grp_TrendCondition.Controls.Add(Me.txt_TrendCondtion)
        Me.Grp_TrendCondition.Location = New System.Drawing.Point(7, 15)
        Me.Grp_TrendCondition.Name = "Grp_TrendCondition"
        Me.Grp_TrendCondition.Size = New System.Drawing.Size(396, 98)
        Me.Grp_TrendCondition.TabIndex = 74
        Me.Grp_TrendCondition.TabStop = False
        Me.Grp_TrendCondition.Text = "Result Conditions/Options : "
        '
        'Chk_Variances
        '
        Me.Chk_Variances.AutoSize = True
        Me.Chk_Variances.Location = New System.Drawing.Point(35, 63)
        Me.Chk_Variances.Name = "Chk_Variances"
        Me.Chk_Variances.Size = New System.Drawing.Size(135, 17)
        Me.Chk_Variances.TabIndex = 53
        Me.Chk_Variances.Text = "Values (Variance %) > :"
        Me.Chk_Variances.UseVisualStyleBackColor = True
        '
        'Chk_Count_Occurrence
        '
        Me.Chk_Count_Occurrence.AutoSize = True
        Me.Chk_Count_Occurrence.Location = New System.Drawing.Point(35, 26)
        Me.Chk_Count_Occurrence.Name = "Chk_Count_Occurrence"
        Me.Chk_Count_Occurrence.Size = New System.Drawing.Size(134, 17)
        Me.Chk_Count_Occurrence.TabIndex = 52
        Me.Chk_Count_Occurrence.Text = "Count (Occurrence) > :"
        Me.Chk_Count_Occurrence.UseVisualStyleBackColor = True
        '
        'txt_Resultcondition
        '
        Me.txt_Resultcondition.Location = New System.Drawing.Point(177, 63)
        Me.txt_Resultcondition.Name = "txt_Resultcondition"
        Me.txt_Resultcondition.Size = New System.Drawing.Size(50, 20)
        Me.txt_Resultcondition.TabIndex = 47
        '
        'txt_TrendCondtion
        '
        Me.txt_TrendCondtion.Location = New System.Drawing.Point(177, 26)
        Me.txt_TrendCondtion.Name = "txt_TrendCondtion"
        Me.txt_TrendCondtion.Size = New System.Drawing.Size(50, 20)
        Me.txt_TrendCondtion.TabIndex = 41
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_MVF)
        Me.GroupBox5.Controls.Add(Me.Chk_Maximum)
        Me.GroupBox5.Controls.Add(Me.Chk_Minimum)
        Me.GroupBox5.Controls.Add(Me.Chk_Average)
        Me.GroupBox5.Controls.Add(Me.Chk_Sum)
        Me.GroupBox5.Controls.Add(Me.Chk_Count)
        Me.GroupBox5.Location = New System.Drawing.Point(7, 119)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(396, 48)
        Me.GroupBox5.TabIndex = 75
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Statistics :"
        '
        'Chk_MVF
        '
        Me.Chk_MVF.AutoSize = True
        Me.Chk_MVF.Location = New System.Drawing.Point(335, 19)
        Me.Chk_MVF.Name = "Chk_MVF"
        Me.Chk_MVF.Size = New System.Drawing.Size(48, 17)
        Me.Chk_MVF.TabIndex = 6
        Me.Chk_MVF.Text = "MVF"
        Me.Chk_MVF.UseVisualStyleBackColor = True
        '
        'Chk_Maximum
        '
        Me.Chk_Maximum.AutoSize = True
        Me.Chk_Maximum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Maximum.Location = New System.Drawing.Point(278, 19)
        Me.Chk_Maximum.Name = "Chk_Maximum"
        Me.Chk_Maximum.Size = New System.Drawing.Size(49, 17)
        Me.Chk_Maximum.TabIndex = 4
        Me.Chk_Maximum.Text = "Max."
        Me.Chk_Maximum.UseVisualStyleBackColor = True
        '
        'Chk_Minimum
        '
        Me.Chk_Minimum.AutoSize = True
        Me.Chk_Minimum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Minimum.Location = New System.Drawing.Point(221, 19)
        Me.Chk_Minimum.Name = "Chk_Minimum"
        Me.Chk_Minimum.Size = New System.Drawing.Size(46, 17)
        Me.Chk_Minimum.TabIndex = 3
        Me.Chk_Minimum.Text = "Min."
        Me.Chk_Minimum.UseVisualStyleBackColor = True
        '
        'Chk_Average
        '
        Me.Chk_Average.AutoSize = True
        Me.Chk_Average.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Average.Location = New System.Drawing.Point(140, 19)
        Me.Chk_Average.Name = "Chk_Average"
        Me.Chk_Average.Size = New System.Drawing.Size(66, 17)
        Me.Chk_Average.TabIndex = 2
        Me.Chk_Average.Text = "Average"
        Me.Chk_Average.UseVisualStyleBackColor = True
        '
        'Chk_Sum
        '
        Me.Chk_Sum.AutoSize = True
        Me.Chk_Sum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Sum.Location = New System.Drawing.Point(78, 19)
        Me.Chk_Sum.Name = "Chk_Sum"
        Me.Chk_Sum.Size = New System.Drawing.Size(47, 17)
        Me.Chk_Sum.TabIndex = 1
        Me.Chk_Sum.Text = "Sum"
        Me.Chk_Sum.UseVisualStyleBackColor = True
        '
        'Chk_Count
        '
        Me.Chk_Count.AutoSize = True
        Me.Chk_Count.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Count.Location = New System.Drawing.Point(12, 19)
        Me.Chk_Count.Name = "Chk_Count"
        Me.Chk_Count.Size = New System.Drawing.Size(54, 17)
        Me.Chk_Count.TabIndex = 0
        Me.Chk_Count.Text = "Count"
        Me.Chk_Count.UseVisualStyleBackColor = True
        '
        'Grp_Sparklines
        '
        Me.Grp_Sparklines.Controls.Add(Me.rb_winLoss)
        Me.Grp_Sparklines.Controls.Add(Me.rb_Column)
        Me.Grp_Sparklines.Controls.Add(Me.rb_Lines)
        Me.Grp_Sparklines.Location = New System.Drawing.Point(7, 195)
        Me.Grp_Sparklines.Name = "Grp_Sparklines"
        Me.Grp_Sparklines.Size = New System.Drawing.Size(396, 46)
        Me.Grp_Sparklines.TabIndex = 80
        Me.Grp_Sparklines.TabStop = False
        Me.Grp_Sparklines.Text = "Select Type :"
        '
        'rb_winLoss
        '
        Me.rb_winLoss.AutoSize = True
        Me.rb_winLoss.Location = New System.Drawing.Point(256, 21)
        Me.rb_winLoss.Name = "rb_winLoss"
        Me.rb_winLoss.Size = New System.Drawing.Size(77, 17)
        Me.rb_winLoss.TabIndex = 2
        Me.rb_winLoss.TabStop = True
        Me.rb_winLoss.Text = "Win / Loss"
        Me.rb_winLoss.UseVisualStyleBackColor = True
        '
        'rb_Lines
        '
        Me.rb_Lines.AutoSize = True
        Me.rb_Lines.Checked = True
        Me.rb_Lines.Location = New System.Drawing.Point(61, 21)
        Me.rb_Lines.Name = "rb_Lines"
        Me.rb_Lines.Size = New System.Drawing.Size(45, 17)
        Me.rb_Lines.TabIndex = 0
        Me.rb_Lines.TabStop = True
        Me.rb_Lines.Text = "Line"
        Me.rb_Lines.UseVisualStyleBackColor = True
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(265, 389)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 25)
        Me.btn_ok.TabIndex = 16
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(346, 389)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.btn_Cancel.TabIndex = 15
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_TCAAT_Sparklines_2nd3rdConditions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 416)
        Me.Controls.Add(Me.tabCtrlNumericStrat)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TCAAT_Sparklines_2nd3rdConditions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TrendLines"
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.Grp_Column4TrendLine.ResumeLayout(False)
        Me.Grp_Column4TrendLine.PerformLayout()
        Me.Grp_SelectOptions.ResumeLayout(False)
        Me.Grp_SelectOptions.PerformLayout()
        Me.Grp_DebitCreditInSepSheet.ResumeLayout(False)
        Me.Grp_DebitCreditInSepSheet.PerformLayout()
        Me.Grp_DrCrInSame.ResumeLayout(False)
        Me.Grp_DrCrInSame.PerformLayout()
        Me.tabCtrlNumericStrat.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Grp_TrendCondition.ResumeLayout(False)
        Me.Grp_TrendCondition.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Grp_Sparklines.ResumeLayout(False)
        Me.Grp_Sparklines.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rb_Column As System.Windows.Forms.RadioButton
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Rb_CombineDrCrInSingleColumn As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_DebitCreditInSepSheet As System.Windows.Forms.GroupBox
    Friend WithEvents Grp_DrCrInSame As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_DrCr_CreditMinusDebit As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_DrCr_DebitMinusCredit As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_DrCrInSameTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_DebitCreditBalances_Separate As System.Windows.Forms.RadioButton
    Friend WithEvents tabCtrlNumericStrat As System.Windows.Forms.CustomTabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents rb_SparkLine As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_TrendCondition As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Variances As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Count_Occurrence As System.Windows.Forms.CheckBox
    Friend WithEvents txt_Resultcondition As System.Windows.Forms.TextBox
    Friend WithEvents txt_TrendCondtion As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_MVF As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Maximum As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Minimum As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Average As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Sum As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Count As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_Sparklines As System.Windows.Forms.GroupBox
    Friend WithEvents rb_winLoss As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Lines As System.Windows.Forms.RadioButton
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Grp_SelectOptions As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cbo_TrendlineBasedOn As System.Windows.Forms.ComboBox
    Friend WithEvents Rb_Descending As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ascending As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_DebitFirstCreditSecond As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents Cbo_ColumnForTrendlines As ComboBox
    Friend WithEvents Grp_Column4TrendLine As GroupBox
    Friend WithEvents Rb_TL_Descending As RadioButton
    Friend WithEvents Rb_TL_Ascending As RadioButton
    Friend WithEvents Rb_DebitOrCreditColumn As RadioButton
End Class
