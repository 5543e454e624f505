<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_ImportVoucherTypes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.rb_Input = New System.Windows.Forms.RadioButton()
        Me.rb_CurrentWorksheet = New System.Windows.Forms.RadioButton()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.txt_BeginningNum = New System.Windows.Forms.TextBox()
        Me.cb_NumberingMethod = New System.Windows.Forms.ComboBox()
        Me.txt_mailingName = New System.Windows.Forms.TextBox()
        Me.cb_Parent = New System.Windows.Forms.ComboBox()
        Me.txt_VoucherTypeName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cb_UseForExcise = New System.Windows.Forms.ComboBox()
        Me.cb_UseExciseTraderInvoice = New System.Windows.Forms.ComboBox()
        Me.cb_IsInvoiceTax = New System.Windows.Forms.ComboBox()
        Me.Cb_AsMfgJournal = New System.Windows.Forms.ComboBox()
        Me.Cb_AffectsStock = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_Tally = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Cancel.Location = New System.Drawing.Point(334, 3)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(68, 28)
        Me.btn_Cancel.TabIndex = 15
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Ok
        '
        Me.btn_Ok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Ok.Location = New System.Drawing.Point(255, 3)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(73, 28)
        Me.btn_Ok.TabIndex = 14
        Me.btn_Ok.Text = "Ok"
        Me.btn_Ok.UseVisualStyleBackColor = True
        '
        'rb_Input
        '
        Me.rb_Input.AutoSize = True
        Me.rb_Input.Location = New System.Drawing.Point(208, 26)
        Me.rb_Input.Name = "rb_Input"
        Me.rb_Input.Size = New System.Drawing.Size(49, 17)
        Me.rb_Input.TabIndex = 13
        Me.rb_Input.Text = "Input"
        Me.rb_Input.UseVisualStyleBackColor = True
        Me.rb_Input.Visible = False
        '
        'rb_CurrentWorksheet
        '
        Me.rb_CurrentWorksheet.AutoSize = True
        Me.rb_CurrentWorksheet.Checked = True
        Me.rb_CurrentWorksheet.Location = New System.Drawing.Point(28, 26)
        Me.rb_CurrentWorksheet.Name = "rb_CurrentWorksheet"
        Me.rb_CurrentWorksheet.Size = New System.Drawing.Size(114, 17)
        Me.rb_CurrentWorksheet.TabIndex = 12
        Me.rb_CurrentWorksheet.TabStop = True
        Me.rb_CurrentWorksheet.Text = "Current Worksheet"
        Me.rb_CurrentWorksheet.UseVisualStyleBackColor = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(41, 44)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(253, 20)
        Me.txt_FolderPath.TabIndex = 21
        Me.txt_FolderPath.Visible = False
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(297, 41)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 20
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 88.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(411, 202)
        Me.TableLayoutPanel1.TabIndex = 22
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        '
        '
        '
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1.0!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 25
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Enabled = False
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 59)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(142, 12)
        Me.TabControl1.TabIndex = 15
        Me.TabControl1.Visible = False
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.txt_BeginningNum)
        Me.Input.Controls.Add(Me.cb_NumberingMethod)
        Me.Input.Controls.Add(Me.txt_mailingName)
        Me.Input.Controls.Add(Me.cb_Parent)
        Me.Input.Controls.Add(Me.txt_VoucherTypeName)
        Me.Input.Controls.Add(Me.Label5)
        Me.Input.Controls.Add(Me.Label4)
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Label2)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(134, 0)
        Me.Input.TabIndex = 0
        Me.Input.Text = "General"
        '
        'txt_BeginningNum
        '
        Me.txt_BeginningNum.Location = New System.Drawing.Point(156, 158)
        Me.txt_BeginningNum.Name = "txt_BeginningNum"
        Me.txt_BeginningNum.Size = New System.Drawing.Size(102, 20)
        Me.txt_BeginningNum.TabIndex = 9
        '
        'cb_NumberingMethod
        '
        Me.cb_NumberingMethod.FormattingEnabled = True
        Me.cb_NumberingMethod.Items.AddRange(New Object() {"None", "Automatic", "Automatic (Manual Override)", "Manual", "Multi-user Auto"})
        Me.cb_NumberingMethod.Location = New System.Drawing.Point(156, 122)
        Me.cb_NumberingMethod.Name = "cb_NumberingMethod"
        Me.cb_NumberingMethod.Size = New System.Drawing.Size(209, 21)
        Me.cb_NumberingMethod.TabIndex = 8
        '
        'txt_mailingName
        '
        Me.txt_mailingName.Location = New System.Drawing.Point(156, 89)
        Me.txt_mailingName.Name = "txt_mailingName"
        Me.txt_mailingName.Size = New System.Drawing.Size(209, 20)
        Me.txt_mailingName.TabIndex = 7
        '
        'cb_Parent
        '
        Me.cb_Parent.FormattingEnabled = True
        Me.cb_Parent.Location = New System.Drawing.Point(156, 57)
        Me.cb_Parent.Name = "cb_Parent"
        Me.cb_Parent.Size = New System.Drawing.Size(209, 21)
        Me.cb_Parent.TabIndex = 6
        '
        'txt_VoucherTypeName
        '
        Me.txt_VoucherTypeName.Location = New System.Drawing.Point(156, 27)
        Me.txt_VoucherTypeName.Name = "txt_VoucherTypeName"
        Me.txt_VoucherTypeName.Size = New System.Drawing.Size(209, 20)
        Me.txt_VoucherTypeName.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 161)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Beginning Number : "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Numbering Method :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Mailing Name :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Parent :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Voucher Type Name :"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.cb_UseForExcise)
        Me.TabPage2.Controls.Add(Me.cb_UseExciseTraderInvoice)
        Me.TabPage2.Controls.Add(Me.cb_IsInvoiceTax)
        Me.TabPage2.Controls.Add(Me.Cb_AsMfgJournal)
        Me.TabPage2.Controls.Add(Me.Cb_AffectsStock)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(134, 0)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Options"
        '
        'cb_UseForExcise
        '
        Me.cb_UseForExcise.FormattingEnabled = True
        Me.cb_UseForExcise.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_UseForExcise.Location = New System.Drawing.Point(191, 147)
        Me.cb_UseForExcise.Name = "cb_UseForExcise"
        Me.cb_UseForExcise.Size = New System.Drawing.Size(76, 21)
        Me.cb_UseForExcise.TabIndex = 10
        '
        'cb_UseExciseTraderInvoice
        '
        Me.cb_UseExciseTraderInvoice.FormattingEnabled = True
        Me.cb_UseExciseTraderInvoice.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_UseExciseTraderInvoice.Location = New System.Drawing.Point(191, 117)
        Me.cb_UseExciseTraderInvoice.Name = "cb_UseExciseTraderInvoice"
        Me.cb_UseExciseTraderInvoice.Size = New System.Drawing.Size(76, 21)
        Me.cb_UseExciseTraderInvoice.TabIndex = 9
        '
        'cb_IsInvoiceTax
        '
        Me.cb_IsInvoiceTax.FormattingEnabled = True
        Me.cb_IsInvoiceTax.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_IsInvoiceTax.Location = New System.Drawing.Point(191, 87)
        Me.cb_IsInvoiceTax.Name = "cb_IsInvoiceTax"
        Me.cb_IsInvoiceTax.Size = New System.Drawing.Size(76, 21)
        Me.cb_IsInvoiceTax.TabIndex = 8
        '
        'Cb_AsMfgJournal
        '
        Me.Cb_AsMfgJournal.FormattingEnabled = True
        Me.Cb_AsMfgJournal.Items.AddRange(New Object() {"No", "Yes"})
        Me.Cb_AsMfgJournal.Location = New System.Drawing.Point(191, 57)
        Me.Cb_AsMfgJournal.Name = "Cb_AsMfgJournal"
        Me.Cb_AsMfgJournal.Size = New System.Drawing.Size(76, 21)
        Me.Cb_AsMfgJournal.TabIndex = 7
        '
        'Cb_AffectsStock
        '
        Me.Cb_AffectsStock.FormattingEnabled = True
        Me.Cb_AffectsStock.Items.AddRange(New Object() {"No", "Yes"})
        Me.Cb_AffectsStock.Location = New System.Drawing.Point(191, 27)
        Me.Cb_AffectsStock.Name = "Cb_AffectsStock"
        Me.Cb_AffectsStock.Size = New System.Drawing.Size(76, 21)
        Me.Cb_AffectsStock.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 150)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Use for Excise :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 120)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Use for Excise-Trader invoice :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Is Invoice Tax :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "As Mfg Journal :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Affects Stock :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_CurrentWorksheet)
        Me.GroupBox1.Controls.Add(Me.rb_Input)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(405, 50)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Workbook :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rb_XML)
        Me.GroupBox2.Controls.Add(Me.rb_Tally)
        Me.GroupBox2.Controls.Add(Me.btn_BrowseForFolder)
        Me.GroupBox2.Controls.Add(Me.txt_FolderPath)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 77)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(405, 82)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import to :"
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(195, 19)
        Me.rb_XML.Name = "rb_XML"
        Me.rb_XML.Size = New System.Drawing.Size(47, 17)
        Me.rb_XML.TabIndex = 23
        Me.rb_XML.Text = "XML"
        Me.rb_XML.UseVisualStyleBackColor = True
        '
        'rb_Tally
        '
        Me.rb_Tally.AutoSize = True
        Me.rb_Tally.Checked = True
        Me.rb_Tally.Location = New System.Drawing.Point(41, 16)
        Me.rb_Tally.Name = "rb_Tally"
        Me.rb_Tally.Size = New System.Drawing.Size(47, 17)
        Me.rb_Tally.TabIndex = 22
        Me.rb_Tally.TabStop = True
        Me.rb_Tally.Text = "Tally"
        Me.rb_Tally.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.55556!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 69.44444!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 79.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Cancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Ok, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Help, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 165)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(405, 34)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'btn_Help
        '
        Me.btn_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Help.Location = New System.Drawing.Point(3, 3)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(71, 28)
        Me.btn_Help.TabIndex = 16
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'Frm_ImportVoucherTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 202)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ImportVoucherTypes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Voucher Types"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_Ok As System.Windows.Forms.Button
    Friend WithEvents rb_Input As System.Windows.Forms.RadioButton
    Friend WithEvents rb_CurrentWorksheet As System.Windows.Forms.RadioButton
    Friend WithEvents txt_FolderPath As System.Windows.Forms.TextBox
    Friend WithEvents btn_BrowseForFolder As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_BeginningNum As System.Windows.Forms.TextBox
    Friend WithEvents cb_NumberingMethod As System.Windows.Forms.ComboBox
    Friend WithEvents txt_mailingName As System.Windows.Forms.TextBox
    Friend WithEvents cb_Parent As System.Windows.Forms.ComboBox
    Friend WithEvents txt_VoucherTypeName As System.Windows.Forms.TextBox
    Friend WithEvents cb_UseForExcise As System.Windows.Forms.ComboBox
    Friend WithEvents cb_UseExciseTraderInvoice As System.Windows.Forms.ComboBox
    Friend WithEvents cb_IsInvoiceTax As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_AsMfgJournal As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_AffectsStock As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents rb_XML As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Tally As System.Windows.Forms.RadioButton
    Friend WithEvents btn_Help As System.Windows.Forms.Button
End Class
