<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ErrorFields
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ErrorFields))
        Me.Lbl_Error = New System.Windows.Forms.Label()
        Me.DGV_Errorfld = New T_CAAT.MyDataGridView.MyDataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Modify = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        CType(Me.DGV_Errorfld, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lbl_Error
        '
        Me.Lbl_Error.AutoSize = True
        Me.Lbl_Error.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Error.Location = New System.Drawing.Point(12, 10)
        Me.Lbl_Error.Name = "Lbl_Error"
        Me.Lbl_Error.Size = New System.Drawing.Size(292, 52)
        Me.Lbl_Error.TabIndex = 0
        Me.Lbl_Error.Text = resources.GetString("Lbl_Error.Text")
        '
        'DGV_Errorfld
        '
        Me.DGV_Errorfld.AllowUserToAddRows = False
        Me.DGV_Errorfld.AllowUserToDeleteRows = False
        Me.DGV_Errorfld.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Errorfld.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Errorfld.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DGV_Errorfld.Location = New System.Drawing.Point(6, 78)
        Me.DGV_Errorfld.Name = "DGV_Errorfld"
        Me.DGV_Errorfld.ReadOnly = True
        Me.DGV_Errorfld.Size = New System.Drawing.Size(383, 196)
        Me.DGV_Errorfld.TabIndex = 1
        Me.DGV_Errorfld.VirtualMode = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "Original Field Name"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 170
        '
        'Column2
        '
        Me.Column2.HeaderText = "New Field Name"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 170
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(3, 421)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(75, 33)
        Me.btn_Help.TabIndex = 2
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Modify
        '
        Me.Btn_Modify.Location = New System.Drawing.Point(230, 421)
        Me.Btn_Modify.Name = "Btn_Modify"
        Me.Btn_Modify.Size = New System.Drawing.Size(75, 33)
        Me.Btn_Modify.TabIndex = 3
        Me.Btn_Modify.Text = "Modify"
        Me.Btn_Modify.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(311, 421)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 33)
        Me.Btn_Cancel.TabIndex = 4
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_ErrorFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(394, 457)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Modify)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.DGV_Errorfld)
        Me.Controls.Add(Me.Lbl_Error)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ErrorFields"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "eCAAT - Field Validation"
        CType(Me.DGV_Errorfld, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lbl_Error As Label
    Friend WithEvents DGV_Errorfld As MyDataGridView.MyDataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents btn_Help As Button
    Friend WithEvents Btn_Modify As Button
    Friend WithEvents Btn_Cancel As Button
End Class
