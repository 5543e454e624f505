<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_AssesseeType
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
    'Do not edit it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_AssesseeType))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Chk_G = New System.Windows.Forms.CheckBox
        Me.Chk_J = New System.Windows.Forms.CheckBox
        Me.Chk_C = New System.Windows.Forms.CheckBox
        Me.Chk_F = New System.Windows.Forms.CheckBox
        Me.Chk_L = New System.Windows.Forms.CheckBox
        Me.Chk_T = New System.Windows.Forms.CheckBox
        Me.Chk_P = New System.Windows.Forms.CheckBox
        Me.Chk_B = New System.Windows.Forms.CheckBox
        Me.Chk_H = New System.Windows.Forms.CheckBox
        Me.Chk_A = New System.Windows.Forms.CheckBox
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox
        Me.Btn_Ok = New System.Windows.Forms.Button
        Me.Btn_Cancel = New System.Windows.Forms.Button
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chk_G)
        Me.GroupBox4.Controls.Add(Me.Chk_J)
        Me.GroupBox4.Controls.Add(Me.Chk_C)
        Me.GroupBox4.Controls.Add(Me.Chk_F)
        Me.GroupBox4.Controls.Add(Me.Chk_L)
        Me.GroupBox4.Controls.Add(Me.Chk_T)
        Me.GroupBox4.Controls.Add(Me.Chk_P)
        Me.GroupBox4.Controls.Add(Me.Chk_B)
        Me.GroupBox4.Controls.Add(Me.Chk_H)
        Me.GroupBox4.Controls.Add(Me.Chk_A)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 26)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(356, 165)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Assessee Type :"
        '
        'Chk_G
        '
        Me.Chk_G.AutoSize = True
        Me.Chk_G.Location = New System.Drawing.Point(54, 107)
        Me.Chk_G.Name = "Chk_G"
        Me.Chk_G.Size = New System.Drawing.Size(49, 17)
        Me.Chk_G.TabIndex = 31
        Me.Chk_G.Text = "Govt"
        Me.Chk_G.UseVisualStyleBackColor = True
        '
        'Chk_J
        '
        Me.Chk_J.AutoSize = True
        Me.Chk_J.Location = New System.Drawing.Point(162, 133)
        Me.Chk_J.Name = "Chk_J"
        Me.Chk_J.Size = New System.Drawing.Size(139, 17)
        Me.Chk_J.TabIndex = 30
        Me.Chk_J.Text = "Artificial Juridical Person"
        Me.Chk_J.UseVisualStyleBackColor = True
        '
        'Chk_C
        '
        Me.Chk_C.AutoSize = True
        Me.Chk_C.Location = New System.Drawing.Point(54, 29)
        Me.Chk_C.Name = "Chk_C"
        Me.Chk_C.Size = New System.Drawing.Size(70, 17)
        Me.Chk_C.TabIndex = 22
        Me.Chk_C.Text = "Company"
        Me.Chk_C.UseVisualStyleBackColor = True
        '
        'Chk_F
        '
        Me.Chk_F.AutoSize = True
        Me.Chk_F.Location = New System.Drawing.Point(54, 55)
        Me.Chk_F.Name = "Chk_F"
        Me.Chk_F.Size = New System.Drawing.Size(45, 17)
        Me.Chk_F.TabIndex = 25
        Me.Chk_F.Text = "Firm"
        Me.Chk_F.UseVisualStyleBackColor = True
        '
        'Chk_L
        '
        Me.Chk_L.AutoSize = True
        Me.Chk_L.Location = New System.Drawing.Point(162, 107)
        Me.Chk_L.Name = "Chk_L"
        Me.Chk_L.Size = New System.Drawing.Size(96, 17)
        Me.Chk_L.TabIndex = 29
        Me.Chk_L.Text = "Local Authority"
        Me.Chk_L.UseVisualStyleBackColor = True
        '
        'Chk_T
        '
        Me.Chk_T.AutoSize = True
        Me.Chk_T.Location = New System.Drawing.Point(54, 81)
        Me.Chk_T.Name = "Chk_T"
        Me.Chk_T.Size = New System.Drawing.Size(81, 17)
        Me.Chk_T.TabIndex = 27
        Me.Chk_T.Text = "AOP (Trust)"
        Me.Chk_T.UseVisualStyleBackColor = True
        '
        'Chk_P
        '
        Me.Chk_P.AutoSize = True
        Me.Chk_P.Location = New System.Drawing.Point(54, 133)
        Me.Chk_P.Name = "Chk_P"
        Me.Chk_P.Size = New System.Drawing.Size(71, 17)
        Me.Chk_P.TabIndex = 23
        Me.Chk_P.Text = "Individual"
        Me.Chk_P.UseVisualStyleBackColor = True
        '
        'Chk_B
        '
        Me.Chk_B.AutoSize = True
        Me.Chk_B.Location = New System.Drawing.Point(162, 81)
        Me.Chk_B.Name = "Chk_B"
        Me.Chk_B.Size = New System.Drawing.Size(142, 17)
        Me.Chk_B.TabIndex = 28
        Me.Chk_B.Text = "Body of Individuals (BOI)"
        Me.Chk_B.UseVisualStyleBackColor = True
        '
        'Chk_H
        '
        Me.Chk_H.AutoSize = True
        Me.Chk_H.Location = New System.Drawing.Point(162, 29)
        Me.Chk_H.Name = "Chk_H"
        Me.Chk_H.Size = New System.Drawing.Size(165, 17)
        Me.Chk_H.TabIndex = 24
        Me.Chk_H.Text = "HUF(Hindu Undivided Family)"
        Me.Chk_H.UseVisualStyleBackColor = True
        '
        'Chk_A
        '
        Me.Chk_A.AutoSize = True
        Me.Chk_A.Location = New System.Drawing.Point(162, 55)
        Me.Chk_A.Name = "Chk_A"
        Me.Chk_A.Size = New System.Drawing.Size(164, 17)
        Me.Chk_A.TabIndex = 26
        Me.Chk_A.Text = "Association of Persons (AOP)"
        Me.Chk_A.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(295, 11)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 22
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(212, 197)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 23
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(293, 197)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 24
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_AssesseeType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 226)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.GroupBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_AssesseeType"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assessee Type"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_G As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_J As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_C As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_F As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_L As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_T As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_P As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_B As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_H As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_A As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
End Class
