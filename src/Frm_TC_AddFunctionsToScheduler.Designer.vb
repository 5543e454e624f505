<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TC_AddFunctionsToScheduler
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TC_AddFunctionsToScheduler))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GrpBoxAnalysisClassifyAccumulateDummy = New System.Windows.Forms.GroupBox()
        Me.Chk_OpenResultWorkBookStatus = New System.Windows.Forms.CheckBox()
        Me.Btn_Delete = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Chk_EnterpriseInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_FileInfo = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Rb_Existing = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgv_Temp_TableFlds = New System.Windows.Forms.DataGridView()
        Me.btn_OpenFunction = New System.Windows.Forms.Button()
        Me.lv_Select_TempFunctions = New System.Windows.Forms.CheckedListBox()
        Me.lblAvailablefields = New System.Windows.Forms.Label()
        Me.Grp_Default = New System.Windows.Forms.GroupBox()
        Me.Txt_NewTempName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Grp_Existing = New System.Windows.Forms.GroupBox()
        Me.Txt_ExistingLocation = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Txt_FileName = New System.Windows.Forms.TextBox()
        Me.Btn_Selectpath = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GrpBoxAnalysisClassifyAccumulateDummy.SuspendLayout()
        CType(Me.dgv_Temp_TableFlds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_Default.SuspendLayout()
        Me.Grp_Existing.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(844, 531)
        Me.TableLayoutPanel1.TabIndex = 20
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Cancel, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdRun, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 486)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 42.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(838, 42)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(3, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(74, 36)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Cancel.Location = New System.Drawing.Point(761, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(74, 36)
        Me.Cancel.TabIndex = 8
        Me.Cancel.Text = "&Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'cmdRun
        '
        Me.cmdRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdRun.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdRun.Location = New System.Drawing.Point(681, 3)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(74, 36)
        Me.cmdRun.TabIndex = 6
        Me.cmdRun.Text = "&OK"
        Me.cmdRun.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1.0!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(838, 477)
        Me.TabControl1.TabIndex = 1
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GrpBoxAnalysisClassifyAccumulateDummy)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(830, 446)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'GrpBoxAnalysisClassifyAccumulateDummy
        '
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_OpenResultWorkBookStatus)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Btn_Delete)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label6)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_EnterpriseInfo)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_IndexSheet)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_FileInfo)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_Existing)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_Default)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.dgv_Temp_TableFlds)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.btn_OpenFunction)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.lv_Select_TempFunctions)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.lblAvailablefields)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Grp_Default)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Grp_Existing)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Location = New System.Drawing.Point(3, 3)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Name = "GrpBoxAnalysisClassifyAccumulateDummy"
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Size = New System.Drawing.Size(824, 440)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabIndex = 2
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabStop = False
        '
        'Chk_OpenResultWorkBookStatus
        '
        Me.Chk_OpenResultWorkBookStatus.AutoSize = True
        Me.Chk_OpenResultWorkBookStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_OpenResultWorkBookStatus.Location = New System.Drawing.Point(316, 416)
        Me.Chk_OpenResultWorkBookStatus.Name = "Chk_OpenResultWorkBookStatus"
        Me.Chk_OpenResultWorkBookStatus.Size = New System.Drawing.Size(137, 17)
        Me.Chk_OpenResultWorkBookStatus.TabIndex = 52
        Me.Chk_OpenResultWorkBookStatus.Text = "Open Resulting File"
        Me.Chk_OpenResultWorkBookStatus.UseVisualStyleBackColor = True
        '
        'Btn_Delete
        '
        Me.Btn_Delete.Location = New System.Drawing.Point(721, 283)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Delete.TabIndex = 43
        Me.Btn_Delete.Text = "Remove"
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 306)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "Include :"
        '
        'Chk_EnterpriseInfo
        '
        Me.Chk_EnterpriseInfo.AutoSize = True
        Me.Chk_EnterpriseInfo.Location = New System.Drawing.Point(60, 350)
        Me.Chk_EnterpriseInfo.Name = "Chk_EnterpriseInfo"
        Me.Chk_EnterpriseInfo.Size = New System.Drawing.Size(93, 17)
        Me.Chk_EnterpriseInfo.TabIndex = 41
        Me.Chk_EnterpriseInfo.Text = "Enterprise info"
        Me.Chk_EnterpriseInfo.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(60, 373)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 40
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_FileInfo
        '
        Me.Chk_FileInfo.AutoSize = True
        Me.Chk_FileInfo.Location = New System.Drawing.Point(60, 327)
        Me.Chk_FileInfo.Name = "Chk_FileInfo"
        Me.Chk_FileInfo.Size = New System.Drawing.Size(63, 17)
        Me.Chk_FileInfo.TabIndex = 39
        Me.Chk_FileInfo.Text = "File Info"
        Me.Chk_FileInfo.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(313, 392)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(348, 13)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "* Default Save Location : C:\ProgramData\WINCER\T_CAAT\" & Global.System.Environment.UserName & "\Templates"
        '
        'Rb_Existing
        '
        Me.Rb_Existing.AutoSize = True
        Me.Rb_Existing.Location = New System.Drawing.Point(456, 287)
        Me.Rb_Existing.Name = "Rb_Existing"
        Me.Rb_Existing.Size = New System.Drawing.Size(132, 17)
        Me.Rb_Existing.TabIndex = 36
        Me.Rb_Existing.Text = "Custom Save Location"
        Me.Rb_Existing.UseVisualStyleBackColor = True
        '
        'Rb_Default
        '
        Me.Rb_Default.AutoSize = True
        Me.Rb_Default.Checked = True
        Me.Rb_Default.Location = New System.Drawing.Point(316, 287)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(131, 17)
        Me.Rb_Default.TabIndex = 35
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default Save Location"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(270, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Function Log :"
        '
        'dgv_Temp_TableFlds
        '
        Me.dgv_Temp_TableFlds.AllowUserToAddRows = False
        Me.dgv_Temp_TableFlds.AllowUserToDeleteRows = False
        Me.dgv_Temp_TableFlds.AllowUserToOrderColumns = True
        Me.dgv_Temp_TableFlds.AllowUserToResizeColumns = False
        Me.dgv_Temp_TableFlds.AllowUserToResizeRows = False
        Me.dgv_Temp_TableFlds.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Temp_TableFlds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Temp_TableFlds.Location = New System.Drawing.Point(273, 38)
        Me.dgv_Temp_TableFlds.Name = "dgv_Temp_TableFlds"
        Me.dgv_Temp_TableFlds.ReadOnly = True
        Me.dgv_Temp_TableFlds.Size = New System.Drawing.Size(523, 242)
        Me.dgv_Temp_TableFlds.TabIndex = 19
        '
        'btn_OpenFunction
        '
        Me.btn_OpenFunction.Location = New System.Drawing.Point(15, 246)
        Me.btn_OpenFunction.Name = "btn_OpenFunction"
        Me.btn_OpenFunction.Size = New System.Drawing.Size(242, 34)
        Me.btn_OpenFunction.TabIndex = 18
        Me.btn_OpenFunction.Text = "Select Field(s) Name"
        Me.btn_OpenFunction.UseVisualStyleBackColor = True
        '
        'lv_Select_TempFunctions
        '
        Me.lv_Select_TempFunctions.CheckOnClick = True
        Me.lv_Select_TempFunctions.FormattingEnabled = True
        Me.lv_Select_TempFunctions.Location = New System.Drawing.Point(15, 38)
        Me.lv_Select_TempFunctions.Name = "lv_Select_TempFunctions"
        Me.lv_Select_TempFunctions.Size = New System.Drawing.Size(242, 199)
        Me.lv_Select_TempFunctions.TabIndex = 17
        '
        'lblAvailablefields
        '
        Me.lblAvailablefields.AutoSize = True
        Me.lblAvailablefields.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAvailablefields.Location = New System.Drawing.Point(18, 16)
        Me.lblAvailablefields.Name = "lblAvailablefields"
        Me.lblAvailablefields.Size = New System.Drawing.Size(118, 13)
        Me.lblAvailablefields.TabIndex = 16
        Me.lblAvailablefields.Text = "Select Function Name :"
        '
        'Grp_Default
        '
        Me.Grp_Default.Controls.Add(Me.Txt_NewTempName)
        Me.Grp_Default.Controls.Add(Me.Label2)
        Me.Grp_Default.Location = New System.Drawing.Point(316, 307)
        Me.Grp_Default.Name = "Grp_Default"
        Me.Grp_Default.Size = New System.Drawing.Size(475, 75)
        Me.Grp_Default.TabIndex = 33
        Me.Grp_Default.TabStop = False
        '
        'Txt_NewTempName
        '
        Me.Txt_NewTempName.Location = New System.Drawing.Point(123, 24)
        Me.Txt_NewTempName.Multiline = True
        Me.Txt_NewTempName.Name = "Txt_NewTempName"
        Me.Txt_NewTempName.Size = New System.Drawing.Size(281, 20)
        Me.Txt_NewTempName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Template Name :"
        '
        'Grp_Existing
        '
        Me.Grp_Existing.Controls.Add(Me.Txt_ExistingLocation)
        Me.Grp_Existing.Controls.Add(Me.Label3)
        Me.Grp_Existing.Controls.Add(Me.Txt_FileName)
        Me.Grp_Existing.Controls.Add(Me.Btn_Selectpath)
        Me.Grp_Existing.Location = New System.Drawing.Point(316, 306)
        Me.Grp_Existing.Name = "Grp_Existing"
        Me.Grp_Existing.Size = New System.Drawing.Size(475, 75)
        Me.Grp_Existing.TabIndex = 34
        Me.Grp_Existing.TabStop = False
        '
        'Txt_ExistingLocation
        '
        Me.Txt_ExistingLocation.Location = New System.Drawing.Point(16, 12)
        Me.Txt_ExistingLocation.Name = "Txt_ExistingLocation"
        Me.Txt_ExistingLocation.Size = New System.Drawing.Size(338, 20)
        Me.Txt_ExistingLocation.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Template Name :"
        '
        'Txt_FileName
        '
        Me.Txt_FileName.Location = New System.Drawing.Point(112, 49)
        Me.Txt_FileName.Name = "Txt_FileName"
        Me.Txt_FileName.Size = New System.Drawing.Size(242, 20)
        Me.Txt_FileName.TabIndex = 2
        '
        'Btn_Selectpath
        '
        Me.Btn_Selectpath.Location = New System.Drawing.Point(361, 12)
        Me.Btn_Selectpath.Name = "Btn_Selectpath"
        Me.Btn_Selectpath.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Selectpath.TabIndex = 1
        Me.Btn_Selectpath.Text = "Select Path"
        Me.Btn_Selectpath.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_TC_AddFunctionsToScheduler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(844, 531)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TC_AddFunctionsToScheduler"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Functions To Schedule"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.PerformLayout()
        CType(Me.dgv_Temp_TableFlds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_Default.ResumeLayout(False)
        Me.Grp_Default.PerformLayout()
        Me.Grp_Existing.ResumeLayout(False)
        Me.Grp_Existing.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents GrpBoxAnalysisClassifyAccumulateDummy As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_OpenResultWorkBookStatus As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Delete As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Chk_EnterpriseInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_FileInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Rb_Existing As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Default As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgv_Temp_TableFlds As System.Windows.Forms.DataGridView
    Friend WithEvents btn_OpenFunction As System.Windows.Forms.Button
    Friend WithEvents lv_Select_TempFunctions As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblAvailablefields As System.Windows.Forms.Label
    Friend WithEvents Grp_Default As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_NewTempName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Grp_Existing As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_ExistingLocation As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_FileName As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Selectpath As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
