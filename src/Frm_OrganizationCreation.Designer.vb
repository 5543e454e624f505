<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_OrganizationCreation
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lb_CompanyName = New System.Windows.Forms.Label()
        Me.tb_CompanyName = New System.Windows.Forms.TextBox()
        Me.lb_CompanyAddress = New System.Windows.Forms.Label()
        Me.tb_CompanyAddress = New System.Windows.Forms.TextBox()
        Me.lb_City = New System.Windows.Forms.Label()
        Me.tb_City = New System.Windows.Forms.TextBox()
        Me.lb_State = New System.Windows.Forms.Label()
        Me.tb_State = New System.Windows.Forms.TextBox()
        Me.lb_Pincode = New System.Windows.Forms.Label()
        Me.tb_Pincode = New System.Windows.Forms.TextBox()
        Me.lb_EMailAddress = New System.Windows.Forms.Label()
        Me.tb_EMailAddress = New System.Windows.Forms.TextBox()
        Me.lb_PhNo = New System.Windows.Forms.Label()
        Me.tb_PhNo = New System.Windows.Forms.TextBox()
        Me.lb_Fax = New System.Windows.Forms.Label()
        Me.tb_Fax = New System.Windows.Forms.TextBox()
        Me.lb_ContactPerson = New System.Windows.Forms.Label()
        Me.tb_ContactPerson = New System.Windows.Forms.TextBox()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_CompanyName
        '
        Me.lb_CompanyName.AutoSize = True
        Me.lb_CompanyName.Location = New System.Drawing.Point(12, 15)
        Me.lb_CompanyName.Name = "lb_CompanyName"
        Me.lb_CompanyName.Size = New System.Drawing.Size(110, 13)
        Me.lb_CompanyName.TabIndex = 0
        Me.lb_CompanyName.Text = "Company Name :"
        '
        'tb_CompanyName
        '
        Me.tb_CompanyName.Location = New System.Drawing.Point(130, 12)
        Me.tb_CompanyName.Name = "tb_CompanyName"
        Me.tb_CompanyName.Size = New System.Drawing.Size(300, 20)
        Me.tb_CompanyName.TabIndex = 1
        '
        'lb_CompanyAddress
        '
        Me.lb_CompanyAddress.AutoSize = True
        Me.lb_CompanyAddress.Location = New System.Drawing.Point(12, 43)
        Me.lb_CompanyAddress.Name = "lb_CompanyAddress"
        Me.lb_CompanyAddress.Size = New System.Drawing.Size(110, 13)
        Me.lb_CompanyAddress.TabIndex = 2
        Me.lb_CompanyAddress.Text = "Address :"
        '
        'tb_CompanyAddress
        '
        Me.tb_CompanyAddress.Location = New System.Drawing.Point(130, 40)
        Me.tb_CompanyAddress.Name = "tb_CompanyAddress"
        Me.tb_CompanyAddress.Size = New System.Drawing.Size(300, 20)
        Me.tb_CompanyAddress.TabIndex = 3
        '
        'lb_City
        '
        Me.lb_City.AutoSize = True
        Me.lb_City.Location = New System.Drawing.Point(12, 71)
        Me.lb_City.Name = "lb_City"
        Me.lb_City.Size = New System.Drawing.Size(110, 13)
        Me.lb_City.TabIndex = 4
        Me.lb_City.Text = "City :"
        '
        'tb_City
        '
        Me.tb_City.Location = New System.Drawing.Point(130, 68)
        Me.tb_City.Name = "tb_City"
        Me.tb_City.Size = New System.Drawing.Size(300, 20)
        Me.tb_City.TabIndex = 5
        '
        'lb_State
        '
        Me.lb_State.AutoSize = True
        Me.lb_State.Location = New System.Drawing.Point(12, 99)
        Me.lb_State.Name = "lb_State"
        Me.lb_State.Size = New System.Drawing.Size(110, 13)
        Me.lb_State.TabIndex = 6
        Me.lb_State.Text = "State :"
        '
        'tb_State
        '
        Me.tb_State.Location = New System.Drawing.Point(130, 96)
        Me.tb_State.Name = "tb_State"
        Me.tb_State.Size = New System.Drawing.Size(300, 20)
        Me.tb_State.TabIndex = 7
        '
        'lb_Pincode
        '
        Me.lb_Pincode.AutoSize = True
        Me.lb_Pincode.Location = New System.Drawing.Point(12, 127)
        Me.lb_Pincode.Name = "lb_Pincode"
        Me.lb_Pincode.Size = New System.Drawing.Size(110, 13)
        Me.lb_Pincode.TabIndex = 8
        Me.lb_Pincode.Text = "Pincode :"
        '
        'tb_Pincode
        '
        Me.tb_Pincode.Location = New System.Drawing.Point(130, 124)
        Me.tb_Pincode.Name = "tb_Pincode"
        Me.tb_Pincode.Size = New System.Drawing.Size(300, 20)
        Me.tb_Pincode.TabIndex = 9
        '
        'lb_EMailAddress
        '
        Me.lb_EMailAddress.AutoSize = True
        Me.lb_EMailAddress.Location = New System.Drawing.Point(12, 155)
        Me.lb_EMailAddress.Name = "lb_EMailAddress"
        Me.lb_EMailAddress.Size = New System.Drawing.Size(110, 13)
        Me.lb_EMailAddress.TabIndex = 10
        Me.lb_EMailAddress.Text = "E-Mail Address :"
        '
        'tb_EMailAddress
        '
        Me.tb_EMailAddress.Location = New System.Drawing.Point(130, 152)
        Me.tb_EMailAddress.Name = "tb_EMailAddress"
        Me.tb_EMailAddress.Size = New System.Drawing.Size(300, 20)
        Me.tb_EMailAddress.TabIndex = 11
        '
        'lb_PhNo
        '
        Me.lb_PhNo.AutoSize = True
        Me.lb_PhNo.Location = New System.Drawing.Point(12, 183)
        Me.lb_PhNo.Name = "lb_PhNo"
        Me.lb_PhNo.Size = New System.Drawing.Size(110, 13)
        Me.lb_PhNo.TabIndex = 12
        Me.lb_PhNo.Text = "Phone No. :"
        '
        'tb_PhNo
        '
        Me.tb_PhNo.Location = New System.Drawing.Point(130, 180)
        Me.tb_PhNo.Name = "tb_PhNo"
        Me.tb_PhNo.Size = New System.Drawing.Size(300, 20)
        Me.tb_PhNo.TabIndex = 13
        '
        'lb_Fax
        '
        Me.lb_Fax.AutoSize = True
        Me.lb_Fax.Location = New System.Drawing.Point(12, 211)
        Me.lb_Fax.Name = "lb_Fax"
        Me.lb_Fax.Size = New System.Drawing.Size(110, 13)
        Me.lb_Fax.TabIndex = 14
        Me.lb_Fax.Text = "Fax :"
        '
        'tb_Fax
        '
        Me.tb_Fax.Location = New System.Drawing.Point(130, 208)
        Me.tb_Fax.Name = "tb_Fax"
        Me.tb_Fax.Size = New System.Drawing.Size(300, 20)
        Me.tb_Fax.TabIndex = 15
        '
        'lb_ContactPerson
        '
        Me.lb_ContactPerson.AutoSize = True
        Me.lb_ContactPerson.Location = New System.Drawing.Point(12, 239)
        Me.lb_ContactPerson.Name = "lb_ContactPerson"
        Me.lb_ContactPerson.Size = New System.Drawing.Size(110, 13)
        Me.lb_ContactPerson.TabIndex = 16
        Me.lb_ContactPerson.Text = "Contact Person :"
        '
        'tb_ContactPerson
        '
        Me.tb_ContactPerson.Location = New System.Drawing.Point(130, 236)
        Me.tb_ContactPerson.Name = "tb_ContactPerson"
        Me.tb_ContactPerson.Size = New System.Drawing.Size(300, 20)
        Me.tb_ContactPerson.TabIndex = 17
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(262, 272)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(80, 28)
        Me.btn_OK.TabIndex = 20
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(350, 272)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(80, 28)
        Me.btn_Cancel.TabIndex = 21
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_OrganizationCreation
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(442, 312)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_OrganizationCreation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Organization"
        Me.Controls.Add(Me.lb_CompanyName)
        Me.Controls.Add(Me.tb_CompanyName)
        Me.Controls.Add(Me.lb_CompanyAddress)
        Me.Controls.Add(Me.tb_CompanyAddress)
        Me.Controls.Add(Me.lb_City)
        Me.Controls.Add(Me.tb_City)
        Me.Controls.Add(Me.lb_State)
        Me.Controls.Add(Me.tb_State)
        Me.Controls.Add(Me.lb_Pincode)
        Me.Controls.Add(Me.tb_Pincode)
        Me.Controls.Add(Me.lb_EMailAddress)
        Me.Controls.Add(Me.tb_EMailAddress)
        Me.Controls.Add(Me.lb_PhNo)
        Me.Controls.Add(Me.tb_PhNo)
        Me.Controls.Add(Me.lb_Fax)
        Me.Controls.Add(Me.tb_Fax)
        Me.Controls.Add(Me.lb_ContactPerson)
        Me.Controls.Add(Me.tb_ContactPerson)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_CompanyName As System.Windows.Forms.Label
    Friend WithEvents tb_CompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lb_CompanyAddress As System.Windows.Forms.Label
    Friend WithEvents tb_CompanyAddress As System.Windows.Forms.TextBox
    Friend WithEvents lb_City As System.Windows.Forms.Label
    Friend WithEvents tb_City As System.Windows.Forms.TextBox
    Friend WithEvents lb_State As System.Windows.Forms.Label
    Friend WithEvents tb_State As System.Windows.Forms.TextBox
    Friend WithEvents lb_Pincode As System.Windows.Forms.Label
    Friend WithEvents tb_Pincode As System.Windows.Forms.TextBox
    Friend WithEvents lb_EMailAddress As System.Windows.Forms.Label
    Friend WithEvents tb_EMailAddress As System.Windows.Forms.TextBox
    Friend WithEvents lb_PhNo As System.Windows.Forms.Label
    Friend WithEvents tb_PhNo As System.Windows.Forms.TextBox
    Friend WithEvents lb_Fax As System.Windows.Forms.Label
    Friend WithEvents tb_Fax As System.Windows.Forms.TextBox
    Friend WithEvents lb_ContactPerson As System.Windows.Forms.Label
    Friend WithEvents tb_ContactPerson As System.Windows.Forms.TextBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
End Class
