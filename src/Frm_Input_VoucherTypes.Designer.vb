<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_Input_VoucherTypes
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cb_PreventDuplicates = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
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
        Me.Label12 = New System.Windows.Forms.Label()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_Tally = New System.Windows.Forms.RadioButton()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(419, 382)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.DisplayStyle = CType(5, System.Windows.Forms.TabStyle)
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
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 89)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(413, 252)
        Me.TabControl1.TabIndex = 16
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Label13)
        Me.Input.Controls.Add(Me.cb_PreventDuplicates)
        Me.Input.Controls.Add(Me.Label11)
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
        Me.Input.Size = New System.Drawing.Size(405, 221)
        Me.Input.TabIndex = 0
        Me.Input.Text = "General"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(5, 10)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(47, 13)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "STEP 2:"
        '
        'cb_PreventDuplicates
        '
        Me.cb_PreventDuplicates.FormattingEnabled = True
        Me.cb_PreventDuplicates.Items.AddRange(New Object() {"Yes", "No"})
        Me.cb_PreventDuplicates.Location = New System.Drawing.Point(167, 161)
        Me.cb_PreventDuplicates.Name = "cb_PreventDuplicates"
        Me.cb_PreventDuplicates.Size = New System.Drawing.Size(209, 21)
        Me.cb_PreventDuplicates.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 164)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(103, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Prevent Duplicates :"
        '
        'txt_BeginningNum
        '
        Me.txt_BeginningNum.Location = New System.Drawing.Point(167, 196)
        Me.txt_BeginningNum.Name = "txt_BeginningNum"
        Me.txt_BeginningNum.Size = New System.Drawing.Size(102, 20)
        Me.txt_BeginningNum.TabIndex = 9
        '
        'cb_NumberingMethod
        '
        Me.cb_NumberingMethod.FormattingEnabled = True
        Me.cb_NumberingMethod.Items.AddRange(New Object() {"None", "Automatic", "Automatic (Manual Override)", "Manual", "Multi-user Auto"})
        Me.cb_NumberingMethod.Location = New System.Drawing.Point(167, 125)
        Me.cb_NumberingMethod.Name = "cb_NumberingMethod"
        Me.cb_NumberingMethod.Size = New System.Drawing.Size(209, 21)
        Me.cb_NumberingMethod.TabIndex = 8
        '
        'txt_mailingName
        '
        Me.txt_mailingName.Location = New System.Drawing.Point(167, 92)
        Me.txt_mailingName.Name = "txt_mailingName"
        Me.txt_mailingName.Size = New System.Drawing.Size(209, 20)
        Me.txt_mailingName.TabIndex = 7
        '
        'cb_Parent
        '
        Me.cb_Parent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Parent.FormattingEnabled = True
        Me.cb_Parent.Location = New System.Drawing.Point(167, 60)
        Me.cb_Parent.Name = "cb_Parent"
        Me.cb_Parent.Size = New System.Drawing.Size(209, 21)
        Me.cb_Parent.TabIndex = 6
        '
        'txt_VoucherTypeName
        '
        Me.txt_VoucherTypeName.Location = New System.Drawing.Point(167, 30)
        Me.txt_VoucherTypeName.Name = "txt_VoucherTypeName"
        Me.txt_VoucherTypeName.Size = New System.Drawing.Size(209, 20)
        Me.txt_VoucherTypeName.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 199)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Beginning Number : "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Numbering Method :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 95)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Mailing Name :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Parent :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Voucher Type Name :"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label14)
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
        Me.TabPage2.Size = New System.Drawing.Size(405, 221)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Options"
        '
        'cb_UseForExcise
        '
        Me.cb_UseForExcise.FormattingEnabled = True
        Me.cb_UseForExcise.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_UseForExcise.Location = New System.Drawing.Point(193, 159)
        Me.cb_UseForExcise.Name = "cb_UseForExcise"
        Me.cb_UseForExcise.Size = New System.Drawing.Size(76, 21)
        Me.cb_UseForExcise.TabIndex = 10
        '
        'cb_UseExciseTraderInvoice
        '
        Me.cb_UseExciseTraderInvoice.FormattingEnabled = True
        Me.cb_UseExciseTraderInvoice.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_UseExciseTraderInvoice.Location = New System.Drawing.Point(193, 129)
        Me.cb_UseExciseTraderInvoice.Name = "cb_UseExciseTraderInvoice"
        Me.cb_UseExciseTraderInvoice.Size = New System.Drawing.Size(76, 21)
        Me.cb_UseExciseTraderInvoice.TabIndex = 9
        '
        'cb_IsInvoiceTax
        '
        Me.cb_IsInvoiceTax.FormattingEnabled = True
        Me.cb_IsInvoiceTax.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_IsInvoiceTax.Location = New System.Drawing.Point(193, 99)
        Me.cb_IsInvoiceTax.Name = "cb_IsInvoiceTax"
        Me.cb_IsInvoiceTax.Size = New System.Drawing.Size(76, 21)
        Me.cb_IsInvoiceTax.TabIndex = 8
        '
        'Cb_AsMfgJournal
        '
        Me.Cb_AsMfgJournal.FormattingEnabled = True
        Me.Cb_AsMfgJournal.Items.AddRange(New Object() {"No", "Yes"})
        Me.Cb_AsMfgJournal.Location = New System.Drawing.Point(193, 69)
        Me.Cb_AsMfgJournal.Name = "Cb_AsMfgJournal"
        Me.Cb_AsMfgJournal.Size = New System.Drawing.Size(76, 21)
        Me.Cb_AsMfgJournal.TabIndex = 7
        '
        'Cb_AffectsStock
        '
        Me.Cb_AffectsStock.FormattingEnabled = True
        Me.Cb_AffectsStock.Items.AddRange(New Object() {"No", "Yes"})
        Me.Cb_AffectsStock.Location = New System.Drawing.Point(193, 39)
        Me.Cb_AffectsStock.Name = "Cb_AffectsStock"
        Me.Cb_AffectsStock.Size = New System.Drawing.Size(76, 21)
        Me.Cb_AffectsStock.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 162)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Use for Excise :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(20, 132)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Use for Excise-Trader invoice :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(20, 102)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Is Invoice Tax :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "As Mfg Journal :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Affects Stock :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.rb_XML)
        Me.GroupBox1.Controls.Add(Me.rb_Tally)
        Me.GroupBox1.Controls.Add(Me.btn_BrowseForFolder)
        Me.GroupBox1.Controls.Add(Me.txt_FolderPath)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(413, 80)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Import to : "
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(9, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "STEP 1:"
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(226, 19)
        Me.rb_XML.Name = "rb_XML"
        Me.rb_XML.Size = New System.Drawing.Size(47, 17)
        Me.rb_XML.TabIndex = 27
        Me.rb_XML.Text = "XML"
        Me.rb_XML.UseVisualStyleBackColor = True
        '
        'rb_Tally
        '
        Me.rb_Tally.AutoSize = True
        Me.rb_Tally.Checked = True
        Me.rb_Tally.Location = New System.Drawing.Point(94, 19)
        Me.rb_Tally.Name = "rb_Tally"
        Me.rb_Tally.Size = New System.Drawing.Size(47, 17)
        Me.rb_Tally.TabIndex = 26
        Me.rb_Tally.TabStop = True
        Me.rb_Tally.Text = "Tally"
        Me.rb_Tally.UseVisualStyleBackColor = True
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(289, 44)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 24
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(33, 47)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(253, 20)
        Me.txt_FolderPath.TabIndex = 25
        Me.txt_FolderPath.Visible = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.19549!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 71.80451!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 74.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 72.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Help, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Cancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Ok, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 347)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(413, 32)
        Me.TableLayoutPanel2.TabIndex = 18
        '
        'btn_Help
        '
        Me.btn_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Help.Location = New System.Drawing.Point(3, 3)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(69, 26)
        Me.btn_Help.TabIndex = 12
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Cancel.Location = New System.Drawing.Point(343, 3)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(67, 26)
        Me.btn_Cancel.TabIndex = 1
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Ok.Location = New System.Drawing.Point(269, 3)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(68, 26)
        Me.Btn_Ok.TabIndex = 0
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(7, 14)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 13)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "CUSTOMISE"
        '
        'Frm_Input_VoucherTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(416, 387)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Frm_Input_VoucherTypes"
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
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents txt_BeginningNum As System.Windows.Forms.TextBox
    Friend WithEvents cb_NumberingMethod As System.Windows.Forms.ComboBox
    Friend WithEvents txt_mailingName As System.Windows.Forms.TextBox
    Friend WithEvents cb_Parent As System.Windows.Forms.ComboBox
    Friend WithEvents txt_VoucherTypeName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cb_UseForExcise As System.Windows.Forms.ComboBox
    Friend WithEvents cb_UseExciseTraderInvoice As System.Windows.Forms.ComboBox
    Friend WithEvents cb_IsInvoiceTax As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_AsMfgJournal As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_AffectsStock As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_XML As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Tally As System.Windows.Forms.RadioButton
    Friend WithEvents btn_BrowseForFolder As System.Windows.Forms.Button
    Friend WithEvents txt_FolderPath As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cb_PreventDuplicates As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btn_Help As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As Label
End Class
