<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ExcelSheet_Location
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ExcelSheet_Location))
        Me.Grb_SelectLocation = New System.Windows.Forms.GroupBox()
        Me.Btn_SelectPath = New System.Windows.Forms.Button()
        Me.Txt_ExistingLocation = New System.Windows.Forms.TextBox()
        Me.Txt_TempName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Rb_ExistingWorkbook = New System.Windows.Forms.RadioButton()
        Me.Rb_NewWorkbook = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Grb_SelectLocation.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grb_SelectLocation
        '
        Me.Grb_SelectLocation.Controls.Add(Me.Btn_SelectPath)
        Me.Grb_SelectLocation.Controls.Add(Me.Txt_ExistingLocation)
        Me.Grb_SelectLocation.Controls.Add(Me.Txt_TempName)
        Me.Grb_SelectLocation.Controls.Add(Me.Label5)
        Me.Grb_SelectLocation.Controls.Add(Me.Rb_ExistingWorkbook)
        Me.Grb_SelectLocation.Controls.Add(Me.Rb_NewWorkbook)
        Me.Grb_SelectLocation.Location = New System.Drawing.Point(12, 12)
        Me.Grb_SelectLocation.Name = "Grb_SelectLocation"
        Me.Grb_SelectLocation.Size = New System.Drawing.Size(400, 155)
        Me.Grb_SelectLocation.TabIndex = 53
        Me.Grb_SelectLocation.TabStop = False
        Me.Grb_SelectLocation.Text = "Workbook Location :"
        '
        'Btn_SelectPath
        '
        Me.Btn_SelectPath.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_SelectPath.Location = New System.Drawing.Point(311, 90)
        Me.Btn_SelectPath.Name = "Btn_SelectPath"
        Me.Btn_SelectPath.Size = New System.Drawing.Size(71, 21)
        Me.Btn_SelectPath.TabIndex = 25
        Me.Btn_SelectPath.Text = "Select path"
        Me.Btn_SelectPath.UseVisualStyleBackColor = True
        Me.Btn_SelectPath.Visible = False
        '
        'Txt_ExistingLocation
        '
        Me.Txt_ExistingLocation.Location = New System.Drawing.Point(43, 64)
        Me.Txt_ExistingLocation.Name = "Txt_ExistingLocation"
        Me.Txt_ExistingLocation.Size = New System.Drawing.Size(339, 20)
        Me.Txt_ExistingLocation.TabIndex = 24
        Me.Txt_ExistingLocation.Visible = False
        '
        'Txt_TempName
        '
        Me.Txt_TempName.Location = New System.Drawing.Point(171, 119)
        Me.Txt_TempName.Name = "Txt_TempName"
        Me.Txt_TempName.Size = New System.Drawing.Size(211, 20)
        Me.Txt_TempName.TabIndex = 14
        Me.Txt_TempName.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(66, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Workbook Name:"
        Me.Label5.Visible = False
        '
        'Rb_ExistingWorkbook
        '
        Me.Rb_ExistingWorkbook.AutoSize = True
        Me.Rb_ExistingWorkbook.Checked = True
        Me.Rb_ExistingWorkbook.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Rb_ExistingWorkbook.Location = New System.Drawing.Point(43, 30)
        Me.Rb_ExistingWorkbook.Name = "Rb_ExistingWorkbook"
        Me.Rb_ExistingWorkbook.Size = New System.Drawing.Size(114, 17)
        Me.Rb_ExistingWorkbook.TabIndex = 8
        Me.Rb_ExistingWorkbook.TabStop = True
        Me.Rb_ExistingWorkbook.Text = "Existing Workbook"
        Me.Rb_ExistingWorkbook.UseVisualStyleBackColor = True
        '
        'Rb_NewWorkbook
        '
        Me.Rb_NewWorkbook.AutoSize = True
        Me.Rb_NewWorkbook.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Rb_NewWorkbook.Location = New System.Drawing.Point(204, 30)
        Me.Rb_NewWorkbook.Name = "Rb_NewWorkbook"
        Me.Rb_NewWorkbook.Size = New System.Drawing.Size(100, 17)
        Me.Rb_NewWorkbook.TabIndex = 9
        Me.Rb_NewWorkbook.Text = "New Workbook"
        Me.Rb_NewWorkbook.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(337, 171)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 55
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(260, 171)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 54
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_ExcelSheet_Location
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 201)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Grb_SelectLocation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ExcelSheet_Location"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel Sheet Location"
        Me.Grb_SelectLocation.ResumeLayout(False)
        Me.Grb_SelectLocation.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grb_SelectLocation As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_SelectPath As System.Windows.Forms.Button
    Friend WithEvents Txt_ExistingLocation As System.Windows.Forms.TextBox
    Friend WithEvents Txt_TempName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Rb_ExistingWorkbook As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_NewWorkbook As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
