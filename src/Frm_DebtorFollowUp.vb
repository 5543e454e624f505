' Lays out a dialog for choosing the period of a debtor follow-up. The user picks either the
' Active Fin. Year option, which starts checked, or the Custom Period option, whose start and end
' date pickers sit in a group that starts hidden. Both options and that group share one inner
' group box, so checking one option clears the other. Below these are Help, Quick Tip, OK and
' Cancel buttons and a Show As Report box that starts checked. A small, hidden, read-only grid of
' eleven text columns does not let users add or delete rows.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_DebtorFollowUp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These string fields start as Nothing, not an empty string; VB's = "" comparison treats the
    ''' two alike, but calling a String method on Nothing throws.
    ''' </summary>
    Dim msoffice As String = Nothing
    Dim CurrentSheetName As String = Nothing
    Dim DebReportShtName As String = Nothing
    Dim TotRCnt As Integer
    Dim LastEnteredDate As String = Nothing
    Dim CustomePeriodShtName As String = Nothing
    Dim StartFinYrShtName As String = Nothing
    Dim EndFinYrShtName As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first; until it does, every control field is Nothing, so any
    ''' code added here goes after it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, only the base call runs.
            If disposing AndAlso components IsNot Nothing Then
                ' InitializeComponent never assigns components, so it stays Nothing and this call
                ' is skipped unless other code creates the container.
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is still disposed if disposing the component list
            ' throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_DebtorFollowUp))
        Me.Grp_Vouchers = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway_Vch = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomVch = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom_Vch = New System.Windows.Forms.RadioButton()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Chk_ShowAsReportFormat = New System.Windows.Forms.CheckBox()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_Vouchers.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Grp_CustomVch.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grp_Vouchers
        '
        Me.Grp_Vouchers.Controls.Add(Me.GroupBox3)
        Me.Grp_Vouchers.Location = New System.Drawing.Point(10, 11)
        Me.Grp_Vouchers.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Vouchers.Name = "Grp_Vouchers"
        Me.Grp_Vouchers.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Vouchers.Size = New System.Drawing.Size(535, 172)
        Me.Grp_Vouchers.TabIndex = 60
        Me.Grp_Vouchers.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway_Vch)
        Me.GroupBox3.Controls.Add(Me.Grp_CustomVch)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom_Vch)
        Me.GroupBox3.Location = New System.Drawing.Point(22, 32)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(497, 132)
        Me.GroupBox3.TabIndex = 46
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Period"
        '
        'Rb_TallyGateway_Vch
        '
        Me.Rb_TallyGateway_Vch.AutoSize = True
        Me.Rb_TallyGateway_Vch.Checked = True
        Me.Rb_TallyGateway_Vch.Location = New System.Drawing.Point(40, 23)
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
        Me.Grp_CustomVch.Location = New System.Drawing.Point(132, 47)
        Me.Grp_CustomVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_CustomVch.Name = "Grp_CustomVch"
        Me.Grp_CustomVch.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_CustomVch.Size = New System.Drawing.Size(339, 80)
        Me.Grp_CustomVch.TabIndex = 39
        Me.Grp_CustomVch.TabStop = False
        Me.Grp_CustomVch.Visible = False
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
        Me.Rb_Custom_Vch.Location = New System.Drawing.Point(205, 23)
        Me.Rb_Custom_Vch.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Custom_Vch.Name = "Rb_Custom_Vch"
        Me.Rb_Custom_Vch.Size = New System.Drawing.Size(116, 20)
        Me.Rb_Custom_Vch.TabIndex = 38
        Me.Rb_Custom_Vch.Text = "Custom Period"
        Me.Rb_Custom_Vch.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(337, 224)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 30)
        Me.Btn_OK.TabIndex = 64
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(445, 224)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 30)
        Me.Btn_Cancel.TabIndex = 63
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(118, 224)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 30)
        Me.Btn_QuickTip.TabIndex = 62
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(10, 224)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 30)
        Me.Btn_Help.TabIndex = 61
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Chk_ShowAsReportFormat
        '
        Me.Chk_ShowAsReportFormat.AutoSize = True
        Me.Chk_ShowAsReportFormat.Checked = True
        Me.Chk_ShowAsReportFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ShowAsReportFormat.Location = New System.Drawing.Point(32, 190)
        Me.Chk_ShowAsReportFormat.Name = "Chk_ShowAsReportFormat"
        Me.Chk_ShowAsReportFormat.Size = New System.Drawing.Size(125, 20)
        Me.Chk_ShowAsReportFormat.TabIndex = 65
        Me.Chk_ShowAsReportFormat.Text = "Show As Report"
        Me.Chk_ShowAsReportFormat.UseVisualStyleBackColor = True
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column5, Me.Column6, Me.Column1, Me.Column3, Me.Column4, Me.Column10, Me.Column7, Me.Column11, Me.Column8, Me.Column9})
        Me.DGV_Display.Location = New System.Drawing.Point(175, 193)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(71, 17)
        Me.DGV_Display.TabIndex = 66
        Me.DGV_Display.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "Name"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column5
        '
        Me.Column5.HeaderText = "Parent"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Primary_Group"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column1
        '
        Me.Column1.HeaderText = "Op_Debit"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Op_Credit"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'Column4
        '
        Me.Column4.HeaderText = "Trans_Debit"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column10
        '
        Me.Column10.HeaderText = "Trans_Dr_Perc"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Trans_Credit"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Trans_Cr_Perc"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Cls_Debit"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Cls_Credit"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'Frm_DebtorFollowUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(553, 258)
        Me.Controls.Add(Me.DGV_Display)
        Me.Controls.Add(Me.Chk_ShowAsReportFormat)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Grp_Vouchers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Frm_DebtorFollowUp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Debtor Follow-Up"
        Me.Grp_Vouchers.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Grp_CustomVch.ResumeLayout(False)
        Me.Grp_CustomVch.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Grp_Vouchers As Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway_Vch As Windows.Forms.RadioButton
    ''' <summary>
    ''' This group starts hidden while the Active Fin. Year option starts checked, so the date
    ''' pickers are not shown at first.
    ''' </summary>
    Friend WithEvents Grp_CustomVch As Windows.Forms.GroupBox
    Friend WithEvents Label2 As Windows.Forms.Label
    ''' <summary>
    ''' Both pickers use the Short format, which follows the system's regional date settings.
    ''' </summary>
    Friend WithEvents Dtp_EndDate_Vch As Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Vch As Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents Rb_Custom_Vch As Windows.Forms.RadioButton
    Friend WithEvents Btn_OK As Windows.Forms.Button
    Friend WithEvents Btn_Cancel As Windows.Forms.Button
    Friend WithEvents Btn_QuickTip As Windows.Forms.Button
    Friend WithEvents Btn_Help As Windows.Forms.Button
    Friend WithEvents Chk_ShowAsReportFormat As Windows.Forms.CheckBox
    ''' <summary>
    ''' Grid columns follow the AddRange order, not their numbers: index 0 is Column2 (Name) and
    ''' index 3 is Column1 (Op_Debit). Code that reads cells by index must use this order.
    ''' </summary>
    Friend WithEvents DGV_Display As Windows.Forms.DataGridView
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Trans_Cr_Perc is at grid index 8, between Trans_Credit and Cls_Debit.
    ''' </summary>
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
End Class
