<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_DalleVex_Activate_Surrendered_License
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
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Lbl_NameOfClient = New System.Windows.Forms.Label()
        Me.Txt_ClientName = New System.Windows.Forms.TextBox()
        Me.Cbo_Multiple_License_list = New System.Windows.Forms.ComboBox()
        Me.Btn_Forgot_Password = New System.Windows.Forms.LinkLabel()
        Me.Chk_Show_Hide_password = New System.Windows.Forms.CheckBox()
        Me.Txt_16DigitSerialNumber = New System.Windows.Forms.TextBox()
        Me.Lbl_SerialNumber = New System.Windows.Forms.Label()
        Me.Btn_Validate = New System.Windows.Forms.Button()
        Me.Txt_Password = New System.Windows.Forms.TextBox()
        Me.Txt_EmailID = New System.Windows.Forms.TextBox()
        Me.Lbl_Password = New System.Windows.Forms.Label()
        Me.lbl_EmailID = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(514, 282)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(105, 36)
        Me.Btn_Cancel.TabIndex = 6
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Lbl_NameOfClient
        '
        Me.Lbl_NameOfClient.AutoSize = True
        Me.Lbl_NameOfClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_NameOfClient.Location = New System.Drawing.Point(83, 31)
        Me.Lbl_NameOfClient.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_NameOfClient.Name = "Lbl_NameOfClient"
        Me.Lbl_NameOfClient.Size = New System.Drawing.Size(138, 18)
        Me.Lbl_NameOfClient.TabIndex = 65
        Me.Lbl_NameOfClient.Text = "Name of the Client :"
        Me.Lbl_NameOfClient.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Txt_ClientName
        '
        Me.Txt_ClientName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_ClientName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_ClientName.Location = New System.Drawing.Point(246, 24)
        Me.Txt_ClientName.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_ClientName.MaxLength = 20
        Me.Txt_ClientName.Name = "Txt_ClientName"
        Me.Txt_ClientName.Size = New System.Drawing.Size(373, 29)
        Me.Txt_ClientName.TabIndex = 0
        '
        'Cbo_Multiple_License_list
        '
        Me.Cbo_Multiple_License_list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Multiple_License_list.FormattingEnabled = True
        Me.Cbo_Multiple_License_list.Location = New System.Drawing.Point(627, 74)
        Me.Cbo_Multiple_License_list.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_Multiple_License_list.Name = "Cbo_Multiple_License_list"
        Me.Cbo_Multiple_License_list.Size = New System.Drawing.Size(63, 24)
        Me.Cbo_Multiple_License_list.TabIndex = 64
        Me.Cbo_Multiple_License_list.Visible = False
        '
        'Btn_Forgot_Password
        '
        Me.Btn_Forgot_Password.AutoSize = True
        Me.Btn_Forgot_Password.Location = New System.Drawing.Point(308, 215)
        Me.Btn_Forgot_Password.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Btn_Forgot_Password.Name = "Btn_Forgot_Password"
        Me.Btn_Forgot_Password.Size = New System.Drawing.Size(119, 16)
        Me.Btn_Forgot_Password.TabIndex = 63
        Me.Btn_Forgot_Password.TabStop = True
        Me.Btn_Forgot_Password.Text = "Forgot Password ?"
        Me.Btn_Forgot_Password.Visible = False
        '
        'Chk_Show_Hide_password
        '
        Me.Chk_Show_Hide_password.AutoSize = True
        Me.Chk_Show_Hide_password.Location = New System.Drawing.Point(494, 215)
        Me.Chk_Show_Hide_password.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Show_Hide_password.Name = "Chk_Show_Hide_password"
        Me.Chk_Show_Hide_password.Size = New System.Drawing.Size(125, 20)
        Me.Chk_Show_Hide_password.TabIndex = 4
        Me.Chk_Show_Hide_password.Text = "Show Password"
        Me.Chk_Show_Hide_password.UseVisualStyleBackColor = True
        '
        'Txt_16DigitSerialNumber
        '
        Me.Txt_16DigitSerialNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_16DigitSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_16DigitSerialNumber.Location = New System.Drawing.Point(246, 72)
        Me.Txt_16DigitSerialNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_16DigitSerialNumber.MaxLength = 19
        Me.Txt_16DigitSerialNumber.Name = "Txt_16DigitSerialNumber"
        Me.Txt_16DigitSerialNumber.Size = New System.Drawing.Size(373, 29)
        Me.Txt_16DigitSerialNumber.TabIndex = 1
        '
        'Lbl_SerialNumber
        '
        Me.Lbl_SerialNumber.AutoSize = True
        Me.Lbl_SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_SerialNumber.Location = New System.Drawing.Point(111, 80)
        Me.Lbl_SerialNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_SerialNumber.Name = "Lbl_SerialNumber"
        Me.Lbl_SerialNumber.Size = New System.Drawing.Size(110, 18)
        Me.Lbl_SerialNumber.TabIndex = 60
        Me.Lbl_SerialNumber.Text = "Serial Number :"
        '
        'Btn_Validate
        '
        Me.Btn_Validate.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_Validate.Location = New System.Drawing.Point(320, 282)
        Me.Btn_Validate.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Validate.Name = "Btn_Validate"
        Me.Btn_Validate.Size = New System.Drawing.Size(163, 36)
        Me.Btn_Validate.TabIndex = 5
        Me.Btn_Validate.Text = "Validate && Activate"
        Me.Btn_Validate.UseVisualStyleBackColor = False
        '
        'Txt_Password
        '
        Me.Txt_Password.Location = New System.Drawing.Point(246, 174)
        Me.Txt_Password.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Password.Name = "Txt_Password"
        Me.Txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Txt_Password.Size = New System.Drawing.Size(373, 22)
        Me.Txt_Password.TabIndex = 3
        '
        'Txt_EmailID
        '
        Me.Txt_EmailID.Location = New System.Drawing.Point(246, 128)
        Me.Txt_EmailID.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EmailID.Name = "Txt_EmailID"
        Me.Txt_EmailID.Size = New System.Drawing.Size(373, 22)
        Me.Txt_EmailID.TabIndex = 2
        '
        'Lbl_Password
        '
        Me.Lbl_Password.AutoSize = True
        Me.Lbl_Password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Password.Location = New System.Drawing.Point(101, 176)
        Me.Lbl_Password.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_Password.Name = "Lbl_Password"
        Me.Lbl_Password.Size = New System.Drawing.Size(122, 18)
        Me.Lbl_Password.TabIndex = 56
        Me.Lbl_Password.Text = "Enter Password :"
        '
        'lbl_EmailID
        '
        Me.lbl_EmailID.AutoSize = True
        Me.lbl_EmailID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EmailID.Location = New System.Drawing.Point(38, 128)
        Me.lbl_EmailID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_EmailID.Name = "lbl_EmailID"
        Me.lbl_EmailID.Size = New System.Drawing.Size(185, 18)
        Me.lbl_EmailID.TabIndex = 55
        Me.lbl_EmailID.Text = "Enter Registered Email ID :"
        '
        'Frm_DalleVex_Activate_Surrendered_License
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(728, 342)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Lbl_NameOfClient)
        Me.Controls.Add(Me.Txt_ClientName)
        Me.Controls.Add(Me.Cbo_Multiple_License_list)
        Me.Controls.Add(Me.Btn_Forgot_Password)
        Me.Controls.Add(Me.Chk_Show_Hide_password)
        Me.Controls.Add(Me.Txt_16DigitSerialNumber)
        Me.Controls.Add(Me.Lbl_SerialNumber)
        Me.Controls.Add(Me.Btn_Validate)
        Me.Controls.Add(Me.Txt_Password)
        Me.Controls.Add(Me.Txt_EmailID)
        Me.Controls.Add(Me.Lbl_Password)
        Me.Controls.Add(Me.lbl_EmailID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_DalleVex_Activate_Surrendered_License"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activate Surrender License"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Lbl_NameOfClient As Label
    Friend WithEvents Txt_ClientName As TextBox
    Friend WithEvents Cbo_Multiple_License_list As ComboBox
    Friend WithEvents Btn_Forgot_Password As LinkLabel
    Friend WithEvents Chk_Show_Hide_password As CheckBox
    Friend WithEvents Txt_16DigitSerialNumber As TextBox
    Friend WithEvents Lbl_SerialNumber As Label
    Friend WithEvents Btn_Validate As Button
    Friend WithEvents Txt_Password As TextBox
    Friend WithEvents Txt_EmailID As TextBox
    Friend WithEvents Lbl_Password As Label
    Friend WithEvents lbl_EmailID As Label
End Class
