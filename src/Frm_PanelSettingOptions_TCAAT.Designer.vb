<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_PanelSettingOptions_TCAAT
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_PanelSettingOptions_TCAAT))
        Me.IconsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Btn_UnZip = New System.Windows.Forms.Button()
        Me.Rb_NormalMenu = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StateImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Group_NormalMenu = New System.Windows.Forms.GroupBox()
        Me.Chk_TC_DataConversionTools = New System.Windows.Forms.CheckBox()
        Me.Chk_TC_ImportToTally = New System.Windows.Forms.CheckBox()
        Me.Chk_TC_ExportFromTally = New System.Windows.Forms.CheckBox()
        Me.Chk_Analyse = New System.Windows.Forms.CheckBox()
        Me.Chk_Reports = New System.Windows.Forms.CheckBox()
        Me.Chk_GST = New System.Windows.Forms.CheckBox()
        Me.Chk_Payroll = New System.Windows.Forms.CheckBox()
        Me.Chk_CostCentre = New System.Windows.Forms.CheckBox()
        Me.Chk_Inventory = New System.Windows.Forms.CheckBox()
        Me.Chk_Accounting = New System.Windows.Forms.CheckBox()
        Me.Chk_Profile = New System.Windows.Forms.CheckBox()
        Me.Chk_Documents = New System.Windows.Forms.CheckBox()
        Me.Chk_Configure = New System.Windows.Forms.CheckBox()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Group_NormalMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'IconsImageList
        '
        Me.IconsImageList.ImageStream = CType(resources.GetObject("IconsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconsImageList.Images.SetKeyName(0, "")
        Me.IconsImageList.Images.SetKeyName(1, "")
        Me.IconsImageList.Images.SetKeyName(2, "")
        '
        'Btn_UnZip
        '
        Me.Btn_UnZip.Location = New System.Drawing.Point(95, 238)
        Me.Btn_UnZip.Name = "Btn_UnZip"
        Me.Btn_UnZip.Size = New System.Drawing.Size(75, 34)
        Me.Btn_UnZip.TabIndex = 23
        Me.Btn_UnZip.Text = "UnZip"
        Me.Btn_UnZip.UseVisualStyleBackColor = True
        Me.Btn_UnZip.Visible = False
        '
        'Rb_NormalMenu
        '
        Me.Rb_NormalMenu.AutoSize = True
        Me.Rb_NormalMenu.Checked = True
        Me.Rb_NormalMenu.Location = New System.Drawing.Point(57, 40)
        Me.Rb_NormalMenu.Name = "Rb_NormalMenu"
        Me.Rb_NormalMenu.Size = New System.Drawing.Size(88, 17)
        Me.Rb_NormalMenu.TabIndex = 21
        Me.Rb_NormalMenu.TabStop = True
        Me.Rb_NormalMenu.Text = "Normal Menu"
        Me.Rb_NormalMenu.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Menu Options:"
        '
        'StateImageList
        '
        Me.StateImageList.ImageStream = CType(resources.GetObject("StateImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.StateImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.StateImageList.Images.SetKeyName(0, "")
        Me.StateImageList.Images.SetKeyName(1, "")
        Me.StateImageList.Images.SetKeyName(2, "")
        Me.StateImageList.Images.SetKeyName(3, "")
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(347, 238)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 34)
        Me.Btn_Cancel.TabIndex = 18
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(14, 238)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 34)
        Me.Btn_Help.TabIndex = 16
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Group_NormalMenu
        '
        Me.Group_NormalMenu.Controls.Add(Me.Chk_TC_DataConversionTools)
        Me.Group_NormalMenu.Controls.Add(Me.Chk_TC_ImportToTally)
        Me.Group_NormalMenu.Controls.Add(Me.Chk_TC_ExportFromTally)
        Me.Group_NormalMenu.Location = New System.Drawing.Point(14, 74)
        Me.Group_NormalMenu.Name = "Group_NormalMenu"
        Me.Group_NormalMenu.Size = New System.Drawing.Size(408, 160)
        Me.Group_NormalMenu.TabIndex = 20
        Me.Group_NormalMenu.TabStop = False
        Me.Group_NormalMenu.Text = "Select Menus To Display:"
        '
        'Chk_TC_DataConversionTools
        '
        Me.Chk_TC_DataConversionTools.AutoSize = True
        Me.Chk_TC_DataConversionTools.Checked = True
        Me.Chk_TC_DataConversionTools.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_TC_DataConversionTools.Location = New System.Drawing.Point(104, 97)
        Me.Chk_TC_DataConversionTools.Name = "Chk_TC_DataConversionTools"
        Me.Chk_TC_DataConversionTools.Size = New System.Drawing.Size(129, 17)
        Me.Chk_TC_DataConversionTools.TabIndex = 2
        Me.Chk_TC_DataConversionTools.Text = "Data Conversion Tool"
        Me.Chk_TC_DataConversionTools.UseVisualStyleBackColor = True
        '
        'Chk_TC_ImportToTally
        '
        Me.Chk_TC_ImportToTally.AutoSize = True
        Me.Chk_TC_ImportToTally.Checked = True
        Me.Chk_TC_ImportToTally.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_TC_ImportToTally.Location = New System.Drawing.Point(104, 65)
        Me.Chk_TC_ImportToTally.Name = "Chk_TC_ImportToTally"
        Me.Chk_TC_ImportToTally.Size = New System.Drawing.Size(96, 17)
        Me.Chk_TC_ImportToTally.TabIndex = 1
        Me.Chk_TC_ImportToTally.Text = "Import To Tally"
        Me.Chk_TC_ImportToTally.UseVisualStyleBackColor = True
        '
        'Chk_TC_ExportFromTally
        '
        Me.Chk_TC_ExportFromTally.AutoSize = True
        Me.Chk_TC_ExportFromTally.Checked = True
        Me.Chk_TC_ExportFromTally.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_TC_ExportFromTally.Location = New System.Drawing.Point(104, 33)
        Me.Chk_TC_ExportFromTally.Name = "Chk_TC_ExportFromTally"
        Me.Chk_TC_ExportFromTally.Size = New System.Drawing.Size(107, 17)
        Me.Chk_TC_ExportFromTally.TabIndex = 0
        Me.Chk_TC_ExportFromTally.Text = "Export From Tally"
        Me.Chk_TC_ExportFromTally.UseVisualStyleBackColor = True
        '
        'Chk_Analyse
        '
        Me.Chk_Analyse.AutoSize = True
        Me.Chk_Analyse.Location = New System.Drawing.Point(347, 7)
        Me.Chk_Analyse.Name = "Chk_Analyse"
        Me.Chk_Analyse.Size = New System.Drawing.Size(63, 17)
        Me.Chk_Analyse.TabIndex = 16
        Me.Chk_Analyse.Text = "Analyse"
        Me.Chk_Analyse.UseVisualStyleBackColor = True
        Me.Chk_Analyse.Visible = False
        '
        'Chk_Reports
        '
        Me.Chk_Reports.AutoSize = True
        Me.Chk_Reports.Location = New System.Drawing.Point(258, 55)
        Me.Chk_Reports.Name = "Chk_Reports"
        Me.Chk_Reports.Size = New System.Drawing.Size(63, 17)
        Me.Chk_Reports.TabIndex = 15
        Me.Chk_Reports.Text = "Reports"
        Me.Chk_Reports.UseVisualStyleBackColor = True
        Me.Chk_Reports.Visible = False
        '
        'Chk_GST
        '
        Me.Chk_GST.AutoSize = True
        Me.Chk_GST.Location = New System.Drawing.Point(347, 23)
        Me.Chk_GST.Name = "Chk_GST"
        Me.Chk_GST.Size = New System.Drawing.Size(48, 17)
        Me.Chk_GST.TabIndex = 14
        Me.Chk_GST.Text = "GST"
        Me.Chk_GST.UseVisualStyleBackColor = True
        Me.Chk_GST.Visible = False
        '
        'Chk_Payroll
        '
        Me.Chk_Payroll.AutoSize = True
        Me.Chk_Payroll.Location = New System.Drawing.Point(258, 39)
        Me.Chk_Payroll.Name = "Chk_Payroll"
        Me.Chk_Payroll.Size = New System.Drawing.Size(57, 17)
        Me.Chk_Payroll.TabIndex = 13
        Me.Chk_Payroll.Text = "Payroll"
        Me.Chk_Payroll.UseVisualStyleBackColor = True
        Me.Chk_Payroll.Visible = False
        '
        'Chk_CostCentre
        '
        Me.Chk_CostCentre.AutoSize = True
        Me.Chk_CostCentre.Location = New System.Drawing.Point(258, 23)
        Me.Chk_CostCentre.Name = "Chk_CostCentre"
        Me.Chk_CostCentre.Size = New System.Drawing.Size(81, 17)
        Me.Chk_CostCentre.TabIndex = 12
        Me.Chk_CostCentre.Text = "Cost Centre"
        Me.Chk_CostCentre.UseVisualStyleBackColor = True
        Me.Chk_CostCentre.Visible = False
        '
        'Chk_Inventory
        '
        Me.Chk_Inventory.AutoSize = True
        Me.Chk_Inventory.Location = New System.Drawing.Point(258, 7)
        Me.Chk_Inventory.Name = "Chk_Inventory"
        Me.Chk_Inventory.Size = New System.Drawing.Size(70, 17)
        Me.Chk_Inventory.TabIndex = 11
        Me.Chk_Inventory.Text = "Inventory"
        Me.Chk_Inventory.UseVisualStyleBackColor = True
        Me.Chk_Inventory.Visible = False
        '
        'Chk_Accounting
        '
        Me.Chk_Accounting.AutoSize = True
        Me.Chk_Accounting.Location = New System.Drawing.Point(172, 55)
        Me.Chk_Accounting.Name = "Chk_Accounting"
        Me.Chk_Accounting.Size = New System.Drawing.Size(80, 17)
        Me.Chk_Accounting.TabIndex = 10
        Me.Chk_Accounting.Text = "Accounting"
        Me.Chk_Accounting.UseVisualStyleBackColor = True
        Me.Chk_Accounting.Visible = False
        '
        'Chk_Profile
        '
        Me.Chk_Profile.AutoSize = True
        Me.Chk_Profile.Location = New System.Drawing.Point(172, 39)
        Me.Chk_Profile.Name = "Chk_Profile"
        Me.Chk_Profile.Size = New System.Drawing.Size(55, 17)
        Me.Chk_Profile.TabIndex = 9
        Me.Chk_Profile.Text = "Profile"
        Me.Chk_Profile.UseVisualStyleBackColor = True
        Me.Chk_Profile.Visible = False
        '
        'Chk_Documents
        '
        Me.Chk_Documents.AutoSize = True
        Me.Chk_Documents.Location = New System.Drawing.Point(172, 23)
        Me.Chk_Documents.Name = "Chk_Documents"
        Me.Chk_Documents.Size = New System.Drawing.Size(80, 17)
        Me.Chk_Documents.TabIndex = 8
        Me.Chk_Documents.Text = "Documents"
        Me.Chk_Documents.UseVisualStyleBackColor = True
        Me.Chk_Documents.Visible = False
        '
        'Chk_Configure
        '
        Me.Chk_Configure.AutoSize = True
        Me.Chk_Configure.Location = New System.Drawing.Point(172, 7)
        Me.Chk_Configure.Name = "Chk_Configure"
        Me.Chk_Configure.Size = New System.Drawing.Size(71, 17)
        Me.Chk_Configure.TabIndex = 7
        Me.Chk_Configure.Text = "Configure"
        Me.Chk_Configure.UseVisualStyleBackColor = True
        Me.Chk_Configure.Visible = False
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(266, 238)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 34)
        Me.Btn_OK.TabIndex = 17
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Frm_PanelSettingOptions_TCAAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 276)
        Me.Controls.Add(Me.Chk_GST)
        Me.Controls.Add(Me.Chk_Analyse)
        Me.Controls.Add(Me.Btn_UnZip)
        Me.Controls.Add(Me.Chk_Reports)
        Me.Controls.Add(Me.Rb_NormalMenu)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Chk_Payroll)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Chk_CostCentre)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Chk_Inventory)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Chk_Accounting)
        Me.Controls.Add(Me.Group_NormalMenu)
        Me.Controls.Add(Me.Chk_Profile)
        Me.Controls.Add(Me.Chk_Configure)
        Me.Controls.Add(Me.Chk_Documents)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_PanelSettingOptions_TCAAT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "T-CAAT Plus - Customise Panel"
        Me.Group_NormalMenu.ResumeLayout(False)
        Me.Group_NormalMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents IconsImageList As System.Windows.Forms.ImageList
    Friend WithEvents Btn_UnZip As System.Windows.Forms.Button
    Friend WithEvents Rb_NormalMenu As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StateImageList As System.Windows.Forms.ImageList
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Group_NormalMenu As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Chk_Configure As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Profile As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Documents As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_GST As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Payroll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CostCentre As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Inventory As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Accounting As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Analyse As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Reports As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TC_DataConversionTools As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TC_ImportToTally As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TC_ExportFromTally As System.Windows.Forms.CheckBox
End Class
