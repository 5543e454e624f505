<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Feedback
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
        Me.rd_Comments = New System.Windows.Forms.RadioButton
        Me.rd_Suggestions = New System.Windows.Forms.RadioButton
        Me.rd_queries = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.txt_Feedback = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txt_FirstName = New System.Windows.Forms.TextBox
        Me.txt_LastName = New System.Windows.Forms.TextBox
        Me.txt_MobileNo = New System.Windows.Forms.TextBox
        Me.txt_Emailid = New System.Windows.Forms.TextBox
        Me.Btn_submit = New System.Windows.Forms.Button
        Me.Btn_Cancel = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.txt_CustID = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rd_Comments
        '
        Me.rd_Comments.AutoSize = True
        Me.rd_Comments.Location = New System.Drawing.Point(122, 15)
        Me.rd_Comments.Name = "rd_Comments"
        Me.rd_Comments.Size = New System.Drawing.Size(74, 17)
        Me.rd_Comments.TabIndex = 1
        Me.rd_Comments.TabStop = True
        Me.rd_Comments.Text = "Comments"
        Me.rd_Comments.UseVisualStyleBackColor = True
        '
        'rd_Suggestions
        '
        Me.rd_Suggestions.AutoSize = True
        Me.rd_Suggestions.Location = New System.Drawing.Point(280, 15)
        Me.rd_Suggestions.Name = "rd_Suggestions"
        Me.rd_Suggestions.Size = New System.Drawing.Size(83, 17)
        Me.rd_Suggestions.TabIndex = 2
        Me.rd_Suggestions.TabStop = True
        Me.rd_Suggestions.Text = "Suggestions"
        Me.rd_Suggestions.UseVisualStyleBackColor = True
        '
        'rd_queries
        '
        Me.rd_queries.AutoSize = True
        Me.rd_queries.Location = New System.Drawing.Point(437, 15)
        Me.rd_queries.Name = "rd_queries"
        Me.rd_queries.Size = New System.Drawing.Size(61, 17)
        Me.rd_queries.TabIndex = 3
        Me.rd_queries.TabStop = True
        Me.rd_queries.Text = "Queries"
        Me.rd_queries.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Describe Your Feedback:"
        '
        'txt_Feedback
        '
        Me.txt_Feedback.Location = New System.Drawing.Point(25, 82)
        Me.txt_Feedback.Multiline = True
        Me.txt_Feedback.Name = "txt_Feedback"
        Me.txt_Feedback.Size = New System.Drawing.Size(561, 115)
        Me.txt_Feedback.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 217)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "First Name :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(309, 217)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Last Name :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 256)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Mobile Number :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(309, 256)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Email Address :"
        '
        'txt_FirstName
        '
        Me.txt_FirstName.Location = New System.Drawing.Point(104, 214)
        Me.txt_FirstName.Name = "txt_FirstName"
        Me.txt_FirstName.Size = New System.Drawing.Size(192, 20)
        Me.txt_FirstName.TabIndex = 10
        '
        'txt_LastName
        '
        Me.txt_LastName.Location = New System.Drawing.Point(394, 214)
        Me.txt_LastName.Name = "txt_LastName"
        Me.txt_LastName.Size = New System.Drawing.Size(192, 20)
        Me.txt_LastName.TabIndex = 11
        '
        'txt_MobileNo
        '
        Me.txt_MobileNo.Location = New System.Drawing.Point(104, 253)
        Me.txt_MobileNo.Name = "txt_MobileNo"
        Me.txt_MobileNo.Size = New System.Drawing.Size(192, 20)
        Me.txt_MobileNo.TabIndex = 12
        '
        'txt_Emailid
        '
        Me.txt_Emailid.Location = New System.Drawing.Point(394, 253)
        Me.txt_Emailid.Name = "txt_Emailid"
        Me.txt_Emailid.Size = New System.Drawing.Size(192, 20)
        Me.txt_Emailid.TabIndex = 13
        '
        'Btn_submit
        '
        Me.Btn_submit.Location = New System.Drawing.Point(332, 329)
        Me.Btn_submit.Name = "Btn_submit"
        Me.Btn_submit.Size = New System.Drawing.Size(110, 29)
        Me.Btn_submit.TabIndex = 14
        Me.Btn_submit.Text = "Submit"
        Me.Btn_submit.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(462, 329)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(110, 29)
        Me.Btn_Cancel.TabIndex = 15
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 294)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(196, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "If existing Customer, Enter Customer ID :"
        '
        'txt_CustID
        '
        Me.txt_CustID.Location = New System.Drawing.Point(225, 290)
        Me.txt_CustID.Name = "txt_CustID"
        Me.txt_CustID.Size = New System.Drawing.Size(71, 20)
        Me.txt_CustID.TabIndex = 17
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rd_Comments)
        Me.GroupBox1.Controls.Add(Me.rd_Suggestions)
        Me.GroupBox1.Controls.Add(Me.rd_queries)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(561, 40)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Feedback Type :"
        '
        'Frm_Feedback
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 368)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txt_CustID)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_submit)
        Me.Controls.Add(Me.txt_Emailid)
        Me.Controls.Add(Me.txt_MobileNo)
        Me.Controls.Add(Me.txt_LastName)
        Me.Controls.Add(Me.txt_FirstName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_Feedback)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Feedback"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Feedback"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rd_Comments As System.Windows.Forms.RadioButton
    Friend WithEvents rd_Suggestions As System.Windows.Forms.RadioButton
    Friend WithEvents rd_queries As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Feedback As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_FirstName As System.Windows.Forms.TextBox
    Friend WithEvents txt_LastName As System.Windows.Forms.TextBox
    Friend WithEvents txt_MobileNo As System.Windows.Forms.TextBox
    Friend WithEvents txt_Emailid As System.Windows.Forms.TextBox
    Friend WithEvents Btn_submit As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txt_CustID As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
