<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_DalleVex_Reactivate_Same_System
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
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Cbo_Multiple_License_list = New System.Windows.Forms.ComboBox()
        Me.Btn_ActivateFormatted = New System.Windows.Forms.Button()
        Me.Txt_16DigitSerialNumber = New System.Windows.Forms.TextBox()
        Me.Btn_Forgot_Password = New System.Windows.Forms.LinkLabel()
        Me.Chk_Show_Hide_password = New System.Windows.Forms.CheckBox()
        Me.Txt_Password = New System.Windows.Forms.TextBox()
        Me.Txt_EmailID = New System.Windows.Forms.TextBox()
        Me.Lbl_Password = New System.Windows.Forms.Label()
        Me.lbl_Email_ID = New System.Windows.Forms.Label()
        Me.Lbl_SerialNumber = New System.Windows.Forms.Label()
        Me.Lbl_NameOfClient = New System.Windows.Forms.Label()
        Me.Txt_ClientName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(458, 279)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(123, 35)
        Me.Btn_Cancel.TabIndex = 6
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Cbo_Multiple_License_list
        '
        Me.Cbo_Multiple_License_list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Multiple_License_list.FormattingEnabled = True
        Me.Cbo_Multiple_License_list.Location = New System.Drawing.Point(592, 77)
        Me.Cbo_Multiple_License_list.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_Multiple_License_list.Name = "Cbo_Multiple_License_list"
        Me.Cbo_Multiple_License_list.Size = New System.Drawing.Size(63, 24)
        Me.Cbo_Multiple_License_list.TabIndex = 51
        Me.Cbo_Multiple_License_list.Visible = False
        '
        'Btn_ActivateFormatted
        '
        Me.Btn_ActivateFormatted.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_ActivateFormatted.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_ActivateFormatted.Location = New System.Drawing.Point(218, 279)
        Me.Btn_ActivateFormatted.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_ActivateFormatted.Name = "Btn_ActivateFormatted"
        Me.Btn_ActivateFormatted.Size = New System.Drawing.Size(204, 35)
        Me.Btn_ActivateFormatted.TabIndex = 5
        Me.Btn_ActivateFormatted.Text = "Re-activate"
        Me.Btn_ActivateFormatted.UseVisualStyleBackColor = False
        '
        'Txt_16DigitSerialNumber
        '
        Me.Txt_16DigitSerialNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_16DigitSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_16DigitSerialNumber.Location = New System.Drawing.Point(200, 75)
        Me.Txt_16DigitSerialNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_16DigitSerialNumber.MaxLength = 19
        Me.Txt_16DigitSerialNumber.Name = "Txt_16DigitSerialNumber"
        Me.Txt_16DigitSerialNumber.Size = New System.Drawing.Size(381, 29)
        Me.Txt_16DigitSerialNumber.TabIndex = 1
        '
        'Btn_Forgot_Password
        '
        Me.Btn_Forgot_Password.AutoSize = True
        Me.Btn_Forgot_Password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Forgot_Password.Location = New System.Drawing.Point(197, 221)
        Me.Btn_Forgot_Password.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Btn_Forgot_Password.Name = "Btn_Forgot_Password"
        Me.Btn_Forgot_Password.Size = New System.Drawing.Size(135, 18)
        Me.Btn_Forgot_Password.TabIndex = 57
        Me.Btn_Forgot_Password.TabStop = True
        Me.Btn_Forgot_Password.Text = "Forgot Password ?"
        Me.Btn_Forgot_Password.Visible = False
        '
        'Chk_Show_Hide_password
        '
        Me.Chk_Show_Hide_password.AutoSize = True
        Me.Chk_Show_Hide_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_Show_Hide_password.Location = New System.Drawing.Point(442, 220)
        Me.Chk_Show_Hide_password.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Show_Hide_password.Name = "Chk_Show_Hide_password"
        Me.Chk_Show_Hide_password.Size = New System.Drawing.Size(139, 22)
        Me.Chk_Show_Hide_password.TabIndex = 4
        Me.Chk_Show_Hide_password.Text = "Show Password"
        Me.Chk_Show_Hide_password.UseVisualStyleBackColor = True
        '
        'Txt_Password
        '
        Me.Txt_Password.Location = New System.Drawing.Point(200, 180)
        Me.Txt_Password.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Password.Name = "Txt_Password"
        Me.Txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Txt_Password.Size = New System.Drawing.Size(381, 22)
        Me.Txt_Password.TabIndex = 3
        '
        'Txt_EmailID
        '
        Me.Txt_EmailID.Location = New System.Drawing.Point(200, 128)
        Me.Txt_EmailID.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EmailID.Name = "Txt_EmailID"
        Me.Txt_EmailID.Size = New System.Drawing.Size(381, 22)
        Me.Txt_EmailID.TabIndex = 2
        '
        'Lbl_Password
        '
        Me.Lbl_Password.AutoSize = True
        Me.Lbl_Password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Password.Location = New System.Drawing.Point(105, 181)
        Me.Lbl_Password.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_Password.Name = "Lbl_Password"
        Me.Lbl_Password.Size = New System.Drawing.Size(83, 18)
        Me.Lbl_Password.TabIndex = 53
        Me.Lbl_Password.Text = "Password :"
        '
        'lbl_Email_ID
        '
        Me.lbl_Email_ID.AutoSize = True
        Me.lbl_Email_ID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Email_ID.Location = New System.Drawing.Point(117, 132)
        Me.lbl_Email_ID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Email_ID.Name = "lbl_Email_ID"
        Me.lbl_Email_ID.Size = New System.Drawing.Size(71, 18)
        Me.lbl_Email_ID.TabIndex = 52
        Me.lbl_Email_ID.Text = "Email ID :"
        '
        'Lbl_SerialNumber
        '
        Me.Lbl_SerialNumber.AutoSize = True
        Me.Lbl_SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_SerialNumber.Location = New System.Drawing.Point(78, 82)
        Me.Lbl_SerialNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_SerialNumber.Name = "Lbl_SerialNumber"
        Me.Lbl_SerialNumber.Size = New System.Drawing.Size(110, 18)
        Me.Lbl_SerialNumber.TabIndex = 49
        Me.Lbl_SerialNumber.Text = "Serial Number :"
        '
        'Lbl_NameOfClient
        '
        Me.Lbl_NameOfClient.AutoSize = True
        Me.Lbl_NameOfClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_NameOfClient.Location = New System.Drawing.Point(50, 38)
        Me.Lbl_NameOfClient.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_NameOfClient.Name = "Lbl_NameOfClient"
        Me.Lbl_NameOfClient.Size = New System.Drawing.Size(138, 18)
        Me.Lbl_NameOfClient.TabIndex = 47
        Me.Lbl_NameOfClient.Text = "Name of the Client :"
        '
        'Txt_ClientName
        '
        Me.Txt_ClientName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_ClientName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_ClientName.Location = New System.Drawing.Point(200, 31)
        Me.Txt_ClientName.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_ClientName.MaxLength = 20
        Me.Txt_ClientName.Name = "Txt_ClientName"
        Me.Txt_ClientName.Size = New System.Drawing.Size(381, 29)
        Me.Txt_ClientName.TabIndex = 0
        '
        'Frm_DalleVex_Reactivate_Same_System
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(705, 344)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Cbo_Multiple_License_list)
        Me.Controls.Add(Me.Btn_ActivateFormatted)
        Me.Controls.Add(Me.Txt_16DigitSerialNumber)
        Me.Controls.Add(Me.Btn_Forgot_Password)
        Me.Controls.Add(Me.Chk_Show_Hide_password)
        Me.Controls.Add(Me.Txt_Password)
        Me.Controls.Add(Me.Txt_EmailID)
        Me.Controls.Add(Me.Lbl_Password)
        Me.Controls.Add(Me.lbl_Email_ID)
        Me.Controls.Add(Me.Lbl_SerialNumber)
        Me.Controls.Add(Me.Lbl_NameOfClient)
        Me.Controls.Add(Me.Txt_ClientName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_DalleVex_Reactivate_Same_System"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reactivate Same System"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Cbo_Multiple_License_list As System.Windows.Forms.ComboBox
    Friend WithEvents Btn_ActivateFormatted As System.Windows.Forms.Button
    Friend WithEvents Txt_16DigitSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Forgot_Password As System.Windows.Forms.LinkLabel
    Friend WithEvents Chk_Show_Hide_password As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_Password As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EmailID As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Password As System.Windows.Forms.Label
    Friend WithEvents lbl_Email_ID As System.Windows.Forms.Label
    Friend WithEvents Lbl_SerialNumber As System.Windows.Forms.Label
    Friend WithEvents Lbl_NameOfClient As System.Windows.Forms.Label
    Friend WithEvents Txt_ClientName As System.Windows.Forms.TextBox
End Class
