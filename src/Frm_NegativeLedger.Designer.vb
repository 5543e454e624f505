<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_NegativeLedger
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Dgv_Display = New System.Windows.Forms.DataGridView()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Start Period :"
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Dtp_StartDate.Location = New System.Drawing.Point(100, 12)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(110, 20)
        Me.Dtp_StartDate.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(230, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "End Period :"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Dtp_EndDate.Location = New System.Drawing.Point(310, 12)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(110, 20)
        Me.Dtp_EndDate.TabIndex = 2
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LedgerName, Me.Col_Date, Me.Col_VchType, Me.Quantity, Me.Rate, Me.Value})
        Me.Dgv_Display.Location = New System.Drawing.Point(12, 44)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.Size = New System.Drawing.Size(456, 200)
        Me.Dgv_Display.TabIndex = 3
        Me.Dgv_Display.Visible = False
        '
        'Col_LedgerName
        '
        Me.Col_LedgerName.HeaderText = "LedgerName"
        Me.Col_LedgerName.Name = "Col_LedgerName"
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "Debit"
        Me.Col_Date.Name = "Col_Date"
        '
        'Col_VchType
        '
        Me.Col_VchType.HeaderText = "Credit"
        Me.Col_VchType.Name = "Col_VchType"
        '
        'Quantity
        '
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        '
        'Rate
        '
        Me.Rate.HeaderText = "Rate"
        Me.Rate.Name = "Rate"
        '
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(212, 256)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 28)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(300, 256)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 28)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(388, 256)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(80, 28)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Frm_NegativeLedger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 296)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Dtp_StartDate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Dtp_EndDate)
        Me.Controls.Add(Me.Dgv_Display)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_NegativeLedger"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Negative Ledgers"
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
