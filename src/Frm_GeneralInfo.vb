' Builds a fixed-size, centred dialog titled General Info. It has six section checkboxes in a
' group box, Select All and Index Sheet checkboxes outside it, OK, Cancel, Help and QuickTip
' buttons, and two hidden grids. InitializeComponent creates every control, sets its position,
' size and text, and adds it to its parent, with layout suspended until the end. The fields at the
' top hold an Excel query table, two late-bound objects and four strings for use by other members
' of the class.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.IO.Path
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed through the Excel alias imported above, so this is an Interop query table, and it
    ''' stays Nothing until something assigns it.
    ''' </summary>
    Dim qt As Excel.QueryTable
    ''' <summary>
    ''' Declared without a type, so these hold Object and any member used on them is resolved only
    ''' at run time.
    ''' </summary>
    Dim objAdCon = Nothing
    Dim objAdRs = Nothing
    ''' <summary>
    ''' These four strings start as Nothing rather than empty, so code that reads them before
    ''' assignment must allow for Nothing.
    ''' </summary>
    Dim TCmpName As String = Nothing
    Dim ShtName As String = Nothing
    Dim Act_SheetName As String = Nothing
    Dim Act_SheetName_Dup As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first; every control field is Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' When called from the finalizer (disposing False) the components are left alone,
            ' since managed objects may already be finalized.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_GeneralInfo))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_StatutoryInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_CompanyInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_CompanyFeatures = New System.Windows.Forms.CheckBox()
        Me.Chk_SecurityFeatures = New System.Windows.Forms.CheckBox()
        Me.Chk_SysInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_LicInfo = New System.Windows.Forms.CheckBox()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Dgv_Display = New System.Windows.Forms.DataGridView()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_StatutoryInfo)
        Me.GroupBox1.Controls.Add(Me.Chk_CompanyInfo)
        Me.GroupBox1.Controls.Add(Me.Chk_CompanyFeatures)
        Me.GroupBox1.Controls.Add(Me.Chk_SecurityFeatures)
        Me.GroupBox1.Controls.Add(Me.Chk_SysInfo)
        Me.GroupBox1.Controls.Add(Me.Chk_LicInfo)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 101)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General Info"
        '
        'Chk_StatutoryInfo
        '
        Me.Chk_StatutoryInfo.AutoSize = True
        Me.Chk_StatutoryInfo.Location = New System.Drawing.Point(312, 72)
        Me.Chk_StatutoryInfo.Name = "Chk_StatutoryInfo"
        Me.Chk_StatutoryInfo.Size = New System.Drawing.Size(89, 17)
        Me.Chk_StatutoryInfo.TabIndex = 6
        Me.Chk_StatutoryInfo.Text = "Statutory Info"
        Me.Chk_StatutoryInfo.UseVisualStyleBackColor = True
        '
        'Chk_CompanyInfo
        '
        Me.Chk_CompanyInfo.AutoSize = True
        Me.Chk_CompanyInfo.Location = New System.Drawing.Point(63, 36)
        Me.Chk_CompanyInfo.Name = "Chk_CompanyInfo"
        Me.Chk_CompanyInfo.Size = New System.Drawing.Size(91, 17)
        Me.Chk_CompanyInfo.TabIndex = 1
        Me.Chk_CompanyInfo.Text = "Company Info"
        Me.Chk_CompanyInfo.UseVisualStyleBackColor = True
        '
        'Chk_CompanyFeatures
        '
        Me.Chk_CompanyFeatures.AutoSize = True
        Me.Chk_CompanyFeatures.Location = New System.Drawing.Point(186, 36)
        Me.Chk_CompanyFeatures.Name = "Chk_CompanyFeatures"
        Me.Chk_CompanyFeatures.Size = New System.Drawing.Size(114, 17)
        Me.Chk_CompanyFeatures.TabIndex = 2
        Me.Chk_CompanyFeatures.Text = "Company Features"
        Me.Chk_CompanyFeatures.UseVisualStyleBackColor = True
        '
        'Chk_SecurityFeatures
        '
        Me.Chk_SecurityFeatures.AutoSize = True
        Me.Chk_SecurityFeatures.Location = New System.Drawing.Point(312, 36)
        Me.Chk_SecurityFeatures.Name = "Chk_SecurityFeatures"
        Me.Chk_SecurityFeatures.Size = New System.Drawing.Size(108, 17)
        Me.Chk_SecurityFeatures.TabIndex = 3
        Me.Chk_SecurityFeatures.Text = "Security Features"
        Me.Chk_SecurityFeatures.UseVisualStyleBackColor = True
        '
        'Chk_SysInfo
        '
        Me.Chk_SysInfo.AutoSize = True
        Me.Chk_SysInfo.Location = New System.Drawing.Point(63, 72)
        Me.Chk_SysInfo.Name = "Chk_SysInfo"
        Me.Chk_SysInfo.Size = New System.Drawing.Size(81, 17)
        Me.Chk_SysInfo.TabIndex = 4
        Me.Chk_SysInfo.Text = "System Info"
        Me.Chk_SysInfo.UseVisualStyleBackColor = True
        '
        'Chk_LicInfo
        '
        Me.Chk_LicInfo.AutoSize = True
        Me.Chk_LicInfo.Location = New System.Drawing.Point(186, 72)
        Me.Chk_LicInfo.Name = "Chk_LicInfo"
        Me.Chk_LicInfo.Size = New System.Drawing.Size(84, 17)
        Me.Chk_LicInfo.TabIndex = 5
        Me.Chk_LicInfo.Text = "License Info"
        Me.Chk_LicInfo.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(288, 152)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 1
        Me.Btn_Ok.Text = "OK"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(369, 152)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 2
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(12, 152)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Help.TabIndex = 3
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(99, 122)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 4
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(12, 122)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 5
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(218, 152)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(51, 23)
        Me.DataGridView1.TabIndex = 6
        Me.DataGridView1.Visible = False
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.AllowUserToDeleteRows = False
        Me.Dgv_Display.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column11, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column12, Me.Column13, Me.Column14})
        Me.Dgv_Display.GridColor = System.Drawing.Color.Gray
        Me.Dgv_Display.Location = New System.Drawing.Point(175, 122)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.ReadOnly = True
        Me.Dgv_Display.Size = New System.Drawing.Size(62, 19)
        Me.Dgv_Display.TabIndex = 21
        Me.Dgv_Display.Visible = False
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "State"
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        '
        'Col_LedgerName
        '
        Me.Col_LedgerName.HeaderText = "Registration type"
        Me.Col_LedgerName.Name = "Col_LedgerName"
        Me.Col_LedgerName.ReadOnly = True
        '
        'Col_VchType
        '
        Me.Col_VchType.HeaderText = "Assessee of Other Territory?"
        Me.Col_VchType.Name = "Col_VchType"
        Me.Col_VchType.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "GSTIN/UIN"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Applicable from"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Periodicity of GSTR1"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "e-Way Bill applicable?"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "e-Way Bill applicable from:"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "e-Way Bill threshold:"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Threshold limit includes:"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "e-Way Bill applicable for intrastate ?"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "Goods Shipped From:"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "Enable tax liability on advance receipts?"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column10
        '
        Me.Column10.HeaderText = "Enable tax liability on reverse charge?"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column12
        '
        Me.Column12.HeaderText = "Set/alter GST rate details?"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column13
        '
        Me.Column13.HeaderText = "Enable GST Classifications?"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        '
        'Column14
        '
        Me.Column14.HeaderText = "Provide LUT/Bond details?"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(91, 152)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 23)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Frm_GeneralInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(456, 181)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Dgv_Display)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_GeneralInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "General Info"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Every control field below is Friend, so other code in the same assembly can reach it, and
    ''' WithEvents, so handlers can bind to it with Handles clauses.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The six section checkboxes, Chk_StatutoryInfo included, sit inside GroupBox1, so their tab
    ''' indexes 1 to 6 order them within the group, not on the form.
    ''' </summary>
    Friend WithEvents Chk_CompanyInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CompanyFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SecurityFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SysInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LicInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This box starts checked, so the index sheet is included unless the user clears it.
    ''' </summary>
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Created hidden at 51 by 23 pixels in the button row, with no columns defined here.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_StatutoryInfo As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This grid is created hidden. Col_Date, Col_LedgerName and Col_VchType carry the headers
    ''' State, Registration type and Assessee of Other Territory, so go by the header text, not the
    ''' name.
    ''' </summary>
    Friend WithEvents Dgv_Display As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Dgv_Display receives its seventeen columns in the order Col_Date, Col_LedgerName,
    ''' Col_VchType, Column1 to Column5, Column11, Column6 to Column10, then Column12 to Column14.
    ''' That makes Column11 the ninth column (index 8), not the eleventh, so any index-based access
    ''' must follow this order.
    ''' </summary>
    Friend WithEvents Col_Date As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_VchType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Tab index 23 is the highest among the form's top-level controls, so this button comes last
    ''' in the tab order.
    ''' </summary>
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
End Class
