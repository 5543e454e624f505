' Lays out a fixed-size, centred dialog with a template picker, current and previous financial
' year buttons, and Help, Quick Tip, Preview and Cancel buttons, plus three read-only grids that
' start hidden and disallow adding or deleting rows. InitializeComponent creates every control and
' adds each grid's columns in a fixed order, with layout suspended until all properties are set.
' The constructor runs it before anything else touches a control. Dispose releases the designer
' container before the base form. Nothing in this file assigns the period-date and sheet-name
' string fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All these fields start as Nothing, so any reader must handle Nothing until they are
    ''' assigned.
    ''' </summary>
    Dim FinancialCurrentStartDate As String = Nothing
    ''' <summary>
    ''' The period boundaries are held as text, so any date arithmetic or comparison on them needs a
    ''' parse first.
    ''' </summary>
    Dim FinancialCurrentEndDate As String = Nothing
    Dim FinancialPreviousStartDate As String = Nothing
    Dim FinancialPreviousEndDate As String = Nothing
    Dim CurrentFinancialYear As String = Nothing
    Dim DeleteShtName1 As String = Nothing
    Dim DeleteShtName2 As String = Nothing
    Dim DeleteShtName3 As String = Nothing
    Dim DeleteShtName4 As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run here first, because until it does every WithEvents control
    ''' field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only released on an explicit Dispose, and only when the designer
            ' created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws, so the base form is always released.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ScheduleIIIReports))
        Me.Btn_CurrentFinancialYear = New System.Windows.Forms.Button()
        Me.Btn_PreviousFinancialYear = New System.Windows.Forms.Button()
        Me.Dgv_TrailBalance = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewParent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CY_Balance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_BillPayable = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Grp_SelectTemplate = New System.Windows.Forms.GroupBox()
        Me.Cbo_SelectTemplates = New System.Windows.Forms.ComboBox()
        Me.Btn_Preview = New System.Windows.Forms.Button()
        Me.DGV_TBFormat3 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.Dgv_TrailBalance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_BillPayable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_SelectTemplate.SuspendLayout()
        CType(Me.DGV_TBFormat3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_CurrentFinancialYear
        '
        Me.Btn_CurrentFinancialYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_CurrentFinancialYear.Location = New System.Drawing.Point(157, 87)
        Me.Btn_CurrentFinancialYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_CurrentFinancialYear.Name = "Btn_CurrentFinancialYear"
        Me.Btn_CurrentFinancialYear.Size = New System.Drawing.Size(216, 59)
        Me.Btn_CurrentFinancialYear.TabIndex = 0
        Me.Btn_CurrentFinancialYear.Text = "Current Financial Year"
        Me.Btn_CurrentFinancialYear.UseVisualStyleBackColor = True
        '
        'Btn_PreviousFinancialYear
        '
        Me.Btn_PreviousFinancialYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_PreviousFinancialYear.Location = New System.Drawing.Point(157, 181)
        Me.Btn_PreviousFinancialYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_PreviousFinancialYear.Name = "Btn_PreviousFinancialYear"
        Me.Btn_PreviousFinancialYear.Size = New System.Drawing.Size(216, 59)
        Me.Btn_PreviousFinancialYear.TabIndex = 1
        Me.Btn_PreviousFinancialYear.Text = "Previous Financial Year"
        Me.Btn_PreviousFinancialYear.UseVisualStyleBackColor = True
        '
        'Dgv_TrailBalance
        '
        Me.Dgv_TrailBalance.AllowUserToAddRows = False
        Me.Dgv_TrailBalance.AllowUserToDeleteRows = False
        Me.Dgv_TrailBalance.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_TrailBalance.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_TrailBalance.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewParent, Me.PrimaryGroup, Me.Column8, Me.Column9, Me.CY_Balance})
        Me.Dgv_TrailBalance.Location = New System.Drawing.Point(12, 87)
        Me.Dgv_TrailBalance.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_TrailBalance.Name = "Dgv_TrailBalance"
        Me.Dgv_TrailBalance.ReadOnly = True
        Me.Dgv_TrailBalance.RowHeadersWidth = 51
        Me.Dgv_TrailBalance.Size = New System.Drawing.Size(119, 59)
        Me.Dgv_TrailBalance.TabIndex = 16
        Me.Dgv_TrailBalance.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 200
        '
        'DataGridViewParent
        '
        Me.DataGridViewParent.HeaderText = "Parent"
        Me.DataGridViewParent.MinimumWidth = 6
        Me.DataGridViewParent.Name = "DataGridViewParent"
        Me.DataGridViewParent.ReadOnly = True
        Me.DataGridViewParent.Width = 125
        '
        'PrimaryGroup
        '
        Me.PrimaryGroup.HeaderText = "PrimaryGroup"
        Me.PrimaryGroup.MinimumWidth = 6
        Me.PrimaryGroup.Name = "PrimaryGroup"
        Me.PrimaryGroup.ReadOnly = True
        Me.PrimaryGroup.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Closing_Debit"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column9
        '
        Me.Column9.HeaderText = "Closing_Credit"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 125
        '
        'CY_Balance
        '
        Me.CY_Balance.HeaderText = "CY_Balance"
        Me.CY_Balance.MinimumWidth = 6
        Me.CY_Balance.Name = "CY_Balance"
        Me.CY_Balance.ReadOnly = True
        Me.CY_Balance.Width = 125
        '
        'DGV_BillPayable
        '
        Me.DGV_BillPayable.AllowUserToAddRows = False
        Me.DGV_BillPayable.AllowUserToDeleteRows = False
        Me.DGV_BillPayable.BackgroundColor = System.Drawing.Color.White
        Me.DGV_BillPayable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_BillPayable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7})
        Me.DGV_BillPayable.Location = New System.Drawing.Point(16, 181)
        Me.DGV_BillPayable.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_BillPayable.Name = "DGV_BillPayable"
        Me.DGV_BillPayable.ReadOnly = True
        Me.DGV_BillPayable.RowHeadersWidth = 51
        Me.DGV_BillPayable.Size = New System.Drawing.Size(119, 59)
        Me.DGV_BillPayable.TabIndex = 17
        Me.DGV_BillPayable.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 200
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "RefNumber"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 125
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "PendingAmount"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "DueOn"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Source"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(111, 257)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 33)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(403, 257)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Cancel.TabIndex = 24
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(8, 257)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Help.TabIndex = 25
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Grp_SelectTemplate
        '
        Me.Grp_SelectTemplate.Controls.Add(Me.Cbo_SelectTemplates)
        Me.Grp_SelectTemplate.Location = New System.Drawing.Point(12, 7)
        Me.Grp_SelectTemplate.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_SelectTemplate.Name = "Grp_SelectTemplate"
        Me.Grp_SelectTemplate.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_SelectTemplate.Size = New System.Drawing.Size(484, 73)
        Me.Grp_SelectTemplate.TabIndex = 26
        Me.Grp_SelectTemplate.TabStop = False
        Me.Grp_SelectTemplate.Text = "Select Template :"
        '
        'Cbo_SelectTemplates
        '
        Me.Cbo_SelectTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_SelectTemplates.FormattingEnabled = True
        Me.Cbo_SelectTemplates.Location = New System.Drawing.Point(124, 28)
        Me.Cbo_SelectTemplates.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_SelectTemplates.Name = "Cbo_SelectTemplates"
        Me.Cbo_SelectTemplates.Size = New System.Drawing.Size(321, 24)
        Me.Cbo_SelectTemplates.TabIndex = 0
        '
        'Btn_Preview
        '
        Me.Btn_Preview.Location = New System.Drawing.Point(295, 257)
        Me.Btn_Preview.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Preview.Name = "Btn_Preview"
        Me.Btn_Preview.Size = New System.Drawing.Size(100, 33)
        Me.Btn_Preview.TabIndex = 27
        Me.Btn_Preview.Text = "Preview"
        Me.Btn_Preview.UseVisualStyleBackColor = True
        '
        'DGV_TBFormat3
        '
        Me.DGV_TBFormat3.AllowUserToAddRows = False
        Me.DGV_TBFormat3.AllowUserToDeleteRows = False
        Me.DGV_TBFormat3.BackgroundColor = System.Drawing.Color.White
        Me.DGV_TBFormat3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_TBFormat3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12})
        Me.DGV_TBFormat3.Location = New System.Drawing.Point(384, 133)
        Me.DGV_TBFormat3.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_TBFormat3.Name = "DGV_TBFormat3"
        Me.DGV_TBFormat3.ReadOnly = True
        Me.DGV_TBFormat3.RowHeadersWidth = 51
        Me.DGV_TBFormat3.Size = New System.Drawing.Size(119, 59)
        Me.DGV_TBFormat3.TabIndex = 28
        Me.DGV_TBFormat3.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 200
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "OpeningBalance"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "TransDebit"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Trans_Credit"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 125
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Closing_Credit"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 125
        '
        'Frm_ScheduleIIIReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(513, 300)
        Me.Controls.Add(Me.DGV_TBFormat3)
        Me.Controls.Add(Me.Btn_Preview)
        Me.Controls.Add(Me.Grp_SelectTemplate)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.DGV_BillPayable)
        Me.Controls.Add(Me.Dgv_TrailBalance)
        Me.Controls.Add(Me.Btn_PreviousFinancialYear)
        Me.Controls.Add(Me.Btn_CurrentFinancialYear)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_ScheduleIIIReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Schedule-III Reports"
        CType(Me.Dgv_TrailBalance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_BillPayable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_SelectTemplate.ResumeLayout(False)
        CType(Me.DGV_TBFormat3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Both year buttons share one size and left edge of 157, stacked 94 pixels apart (tops at 87
    ''' and 181).
    ''' </summary>
    Friend WithEvents Btn_CurrentFinancialYear As System.Windows.Forms.Button
    Friend WithEvents Btn_PreviousFinancialYear As System.Windows.Forms.Button
    ''' <summary>
    ''' The three grids are hidden at design time.
    ''' </summary>
    Friend WithEvents Dgv_TrailBalance As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Columns run Date, RefNumber, PartyName, PendingAmount, DueOn, Source, so index positions
    ''' follow that order.
    ''' </summary>
    Friend WithEvents DGV_BillPayable As DataGridView
    ''' <summary>
    ''' These six columns belong to DGV_BillPayable, while DataGridViewTextBoxColumn2 sits in
    ''' Dgv_TrailBalance, so the numbering does not follow one grid.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Grp_SelectTemplate As GroupBox
    ''' <summary>
    ''' DropDownList style stops free typing, so the user can only choose an existing item.
    ''' </summary>
    Friend WithEvents Cbo_SelectTemplates As ComboBox
    Friend WithEvents Btn_Preview As Button
    Friend WithEvents DGV_TBFormat3 As DataGridView
    ''' <summary>
    ''' DGV_TBFormat3 takes these five columns as Name, OpeningBalance, TransDebit, Trans_Credit,
    ''' Closing_Credit, which puts closing credit at index 4.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' With DataGridViewParent, PrimaryGroup, Column8, Column9 and CY_Balance, this makes up
    ''' Dgv_TrailBalance's six columns in that order, so CY_Balance is index 5.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewParent As DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column8 and Column9 show Closing_Debit and Closing_Credit as headers. A lookup by column
    ''' Name must use "Column8" or "Column9", not the header text.
    ''' </summary>
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents CY_Balance As DataGridViewTextBoxColumn
End Class
