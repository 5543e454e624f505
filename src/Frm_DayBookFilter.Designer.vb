Partial Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_DayBookFilter))
        Me.CboField3 = New System.Windows.Forms.ComboBox()
        Me.CboValue3 = New System.Windows.Forms.ComboBox()
        Me.OptAnd3 = New System.Windows.Forms.RadioButton()
        Me.CboField7 = New System.Windows.Forms.ComboBox()
        Me.CboFilter7 = New System.Windows.Forms.ComboBox()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboFilter3 = New System.Windows.Forms.ComboBox()
        Me.OptOr3 = New System.Windows.Forms.RadioButton()
        Me.CboValue7 = New System.Windows.Forms.ComboBox()
        Me.OptAnd7 = New System.Windows.Forms.RadioButton()
        Me.OptAnd5 = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel10 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Rb_CondGroup = New System.Windows.Forms.RadioButton()
        Me.Cbo_Group = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField1 = New System.Windows.Forms.ComboBox()
        Me.CboFilter1 = New System.Windows.Forms.ComboBox()
        Me.CboValue1 = New System.Windows.Forms.ComboBox()
        Me.OptAnd1 = New System.Windows.Forms.RadioButton()
        Me.OptOr1 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField2 = New System.Windows.Forms.ComboBox()
        Me.CboFilter2 = New System.Windows.Forms.ComboBox()
        Me.CboValue2 = New System.Windows.Forms.ComboBox()
        Me.OptAnd2 = New System.Windows.Forms.RadioButton()
        Me.OptOr2 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel9 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField4 = New System.Windows.Forms.ComboBox()
        Me.CboFilter4 = New System.Windows.Forms.ComboBox()
        Me.CboValue4 = New System.Windows.Forms.ComboBox()
        Me.OptAnd4 = New System.Windows.Forms.RadioButton()
        Me.OptOr4 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel8 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField8 = New System.Windows.Forms.ComboBox()
        Me.CboFilter8 = New System.Windows.Forms.ComboBox()
        Me.CboValue8 = New System.Windows.Forms.ComboBox()
        Me.OptAnd8 = New System.Windows.Forms.RadioButton()
        Me.OptOr8 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField5 = New System.Windows.Forms.ComboBox()
        Me.CboFilter5 = New System.Windows.Forms.ComboBox()
        Me.CboValue5 = New System.Windows.Forms.ComboBox()
        Me.OptOr5 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel7 = New System.Windows.Forms.FlowLayoutPanel()
        Me.OptOr7 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel6 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField6 = New System.Windows.Forms.ComboBox()
        Me.CboFilter6 = New System.Windows.Forms.ComboBox()
        Me.CboValue6 = New System.Windows.Forms.ComboBox()
        Me.OptAnd6 = New System.Windows.Forms.RadioButton()
        Me.OptOr6 = New System.Windows.Forms.RadioButton()
        Me.buttonHelp = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel10.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel4.SuspendLayout()
        Me.FlowLayoutPanel8.SuspendLayout()
        Me.FlowLayoutPanel5.SuspendLayout()
        Me.FlowLayoutPanel7.SuspendLayout()
        Me.FlowLayoutPanel6.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CboField3
        '
        Me.CboField3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField3.FormattingEnabled = True
        Me.CboField3.Location = New System.Drawing.Point(3, 3)
        Me.CboField3.Name = "CboField3"
        Me.CboField3.Size = New System.Drawing.Size(176, 21)
        Me.CboField3.TabIndex = 28
        '
        'CboValue3
        '
        Me.CboValue3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue3.FormattingEnabled = True
        Me.CboValue3.Location = New System.Drawing.Point(316, 3)
        Me.CboValue3.Name = "CboValue3"
        Me.CboValue3.Size = New System.Drawing.Size(122, 21)
        Me.CboValue3.TabIndex = 30
        '
        'OptAnd3
        '
        Me.OptAnd3.AutoSize = True
        Me.OptAnd3.Checked = True
        Me.OptAnd3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd3.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd3.Name = "OptAnd3"
        Me.OptAnd3.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd3.TabIndex = 26
        Me.OptAnd3.TabStop = True
        Me.OptAnd3.Text = "And"
        Me.OptAnd3.UseVisualStyleBackColor = True
        '
        'CboField7
        '
        Me.CboField7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField7.FormattingEnabled = True
        Me.CboField7.Location = New System.Drawing.Point(3, 3)
        Me.CboField7.Name = "CboField7"
        Me.CboField7.Size = New System.Drawing.Size(176, 21)
        Me.CboField7.TabIndex = 28
        '
        'CboFilter7
        '
        Me.CboFilter7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter7.FormattingEnabled = True
        Me.CboFilter7.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter7.Name = "CboFilter7"
        Me.CboFilter7.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter7.TabIndex = 29
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.CboField3)
        Me.FlowLayoutPanel3.Controls.Add(Me.CboFilter3)
        Me.FlowLayoutPanel3.Controls.Add(Me.CboValue3)
        Me.FlowLayoutPanel3.Controls.Add(Me.OptAnd3)
        Me.FlowLayoutPanel3.Controls.Add(Me.OptOr3)
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(3, 147)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel3.TabIndex = 91
        '
        'CboFilter3
        '
        Me.CboFilter3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter3.FormattingEnabled = True
        Me.CboFilter3.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter3.Name = "CboFilter3"
        Me.CboFilter3.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter3.TabIndex = 29
        '
        'OptOr3
        '
        Me.OptOr3.AutoSize = True
        Me.OptOr3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr3.Location = New System.Drawing.Point(494, 3)
        Me.OptOr3.Name = "OptOr3"
        Me.OptOr3.Size = New System.Drawing.Size(36, 17)
        Me.OptOr3.TabIndex = 27
        Me.OptOr3.Text = "Or"
        Me.OptOr3.UseVisualStyleBackColor = True
        '
        'CboValue7
        '
        Me.CboValue7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue7.FormattingEnabled = True
        Me.CboValue7.Location = New System.Drawing.Point(316, 3)
        Me.CboValue7.Name = "CboValue7"
        Me.CboValue7.Size = New System.Drawing.Size(122, 21)
        Me.CboValue7.TabIndex = 30
        '
        'OptAnd7
        '
        Me.OptAnd7.AutoSize = True
        Me.OptAnd7.Checked = True
        Me.OptAnd7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd7.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd7.Name = "OptAnd7"
        Me.OptAnd7.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd7.TabIndex = 26
        Me.OptAnd7.TabStop = True
        Me.OptAnd7.Text = "And"
        Me.OptAnd7.UseVisualStyleBackColor = True
        '
        'OptAnd5
        '
        Me.OptAnd5.AutoSize = True
        Me.OptAnd5.Checked = True
        Me.OptAnd5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd5.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd5.Name = "OptAnd5"
        Me.OptAnd5.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd5.TabIndex = 26
        Me.OptAnd5.TabStop = True
        Me.OptAnd5.Text = "And"
        Me.OptAnd5.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(557, 289)
        Me.Panel3.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoScroll = True
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel10, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel1, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel2, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel3, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel9, 0, 10)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel4, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel8, 0, 9)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel5, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel7, 0, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel6, 0, 7)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 11
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(557, 289)
        Me.TableLayoutPanel2.TabIndex = 101
        '
        'FlowLayoutPanel10
        '
        Me.FlowLayoutPanel10.Controls.Add(Me.Rb_CondGroup)
        Me.FlowLayoutPanel10.Controls.Add(Me.Cbo_Group)
        Me.FlowLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel10.Location = New System.Drawing.Point(3, 39)
        Me.FlowLayoutPanel10.Name = "FlowLayoutPanel10"
        Me.FlowLayoutPanel10.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel10.TabIndex = 98
        '
        'Rb_CondGroup
        '
        Me.Rb_CondGroup.AutoSize = True
        Me.Rb_CondGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Rb_CondGroup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Rb_CondGroup.Location = New System.Drawing.Point(3, 3)
        Me.Rb_CondGroup.Name = "Rb_CondGroup"
        Me.Rb_CondGroup.Size = New System.Drawing.Size(93, 17)
        Me.Rb_CondGroup.TabIndex = 26
        Me.Rb_CondGroup.Text = "Parent Name :"
        Me.Rb_CondGroup.UseVisualStyleBackColor = True
        Me.Rb_CondGroup.Visible = False
        '
        'Cbo_Group
        '
        Me.Cbo_Group.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Group.FormattingEnabled = True
        Me.Cbo_Group.Location = New System.Drawing.Point(102, 3)
        Me.Cbo_Group.Name = "Cbo_Group"
        Me.Cbo_Group.Size = New System.Drawing.Size(166, 21)
        Me.Cbo_Group.TabIndex = 27
        Me.Cbo_Group.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoScroll = True
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.14607!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.7191!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 23.40824!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.10112!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(551, 30)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(472, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Condition"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(346, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Select Value"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(217, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Select Filter"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(59, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select FIeld"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.CboField1)
        Me.FlowLayoutPanel1.Controls.Add(Me.CboFilter1)
        Me.FlowLayoutPanel1.Controls.Add(Me.CboValue1)
        Me.FlowLayoutPanel1.Controls.Add(Me.OptAnd1)
        Me.FlowLayoutPanel1.Controls.Add(Me.OptOr1)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 75)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel1.TabIndex = 89
        '
        'CboField1
        '
        Me.CboField1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField1.FormattingEnabled = True
        Me.CboField1.Location = New System.Drawing.Point(3, 3)
        Me.CboField1.Name = "CboField1"
        Me.CboField1.Size = New System.Drawing.Size(176, 21)
        Me.CboField1.TabIndex = 28
        '
        'CboFilter1
        '
        Me.CboFilter1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter1.FormattingEnabled = True
        Me.CboFilter1.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter1.Name = "CboFilter1"
        Me.CboFilter1.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter1.TabIndex = 29
        '
        'CboValue1
        '
        Me.CboValue1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CboValue1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CboValue1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue1.FormattingEnabled = True
        Me.CboValue1.Location = New System.Drawing.Point(316, 3)
        Me.CboValue1.Name = "CboValue1"
        Me.CboValue1.Size = New System.Drawing.Size(122, 21)
        Me.CboValue1.TabIndex = 30
        '
        'OptAnd1
        '
        Me.OptAnd1.AutoSize = True
        Me.OptAnd1.Checked = True
        Me.OptAnd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd1.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd1.Name = "OptAnd1"
        Me.OptAnd1.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd1.TabIndex = 26
        Me.OptAnd1.TabStop = True
        Me.OptAnd1.Text = "And"
        Me.OptAnd1.UseVisualStyleBackColor = True
        '
        'OptOr1
        '
        Me.OptOr1.AutoSize = True
        Me.OptOr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr1.Location = New System.Drawing.Point(494, 3)
        Me.OptOr1.Name = "OptOr1"
        Me.OptOr1.Size = New System.Drawing.Size(36, 17)
        Me.OptOr1.TabIndex = 27
        Me.OptOr1.Text = "Or"
        Me.OptOr1.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.CboField2)
        Me.FlowLayoutPanel2.Controls.Add(Me.CboFilter2)
        Me.FlowLayoutPanel2.Controls.Add(Me.CboValue2)
        Me.FlowLayoutPanel2.Controls.Add(Me.OptAnd2)
        Me.FlowLayoutPanel2.Controls.Add(Me.OptOr2)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(3, 111)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel2.TabIndex = 90
        '
        'CboField2
        '
        Me.CboField2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField2.FormattingEnabled = True
        Me.CboField2.Location = New System.Drawing.Point(3, 3)
        Me.CboField2.Name = "CboField2"
        Me.CboField2.Size = New System.Drawing.Size(176, 21)
        Me.CboField2.TabIndex = 28
        '
        'CboFilter2
        '
        Me.CboFilter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter2.FormattingEnabled = True
        Me.CboFilter2.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter2.Name = "CboFilter2"
        Me.CboFilter2.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter2.TabIndex = 29
        '
        'CboValue2
        '
        Me.CboValue2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue2.FormattingEnabled = True
        Me.CboValue2.Location = New System.Drawing.Point(316, 3)
        Me.CboValue2.Name = "CboValue2"
        Me.CboValue2.Size = New System.Drawing.Size(122, 21)
        Me.CboValue2.TabIndex = 30
        '
        'OptAnd2
        '
        Me.OptAnd2.AutoSize = True
        Me.OptAnd2.Checked = True
        Me.OptAnd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd2.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd2.Name = "OptAnd2"
        Me.OptAnd2.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd2.TabIndex = 26
        Me.OptAnd2.TabStop = True
        Me.OptAnd2.Text = "And"
        Me.OptAnd2.UseVisualStyleBackColor = True
        '
        'OptOr2
        '
        Me.OptOr2.AutoSize = True
        Me.OptOr2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr2.Location = New System.Drawing.Point(494, 3)
        Me.OptOr2.Name = "OptOr2"
        Me.OptOr2.Size = New System.Drawing.Size(36, 17)
        Me.OptOr2.TabIndex = 27
        Me.OptOr2.Text = "Or"
        Me.OptOr2.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel9
        '
        Me.FlowLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel9.Location = New System.Drawing.Point(3, 363)
        Me.FlowLayoutPanel9.Name = "FlowLayoutPanel9"
        Me.FlowLayoutPanel9.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel9.TabIndex = 97
        '
        'FlowLayoutPanel4
        '
        Me.FlowLayoutPanel4.Controls.Add(Me.CboField4)
        Me.FlowLayoutPanel4.Controls.Add(Me.CboFilter4)
        Me.FlowLayoutPanel4.Controls.Add(Me.CboValue4)
        Me.FlowLayoutPanel4.Controls.Add(Me.OptAnd4)
        Me.FlowLayoutPanel4.Controls.Add(Me.OptOr4)
        Me.FlowLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(3, 183)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel4.TabIndex = 92
        '
        'CboField4
        '
        Me.CboField4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField4.FormattingEnabled = True
        Me.CboField4.Location = New System.Drawing.Point(3, 3)
        Me.CboField4.Name = "CboField4"
        Me.CboField4.Size = New System.Drawing.Size(176, 21)
        Me.CboField4.TabIndex = 28
        '
        'CboFilter4
        '
        Me.CboFilter4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter4.FormattingEnabled = True
        Me.CboFilter4.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter4.Name = "CboFilter4"
        Me.CboFilter4.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter4.TabIndex = 29
        '
        'CboValue4
        '
        Me.CboValue4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue4.FormattingEnabled = True
        Me.CboValue4.Location = New System.Drawing.Point(316, 3)
        Me.CboValue4.Name = "CboValue4"
        Me.CboValue4.Size = New System.Drawing.Size(122, 21)
        Me.CboValue4.TabIndex = 30
        '
        'OptAnd4
        '
        Me.OptAnd4.AutoSize = True
        Me.OptAnd4.Checked = True
        Me.OptAnd4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd4.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd4.Name = "OptAnd4"
        Me.OptAnd4.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd4.TabIndex = 26
        Me.OptAnd4.TabStop = True
        Me.OptAnd4.Text = "And"
        Me.OptAnd4.UseVisualStyleBackColor = True
        '
        'OptOr4
        '
        Me.OptOr4.AutoSize = True
        Me.OptOr4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr4.Location = New System.Drawing.Point(494, 3)
        Me.OptOr4.Name = "OptOr4"
        Me.OptOr4.Size = New System.Drawing.Size(36, 17)
        Me.OptOr4.TabIndex = 27
        Me.OptOr4.Text = "Or"
        Me.OptOr4.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel8
        '
        Me.FlowLayoutPanel8.Controls.Add(Me.CboField8)
        Me.FlowLayoutPanel8.Controls.Add(Me.CboFilter8)
        Me.FlowLayoutPanel8.Controls.Add(Me.CboValue8)
        Me.FlowLayoutPanel8.Controls.Add(Me.OptAnd8)
        Me.FlowLayoutPanel8.Controls.Add(Me.OptOr8)
        Me.FlowLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel8.Location = New System.Drawing.Point(3, 327)
        Me.FlowLayoutPanel8.Name = "FlowLayoutPanel8"
        Me.FlowLayoutPanel8.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel8.TabIndex = 96
        '
        'CboField8
        '
        Me.CboField8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField8.FormattingEnabled = True
        Me.CboField8.Location = New System.Drawing.Point(3, 3)
        Me.CboField8.Name = "CboField8"
        Me.CboField8.Size = New System.Drawing.Size(176, 21)
        Me.CboField8.TabIndex = 28
        '
        'CboFilter8
        '
        Me.CboFilter8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter8.FormattingEnabled = True
        Me.CboFilter8.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter8.Name = "CboFilter8"
        Me.CboFilter8.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter8.TabIndex = 29
        '
        'CboValue8
        '
        Me.CboValue8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue8.FormattingEnabled = True
        Me.CboValue8.Location = New System.Drawing.Point(316, 3)
        Me.CboValue8.Name = "CboValue8"
        Me.CboValue8.Size = New System.Drawing.Size(122, 21)
        Me.CboValue8.TabIndex = 30
        '
        'OptAnd8
        '
        Me.OptAnd8.AutoSize = True
        Me.OptAnd8.Checked = True
        Me.OptAnd8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd8.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd8.Name = "OptAnd8"
        Me.OptAnd8.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd8.TabIndex = 26
        Me.OptAnd8.TabStop = True
        Me.OptAnd8.Text = "And"
        Me.OptAnd8.UseVisualStyleBackColor = True
        '
        'OptOr8
        '
        Me.OptOr8.AutoSize = True
        Me.OptOr8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr8.Location = New System.Drawing.Point(494, 3)
        Me.OptOr8.Name = "OptOr8"
        Me.OptOr8.Size = New System.Drawing.Size(36, 17)
        Me.OptOr8.TabIndex = 27
        Me.OptOr8.Text = "Or"
        Me.OptOr8.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel5
        '
        Me.FlowLayoutPanel5.Controls.Add(Me.CboField5)
        Me.FlowLayoutPanel5.Controls.Add(Me.CboFilter5)
        Me.FlowLayoutPanel5.Controls.Add(Me.CboValue5)
        Me.FlowLayoutPanel5.Controls.Add(Me.OptAnd5)
        Me.FlowLayoutPanel5.Controls.Add(Me.OptOr5)
        Me.FlowLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel5.Location = New System.Drawing.Point(3, 219)
        Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
        Me.FlowLayoutPanel5.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel5.TabIndex = 93
        '
        'CboField5
        '
        Me.CboField5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField5.FormattingEnabled = True
        Me.CboField5.Location = New System.Drawing.Point(3, 3)
        Me.CboField5.Name = "CboField5"
        Me.CboField5.Size = New System.Drawing.Size(176, 21)
        Me.CboField5.TabIndex = 28
        '
        'CboFilter5
        '
        Me.CboFilter5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter5.FormattingEnabled = True
        Me.CboFilter5.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter5.Name = "CboFilter5"
        Me.CboFilter5.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter5.TabIndex = 29
        '
        'CboValue5
        '
        Me.CboValue5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue5.FormattingEnabled = True
        Me.CboValue5.Location = New System.Drawing.Point(316, 3)
        Me.CboValue5.Name = "CboValue5"
        Me.CboValue5.Size = New System.Drawing.Size(122, 21)
        Me.CboValue5.TabIndex = 30
        '
        'OptOr5
        '
        Me.OptOr5.AutoSize = True
        Me.OptOr5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr5.Location = New System.Drawing.Point(494, 3)
        Me.OptOr5.Name = "OptOr5"
        Me.OptOr5.Size = New System.Drawing.Size(36, 17)
        Me.OptOr5.TabIndex = 27
        Me.OptOr5.Text = "Or"
        Me.OptOr5.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel7
        '
        Me.FlowLayoutPanel7.Controls.Add(Me.CboField7)
        Me.FlowLayoutPanel7.Controls.Add(Me.CboFilter7)
        Me.FlowLayoutPanel7.Controls.Add(Me.CboValue7)
        Me.FlowLayoutPanel7.Controls.Add(Me.OptAnd7)
        Me.FlowLayoutPanel7.Controls.Add(Me.OptOr7)
        Me.FlowLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel7.Location = New System.Drawing.Point(3, 291)
        Me.FlowLayoutPanel7.Name = "FlowLayoutPanel7"
        Me.FlowLayoutPanel7.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel7.TabIndex = 95
        '
        'OptOr7
        '
        Me.OptOr7.AutoSize = True
        Me.OptOr7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr7.Location = New System.Drawing.Point(494, 3)
        Me.OptOr7.Name = "OptOr7"
        Me.OptOr7.Size = New System.Drawing.Size(36, 17)
        Me.OptOr7.TabIndex = 27
        Me.OptOr7.Text = "Or"
        Me.OptOr7.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel6
        '
        Me.FlowLayoutPanel6.Controls.Add(Me.CboField6)
        Me.FlowLayoutPanel6.Controls.Add(Me.CboFilter6)
        Me.FlowLayoutPanel6.Controls.Add(Me.CboValue6)
        Me.FlowLayoutPanel6.Controls.Add(Me.OptAnd6)
        Me.FlowLayoutPanel6.Controls.Add(Me.OptOr6)
        Me.FlowLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel6.Location = New System.Drawing.Point(3, 255)
        Me.FlowLayoutPanel6.Name = "FlowLayoutPanel6"
        Me.FlowLayoutPanel6.Size = New System.Drawing.Size(551, 30)
        Me.FlowLayoutPanel6.TabIndex = 94
        '
        'CboField6
        '
        Me.CboField6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboField6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboField6.FormattingEnabled = True
        Me.CboField6.Location = New System.Drawing.Point(3, 3)
        Me.CboField6.Name = "CboField6"
        Me.CboField6.Size = New System.Drawing.Size(176, 21)
        Me.CboField6.TabIndex = 28
        '
        'CboFilter6
        '
        Me.CboFilter6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFilter6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboFilter6.FormattingEnabled = True
        Me.CboFilter6.Location = New System.Drawing.Point(185, 3)
        Me.CboFilter6.Name = "CboFilter6"
        Me.CboFilter6.Size = New System.Drawing.Size(125, 21)
        Me.CboFilter6.TabIndex = 29
        '
        'CboValue6
        '
        Me.CboValue6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.CboValue6.FormattingEnabled = True
        Me.CboValue6.Location = New System.Drawing.Point(316, 3)
        Me.CboValue6.Name = "CboValue6"
        Me.CboValue6.Size = New System.Drawing.Size(122, 21)
        Me.CboValue6.TabIndex = 30
        '
        'OptAnd6
        '
        Me.OptAnd6.AutoSize = True
        Me.OptAnd6.Checked = True
        Me.OptAnd6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptAnd6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptAnd6.Location = New System.Drawing.Point(444, 3)
        Me.OptAnd6.Name = "OptAnd6"
        Me.OptAnd6.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd6.TabIndex = 26
        Me.OptAnd6.TabStop = True
        Me.OptAnd6.Text = "And"
        Me.OptAnd6.UseVisualStyleBackColor = True
        '
        'OptOr6
        '
        Me.OptOr6.AutoSize = True
        Me.OptOr6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.OptOr6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.OptOr6.Location = New System.Drawing.Point(494, 3)
        Me.OptOr6.Name = "OptOr6"
        Me.OptOr6.Size = New System.Drawing.Size(36, 17)
        Me.OptOr6.TabIndex = 27
        Me.OptOr6.Text = "Or"
        Me.OptOr6.UseVisualStyleBackColor = True
        '
        'buttonHelp
        '
        Me.buttonHelp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.buttonHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.buttonHelp.Location = New System.Drawing.Point(480, 9)
        Me.buttonHelp.Name = "buttonHelp"
        Me.buttonHelp.Size = New System.Drawing.Size(74, 22)
        Me.buttonHelp.TabIndex = 16
        Me.buttonHelp.Text = "&Help"
        Me.buttonHelp.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 248)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(557, 41)
        Me.Panel1.TabIndex = 20
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 7
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.buttonHelp, 6, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.buttonCancel, 5, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.buttonOK, 4, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(557, 41)
        Me.TableLayoutPanel3.TabIndex = 21
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.buttonCancel.Location = New System.Drawing.Point(400, 9)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(74, 22)
        Me.buttonCancel.TabIndex = 18
        Me.buttonCancel.Text = "&Cancel"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonOK
        '
        Me.buttonOK.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.buttonOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.buttonOK.Location = New System.Drawing.Point(320, 9)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(74, 22)
        Me.buttonOK.TabIndex = 17
        Me.buttonOK.Text = "O&K"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(557, 289)
        Me.Panel2.TabIndex = 21
        '
        'Frm_DayBookFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(557, 289)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_DayBookFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Day Book Filter"
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel3.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel10.ResumeLayout(False)
        Me.FlowLayoutPanel10.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel4.PerformLayout()
        Me.FlowLayoutPanel8.ResumeLayout(False)
        Me.FlowLayoutPanel8.PerformLayout()
        Me.FlowLayoutPanel5.ResumeLayout(False)
        Me.FlowLayoutPanel5.PerformLayout()
        Me.FlowLayoutPanel7.ResumeLayout(False)
        Me.FlowLayoutPanel7.PerformLayout()
        Me.FlowLayoutPanel6.ResumeLayout(False)
        Me.FlowLayoutPanel6.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
