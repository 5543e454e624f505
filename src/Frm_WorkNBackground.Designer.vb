<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_WorkNBackground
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_WorkNBackground))
        Me.Grb_SelectLocation = New System.Windows.Forms.GroupBox()
        Me.Btn_SelectPath = New System.Windows.Forms.Button()
        Me.Txt_ExistingLocation = New System.Windows.Forms.TextBox()
        Me.Rb_ExistingWorkbook = New System.Windows.Forms.RadioButton()
        Me.Rb_NewWorkbook = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Chk_OpenResultWorkBookStatus = New System.Windows.Forms.CheckBox()
        Me.Grb_SelectLocation.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grb_SelectLocation
        '
        Me.Grb_SelectLocation.Controls.Add(Me.Chk_OpenResultWorkBookStatus)
        Me.Grb_SelectLocation.Controls.Add(Me.Btn_SelectPath)
        Me.Grb_SelectLocation.Controls.Add(Me.Txt_ExistingLocation)
        Me.Grb_SelectLocation.Controls.Add(Me.Rb_ExistingWorkbook)
        Me.Grb_SelectLocation.Controls.Add(Me.Rb_NewWorkbook)
        Me.Grb_SelectLocation.Location = New System.Drawing.Point(6, 8)
        Me.Grb_SelectLocation.Name = "Grb_SelectLocation"
        Me.Grb_SelectLocation.Size = New System.Drawing.Size(408, 136)
        Me.Grb_SelectLocation.TabIndex = 56
        Me.Grb_SelectLocation.TabStop = False
        Me.Grb_SelectLocation.Text = "Save Location :"
        '
        'Btn_SelectPath
        '
        Me.Btn_SelectPath.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_SelectPath.Location = New System.Drawing.Point(317, 90)
        Me.Btn_SelectPath.Name = "Btn_SelectPath"
        Me.Btn_SelectPath.Size = New System.Drawing.Size(71, 21)
        Me.Btn_SelectPath.TabIndex = 25
        Me.Btn_SelectPath.Text = "Select path"
        Me.Btn_SelectPath.UseVisualStyleBackColor = True
        '
        'Txt_ExistingLocation
        '
        Me.Txt_ExistingLocation.Enabled = False
        Me.Txt_ExistingLocation.Location = New System.Drawing.Point(49, 64)
        Me.Txt_ExistingLocation.Name = "Txt_ExistingLocation"
        Me.Txt_ExistingLocation.Size = New System.Drawing.Size(339, 20)
        Me.Txt_ExistingLocation.TabIndex = 24
        '
        'Rb_ExistingWorkbook
        '
        Me.Rb_ExistingWorkbook.AutoSize = True
        Me.Rb_ExistingWorkbook.Checked = True
        Me.Rb_ExistingWorkbook.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Rb_ExistingWorkbook.Location = New System.Drawing.Point(24, 30)
        Me.Rb_ExistingWorkbook.Name = "Rb_ExistingWorkbook"
        Me.Rb_ExistingWorkbook.Size = New System.Drawing.Size(103, 17)
        Me.Rb_ExistingWorkbook.TabIndex = 8
        Me.Rb_ExistingWorkbook.TabStop = True
        Me.Rb_ExistingWorkbook.Text = "Default Location"
        Me.Rb_ExistingWorkbook.UseVisualStyleBackColor = True
        '
        'Rb_NewWorkbook
        '
        Me.Rb_NewWorkbook.AutoSize = True
        Me.Rb_NewWorkbook.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Rb_NewWorkbook.Location = New System.Drawing.Point(185, 30)
        Me.Rb_NewWorkbook.Name = "Rb_NewWorkbook"
        Me.Rb_NewWorkbook.Size = New System.Drawing.Size(138, 17)
        Me.Rb_NewWorkbook.TabIndex = 9
        Me.Rb_NewWorkbook.Text = "User Specified Location"
        Me.Rb_NewWorkbook.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(339, 150)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 58
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(254, 150)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 57
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Chk_OpenResultWorkBookStatus
        '
        Me.Chk_OpenResultWorkBookStatus.AutoSize = True
        Me.Chk_OpenResultWorkBookStatus.Checked = True
        Me.Chk_OpenResultWorkBookStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_OpenResultWorkBookStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_OpenResultWorkBookStatus.Location = New System.Drawing.Point(49, 113)
        Me.Chk_OpenResultWorkBookStatus.Name = "Chk_OpenResultWorkBookStatus"
        Me.Chk_OpenResultWorkBookStatus.Size = New System.Drawing.Size(137, 17)
        Me.Chk_OpenResultWorkBookStatus.TabIndex = 53
        Me.Chk_OpenResultWorkBookStatus.Text = "Open Resulting File"
        Me.Chk_OpenResultWorkBookStatus.UseVisualStyleBackColor = True
        '
        'Frm_WorkNBackground
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 181)
        Me.Controls.Add(Me.Grb_SelectLocation)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_WorkNBackground"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Workbook Save Location"
        Me.Grb_SelectLocation.ResumeLayout(False)
        Me.Grb_SelectLocation.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grb_SelectLocation As GroupBox
    Friend WithEvents Btn_SelectPath As Button
    Friend WithEvents Txt_ExistingLocation As TextBox
    Friend WithEvents Rb_ExistingWorkbook As RadioButton
    Friend WithEvents Rb_NewWorkbook As RadioButton
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents Chk_OpenResultWorkBookStatus As CheckBox
End Class
