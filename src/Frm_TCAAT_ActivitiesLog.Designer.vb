<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TCAAT_ActivitiesLog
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TCAAT_ActivitiesLog))
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_ClearRecords = New System.Windows.Forms.Button()
        Me.Btn_ViewInExcel = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DGVResults = New T_CAAT.CustomGrid()
        Me.FunctionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gReFirstFld_Hdr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gReSecFld_Hdr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorkbookName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorksheetName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_DeleteFiles = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DGVResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 6
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 83.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 91.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 126.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 83.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Cancel, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Help, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_ClearRecords, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_ViewInExcel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_DeleteFiles, 4, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 454)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1065, 34)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Cancel.Location = New System.Drawing.Point(985, 3)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(77, 28)
        Me.Btn_Cancel.TabIndex = 1
        Me.Btn_Cancel.Text = "Close"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Help.Location = New System.Drawing.Point(3, 3)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(77, 28)
        Me.Btn_Help.TabIndex = 2
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_ClearRecords
        '
        Me.Btn_ClearRecords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_ClearRecords.Location = New System.Drawing.Point(766, 3)
        Me.Btn_ClearRecords.Name = "Btn_ClearRecords"
        Me.Btn_ClearRecords.Size = New System.Drawing.Size(87, 28)
        Me.Btn_ClearRecords.TabIndex = 3
        Me.Btn_ClearRecords.Text = "Clear Records"
        Me.Btn_ClearRecords.UseVisualStyleBackColor = True
        '
        'Btn_ViewInExcel
        '
        Me.Btn_ViewInExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_ViewInExcel.Location = New System.Drawing.Point(675, 3)
        Me.Btn_ViewInExcel.Name = "Btn_ViewInExcel"
        Me.Btn_ViewInExcel.Size = New System.Drawing.Size(85, 28)
        Me.Btn_ViewInExcel.TabIndex = 4
        Me.Btn_ViewInExcel.Text = "View in Excel"
        Me.Btn_ViewInExcel.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(86, 3)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 28)
        Me.Btn_QuickTip.TabIndex = 5
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DGVResults, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1071, 491)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'DGVResults
        '
        Me.DGVResults.AllowUserToAddRows = False
        Me.DGVResults.AllowUserToDeleteRows = False
        Me.DGVResults.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGVResults.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DGVResults.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVResults.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGVResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVResults.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FunctionName, Me.gReFirstFld_Hdr, Me.gReSecFld_Hdr, Me.AT, Me.WorkbookName, Me.WorksheetName, Me.FilePath})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVResults.DefaultCellStyle = DataGridViewCellStyle2
        Me.DGVResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVResults.Location = New System.Drawing.Point(3, 33)
        Me.DGVResults.Name = "DGVResults"
        Me.DGVResults.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVResults.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGVResults.RowHeadersWidth = 25
        Me.DGVResults.Size = New System.Drawing.Size(1065, 415)
        Me.DGVResults.TabIndex = 0
        '
        'FunctionName
        '
        Me.FunctionName.HeaderText = "Function"
        Me.FunctionName.Name = "FunctionName"
        Me.FunctionName.ReadOnly = True
        '
        'gReFirstFld_Hdr
        '
        Me.gReFirstFld_Hdr.HeaderText = "Company Name"
        Me.gReFirstFld_Hdr.Name = "gReFirstFld_Hdr"
        Me.gReFirstFld_Hdr.ReadOnly = True
        '
        'gReSecFld_Hdr
        '
        Me.gReSecFld_Hdr.HeaderText = "gReSecFld"
        Me.gReSecFld_Hdr.Name = "gReSecFld_Hdr"
        Me.gReSecFld_Hdr.ReadOnly = True
        '
        'AT
        '
        Me.AT.HeaderText = "Performed At"
        Me.AT.Name = "AT"
        Me.AT.ReadOnly = True
        '
        'WorkbookName
        '
        Me.WorkbookName.HeaderText = "Workbook Name"
        Me.WorkbookName.Name = "WorkbookName"
        Me.WorkbookName.ReadOnly = True
        '
        'WorksheetName
        '
        Me.WorksheetName.HeaderText = "Worksheet Name"
        Me.WorksheetName.Name = "WorksheetName"
        Me.WorksheetName.ReadOnly = True
        '
        'FilePath
        '
        Me.FilePath.HeaderText = "File Path"
        Me.FilePath.Name = "FilePath"
        Me.FilePath.ReadOnly = True
        '
        'Btn_DeleteFiles
        '
        Me.Btn_DeleteFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_DeleteFiles.Location = New System.Drawing.Point(859, 3)
        Me.Btn_DeleteFiles.Name = "Btn_DeleteFiles"
        Me.Btn_DeleteFiles.Size = New System.Drawing.Size(120, 28)
        Me.Btn_DeleteFiles.TabIndex = 6
        Me.Btn_DeleteFiles.Text = "Clear Temp. Files"
        Me.Btn_DeleteFiles.UseVisualStyleBackColor = True
        '
        'Frm_TCAAT_ActivitiesLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1071, 491)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TCAAT_ActivitiesLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activities Log"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.DGVResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGVResults As T_CAAT.CustomGrid
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_ClearRecords As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Btn_ViewInExcel As Button
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents FunctionName As DataGridViewTextBoxColumn
    Friend WithEvents gReFirstFld_Hdr As DataGridViewTextBoxColumn
    Friend WithEvents gReSecFld_Hdr As DataGridViewTextBoxColumn
    Friend WithEvents AT As DataGridViewTextBoxColumn
    Friend WithEvents WorkbookName As DataGridViewTextBoxColumn
    Friend WithEvents WorksheetName As DataGridViewTextBoxColumn
    Friend WithEvents FilePath As DataGridViewTextBoxColumn
    Friend WithEvents Btn_DeleteFiles As Button
End Class
