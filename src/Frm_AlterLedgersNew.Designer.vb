<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_AlterLedgersNew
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
        Me.components = New System.ComponentModel.Container()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cb_isBillWiseON = New System.Windows.Forms.ComboBox()
        Me.Lbl_isBillWise = New System.Windows.Forms.Label()
        Me.cb_IsCostCentreOn = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cb_DrCr = New System.Windows.Forms.ComboBox()
        Me.cb_Parent = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txt_OPeningBal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_LedgerName = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_website = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_EmailId = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_MobNo = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txt_phNo = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_ContactPerson = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_Pincode = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_State = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Country = New System.Windows.Forms.TextBox()
        Me.txt_Address = New System.Windows.Forms.RichTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.cb_GstRegType = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txt_VatRegType = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_VatTinNo = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt_PanNo = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_GSTIN = New System.Windows.Forms.TextBox()
        Me.Grp_ImportTo = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_Tally = New System.Windows.Forms.RadioButton()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Grp_ImportTo.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Cancel.Location = New System.Drawing.Point(329, 3)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(77, 26)
        Me.btn_Cancel.TabIndex = 11
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Ok
        '
        Me.btn_Ok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Ok.Location = New System.Drawing.Point(242, 3)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(81, 26)
        Me.btn_Ok.TabIndex = 10
        Me.btn_Ok.Text = "Ok"
        Me.btn_Ok.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Grp_ImportTo, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 379.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(415, 485)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.VisualStudio2010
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
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 71)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(409, 373)
        Me.TabControl1.TabIndex = 14
        '
        'Input
        '
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Label6)
        Me.Input.Controls.Add(Me.cb_isBillWiseON)
        Me.Input.Controls.Add(Me.Lbl_isBillWise)
        Me.Input.Controls.Add(Me.cb_IsCostCentreOn)
        Me.Input.Controls.Add(Me.Label4)
        Me.Input.Controls.Add(Me.cb_DrCr)
        Me.Input.Controls.Add(Me.cb_Parent)
        Me.Input.Controls.Add(Me.Label25)
        Me.Input.Controls.Add(Me.Label2)
        Me.Input.Controls.Add(Me.Label26)
        Me.Input.Controls.Add(Me.txt_OPeningBal)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Controls.Add(Me.txt_LedgerName)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(3)
        Me.Input.Size = New System.Drawing.Size(401, 342)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Ledger"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(5, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 105
        Me.Label6.Text = "STEP 2:"
        '
        'cb_isBillWiseON
        '
        Me.cb_isBillWiseON.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_isBillWiseON.FormattingEnabled = True
        Me.cb_isBillWiseON.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_isBillWiseON.Location = New System.Drawing.Point(134, 234)
        Me.cb_isBillWiseON.Name = "cb_isBillWiseON"
        Me.cb_isBillWiseON.Size = New System.Drawing.Size(121, 21)
        Me.cb_isBillWiseON.TabIndex = 104
        '
        'Lbl_isBillWise
        '
        Me.Lbl_isBillWise.AutoSize = True
        Me.Lbl_isBillWise.Location = New System.Drawing.Point(26, 237)
        Me.Lbl_isBillWise.Name = "Lbl_isBillWise"
        Me.Lbl_isBillWise.Size = New System.Drawing.Size(81, 13)
        Me.Lbl_isBillWise.TabIndex = 103
        Me.Lbl_isBillWise.Text = "Is Bill-Wise On :"
        '
        'cb_IsCostCentreOn
        '
        Me.cb_IsCostCentreOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_IsCostCentreOn.FormattingEnabled = True
        Me.cb_IsCostCentreOn.Items.AddRange(New Object() {"No", "Yes"})
        Me.cb_IsCostCentreOn.Location = New System.Drawing.Point(134, 194)
        Me.cb_IsCostCentreOn.Name = "cb_IsCostCentreOn"
        Me.cb_IsCostCentreOn.Size = New System.Drawing.Size(121, 21)
        Me.cb_IsCostCentreOn.TabIndex = 102
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 197)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 13)
        Me.Label4.TabIndex = 101
        Me.Label4.Text = "Is Cost Centre On :"
        '
        'cb_DrCr
        '
        Me.cb_DrCr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DrCr.FormattingEnabled = True
        Me.cb_DrCr.Items.AddRange(New Object() {"Dr", "Cr"})
        Me.cb_DrCr.Location = New System.Drawing.Point(134, 151)
        Me.cb_DrCr.Name = "cb_DrCr"
        Me.cb_DrCr.Size = New System.Drawing.Size(121, 21)
        Me.cb_DrCr.TabIndex = 100
        '
        'cb_Parent
        '
        Me.cb_Parent.FormattingEnabled = True
        Me.cb_Parent.Location = New System.Drawing.Point(134, 75)
        Me.cb_Parent.Name = "cb_Parent"
        Me.cb_Parent.Size = New System.Drawing.Size(234, 21)
        Me.cb_Parent.TabIndex = 99
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(27, 154)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(45, 13)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "Dr / Cr :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(27, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 96
        Me.Label2.Text = "Parent :"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(27, 114)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(95, 13)
        Me.Label26.TabIndex = 53
        Me.Label26.Text = "Opening Balance :"
        '
        'txt_OPeningBal
        '
        Me.txt_OPeningBal.Location = New System.Drawing.Point(134, 111)
        Me.txt_OPeningBal.Name = "txt_OPeningBal"
        Me.txt_OPeningBal.Size = New System.Drawing.Size(234, 20)
        Me.txt_OPeningBal.TabIndex = 52
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Ledger Name :"
        '
        'txt_LedgerName
        '
        Me.txt_LedgerName.Location = New System.Drawing.Point(134, 38)
        Me.txt_LedgerName.Name = "txt_LedgerName"
        Me.txt_LedgerName.Size = New System.Drawing.Size(234, 20)
        Me.txt_LedgerName.TabIndex = 50
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.txt_website)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.txt_EmailId)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.txt_MobNo)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.txt_phNo)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.txt_ContactPerson)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.txt_Pincode)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txt_State)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.txt_Country)
        Me.TabPage2.Controls.Add(Me.txt_Address)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(401, 342)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Mailing && Contact"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(9, 7)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 13)
        Me.Label14.TabIndex = 120
        Me.Label14.Text = "CUSTOMISE"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(33, 318)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 13)
        Me.Label15.TabIndex = 119
        Me.Label15.Text = "Website :"
        '
        'txt_website
        '
        Me.txt_website.Location = New System.Drawing.Point(134, 315)
        Me.txt_website.Name = "txt_website"
        Me.txt_website.Size = New System.Drawing.Size(234, 20)
        Me.txt_website.TabIndex = 118
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(33, 283)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 115
        Me.Label13.Text = "Email ID :"
        '
        'txt_EmailId
        '
        Me.txt_EmailId.Location = New System.Drawing.Point(134, 280)
        Me.txt_EmailId.Name = "txt_EmailId"
        Me.txt_EmailId.Size = New System.Drawing.Size(234, 20)
        Me.txt_EmailId.TabIndex = 114
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(33, 248)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(84, 13)
        Me.Label11.TabIndex = 111
        Me.Label11.Text = "Mobile Number :"
        '
        'txt_MobNo
        '
        Me.txt_MobNo.Location = New System.Drawing.Point(134, 245)
        Me.txt_MobNo.Name = "txt_MobNo"
        Me.txt_MobNo.Size = New System.Drawing.Size(234, 20)
        Me.txt_MobNo.TabIndex = 110
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(33, 215)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(84, 13)
        Me.Label12.TabIndex = 109
        Me.Label12.Text = "Phone Number :"
        '
        'txt_phNo
        '
        Me.txt_phNo.Location = New System.Drawing.Point(134, 212)
        Me.txt_phNo.Name = "txt_phNo"
        Me.txt_phNo.Size = New System.Drawing.Size(234, 20)
        Me.txt_phNo.TabIndex = 108
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(33, 181)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 13)
        Me.Label9.TabIndex = 107
        Me.Label9.Text = "Contact Person :"
        '
        'txt_ContactPerson
        '
        Me.txt_ContactPerson.Location = New System.Drawing.Point(134, 178)
        Me.txt_ContactPerson.Name = "txt_ContactPerson"
        Me.txt_ContactPerson.Size = New System.Drawing.Size(234, 20)
        Me.txt_ContactPerson.TabIndex = 106
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 148)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(52, 13)
        Me.Label10.TabIndex = 105
        Me.Label10.Text = "Pincode :"
        '
        'txt_Pincode
        '
        Me.txt_Pincode.Location = New System.Drawing.Point(134, 145)
        Me.txt_Pincode.Name = "txt_Pincode"
        Me.txt_Pincode.Size = New System.Drawing.Size(234, 20)
        Me.txt_Pincode.TabIndex = 104
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(33, 115)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 103
        Me.Label7.Text = "State :"
        '
        'txt_State
        '
        Me.txt_State.Location = New System.Drawing.Point(134, 112)
        Me.txt_State.Name = "txt_State"
        Me.txt_State.Size = New System.Drawing.Size(234, 20)
        Me.txt_State.TabIndex = 102
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(33, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 101
        Me.Label8.Text = "Country :"
        '
        'txt_Country
        '
        Me.txt_Country.Location = New System.Drawing.Point(134, 80)
        Me.txt_Country.Name = "txt_Country"
        Me.txt_Country.Size = New System.Drawing.Size(234, 20)
        Me.txt_Country.TabIndex = 100
        '
        'txt_Address
        '
        Me.txt_Address.Location = New System.Drawing.Point(134, 27)
        Me.txt_Address.Name = "txt_Address"
        Me.txt_Address.Size = New System.Drawing.Size(234, 41)
        Me.txt_Address.TabIndex = 1
        Me.txt_Address.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(33, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Address :"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.cb_GstRegType)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.txt_VatRegType)
        Me.TabPage3.Controls.Add(Me.Label22)
        Me.TabPage3.Controls.Add(Me.txt_VatTinNo)
        Me.TabPage3.Controls.Add(Me.Label18)
        Me.TabPage3.Controls.Add(Me.txt_PanNo)
        Me.TabPage3.Controls.Add(Me.Label20)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.txt_GSTIN)
        Me.TabPage3.Location = New System.Drawing.Point(4, 27)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(401, 342)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Tax Registeration"
        '
        'cb_GstRegType
        '
        Me.cb_GstRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_GstRegType.FormattingEnabled = True
        Me.cb_GstRegType.Items.AddRange(New Object() {"Unknown", "Composition", "Consumer", "Regular", "Unregistered"})
        Me.cb_GstRegType.Location = New System.Drawing.Point(129, 87)
        Me.cb_GstRegType.Name = "cb_GstRegType"
        Me.cb_GstRegType.Size = New System.Drawing.Size(234, 21)
        Me.cb_GstRegType.TabIndex = 143
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(27, 198)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(84, 13)
        Me.Label24.TabIndex = 142
        Me.Label24.Text = "VAT Reg Type :"
        '
        'txt_VatRegType
        '
        Me.txt_VatRegType.Location = New System.Drawing.Point(129, 195)
        Me.txt_VatRegType.Name = "txt_VatRegType"
        Me.txt_VatRegType.Size = New System.Drawing.Size(234, 20)
        Me.txt_VatRegType.TabIndex = 141
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(27, 161)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 13)
        Me.Label22.TabIndex = 140
        Me.Label22.Text = "VAT Tin :"
        '
        'txt_VatTinNo
        '
        Me.txt_VatTinNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_VatTinNo.Location = New System.Drawing.Point(129, 158)
        Me.txt_VatTinNo.Name = "txt_VatTinNo"
        Me.txt_VatTinNo.Size = New System.Drawing.Size(234, 20)
        Me.txt_VatTinNo.TabIndex = 139
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(27, 125)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(35, 13)
        Me.Label18.TabIndex = 134
        Me.Label18.Text = "PAN :"
        '
        'txt_PanNo
        '
        Me.txt_PanNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_PanNo.Location = New System.Drawing.Point(129, 122)
        Me.txt_PanNo.Name = "txt_PanNo"
        Me.txt_PanNo.Size = New System.Drawing.Size(234, 20)
        Me.txt_PanNo.TabIndex = 133
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(27, 90)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(85, 13)
        Me.Label20.TabIndex = 124
        Me.Label20.Text = "GST Reg Type :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(27, 54)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(46, 13)
        Me.Label17.TabIndex = 122
        Me.Label17.Text = "GSTIN :"
        '
        'txt_GSTIN
        '
        Me.txt_GSTIN.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_GSTIN.Location = New System.Drawing.Point(129, 51)
        Me.txt_GSTIN.Name = "txt_GSTIN"
        Me.txt_GSTIN.Size = New System.Drawing.Size(234, 20)
        Me.txt_GSTIN.TabIndex = 121
        '
        'Grp_ImportTo
        '
        Me.Grp_ImportTo.Controls.Add(Me.Label5)
        Me.Grp_ImportTo.Controls.Add(Me.rb_XML)
        Me.Grp_ImportTo.Controls.Add(Me.rb_Tally)
        Me.Grp_ImportTo.Controls.Add(Me.btn_BrowseForFolder)
        Me.Grp_ImportTo.Controls.Add(Me.txt_FolderPath)
        Me.Grp_ImportTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grp_ImportTo.Enabled = False
        Me.Grp_ImportTo.Location = New System.Drawing.Point(3, 3)
        Me.Grp_ImportTo.Name = "Grp_ImportTo"
        Me.Grp_ImportTo.Size = New System.Drawing.Size(409, 62)
        Me.Grp_ImportTo.TabIndex = 15
        Me.Grp_ImportTo.TabStop = False
        Me.Grp_ImportTo.Text = "Import to :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(9, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "STEP 1:"
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(239, 16)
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
        Me.rb_Tally.Location = New System.Drawing.Point(108, 15)
        Me.rb_Tally.Name = "rb_Tally"
        Me.rb_Tally.Size = New System.Drawing.Size(47, 17)
        Me.rb_Tally.TabIndex = 26
        Me.rb_Tally.TabStop = True
        Me.rb_Tally.Text = "Tally"
        Me.rb_Tally.UseVisualStyleBackColor = True
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(292, 36)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 24
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(49, 38)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(237, 20)
        Me.txt_FolderPath.TabIndex = 25
        Me.txt_FolderPath.Visible = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 73.31288!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.68712!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Ok, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_Cancel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Help, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 450)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(409, 32)
        Me.TableLayoutPanel2.TabIndex = 13
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(3, 3)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 26)
        Me.Btn_Help.TabIndex = 105
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Blue
        Me.Label16.Location = New System.Drawing.Point(9, 7)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 144
        Me.Label16.Text = "CUSTOMISE"
        '
        'Frm_AlterLedgersNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(418, 488)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_AlterLedgersNew"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Ledgers"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Grp_ImportTo.ResumeLayout(False)
        Me.Grp_ImportTo.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_Ok As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txt_OPeningBal As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_LedgerName As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Address As System.Windows.Forms.RichTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Country As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txt_State As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_Pincode As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_ContactPerson As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txt_phNo As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_MobNo As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txt_EmailId As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_website As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txt_GSTIN As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txt_PanNo As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt_VatTinNo As System.Windows.Forms.TextBox
    Friend WithEvents txt_VatRegType As System.Windows.Forms.TextBox
    Friend WithEvents cb_Parent As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cb_DrCr As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_ImportTo As System.Windows.Forms.GroupBox
    Friend WithEvents rb_XML As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Tally As System.Windows.Forms.RadioButton
    Friend WithEvents btn_BrowseForFolder As System.Windows.Forms.Button
    Friend WithEvents txt_FolderPath As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cb_GstRegType As System.Windows.Forms.ComboBox
    Friend WithEvents cb_IsCostCentreOn As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cb_isBillWiseON As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_isBillWise As System.Windows.Forms.Label
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label16 As Label
End Class
