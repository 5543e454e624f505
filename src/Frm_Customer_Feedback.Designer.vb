<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Customer_Feedback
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Rd_Suggestions = New System.Windows.Forms.RadioButton()
        Me.Rd_Bugs = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Txt_Customer_Name = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Cbo_Menu = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Cbo_issue_type = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Txt_Issue = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_Send_Feedback = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Txt_Screenshoot = New System.Windows.Forms.TextBox()
        Me.Txt_AttachFiles = New System.Windows.Forms.TextBox()
        Me.Btn_Screenshot_Browse = New System.Windows.Forms.Button()
        Me.Btn_AttachFiles_Browse = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(527, 437)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_AttachFiles_Browse)
        Me.Panel1.Controls.Add(Me.Btn_Screenshot_Browse)
        Me.Panel1.Controls.Add(Me.Txt_AttachFiles)
        Me.Panel1.Controls.Add(Me.Txt_Screenshoot)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Txt_Issue)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Cbo_issue_type)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Cbo_Menu)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Txt_Customer_Name)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Rd_Suggestions)
        Me.Panel1.Controls.Add(Me.Rd_Bugs)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(521, 387)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Report Type :"
        '
        'Rd_Suggestions
        '
        Me.Rd_Suggestions.AutoSize = True
        Me.Rd_Suggestions.Location = New System.Drawing.Point(277, 21)
        Me.Rd_Suggestions.Name = "Rd_Suggestions"
        Me.Rd_Suggestions.Size = New System.Drawing.Size(83, 17)
        Me.Rd_Suggestions.TabIndex = 1
        Me.Rd_Suggestions.Text = "Suggestions"
        Me.Rd_Suggestions.UseVisualStyleBackColor = True
        '
        'Rd_Bugs
        '
        Me.Rd_Bugs.AutoSize = True
        Me.Rd_Bugs.Checked = True
        Me.Rd_Bugs.Location = New System.Drawing.Point(137, 21)
        Me.Rd_Bugs.Name = "Rd_Bugs"
        Me.Rd_Bugs.Size = New System.Drawing.Size(49, 17)
        Me.Rd_Bugs.TabIndex = 0
        Me.Rd_Bugs.TabStop = True
        Me.Rd_Bugs.Text = "Bugs"
        Me.Rd_Bugs.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Customer Name :"
        '
        'Txt_Customer_Name
        '
        Me.Txt_Customer_Name.Enabled = False
        Me.Txt_Customer_Name.Location = New System.Drawing.Point(114, 53)
        Me.Txt_Customer_Name.Name = "Txt_Customer_Name"
        Me.Txt_Customer_Name.Size = New System.Drawing.Size(306, 20)
        Me.Txt_Customer_Name.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 26)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Panel / Menu / " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Function :"
        '
        'Cbo_Menu
        '
        Me.Cbo_Menu.FormattingEnabled = True
        Me.Cbo_Menu.Location = New System.Drawing.Point(114, 91)
        Me.Cbo_Menu.Name = "Cbo_Menu"
        Me.Cbo_Menu.Size = New System.Drawing.Size(306, 21)
        Me.Cbo_Menu.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Issue Type :"
        '
        'Cbo_issue_type
        '
        Me.Cbo_issue_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_issue_type.FormattingEnabled = True
        Me.Cbo_issue_type.Items.AddRange(New Object() {"Please Select One", "Major", "Minor", "Moderate", "Others"})
        Me.Cbo_issue_type.Location = New System.Drawing.Point(114, 132)
        Me.Cbo_issue_type.Name = "Cbo_issue_type"
        Me.Cbo_issue_type.Size = New System.Drawing.Size(306, 21)
        Me.Cbo_issue_type.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Issue :"
        '
        'Txt_Issue
        '
        Me.Txt_Issue.Location = New System.Drawing.Point(114, 176)
        Me.Txt_Issue.Multiline = True
        Me.Txt_Issue.Name = "Txt_Issue"
        Me.Txt_Issue.Size = New System.Drawing.Size(306, 98)
        Me.Txt_Issue.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 300)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Screenshot :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 343)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Attach Files :"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 94.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Send_Feedback, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Cancel, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 396)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(521, 38)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Btn_Send_Feedback
        '
        Me.Btn_Send_Feedback.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_Send_Feedback.Location = New System.Drawing.Point(340, 3)
        Me.Btn_Send_Feedback.Name = "Btn_Send_Feedback"
        Me.Btn_Send_Feedback.Size = New System.Drawing.Size(86, 32)
        Me.Btn_Send_Feedback.TabIndex = 0
        Me.Btn_Send_Feedback.Text = "Send"
        Me.Btn_Send_Feedback.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_Cancel.Location = New System.Drawing.Point(434, 3)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(80, 32)
        Me.Btn_Cancel.TabIndex = 1
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Txt_Screenshoot
        '
        Me.Txt_Screenshoot.Enabled = False
        Me.Txt_Screenshoot.Location = New System.Drawing.Point(114, 297)
        Me.Txt_Screenshoot.Name = "Txt_Screenshoot"
        Me.Txt_Screenshoot.Size = New System.Drawing.Size(306, 20)
        Me.Txt_Screenshoot.TabIndex = 13
        '
        'Txt_AttachFiles
        '
        Me.Txt_AttachFiles.Enabled = False
        Me.Txt_AttachFiles.Location = New System.Drawing.Point(114, 336)
        Me.Txt_AttachFiles.Name = "Txt_AttachFiles"
        Me.Txt_AttachFiles.Size = New System.Drawing.Size(306, 20)
        Me.Txt_AttachFiles.TabIndex = 14
        '
        'Btn_Screenshot_Browse
        '
        Me.Btn_Screenshot_Browse.Location = New System.Drawing.Point(427, 296)
        Me.Btn_Screenshot_Browse.Name = "Btn_Screenshot_Browse"
        Me.Btn_Screenshot_Browse.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Screenshot_Browse.TabIndex = 15
        Me.Btn_Screenshot_Browse.Text = "Browse"
        Me.Btn_Screenshot_Browse.UseVisualStyleBackColor = True
        '
        'Btn_AttachFiles_Browse
        '
        Me.Btn_AttachFiles_Browse.Location = New System.Drawing.Point(427, 334)
        Me.Btn_AttachFiles_Browse.Name = "Btn_AttachFiles_Browse"
        Me.Btn_AttachFiles_Browse.Size = New System.Drawing.Size(75, 23)
        Me.Btn_AttachFiles_Browse.TabIndex = 16
        Me.Btn_AttachFiles_Browse.Text = "Browse"
        Me.Btn_AttachFiles_Browse.UseVisualStyleBackColor = True
        '
        'Frm_Customer_Feedback
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(527, 437)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Customer_Feedback"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Feedback"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Rd_Suggestions As System.Windows.Forms.RadioButton
    Friend WithEvents Rd_Bugs As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Txt_Customer_Name As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_issue_type As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Cbo_Menu As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_Issue As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Btn_Send_Feedback As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Txt_AttachFiles As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Screenshoot As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Screenshot_Browse As System.Windows.Forms.Button
    Friend WithEvents Btn_AttachFiles_Browse As System.Windows.Forms.Button
End Class
