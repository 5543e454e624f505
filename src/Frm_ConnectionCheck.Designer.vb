<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ConnectionCheck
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_BrowseFolderTallyExe = New System.Windows.Forms.Button()
        Me.txt_tallyExeLoc = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.rb_DefaultTallyexe = New System.Windows.Forms.RadioButton()
        Me.rb_userselTallyexe = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_DefaultTallyexe)
        Me.GroupBox1.Controls.Add(Me.rb_userselTallyexe)
        Me.GroupBox1.Controls.Add(Me.btn_BrowseFolderTallyExe)
        Me.GroupBox1.Controls.Add(Me.txt_tallyExeLoc)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(424, 114)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Location to Open Tally :"
        '
        'btn_BrowseFolderTallyExe
        '
        Me.btn_BrowseFolderTallyExe.Location = New System.Drawing.Point(306, 65)
        Me.btn_BrowseFolderTallyExe.Name = "btn_BrowseFolderTallyExe"
        Me.btn_BrowseFolderTallyExe.Size = New System.Drawing.Size(105, 23)
        Me.btn_BrowseFolderTallyExe.TabIndex = 17
        Me.btn_BrowseFolderTallyExe.Text = "Browse Folder"
        Me.btn_BrowseFolderTallyExe.UseVisualStyleBackColor = True
        '
        'txt_tallyExeLoc
        '
        Me.txt_tallyExeLoc.Location = New System.Drawing.Point(15, 68)
        Me.txt_tallyExeLoc.Name = "txt_tallyExeLoc"
        Me.txt_tallyExeLoc.ReadOnly = True
        Me.txt_tallyExeLoc.Size = New System.Drawing.Size(269, 20)
        Me.txt_tallyExeLoc.TabIndex = 12
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(355, 127)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "Ok"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'rb_DefaultTallyexe
        '
        Me.rb_DefaultTallyexe.AutoSize = True
        Me.rb_DefaultTallyexe.Checked = True
        Me.rb_DefaultTallyexe.Location = New System.Drawing.Point(75, 29)
        Me.rb_DefaultTallyexe.Name = "rb_DefaultTallyexe"
        Me.rb_DefaultTallyexe.Size = New System.Drawing.Size(103, 17)
        Me.rb_DefaultTallyexe.TabIndex = 18
        Me.rb_DefaultTallyexe.TabStop = True
        Me.rb_DefaultTallyexe.Text = "Default Location"
        Me.rb_DefaultTallyexe.UseVisualStyleBackColor = True
        '
        'rb_userselTallyexe
        '
        Me.rb_userselTallyexe.AutoSize = True
        Me.rb_userselTallyexe.Location = New System.Drawing.Point(225, 29)
        Me.rb_userselTallyexe.Name = "rb_userselTallyexe"
        Me.rb_userselTallyexe.Size = New System.Drawing.Size(138, 17)
        Me.rb_userselTallyexe.TabIndex = 19
        Me.rb_userselTallyexe.Text = "User Specified Location"
        Me.rb_userselTallyexe.UseVisualStyleBackColor = True
        '
        'Frm_ConnectionCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 153)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ConnectionCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connection Check"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_BrowseFolderTallyExe As System.Windows.Forms.Button
    Friend WithEvents txt_tallyExeLoc As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents rb_DefaultTallyexe As System.Windows.Forms.RadioButton
    Friend WithEvents rb_userselTallyexe As System.Windows.Forms.RadioButton
End Class
