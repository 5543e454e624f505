<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_StateCode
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
        Me.Lst_StateCode = New System.Windows.Forms.ListBox()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Lst_StateCode
        '
        Me.Lst_StateCode.Items.AddRange(New Object() {"AN - 35", "AP (Before Division) - 28", "AD (AP New) - 37", "AR - 12", "AS - 18", "BH - 10", "CH - 04", "CT - 22", "DN - 26", "DD - 25", "DL - 07", "GA - 30", "GJ - 24", "HR - 06", "HP - 02", "JK - 01", "JH - 20", "KA - 29", "KL - 32", "LD - 31", "MP - 23", "MH - 27", "MN - 14", "ME - 17", "MI - 15", "NL - 13", "OR - 21", "PY - 34", "PB - 03", "RJ - 08", "SK - 11", "TN - 33", "TS - 36", "TR - 16", "UP - 09", "UT - 05", "WB - 19"})
        Me.Lst_StateCode.FormattingEnabled = True
        Me.Lst_StateCode.Location = New System.Drawing.Point(12, 12)
        Me.Lst_StateCode.Name = "Lst_StateCode"
        Me.Lst_StateCode.Size = New System.Drawing.Size(236, 264)
        Me.Lst_StateCode.TabIndex = 0
        '
        'Btn_Close
        '
        Me.Btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Close.Location = New System.Drawing.Point(168, 284)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(80, 28)
        Me.Btn_Close.TabIndex = 1
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Frm_StateCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Btn_Close
        Me.ClientSize = New System.Drawing.Size(260, 324)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_StateCode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GST State Codes"
        Me.Controls.Add(Me.Lst_StateCode)
        Me.Controls.Add(Me.Btn_Close)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lst_StateCode As System.Windows.Forms.ListBox
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
End Class
