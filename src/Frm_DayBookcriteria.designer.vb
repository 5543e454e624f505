<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_DayBookcriteria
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_DayBookcriteria))
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField4 = New System.Windows.Forms.ComboBox()
        Me.CboFilter4 = New System.Windows.Forms.ComboBox()
        Me.CboValue4 = New System.Windows.Forms.ComboBox()
        Me.OptAnd4 = New System.Windows.Forms.RadioButton()
        Me.OptOr4 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField5 = New System.Windows.Forms.ComboBox()
        Me.CboFilter5 = New System.Windows.Forms.ComboBox()
        Me.CboValue5 = New System.Windows.Forms.ComboBox()
        Me.OptAnd5 = New System.Windows.Forms.RadioButton()
        Me.OptOr5 = New System.Windows.Forms.RadioButton()
        Me.buttonHelp = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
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
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboField3 = New System.Windows.Forms.ComboBox()
        Me.CboFilter3 = New System.Windows.Forms.ComboBox()
        Me.CboValue3 = New System.Windows.Forms.ComboBox()
        Me.OptAnd3 = New System.Windows.Forms.RadioButton()
        Me.OptOr3 = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel6 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanel4.SuspendLayout()
        Me.FlowLayoutPanel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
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
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(3, 147)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(549, 30)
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
        'FlowLayoutPanel5
        '
        Me.FlowLayoutPanel5.Controls.Add(Me.CboField5)
        Me.FlowLayoutPanel5.Controls.Add(Me.CboFilter5)
        Me.FlowLayoutPanel5.Controls.Add(Me.CboValue5)
        Me.FlowLayoutPanel5.Controls.Add(Me.OptAnd5)
        Me.FlowLayoutPanel5.Controls.Add(Me.OptOr5)
        Me.FlowLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel5.Location = New System.Drawing.Point(3, 183)
        Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
        Me.FlowLayoutPanel5.Size = New System.Drawing.Size(549, 30)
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
        'buttonHelp
        '
        Me.buttonHelp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.buttonHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.buttonHelp.Location = New System.Drawing.Point(478, 9)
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
        Me.Panel1.Location = New System.Drawing.Point(0, 221)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(555, 41)
        Me.Panel1.TabIndex = 22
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
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(555, 41)
        Me.TableLayoutPanel3.TabIndex = 21
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.buttonCancel.Location = New System.Drawing.Point(398, 9)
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
        Me.buttonOK.Location = New System.Drawing.Point(318, 9)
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
        Me.Panel2.Size = New System.Drawing.Size(555, 262)
        Me.Panel2.TabIndex = 23
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(555, 262)
        Me.Panel3.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoScroll = True
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel2, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel3, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel4, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel5, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutPanel6, 0, 6)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 7
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(555, 262)
        Me.TableLayoutPanel2.TabIndex = 101
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoScroll = True
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.05829!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.59016!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 23.49727!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.21858!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(549, 30)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(467, 8)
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
        Me.Label3.Location = New System.Drawing.Point(339, 8)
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
        Me.Label2.Location = New System.Drawing.Point(211, 8)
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
        Me.Label1.Location = New System.Drawing.Point(56, 8)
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
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 39)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(549, 30)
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
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(3, 75)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(549, 30)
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
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.CboField3)
        Me.FlowLayoutPanel3.Controls.Add(Me.CboFilter3)
        Me.FlowLayoutPanel3.Controls.Add(Me.CboValue3)
        Me.FlowLayoutPanel3.Controls.Add(Me.OptAnd3)
        Me.FlowLayoutPanel3.Controls.Add(Me.OptOr3)
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(3, 111)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(549, 30)
        Me.FlowLayoutPanel3.TabIndex = 91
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
        'FlowLayoutPanel6
        '
        Me.FlowLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.FlowLayoutPanel6.Location = New System.Drawing.Point(3, 219)
        Me.FlowLayoutPanel6.Name = "FlowLayoutPanel6"
        Me.FlowLayoutPanel6.Size = New System.Drawing.Size(549, 40)
        Me.FlowLayoutPanel6.TabIndex = 94
        '
        'Frm_DayBookcriteria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 262)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_DayBookcriteria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Criteria"
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel4.PerformLayout()
        Me.FlowLayoutPanel5.ResumeLayout(False)
        Me.FlowLayoutPanel5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel4 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField4 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter4 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue4 As System.Windows.Forms.ComboBox
    Friend WithEvents OptAnd4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr4 As System.Windows.Forms.RadioButton
    Friend WithEvents FlowLayoutPanel5 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField5 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter5 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue5 As System.Windows.Forms.ComboBox
    Friend WithEvents OptAnd5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr5 As System.Windows.Forms.RadioButton
    Friend WithEvents buttonHelp As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField1 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter1 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents OptAnd1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr1 As System.Windows.Forms.RadioButton
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField2 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter2 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue2 As System.Windows.Forms.ComboBox
    Friend WithEvents OptAnd2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr2 As System.Windows.Forms.RadioButton
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CboField3 As System.Windows.Forms.ComboBox
    Friend WithEvents CboFilter3 As System.Windows.Forms.ComboBox
    Friend WithEvents CboValue3 As System.Windows.Forms.ComboBox
    Friend WithEvents OptAnd3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr3 As System.Windows.Forms.RadioButton
    Friend WithEvents FlowLayoutPanel6 As System.Windows.Forms.FlowLayoutPanel
End Class
