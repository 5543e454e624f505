<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_SelectMultipleBankstatements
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SelectMultipleBankstatements))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_SelectLocation = New System.Windows.Forms.Button()
        Me.txt_workbookLocation = New System.Windows.Forms.TextBox()
        Me.rb_Workbooks = New System.Windows.Forms.RadioButton()
        Me.rb_Worksheets = New System.Windows.Forms.RadioButton()
        Me.chkl_SelectMultiple = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_Close = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_SelectLocation)
        Me.GroupBox1.Controls.Add(Me.txt_workbookLocation)
        Me.GroupBox1.Controls.Add(Me.rb_Workbooks)
        Me.GroupBox1.Controls.Add(Me.rb_Worksheets)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(330, 94)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Multiple:"
        '
        'btn_SelectLocation
        '
        Me.btn_SelectLocation.Location = New System.Drawing.Point(222, 57)
        Me.btn_SelectLocation.Name = "btn_SelectLocation"
        Me.btn_SelectLocation.Size = New System.Drawing.Size(99, 21)
        Me.btn_SelectLocation.TabIndex = 3
        Me.btn_SelectLocation.Text = "Select Location"
        Me.btn_SelectLocation.UseVisualStyleBackColor = True
        '
        'txt_workbookLocation
        '
        Me.txt_workbookLocation.Location = New System.Drawing.Point(10, 57)
        Me.txt_workbookLocation.Name = "txt_workbookLocation"
        Me.txt_workbookLocation.ReadOnly = True
        Me.txt_workbookLocation.Size = New System.Drawing.Size(206, 20)
        Me.txt_workbookLocation.TabIndex = 2
        '
        'rb_Workbooks
        '
        Me.rb_Workbooks.AutoSize = True
        Me.rb_Workbooks.Location = New System.Drawing.Point(188, 24)
        Me.rb_Workbooks.Name = "rb_Workbooks"
        Me.rb_Workbooks.Size = New System.Drawing.Size(80, 17)
        Me.rb_Workbooks.TabIndex = 1
        Me.rb_Workbooks.TabStop = True
        Me.rb_Workbooks.Text = "Workbooks"
        Me.rb_Workbooks.UseVisualStyleBackColor = True
        '
        'rb_Worksheets
        '
        Me.rb_Worksheets.AutoSize = True
        Me.rb_Worksheets.Checked = True
        Me.rb_Worksheets.Location = New System.Drawing.Point(57, 24)
        Me.rb_Worksheets.Name = "rb_Worksheets"
        Me.rb_Worksheets.Size = New System.Drawing.Size(82, 17)
        Me.rb_Worksheets.TabIndex = 0
        Me.rb_Worksheets.TabStop = True
        Me.rb_Worksheets.Text = "Worksheets"
        Me.rb_Worksheets.UseVisualStyleBackColor = True
        '
        'chkl_SelectMultiple
        '
        Me.chkl_SelectMultiple.CheckOnClick = True
        Me.chkl_SelectMultiple.FormattingEnabled = True
        Me.chkl_SelectMultiple.Location = New System.Drawing.Point(47, 42)
        Me.chkl_SelectMultiple.Name = "chkl_SelectMultiple"
        Me.chkl_SelectMultiple.Size = New System.Drawing.Size(242, 184)
        Me.chkl_SelectMultiple.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chk_SelectAll)
        Me.GroupBox2.Controls.Add(Me.chkl_SelectMultiple)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 101)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(330, 231)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Worksheets :"
        '
        'chk_SelectAll
        '
        Me.chk_SelectAll.AutoSize = True
        Me.chk_SelectAll.Location = New System.Drawing.Point(210, 19)
        Me.chk_SelectAll.Name = "chk_SelectAll"
        Me.chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chk_SelectAll.TabIndex = 2
        Me.chk_SelectAll.Text = "Select All"
        Me.chk_SelectAll.UseVisualStyleBackColor = True
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(178, 338)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 31)
        Me.btn_ok.TabIndex = 3
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_Close
        '
        Me.btn_Close.Location = New System.Drawing.Point(257, 338)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.Size = New System.Drawing.Size(75, 31)
        Me.btn_Close.TabIndex = 4
        Me.btn_Close.Text = "Close"
        Me.btn_Close.UseVisualStyleBackColor = True
        '
        'Frm_SelectMultipleBankstatements
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(335, 372)
        Me.Controls.Add(Me.btn_Close)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_SelectMultipleBankstatements"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Multiple Bankstatements"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_Workbooks As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Worksheets As System.Windows.Forms.RadioButton
    Friend WithEvents txt_workbookLocation As System.Windows.Forms.TextBox
    Friend WithEvents chkl_SelectMultiple As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents btn_Close As System.Windows.Forms.Button
    Friend WithEvents chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btn_SelectLocation As System.Windows.Forms.Button
End Class
