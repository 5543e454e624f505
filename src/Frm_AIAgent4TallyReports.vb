' Lays out a centred Windows Forms window for requesting a Tally report in plain words: a
' multiline request box with a Generate Report button, follow-up buttons to view the query or XML,
' preview the report and export to Excel, and Help, Quick Tip and Cancel along the bottom.
' InitializeComponent creates every control, nests them in group boxes and suspends layout until
' all are placed. A hidden text box and a hidden seven-column grid sit in GroupBox1's corner. Both
' timers are owned by components, so Dispose releases them. One HttpClient is shared by all
' instances, while the per-form string fields start as Nothing.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Threading
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_AIAgent4TallyReports
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"
    ' Create a static HttpClient (recommended for reuse)
    Private Shared ReadOnly ResponseFromUrl As New HttpClient()
    ''' <summary>
    ''' Each of these strings starts as Nothing, so any reader must allow for Nothing until it is
    ''' assigned.
    ''' </summary>
    Private ResponseText As String = Nothing
    Private FinalSQLQuery As String = Nothing
    Private SheetName2Display As String = Nothing
    Private DailyVerfication As String = Nothing
    ''' <summary>
    ''' Being a Const, the limit of 100 is fixed at compile time and is the same for every form
    ''' instance.
    ''' </summary>
    Private Const MaxDailyCount As Integer = 100
