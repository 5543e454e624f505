<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_OrganizationDetails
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgv_OrganizationDetails = New System.Windows.Forms.DataGridView()
        Me.btn_Edit = New System.Windows.Forms.Button()
        Me.btn_Activate = New System.Windows.Forms.Button()
        Me.btn_Close = New System.Windows.Forms.Button()
        CType(Me.dgv_OrganizationDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgv_OrganizationDetails
        '
        Me.dgv_OrganizationDetails.AllowUserToAddRows = False
        Me.dgv_OrganizationDetails.AllowUserToDeleteRows = False
        Me.dgv_OrganizationDetails.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_OrganizationDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_OrganizationDetails.Location = New System.Drawing.Point(12, 12)
        Me.dgv_OrganizationDetails.MultiSelect = False
        Me.dgv_OrganizationDetails.Name = "dgv_OrganizationDetails"
        Me.dgv_OrganizationDetails.ReadOnly = True
        Me.dgv_OrganizationDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_OrganizationDetails.Size = New System.Drawing.Size(600, 240)
        Me.dgv_OrganizationDetails.TabIndex = 0
        '
        'btn_Edit
        '
        Me.btn_Edit.Location = New System.Drawing.Point(12, 262)
        Me.btn_Edit.Name = "btn_Edit"
        Me.btn_Edit.Size = New System.Drawing.Size(80, 28)
        Me.btn_Edit.TabIndex = 1
        Me.btn_Edit.Text = "Edit"
        Me.btn_Edit.UseVisualStyleBackColor = True
        '
        'btn_Activate
        '
        Me.btn_Activate.Location = New System.Drawing.Point(100, 262)
        Me.btn_Activate.Name = "btn_Activate"
        Me.btn_Activate.Size = New System.Drawing.Size(80, 28)
        Me.btn_Activate.TabIndex = 2
        Me.btn_Activate.Text = "Set Active"
        Me.btn_Activate.UseVisualStyleBackColor = True
        '
        'btn_Close
        '
        Me.btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Close.Location = New System.Drawing.Point(532, 262)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.Size = New System.Drawing.Size(80, 28)
        Me.btn_Close.TabIndex = 3
        Me.btn_Close.Text = "Close"
        Me.btn_Close.UseVisualStyleBackColor = True
        '
        'Frm_OrganizationDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Close
        Me.ClientSize = New System.Drawing.Size(624, 302)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_OrganizationDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Organization Details"
        Me.Controls.Add(Me.dgv_OrganizationDetails)
        Me.Controls.Add(Me.btn_Edit)
        Me.Controls.Add(Me.btn_Activate)
        Me.Controls.Add(Me.btn_Close)
        CType(Me.dgv_OrganizationDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgv_OrganizationDetails As System.Windows.Forms.DataGridView
    Friend WithEvents btn_Edit As System.Windows.Forms.Button
    Friend WithEvents btn_Activate As System.Windows.Forms.Button
    Friend WithEvents btn_Close As System.Windows.Forms.Button
End Class
