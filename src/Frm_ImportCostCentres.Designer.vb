<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_ImportCostCentres
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_TAlly = New System.Windows.Forms.RadioButton()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_Input = New System.Windows.Forms.RadioButton()
        Me.rb_CurrentWorksheet = New System.Windows.Forms.RadioButton()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(2, 192)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(75, 23)
        Me.btn_Help.TabIndex = 26
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rb_XML)
        Me.GroupBox2.Controls.Add(Me.rb_TAlly)
        Me.GroupBox2.Controls.Add(Me.txt_FolderPath)
        Me.GroupBox2.Controls.Add(Me.btn_BrowseForFolder)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 81)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(402, 102)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import to :"
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(223, 33)
        Me.rb_XML.Name = "rb_XML"
        Me.rb_XML.Size = New System.Drawing.Size(47, 17)
        Me.rb_XML.TabIndex = 1
        Me.rb_XML.Text = "XML"
        Me.rb_XML.UseVisualStyleBackColor = True
        '
        'rb_TAlly
        '
        Me.rb_TAlly.AutoSize = True
        Me.rb_TAlly.Checked = True
        Me.rb_TAlly.Location = New System.Drawing.Point(27, 33)
        Me.rb_TAlly.Name = "rb_TAlly"
        Me.rb_TAlly.Size = New System.Drawing.Size(47, 17)
        Me.rb_TAlly.TabIndex = 0
        Me.rb_TAlly.TabStop = True
        Me.rb_TAlly.Text = "Tally"
        Me.rb_TAlly.UseVisualStyleBackColor = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(41, 67)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(250, 20)
        Me.txt_FolderPath.TabIndex = 17
        Me.txt_FolderPath.Visible = False
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(297, 67)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 16
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_Input)
        Me.GroupBox1.Controls.Add(Me.rb_CurrentWorksheet)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(402, 73)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Workbook :"
        '
        'rb_Input
        '
        Me.rb_Input.AutoSize = True
        Me.rb_Input.Location = New System.Drawing.Point(223, 31)
        Me.rb_Input.Name = "rb_Input"
        Me.rb_Input.Size = New System.Drawing.Size(49, 17)
        Me.rb_Input.TabIndex = 10
        Me.rb_Input.TabStop = True
        Me.rb_Input.Text = "Input"
        Me.rb_Input.UseVisualStyleBackColor = True
        Me.rb_Input.Visible = False
        '
        'rb_CurrentWorksheet
        '
        Me.rb_CurrentWorksheet.AutoSize = True
        Me.rb_CurrentWorksheet.Checked = True
        Me.rb_CurrentWorksheet.Location = New System.Drawing.Point(27, 31)
        Me.rb_CurrentWorksheet.Name = "rb_CurrentWorksheet"
        Me.rb_CurrentWorksheet.Size = New System.Drawing.Size(114, 17)
        Me.rb_CurrentWorksheet.TabIndex = 8
        Me.rb_CurrentWorksheet.TabStop = True
        Me.rb_CurrentWorksheet.Text = "Current Worksheet"
        Me.rb_CurrentWorksheet.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(325, 192)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 22
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Ok
        '
        Me.btn_Ok.Location = New System.Drawing.Point(244, 192)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_Ok.TabIndex = 21
        Me.btn_Ok.Text = "Ok"
        Me.btn_Ok.UseVisualStyleBackColor = True
        '
        'Frm_ImportCostCentres
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 220)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Ok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ImportCostCentres"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cost Centres"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_Help As Windows.Forms.Button
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents rb_XML As Windows.Forms.RadioButton
    Friend WithEvents rb_TAlly As Windows.Forms.RadioButton
    Friend WithEvents txt_FolderPath As Windows.Forms.TextBox
    Friend WithEvents btn_BrowseForFolder As Windows.Forms.Button
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents rb_Input As Windows.Forms.RadioButton
    Friend WithEvents rb_CurrentWorksheet As Windows.Forms.RadioButton
    Friend WithEvents btn_Cancel As Windows.Forms.Button
    Friend WithEvents btn_Ok As Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As Windows.Forms.FolderBrowserDialog
End Class