#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field is Nothing until
    ''' it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' components owns Timer1 and Timer2, so disposing it stops both timers; it is skipped
            ' when disposing is False, as on a finalizer call.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_AIAgent4TallyReports))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Lbl_ResponseText = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Btn_PreviewResponse = New System.Windows.Forms.Button()
        Me.Btn_SaveInExcel = New System.Windows.Forms.Button()
        Me.Btn_PreviewReport = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Btn_GenerateResponse = New System.Windows.Forms.Button()
        Me.Txt_NaturalLang2SQL = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Txt_ResponseText = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(161, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(375, 31)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "AI-Powered Tally Report Assistant"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Lbl_ResponseText)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 95)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(665, 50)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        '
        'Lbl_ResponseText
        '
        Me.Lbl_ResponseText.AutoSize = True
        Me.Lbl_ResponseText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ResponseText.ForeColor = System.Drawing.Color.Green
        Me.Lbl_ResponseText.Location = New System.Drawing.Point(6, 10)
        Me.Lbl_ResponseText.Name = "Lbl_ResponseText"
        Me.Lbl_ResponseText.Size = New System.Drawing.Size(510, 28)
        Me.Lbl_ResponseText.TabIndex = 1
        Me.Lbl_ResponseText.Text = "                        ✔ Tally AI Response for Tally Report"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Btn_PreviewResponse)
        Me.GroupBox6.Controls.Add(Me.Btn_SaveInExcel)
        Me.GroupBox6.Controls.Add(Me.Btn_PreviewReport)
        Me.GroupBox6.Location = New System.Drawing.Point(14, 437)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(665, 115)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        '
        'Btn_PreviewResponse
        '
        Me.Btn_PreviewResponse.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_PreviewResponse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_PreviewResponse.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_PreviewResponse.Location = New System.Drawing.Point(18, 56)
        Me.Btn_PreviewResponse.Name = "Btn_PreviewResponse"
        Me.Btn_PreviewResponse.Size = New System.Drawing.Size(204, 50)
        Me.Btn_PreviewResponse.TabIndex = 15
        Me.Btn_PreviewResponse.Text = "💡 View Query/XML"
        Me.Btn_PreviewResponse.UseVisualStyleBackColor = False
        '
        'Btn_SaveInExcel
        '
        Me.Btn_SaveInExcel.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_SaveInExcel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_SaveInExcel.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_SaveInExcel.Location = New System.Drawing.Point(419, 56)
        Me.Btn_SaveInExcel.Name = "Btn_SaveInExcel"
        Me.Btn_SaveInExcel.Size = New System.Drawing.Size(185, 50)
        Me.Btn_SaveInExcel.TabIndex = 14
        Me.Btn_SaveInExcel.Text = "📊 Export to Excel"
        Me.Btn_SaveInExcel.UseVisualStyleBackColor = False
        '
        'Btn_PreviewReport
        '
        Me.Btn_PreviewReport.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_PreviewReport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_PreviewReport.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_PreviewReport.Location = New System.Drawing.Point(228, 56)
        Me.Btn_PreviewReport.Name = "Btn_PreviewReport"
        Me.Btn_PreviewReport.Size = New System.Drawing.Size(185, 50)
        Me.Btn_PreviewReport.TabIndex = 13
        Me.Btn_PreviewReport.Text = "📄 Preview Report"
        Me.Btn_PreviewReport.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label5)
        Me.GroupBox7.Location = New System.Drawing.Point(14, 437)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(665, 50)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 28)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Next Action"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(665, 50)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(633, 28)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Enter your query to generate report from Tally (e.g.: List of Ledgers)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Btn_GenerateResponse
        '
        Me.Btn_GenerateResponse.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_GenerateResponse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_GenerateResponse.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_GenerateResponse.ForeColor = System.Drawing.Color.Black
        Me.Btn_GenerateResponse.Location = New System.Drawing.Point(16, 215)
        Me.Btn_GenerateResponse.Name = "Btn_GenerateResponse"
        Me.Btn_GenerateResponse.Size = New System.Drawing.Size(185, 50)
        Me.Btn_GenerateResponse.TabIndex = 12
        Me.Btn_GenerateResponse.Text = "📥Generate Report"
        Me.Btn_GenerateResponse.UseVisualStyleBackColor = False
        '
        'Txt_NaturalLang2SQL
        '
        Me.Txt_NaturalLang2SQL.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txt_NaturalLang2SQL.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NaturalLang2SQL.Location = New System.Drawing.Point(16, 63)
        Me.Txt_NaturalLang2SQL.Multiline = True
        Me.Txt_NaturalLang2SQL.Name = "Txt_NaturalLang2SQL"
        Me.Txt_NaturalLang2SQL.Size = New System.Drawing.Size(635, 143)
        Me.Txt_NaturalLang2SQL.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(130, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(437, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Seamless integration with Tally for report generation"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Btn_Help
        '
        Me.Btn_Help.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_Help.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help.Location = New System.Drawing.Point(10, 572)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(120, 45)
        Me.Btn_Help.TabIndex = 14
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = False
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_QuickTip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_QuickTip.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_QuickTip.Location = New System.Drawing.Point(137, 572)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(120, 45)
        Me.Btn_QuickTip.TabIndex = 15
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = False
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_Cancel.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Cancel.Location = New System.Drawing.Point(582, 572)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(120, 45)
        Me.Btn_Cancel.TabIndex = 16
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 700
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DGV_Display)
        Me.GroupBox1.Controls.Add(Me.Txt_ResponseText)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.GroupBox7)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(692, 560)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7})
        Me.DGV_Display.Location = New System.Drawing.Point(617, 50)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(62, 27)
        Me.DGV_Display.TabIndex = 73
        Me.DGV_Display.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column3
        '
        Me.Column3.HeaderText = "VchType"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "VchNumber"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Narration"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'Txt_ResponseText
        '
        Me.Txt_ResponseText.Location = New System.Drawing.Point(617, 21)
        Me.Txt_ResponseText.Name = "Txt_ResponseText"
        Me.Txt_ResponseText.Size = New System.Drawing.Size(62, 22)
        Me.Txt_ResponseText.TabIndex = 5
        Me.Txt_ResponseText.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.Txt_NaturalLang2SQL)
        Me.GroupBox2.Controls.Add(Me.Btn_GenerateResponse)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 154)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(665, 274)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'Frm_AIAgent4TallyReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(712, 623)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Frm_AIAgent4TallyReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AI-Powered Tally Report (Beta Version)"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Control types are written fully qualified because Microsoft.Office.Interop.Excel is
    ''' imported, and bare names such as Label, Button or GroupBox could clash with that interop's
    ''' own types.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' It is multiline and 143 pixels tall starting at y 63, so it ends at y 206, just above
    ''' Btn_GenerateResponse at y 215.
    ''' </summary>
    Friend WithEvents Txt_NaturalLang2SQL As System.Windows.Forms.TextBox
    Friend WithEvents Btn_GenerateResponse As System.Windows.Forms.Button
    Friend WithEvents Btn_PreviewReport As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' It shares GroupBox6's location and is added to GroupBox1 earlier, so it is drawn in front;
    ''' its 50-pixel height ends above the buttons at y 56.
    ''' </summary>
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Btn_SaveInExcel As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    ''' <summary>
    ''' At form level, Help, Quick Tip and Cancel have TabIndex 14 to 16, so in tab order they come
    ''' before GroupBox1 at 17.
    ''' </summary>
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' It is AutoSize and left-aligned, so the leading spaces in its text are what push the check
    ''' mark toward the middle.
    ''' </summary>
    Friend WithEvents Lbl_ResponseText As System.Windows.Forms.Label
    ''' <summary>
    ''' Enabled in the designer, so it ticks every 700 ms from construction; Timer2 (1000 ms) stays
    ''' off until started in code.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_ResponseText As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Starts hidden and read-only, with seven fixed columns from Date to Narration and no blank
    ''' new row.
    ''' </summary>
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The column widths add up to 1125 pixels (125+350+150+125+125+125+125), far wider than the
    ''' 62-pixel grid, so a grid shown at that size scrolls sideways unless it is resized.
    ''' </summary>
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_PreviewResponse As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
End Class
