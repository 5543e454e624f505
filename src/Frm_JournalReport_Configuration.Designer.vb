<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_JournalReport_Configuration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_JournalReport_Configuration))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Txt_BaseCurrency = New System.Windows.Forms.TextBox()
        Me.Txt_Analysis6 = New System.Windows.Forms.TextBox()
        Me.Txt_Analysis5 = New System.Windows.Forms.TextBox()
        Me.Txt_CurrencyCode = New System.Windows.Forms.TextBox()
        Me.Txt_Analysis3 = New System.Windows.Forms.TextBox()
        Me.Txt_Analysis2 = New System.Windows.Forms.TextBox()
        Me.Txt_Analysis1 = New System.Windows.Forms.TextBox()
        Me.Txt_Analysis4 = New System.Windows.Forms.TextBox()
        Me.Txt_JobCode = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Rb_View = New System.Windows.Forms.RadioButton()
        Me.Rb_Edit = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.Txt_BaseCurrency)
        Me.GroupBox1.Controls.Add(Me.Txt_Analysis6)
        Me.GroupBox1.Controls.Add(Me.Txt_Analysis5)
        Me.GroupBox1.Controls.Add(Me.Txt_CurrencyCode)
        Me.GroupBox1.Controls.Add(Me.Txt_Analysis3)
        Me.GroupBox1.Controls.Add(Me.Txt_Analysis2)
        Me.GroupBox1.Controls.Add(Me.Txt_Analysis1)
        Me.GroupBox1.Controls.Add(Me.Txt_Analysis4)
        Me.GroupBox1.Controls.Add(Me.Txt_JobCode)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(628, 521)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Txt_BaseCurrency
        '
        Me.Txt_BaseCurrency.Location = New System.Drawing.Point(191, 429)
        Me.Txt_BaseCurrency.Name = "Txt_BaseCurrency"
        Me.Txt_BaseCurrency.Size = New System.Drawing.Size(413, 26)
        Me.Txt_BaseCurrency.TabIndex = 24
        '
        'Txt_Analysis6
        '
        Me.Txt_Analysis6.Location = New System.Drawing.Point(191, 381)
        Me.Txt_Analysis6.Name = "Txt_Analysis6"
        Me.Txt_Analysis6.Size = New System.Drawing.Size(413, 26)
        Me.Txt_Analysis6.TabIndex = 23
        '
        'Txt_Analysis5
        '
        Me.Txt_Analysis5.Location = New System.Drawing.Point(191, 333)
        Me.Txt_Analysis5.Name = "Txt_Analysis5"
        Me.Txt_Analysis5.Size = New System.Drawing.Size(413, 26)
        Me.Txt_Analysis5.TabIndex = 22
        '
        'Txt_CurrencyCode
        '
        Me.Txt_CurrencyCode.Location = New System.Drawing.Point(191, 477)
        Me.Txt_CurrencyCode.Name = "Txt_CurrencyCode"
        Me.Txt_CurrencyCode.Size = New System.Drawing.Size(413, 26)
        Me.Txt_CurrencyCode.TabIndex = 21
        '
        'Txt_Analysis3
        '
        Me.Txt_Analysis3.Location = New System.Drawing.Point(191, 242)
        Me.Txt_Analysis3.Name = "Txt_Analysis3"
        Me.Txt_Analysis3.Size = New System.Drawing.Size(413, 26)
        Me.Txt_Analysis3.TabIndex = 20
        '
        'Txt_Analysis2
        '
        Me.Txt_Analysis2.Location = New System.Drawing.Point(191, 194)
        Me.Txt_Analysis2.Name = "Txt_Analysis2"
        Me.Txt_Analysis2.Size = New System.Drawing.Size(413, 26)
        Me.Txt_Analysis2.TabIndex = 19
        '
        'Txt_Analysis1
        '
        Me.Txt_Analysis1.Location = New System.Drawing.Point(191, 146)
        Me.Txt_Analysis1.Name = "Txt_Analysis1"
        Me.Txt_Analysis1.Size = New System.Drawing.Size(413, 26)
        Me.Txt_Analysis1.TabIndex = 18
        '
        'Txt_Analysis4
        '
        Me.Txt_Analysis4.Location = New System.Drawing.Point(191, 290)
        Me.Txt_Analysis4.Name = "Txt_Analysis4"
        Me.Txt_Analysis4.Size = New System.Drawing.Size(413, 26)
        Me.Txt_Analysis4.TabIndex = 17
        '
        'Txt_JobCode
        '
        Me.Txt_JobCode.Location = New System.Drawing.Point(191, 98)
        Me.Txt_JobCode.Name = "Txt_JobCode"
        Me.Txt_JobCode.Size = New System.Drawing.Size(413, 26)
        Me.Txt_JobCode.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(27, 477)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(122, 20)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Currency Code :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(28, 429)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 20)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Base Currency :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(61, 381)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 20)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Analysis 6 :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(61, 333)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 20)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Analysis 5 :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(61, 290)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 20)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Analysis 4 :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(61, 242)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 20)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Analysis 3 :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(61, 194)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Analysis 2 :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(61, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Analysis 1 :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(64, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Job Code :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(554, 541)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 20)
        Me.Label2.TabIndex = 6
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(428, 530)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Ok.TabIndex = 76
        Me.Btn_Ok.Text = "OK"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(534, 530)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 75
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Rb_Edit)
        Me.GroupBox2.Controls.Add(Me.Rb_View)
        Me.GroupBox2.Location = New System.Drawing.Point(21, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(583, 69)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Option :"
        '
        'Rb_View
        '
        Me.Rb_View.AutoSize = True
        Me.Rb_View.Location = New System.Drawing.Point(170, 30)
        Me.Rb_View.Name = "Rb_View"
        Me.Rb_View.Size = New System.Drawing.Size(68, 24)
        Me.Rb_View.TabIndex = 0
        Me.Rb_View.Text = "View"
        Me.Rb_View.UseVisualStyleBackColor = True
        '
        'Rb_Edit
        '
        Me.Rb_Edit.AutoSize = True
        Me.Rb_Edit.Location = New System.Drawing.Point(343, 30)
        Me.Rb_Edit.Name = "Rb_Edit"
        Me.Rb_Edit.Size = New System.Drawing.Size(62, 24)
        Me.Rb_Edit.TabIndex = 1
        Me.Rb_Edit.Text = "Edit"
        Me.Rb_Edit.UseVisualStyleBackColor = True
        '
        'Frm_JournalReport_Configuration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 569)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_JournalReport_Configuration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Txt_JobCode As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Analysis4 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Analysis5 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_CurrencyCode As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Analysis3 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Analysis2 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Analysis1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_BaseCurrency As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Analysis6 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Edit As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_View As System.Windows.Forms.RadioButton
End Class
