<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TrendlinesOption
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TrendlinesOption))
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
        Me.rb_Column = New System.Windows.Forms.RadioButton()
        Me.rb_Lines = New System.Windows.Forms.RadioButton()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Input = New System.Windows.Forms.TabPage()
        Me.tabCtrlNumericStrat = New System.Windows.Forms.CustomTabControl()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.Grp_TrendCondition.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Grp_Sparklines.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Input.SuspendLayout()
        Me.tabCtrlNumericStrat.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_SelectAll.Location = New System.Drawing.Point(337, 195)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 81
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Grp_TrendCondition
        '
        Me.Grp_TrendCondition.Controls.Add(Me.Chk_Variances)
        Me.Grp_TrendCondition.Controls.Add(Me.Chk_Count_Occurrence)
        Me.Grp_TrendCondition.Controls.Add(Me.txt_Resultcondition)
        Me.Grp_TrendCondition.Controls.Add(Me.txt_TrendCondtion)
        Me.Grp_TrendCondition.Location = New System.Drawing.Point(13, 12)
        Me.Grp_TrendCondition.Name = "Grp_TrendCondition"
        Me.Grp_TrendCondition.Size = New System.Drawing.Size(395, 95)
        Me.Grp_TrendCondition.TabIndex = 79
        Me.Grp_TrendCondition.TabStop = False
        Me.Grp_TrendCondition.Text = "Trendlines Result Conditions/Options : "
        '
        'Chk_Variances
        '
        Me.Chk_Variances.AutoSize = True
        Me.Chk_Variances.Location = New System.Drawing.Point(61, 63)
        Me.Chk_Variances.Name = "Chk_Variances"
        Me.Chk_Variances.Size = New System.Drawing.Size(135, 17)
        Me.Chk_Variances.TabIndex = 53
        Me.Chk_Variances.Text = "Values (Variance %) > :"
        Me.Chk_Variances.UseVisualStyleBackColor = True
        '
        'Chk_Count_Occurrence
        '
        Me.Chk_Count_Occurrence.AutoSize = True
        Me.Chk_Count_Occurrence.Location = New System.Drawing.Point(61, 26)
        Me.Chk_Count_Occurrence.Name = "Chk_Count_Occurrence"
        Me.Chk_Count_Occurrence.Size = New System.Drawing.Size(134, 17)
        Me.Chk_Count_Occurrence.TabIndex = 52
        Me.Chk_Count_Occurrence.Text = "Count (Occurrence) > :"
        Me.Chk_Count_Occurrence.UseVisualStyleBackColor = True
        '
        'txt_Resultcondition
        '
        Me.txt_Resultcondition.Location = New System.Drawing.Point(203, 63)
        Me.txt_Resultcondition.Name = "txt_Resultcondition"
        Me.txt_Resultcondition.Size = New System.Drawing.Size(50, 20)
        Me.txt_Resultcondition.TabIndex = 47
        '
        'txt_TrendCondtion
        '
        Me.txt_TrendCondtion.Location = New System.Drawing.Point(203, 26)
        Me.txt_TrendCondtion.Name = "txt_TrendCondtion"
        Me.txt_TrendCondtion.Size = New System.Drawing.Size(50, 20)
        Me.txt_TrendCondtion.TabIndex = 41
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Chk_MVF)
        Me.GroupBox5.Controls.Add(Me.Chk_Average)
        Me.GroupBox5.Controls.Add(Me.Chk_Maximum)
        Me.GroupBox5.Controls.Add(Me.Chk_Sum)
        Me.GroupBox5.Controls.Add(Me.Chk_Count)
        Me.GroupBox5.Controls.Add(Me.Chk_Minimum)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 115)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(395, 75)
        Me.GroupBox5.TabIndex = 80
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Statistics :"
        '
        'Chk_MVF
        '
        Me.Chk_MVF.AutoSize = True
        Me.Chk_MVF.Location = New System.Drawing.Point(253, 46)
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
        Me.Chk_Maximum.Location = New System.Drawing.Point(156, 46)
        Me.Chk_Maximum.Name = "Chk_Maximum"
        Me.Chk_Maximum.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Maximum.TabIndex = 4
        Me.Chk_Maximum.Text = "Maximum"
        Me.Chk_Maximum.UseVisualStyleBackColor = True
        '
        'Chk_Minimum
        '
        Me.Chk_Minimum.AutoSize = True
        Me.Chk_Minimum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Minimum.Location = New System.Drawing.Point(61, 46)
        Me.Chk_Minimum.Name = "Chk_Minimum"
        Me.Chk_Minimum.Size = New System.Drawing.Size(67, 17)
        Me.Chk_Minimum.TabIndex = 3
        Me.Chk_Minimum.Text = "Minimum"
        Me.Chk_Minimum.UseVisualStyleBackColor = True
        '
        'Chk_Average
        '
        Me.Chk_Average.AutoSize = True
        Me.Chk_Average.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Average.Location = New System.Drawing.Point(253, 21)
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
        Me.Chk_Sum.Location = New System.Drawing.Point(156, 21)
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
        Me.Chk_Count.Location = New System.Drawing.Point(61, 21)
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
        Me.Grp_Sparklines.Location = New System.Drawing.Point(13, 220)
        Me.Grp_Sparklines.Name = "Grp_Sparklines"
        Me.Grp_Sparklines.Size = New System.Drawing.Size(395, 50)
        Me.Grp_Sparklines.TabIndex = 82
        Me.Grp_Sparklines.TabStop = False
        Me.Grp_Sparklines.Text = "Select Type :"
        '
        'rb_winLoss
        '
        Me.rb_winLoss.AutoSize = True
        Me.rb_winLoss.Location = New System.Drawing.Point(253, 21)
        Me.rb_winLoss.Name = "rb_winLoss"
        Me.rb_winLoss.Size = New System.Drawing.Size(77, 17)
        Me.rb_winLoss.TabIndex = 2
        Me.rb_winLoss.TabStop = True
        Me.rb_winLoss.Text = "Win / Loss"
        Me.rb_winLoss.UseVisualStyleBackColor = True
        '
        'rb_Column
        '
        Me.rb_Column.AutoSize = True
        Me.rb_Column.Location = New System.Drawing.Point(156, 21)
        Me.rb_Column.Name = "rb_Column"
        Me.rb_Column.Size = New System.Drawing.Size(60, 17)
        Me.rb_Column.TabIndex = 1
        Me.rb_Column.TabStop = True
        Me.rb_Column.Text = "Column"
        Me.rb_Column.UseVisualStyleBackColor = True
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
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlNumericStratIndex"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Grp_TrendCondition)
        Me.Input.Controls.Add(Me.GroupBox5)
        Me.Input.Controls.Add(Me.Chk_SelectAll)
        Me.Input.Controls.Add(Me.Grp_Sparklines)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(422, 279)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'tabCtrlNumericStrat
        '
        Me.tabCtrlNumericStrat.Controls.Add(Me.Input)
        Me.tabCtrlNumericStrat.DisplayStyle = System.Windows.Forms.TabStyle.Dotnet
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
        Me.tabCtrlNumericStrat.Location = New System.Drawing.Point(1, 2)
        Me.tabCtrlNumericStrat.Name = "tabCtrlNumericStrat"
        Me.tabCtrlNumericStrat.SelectedIndex = 0
        Me.tabCtrlNumericStrat.Size = New System.Drawing.Size(430, 310)
        Me.tabCtrlNumericStrat.TabIndex = 86
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(271, 313)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 25)
        Me.btn_ok.TabIndex = 85
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(354, 313)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.btn_Cancel.TabIndex = 84
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_TrendlinesOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(432, 341)
        Me.Controls.Add(Me.tabCtrlNumericStrat)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TrendlinesOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trendlines"
        Me.Grp_TrendCondition.ResumeLayout(False)
        Me.Grp_TrendCondition.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Grp_Sparklines.ResumeLayout(False)
        Me.Grp_Sparklines.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.tabCtrlNumericStrat.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Grp_TrendCondition As GroupBox
    Friend WithEvents Chk_Variances As CheckBox
    Friend WithEvents Chk_Count_Occurrence As CheckBox
    Friend WithEvents txt_Resultcondition As TextBox
    Friend WithEvents txt_TrendCondtion As TextBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Chk_MVF As CheckBox
    Friend WithEvents Chk_Maximum As CheckBox
    Friend WithEvents Chk_Minimum As CheckBox
    Friend WithEvents Chk_Average As CheckBox
    Friend WithEvents Chk_Sum As CheckBox
    Friend WithEvents Chk_Count As CheckBox
    Friend WithEvents Grp_Sparklines As GroupBox
    Friend WithEvents rb_winLoss As RadioButton
    Friend WithEvents rb_Column As RadioButton
    Friend WithEvents rb_Lines As RadioButton
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents tabCtrlNumericStrat As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents btn_ok As Button
    Friend WithEvents btn_Cancel As Button
End Class
