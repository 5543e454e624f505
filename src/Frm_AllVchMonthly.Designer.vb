<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_AllVchMonthly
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_AllVchMonthly))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_SelectQ4 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectQ3 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectQ2 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectQ1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chk_Jan = New System.Windows.Forms.CheckBox()
        Me.Chk_Feb = New System.Windows.Forms.CheckBox()
        Me.Chk_Mar = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GrpBoxAnalysisClassifyAccumulateDummy = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_Oct = New System.Windows.Forms.CheckBox()
        Me.Chk_Nov = New System.Windows.Forms.CheckBox()
        Me.Chk_Dec = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_July = New System.Windows.Forms.CheckBox()
        Me.Chk_Aug = New System.Windows.Forms.CheckBox()
        Me.Chk_Sep = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_April = New System.Windows.Forms.CheckBox()
        Me.Chk_May = New System.Windows.Forms.CheckBox()
        Me.Chk_June = New System.Windows.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox4.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GrpBoxAnalysisClassifyAccumulateDummy.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(261, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 36)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'Chk_SelectQ4
        '
        Me.Chk_SelectQ4.AutoSize = True
        Me.Chk_SelectQ4.Location = New System.Drawing.Point(321, 233)
        Me.Chk_SelectQ4.Name = "Chk_SelectQ4"
        Me.Chk_SelectQ4.Size = New System.Drawing.Size(73, 17)
        Me.Chk_SelectQ4.TabIndex = 81
        Me.Chk_SelectQ4.Text = "Select Q4"
        Me.Chk_SelectQ4.UseVisualStyleBackColor = True
        '
        'Chk_SelectQ3
        '
        Me.Chk_SelectQ3.AutoSize = True
        Me.Chk_SelectQ3.Location = New System.Drawing.Point(321, 170)
        Me.Chk_SelectQ3.Name = "Chk_SelectQ3"
        Me.Chk_SelectQ3.Size = New System.Drawing.Size(73, 17)
        Me.Chk_SelectQ3.TabIndex = 80
        Me.Chk_SelectQ3.Text = "Select Q3"
        Me.Chk_SelectQ3.UseVisualStyleBackColor = True
        '
        'Chk_SelectQ2
        '
        Me.Chk_SelectQ2.AutoSize = True
        Me.Chk_SelectQ2.Location = New System.Drawing.Point(321, 102)
        Me.Chk_SelectQ2.Name = "Chk_SelectQ2"
        Me.Chk_SelectQ2.Size = New System.Drawing.Size(73, 17)
        Me.Chk_SelectQ2.TabIndex = 79
        Me.Chk_SelectQ2.Text = "Select Q2"
        Me.Chk_SelectQ2.UseVisualStyleBackColor = True
        '
        'Chk_SelectQ1
        '
        Me.Chk_SelectQ1.AutoSize = True
        Me.Chk_SelectQ1.Location = New System.Drawing.Point(321, 42)
        Me.Chk_SelectQ1.Name = "Chk_SelectQ1"
        Me.Chk_SelectQ1.Size = New System.Drawing.Size(73, 17)
        Me.Chk_SelectQ1.TabIndex = 78
        Me.Chk_SelectQ1.Text = "Select Q1"
        Me.Chk_SelectQ1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_Jan)
        Me.GroupBox4.Controls.Add(Me.Chk_Feb)
        Me.GroupBox4.Controls.Add(Me.Chk_Mar)
        Me.GroupBox4.Location = New System.Drawing.Point(17, 210)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(298, 58)
        Me.GroupBox4.TabIndex = 77
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Q4:"
        '
        'Chk_Jan
        '
        Me.Chk_Jan.AutoSize = True
        Me.Chk_Jan.Location = New System.Drawing.Point(55, 23)
        Me.Chk_Jan.Name = "Chk_Jan"
        Me.Chk_Jan.Size = New System.Drawing.Size(63, 17)
        Me.Chk_Jan.TabIndex = 21
        Me.Chk_Jan.Text = "January"
        Me.Chk_Jan.UseVisualStyleBackColor = True
        '
        'Chk_Feb
        '
        Me.Chk_Feb.AutoSize = True
        Me.Chk_Feb.Location = New System.Drawing.Point(131, 23)
        Me.Chk_Feb.Name = "Chk_Feb"
        Me.Chk_Feb.Size = New System.Drawing.Size(67, 17)
        Me.Chk_Feb.TabIndex = 22
        Me.Chk_Feb.Text = "February"
        Me.Chk_Feb.UseVisualStyleBackColor = True
        '
        'Chk_Mar
        '
        Me.Chk_Mar.AutoSize = True
        Me.Chk_Mar.Location = New System.Drawing.Point(212, 23)
        Me.Chk_Mar.Name = "Chk_Mar"
        Me.Chk_Mar.Size = New System.Drawing.Size(56, 17)
        Me.Chk_Mar.TabIndex = 23
        Me.Chk_Mar.Text = "March"
        Me.Chk_Mar.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 341)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(418, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(341, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 36)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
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
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(424, 386)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.VS2005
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
        Me.TabControl1.Size = New System.Drawing.Size(418, 332)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GrpBoxAnalysisClassifyAccumulateDummy)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(410, 301)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GrpBoxAnalysisClassifyAccumulateDummy
        '
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectQ4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectQ3)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectQ2)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectQ1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox3)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox2)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectAll)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Location = New System.Drawing.Point(3, 3)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Name = "GrpBoxAnalysisClassifyAccumulateDummy"
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Size = New System.Drawing.Size(404, 295)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabIndex = 2
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_Oct)
        Me.GroupBox3.Controls.Add(Me.Chk_Nov)
        Me.GroupBox3.Controls.Add(Me.Chk_Dec)
        Me.GroupBox3.Location = New System.Drawing.Point(17, 146)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(298, 58)
        Me.GroupBox3.TabIndex = 76
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Q3:"
        '
        'Chk_Oct
        '
        Me.Chk_Oct.AutoSize = True
        Me.Chk_Oct.Location = New System.Drawing.Point(55, 24)
        Me.Chk_Oct.Name = "Chk_Oct"
        Me.Chk_Oct.Size = New System.Drawing.Size(64, 17)
        Me.Chk_Oct.TabIndex = 18
        Me.Chk_Oct.Text = "October"
        Me.Chk_Oct.UseVisualStyleBackColor = True
        '
        'Chk_Nov
        '
        Me.Chk_Nov.AutoSize = True
        Me.Chk_Nov.Location = New System.Drawing.Point(131, 24)
        Me.Chk_Nov.Name = "Chk_Nov"
        Me.Chk_Nov.Size = New System.Drawing.Size(75, 17)
        Me.Chk_Nov.TabIndex = 19
        Me.Chk_Nov.Text = "November"
        Me.Chk_Nov.UseVisualStyleBackColor = True
        '
        'Chk_Dec
        '
        Me.Chk_Dec.AutoSize = True
        Me.Chk_Dec.Location = New System.Drawing.Point(212, 24)
        Me.Chk_Dec.Name = "Chk_Dec"
        Me.Chk_Dec.Size = New System.Drawing.Size(75, 17)
        Me.Chk_Dec.TabIndex = 20
        Me.Chk_Dec.Text = "December"
        Me.Chk_Dec.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_July)
        Me.GroupBox2.Controls.Add(Me.Chk_Aug)
        Me.GroupBox2.Controls.Add(Me.Chk_Sep)
        Me.GroupBox2.Location = New System.Drawing.Point(17, 78)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(298, 58)
        Me.GroupBox2.TabIndex = 75
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Q2:"
        '
        'Chk_July
        '
        Me.Chk_July.AutoSize = True
        Me.Chk_July.Location = New System.Drawing.Point(55, 24)
        Me.Chk_July.Name = "Chk_July"
        Me.Chk_July.Size = New System.Drawing.Size(44, 17)
        Me.Chk_July.TabIndex = 15
        Me.Chk_July.Text = "July"
        Me.Chk_July.UseVisualStyleBackColor = True
        '
        'Chk_Aug
        '
        Me.Chk_Aug.AutoSize = True
        Me.Chk_Aug.Location = New System.Drawing.Point(131, 24)
        Me.Chk_Aug.Name = "Chk_Aug"
        Me.Chk_Aug.Size = New System.Drawing.Size(59, 17)
        Me.Chk_Aug.TabIndex = 16
        Me.Chk_Aug.Text = "August"
        Me.Chk_Aug.UseVisualStyleBackColor = True
        '
        'Chk_Sep
        '
        Me.Chk_Sep.AutoSize = True
        Me.Chk_Sep.Location = New System.Drawing.Point(212, 24)
        Me.Chk_Sep.Name = "Chk_Sep"
        Me.Chk_Sep.Size = New System.Drawing.Size(77, 17)
        Me.Chk_Sep.TabIndex = 17
        Me.Chk_Sep.Text = "September"
        Me.Chk_Sep.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(18, 271)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 12
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_April)
        Me.GroupBox1.Controls.Add(Me.Chk_May)
        Me.GroupBox1.Controls.Add(Me.Chk_June)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(298, 58)
        Me.GroupBox1.TabIndex = 74
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Q1:"
        '
        'Chk_April
        '
        Me.Chk_April.AutoSize = True
        Me.Chk_April.Location = New System.Drawing.Point(55, 28)
        Me.Chk_April.Name = "Chk_April"
        Me.Chk_April.Size = New System.Drawing.Size(46, 17)
        Me.Chk_April.TabIndex = 12
        Me.Chk_April.Text = "April"
        Me.Chk_April.UseVisualStyleBackColor = True
        '
        'Chk_May
        '
        Me.Chk_May.AutoSize = True
        Me.Chk_May.Location = New System.Drawing.Point(131, 28)
        Me.Chk_May.Name = "Chk_May"
        Me.Chk_May.Size = New System.Drawing.Size(46, 17)
        Me.Chk_May.TabIndex = 13
        Me.Chk_May.Text = "May"
        Me.Chk_May.UseVisualStyleBackColor = True
        '
        'Chk_June
        '
        Me.Chk_June.AutoSize = True
        Me.Chk_June.Location = New System.Drawing.Point(212, 28)
        Me.Chk_June.Name = "Chk_June"
        Me.Chk_June.Size = New System.Drawing.Size(49, 17)
        Me.Chk_June.TabIndex = 14
        Me.Chk_June.Text = "June"
        Me.Chk_June.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party LedgerName"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Party LedgerName"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        '
        'Frm_AllVchMonthly
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 386)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_AllVchMonthly"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "All Vouchers - Month-wise"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents GrpBoxAnalysisClassifyAccumulateDummy As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_SelectQ4 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectQ3 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectQ2 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectQ1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Jan As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Feb As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Mar As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Oct As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Nov As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Dec As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_July As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Aug As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Sep As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_April As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_May As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_June As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
