<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Trendline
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Trendline))
        Me.rb_SparkLine = New System.Windows.Forms.RadioButton()
        Me.Chk_MVF = New System.Windows.Forms.CheckBox()
        Me.Chk_Maximum = New System.Windows.Forms.CheckBox()
        Me.Chk_Minimum = New System.Windows.Forms.CheckBox()
        Me.Chk_Average = New System.Windows.Forms.CheckBox()
        Me.Chk_Sum = New System.Windows.Forms.CheckBox()
        Me.Chk_Count = New System.Windows.Forms.CheckBox()
        Me.txt_TrendCondtion = New System.Windows.Forms.TextBox()
        Me.Chk_Variances = New System.Windows.Forms.CheckBox()
        Me.Chk_Count_Occurrence = New System.Windows.Forms.CheckBox()
        Me.txt_Resultcondition = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.rb_winLoss = New System.Windows.Forms.RadioButton()
        Me.rb_Lines = New System.Windows.Forms.RadioButton()
        Me.rb_Column = New System.Windows.Forms.RadioButton()
        Me.Grp_Sparklines = New System.Windows.Forms.GroupBox()
        Me.rad_OptionCombine = New System.Windows.Forms.CheckBox()
        Me.Grp_Combine_Column = New System.Windows.Forms.GroupBox()
        Me.cmb_DebitColumn = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Rb_minuscredit = New System.Windows.Forms.RadioButton()
        Me.Rb_minusdebit = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmb_CreditColumn = New System.Windows.Forms.ComboBox()
        Me.lb_CreditColumn = New System.Windows.Forms.Label()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cb_TransposeColumn = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cb_BaseColumn = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabCtrlNumericStrat = New System.Windows.Forms.CustomTabControl()
        Me.grpby = New System.Windows.Forms.TabPage()
        Me.GrpBoxGroupOn = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lstGrpSelFlds = New System.Windows.Forms.CheckedListBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Grp_TrendCondition = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Sparklines.SuspendLayout()
        Me.Grp_Combine_Column.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabCtrlNumericStrat.SuspendLayout()
        Me.grpby.SuspendLayout()
        Me.GrpBoxGroupOn.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Grp_TrendCondition.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'rb_SparkLine
        '
        Me.rb_SparkLine.AutoSize = True
        Me.rb_SparkLine.Checked = True
        Me.rb_SparkLine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rb_SparkLine.Location = New System.Drawing.Point(147, 178)
        Me.rb_SparkLine.Name = "rb_SparkLine"
        Me.rb_SparkLine.Size = New System.Drawing.Size(74, 17)
        Me.rb_SparkLine.TabIndex = 43
        Me.rb_SparkLine.TabStop = True
        Me.rb_SparkLine.Text = "Sparklines"
        Me.rb_SparkLine.UseVisualStyleBackColor = True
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
        'txt_TrendCondtion
        '
        Me.txt_TrendCondtion.Location = New System.Drawing.Point(202, 25)
        Me.txt_TrendCondtion.Name = "txt_TrendCondtion"
        Me.txt_TrendCondtion.Size = New System.Drawing.Size(50, 20)
        Me.txt_TrendCondtion.TabIndex = 41
        '
        'Chk_Variances
        '
        Me.Chk_Variances.AutoSize = True
        Me.Chk_Variances.Location = New System.Drawing.Point(53, 63)
        Me.Chk_Variances.Name = "Chk_Variances"
        Me.Chk_Variances.Size = New System.Drawing.Size(135, 17)
        Me.Chk_Variances.TabIndex = 53
        Me.Chk_Variances.Text = "Values (Variance %) > :"
        Me.Chk_Variances.UseVisualStyleBackColor = True
        '
        'Chk_Count_Occurrence
        '
        Me.Chk_Count_Occurrence.AutoSize = True
        Me.Chk_Count_Occurrence.Location = New System.Drawing.Point(54, 25)
        Me.Chk_Count_Occurrence.Name = "Chk_Count_Occurrence"
        Me.Chk_Count_Occurrence.Size = New System.Drawing.Size(134, 17)
        Me.Chk_Count_Occurrence.TabIndex = 52
        Me.Chk_Count_Occurrence.Text = "Count (Occurrence) > :"
        Me.Chk_Count_Occurrence.UseVisualStyleBackColor = True
        '
        'txt_Resultcondition
        '
        Me.txt_Resultcondition.Location = New System.Drawing.Point(202, 63)
        Me.txt_Resultcondition.Name = "txt_Resultcondition"
        Me.txt_Resultcondition.Size = New System.Drawing.Size(50, 20)
        Me.txt_Resultcondition.TabIndex = 47
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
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
        'Grp_Sparklines
        '
        Me.Grp_Sparklines.Controls.Add(Me.rb_winLoss)
        Me.Grp_Sparklines.Controls.Add(Me.rb_Column)
        Me.Grp_Sparklines.Controls.Add(Me.rb_Lines)
        Me.Grp_Sparklines.Location = New System.Drawing.Point(7, 199)
        Me.Grp_Sparklines.Name = "Grp_Sparklines"
        Me.Grp_Sparklines.Size = New System.Drawing.Size(396, 46)
        Me.Grp_Sparklines.TabIndex = 80
        Me.Grp_Sparklines.TabStop = False
        Me.Grp_Sparklines.Text = "Select Type :"
        '
        'rad_OptionCombine
        '
        Me.rad_OptionCombine.AutoSize = True
        Me.rad_OptionCombine.Location = New System.Drawing.Point(17, 11)
        Me.rad_OptionCombine.Name = "rad_OptionCombine"
        Me.rad_OptionCombine.Size = New System.Drawing.Size(252, 17)
        Me.rad_OptionCombine.TabIndex = 27
        Me.rad_OptionCombine.Text = "Combine Debits and Credits into a single column"
        Me.rad_OptionCombine.UseVisualStyleBackColor = True
        '
        'Grp_Combine_Column
        '
        Me.Grp_Combine_Column.Controls.Add(Me.cmb_DebitColumn)
        Me.Grp_Combine_Column.Controls.Add(Me.GroupBox6)
        Me.Grp_Combine_Column.Controls.Add(Me.Label7)
        Me.Grp_Combine_Column.Controls.Add(Me.cmb_CreditColumn)
        Me.Grp_Combine_Column.Controls.Add(Me.lb_CreditColumn)
        Me.Grp_Combine_Column.Location = New System.Drawing.Point(6, 46)
        Me.Grp_Combine_Column.Name = "Grp_Combine_Column"
        Me.Grp_Combine_Column.Size = New System.Drawing.Size(398, 91)
        Me.Grp_Combine_Column.TabIndex = 25
        Me.Grp_Combine_Column.TabStop = False
        Me.Grp_Combine_Column.Text = "Select Column to Combine :"
        Me.Grp_Combine_Column.Visible = False
        '
        'cmb_DebitColumn
        '
        Me.cmb_DebitColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_DebitColumn.FormattingEnabled = True
        Me.cmb_DebitColumn.Location = New System.Drawing.Point(76, 23)
        Me.cmb_DebitColumn.Name = "cmb_DebitColumn"
        Me.cmb_DebitColumn.Size = New System.Drawing.Size(147, 21)
        Me.cmb_DebitColumn.TabIndex = 4
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Rb_minuscredit)
        Me.GroupBox6.Controls.Add(Me.Rb_minusdebit)
        Me.GroupBox6.Location = New System.Drawing.Point(235, 14)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(153, 71)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Dr / Cr Options for Symbol :"
        '
        'Rb_minuscredit
        '
        Me.Rb_minuscredit.AutoSize = True
        Me.Rb_minuscredit.Checked = True
        Me.Rb_minuscredit.Location = New System.Drawing.Point(34, 42)
        Me.Rb_minuscredit.Name = "Rb_minuscredit"
        Me.Rb_minuscredit.Size = New System.Drawing.Size(110, 17)
        Me.Rb_minuscredit.TabIndex = 8
        Me.Rb_minuscredit.TabStop = True
        Me.Rb_minuscredit.Text = "Minus (-) As Credit"
        Me.Rb_minuscredit.UseVisualStyleBackColor = True
        '
        'Rb_minusdebit
        '
        Me.Rb_minusdebit.AutoSize = True
        Me.Rb_minusdebit.Location = New System.Drawing.Point(34, 19)
        Me.Rb_minusdebit.Name = "Rb_minusdebit"
        Me.Rb_minusdebit.Size = New System.Drawing.Size(108, 17)
        Me.Rb_minusdebit.TabIndex = 7
        Me.Rb_minusdebit.Text = "Minus (-) As Debit"
        Me.Rb_minusdebit.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(47, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Primary :"
        '
        'cmb_CreditColumn
        '
        Me.cmb_CreditColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_CreditColumn.FormattingEnabled = True
        Me.cmb_CreditColumn.Location = New System.Drawing.Point(76, 53)
        Me.cmb_CreditColumn.Name = "cmb_CreditColumn"
        Me.cmb_CreditColumn.Size = New System.Drawing.Size(147, 21)
        Me.cmb_CreditColumn.TabIndex = 6
        '
        'lb_CreditColumn
        '
        Me.lb_CreditColumn.AutoSize = True
        Me.lb_CreditColumn.Location = New System.Drawing.Point(8, 53)
        Me.lb_CreditColumn.Name = "lb_CreditColumn"
        Me.lb_CreditColumn.Size = New System.Drawing.Size(64, 13)
        Me.lb_CreditColumn.TabIndex = 5
        Me.lb_CreditColumn.Text = "Secondary :"
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlNumericStratIndex"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.rad_OptionCombine)
        Me.Input.Controls.Add(Me.Grp_Combine_Column)
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.GroupBox1)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(410, 276)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cb_TransposeColumn)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 222)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(392, 48)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select :"
        Me.GroupBox3.Visible = False
        '
        'cb_TransposeColumn
        '
        Me.cb_TransposeColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_TransposeColumn.FormattingEnabled = True
        Me.cb_TransposeColumn.Location = New System.Drawing.Point(158, 17)
        Me.cb_TransposeColumn.Name = "cb_TransposeColumn"
        Me.cb_TransposeColumn.Size = New System.Drawing.Size(191, 21)
        Me.cb_TransposeColumn.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Column for Trendline:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TabControl1)
        Me.GroupBox1.Controls.Add(Me.cb_BaseColumn)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 149)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(392, 56)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select :"
        Me.GroupBox1.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(400, 87)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(200, 100)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(192, 74)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(192, 74)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cb_BaseColumn
        '
        Me.cb_BaseColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BaseColumn.FormattingEnabled = True
        Me.cb_BaseColumn.Location = New System.Drawing.Point(158, 20)
        Me.cb_BaseColumn.Name = "cb_BaseColumn"
        Me.cb_BaseColumn.Size = New System.Drawing.Size(191, 21)
        Me.cb_BaseColumn.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Primary Column :"
        '
        'tabCtrlNumericStrat
        '
        Me.tabCtrlNumericStrat.Controls.Add(Me.Input)
        Me.tabCtrlNumericStrat.Controls.Add(Me.grpby)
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
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Opacity = 1.0!
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Overlap = 16
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.tabCtrlNumericStrat.DisplayStyleProvider.Radius = 16
        Me.tabCtrlNumericStrat.DisplayStyleProvider.ShowTabCloser = False
        Me.tabCtrlNumericStrat.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.tabCtrlNumericStrat.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.tabCtrlNumericStrat.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.tabCtrlNumericStrat.HotTrack = True
        Me.tabCtrlNumericStrat.Location = New System.Drawing.Point(3, 3)
        Me.tabCtrlNumericStrat.Name = "tabCtrlNumericStrat"
        Me.tabCtrlNumericStrat.SelectedIndex = 0
        Me.tabCtrlNumericStrat.Size = New System.Drawing.Size(418, 307)
        Me.tabCtrlNumericStrat.TabIndex = 13
        '
        'grpby
        '
        Me.grpby.BackColor = System.Drawing.SystemColors.Control
        Me.grpby.Controls.Add(Me.GrpBoxGroupOn)
        Me.grpby.Location = New System.Drawing.Point(4, 27)
        Me.grpby.Name = "grpby"
        Me.grpby.Size = New System.Drawing.Size(410, 276)
        Me.grpby.TabIndex = 2
        Me.grpby.Text = "Group By"
        '
        'GrpBoxGroupOn
        '
        Me.GrpBoxGroupOn.Controls.Add(Me.Label5)
        Me.GrpBoxGroupOn.Controls.Add(Me.lstGrpSelFlds)
        Me.GrpBoxGroupOn.Location = New System.Drawing.Point(4, 0)
        Me.GrpBoxGroupOn.Name = "GrpBoxGroupOn"
        Me.GrpBoxGroupOn.Size = New System.Drawing.Size(393, 263)
        Me.GrpBoxGroupOn.TabIndex = 3
        Me.GrpBoxGroupOn.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(26, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Selected Fields:"
        '
        'lstGrpSelFlds
        '
        Me.lstGrpSelFlds.CheckOnClick = True
        Me.lstGrpSelFlds.FormattingEnabled = True
        Me.lstGrpSelFlds.Location = New System.Drawing.Point(29, 55)
        Me.lstGrpSelFlds.Name = "lstGrpSelFlds"
        Me.lstGrpSelFlds.Size = New System.Drawing.Size(322, 184)
        Me.lstGrpSelFlds.TabIndex = 45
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
        Me.TabPage3.Size = New System.Drawing.Size(410, 276)
        Me.TabPage3.TabIndex = 5
        Me.TabPage3.Text = "Options"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_SelectAll.Location = New System.Drawing.Point(331, 178)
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_MVF)
        Me.GroupBox5.Controls.Add(Me.Chk_Maximum)
        Me.GroupBox5.Controls.Add(Me.Chk_Minimum)
        Me.GroupBox5.Controls.Add(Me.Chk_Average)
        Me.GroupBox5.Controls.Add(Me.Chk_Sum)
        Me.GroupBox5.Controls.Add(Me.Chk_Count)
        Me.GroupBox5.Location = New System.Drawing.Point(7, 124)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(396, 48)
        Me.GroupBox5.TabIndex = 75
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Statistics :"
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(261, 312)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 25)
        Me.btn_ok.TabIndex = 12
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(342, 312)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.btn_Cancel.TabIndex = 11
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_Trendline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 341)
        Me.Controls.Add(Me.tabCtrlNumericStrat)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Trendline"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TrendLines"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Sparklines.ResumeLayout(False)
        Me.Grp_Sparklines.PerformLayout()
        Me.Grp_Combine_Column.ResumeLayout(False)
        Me.Grp_Combine_Column.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tabCtrlNumericStrat.ResumeLayout(False)
        Me.grpby.ResumeLayout(False)
        Me.GrpBoxGroupOn.ResumeLayout(False)
        Me.GrpBoxGroupOn.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Grp_TrendCondition.ResumeLayout(False)
        Me.Grp_TrendCondition.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rb_SparkLine As RadioButton
    Friend WithEvents Chk_MVF As CheckBox
    Friend WithEvents Chk_Maximum As CheckBox
    Friend WithEvents Chk_Minimum As CheckBox
    Friend WithEvents Chk_Average As CheckBox
    Friend WithEvents Chk_Sum As CheckBox
    Friend WithEvents Chk_Count As CheckBox
    Friend WithEvents txt_TrendCondtion As TextBox
    Friend WithEvents Chk_Variances As CheckBox
    Friend WithEvents Chk_Count_Occurrence As CheckBox
    Friend WithEvents txt_Resultcondition As TextBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents tabCtrlNumericStrat As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents rad_OptionCombine As CheckBox
    Friend WithEvents Grp_Combine_Column As GroupBox
    Friend WithEvents cmb_DebitColumn As ComboBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Rb_minuscredit As RadioButton
    Friend WithEvents Rb_minusdebit As RadioButton
    Friend WithEvents Label7 As Label
    Friend WithEvents cmb_CreditColumn As ComboBox
    Friend WithEvents lb_CreditColumn As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cb_TransposeColumn As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cb_BaseColumn As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents grpby As TabPage
    Friend WithEvents GrpBoxGroupOn As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lstGrpSelFlds As CheckedListBox
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Grp_TrendCondition As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Grp_Sparklines As GroupBox
    Friend WithEvents rb_winLoss As RadioButton
    Friend WithEvents rb_Column As RadioButton
    Friend WithEvents rb_Lines As RadioButton
    Friend WithEvents btn_ok As Button
    Friend WithEvents btn_Cancel As Button
End Class
