' Designer-built dialog that walks the user through four labelled steps: a task (import, alter,
' delete ledgers or stock items, or change their parent or stock group), a function (Accounting or
' Inventories), modules plus an Attendance add-on, then Sample Data or Ready to Fill templates.
' InitializeComponent creates every control and nests each step's options in its own group box, so
' the radio buttons within a box form one exclusive choice. Import, Accounting and Sample Data
' start checked.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    Dim selectedModules As New List(Of String)()
    Dim emptyTemp As Boolean = False
    ''' <summary>
    ''' Starts False even though rb_SampleData starts checked, so it does not mirror that radio
    ''' button until code sets it.
    ''' </summary>
    Dim SampleData As Boolean = False
    Dim lSecurity As Long
    Dim selectedPath As String = Nothing

    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never assigns components, so it can be Nothing here.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Called in Finally so the base form is still released even if disposing the component
            ' container throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SelectIntegrated))
        Me.chk_CostCentres = New System.Windows.Forms.CheckBox()
        Me.chk_BillWise = New System.Windows.Forms.CheckBox()
        Me.btn_OpenTemplates = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.Grp_Modules = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rb_Accounting = New System.Windows.Forms.RadioButton()
        Me.rb_Inventories = New System.Windows.Forms.RadioButton()
        Me.Grp_Function = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grp_Templates = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rb_ReadyToFill = New System.Windows.Forms.RadioButton()
        Me.rb_SampleData = New System.Windows.Forms.RadioButton()
        Me.btn_DownloadTemplates = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.Grp_AdditionlModules = New System.Windows.Forms.GroupBox()
        Me.chk_Attendance = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Rb_AlterStockGrp4StockItems = New System.Windows.Forms.RadioButton()
        Me.Rb_DeleteStockItems = New System.Windows.Forms.RadioButton()
        Me.Rb_ParentsOfLedgers = New System.Windows.Forms.RadioButton()
        Me.Rb_DeleteLedgers = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rb_Import = New System.Windows.Forms.RadioButton()
        Me.rb_Update = New System.Windows.Forms.RadioButton()
        Me.btn_QuickTip = New System.Windows.Forms.Button()
        Me.Grp_Modules.SuspendLayout()
        Me.Grp_Function.SuspendLayout()
        Me.grp_Templates.SuspendLayout()
        Me.Grp_AdditionlModules.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'chk_CostCentres
        '
        Me.chk_CostCentres.AutoSize = True
        Me.chk_CostCentres.Location = New System.Drawing.Point(108, 26)
        Me.chk_CostCentres.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_CostCentres.Name = "chk_CostCentres"
        Me.chk_CostCentres.Size = New System.Drawing.Size(105, 20)
        Me.chk_CostCentres.TabIndex = 2
        Me.chk_CostCentres.Text = "Cost Centres"
        Me.chk_CostCentres.UseVisualStyleBackColor = True
        '
        'chk_BillWise
        '
        Me.chk_BillWise.AutoSize = True
        Me.chk_BillWise.Location = New System.Drawing.Point(297, 26)
        Me.chk_BillWise.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_BillWise.Name = "chk_BillWise"
        Me.chk_BillWise.Size = New System.Drawing.Size(82, 20)
        Me.chk_BillWise.TabIndex = 3
        Me.chk_BillWise.Text = "Bill-Wise"
        Me.chk_BillWise.UseVisualStyleBackColor = True
        '
        'btn_OpenTemplates
        '
        Me.btn_OpenTemplates.Location = New System.Drawing.Point(385, 399)
        Me.btn_OpenTemplates.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_OpenTemplates.Name = "btn_OpenTemplates"
        Me.btn_OpenTemplates.Size = New System.Drawing.Size(88, 41)
        Me.btn_OpenTemplates.TabIndex = 4
        Me.btn_OpenTemplates.Text = "Open"
        Me.btn_OpenTemplates.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(481, 399)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(83, 41)
        Me.btn_Cancel.TabIndex = 5
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Grp_Modules
        '
        Me.Grp_Modules.Controls.Add(Me.Label2)
        Me.Grp_Modules.Controls.Add(Me.chk_CostCentres)
        Me.Grp_Modules.Controls.Add(Me.chk_BillWise)
        Me.Grp_Modules.Location = New System.Drawing.Point(11, 204)
        Me.Grp_Modules.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Modules.Name = "Grp_Modules"
        Me.Grp_Modules.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Modules.Size = New System.Drawing.Size(553, 62)
        Me.Grp_Modules.TabIndex = 6
        Me.Grp_Modules.TabStop = False
        Me.Grp_Modules.Text = "Select Modules :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(11, 27)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "STEP 3:"
        '
        'rb_Accounting
        '
        Me.rb_Accounting.AutoSize = True
        Me.rb_Accounting.Checked = True
        Me.rb_Accounting.Location = New System.Drawing.Point(108, 28)
        Me.rb_Accounting.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Accounting.Name = "rb_Accounting"
        Me.rb_Accounting.Size = New System.Drawing.Size(94, 20)
        Me.rb_Accounting.TabIndex = 7
        Me.rb_Accounting.TabStop = True
        Me.rb_Accounting.Text = "Accounting"
        Me.rb_Accounting.UseVisualStyleBackColor = True
        '
        'rb_Inventories
        '
        Me.rb_Inventories.AutoSize = True
        Me.rb_Inventories.Location = New System.Drawing.Point(297, 28)
        Me.rb_Inventories.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Inventories.Name = "rb_Inventories"
        Me.rb_Inventories.Size = New System.Drawing.Size(93, 20)
        Me.rb_Inventories.TabIndex = 8
        Me.rb_Inventories.TabStop = True
        Me.rb_Inventories.Text = "Inventories"
        Me.rb_Inventories.UseVisualStyleBackColor = True
        '
        'Grp_Function
        '
        Me.Grp_Function.Controls.Add(Me.Label1)
        Me.Grp_Function.Controls.Add(Me.rb_Accounting)
        Me.Grp_Function.Controls.Add(Me.rb_Inventories)
        Me.Grp_Function.Location = New System.Drawing.Point(11, 132)
        Me.Grp_Function.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Function.Name = "Grp_Function"
        Me.Grp_Function.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Function.Size = New System.Drawing.Size(553, 62)
        Me.Grp_Function.TabIndex = 9
        Me.Grp_Function.TabStop = False
        Me.Grp_Function.Text = "Select Function :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(11, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "STEP 2:"
        '
        'grp_Templates
        '
        Me.grp_Templates.Controls.Add(Me.Label3)
        Me.grp_Templates.Controls.Add(Me.rb_ReadyToFill)
        Me.grp_Templates.Controls.Add(Me.rb_SampleData)
        Me.grp_Templates.Location = New System.Drawing.Point(11, 331)
        Me.grp_Templates.Margin = New System.Windows.Forms.Padding(4)
        Me.grp_Templates.Name = "grp_Templates"
        Me.grp_Templates.Padding = New System.Windows.Forms.Padding(4)
        Me.grp_Templates.Size = New System.Drawing.Size(553, 62)
        Me.grp_Templates.TabIndex = 10
        Me.grp_Templates.TabStop = False
        Me.grp_Templates.Text = "Templates :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(11, 28)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "STEP 4:"
        '
        'rb_ReadyToFill
        '
        Me.rb_ReadyToFill.AutoSize = True
        Me.rb_ReadyToFill.Location = New System.Drawing.Point(297, 26)
        Me.rb_ReadyToFill.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_ReadyToFill.Name = "rb_ReadyToFill"
        Me.rb_ReadyToFill.Size = New System.Drawing.Size(103, 20)
        Me.rb_ReadyToFill.TabIndex = 5
        Me.rb_ReadyToFill.TabStop = True
        Me.rb_ReadyToFill.Text = "Ready to Fill"
        Me.rb_ReadyToFill.UseVisualStyleBackColor = True
        '
        'rb_SampleData
        '
        Me.rb_SampleData.AutoSize = True
        Me.rb_SampleData.Checked = True
        Me.rb_SampleData.Location = New System.Drawing.Point(108, 26)
        Me.rb_SampleData.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_SampleData.Name = "rb_SampleData"
        Me.rb_SampleData.Size = New System.Drawing.Size(107, 20)
        Me.rb_SampleData.TabIndex = 4
        Me.rb_SampleData.TabStop = True
        Me.rb_SampleData.Text = "Sample Data"
        Me.rb_SampleData.UseVisualStyleBackColor = True
        '
        'btn_DownloadTemplates
        '
        Me.btn_DownloadTemplates.Location = New System.Drawing.Point(280, 399)
        Me.btn_DownloadTemplates.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_DownloadTemplates.Name = "btn_DownloadTemplates"
        Me.btn_DownloadTemplates.Size = New System.Drawing.Size(97, 41)
        Me.btn_DownloadTemplates.TabIndex = 11
        Me.btn_DownloadTemplates.Text = "Download"
        Me.btn_DownloadTemplates.UseVisualStyleBackColor = True
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(11, 399)
        Me.btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(92, 41)
        Me.btn_Help.TabIndex = 4
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'Grp_AdditionlModules
        '
        Me.Grp_AdditionlModules.Controls.Add(Me.chk_Attendance)
        Me.Grp_AdditionlModules.Location = New System.Drawing.Point(11, 277)
        Me.Grp_AdditionlModules.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_AdditionlModules.Name = "Grp_AdditionlModules"
        Me.Grp_AdditionlModules.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_AdditionlModules.Size = New System.Drawing.Size(553, 43)
        Me.Grp_AdditionlModules.TabIndex = 12
        Me.Grp_AdditionlModules.TabStop = False
        Me.Grp_AdditionlModules.Text = "Additional Modules :"
        '
        'chk_Attendance
        '
        Me.chk_Attendance.AutoSize = True
        Me.chk_Attendance.Location = New System.Drawing.Point(221, 15)
        Me.chk_Attendance.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_Attendance.Name = "chk_Attendance"
        Me.chk_Attendance.Size = New System.Drawing.Size(97, 20)
        Me.chk_Attendance.TabIndex = 0
        Me.chk_Attendance.Text = "Attendance"
        Me.chk_Attendance.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Rb_AlterStockGrp4StockItems)
        Me.GroupBox5.Controls.Add(Me.Rb_DeleteStockItems)
        Me.GroupBox5.Controls.Add(Me.Rb_ParentsOfLedgers)
        Me.GroupBox5.Controls.Add(Me.Rb_DeleteLedgers)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.rb_Import)
        Me.GroupBox5.Controls.Add(Me.rb_Update)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 10)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(553, 111)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select Task :"
        '
        'Rb_AlterStockGrp4StockItems
        '
        Me.Rb_AlterStockGrp4StockItems.AutoSize = True
        Me.Rb_AlterStockGrp4StockItems.Location = New System.Drawing.Point(297, 78)
        Me.Rb_AlterStockGrp4StockItems.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_AlterStockGrp4StockItems.Name = "Rb_AlterStockGrp4StockItems"
        Me.Rb_AlterStockGrp4StockItems.Size = New System.Drawing.Size(216, 20)
        Me.Rb_AlterStockGrp4StockItems.TabIndex = 11
        Me.Rb_AlterStockGrp4StockItems.TabStop = True
        Me.Rb_AlterStockGrp4StockItems.Text = "Alter StockGroup for StockItems"
        Me.Rb_AlterStockGrp4StockItems.UseVisualStyleBackColor = True
        '
        'Rb_DeleteStockItems
        '
        Me.Rb_DeleteStockItems.AutoSize = True
        Me.Rb_DeleteStockItems.Location = New System.Drawing.Point(108, 78)
        Me.Rb_DeleteStockItems.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_DeleteStockItems.Name = "Rb_DeleteStockItems"
        Me.Rb_DeleteStockItems.Size = New System.Drawing.Size(137, 20)
        Me.Rb_DeleteStockItems.TabIndex = 10
        Me.Rb_DeleteStockItems.TabStop = True
        Me.Rb_DeleteStockItems.Text = "Delete StockItems"
        Me.Rb_DeleteStockItems.UseVisualStyleBackColor = True
        '
        'Rb_ParentsOfLedgers
        '
        Me.Rb_ParentsOfLedgers.AutoSize = True
        Me.Rb_ParentsOfLedgers.Location = New System.Drawing.Point(297, 50)
        Me.Rb_ParentsOfLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_ParentsOfLedgers.Name = "Rb_ParentsOfLedgers"
        Me.Rb_ParentsOfLedgers.Size = New System.Drawing.Size(168, 20)
        Me.Rb_ParentsOfLedgers.TabIndex = 9
        Me.Rb_ParentsOfLedgers.TabStop = True
        Me.Rb_ParentsOfLedgers.Text = "Alter Parent for Ledgers"
        Me.Rb_ParentsOfLedgers.UseVisualStyleBackColor = True
        '
        'Rb_DeleteLedgers
        '
        Me.Rb_DeleteLedgers.AutoSize = True
        Me.Rb_DeleteLedgers.Location = New System.Drawing.Point(108, 50)
        Me.Rb_DeleteLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_DeleteLedgers.Name = "Rb_DeleteLedgers"
        Me.Rb_DeleteLedgers.Size = New System.Drawing.Size(121, 20)
        Me.Rb_DeleteLedgers.TabIndex = 9
        Me.Rb_DeleteLedgers.TabStop = True
        Me.Rb_DeleteLedgers.Text = "Delete Ledgers"
        Me.Rb_DeleteLedgers.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(11, 28)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "STEP 1:"
        '
        'rb_Import
        '
        Me.rb_Import.AutoSize = True
        Me.rb_Import.Checked = True
        Me.rb_Import.Location = New System.Drawing.Point(108, 23)
        Me.rb_Import.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Import.Name = "rb_Import"
        Me.rb_Import.Size = New System.Drawing.Size(65, 20)
        Me.rb_Import.TabIndex = 7
        Me.rb_Import.TabStop = True
        Me.rb_Import.Text = "Import"
        Me.rb_Import.UseVisualStyleBackColor = True
        '
        'rb_Update
        '
        Me.rb_Update.AutoSize = True
        Me.rb_Update.Location = New System.Drawing.Point(297, 23)
        Me.rb_Update.Margin = New System.Windows.Forms.Padding(4)
        Me.rb_Update.Name = "rb_Update"
        Me.rb_Update.Size = New System.Drawing.Size(55, 20)
        Me.rb_Update.TabIndex = 8
        Me.rb_Update.TabStop = True
        Me.rb_Update.Text = "Alter"
        Me.rb_Update.UseVisualStyleBackColor = True
        '
        'btn_QuickTip
        '
        Me.btn_QuickTip.Location = New System.Drawing.Point(111, 399)
        Me.btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_QuickTip.Name = "btn_QuickTip"
        Me.btn_QuickTip.Size = New System.Drawing.Size(107, 41)
        Me.btn_QuickTip.TabIndex = 14
        Me.btn_QuickTip.Text = "Quick Tip"
        Me.btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Frm_SelectIntegrated
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(573, 447)
        Me.Controls.Add(Me.btn_QuickTip)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.btn_DownloadTemplates)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OpenTemplates)
        Me.Controls.Add(Me.grp_Templates)
        Me.Controls.Add(Me.Grp_AdditionlModules)
        Me.Controls.Add(Me.Grp_Modules)
        Me.Controls.Add(Me.Grp_Function)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_SelectIntegrated"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Templates - Modules"
        Me.Grp_Modules.ResumeLayout(False)
        Me.Grp_Modules.PerformLayout()
        Me.Grp_Function.ResumeLayout(False)
        Me.Grp_Function.PerformLayout()
        Me.grp_Templates.ResumeLayout(False)
        Me.grp_Templates.PerformLayout()
        Me.Grp_AdditionlModules.ResumeLayout(False)
        Me.Grp_AdditionlModules.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls through Handles clauses; assigning a
    ''' new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents chk_CostCentres As System.Windows.Forms.CheckBox
    Friend WithEvents chk_BillWise As System.Windows.Forms.CheckBox
    Friend WithEvents btn_OpenTemplates As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
End Class
