<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_NaturalLanguage2TallyReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_NaturalLanguage2TallyReport))
        Me.Lbl_ResponseFromAI = New System.Windows.Forms.Label()
        Me.Txt_ResponseText = New System.Windows.Forms.TextBox()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Txt_NaturalLang2SQL = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Lbl_Query = New System.Windows.Forms.Label()
        Me.Btn_PreviewReport = New System.Windows.Forms.Button()
        Me.Lbl_Note = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lbl_ResponseFromAI
        '
        Me.Lbl_ResponseFromAI.AutoSize = True
        Me.Lbl_ResponseFromAI.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ResponseFromAI.Location = New System.Drawing.Point(255, 212)
        Me.Lbl_ResponseFromAI.Name = "Lbl_ResponseFromAI"
        Me.Lbl_ResponseFromAI.Size = New System.Drawing.Size(190, 25)
        Me.Lbl_ResponseFromAI.TabIndex = 15
        Me.Lbl_ResponseFromAI.Text = "Response From AI"
        '
        'Txt_ResponseText
        '
        Me.Txt_ResponseText.BackColor = System.Drawing.Color.AliceBlue
        Me.Txt_ResponseText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt_ResponseText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_ResponseText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txt_ResponseText.Location = New System.Drawing.Point(23, 253)
        Me.Txt_ResponseText.Multiline = True
        Me.Txt_ResponseText.Name = "Txt_ResponseText"
        Me.Txt_ResponseText.Size = New System.Drawing.Size(595, 355)
        Me.Txt_ResponseText.TabIndex = 13
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Cancel.Location = New System.Drawing.Point(520, 652)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(98, 34)
        Me.Btn_Cancel.TabIndex = 12
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_OK.Location = New System.Drawing.Point(23, 159)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(183, 34)
        Me.Btn_OK.TabIndex = 11
        Me.Btn_OK.Text = "Generate Response"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Txt_NaturalLang2SQL
        '
        Me.Txt_NaturalLang2SQL.BackColor = System.Drawing.Color.AliceBlue
        Me.Txt_NaturalLang2SQL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt_NaturalLang2SQL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NaturalLang2SQL.Location = New System.Drawing.Point(23, 56)
        Me.Txt_NaturalLang2SQL.Multiline = True
        Me.Txt_NaturalLang2SQL.Name = "Txt_NaturalLang2SQL"
        Me.Txt_NaturalLang2SQL.Size = New System.Drawing.Size(595, 94)
        Me.Txt_NaturalLang2SQL.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(64, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(72, 24)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_QuickTip.Location = New System.Drawing.Point(129, 652)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(98, 34)
        Me.Btn_QuickTip.TabIndex = 58
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help.Location = New System.Drawing.Point(23, 652)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(98, 34)
        Me.Btn_Help.TabIndex = 57
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Lbl_Query
        '
        Me.Lbl_Query.AutoSize = True
        Me.Lbl_Query.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Query.Location = New System.Drawing.Point(142, 14)
        Me.Lbl_Query.Name = "Lbl_Query"
        Me.Lbl_Query.Size = New System.Drawing.Size(362, 25)
        Me.Lbl_Query.TabIndex = 59
        Me.Lbl_Query.Text = "Get your Tally reports with help of AI"
        '
        'Btn_PreviewReport
        '
        Me.Btn_PreviewReport.Enabled = False
        Me.Btn_PreviewReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_PreviewReport.Location = New System.Drawing.Point(367, 652)
        Me.Btn_PreviewReport.Name = "Btn_PreviewReport"
        Me.Btn_PreviewReport.Size = New System.Drawing.Size(147, 34)
        Me.Btn_PreviewReport.TabIndex = 61
        Me.Btn_PreviewReport.Text = "Preview Report"
        Me.Btn_PreviewReport.UseVisualStyleBackColor = True
        '
        'Lbl_Note
        '
        Me.Lbl_Note.AutoSize = True
        Me.Lbl_Note.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Note.Location = New System.Drawing.Point(20, 621)
        Me.Lbl_Note.Name = "Lbl_Note"
        Me.Lbl_Note.Size = New System.Drawing.Size(579, 20)
        Me.Lbl_Note.TabIndex = 62
        Me.Lbl_Note.Text = "** Note : Please add the Fin. Start Date and End Date (dd/mm/yyyy)"
        Me.Lbl_Note.Visible = False
        '
        'Frm_NaturalLanguage2TallyReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ClientSize = New System.Drawing.Size(641, 695)
        Me.Controls.Add(Me.Lbl_Note)
        Me.Controls.Add(Me.Btn_PreviewReport)
        Me.Controls.Add(Me.Lbl_Query)
        Me.Controls.Add(Me.Lbl_ResponseFromAI)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Txt_ResponseText)
        Me.Controls.Add(Me.Txt_NaturalLang2SQL)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frm_NaturalLanguage2TallyReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AI In Tally Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lbl_ResponseFromAI As Windows.Forms.Label
    Friend WithEvents Txt_ResponseText As Windows.Forms.TextBox
    Friend WithEvents Btn_Cancel As Windows.Forms.Button
    Friend WithEvents Btn_OK As Windows.Forms.Button
    Friend WithEvents Txt_NaturalLang2SQL As Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents Btn_QuickTip As Windows.Forms.Button
    Friend WithEvents Btn_Help As Windows.Forms.Button
    Friend WithEvents Lbl_Query As Windows.Forms.Label
    Friend WithEvents Btn_PreviewReport As Windows.Forms.Button
    Friend WithEvents Lbl_Note As System.Windows.Forms.Label
End Class
