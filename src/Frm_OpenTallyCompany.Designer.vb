<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_OpenTallyCompany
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_OpenTallyCompany))
        Me.Txt_BrowserLocation = New System.Windows.Forms.TextBox()
        Me.Rb_UserSpecifiedLocation = New System.Windows.Forms.RadioButton()
        Me.Rb_DefaultLocation = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_BrowseFolderTallyExe = New System.Windows.Forms.Button()
        Me.rb_DefaultTallyexe = New System.Windows.Forms.RadioButton()
        Me.txt_tallyExeLoc = New System.Windows.Forms.TextBox()
        Me.rb_userselTallyexe = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn_SaveLocation = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_BrowseFolderData = New System.Windows.Forms.Button()
        Me.txt_password = New System.Windows.Forms.TextBox()
        Me.Chk_CompanyNumber = New System.Windows.Forms.CheckedListBox()
        Me.txt_UserName = New System.Windows.Forms.TextBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_ConnectTally = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Txt_BrowserLocation
        '
        Me.Txt_BrowserLocation.Location = New System.Drawing.Point(8, 60)
        Me.Txt_BrowserLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_BrowserLocation.Name = "Txt_BrowserLocation"
        Me.Txt_BrowserLocation.ReadOnly = True
        Me.Txt_BrowserLocation.Size = New System.Drawing.Size(357, 22)
        Me.Txt_BrowserLocation.TabIndex = 8
        '
        'Rb_UserSpecifiedLocation
        '
        Me.Rb_UserSpecifiedLocation.AutoSize = True
        Me.Rb_UserSpecifiedLocation.Location = New System.Drawing.Point(183, 23)
        Me.Rb_UserSpecifiedLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_UserSpecifiedLocation.Name = "Rb_UserSpecifiedLocation"
        Me.Rb_UserSpecifiedLocation.Size = New System.Drawing.Size(171, 20)
        Me.Rb_UserSpecifiedLocation.TabIndex = 7
        Me.Rb_UserSpecifiedLocation.Text = "User Specified Location"
        Me.Rb_UserSpecifiedLocation.UseVisualStyleBackColor = True
        '
        'Rb_DefaultLocation
        '
        Me.Rb_DefaultLocation.AutoSize = True
        Me.Rb_DefaultLocation.Checked = True
        Me.Rb_DefaultLocation.Location = New System.Drawing.Point(8, 23)
        Me.Rb_DefaultLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_DefaultLocation.Name = "Rb_DefaultLocation"
        Me.Rb_DefaultLocation.Size = New System.Drawing.Size(124, 20)
        Me.Rb_DefaultLocation.TabIndex = 6
        Me.Rb_DefaultLocation.TabStop = True
        Me.Rb_DefaultLocation.Text = "Default Location"
        Me.Rb_DefaultLocation.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btn_BrowseFolderTallyExe)
        Me.GroupBox1.Controls.Add(Me.rb_DefaultTallyexe)
        Me.GroupBox1.Controls.Add(Me.txt_tallyExeLoc)
        Me.GroupBox1.Controls.Add(Me.rb_userselTallyexe)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(565, 105)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Location to Open Tally :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(456, 36)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "STEP 1:"
        '
        'btn_BrowseFolderTallyExe
        '
        Me.btn_BrowseFolderTallyExe.Location = New System.Drawing.Point(396, 60)
        Me.btn_BrowseFolderTallyExe.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_BrowseFolderTallyExe.Name = "btn_BrowseFolderTallyExe"
        Me.btn_BrowseFolderTallyExe.Size = New System.Drawing.Size(140, 28)
        Me.btn_BrowseFolderTallyExe.TabIndex = 17
        Me.btn_BrowseFolderTallyExe.Text = "Browse Folder"
        Me.btn_BrowseFolderTallyExe.UseVisualStyleBackColor = True
        Me.btn_BrowseFolderTallyExe.Visible = False
        '
        'rb_DefaultTallyexe
        '
        Me.rb_DefaultTallyexe.AutoSize = True
        Me.rb_DefaultTallyexe.Checked = True
        Me.rb_DefaultTallyexe.Location = New System.Drawing.Point(8, 36)
        Me.rb_DefaultTallyexe.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_DefaultTallyexe.Name = "rb_DefaultTallyexe"
        Me.rb_DefaultTallyexe.Size = New System.Drawing.Size(124, 20)
        Me.rb_DefaultTallyexe.TabIndex = 10
        Me.rb_DefaultTallyexe.TabStop = True
        Me.rb_DefaultTallyexe.Text = "Default Location"
        Me.rb_DefaultTallyexe.UseVisualStyleBackColor = True
        '
        'txt_tallyExeLoc
        '
        Me.txt_tallyExeLoc.Location = New System.Drawing.Point(8, 64)
        Me.txt_tallyExeLoc.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_tallyExeLoc.Name = "txt_tallyExeLoc"
        Me.txt_tallyExeLoc.ReadOnly = True
        Me.txt_tallyExeLoc.Size = New System.Drawing.Size(357, 22)
        Me.txt_tallyExeLoc.TabIndex = 12
        '
        'rb_userselTallyexe
        '
        Me.rb_userselTallyexe.AutoSize = True
        Me.rb_userselTallyexe.Location = New System.Drawing.Point(183, 36)
        Me.rb_userselTallyexe.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_userselTallyexe.Name = "rb_userselTallyexe"
        Me.rb_userselTallyexe.Size = New System.Drawing.Size(171, 20)
        Me.rb_userselTallyexe.TabIndex = 11
        Me.rb_userselTallyexe.Text = "User Specified Location"
        Me.rb_userselTallyexe.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.chk_SelectAll)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.btn_SaveLocation)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.btn_BrowseFolderData)
        Me.GroupBox2.Controls.Add(Me.Rb_DefaultLocation)
        Me.GroupBox2.Controls.Add(Me.Txt_BrowserLocation)
        Me.GroupBox2.Controls.Add(Me.txt_password)
        Me.GroupBox2.Controls.Add(Me.Rb_UserSpecifiedLocation)
        Me.GroupBox2.Controls.Add(Me.Chk_CompanyNumber)
        Me.GroupBox2.Controls.Add(Me.txt_UserName)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 116)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(565, 358)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select the Company Number :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(109, 330)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 16)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "(CUSTOMISE)"
        '
        'chk_SelectAll
        '
        Me.chk_SelectAll.AutoSize = True
        Me.chk_SelectAll.Location = New System.Drawing.Point(8, 330)
        Me.chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_SelectAll.Name = "chk_SelectAll"
        Me.chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.chk_SelectAll.TabIndex = 17
        Me.chk_SelectAll.Text = "Select All"
        Me.chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(4, 98)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "STEP 3:"
        '
        'btn_SaveLocation
        '
        Me.btn_SaveLocation.Location = New System.Drawing.Point(413, 322)
        Me.btn_SaveLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_SaveLocation.Name = "btn_SaveLocation"
        Me.btn_SaveLocation.Size = New System.Drawing.Size(144, 28)
        Me.btn_SaveLocation.TabIndex = 16
        Me.btn_SaveLocation.Text = "Save Location"
        Me.btn_SaveLocation.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(456, 41)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "STEP 2:"
        '
        'btn_BrowseFolderData
        '
        Me.btn_BrowseFolderData.Location = New System.Drawing.Point(396, 60)
        Me.btn_BrowseFolderData.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_BrowseFolderData.Name = "btn_BrowseFolderData"
        Me.btn_BrowseFolderData.Size = New System.Drawing.Size(140, 28)
        Me.btn_BrowseFolderData.TabIndex = 16
        Me.btn_BrowseFolderData.Text = "Browse Folder"
        Me.btn_BrowseFolderData.UseVisualStyleBackColor = True
        Me.btn_BrowseFolderData.Visible = False
        '
        'txt_password
        '
        Me.txt_password.Location = New System.Drawing.Point(488, 284)
        Me.txt_password.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_password.Name = "txt_password"
        Me.txt_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_password.Size = New System.Drawing.Size(68, 22)
        Me.txt_password.TabIndex = 15
        Me.txt_password.Visible = False
        '
        'Chk_CompanyNumber
        '
        Me.Chk_CompanyNumber.CheckOnClick = True
        Me.Chk_CompanyNumber.FormattingEnabled = True
        Me.Chk_CompanyNumber.Location = New System.Drawing.Point(8, 122)
        Me.Chk_CompanyNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CompanyNumber.Name = "Chk_CompanyNumber"
        Me.Chk_CompanyNumber.Size = New System.Drawing.Size(401, 174)
        Me.Chk_CompanyNumber.TabIndex = 0
        '
        'txt_UserName
        '
        Me.txt_UserName.Location = New System.Drawing.Point(488, 252)
        Me.txt_UserName.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_UserName.Name = "txt_UserName"
        Me.txt_UserName.Size = New System.Drawing.Size(68, 22)
        Me.txt_UserName.TabIndex = 14
        Me.txt_UserName.Visible = False
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(9, 481)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Help.TabIndex = 11
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_ConnectTally
        '
        Me.Btn_ConnectTally.Location = New System.Drawing.Point(424, 481)
        Me.Btn_ConnectTally.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_ConnectTally.Name = "Btn_ConnectTally"
        Me.Btn_ConnectTally.Size = New System.Drawing.Size(149, 31)
        Me.Btn_ConnectTally.TabIndex = 12
        Me.Btn_ConnectTally.Text = "Open Company"
        Me.Btn_ConnectTally.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(316, 481)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 31)
        Me.Btn_Cancel.TabIndex = 13
        Me.Btn_Cancel.Text = "Close"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = """Exe Files|*.exe|All files|*.*"""
        Me.OpenFileDialog1.InitialDirectory = "C:\Program Files"
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.Title = "Select the Tally.exe location"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(117, 482)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Quick Tip"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Frm_OpenTallyCompany
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(577, 515)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_ConnectTally)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_OpenTallyCompany"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Open Tally"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Txt_BrowserLocation As System.Windows.Forms.TextBox
    Friend WithEvents Rb_UserSpecifiedLocation As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_DefaultLocation As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_CompanyNumber As System.Windows.Forms.CheckedListBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_ConnectTally As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txt_password As System.Windows.Forms.TextBox
    Friend WithEvents txt_UserName As System.Windows.Forms.TextBox
    Friend WithEvents rb_DefaultTallyexe As System.Windows.Forms.RadioButton
    Friend WithEvents txt_tallyExeLoc As System.Windows.Forms.TextBox
    Friend WithEvents rb_userselTallyexe As System.Windows.Forms.RadioButton
    Friend WithEvents btn_SaveLocation As System.Windows.Forms.Button
    Friend WithEvents btn_BrowseFolderTallyExe As System.Windows.Forms.Button
    Friend WithEvents btn_BrowseFolderData As System.Windows.Forms.Button
    Friend WithEvents chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
