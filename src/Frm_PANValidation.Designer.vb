Partial Class Frm_PANValidation
    Inherits System.Windows.Forms.Form

    Friend WithEvents RB_PAN As RadioButton
    Friend WithEvents RB_TAN As RadioButton
    Friend WithEvents RB_TIN As RadioButton
    Friend WithEvents RB_Others As RadioButton
    Friend WithEvents Grp_PAN As GroupBox
    Friend WithEvents Btn_Ok As Button
    Friend WithEvents Btn_Close As Button
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Cbo_PanField As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Chk_G As CheckBox
    Friend WithEvents Chk_J As CheckBox
    Friend WithEvents Chk_L As CheckBox
    Friend WithEvents Chk_B As CheckBox
    Friend WithEvents Chk_T As CheckBox
    Friend WithEvents Chk_A As CheckBox
    Friend WithEvents Chk_F As CheckBox
    Friend WithEvents Chk_H As CheckBox
    Friend WithEvents Chk_P As CheckBox
    Friend WithEvents Chk_C As CheckBox
    Friend WithEvents ChkBox1_SelectAll As CheckBox
    Friend WithEvents Grp_TAN As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Cbo_TanFields As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Txt_TanCityState As TextBox
    Friend WithEvents RB2_Specified As RadioButton
    Friend WithEvents RB1_All As RadioButton
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Txt_TanDeductor As TextBox
    Friend WithEvents RBtn2_Specified As RadioButton
    Friend WithEvents RBtn1_All As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Grp_Others As GroupBox
    Friend WithEvents Cbo_OtherField As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Nud_OtherNoOFChar As NumericUpDown
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Txt_OthersDefaultFormat As TextBox
    Friend WithEvents Nud_OtherEndPos As NumericUpDown
    Friend WithEvents Nud_OtherStartPos As NumericUpDown
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Txt_OthersValue As TextBox
    Friend WithEvents Btn_Add As Button
    Friend WithEvents Txt_FinalFormat As TextBox
    Friend WithEvents Dgv_Others As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IncludeAll = New System.Windows.Forms.CheckBox()
        Me.Chk_AssessType = New System.Windows.Forms.CheckBox()
        Me.Rb_Select_StateCode = New System.Windows.Forms.RadioButton()
        Me.Rb_All_StateCode = New System.Windows.Forms.RadioButton()
        Me.Rb_Select_Assess_Type = New System.Windows.Forms.RadioButton()
        Me.Rb_All_Assess_Type = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Chk_ShowStateCode = New System.Windows.Forms.CheckBox()
        Me.Btn_ViewPattern = New System.Windows.Forms.Button()
        Me.Grp_ResultOption = New System.Windows.Forms.GroupBox()
        Me.Rb_ExcelSheet = New System.Windows.Forms.RadioButton()
        Me.Rb_ResultForm = New System.Windows.Forms.RadioButton()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.RBtn_Single = New System.Windows.Forms.RadioButton()
        Me.RBtn_Multiple = New System.Windows.Forms.RadioButton()
        Me.Starting_Position = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ending_Position = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValiType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_ShowValidPatternOnly = New System.Windows.Forms.RadioButton()
        Me.Rb_ShowInvalidPatternOnly = New System.Windows.Forms.RadioButton()
        Me.Rb_ShowBoth = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GrpBoxAnalysisClassifyAccumulateDummy = New System.Windows.Forms.GroupBox()
        Me.TabSelect = New System.Windows.Forms.TabPage()
        Me.Chk_LstSelFldSelAll = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Lst_SelInputFld = New System.Windows.Forms.CheckedListBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabCondition = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GrpBoxAnalysisClassifyConditionRngedummy = New System.Windows.Forms.GroupBox()
        Me.GrpBoxRangeDummy = New System.Windows.Forms.GroupBox()
        Me.txtTo = New System.Windows.Forms.NumericUpDown()
        Me.txtFrom = New System.Windows.Forms.NumericUpDown()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.OptRange = New System.Windows.Forms.RadioButton()
        Me.OptAll = New System.Windows.Forms.RadioButton()
        Me.GrpBoxConditionDummy = New System.Windows.Forms.GroupBox()
        Me.lblEnterQuery = New System.Windows.Forms.Label()
        Me.txtCondition = New System.Windows.Forms.TextBox()
        Me.CmdFX = New System.Windows.Forms.Button()
        Me.Grp_GSTIN = New System.Windows.Forms.GroupBox()
        Me.Chk_G1 = New System.Windows.Forms.CheckBox()
        Me.Chk_J1 = New System.Windows.Forms.CheckBox()
        Me.Chk_L1 = New System.Windows.Forms.CheckBox()
        Me.Chk_B1 = New System.Windows.Forms.CheckBox()
        Me.Chk_T1 = New System.Windows.Forms.CheckBox()
        Me.Chk_A1 = New System.Windows.Forms.CheckBox()
        Me.Chk_F1 = New System.Windows.Forms.CheckBox()
        Me.Chk_H1 = New System.Windows.Forms.CheckBox()
        Me.Chk_P1 = New System.Windows.Forms.CheckBox()
        Me.Chk_C1 = New System.Windows.Forms.CheckBox()
        Me.Cbo_StateCode = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Cbo_GSTINField = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Rb_GSTIN = New System.Windows.Forms.RadioButton()
        Me.Rb_Aadhaar = New System.Windows.Forms.RadioButton()
        Me.Grp_Aadhaar = New System.Windows.Forms.GroupBox()
        Me.Cbo_Aadhaar = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Chk_Select = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Cbo_Cond = New System.Windows.Forms.ComboBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Chk_TemporaryID = New System.Windows.Forms.CheckBox()
        Me.Chk_TaxReturnPreparer = New System.Windows.Forms.CheckBox()
        Me.Chk_OtherNotofiedPersons = New System.Windows.Forms.CheckBox()
        Me.Chk_UnBodies = New System.Windows.Forms.CheckBox()
        Me.Chk_NonResidentForeigntaxpayers = New System.Windows.Forms.CheckBox()
        Me.Chk_TaxDeductor = New System.Windows.Forms.CheckBox()
        Me.Chk_TaxCollector = New System.Windows.Forms.CheckBox()
        Me.Chk_InputServiceDistributor = New System.Windows.Forms.CheckBox()
        Me.Chk_Normal = New System.Windows.Forms.CheckBox()
        Me.RB_PAN = New System.Windows.Forms.RadioButton()
        Me.RB_TAN = New System.Windows.Forms.RadioButton()
        Me.RB_TIN = New System.Windows.Forms.RadioButton()
        Me.RB_Others = New System.Windows.Forms.RadioButton()
        Me.Grp_PAN = New System.Windows.Forms.GroupBox()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Cbo_PanField = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Chk_G = New System.Windows.Forms.CheckBox()
        Me.Chk_J = New System.Windows.Forms.CheckBox()
        Me.Chk_L = New System.Windows.Forms.CheckBox()
        Me.Chk_B = New System.Windows.Forms.CheckBox()
        Me.Chk_T = New System.Windows.Forms.CheckBox()
        Me.Chk_A = New System.Windows.Forms.CheckBox()
        Me.Chk_F = New System.Windows.Forms.CheckBox()
        Me.Chk_H = New System.Windows.Forms.CheckBox()
        Me.Chk_P = New System.Windows.Forms.CheckBox()
        Me.Chk_C = New System.Windows.Forms.CheckBox()
        Me.ChkBox1_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Grp_TAN = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Cbo_TanFields = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Txt_TanCityState = New System.Windows.Forms.TextBox()
        Me.RB2_Specified = New System.Windows.Forms.RadioButton()
        Me.RB1_All = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Txt_TanDeductor = New System.Windows.Forms.TextBox()
        Me.RBtn2_Specified = New System.Windows.Forms.RadioButton()
        Me.RBtn1_All = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Grp_Others = New System.Windows.Forms.GroupBox()
        Me.Cbo_OtherField = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Nud_OtherNoOFChar = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Txt_OthersDefaultFormat = New System.Windows.Forms.TextBox()
        Me.Nud_OtherEndPos = New System.Windows.Forms.NumericUpDown()
        Me.Nud_OtherStartPos = New System.Windows.Forms.NumericUpDown()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Txt_OthersValue = New System.Windows.Forms.TextBox()
        Me.Btn_Add = New System.Windows.Forms.Button()
        Me.Txt_FinalFormat = New System.Windows.Forms.TextBox()
        Me.Dgv_Others = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GrpBoxAnalysisClassifyAccumulateDummy.SuspendLayout()
        Me.Grp_PAN.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Grp_TAN.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_Others.SuspendLayout()
        Me.Grp_GSTIN.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Grp_Aadhaar.SuspendLayout()
        Me.Grp_ResultOption.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabSelect.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabCondition.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GrpBoxAnalysisClassifyConditionRngedummy.SuspendLayout()
        Me.GrpBoxRangeDummy.SuspendLayout()
        Me.GrpBoxConditionDummy.SuspendLayout()
        Me.SuspendLayout()
        '
        'Starting_Position
        '
        Me.Starting_Position.HeaderText = "Starting Position"
        Me.Starting_Position.Name = "Starting_Position"
        '
        'Ending_Position
        '
        Me.Ending_Position.HeaderText = "Ending Position"
        Me.Ending_Position.Name = "Ending_Position"
        '
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        '
        'ValiType
        '
        Me.ValiType.HeaderText = "Validation Type"
        Me.ValiType.Name = "ValiType"
        '
        'TabControl1
        '
        Me.TabControl1.Location = New System.Drawing.Point(10, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(1020, 521)
        Me.Controls.Add(Me.TabControl1)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1040, 10)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(110, 116)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.RowCount = 1
        Me.Controls.Add(Me.TableLayoutPanel1)
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(1040, 132)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(90, 28)
        Me.Controls.Add(Me.Btn_QuickTip)
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(10, 10)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Text = "OK"
        Me.Btn_Ok.Size = New System.Drawing.Size(90, 28)
        Me.TableLayoutPanel1.Controls.Add(Me.Btn_Ok)
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(10, 44)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.Size = New System.Drawing.Size(90, 28)
        Me.TableLayoutPanel1.Controls.Add(Me.Btn_Help)
        '
        'Btn_Close
        '
        Me.Btn_Close.Location = New System.Drawing.Point(10, 78)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.Size = New System.Drawing.Size(90, 28)
        Me.TableLayoutPanel1.Controls.Add(Me.Btn_Close)
        '
        'Input
        '
        Me.Input.Text = "Input"
        Me.Input.Name = "Input"
        Me.Input.Size = New System.Drawing.Size(1010, 491)
        Me.Input.UseVisualStyleBackColor = True
        Me.TabControl1.Controls.Add(Me.Input)
        '
        'TabSelect
        '
        Me.TabSelect.Text = "Select"
        Me.TabSelect.Name = "TabSelect"
        Me.TabSelect.Size = New System.Drawing.Size(1010, 491)
        Me.TabSelect.UseVisualStyleBackColor = True
        Me.TabControl1.Controls.Add(Me.TabSelect)
        '
        'TabCondition
        '
        Me.TabCondition.Text = "Condition"
        Me.TabCondition.Name = "TabCondition"
        Me.TabCondition.Size = New System.Drawing.Size(1010, 491)
        Me.TabCondition.UseVisualStyleBackColor = True
        Me.TabControl1.Controls.Add(Me.TabCondition)
        '
        'GrpBoxAnalysisClassifyAccumulateDummy
        '
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Location = New System.Drawing.Point(10, 10)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Name = "GrpBoxAnalysisClassifyAccumulateDummy"
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Text = "Validate"
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Size = New System.Drawing.Size(170, 186)
        Me.Input.Controls.Add(Me.GrpBoxAnalysisClassifyAccumulateDummy)
        '
        'Grp_ResultOption
        '
        Me.Grp_ResultOption.Location = New System.Drawing.Point(10, 202)
        Me.Grp_ResultOption.Name = "Grp_ResultOption"
        Me.Grp_ResultOption.Text = "Result"
        Me.Grp_ResultOption.Size = New System.Drawing.Size(170, 78)
        Me.Input.Controls.Add(Me.Grp_ResultOption)
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(10, 286)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Text = "Show"
        Me.GroupBox7.Size = New System.Drawing.Size(170, 105)
        Me.Input.Controls.Add(Me.GroupBox7)
        '
        'Grp_PAN
        '
        Me.Grp_PAN.Location = New System.Drawing.Point(190, 10)
        Me.Grp_PAN.Name = "Grp_PAN"
        Me.Grp_PAN.Text = "PAN"
        Me.Grp_PAN.Size = New System.Drawing.Size(420, 432)
        Me.Input.Controls.Add(Me.Grp_PAN)
        '
        'Grp_TAN
        '
        Me.Grp_TAN.Location = New System.Drawing.Point(190, 10)
        Me.Grp_TAN.Name = "Grp_TAN"
        Me.Grp_TAN.Text = "TAN"
        Me.Grp_TAN.Size = New System.Drawing.Size(240, 393)
        Me.Input.Controls.Add(Me.Grp_TAN)
        '
        'Grp_Others
        '
        Me.Grp_Others.Location = New System.Drawing.Point(190, 10)
        Me.Grp_Others.Name = "Grp_Others"
        Me.Grp_Others.Text = "Others"
        Me.Grp_Others.Size = New System.Drawing.Size(810, 471)
        Me.Input.Controls.Add(Me.Grp_Others)
        '
        'Grp_GSTIN
        '
        Me.Grp_GSTIN.Location = New System.Drawing.Point(190, 10)
        Me.Grp_GSTIN.Name = "Grp_GSTIN"
        Me.Grp_GSTIN.Text = "GSTIN"
        Me.Grp_GSTIN.Size = New System.Drawing.Size(600, 351)
        Me.Input.Controls.Add(Me.Grp_GSTIN)
        '
        'Grp_Aadhaar
        '
        Me.Grp_Aadhaar.Location = New System.Drawing.Point(190, 10)
        Me.Grp_Aadhaar.Name = "Grp_Aadhaar"
        Me.Grp_Aadhaar.Text = "Aadhaar"
        Me.Grp_Aadhaar.Size = New System.Drawing.Size(240, 77)
        Me.Input.Controls.Add(Me.Grp_Aadhaar)
        '
        'RB_PAN
        '
        Me.RB_PAN.Location = New System.Drawing.Point(10, 20)
        Me.RB_PAN.Name = "RB_PAN"
        Me.RB_PAN.AutoSize = True
        Me.RB_PAN.Text = "PAN"
        Me.RB_PAN.Size = New System.Drawing.Size(150, 21)
        Me.RB_PAN.Checked = True
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RB_PAN)
        '
        'RB_TAN
        '
        Me.RB_TAN.Location = New System.Drawing.Point(10, 47)
        Me.RB_TAN.Name = "RB_TAN"
        Me.RB_TAN.AutoSize = True
        Me.RB_TAN.Text = "TAN"
        Me.RB_TAN.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RB_TAN)
        '
        'RB_TIN
        '
        Me.RB_TIN.Location = New System.Drawing.Point(10, 74)
        Me.RB_TIN.Name = "RB_TIN"
        Me.RB_TIN.AutoSize = True
        Me.RB_TIN.Text = "TIN"
        Me.RB_TIN.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RB_TIN)
        '
        'RB_Others
        '
        Me.RB_Others.Location = New System.Drawing.Point(10, 101)
        Me.RB_Others.Name = "RB_Others"
        Me.RB_Others.AutoSize = True
        Me.RB_Others.Text = "Others"
        Me.RB_Others.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RB_Others)
        '
        'Rb_GSTIN
        '
        Me.Rb_GSTIN.Location = New System.Drawing.Point(10, 128)
        Me.Rb_GSTIN.Name = "Rb_GSTIN"
        Me.Rb_GSTIN.AutoSize = True
        Me.Rb_GSTIN.Text = "GSTIN"
        Me.Rb_GSTIN.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_GSTIN)
        '
        'Rb_Aadhaar
        '
        Me.Rb_Aadhaar.Location = New System.Drawing.Point(10, 155)
        Me.Rb_Aadhaar.Name = "Rb_Aadhaar"
        Me.Rb_Aadhaar.AutoSize = True
        Me.Rb_Aadhaar.Text = "Aadhaar"
        Me.Rb_Aadhaar.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_Aadhaar)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "PAN Column"
        Me.Label1.Size = New System.Drawing.Size(120, 17)
        Me.Grp_PAN.Controls.Add(Me.Label1)
        '
        'Cbo_PanField
        '
        Me.Cbo_PanField.Location = New System.Drawing.Point(10, 43)
        Me.Cbo_PanField.Name = "Cbo_PanField"
        Me.Cbo_PanField.Size = New System.Drawing.Size(220, 24)
        Me.Grp_PAN.Controls.Add(Me.Cbo_PanField)
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(240, 20)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Text = "Assessee Type (4th character)"
        Me.GroupBox4.Size = New System.Drawing.Size(170, 402)
        Me.Grp_PAN.Controls.Add(Me.GroupBox4)
        '
        'Rb_All_Assess_Type
        '
        Me.Rb_All_Assess_Type.Location = New System.Drawing.Point(10, 20)
        Me.Rb_All_Assess_Type.Name = "Rb_All_Assess_Type"
        Me.Rb_All_Assess_Type.AutoSize = True
        Me.Rb_All_Assess_Type.Text = "All"
        Me.Rb_All_Assess_Type.Size = New System.Drawing.Size(150, 21)
        Me.Rb_All_Assess_Type.Checked = True
        Me.GroupBox4.Controls.Add(Me.Rb_All_Assess_Type)
        '
        'Rb_Select_Assess_Type
        '
        Me.Rb_Select_Assess_Type.Location = New System.Drawing.Point(10, 47)
        Me.Rb_Select_Assess_Type.Name = "Rb_Select_Assess_Type"
        Me.Rb_Select_Assess_Type.AutoSize = True
        Me.Rb_Select_Assess_Type.Text = "Selected"
        Me.Rb_Select_Assess_Type.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Rb_Select_Assess_Type)
        '
        'Chk_AssessType
        '
        Me.Chk_AssessType.Location = New System.Drawing.Point(10, 74)
        Me.Chk_AssessType.Name = "Chk_AssessType"
        Me.Chk_AssessType.AutoSize = True
        Me.Chk_AssessType.Text = "AssessType"
        Me.Chk_AssessType.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_AssessType)
        '
        'ChkBox1_SelectAll
        '
        Me.ChkBox1_SelectAll.Location = New System.Drawing.Point(10, 101)
        Me.ChkBox1_SelectAll.Name = "ChkBox1_SelectAll"
        Me.ChkBox1_SelectAll.AutoSize = True
        Me.ChkBox1_SelectAll.Text = "Select All"
        Me.ChkBox1_SelectAll.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.ChkBox1_SelectAll)
        '
        'Chk_C
        '
        Me.Chk_C.Location = New System.Drawing.Point(10, 128)
        Me.Chk_C.Name = "Chk_C"
        Me.Chk_C.AutoSize = True
        Me.Chk_C.Text = "C"
        Me.Chk_C.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_C)
        '
        'Chk_P
        '
        Me.Chk_P.Location = New System.Drawing.Point(10, 155)
        Me.Chk_P.Name = "Chk_P"
        Me.Chk_P.AutoSize = True
        Me.Chk_P.Text = "P"
        Me.Chk_P.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_P)
        '
        'Chk_H
        '
        Me.Chk_H.Location = New System.Drawing.Point(10, 182)
        Me.Chk_H.Name = "Chk_H"
        Me.Chk_H.AutoSize = True
        Me.Chk_H.Text = "H"
        Me.Chk_H.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_H)
        '
        'Chk_F
        '
        Me.Chk_F.Location = New System.Drawing.Point(10, 209)
        Me.Chk_F.Name = "Chk_F"
        Me.Chk_F.AutoSize = True
        Me.Chk_F.Text = "F"
        Me.Chk_F.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_F)
        '
        'Chk_A
        '
        Me.Chk_A.Location = New System.Drawing.Point(10, 236)
        Me.Chk_A.Name = "Chk_A"
        Me.Chk_A.AutoSize = True
        Me.Chk_A.Text = "A"
        Me.Chk_A.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_A)
        '
        'Chk_T
        '
        Me.Chk_T.Location = New System.Drawing.Point(10, 263)
        Me.Chk_T.Name = "Chk_T"
        Me.Chk_T.AutoSize = True
        Me.Chk_T.Text = "T"
        Me.Chk_T.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_T)
        '
        'Chk_B
        '
        Me.Chk_B.Location = New System.Drawing.Point(10, 290)
        Me.Chk_B.Name = "Chk_B"
        Me.Chk_B.AutoSize = True
        Me.Chk_B.Text = "B"
        Me.Chk_B.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_B)
        '
        'Chk_L
        '
        Me.Chk_L.Location = New System.Drawing.Point(10, 317)
        Me.Chk_L.Name = "Chk_L"
        Me.Chk_L.AutoSize = True
        Me.Chk_L.Text = "L"
        Me.Chk_L.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_L)
        '
        'Chk_J
        '
        Me.Chk_J.Location = New System.Drawing.Point(10, 344)
        Me.Chk_J.Name = "Chk_J"
        Me.Chk_J.AutoSize = True
        Me.Chk_J.Text = "J"
        Me.Chk_J.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_J)
        '
        'Chk_G
        '
        Me.Chk_G.Location = New System.Drawing.Point(10, 371)
        Me.Chk_G.Name = "Chk_G"
        Me.Chk_G.AutoSize = True
        Me.Chk_G.Text = "G"
        Me.Chk_G.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox4.Controls.Add(Me.Chk_G)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "TAN Column"
        Me.Label5.Size = New System.Drawing.Size(120, 17)
        Me.Grp_TAN.Controls.Add(Me.Label5)
        '
        'Cbo_TanFields
        '
        Me.Cbo_TanFields.Location = New System.Drawing.Point(10, 43)
        Me.Cbo_TanFields.Name = "Cbo_TanFields"
        Me.Cbo_TanFields.Size = New System.Drawing.Size(220, 24)
        Me.Grp_TAN.Controls.Add(Me.Cbo_TanFields)
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(10, 73)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "City / State (1st to 3rd characters)"
        Me.GroupBox1.Size = New System.Drawing.Size(220, 152)
        Me.Grp_TAN.Controls.Add(Me.GroupBox1)
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(10, 231)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Text = "Deductor (5th character)"
        Me.GroupBox2.Size = New System.Drawing.Size(220, 152)
        Me.Grp_TAN.Controls.Add(Me.GroupBox2)
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.AutoSize = True
        Me.Label8.Text = "First three characters"
        Me.Label8.Size = New System.Drawing.Size(120, 17)
        Me.GroupBox1.Controls.Add(Me.Label8)
        '
        'RB1_All
        '
        Me.RB1_All.Location = New System.Drawing.Point(10, 43)
        Me.RB1_All.Name = "RB1_All"
        Me.RB1_All.AutoSize = True
        Me.RB1_All.Text = "All"
        Me.RB1_All.Size = New System.Drawing.Size(150, 21)
        Me.RB1_All.Checked = True
        Me.GroupBox1.Controls.Add(Me.RB1_All)
        '
        'RB2_Specified
        '
        Me.RB2_Specified.Location = New System.Drawing.Point(10, 70)
        Me.RB2_Specified.Name = "RB2_Specified"
        Me.RB2_Specified.AutoSize = True
        Me.RB2_Specified.Text = "Specified"
        Me.RB2_Specified.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox1.Controls.Add(Me.RB2_Specified)
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(10, 97)
        Me.Label11.Name = "Label11"
        Me.Label11.AutoSize = True
        Me.Label11.Text = "City / State"
        Me.Label11.Size = New System.Drawing.Size(120, 17)
        Me.GroupBox1.Controls.Add(Me.Label11)
        '
        'Txt_TanCityState
        '
        Me.Txt_TanCityState.Location = New System.Drawing.Point(10, 120)
        Me.Txt_TanCityState.Name = "Txt_TanCityState"
        Me.Txt_TanCityState.Size = New System.Drawing.Size(200, 22)
        Me.GroupBox1.Controls.Add(Me.Txt_TanCityState)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.AutoSize = True
        Me.Label9.Text = "Fifth character"
        Me.Label9.Size = New System.Drawing.Size(120, 17)
        Me.GroupBox2.Controls.Add(Me.Label9)
        '
        'RBtn1_All
        '
        Me.RBtn1_All.Location = New System.Drawing.Point(10, 43)
        Me.RBtn1_All.Name = "RBtn1_All"
        Me.RBtn1_All.AutoSize = True
        Me.RBtn1_All.Text = "All"
        Me.RBtn1_All.Size = New System.Drawing.Size(150, 21)
        Me.RBtn1_All.Checked = True
        Me.GroupBox2.Controls.Add(Me.RBtn1_All)
        '
        'RBtn2_Specified
        '
        Me.RBtn2_Specified.Location = New System.Drawing.Point(10, 70)
        Me.RBtn2_Specified.Name = "RBtn2_Specified"
        Me.RBtn2_Specified.AutoSize = True
        Me.RBtn2_Specified.Text = "Specified"
        Me.RBtn2_Specified.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox2.Controls.Add(Me.RBtn2_Specified)
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(10, 97)
        Me.Label12.Name = "Label12"
        Me.Label12.AutoSize = True
        Me.Label12.Text = "Deductor character"
        Me.Label12.Size = New System.Drawing.Size(120, 17)
        Me.GroupBox2.Controls.Add(Me.Label12)
        '
        'Txt_TanDeductor
        '
        Me.Txt_TanDeductor.Location = New System.Drawing.Point(10, 120)
        Me.Txt_TanDeductor.Name = "Txt_TanDeductor"
        Me.Txt_TanDeductor.Size = New System.Drawing.Size(200, 22)
        Me.GroupBox2.Controls.Add(Me.Txt_TanDeductor)
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(10, 20)
        Me.Label20.Name = "Label20"
        Me.Label20.AutoSize = True
        Me.Label20.Text = "Column"
        Me.Label20.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label20)
        '
        'Cbo_OtherField
        '
        Me.Cbo_OtherField.Location = New System.Drawing.Point(10, 43)
        Me.Cbo_OtherField.Name = "Cbo_OtherField"
        Me.Cbo_OtherField.Size = New System.Drawing.Size(220, 24)
        Me.Grp_Others.Controls.Add(Me.Cbo_OtherField)
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(10, 73)
        Me.Label13.Name = "Label13"
        Me.Label13.AutoSize = True
        Me.Label13.Text = "No. of characters"
        Me.Label13.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label13)
        '
        'Nud_OtherNoOFChar
        '
        Me.Nud_OtherNoOFChar.Location = New System.Drawing.Point(10, 96)
        Me.Nud_OtherNoOFChar.Name = "Nud_OtherNoOFChar"
        Me.Nud_OtherNoOFChar.Size = New System.Drawing.Size(80, 22)
        Me.Grp_Others.Controls.Add(Me.Nud_OtherNoOFChar)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(10, 124)
        Me.Label14.Name = "Label14"
        Me.Label14.AutoSize = True
        Me.Label14.Text = "Default format"
        Me.Label14.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label14)
        '
        'Txt_OthersDefaultFormat
        '
        Me.Txt_OthersDefaultFormat.Location = New System.Drawing.Point(10, 147)
        Me.Txt_OthersDefaultFormat.Name = "Txt_OthersDefaultFormat"
        Me.Txt_OthersDefaultFormat.Size = New System.Drawing.Size(200, 22)
        Me.Grp_Others.Controls.Add(Me.Txt_OthersDefaultFormat)
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(10, 175)
        Me.Label15.Name = "Label15"
        Me.Label15.AutoSize = True
        Me.Label15.Text = "Starting position"
        Me.Label15.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label15)
        '
        'Nud_OtherStartPos
        '
        Me.Nud_OtherStartPos.Location = New System.Drawing.Point(10, 198)
        Me.Nud_OtherStartPos.Name = "Nud_OtherStartPos"
        Me.Nud_OtherStartPos.Size = New System.Drawing.Size(80, 22)
        Me.Grp_Others.Controls.Add(Me.Nud_OtherStartPos)
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(10, 226)
        Me.Label16.Name = "Label16"
        Me.Label16.AutoSize = True
        Me.Label16.Text = "Ending position"
        Me.Label16.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label16)
        '
        'Nud_OtherEndPos
        '
        Me.Nud_OtherEndPos.Location = New System.Drawing.Point(10, 249)
        Me.Nud_OtherEndPos.Name = "Nud_OtherEndPos"
        Me.Nud_OtherEndPos.Size = New System.Drawing.Size(80, 22)
        Me.Grp_Others.Controls.Add(Me.Nud_OtherEndPos)
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 277)
        Me.Label17.Name = "Label17"
        Me.Label17.AutoSize = True
        Me.Label17.Text = "Value"
        Me.Label17.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label17)
        '
        'Txt_OthersValue
        '
        Me.Txt_OthersValue.Location = New System.Drawing.Point(10, 300)
        Me.Txt_OthersValue.Name = "Txt_OthersValue"
        Me.Txt_OthersValue.Size = New System.Drawing.Size(200, 22)
        Me.Grp_Others.Controls.Add(Me.Txt_OthersValue)
        '
        'RBtn_Single
        '
        Me.RBtn_Single.Location = New System.Drawing.Point(10, 328)
        Me.RBtn_Single.Name = "RBtn_Single"
        Me.RBtn_Single.AutoSize = True
        Me.RBtn_Single.Text = "Single"
        Me.RBtn_Single.Size = New System.Drawing.Size(150, 21)
        Me.RBtn_Single.Checked = True
        Me.Grp_Others.Controls.Add(Me.RBtn_Single)
        '
        'RBtn_Multiple
        '
        Me.RBtn_Multiple.Location = New System.Drawing.Point(10, 355)
        Me.RBtn_Multiple.Name = "RBtn_Multiple"
        Me.RBtn_Multiple.AutoSize = True
        Me.RBtn_Multiple.Text = "Multiple"
        Me.RBtn_Multiple.Size = New System.Drawing.Size(150, 21)
        Me.Grp_Others.Controls.Add(Me.RBtn_Multiple)
        '
        'Btn_Add
        '
        Me.Btn_Add.Location = New System.Drawing.Point(10, 382)
        Me.Btn_Add.Name = "Btn_Add"
        Me.Btn_Add.Text = "Add"
        Me.Btn_Add.Size = New System.Drawing.Size(90, 28)
        Me.Grp_Others.Controls.Add(Me.Btn_Add)
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(10, 416)
        Me.Label18.Name = "Label18"
        Me.Label18.AutoSize = True
        Me.Label18.Text = "Final format"
        Me.Label18.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Others.Controls.Add(Me.Label18)
        '
        'Txt_FinalFormat
        '
        Me.Txt_FinalFormat.Location = New System.Drawing.Point(10, 439)
        Me.Txt_FinalFormat.Name = "Txt_FinalFormat"
        Me.Txt_FinalFormat.Size = New System.Drawing.Size(200, 22)
        Me.Grp_Others.Controls.Add(Me.Txt_FinalFormat)
        '
        'Dgv_Others
        '
        Me.Dgv_Others.Location = New System.Drawing.Point(240, 20)
        Me.Dgv_Others.Name = "Dgv_Others"
        Me.Dgv_Others.Size = New System.Drawing.Size(560, 160)
        Me.Dgv_Others.AllowUserToAddRows = False
        Me.Dgv_Others.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Others.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Starting_Position, Me.Ending_Position, Me.Value, Me.ValiType})
        Me.Grp_Others.Controls.Add(Me.Dgv_Others)
        '
        'Btn_ViewPattern
        '
        Me.Btn_ViewPattern.Location = New System.Drawing.Point(240, 186)
        Me.Btn_ViewPattern.Name = "Btn_ViewPattern"
        Me.Btn_ViewPattern.Text = "View Pattern"
        Me.Btn_ViewPattern.Size = New System.Drawing.Size(90, 28)
        Me.Grp_Others.Controls.Add(Me.Btn_ViewPattern)
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(10, 20)
        Me.Label31.Name = "Label31"
        Me.Label31.AutoSize = True
        Me.Label31.Text = "GSTIN Column"
        Me.Label31.Size = New System.Drawing.Size(120, 17)
        Me.Grp_GSTIN.Controls.Add(Me.Label31)
        '
        'Cbo_GSTINField
        '
        Me.Cbo_GSTINField.Location = New System.Drawing.Point(10, 43)
        Me.Cbo_GSTINField.Name = "Cbo_GSTINField"
        Me.Cbo_GSTINField.Size = New System.Drawing.Size(220, 24)
        Me.Grp_GSTIN.Controls.Add(Me.Cbo_GSTINField)
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(10, 73)
        Me.Label28.Name = "Label28"
        Me.Label28.AutoSize = True
        Me.Label28.Text = "State Code"
        Me.Label28.Size = New System.Drawing.Size(120, 17)
        Me.Grp_GSTIN.Controls.Add(Me.Label28)
        '
        'Cbo_StateCode
        '
        Me.Cbo_StateCode.Location = New System.Drawing.Point(10, 96)
        Me.Cbo_StateCode.Name = "Cbo_StateCode"
        Me.Cbo_StateCode.Size = New System.Drawing.Size(220, 24)
        Me.Cbo_StateCode.Items.AddRange(New Object() {"AN - 35", "AP (Before Division) - 28", "AD (AP New) - 37", "AR - 12", "AS - 18", "BH - 10", "CH - 04", "CT - 22", "DN - 26", "DD - 25", "DL - 07", "GA - 30", "GJ - 24", "HR - 06", "HP - 02", "JK - 01", "JH - 20", "KA - 29", "KL - 32", "LD - 31", "MP - 23", "MH - 27", "MN - 14", "ME - 17", "MI - 15", "NL - 13", "OR - 21", "PY - 34", "PB - 03", "RJ - 08", "SK - 11", "TN - 33", "TS - 36", "TR - 16", "UP - 09", "UT - 05", "WB - 19"})
        Me.Cbo_StateCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Grp_GSTIN.Controls.Add(Me.Cbo_StateCode)
        '
        'Rb_All_StateCode
        '
        Me.Rb_All_StateCode.Location = New System.Drawing.Point(10, 126)
        Me.Rb_All_StateCode.Name = "Rb_All_StateCode"
        Me.Rb_All_StateCode.AutoSize = True
        Me.Rb_All_StateCode.Text = "All"
        Me.Rb_All_StateCode.Size = New System.Drawing.Size(150, 21)
        Me.Rb_All_StateCode.Checked = True
        Me.Grp_GSTIN.Controls.Add(Me.Rb_All_StateCode)
        '
        'Rb_Select_StateCode
        '
        Me.Rb_Select_StateCode.Location = New System.Drawing.Point(10, 153)
        Me.Rb_Select_StateCode.Name = "Rb_Select_StateCode"
        Me.Rb_Select_StateCode.AutoSize = True
        Me.Rb_Select_StateCode.Text = "Selected"
        Me.Rb_Select_StateCode.Size = New System.Drawing.Size(150, 21)
        Me.Grp_GSTIN.Controls.Add(Me.Rb_Select_StateCode)
        '
        'Chk_ShowStateCode
        '
        Me.Chk_ShowStateCode.Location = New System.Drawing.Point(10, 180)
        Me.Chk_ShowStateCode.Name = "Chk_ShowStateCode"
        Me.Chk_ShowStateCode.AutoSize = True
        Me.Chk_ShowStateCode.Text = "ShowStateCode"
        Me.Chk_ShowStateCode.Size = New System.Drawing.Size(150, 21)
        Me.Grp_GSTIN.Controls.Add(Me.Chk_ShowStateCode)
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(240, 20)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Text = "Assessee Type (PAN in GSTIN)"
        Me.GroupBox5.Size = New System.Drawing.Size(170, 321)
        Me.Grp_GSTIN.Controls.Add(Me.GroupBox5)
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(420, 20)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Text = "Registration Type (14th character)"
        Me.GroupBox6.Size = New System.Drawing.Size(170, 294)
        Me.Grp_GSTIN.Controls.Add(Me.GroupBox6)
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.Location = New System.Drawing.Point(10, 20)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Text = "SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_SelectAll)
        '
        'Chk_C1
        '
        Me.Chk_C1.Location = New System.Drawing.Point(10, 47)
        Me.Chk_C1.Name = "Chk_C1"
        Me.Chk_C1.AutoSize = True
        Me.Chk_C1.Text = "C"
        Me.Chk_C1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_C1)
        '
        'Chk_P1
        '
        Me.Chk_P1.Location = New System.Drawing.Point(10, 74)
        Me.Chk_P1.Name = "Chk_P1"
        Me.Chk_P1.AutoSize = True
        Me.Chk_P1.Text = "P"
        Me.Chk_P1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_P1)
        '
        'Chk_H1
        '
        Me.Chk_H1.Location = New System.Drawing.Point(10, 101)
        Me.Chk_H1.Name = "Chk_H1"
        Me.Chk_H1.AutoSize = True
        Me.Chk_H1.Text = "H"
        Me.Chk_H1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_H1)
        '
        'Chk_F1
        '
        Me.Chk_F1.Location = New System.Drawing.Point(10, 128)
        Me.Chk_F1.Name = "Chk_F1"
        Me.Chk_F1.AutoSize = True
        Me.Chk_F1.Text = "F"
        Me.Chk_F1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_F1)
        '
        'Chk_A1
        '
        Me.Chk_A1.Location = New System.Drawing.Point(10, 155)
        Me.Chk_A1.Name = "Chk_A1"
        Me.Chk_A1.AutoSize = True
        Me.Chk_A1.Text = "A"
        Me.Chk_A1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_A1)
        '
        'Chk_T1
        '
        Me.Chk_T1.Location = New System.Drawing.Point(10, 182)
        Me.Chk_T1.Name = "Chk_T1"
        Me.Chk_T1.AutoSize = True
        Me.Chk_T1.Text = "T"
        Me.Chk_T1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_T1)
        '
        'Chk_B1
        '
        Me.Chk_B1.Location = New System.Drawing.Point(10, 209)
        Me.Chk_B1.Name = "Chk_B1"
        Me.Chk_B1.AutoSize = True
        Me.Chk_B1.Text = "B"
        Me.Chk_B1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_B1)
        '
        'Chk_L1
        '
        Me.Chk_L1.Location = New System.Drawing.Point(10, 236)
        Me.Chk_L1.Name = "Chk_L1"
        Me.Chk_L1.AutoSize = True
        Me.Chk_L1.Text = "L"
        Me.Chk_L1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_L1)
        '
        'Chk_J1
        '
        Me.Chk_J1.Location = New System.Drawing.Point(10, 263)
        Me.Chk_J1.Name = "Chk_J1"
        Me.Chk_J1.AutoSize = True
        Me.Chk_J1.Text = "J"
        Me.Chk_J1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_J1)
        '
        'Chk_G1
        '
        Me.Chk_G1.Location = New System.Drawing.Point(10, 290)
        Me.Chk_G1.Name = "Chk_G1"
        Me.Chk_G1.AutoSize = True
        Me.Chk_G1.Text = "G"
        Me.Chk_G1.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox5.Controls.Add(Me.Chk_G1)
        '
        'Chk_IncludeAll
        '
        Me.Chk_IncludeAll.Location = New System.Drawing.Point(10, 20)
        Me.Chk_IncludeAll.Name = "Chk_IncludeAll"
        Me.Chk_IncludeAll.AutoSize = True
        Me.Chk_IncludeAll.Text = "IncludeAll"
        Me.Chk_IncludeAll.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_IncludeAll)
        '
        'Chk_Normal
        '
        Me.Chk_Normal.Location = New System.Drawing.Point(10, 47)
        Me.Chk_Normal.Name = "Chk_Normal"
        Me.Chk_Normal.AutoSize = True
        Me.Chk_Normal.Text = "Normal"
        Me.Chk_Normal.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_Normal)
        '
        'Chk_TemporaryID
        '
        Me.Chk_TemporaryID.Location = New System.Drawing.Point(10, 74)
        Me.Chk_TemporaryID.Name = "Chk_TemporaryID"
        Me.Chk_TemporaryID.AutoSize = True
        Me.Chk_TemporaryID.Text = "TemporaryID"
        Me.Chk_TemporaryID.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_TemporaryID)
        '
        'Chk_TaxReturnPreparer
        '
        Me.Chk_TaxReturnPreparer.Location = New System.Drawing.Point(10, 101)
        Me.Chk_TaxReturnPreparer.Name = "Chk_TaxReturnPreparer"
        Me.Chk_TaxReturnPreparer.AutoSize = True
        Me.Chk_TaxReturnPreparer.Text = "TaxReturnPreparer"
        Me.Chk_TaxReturnPreparer.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_TaxReturnPreparer)
        '
        'Chk_OtherNotofiedPersons
        '
        Me.Chk_OtherNotofiedPersons.Location = New System.Drawing.Point(10, 128)
        Me.Chk_OtherNotofiedPersons.Name = "Chk_OtherNotofiedPersons"
        Me.Chk_OtherNotofiedPersons.AutoSize = True
        Me.Chk_OtherNotofiedPersons.Text = "OtherNotofiedPersons"
        Me.Chk_OtherNotofiedPersons.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_OtherNotofiedPersons)
        '
        'Chk_UnBodies
        '
        Me.Chk_UnBodies.Location = New System.Drawing.Point(10, 155)
        Me.Chk_UnBodies.Name = "Chk_UnBodies"
        Me.Chk_UnBodies.AutoSize = True
        Me.Chk_UnBodies.Text = "UnBodies"
        Me.Chk_UnBodies.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_UnBodies)
        '
        'Chk_NonResidentForeigntaxpayers
        '
        Me.Chk_NonResidentForeigntaxpayers.Location = New System.Drawing.Point(10, 182)
        Me.Chk_NonResidentForeigntaxpayers.Name = "Chk_NonResidentForeigntaxpayers"
        Me.Chk_NonResidentForeigntaxpayers.AutoSize = True
        Me.Chk_NonResidentForeigntaxpayers.Text = "NonResidentForeigntaxpayers"
        Me.Chk_NonResidentForeigntaxpayers.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_NonResidentForeigntaxpayers)
        '
        'Chk_TaxDeductor
        '
        Me.Chk_TaxDeductor.Location = New System.Drawing.Point(10, 209)
        Me.Chk_TaxDeductor.Name = "Chk_TaxDeductor"
        Me.Chk_TaxDeductor.AutoSize = True
        Me.Chk_TaxDeductor.Text = "TaxDeductor"
        Me.Chk_TaxDeductor.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_TaxDeductor)
        '
        'Chk_TaxCollector
        '
        Me.Chk_TaxCollector.Location = New System.Drawing.Point(10, 236)
        Me.Chk_TaxCollector.Name = "Chk_TaxCollector"
        Me.Chk_TaxCollector.AutoSize = True
        Me.Chk_TaxCollector.Text = "TaxCollector"
        Me.Chk_TaxCollector.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_TaxCollector)
        '
        'Chk_InputServiceDistributor
        '
        Me.Chk_InputServiceDistributor.Location = New System.Drawing.Point(10, 263)
        Me.Chk_InputServiceDistributor.Name = "Chk_InputServiceDistributor"
        Me.Chk_InputServiceDistributor.AutoSize = True
        Me.Chk_InputServiceDistributor.Text = "InputServiceDistributor"
        Me.Chk_InputServiceDistributor.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox6.Controls.Add(Me.Chk_InputServiceDistributor)
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(10, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.AutoSize = True
        Me.Label22.Text = "Aadhaar Column"
        Me.Label22.Size = New System.Drawing.Size(120, 17)
        Me.Grp_Aadhaar.Controls.Add(Me.Label22)
        '
        'Cbo_Aadhaar
        '
        Me.Cbo_Aadhaar.Location = New System.Drawing.Point(10, 43)
        Me.Cbo_Aadhaar.Name = "Cbo_Aadhaar"
        Me.Cbo_Aadhaar.Size = New System.Drawing.Size(220, 24)
        Me.Grp_Aadhaar.Controls.Add(Me.Cbo_Aadhaar)
        '
        'Rb_ExcelSheet
        '
        Me.Rb_ExcelSheet.Location = New System.Drawing.Point(10, 20)
        Me.Rb_ExcelSheet.Name = "Rb_ExcelSheet"
        Me.Rb_ExcelSheet.AutoSize = True
        Me.Rb_ExcelSheet.Text = "ExcelSheet"
        Me.Rb_ExcelSheet.Size = New System.Drawing.Size(150, 21)
        Me.Rb_ExcelSheet.Checked = True
        Me.Grp_ResultOption.Controls.Add(Me.Rb_ExcelSheet)
        '
        'Rb_ResultForm
        '
        Me.Rb_ResultForm.Location = New System.Drawing.Point(10, 47)
        Me.Rb_ResultForm.Name = "Rb_ResultForm"
        Me.Rb_ResultForm.AutoSize = True
        Me.Rb_ResultForm.Text = "ResultForm"
        Me.Rb_ResultForm.Size = New System.Drawing.Size(150, 21)
        Me.Grp_ResultOption.Controls.Add(Me.Rb_ResultForm)
        '
        'Rb_ShowValidPatternOnly
        '
        Me.Rb_ShowValidPatternOnly.Location = New System.Drawing.Point(10, 20)
        Me.Rb_ShowValidPatternOnly.Name = "Rb_ShowValidPatternOnly"
        Me.Rb_ShowValidPatternOnly.AutoSize = True
        Me.Rb_ShowValidPatternOnly.Text = "ShowValidPatternOnly"
        Me.Rb_ShowValidPatternOnly.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox7.Controls.Add(Me.Rb_ShowValidPatternOnly)
        '
        'Rb_ShowInvalidPatternOnly
        '
        Me.Rb_ShowInvalidPatternOnly.Location = New System.Drawing.Point(10, 47)
        Me.Rb_ShowInvalidPatternOnly.Name = "Rb_ShowInvalidPatternOnly"
        Me.Rb_ShowInvalidPatternOnly.AutoSize = True
        Me.Rb_ShowInvalidPatternOnly.Text = "ShowInvalidPatternOnly"
        Me.Rb_ShowInvalidPatternOnly.Size = New System.Drawing.Size(150, 21)
        Me.GroupBox7.Controls.Add(Me.Rb_ShowInvalidPatternOnly)
        '
        'Rb_ShowBoth
        '
        Me.Rb_ShowBoth.Location = New System.Drawing.Point(10, 74)
        Me.Rb_ShowBoth.Name = "Rb_ShowBoth"
        Me.Rb_ShowBoth.AutoSize = True
        Me.Rb_ShowBoth.Text = "ShowBoth"
        Me.Rb_ShowBoth.Size = New System.Drawing.Size(150, 21)
        Me.Rb_ShowBoth.Checked = True
        Me.GroupBox7.Controls.Add(Me.Rb_ShowBoth)
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(10, 10)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(170, 64)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.RowCount = 1
        Me.TabSelect.Controls.Add(Me.TableLayoutPanel2)
        '
        'Lst_SelInputFld
        '
        Me.Lst_SelInputFld.Location = New System.Drawing.Point(10, 80)
        Me.Lst_SelInputFld.Name = "Lst_SelInputFld"
        Me.Lst_SelInputFld.Size = New System.Drawing.Size(260, 180)
        Me.Lst_SelInputFld.CheckOnClick = True
        Me.TabSelect.Controls.Add(Me.Lst_SelInputFld)
        '
        'Chk_LstSelFldSelAll
        '
        Me.Chk_LstSelFldSelAll.Location = New System.Drawing.Point(10, 10)
        Me.Chk_LstSelFldSelAll.Name = "Chk_LstSelFldSelAll"
        Me.Chk_LstSelFldSelAll.AutoSize = True
        Me.Chk_LstSelFldSelAll.Text = "Select All"
        Me.Chk_LstSelFldSelAll.Size = New System.Drawing.Size(150, 21)
        Me.TableLayoutPanel2.Controls.Add(Me.Chk_LstSelFldSelAll)
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(10, 37)
        Me.Label23.Name = "Label23"
        Me.Label23.AutoSize = True
        Me.Label23.Text = "Select All"
        Me.Label23.Size = New System.Drawing.Size(120, 17)
        Me.TableLayoutPanel2.Controls.Add(Me.Label23)
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Text = "Condition"
        Me.GroupBox3.Size = New System.Drawing.Size(260, 435)
        Me.TabCondition.Controls.Add(Me.GroupBox3)
        '
        'GrpBoxAnalysisClassifyConditionRngedummy
        '
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Location = New System.Drawing.Point(10, 20)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Name = "GrpBoxAnalysisClassifyConditionRngedummy"
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Text = "Records"
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Size = New System.Drawing.Size(170, 210)
        Me.GroupBox3.Controls.Add(Me.GrpBoxAnalysisClassifyConditionRngedummy)
        '
        'GrpBoxConditionDummy
        '
        Me.GrpBoxConditionDummy.Location = New System.Drawing.Point(10, 236)
        Me.GrpBoxConditionDummy.Name = "GrpBoxConditionDummy"
        Me.GrpBoxConditionDummy.Text = "Condition"
        Me.GrpBoxConditionDummy.Size = New System.Drawing.Size(240, 189)
        Me.GroupBox3.Controls.Add(Me.GrpBoxConditionDummy)
        '
        'OptAll
        '
        Me.OptAll.Location = New System.Drawing.Point(10, 20)
        Me.OptAll.Name = "OptAll"
        Me.OptAll.AutoSize = True
        Me.OptAll.Text = "All"
        Me.OptAll.Size = New System.Drawing.Size(150, 21)
        Me.OptAll.Checked = True
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.OptAll)
        '
        'OptRange
        '
        Me.OptRange.Location = New System.Drawing.Point(10, 47)
        Me.OptRange.Name = "OptRange"
        Me.OptRange.AutoSize = True
        Me.OptRange.Text = "Range"
        Me.OptRange.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.OptRange)
        '
        'GrpBoxRangeDummy
        '
        Me.GrpBoxRangeDummy.Location = New System.Drawing.Point(10, 74)
        Me.GrpBoxRangeDummy.Name = "GrpBoxRangeDummy"
        Me.GrpBoxRangeDummy.Text = "Range"
        Me.GrpBoxRangeDummy.Size = New System.Drawing.Size(140, 126)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.GrpBoxRangeDummy)
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(10, 20)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Text = "From"
        Me.lblFrom.Size = New System.Drawing.Size(120, 17)
        Me.GrpBoxRangeDummy.Controls.Add(Me.lblFrom)
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(10, 43)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(80, 22)
        Me.txtFrom.Maximum = New Decimal(New Integer() {1048576, 0, 0, 0})
        Me.GrpBoxRangeDummy.Controls.Add(Me.txtFrom)
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(10, 71)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.AutoSize = True
        Me.lblTo.Text = "To"
        Me.lblTo.Size = New System.Drawing.Size(120, 17)
        Me.GrpBoxRangeDummy.Controls.Add(Me.lblTo)
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(10, 94)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(80, 22)
        Me.txtTo.Maximum = New Decimal(New Integer() {1048576, 0, 0, 0})
        Me.GrpBoxRangeDummy.Controls.Add(Me.txtTo)
        '
        'Chk_Select
        '
        Me.Chk_Select.Location = New System.Drawing.Point(10, 20)
        Me.Chk_Select.Name = "Chk_Select"
        Me.Chk_Select.AutoSize = True
        Me.Chk_Select.Text = "Condition"
        Me.Chk_Select.Size = New System.Drawing.Size(150, 21)
        Me.GrpBoxConditionDummy.Controls.Add(Me.Chk_Select)
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(10, 47)
        Me.Label26.Name = "Label26"
        Me.Label26.AutoSize = True
        Me.Label26.Text = "Condition"
        Me.Label26.Size = New System.Drawing.Size(120, 17)
        Me.GrpBoxConditionDummy.Controls.Add(Me.Label26)
        '
        'Cbo_Cond
        '
        Me.Cbo_Cond.Location = New System.Drawing.Point(10, 70)
        Me.Cbo_Cond.Name = "Cbo_Cond"
        Me.Cbo_Cond.Size = New System.Drawing.Size(220, 24)
        Me.GrpBoxConditionDummy.Controls.Add(Me.Cbo_Cond)
        '
        'lblEnterQuery
        '
        Me.lblEnterQuery.Location = New System.Drawing.Point(10, 100)
        Me.lblEnterQuery.Name = "lblEnterQuery"
        Me.lblEnterQuery.AutoSize = True
        Me.lblEnterQuery.Text = "Enter query"
        Me.lblEnterQuery.Size = New System.Drawing.Size(120, 17)
        Me.GrpBoxConditionDummy.Controls.Add(Me.lblEnterQuery)
        '
        'txtCondition
        '
        Me.txtCondition.Location = New System.Drawing.Point(10, 123)
        Me.txtCondition.Name = "txtCondition"
        Me.txtCondition.Size = New System.Drawing.Size(200, 22)
        Me.GrpBoxConditionDummy.Controls.Add(Me.txtCondition)
        '
        'CmdFX
        '
        Me.CmdFX.Location = New System.Drawing.Point(10, 151)
        Me.CmdFX.Name = "CmdFX"
        Me.CmdFX.Text = "fx"
        Me.CmdFX.Size = New System.Drawing.Size(90, 28)
        Me.GrpBoxConditionDummy.Controls.Add(Me.CmdFX)
        '
        'Frm_PANValidation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1160, 541)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_PANValidation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PAN / TAN / GSTIN Validation"
        Me.GrpBoxConditionDummy.ResumeLayout(False)
        Me.GrpBoxConditionDummy.PerformLayout()
        Me.GrpBoxRangeDummy.ResumeLayout(False)
        Me.GrpBoxRangeDummy.PerformLayout()
        Me.GrpBoxAnalysisClassifyConditionRngedummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabCondition.ResumeLayout(False)
        Me.TabCondition.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabSelect.ResumeLayout(False)
        Me.TabSelect.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.Grp_ResultOption.ResumeLayout(False)
        Me.Grp_ResultOption.PerformLayout()
        Me.Grp_Aadhaar.ResumeLayout(False)
        Me.Grp_Aadhaar.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Grp_GSTIN.ResumeLayout(False)
        Me.Grp_GSTIN.PerformLayout()
        Me.Grp_Others.ResumeLayout(False)
        Me.Grp_Others.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_TAN.ResumeLayout(False)
        Me.Grp_TAN.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Grp_PAN.ResumeLayout(False)
        Me.Grp_PAN.PerformLayout()
        Me.GrpBoxAnalysisClassifyAccumulateDummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.PerformLayout()
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub




End Class
