<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Charts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Charts))
        Me.cb_xAxis = New System.Windows.Forms.ComboBox
        Me.cb_yAxis = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cb_ChartType = New System.Windows.Forms.ComboBox
        Me.btn_ok = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.Btn_Help = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Btn_QuickTip = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cb_xAxis
        '
        Me.cb_xAxis.BackColor = System.Drawing.SystemColors.Window
        Me.cb_xAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_xAxis.FormattingEnabled = True
        Me.cb_xAxis.Location = New System.Drawing.Point(162, 25)
        Me.cb_xAxis.Name = "cb_xAxis"
        Me.cb_xAxis.Size = New System.Drawing.Size(211, 21)
        Me.cb_xAxis.TabIndex = 0
        '
        'cb_yAxis
        '
        Me.cb_yAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_yAxis.FormattingEnabled = True
        Me.cb_yAxis.Location = New System.Drawing.Point(162, 72)
        Me.cb_yAxis.Name = "cb_yAxis"
        Me.cb_yAxis.Size = New System.Drawing.Size(211, 21)
        Me.cb_yAxis.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(83, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select X-Axis :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(83, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Select Y-Axis :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(60, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Select Chart Type :"
        '
        'cb_ChartType
        '
        Me.cb_ChartType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ChartType.FormattingEnabled = True
        Me.cb_ChartType.Location = New System.Drawing.Point(162, 117)
        Me.cb_ChartType.Name = "cb_ChartType"
        Me.cb_ChartType.Size = New System.Drawing.Size(211, 21)
        Me.cb_ChartType.TabIndex = 5
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(200, 158)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_ok.TabIndex = 6
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(281, 158)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 7
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(12, 158)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Help.TabIndex = 8
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(9, 117)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "STEP 3:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(9, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "STEP 2:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(9, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 75
        Me.Label6.Text = "STEP 1:"
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(93, 158)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 23)
        Me.Btn_QuickTip.TabIndex = 78
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Charts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 190)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.cb_ChartType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cb_yAxis)
        Me.Controls.Add(Me.cb_xAxis)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Charts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Charts"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cb_xAxis As System.Windows.Forms.ComboBox
    Friend WithEvents cb_yAxis As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cb_ChartType As System.Windows.Forms.ComboBox
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
End Class
