<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Customize_Tabs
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
        Me.Chk_Activate_sCAAT = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_TCTemplates = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_eCTemplates = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_TCAAT = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_eCAAT_TS = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_eCAAT_BI = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_eCAAT = New System.Windows.Forms.CheckBox()
        Me.Btn_Save = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.lbl_Note = New System.Windows.Forms.Label()
        Me.Chk_Activate_SCTemplates = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Chk_Activate_GST_CAAT = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_TCTemplates_Pro = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_eCTemplates_Pro = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_TCAAT_Pro = New System.Windows.Forms.CheckBox()
        Me.Chk_Activate_eCAAT_Pro = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rd_WinCAAT_Software = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rd_WinCAAT_Addin = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout
        Me.Panel2.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'Chk_Activate_sCAAT
        '
        Me.Chk_Activate_sCAAT.AutoSize = true
        Me.Chk_Activate_sCAAT.Enabled = false
        Me.Chk_Activate_sCAAT.Location = New System.Drawing.Point(609, 170)
        Me.Chk_Activate_sCAAT.Name = "Chk_Activate_sCAAT"
        Me.Chk_Activate_sCAAT.Size = New System.Drawing.Size(64, 17)
        Me.Chk_Activate_sCAAT.TabIndex = 25
        Me.Chk_Activate_sCAAT.Text = "S-CAAT"
        Me.Chk_Activate_sCAAT.UseVisualStyleBackColor = true
        '
        'Chk_Activate_TCTemplates
        '
        Me.Chk_Activate_TCTemplates.AutoSize = true
        Me.Chk_Activate_TCTemplates.Enabled = false
        Me.Chk_Activate_TCTemplates.Location = New System.Drawing.Point(206, 35)
        Me.Chk_Activate_TCTemplates.Name = "Chk_Activate_TCTemplates"
        Me.Chk_Activate_TCTemplates.Size = New System.Drawing.Size(97, 17)
        Me.Chk_Activate_TCTemplates.TabIndex = 24
        Me.Chk_Activate_TCTemplates.Text = "AUTO T-CAAT"
        Me.Chk_Activate_TCTemplates.UseVisualStyleBackColor = true
        '
        'Chk_Activate_eCTemplates
        '
        Me.Chk_Activate_eCTemplates.AutoSize = true
        Me.Chk_Activate_eCTemplates.Enabled = false
        Me.Chk_Activate_eCTemplates.Location = New System.Drawing.Point(579, 42)
        Me.Chk_Activate_eCTemplates.Name = "Chk_Activate_eCTemplates"
        Me.Chk_Activate_eCTemplates.Size = New System.Drawing.Size(93, 17)
        Me.Chk_Activate_eCTemplates.TabIndex = 23
        Me.Chk_Activate_eCTemplates.Text = "AUTO eCAAT"
        Me.Chk_Activate_eCTemplates.UseVisualStyleBackColor = true
        '
        'Chk_Activate_TCAAT
        '
        Me.Chk_Activate_TCAAT.AutoSize = true
        Me.Chk_Activate_TCAAT.Enabled = false
        Me.Chk_Activate_TCAAT.Location = New System.Drawing.Point(20, 35)
        Me.Chk_Activate_TCAAT.Name = "Chk_Activate_TCAAT"
        Me.Chk_Activate_TCAAT.Size = New System.Drawing.Size(64, 17)
        Me.Chk_Activate_TCAAT.TabIndex = 22
        Me.Chk_Activate_TCAAT.Text = "T-CAAT"
        Me.Chk_Activate_TCAAT.UseVisualStyleBackColor = true
        '
        'Chk_Activate_eCAAT_TS
        '
        Me.Chk_Activate_eCAAT_TS.AutoSize = true
        Me.Chk_Activate_eCAAT_TS.Enabled = false
        Me.Chk_Activate_eCAAT_TS.Location = New System.Drawing.Point(592, 147)
        Me.Chk_Activate_eCAAT_TS.Name = "Chk_Activate_eCAAT_TS"
        Me.Chk_Activate_eCAAT_TS.Size = New System.Drawing.Size(77, 17)
        Me.Chk_Activate_eCAAT_TS.TabIndex = 21
        Me.Chk_Activate_eCAAT_TS.Text = "eCAAT-TS"
        Me.Chk_Activate_eCAAT_TS.UseVisualStyleBackColor = true
        '
        'Chk_Activate_eCAAT_BI
        '
        Me.Chk_Activate_eCAAT_BI.AutoSize = true
        Me.Chk_Activate_eCAAT_BI.Enabled = false
        Me.Chk_Activate_eCAAT_BI.Location = New System.Drawing.Point(596, 124)
        Me.Chk_Activate_eCAAT_BI.Name = "Chk_Activate_eCAAT_BI"
        Me.Chk_Activate_eCAAT_BI.Size = New System.Drawing.Size(73, 17)
        Me.Chk_Activate_eCAAT_BI.TabIndex = 20
        Me.Chk_Activate_eCAAT_BI.Text = "eCAAT-BI"
        Me.Chk_Activate_eCAAT_BI.UseVisualStyleBackColor = true
        '
        'Chk_Activate_eCAAT
        '
        Me.Chk_Activate_eCAAT.AutoSize = true
        Me.Chk_Activate_eCAAT.Enabled = false
        Me.Chk_Activate_eCAAT.Location = New System.Drawing.Point(609, 19)
        Me.Chk_Activate_eCAAT.Name = "Chk_Activate_eCAAT"
        Me.Chk_Activate_eCAAT.Size = New System.Drawing.Size(63, 17)
        Me.Chk_Activate_eCAAT.TabIndex = 19
        Me.Chk_Activate_eCAAT.Text = "e-CAAT"
        Me.Chk_Activate_eCAAT.UseVisualStyleBackColor = true
        '
        'Btn_Save
        '
        Me.Btn_Save.Location = New System.Drawing.Point(240, 5)
        Me.Btn_Save.Name = "Btn_Save"
        Me.Btn_Save.Size = New System.Drawing.Size(75, 34)
        Me.Btn_Save.TabIndex = 26
        Me.Btn_Save.Text = "Save"
        Me.Btn_Save.UseVisualStyleBackColor = true
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(334, 5)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 32)
        Me.Btn_Cancel.TabIndex = 27
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = true
        '
        'lbl_Note
        '
        Me.lbl_Note.AutoSize = true
        Me.lbl_Note.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_Note.ForeColor = System.Drawing.Color.Blue
        Me.lbl_Note.Location = New System.Drawing.Point(17, 76)
        Me.lbl_Note.Name = "lbl_Note"
        Me.lbl_Note.Size = New System.Drawing.Size(396, 32)
        Me.lbl_Note.TabIndex = 28
        Me.lbl_Note.Text = "Note : You can enable/disable specific modules any time "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"during"&Global.Microsoft.VisualBasic.ChrW(32)&"the"&Global.Microsoft.VisualBasic.ChrW(32)&"valid"&Global.Microsoft.VisualBasic.ChrW(116)&"y"&Global.Microsoft.VisualBasic.ChrW(32)&"of"&Global.Microsoft.VisualBasic.ChrW(32)&"your"&Global.Microsoft.VisualBasic.ChrW(32)&"license"&Global.Microsoft.VisualBasic.ChrW(32)&"without"&Global.Microsoft.VisualBasic.ChrW(32)&"surrendering"&Global.Microsoft.VisualBasic.ChrW(32)&"your"&Global.Microsoft.VisualBasic.ChrW(32)&"license."&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Chk_Activate_SCTemplates
        '
        Me.Chk_Activate_SCTemplates.AutoSize = true
        Me.Chk_Activate_SCTemplates.Enabled = false
        Me.Chk_Activate_SCTemplates.Location = New System.Drawing.Point(576, 193)
        Me.Chk_Activate_SCTemplates.Name = "Chk_Activate_SCTemplates"
        Me.Chk_Activate_SCTemplates.Size = New System.Drawing.Size(97, 17)
        Me.Chk_Activate_SCTemplates.TabIndex = 29
        Me.Chk_Activate_SCTemplates.Text = "AUTO S-CAAT"
        Me.Chk_Activate_SCTemplates.UseVisualStyleBackColor = true
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 51!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(443, 192)
        Me.TableLayoutPanel1.TabIndex = 31
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Chk_Activate_GST_CAAT)
        Me.Panel2.Controls.Add(Me.Chk_Activate_TCTemplates_Pro)
        Me.Panel2.Controls.Add(Me.Chk_Activate_eCTemplates_Pro)
        Me.Panel2.Controls.Add(Me.Chk_Activate_TCAAT_Pro)
        Me.Panel2.Controls.Add(Me.Chk_Activate_eCAAT_Pro)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Chk_Activate_eCTemplates)
        Me.Panel2.Controls.Add(Me.Chk_Activate_TCTemplates)
        Me.Panel2.Controls.Add(Me.Chk_Activate_TCAAT)
        Me.Panel2.Controls.Add(Me.Chk_Activate_eCAAT)
        Me.Panel2.Controls.Add(Me.Chk_Activate_sCAAT)
        Me.Panel2.Controls.Add(Me.Chk_Activate_eCAAT_TS)
        Me.Panel2.Controls.Add(Me.Chk_Activate_SCTemplates)
        Me.Panel2.Controls.Add(Me.lbl_Note)
        Me.Panel2.Controls.Add(Me.Chk_Activate_eCAAT_BI)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 11)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(437, 127)
        Me.Panel2.TabIndex = 2
        '
        'Chk_Activate_GST_CAAT
        '
        Me.Chk_Activate_GST_CAAT.AutoSize = true
        Me.Chk_Activate_GST_CAAT.Enabled = false
        Me.Chk_Activate_GST_CAAT.Location = New System.Drawing.Point(594, 216)
        Me.Chk_Activate_GST_CAAT.Name = "Chk_Activate_GST_CAAT"
        Me.Chk_Activate_GST_CAAT.Size = New System.Drawing.Size(79, 17)
        Me.Chk_Activate_GST_CAAT.TabIndex = 80
        Me.Chk_Activate_GST_CAAT.Text = "GST-CAAT"
        Me.Chk_Activate_GST_CAAT.UseVisualStyleBackColor = true
        '
        'Chk_Activate_TCTemplates_Pro
        '
        Me.Chk_Activate_TCTemplates_Pro.AutoSize = true
        Me.Chk_Activate_TCTemplates_Pro.Enabled = false
        Me.Chk_Activate_TCTemplates_Pro.Location = New System.Drawing.Point(309, 35)
        Me.Chk_Activate_TCTemplates_Pro.Name = "Chk_Activate_TCTemplates_Pro"
        Me.Chk_Activate_TCTemplates_Pro.Size = New System.Drawing.Size(113, 17)
        Me.Chk_Activate_TCTemplates_Pro.TabIndex = 79
        Me.Chk_Activate_TCTemplates_Pro.Text = "AUTO T-CAATPro"
        Me.Chk_Activate_TCTemplates_Pro.UseVisualStyleBackColor = true
        Me.Chk_Activate_TCTemplates_Pro.Visible = false
        '
        'Chk_Activate_eCTemplates_Pro
        '
        Me.Chk_Activate_eCTemplates_Pro.AutoSize = true
        Me.Chk_Activate_eCTemplates_Pro.Enabled = false
        Me.Chk_Activate_eCTemplates_Pro.Location = New System.Drawing.Point(560, 91)
        Me.Chk_Activate_eCTemplates_Pro.Name = "Chk_Activate_eCTemplates_Pro"
        Me.Chk_Activate_eCTemplates_Pro.Size = New System.Drawing.Size(112, 17)
        Me.Chk_Activate_eCTemplates_Pro.TabIndex = 78
        Me.Chk_Activate_eCTemplates_Pro.Text = "AUTO eCAATPro "
        Me.Chk_Activate_eCTemplates_Pro.UseVisualStyleBackColor = true
        '
        'Chk_Activate_TCAAT_Pro
        '
        Me.Chk_Activate_TCAAT_Pro.AutoSize = true
        Me.Chk_Activate_TCAAT_Pro.Enabled = false
        Me.Chk_Activate_TCAAT_Pro.Location = New System.Drawing.Point(101, 35)
        Me.Chk_Activate_TCAAT_Pro.Name = "Chk_Activate_TCAAT_Pro"
        Me.Chk_Activate_TCAAT_Pro.Size = New System.Drawing.Size(80, 17)
        Me.Chk_Activate_TCAAT_Pro.TabIndex = 77
        Me.Chk_Activate_TCAAT_Pro.Text = "T-CAATPro"
        Me.Chk_Activate_TCAAT_Pro.UseVisualStyleBackColor = true
        '
        'Chk_Activate_eCAAT_Pro
        '
        Me.Chk_Activate_eCAAT_Pro.AutoSize = true
        Me.Chk_Activate_eCAAT_Pro.Enabled = false
        Me.Chk_Activate_eCAAT_Pro.Location = New System.Drawing.Point(596, 68)
        Me.Chk_Activate_eCAAT_Pro.Name = "Chk_Activate_eCAAT_Pro"
        Me.Chk_Activate_eCAAT_Pro.Size = New System.Drawing.Size(76, 17)
        Me.Chk_Activate_eCAAT_Pro.TabIndex = 76
        Me.Chk_Activate_eCAAT_Pro.Text = "eCAATPro"
        Me.Chk_Activate_eCAAT_Pro.UseVisualStyleBackColor = true
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(17, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "STEP 1:"
        Me.Label4.Visible = false
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_Cancel)
        Me.Panel1.Controls.Add(Me.Btn_Save)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 144)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(437, 45)
        Me.Panel1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rd_WinCAAT_Software)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Rd_WinCAAT_Addin)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(437, 2)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Disable WinCAAT :"
        '
        'Rd_WinCAAT_Software
        '
        Me.Rd_WinCAAT_Software.AutoSize = true
        Me.Rd_WinCAAT_Software.Location = New System.Drawing.Point(220, 25)
        Me.Rd_WinCAAT_Software.Name = "Rd_WinCAAT_Software"
        Me.Rd_WinCAAT_Software.Size = New System.Drawing.Size(67, 17)
        Me.Rd_WinCAAT_Software.TabIndex = 1
        Me.Rd_WinCAAT_Software.TabStop = true
        Me.Rd_WinCAAT_Software.Text = "Software"
        Me.Rd_WinCAAT_Software.UseVisualStyleBackColor = true
        Me.Rd_WinCAAT_Software.Visible = false
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(17, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 74
        Me.Label2.Text = "STEP 1:"
        Me.Label2.Visible = false
        '
        'Rd_WinCAAT_Addin
        '
        Me.Rd_WinCAAT_Addin.AutoSize = true
        Me.Rd_WinCAAT_Addin.Location = New System.Drawing.Point(84, 25)
        Me.Rd_WinCAAT_Addin.Name = "Rd_WinCAAT_Addin"
        Me.Rd_WinCAAT_Addin.Size = New System.Drawing.Size(56, 17)
        Me.Rd_WinCAAT_Addin.TabIndex = 0
        Me.Rd_WinCAAT_Addin.TabStop = true
        Me.Rd_WinCAAT_Addin.Text = "Add In"
        Me.Rd_WinCAAT_Addin.UseVisualStyleBackColor = true
        Me.Rd_WinCAAT_Addin.Visible = false
        '
        'Frm_Customize_Tabs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 192)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "Frm_Customize_Tabs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enable/Disable Module(s)"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.Panel2.ResumeLayout(false)
        Me.Panel2.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Chk_Activate_sCAAT As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_TCTemplates As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_eCTemplates As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_TCAAT As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_eCAAT_TS As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_eCAAT_BI As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_eCAAT As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Save As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents lbl_Note As System.Windows.Forms.Label
    Friend WithEvents Chk_Activate_SCTemplates As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rd_WinCAAT_Software As System.Windows.Forms.RadioButton
    Friend WithEvents Rd_WinCAAT_Addin As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Chk_Activate_TCAAT_Pro As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_eCAAT_Pro As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_TCTemplates_Pro As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_eCTemplates_Pro As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Activate_GST_CAAT As System.Windows.Forms.CheckBox
End Class
