<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_DalleVex_Surrender_License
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
        Me.Lbl_SerialNumber = New System.Windows.Forms.Label()
        Me.Txt_16DigitSerialNumber = New System.Windows.Forms.TextBox()
        Me.Lbl_NameOfClient = New System.Windows.Forms.Label()
        Me.Txt_ClientName = New System.Windows.Forms.TextBox()
        Me.Btn_Forgot_Password = New System.Windows.Forms.LinkLabel()
        Me.Chk_Show_Hide_password = New System.Windows.Forms.CheckBox()
        Me.Btn_Validate_Surrender = New System.Windows.Forms.Button()
        Me.Txt_Password = New System.Windows.Forms.TextBox()
        Me.Txt_EmailID = New System.Windows.Forms.TextBox()
        Me.Lbl_Password = New System.Windows.Forms.Label()
        Me.lbl_EmailID = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(468, 259)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(98, 39)
        Me.Btn_Cancel.TabIndex = 6
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Lbl_SerialNumber
        '
        Me.Lbl_SerialNumber.AutoSize = True
        Me.Lbl_SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_SerialNumber.Location = New System.Drawing.Point(122, 68)
        Me.Lbl_SerialNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_SerialNumber.Name = "Lbl_SerialNumber"
        Me.Lbl_SerialNumber.Size = New System.Drawing.Size(110, 18)
        Me.Lbl_SerialNumber.TabIndex = 61
        Me.Lbl_SerialNumber.Text = "Serial Number :"
        '
        'Txt_16DigitSerialNumber
        '
        Me.Txt_16DigitSerialNumber.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_16DigitSerialNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_16DigitSerialNumber.Enabled = False
        Me.Txt_16DigitSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_16DigitSerialNumber.Location = New System.Drawing.Point(241, 62)
        Me.Txt_16DigitSerialNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_16DigitSerialNumber.MaxLength = 19
        Me.Txt_16DigitSerialNumber.Name = "Txt_16DigitSerialNumber"
        Me.Txt_16DigitSerialNumber.ReadOnly = True
        Me.Txt_16DigitSerialNumber.Size = New System.Drawing.Size(372, 29)
        Me.Txt_16DigitSerialNumber.TabIndex = 1
        '
        'Lbl_NameOfClient
        '
        Me.Lbl_NameOfClient.AutoSize = True
        Me.Lbl_NameOfClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_NameOfClient.Location = New System.Drawing.Point(94, 24)
        Me.Lbl_NameOfClient.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_NameOfClient.Name = "Lbl_NameOfClient"
        Me.Lbl_NameOfClient.Size = New System.Drawing.Size(138, 18)
        Me.Lbl_NameOfClient.TabIndex = 59
        Me.Lbl_NameOfClient.Text = "Name of the Client :"
        '
        'Txt_ClientName
        '
        Me.Txt_ClientName.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_ClientName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_ClientName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_ClientName.Location = New System.Drawing.Point(241, 18)
        Me.Txt_ClientName.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_ClientName.MaxLength = 20
        Me.Txt_ClientName.Name = "Txt_ClientName"
        Me.Txt_ClientName.ReadOnly = True
        Me.Txt_ClientName.Size = New System.Drawing.Size(372, 29)
        Me.Txt_ClientName.TabIndex = 0
        '
        'Btn_Forgot_Password
        '
        Me.Btn_Forgot_Password.AutoSize = True
        Me.Btn_Forgot_Password.Location = New System.Drawing.Point(238, 204)
        Me.Btn_Forgot_Password.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Btn_Forgot_Password.Name = "Btn_Forgot_Password"
        Me.Btn_Forgot_Password.Size = New System.Drawing.Size(119, 16)
        Me.Btn_Forgot_Password.TabIndex = 58
        Me.Btn_Forgot_Password.TabStop = True
        Me.Btn_Forgot_Password.Text = "Forgot Password ?"
        Me.Btn_Forgot_Password.Visible = False
        '
        'Chk_Show_Hide_password
        '
        Me.Chk_Show_Hide_password.AutoSize = True
        Me.Chk_Show_Hide_password.Location = New System.Drawing.Point(488, 204)
        Me.Chk_Show_Hide_password.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Show_Hide_password.Name = "Chk_Show_Hide_password"
        Me.Chk_Show_Hide_password.Size = New System.Drawing.Size(125, 20)
        Me.Chk_Show_Hide_password.TabIndex = 4
        Me.Chk_Show_Hide_password.Text = "Show Password"
        Me.Chk_Show_Hide_password.UseVisualStyleBackColor = True
        '
        'Btn_Validate_Surrender
        '
        Me.Btn_Validate_Surrender.Location = New System.Drawing.Point(249, 259)
        Me.Btn_Validate_Surrender.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Validate_Surrender.Name = "Btn_Validate_Surrender"
        Me.Btn_Validate_Surrender.Size = New System.Drawing.Size(200, 39)
        Me.Btn_Validate_Surrender.TabIndex = 5
        Me.Btn_Validate_Surrender.Text = "Validate && Surrender"
        Me.Btn_Validate_Surrender.UseVisualStyleBackColor = True
        '
        'Txt_Password
        '
        Me.Txt_Password.Location = New System.Drawing.Point(241, 161)
        Me.Txt_Password.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Password.Name = "Txt_Password"
        Me.Txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Txt_Password.Size = New System.Drawing.Size(372, 22)
        Me.Txt_Password.TabIndex = 3
        '
        'Txt_EmailID
        '
        Me.Txt_EmailID.Location = New System.Drawing.Point(241, 115)
        Me.Txt_EmailID.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EmailID.Name = "Txt_EmailID"
        Me.Txt_EmailID.Size = New System.Drawing.Size(372, 22)
        Me.Txt_EmailID.TabIndex = 2
        '
        'Lbl_Password
        '
        Me.Lbl_Password.AutoSize = True
        Me.Lbl_Password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Password.Location = New System.Drawing.Point(110, 163)
        Me.Lbl_Password.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_Password.Name = "Lbl_Password"
        Me.Lbl_Password.Size = New System.Drawing.Size(122, 18)
        Me.Lbl_Password.TabIndex = 53
        Me.Lbl_Password.Text = "Enter Password :"
        '
        'lbl_EmailID
        '
        Me.lbl_EmailID.AutoSize = True
        Me.lbl_EmailID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EmailID.Location = New System.Drawing.Point(47, 118)
        Me.lbl_EmailID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_EmailID.Name = "lbl_EmailID"
        Me.lbl_EmailID.Size = New System.Drawing.Size(185, 18)
        Me.lbl_EmailID.TabIndex = 52
        Me.lbl_EmailID.Text = "Enter Registered Email ID :"
        '
        'Frm_DalleVex_Surrender_License
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(660, 316)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Lbl_SerialNumber)
        Me.Controls.Add(Me.Txt_16DigitSerialNumber)
        Me.Controls.Add(Me.Lbl_NameOfClient)
        Me.Controls.Add(Me.Txt_ClientName)
        Me.Controls.Add(Me.Btn_Forgot_Password)
        Me.Controls.Add(Me.Chk_Show_Hide_password)
        Me.Controls.Add(Me.Btn_Validate_Surrender)
        Me.Controls.Add(Me.Txt_Password)
        Me.Controls.Add(Me.Txt_EmailID)
        Me.Controls.Add(Me.Lbl_Password)
        Me.Controls.Add(Me.lbl_EmailID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_DalleVex_Surrender_License"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Surrender License"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Lbl_SerialNumber As System.Windows.Forms.Label
    Friend WithEvents Txt_16DigitSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_NameOfClient As System.Windows.Forms.Label
    Friend WithEvents Txt_ClientName As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Forgot_Password As System.Windows.Forms.LinkLabel
    Friend WithEvents Chk_Show_Hide_password As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Validate_Surrender As System.Windows.Forms.Button
    Friend WithEvents Txt_Password As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EmailID As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Password As System.Windows.Forms.Label
    Friend WithEvents lbl_EmailID As System.Windows.Forms.Label
End Class
