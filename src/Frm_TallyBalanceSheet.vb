' Designer half of a balance sheet options dialog that builds and arranges its controls.
' InitializeComponent creates each control, nests them in group boxes and sets the defaults:
' Active Fin. Year and Details are checked, and the grid is hidden. Layout is suspended while
' controls are configured and resumed afterwards, so sizing is computed once. Dispose releases the
' designer component container along with the form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_TallyBalanceSheet
    Inherits System.Windows.Forms.Form

    Private msoffice As String = Nothing
    Private DetailsOrSummary As String = Nothing
    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first, since every control field is Nothing until it is
    ''' assigned there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on an explicit Dispose call; during finalization
            ' disposing is False and they may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is still released even if disposing the component
            ' list throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TallyBalanceSheet))
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway_Vch = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomVch = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom_Vch = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Grp_CustomVch.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30})
        Me.DGV_Display.GridColor = System.Drawing.Color.Gray
        Me.DGV_Display.Location = New System.Drawing.Point(16, 78)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(96, 25)
        Me.DGV_Display.TabIndex = 39
        Me.DGV_Display.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(522, 250)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway_Vch)
        Me.GroupBox3.Controls.Add(Me.DGV_Display)
        Me.GroupBox3.Controls.Add(Me.Grp_CustomVch)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom_Vch)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 18)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(499, 142)
        Me.GroupBox3.TabIndex = 47
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period :"
        '
        'Rb_TallyGateway_Vch
        '
        Me.Rb_TallyGateway_Vch.AutoSize = True
        Me.Rb_TallyGateway_Vch.Checked = True
        Me.Rb_TallyGateway_Vch.Location = New System.Drawing.Point(89, 25)
        Me.Rb_TallyGateway_Vch.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_TallyGateway_Vch.Name = "Rb_TallyGateway_Vch"
        Me.Rb_TallyGateway_Vch.Size = New System.Drawing.Size(121, 20)
        Me.Rb_TallyGateway_Vch.TabIndex = 37
        Me.Rb_TallyGateway_Vch.TabStop = True
        Me.Rb_TallyGateway_Vch.Text = "Active Fin. Year"
        Me.Rb_TallyGateway_Vch.UseVisualStyleBackColor = True
        '
        'Grp_CustomVch
        '
        Me.Grp_CustomVch.Controls.Add(Me.Label2)
        Me.Grp_CustomVch.Controls.Add(Me.Dtp_EndDate_Vch)
        Me.Grp_CustomVch.Controls.Add(Me.Dtp_StartDate_Vch)
        Me.Grp_CustomVch.Controls.Add(Me.Label6)
        Me.Grp_CustomVch.Location = New System.Drawing.Point(147, 49)
        Me.Grp_CustomVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_CustomVch.Name = "Grp_CustomVch"
        Me.Grp_CustomVch.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_CustomVch.Size = New System.Drawing.Size(339, 80)
        Me.Grp_CustomVch.TabIndex = 39
        Me.Grp_CustomVch.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 47)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Dtp_EndDate_Vch
        '
        Me.Dtp_EndDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Vch.Location = New System.Drawing.Point(160, 47)
        Me.Dtp_EndDate_Vch.Margin = New System.Windows.Forms.Padding(4)
        Me.Dtp_EndDate_Vch.Name = "Dtp_EndDate_Vch"
        Me.Dtp_EndDate_Vch.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_EndDate_Vch.TabIndex = 30
        '
        'Dtp_StartDate_Vch
        '
        Me.Dtp_StartDate_Vch.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Vch.Location = New System.Drawing.Point(160, 16)
        Me.Dtp_StartDate_Vch.Margin = New System.Windows.Forms.Padding(4)
        Me.Dtp_StartDate_Vch.Name = "Dtp_StartDate_Vch"
        Me.Dtp_StartDate_Vch.Size = New System.Drawing.Size(165, 22)
        Me.Dtp_StartDate_Vch.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Fin. Year Beginning :"
        '
        'Rb_Custom_Vch
        '
        Me.Rb_Custom_Vch.AutoSize = True
        Me.Rb_Custom_Vch.Location = New System.Drawing.Point(243, 25)
        Me.Rb_Custom_Vch.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Custom_Vch.Name = "Rb_Custom_Vch"
        Me.Rb_Custom_Vch.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom_Vch.TabIndex = 38
        Me.Rb_Custom_Vch.Text = "Custom Period"
        Me.Rb_Custom_Vch.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Rb_Summary)
        Me.GroupBox2.Controls.Add(Me.Rb_Details)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 170)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(499, 71)
        Me.GroupBox2.TabIndex = 48
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Results In :"
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Checked = True
        Me.Rb_Details.Location = New System.Drawing.Point(89, 35)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Details.TabIndex = 0
        Me.Rb_Details.TabStop = True
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(243, 30)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(85, 20)
        Me.Rb_Summary.TabIndex = 1
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(324, 263)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 33)
        Me.Btn_OK.TabIndex = 44
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(434, 263)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Cancel.TabIndex = 43
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(121, 263)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 33)
        Me.Btn_QuickTip.TabIndex = 42
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(12, 263)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Help.TabIndex = 41
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Liabilities"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 125
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Sub Amount"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Main Amount"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 125
        '
        'Frm_TallyBalanceSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(546, 304)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Frm_TallyBalanceSheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Balance Sheet"
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Grp_CustomVch.ResumeLayout(False)
        Me.Grp_CustomVch.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Starts hidden and read-only, with Liabilities, Sub Amount and Main Amount columns, and users
    ''' cannot add or delete rows.
    ''' </summary>
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    ''' <summary>
    ''' Checked by default, and it shares GroupBox3 with Rb_Custom_Vch, so selecting one clears the
    ''' other.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway_Vch As RadioButton
    Friend WithEvents Grp_CustomVch As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Dtp_EndDate_Vch As DateTimePicker
    ''' <summary>
    ''' The start and end pickers both use the short date format and sit inside Grp_CustomVch.
    ''' </summary>
    Friend WithEvents Dtp_StartDate_Vch As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents Rb_Custom_Vch As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Rb_Summary As RadioButton
    ''' <summary>
    ''' Checked by default, and it is paired with Rb_Summary inside GroupBox2, so only one of the
    ''' two can be selected at a time.
    ''' </summary>
    Friend WithEvents Rb_Details As RadioButton
    Friend WithEvents Btn_OK As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents Btn_Help As Button
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
End Class
