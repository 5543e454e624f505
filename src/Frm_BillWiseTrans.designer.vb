Partial Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_BillWiseTrans))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GrpBoxAnalysisClassifyAccumulateDummy = New System.Windows.Forms.GroupBox()
        Me.Lbl_Note4ColumnWise = New System.Windows.Forms.Label()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn122 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn123 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn124 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn125 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn126 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn127 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn128 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn129 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Bill_Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ref_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Credit_Period = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_OBCB = New System.Windows.Forms.CheckBox()
        Me.Chk_Ledgerwise = New System.Windows.Forms.CheckBox()
        Me.Rb_BillWiseVouchers = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Grp_SelectOption = New System.Windows.Forms.GroupBox()
        Me.Chk_BillWiseLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_BillWiseVouchers = New System.Windows.Forms.CheckBox()
        Me.Chk_BillWiseTransactions = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Rb_AllVch = New System.Windows.Forms.RadioButton()
        Me.Rb_SelectedVch = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_Column_Wise = New System.Windows.Forms.RadioButton()
        Me.Rb_Row_Wise = New System.Windows.Forms.RadioButton()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Chk_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Btn_criteria = New System.Windows.Forms.Button()
        Me.Btn_Clear = New System.Windows.Forms.Button()
        Me.Txt_In_Criteria = New System.Windows.Forms.TextBox()
        Me.Chk_Trans_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Txt_SaveLocation = New System.Windows.Forms.TextBox()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column79 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column80 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column81 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column89 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column90 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column91 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column92 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column93 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column94 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column95 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column96 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Display1 = New System.Windows.Forms.DataGridView()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Chk_VoucherType = New System.Windows.Forms.CheckedListBox()
        Me.Chk_PartyLedgerName = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Input_StrDate = New System.Windows.Forms.DateTimePicker()
        Me.Input_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.MonthWise = New System.Windows.Forms.TabPage()
        Me.DGV_DisplayMonthWise = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn162 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn163 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn164 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn165 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn166 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn167 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn168 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn169 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn170 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn171 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn172 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn173 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.CreditPeriod1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn174 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn175 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn176 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn177 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.CreditPeriod2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn178 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn179 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn180 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn181 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.CreditPeriod3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn182 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn183 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn184 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn185 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.PeriodPeriod4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn186 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn187 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn188 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn189 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn190 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn191 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.BillwiseName6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseType6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseName7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseType7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseName8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseType8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseName9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseType9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseName10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillwiseType10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DueDate10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn192 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn193 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Chk_IndexSheet1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Rb_Column_Wise_MW = New System.Windows.Forms.RadioButton()
        Me.Rb_Row_Wise_MW = New System.Windows.Forms.RadioButton()
        Me.DGV_Display2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn133 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn134 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn135 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn136 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn137 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn138 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn139 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn140 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn141 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn142 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn143 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn144 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn145 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn146 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn147 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn148 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn149 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Chk_Mon_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Chk_Mon_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_BillWise2 = New System.Windows.Forms.CheckBox()
        Me.Chk_AllVchSelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Rb_MW_Revenue = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Cb_PrimaryGroupList1 = New System.Windows.Forms.ComboBox()
        Me.Chk_PrimaryGroup1 = New System.Windows.Forms.CheckBox()
        Me.Rb_Exp_ledger1 = New System.Windows.Forms.RadioButton()
        Me.Rb_All_Ledger1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Rb_Mon_Contains = New System.Windows.Forms.RadioButton()
        Me.Rb_Group1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger1 = New System.Windows.Forms.RadioButton()
        Me.Dgv_NoRecordLedger1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn130 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Txt_WorkbookPath = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.cboAppendPrimaryFile = New System.Windows.Forms.ComboBox()
        Me.lstRelationAppendFiles = New System.Windows.Forms.ListBox()
        Me.lstSelFlds = New System.Windows.Forms.ListBox()
        Me.cboAppendSecondaryFile = New System.Windows.Forms.ComboBox()
        Me.ChkLB_AppendFiles = New System.Windows.Forms.CheckedListBox()
        Me.DGV_DisplayExt1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn131 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn132 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn150 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn151 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn152 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn153 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn154 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn155 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Column52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column55 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column56 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column57 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn156 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn157 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Column76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn158 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn159 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn160 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn161 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Chk_PartyName3 = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration3 = New System.Windows.Forms.CheckBox()
        Me.Chk_Ext_VchType1 = New System.Windows.Forms.CheckedListBox()
        Me.Rb_Ext_Select1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_All1 = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Txt_FinYear = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Grp_Mon_Contains = New System.Windows.Forms.GroupBox()
        Me.Btn_ShowLedger = New System.Windows.Forms.Button()
        Me.Txt_Mon_Contains = New System.Windows.Forms.TextBox()
        Me.Chk_MCon_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_Conledger1 = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Grouped1 = New System.Windows.Forms.GroupBox()
        Me.Btn_Mon_Par_Clear = New System.Windows.Forms.Button()
        Me.Chk_GrpSelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger1 = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup1 = New System.Windows.Forms.ComboBox()
        Me.Grp_Equal1 = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName1 = New System.Windows.Forms.ComboBox()
        Me.CmdFX = New System.Windows.Forms.Button()
        Me.Txt_EndingPeriod2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Txt_StartingPeriod2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblEnterQuery = New System.Windows.Forms.Label()
        Me.txtCondition = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DataGridViewTextBoxColumn1 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn2 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn3 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn4 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn5 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn6 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn7 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn8 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn9 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn10 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn11 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn12 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn13 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn14 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn15 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn16 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn17 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn18 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn19 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn45 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn46 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn47 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn48 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn49 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn50 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn51 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn26 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn25 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn24 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn23 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn22 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn21 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn27 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn20 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.DataGridViewTextBoxColumn44 = CType(New System.Windows.Forms.DataGridViewTextBoxColumn(), System.Windows.Forms.DataGridViewTextBoxColumn)
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GrpBoxAnalysisClassifyAccumulateDummy.SuspendLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp_SelectOption.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.MonthWise.SuspendLayout()
        CType(Me.DGV_DisplayMonthWise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        CType(Me.DGV_Display2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.Dgv_NoRecordLedger1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.Grp_Mon_Contains.SuspendLayout()
        Me.Grp_Grouped1.SuspendLayout()
        Me.Grp_Equal1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(85, 55)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fin. Year End :"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(728, 4)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(99, 31)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 580)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(831, 39)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(111, 4)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 31)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(4, 4)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(99, 31)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(621, 4)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 31)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(839, 623)
        Me.TableLayoutPanel1.TabIndex = 81
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.MonthWise)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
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
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.ItemSize = New System.Drawing.Size(105, 22)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(831, 568)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.GrpBoxAnalysisClassifyAccumulateDummy)
        Me.Input.Location = New System.Drawing.Point(4, 27)
        Me.Input.Margin = New System.Windows.Forms.Padding(4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4)
        Me.Input.Size = New System.Drawing.Size(823, 537)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Transactions"
        '
        'GrpBoxAnalysisClassifyAccumulateDummy
        '
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Lbl_Note4ColumnWise)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RTxt_XML1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectLedger)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.DGV_LedVch_Summary)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_OBCB)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Ledgerwise)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_BillWiseVouchers)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label12)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Grp_SelectOption)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox3)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label29)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label13)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label9)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Trans_PriGrp)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Trans_Parent)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Btn_criteria)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Btn_Clear)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_In_Criteria)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Trans_SelectAll)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_SaveLocation)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_EndingPeriod)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_StartingPeriod)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.DGV_Display)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.DGV_Display1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RTxt_XML)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_VoucherType)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_PartyLedgerName)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Narration)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label8)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label7)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Location = New System.Drawing.Point(4, 4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Name = "GrpBoxAnalysisClassifyAccumulateDummy"
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Padding = New System.Windows.Forms.Padding(4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Size = New System.Drawing.Size(815, 529)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabIndex = 2
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabStop = False
        '
        'Lbl_Note4ColumnWise
        '
        Me.Lbl_Note4ColumnWise.AutoSize = True
        Me.Lbl_Note4ColumnWise.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Note4ColumnWise.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Lbl_Note4ColumnWise.Location = New System.Drawing.Point(426, 336)
        Me.Lbl_Note4ColumnWise.Name = "Lbl_Note4ColumnWise"
        Me.Lbl_Note4ColumnWise.Size = New System.Drawing.Size(372, 32)
        Me.Lbl_Note4ColumnWise.TabIndex = 226
        Me.Lbl_Note4ColumnWise.Text = "* In Column-Wise option, per ledger only 10 billwise details will" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   be shown, If ledger has m" & _
    "ore, please use Row-Wise option"
        Me.Lbl_Note4ColumnWise.Visible = False
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(40, 267)
        Me.RTxt_XML1.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(52, 36)
        Me.RTxt_XML1.TabIndex = 225
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(631, 86)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(164, 21)
        Me.Chk_SelectLedger.TabIndex = 224
        Me.Chk_SelectLedger.Visible = False
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn122, Me.DataGridViewTextBoxColumn123, Me.DataGridViewTextBoxColumn124, Me.DataGridViewTextBoxColumn125, Me.DataGridViewTextBoxColumn126, Me.DataGridViewTextBoxColumn127, Me.DataGridViewTextBoxColumn128, Me.DataGridViewTextBoxColumn129, Me.Bill_Type, Me.Ref_Name, Me.BW_Debit, Me.BW_Credit, Me.Credit_Period})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(40, 223)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(53, 38)
        Me.DGV_LedVch_Summary.TabIndex = 223
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn122
        '
        Me.DataGridViewTextBoxColumn122.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn122.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn122.Name = "DataGridViewTextBoxColumn122"
        Me.DataGridViewTextBoxColumn122.ReadOnly = True
        Me.DataGridViewTextBoxColumn122.Width = 350
        '
        'DataGridViewTextBoxColumn123
        '
        Me.DataGridViewTextBoxColumn123.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn123.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn123.Name = "DataGridViewTextBoxColumn123"
        Me.DataGridViewTextBoxColumn123.ReadOnly = True
        Me.DataGridViewTextBoxColumn123.Width = 350
        '
        'DataGridViewTextBoxColumn124
        '
        Me.DataGridViewTextBoxColumn124.HeaderText = "CorrLedgerName"
        Me.DataGridViewTextBoxColumn124.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn124.Name = "DataGridViewTextBoxColumn124"
        Me.DataGridViewTextBoxColumn124.ReadOnly = True
        Me.DataGridViewTextBoxColumn124.Width = 125
        '
        'DataGridViewTextBoxColumn125
        '
        Me.DataGridViewTextBoxColumn125.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn125.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn125.Name = "DataGridViewTextBoxColumn125"
        Me.DataGridViewTextBoxColumn125.ReadOnly = True
        Me.DataGridViewTextBoxColumn125.Width = 125
        '
        'DataGridViewTextBoxColumn126
        '
        Me.DataGridViewTextBoxColumn126.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn126.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn126.Name = "DataGridViewTextBoxColumn126"
        Me.DataGridViewTextBoxColumn126.ReadOnly = True
        Me.DataGridViewTextBoxColumn126.Width = 125
        '
        'DataGridViewTextBoxColumn127
        '
        Me.DataGridViewTextBoxColumn127.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn127.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn127.Name = "DataGridViewTextBoxColumn127"
        Me.DataGridViewTextBoxColumn127.ReadOnly = True
        Me.DataGridViewTextBoxColumn127.Width = 125
        '
        'DataGridViewTextBoxColumn128
        '
        Me.DataGridViewTextBoxColumn128.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn128.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn128.Name = "DataGridViewTextBoxColumn128"
        Me.DataGridViewTextBoxColumn128.ReadOnly = True
        Me.DataGridViewTextBoxColumn128.Width = 125
        '
        'DataGridViewTextBoxColumn129
        '
        Me.DataGridViewTextBoxColumn129.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn129.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn129.Name = "DataGridViewTextBoxColumn129"
        Me.DataGridViewTextBoxColumn129.ReadOnly = True
        Me.DataGridViewTextBoxColumn129.Width = 125
        '
        'Bill_Type
        '
        Me.Bill_Type.HeaderText = "Bill_Type"
        Me.Bill_Type.MinimumWidth = 6
        Me.Bill_Type.Name = "Bill_Type"
        Me.Bill_Type.ReadOnly = True
        Me.Bill_Type.Width = 125
        '
        'Ref_Name
        '
        Me.Ref_Name.HeaderText = "Ref_Name"
        Me.Ref_Name.MinimumWidth = 6
        Me.Ref_Name.Name = "Ref_Name"
        Me.Ref_Name.ReadOnly = True
        Me.Ref_Name.Width = 125
        '
        'BW_Debit
        '
        Me.BW_Debit.HeaderText = "BW_Debit"
        Me.BW_Debit.MinimumWidth = 6
        Me.BW_Debit.Name = "BW_Debit"
        Me.BW_Debit.ReadOnly = True
        Me.BW_Debit.Width = 125
        '
        'BW_Credit
        '
        Me.BW_Credit.HeaderText = "BW_Credit"
        Me.BW_Credit.MinimumWidth = 6
        Me.BW_Credit.Name = "BW_Credit"
        Me.BW_Credit.ReadOnly = True
        Me.BW_Credit.Width = 125
        '
        'Credit_Period
        '
        Me.Credit_Period.HeaderText = "Credit_Period"
        Me.Credit_Period.MinimumWidth = 6
        Me.Credit_Period.Name = "Credit_Period"
        Me.Credit_Period.ReadOnly = True
        Me.Credit_Period.Width = 125
        '
        'Chk_OBCB
        '
        Me.Chk_OBCB.AutoSize = True
        Me.Chk_OBCB.Enabled = False
        Me.Chk_OBCB.Location = New System.Drawing.Point(623, 433)
        Me.Chk_OBCB.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OBCB.Name = "Chk_OBCB"
        Me.Chk_OBCB.Size = New System.Drawing.Size(70, 20)
        Me.Chk_OBCB.TabIndex = 222
        Me.Chk_OBCB.Text = "OB/CB"
        Me.Chk_OBCB.UseVisualStyleBackColor = True
        '
        'Chk_Ledgerwise
        '
        Me.Chk_Ledgerwise.AutoSize = True
        Me.Chk_Ledgerwise.Checked = True
        Me.Chk_Ledgerwise.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Ledgerwise.Enabled = False
        Me.Chk_Ledgerwise.Location = New System.Drawing.Point(623, 406)
        Me.Chk_Ledgerwise.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ledgerwise.Name = "Chk_Ledgerwise"
        Me.Chk_Ledgerwise.Size = New System.Drawing.Size(169, 20)
        Me.Chk_Ledgerwise.TabIndex = 221
        Me.Chk_Ledgerwise.Text = "Sep. ws for each ledger"
        Me.Chk_Ledgerwise.UseVisualStyleBackColor = True
        '
        'Rb_BillWiseVouchers
        '
        Me.Rb_BillWiseVouchers.AutoSize = True
        Me.Rb_BillWiseVouchers.Location = New System.Drawing.Point(612, 251)
        Me.Rb_BillWiseVouchers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_BillWiseVouchers.Name = "Rb_BillWiseVouchers"
        Me.Rb_BillWiseVouchers.Size = New System.Drawing.Size(141, 20)
        Me.Rb_BillWiseVouchers.TabIndex = 1
        Me.Rb_BillWiseVouchers.Text = "Bill-Wise Vouchers"
        Me.Rb_BillWiseVouchers.UseVisualStyleBackColor = True
        Me.Rb_BillWiseVouchers.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(31, 20)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 220
        Me.Label12.Text = "STEP 1:"
        '
        'Grp_SelectOption
        '
        Me.Grp_SelectOption.Controls.Add(Me.Chk_BillWiseLedgers)
        Me.Grp_SelectOption.Controls.Add(Me.Chk_BillWiseVouchers)
        Me.Grp_SelectOption.Controls.Add(Me.Chk_BillWiseTransactions)
        Me.Grp_SelectOption.Location = New System.Drawing.Point(121, 12)
        Me.Grp_SelectOption.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_SelectOption.Name = "Grp_SelectOption"
        Me.Grp_SelectOption.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_SelectOption.Size = New System.Drawing.Size(492, 59)
        Me.Grp_SelectOption.TabIndex = 219
        Me.Grp_SelectOption.TabStop = False
        Me.Grp_SelectOption.Text = "Details Of Bill-Wise :"
        '
        'Chk_BillWiseLedgers
        '
        Me.Chk_BillWiseLedgers.AutoSize = True
        Me.Chk_BillWiseLedgers.Location = New System.Drawing.Point(360, 25)
        Me.Chk_BillWiseLedgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BillWiseLedgers.Name = "Chk_BillWiseLedgers"
        Me.Chk_BillWiseLedgers.Size = New System.Drawing.Size(79, 20)
        Me.Chk_BillWiseLedgers.TabIndex = 2
        Me.Chk_BillWiseLedgers.Text = "Ledgers"
        Me.Chk_BillWiseLedgers.UseVisualStyleBackColor = True
        '
        'Chk_BillWiseVouchers
        '
        Me.Chk_BillWiseVouchers.AutoSize = True
        Me.Chk_BillWiseVouchers.Location = New System.Drawing.Point(220, 25)
        Me.Chk_BillWiseVouchers.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BillWiseVouchers.Name = "Chk_BillWiseVouchers"
        Me.Chk_BillWiseVouchers.Size = New System.Drawing.Size(86, 20)
        Me.Chk_BillWiseVouchers.TabIndex = 1
        Me.Chk_BillWiseVouchers.Text = "Vouchers"
        Me.Chk_BillWiseVouchers.UseVisualStyleBackColor = True
        '
        'Chk_BillWiseTransactions
        '
        Me.Chk_BillWiseTransactions.AutoSize = True
        Me.Chk_BillWiseTransactions.Checked = True
        Me.Chk_BillWiseTransactions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_BillWiseTransactions.Location = New System.Drawing.Point(63, 25)
        Me.Chk_BillWiseTransactions.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BillWiseTransactions.Name = "Chk_BillWiseTransactions"
        Me.Chk_BillWiseTransactions.Size = New System.Drawing.Size(107, 20)
        Me.Chk_BillWiseTransactions.TabIndex = 0
        Me.Chk_BillWiseTransactions.Text = "Transactions"
        Me.Chk_BillWiseTransactions.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Rb_AllVch)
        Me.GroupBox4.Controls.Add(Me.Rb_SelectedVch)
        Me.GroupBox4.Location = New System.Drawing.Point(308, 165)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(305, 37)
        Me.GroupBox4.TabIndex = 218
        Me.GroupBox4.TabStop = False
        '
        'Rb_AllVch
        '
        Me.Rb_AllVch.AutoSize = True
        Me.Rb_AllVch.Checked = True
        Me.Rb_AllVch.Location = New System.Drawing.Point(13, 11)
        Me.Rb_AllVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_AllVch.Name = "Rb_AllVch"
        Me.Rb_AllVch.Size = New System.Drawing.Size(43, 20)
        Me.Rb_AllVch.TabIndex = 65
        Me.Rb_AllVch.TabStop = True
        Me.Rb_AllVch.Text = "All"
        Me.Rb_AllVch.UseVisualStyleBackColor = True
        '
        'Rb_SelectedVch
        '
        Me.Rb_SelectedVch.AutoSize = True
        Me.Rb_SelectedVch.Location = New System.Drawing.Point(144, 11)
        Me.Rb_SelectedVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_SelectedVch.Name = "Rb_SelectedVch"
        Me.Rb_SelectedVch.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SelectedVch.TabIndex = 66
        Me.Rb_SelectedVch.Text = "Specific"
        Me.Rb_SelectedVch.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_Column_Wise)
        Me.GroupBox3.Controls.Add(Me.Rb_Row_Wise)
        Me.GroupBox3.Location = New System.Drawing.Point(316, 366)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(359, 37)
        Me.GroupBox3.TabIndex = 217
        Me.GroupBox3.TabStop = False
        '
        'Rb_Column_Wise
        '
        Me.Rb_Column_Wise.AutoSize = True
        Me.Rb_Column_Wise.Checked = True
        Me.Rb_Column_Wise.Location = New System.Drawing.Point(8, 10)
        Me.Rb_Column_Wise.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Column_Wise.Name = "Rb_Column_Wise"
        Me.Rb_Column_Wise.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Column_Wise.TabIndex = 216
        Me.Rb_Column_Wise.TabStop = True
        Me.Rb_Column_Wise.Text = "Row-Wise"
        Me.Rb_Column_Wise.UseVisualStyleBackColor = True
        '
        'Rb_Row_Wise
        '
        Me.Rb_Row_Wise.AutoSize = True
        Me.Rb_Row_Wise.Location = New System.Drawing.Point(183, 10)
        Me.Rb_Row_Wise.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Row_Wise.Name = "Rb_Row_Wise"
        Me.Rb_Row_Wise.Size = New System.Drawing.Size(108, 20)
        Me.Rb_Row_Wise.TabIndex = 215
        Me.Rb_Row_Wise.Text = "Column-Wise"
        Me.Rb_Row_Wise.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.Blue
        Me.Label29.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label29.Location = New System.Drawing.Point(407, 494)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(93, 16)
        Me.Label29.TabIndex = 214
        Me.Label29.Text = "(CUSTOMIZE)"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(31, 175)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 176
        Me.Label13.Text = "STEP 3:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(31, 86)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 175
        Me.Label9.Text = "STEP 2:"
        '
        'Chk_Trans_PriGrp
        '
        Me.Chk_Trans_PriGrp.AutoSize = True
        Me.Chk_Trans_PriGrp.Location = New System.Drawing.Point(499, 433)
        Me.Chk_Trans_PriGrp.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Trans_PriGrp.Name = "Chk_Trans_PriGrp"
        Me.Chk_Trans_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Trans_PriGrp.TabIndex = 173
        Me.Chk_Trans_PriGrp.Text = "Primary Group"
        Me.Chk_Trans_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_Trans_Parent
        '
        Me.Chk_Trans_Parent.AutoSize = True
        Me.Chk_Trans_Parent.Location = New System.Drawing.Point(499, 406)
        Me.Chk_Trans_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Trans_Parent.Name = "Chk_Trans_Parent"
        Me.Chk_Trans_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Trans_Parent.TabIndex = 172
        Me.Chk_Trans_Parent.Text = "Parent"
        Me.Chk_Trans_Parent.UseVisualStyleBackColor = True
        '
        'Btn_criteria
        '
        Me.Btn_criteria.Location = New System.Drawing.Point(520, 460)
        Me.Btn_criteria.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_criteria.Name = "Btn_criteria"
        Me.Btn_criteria.Size = New System.Drawing.Size(95, 28)
        Me.Btn_criteria.TabIndex = 103
        Me.Btn_criteria.Text = "Criteria"
        Me.Btn_criteria.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Location = New System.Drawing.Point(129, 489)
        Me.Btn_Clear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Clear.Name = "Btn_Clear"
        Me.Btn_Clear.Size = New System.Drawing.Size(88, 28)
        Me.Btn_Clear.TabIndex = 102
        Me.Btn_Clear.Text = "Clear"
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'Txt_In_Criteria
        '
        Me.Txt_In_Criteria.Location = New System.Drawing.Point(131, 460)
        Me.Txt_In_Criteria.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_In_Criteria.Name = "Txt_In_Criteria"
        Me.Txt_In_Criteria.Size = New System.Drawing.Size(380, 22)
        Me.Txt_In_Criteria.TabIndex = 101
        '
        'Chk_Trans_SelectAll
        '
        Me.Chk_Trans_SelectAll.AutoSize = True
        Me.Chk_Trans_SelectAll.Location = New System.Drawing.Point(323, 347)
        Me.Chk_Trans_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Trans_SelectAll.Name = "Chk_Trans_SelectAll"
        Me.Chk_Trans_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Trans_SelectAll.TabIndex = 100
        Me.Chk_Trans_SelectAll.Text = "Select All"
        Me.Chk_Trans_SelectAll.UseVisualStyleBackColor = True
        '
        'Txt_SaveLocation
        '
        Me.Txt_SaveLocation.Location = New System.Drawing.Point(101, 350)
        Me.Txt_SaveLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_SaveLocation.Name = "Txt_SaveLocation"
        Me.Txt_SaveLocation.Size = New System.Drawing.Size(52, 22)
        Me.Txt_SaveLocation.TabIndex = 99
        Me.Txt_SaveLocation.Visible = False
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(40, 343)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(52, 22)
        Me.Txt_EndingPeriod.TabIndex = 73
        Me.Txt_EndingPeriod.Visible = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(40, 311)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(52, 22)
        Me.Txt_StartingPeriod.TabIndex = 72
        Me.Txt_StartingPeriod.Visible = False
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column12, Me.Column13, Me.Column14, Me.Column15, Me.Column38, Me.Column39, Me.Column21, Me.Column22, Me.Column23, Me.Column24, Me.Column40, Me.Column41, Me.Column25, Me.Column26, Me.Column27, Me.Column28, Me.Column42, Me.Column43, Me.Column29, Me.Column30, Me.Column31, Me.Column32, Me.Column44, Me.Column45, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column16, Me.Column17, Me.Column46, Me.Column47, Me.Column48, Me.Column49, Me.Column50, Me.Column51, Me.Column72, Me.Column73, Me.Column74, Me.Column75, Me.Column77, Me.Column78, Me.Column79, Me.Column80, Me.Column81, Me.Column82, Me.Column83, Me.Column84, Me.Column85, Me.Column86, Me.Column87, Me.Column88, Me.Column89, Me.Column90, Me.Column91, Me.Column92, Me.Column93, Me.Column94, Me.Column95, Me.Column96, Me.Column19, Me.Column20})
        Me.DGV_Display.Location = New System.Drawing.Point(101, 223)
        Me.DGV_Display.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.ReadOnly = True
        Me.DGV_Display.RowHeadersWidth = 51
        Me.DGV_Display.Size = New System.Drawing.Size(68, 37)
        Me.DGV_Display.TabIndex = 71
        Me.DGV_Display.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.MinimumWidth = 6
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 125
        '
        'Column2
        '
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 350
        '
        'Column3
        '
        Me.Column3.HeaderText = "VchType"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "VchNumber"
        Me.Column4.MinimumWidth = 6
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 125
        '
        'Column5
        '
        Me.Column5.HeaderText = "Debit"
        Me.Column5.MinimumWidth = 6
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 125
        '
        'Column6
        '
        Me.Column6.HeaderText = "Credit"
        Me.Column6.MinimumWidth = 6
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "PartyLedgerName"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'Column8
        '
        Me.Column8.HeaderText = "Narration"
        Me.Column8.MinimumWidth = 6
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 125
        '
        'Column12
        '
        Me.Column12.HeaderText = "BillwiseName1"
        Me.Column12.MinimumWidth = 6
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.Width = 125
        '
        'Column13
        '
        Me.Column13.HeaderText = "BillwiseType1"
        Me.Column13.MinimumWidth = 6
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 125
        '
        'Column14
        '
        Me.Column14.HeaderText = "BW_Debit1"
        Me.Column14.MinimumWidth = 6
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Width = 125
        '
        'Column15
        '
        Me.Column15.HeaderText = "BW_Credit1"
        Me.Column15.MinimumWidth = 6
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 125
        '
        'Column38
        '
        Me.Column38.HeaderText = "CreditPeriod1"
        Me.Column38.MinimumWidth = 6
        Me.Column38.Name = "Column38"
        Me.Column38.ReadOnly = True
        Me.Column38.Width = 125
        '
        'Column39
        '
        Me.Column39.HeaderText = "DueDate1"
        Me.Column39.MinimumWidth = 6
        Me.Column39.Name = "Column39"
        Me.Column39.ReadOnly = True
        Me.Column39.Width = 125
        '
        'Column21
        '
        Me.Column21.HeaderText = "BillwiseName2"
        Me.Column21.MinimumWidth = 6
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Width = 125
        '
        'Column22
        '
        Me.Column22.HeaderText = "BillwiseType2"
        Me.Column22.MinimumWidth = 6
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        Me.Column22.Width = 125
        '
        'Column23
        '
        Me.Column23.HeaderText = "BW_Debit2"
        Me.Column23.MinimumWidth = 6
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        Me.Column23.Width = 125
        '
        'Column24
        '
        Me.Column24.HeaderText = "BW_Credit2"
        Me.Column24.MinimumWidth = 6
        Me.Column24.Name = "Column24"
        Me.Column24.ReadOnly = True
        Me.Column24.Width = 125
        '
        'Column40
        '
        Me.Column40.HeaderText = "CreditPeriod2"
        Me.Column40.MinimumWidth = 6
        Me.Column40.Name = "Column40"
        Me.Column40.ReadOnly = True
        Me.Column40.Width = 125
        '
        'Column41
        '
        Me.Column41.HeaderText = "DueDate2"
        Me.Column41.MinimumWidth = 6
        Me.Column41.Name = "Column41"
        Me.Column41.ReadOnly = True
        Me.Column41.Width = 125
        '
        'Column25
        '
        Me.Column25.HeaderText = "BillwiseName3"
        Me.Column25.MinimumWidth = 6
        Me.Column25.Name = "Column25"
        Me.Column25.ReadOnly = True
        Me.Column25.Width = 125
        '
        'Column26
        '
        Me.Column26.HeaderText = "BillwiseType3"
        Me.Column26.MinimumWidth = 6
        Me.Column26.Name = "Column26"
        Me.Column26.ReadOnly = True
        Me.Column26.Width = 125
        '
        'Column27
        '
        Me.Column27.HeaderText = "BW_Debit3"
        Me.Column27.MinimumWidth = 6
        Me.Column27.Name = "Column27"
        Me.Column27.ReadOnly = True
        Me.Column27.Width = 125
        '
        'Column28
        '
        Me.Column28.HeaderText = "BW_Credit3"
        Me.Column28.MinimumWidth = 6
        Me.Column28.Name = "Column28"
        Me.Column28.ReadOnly = True
        Me.Column28.Width = 125
        '
        'Column42
        '
        Me.Column42.HeaderText = "CreditPeriod3"
        Me.Column42.MinimumWidth = 6
        Me.Column42.Name = "Column42"
        Me.Column42.ReadOnly = True
        Me.Column42.Width = 125
        '
        'Column43
        '
        Me.Column43.HeaderText = "DueDate3"
        Me.Column43.MinimumWidth = 6
        Me.Column43.Name = "Column43"
        Me.Column43.ReadOnly = True
        Me.Column43.Width = 125
        '
        'Column29
        '
        Me.Column29.HeaderText = "BillwiseName4"
        Me.Column29.MinimumWidth = 6
        Me.Column29.Name = "Column29"
        Me.Column29.ReadOnly = True
        Me.Column29.Width = 125
        '
        'Column30
        '
        Me.Column30.HeaderText = "BillwiseType4"
        Me.Column30.MinimumWidth = 6
        Me.Column30.Name = "Column30"
        Me.Column30.ReadOnly = True
        Me.Column30.Width = 125
        '
        'Column31
        '
        Me.Column31.HeaderText = "BW_Debit4"
        Me.Column31.MinimumWidth = 6
        Me.Column31.Name = "Column31"
        Me.Column31.ReadOnly = True
        Me.Column31.Width = 125
        '
        'Column32
        '
        Me.Column32.HeaderText = "BW_Credit4"
        Me.Column32.MinimumWidth = 6
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        Me.Column32.Width = 125
        '
        'Column44
        '
        Me.Column44.HeaderText = "CreditPeriod4"
        Me.Column44.MinimumWidth = 6
        Me.Column44.Name = "Column44"
        Me.Column44.ReadOnly = True
        Me.Column44.Width = 125
        '
        'Column45
        '
        Me.Column45.HeaderText = "DueDate4"
        Me.Column45.MinimumWidth = 6
        Me.Column45.Name = "Column45"
        Me.Column45.ReadOnly = True
        Me.Column45.Width = 125
        '
        'Column33
        '
        Me.Column33.HeaderText = "BillwiseName5"
        Me.Column33.MinimumWidth = 6
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        Me.Column33.Width = 125
        '
        'Column34
        '
        Me.Column34.HeaderText = "BillwiseType5"
        Me.Column34.MinimumWidth = 6
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        Me.Column34.Width = 125
        '
        'Column35
        '
        Me.Column35.HeaderText = "BW_Debit5"
        Me.Column35.MinimumWidth = 6
        Me.Column35.Name = "Column35"
        Me.Column35.ReadOnly = True
        Me.Column35.Width = 125
        '
        'Column36
        '
        Me.Column36.HeaderText = "BW_Credit5"
        Me.Column36.MinimumWidth = 6
        Me.Column36.Name = "Column36"
        Me.Column36.ReadOnly = True
        Me.Column36.Width = 125
        '
        'Column16
        '
        Me.Column16.HeaderText = "CreditPeriod5"
        Me.Column16.MinimumWidth = 6
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Width = 125
        '
        'Column17
        '
        Me.Column17.HeaderText = "DueDate5"
        Me.Column17.MinimumWidth = 6
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.Width = 125
        '
        'Column46
        '
        Me.Column46.HeaderText = "BillwiseName6"
        Me.Column46.MinimumWidth = 6
        Me.Column46.Name = "Column46"
        Me.Column46.ReadOnly = True
        Me.Column46.Width = 125
        '
        'Column47
        '
        Me.Column47.HeaderText = "BillwiseType6"
        Me.Column47.MinimumWidth = 6
        Me.Column47.Name = "Column47"
        Me.Column47.ReadOnly = True
        Me.Column47.Width = 125
        '
        'Column48
        '
        Me.Column48.HeaderText = "BW_Debit6"
        Me.Column48.MinimumWidth = 6
        Me.Column48.Name = "Column48"
        Me.Column48.ReadOnly = True
        Me.Column48.Width = 125
        '
        'Column49
        '
        Me.Column49.HeaderText = "BW_Credit6"
        Me.Column49.MinimumWidth = 6
        Me.Column49.Name = "Column49"
        Me.Column49.ReadOnly = True
        Me.Column49.Width = 125
        '
        'Column50
        '
        Me.Column50.HeaderText = "CreditPeriod6"
        Me.Column50.MinimumWidth = 6
        Me.Column50.Name = "Column50"
        Me.Column50.ReadOnly = True
        Me.Column50.Width = 125
        '
        'Column51
        '
        Me.Column51.HeaderText = "DueDate6"
        Me.Column51.MinimumWidth = 6
        Me.Column51.Name = "Column51"
        Me.Column51.ReadOnly = True
        Me.Column51.Width = 125
        '
        'Column72
        '
        Me.Column72.HeaderText = "BillwiseName7"
        Me.Column72.MinimumWidth = 6
        Me.Column72.Name = "Column72"
        Me.Column72.ReadOnly = True
        Me.Column72.Width = 125
        '
        'Column73
        '
        Me.Column73.HeaderText = "BillwiseType7"
        Me.Column73.MinimumWidth = 6
        Me.Column73.Name = "Column73"
        Me.Column73.ReadOnly = True
        Me.Column73.Width = 125
        '
        'Column74
        '
        Me.Column74.HeaderText = "BW_Debit7"
        Me.Column74.MinimumWidth = 6
        Me.Column74.Name = "Column74"
        Me.Column74.ReadOnly = True
        Me.Column74.Width = 125
        '
        'Column75
        '
        Me.Column75.HeaderText = "BW_Credit7"
        Me.Column75.MinimumWidth = 6
        Me.Column75.Name = "Column75"
        Me.Column75.ReadOnly = True
        Me.Column75.Width = 125
        '
        'Column77
        '
        Me.Column77.HeaderText = "CreditPeriod7"
        Me.Column77.MinimumWidth = 6
        Me.Column77.Name = "Column77"
        Me.Column77.ReadOnly = True
        Me.Column77.Width = 125
        '
        'Column78
        '
        Me.Column78.HeaderText = "DueDate7"
        Me.Column78.MinimumWidth = 6
        Me.Column78.Name = "Column78"
        Me.Column78.ReadOnly = True
        Me.Column78.Width = 125
        '
        'Column79
        '
        Me.Column79.HeaderText = "BillwiseName8"
        Me.Column79.MinimumWidth = 6
        Me.Column79.Name = "Column79"
        Me.Column79.ReadOnly = True
        Me.Column79.Width = 125
        '
        'Column80
        '
        Me.Column80.HeaderText = "BillwiseType8"
        Me.Column80.MinimumWidth = 6
        Me.Column80.Name = "Column80"
        Me.Column80.ReadOnly = True
        Me.Column80.Width = 125
        '
        'Column81
        '
        Me.Column81.HeaderText = "BW_Debit8"
        Me.Column81.MinimumWidth = 6
        Me.Column81.Name = "Column81"
        Me.Column81.ReadOnly = True
        Me.Column81.Width = 125
        '
        'Column82
        '
        Me.Column82.HeaderText = "BW_Credit8"
        Me.Column82.MinimumWidth = 6
        Me.Column82.Name = "Column82"
        Me.Column82.ReadOnly = True
        Me.Column82.Width = 125
        '
        'Column83
        '
        Me.Column83.HeaderText = "CreditPeriod8"
        Me.Column83.MinimumWidth = 6
        Me.Column83.Name = "Column83"
        Me.Column83.ReadOnly = True
        Me.Column83.Width = 125
        '
        'Column84
        '
        Me.Column84.HeaderText = "DueDate8"
        Me.Column84.MinimumWidth = 6
        Me.Column84.Name = "Column84"
        Me.Column84.ReadOnly = True
        Me.Column84.Width = 125
        '
        'Column85
        '
        Me.Column85.HeaderText = "BillwiseName9"
        Me.Column85.MinimumWidth = 6
        Me.Column85.Name = "Column85"
        Me.Column85.ReadOnly = True
        Me.Column85.Width = 125
        '
        'Column86
        '
        Me.Column86.HeaderText = "BillwiseType9"
        Me.Column86.MinimumWidth = 6
        Me.Column86.Name = "Column86"
        Me.Column86.ReadOnly = True
        Me.Column86.Width = 125
        '
        'Column87
        '
        Me.Column87.HeaderText = "BW_Debit9"
        Me.Column87.MinimumWidth = 6
        Me.Column87.Name = "Column87"
        Me.Column87.ReadOnly = True
        Me.Column87.Width = 125
        '
        'Column88
        '
        Me.Column88.HeaderText = "BW_Credit9"
        Me.Column88.MinimumWidth = 6
        Me.Column88.Name = "Column88"
        Me.Column88.ReadOnly = True
        Me.Column88.Width = 125
        '
        'Column89
        '
        Me.Column89.HeaderText = "CreditPeriod9"
        Me.Column89.MinimumWidth = 6
        Me.Column89.Name = "Column89"
        Me.Column89.ReadOnly = True
        Me.Column89.Width = 125
        '
        'Column90
        '
        Me.Column90.HeaderText = "DueDate9"
        Me.Column90.MinimumWidth = 6
        Me.Column90.Name = "Column90"
        Me.Column90.ReadOnly = True
        Me.Column90.Width = 125
        '
        'Column91
        '
        Me.Column91.HeaderText = "BillwiseName10"
        Me.Column91.MinimumWidth = 6
        Me.Column91.Name = "Column91"
        Me.Column91.ReadOnly = True
        Me.Column91.Width = 125
        '
        'Column92
        '
        Me.Column92.HeaderText = "BillwiseType10"
        Me.Column92.MinimumWidth = 6
        Me.Column92.Name = "Column92"
        Me.Column92.ReadOnly = True
        Me.Column92.Width = 125
        '
        'Column93
        '
        Me.Column93.HeaderText = "BW_Debit10"
        Me.Column93.MinimumWidth = 6
        Me.Column93.Name = "Column93"
        Me.Column93.ReadOnly = True
        Me.Column93.Width = 125
        '
        'Column94
        '
        Me.Column94.HeaderText = "BW_Credit10"
        Me.Column94.MinimumWidth = 6
        Me.Column94.Name = "Column94"
        Me.Column94.ReadOnly = True
        Me.Column94.Width = 125
        '
        'Column95
        '
        Me.Column95.HeaderText = "CreditPeriod10"
        Me.Column95.MinimumWidth = 6
        Me.Column95.Name = "Column95"
        Me.Column95.ReadOnly = True
        Me.Column95.Width = 125
        '
        'Column96
        '
        Me.Column96.HeaderText = "DueDate10"
        Me.Column96.MinimumWidth = 6
        Me.Column96.Name = "Column96"
        Me.Column96.ReadOnly = True
        Me.Column96.Width = 125
        '
        'Column19
        '
        Me.Column19.HeaderText = "Parent"
        Me.Column19.MinimumWidth = 6
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.Width = 125
        '
        'Column20
        '
        Me.Column20.HeaderText = "PrimaryGroup"
        Me.Column20.MinimumWidth = 6
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.Width = 125
        '
        'DGV_Display1
        '
        Me.DGV_Display1.AllowUserToAddRows = False
        Me.DGV_Display1.AllowUserToDeleteRows = False
        Me.DGV_Display1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column10, Me.Column11})
        Me.DGV_Display1.Location = New System.Drawing.Point(101, 311)
        Me.DGV_Display1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display1.Name = "DGV_Display1"
        Me.DGV_Display1.ReadOnly = True
        Me.DGV_Display1.RowHeadersWidth = 51
        Me.DGV_Display1.Size = New System.Drawing.Size(68, 33)
        Me.DGV_Display1.TabIndex = 70
        Me.DGV_Display1.Visible = False
        '
        'Column10
        '
        Me.Column10.HeaderText = "Voucher Type"
        Me.Column10.MinimumWidth = 6
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 125
        '
        'Column11
        '
        Me.Column11.HeaderText = "Count"
        Me.Column11.MinimumWidth = 6
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 125
        '
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(101, 267)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(67, 36)
        Me.RTxt_XML.TabIndex = 68
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Chk_VoucherType
        '
        Me.Chk_VoucherType.CheckOnClick = True
        Me.Chk_VoucherType.FormattingEnabled = True
        Me.Chk_VoucherType.Location = New System.Drawing.Point(323, 206)
        Me.Chk_VoucherType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_VoucherType.Name = "Chk_VoucherType"
        Me.Chk_VoucherType.Size = New System.Drawing.Size(251, 123)
        Me.Chk_VoucherType.TabIndex = 51
        '
        'Chk_PartyLedgerName
        '
        Me.Chk_PartyLedgerName.AutoSize = True
        Me.Chk_PartyLedgerName.Checked = True
        Me.Chk_PartyLedgerName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedgerName.Location = New System.Drawing.Point(324, 433)
        Me.Chk_PartyLedgerName.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PartyLedgerName.Name = "Chk_PartyLedgerName"
        Me.Chk_PartyLedgerName.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyLedgerName.TabIndex = 59
        Me.Chk_PartyLedgerName.Text = "Party Ledger Names"
        Me.Chk_PartyLedgerName.UseVisualStyleBackColor = True
        '
        'Chk_Narration
        '
        Me.Chk_Narration.AutoSize = True
        Me.Chk_Narration.Checked = True
        Me.Chk_Narration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration.Location = New System.Drawing.Point(324, 406)
        Me.Chk_Narration.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Narration.Name = "Chk_Narration"
        Me.Chk_Narration.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration.TabIndex = 58
        Me.Chk_Narration.Text = "Narrations"
        Me.Chk_Narration.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(188, 378)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 16)
        Me.Label8.TabIndex = 57
        Me.Label8.Text = "Include (Show) :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(127, 175)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(139, 16)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "Select Voucher Type :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Input_StrDate)
        Me.GroupBox1.Controls.Add(Me.Input_EndDate)
        Me.GroupBox1.Location = New System.Drawing.Point(121, 79)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(492, 86)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 26)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 16)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Fin. Year Beginning :"
        '
        'Input_StrDate
        '
        Me.Input_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Input_StrDate.Location = New System.Drawing.Point(201, 26)
        Me.Input_StrDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Input_StrDate.Name = "Input_StrDate"
        Me.Input_StrDate.Size = New System.Drawing.Size(223, 22)
        Me.Input_StrDate.TabIndex = 29
        '
        'Input_EndDate
        '
        Me.Input_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Input_EndDate.Location = New System.Drawing.Point(201, 55)
        Me.Input_EndDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Input_EndDate.Name = "Input_EndDate"
        Me.Input_EndDate.Size = New System.Drawing.Size(223, 22)
        Me.Input_EndDate.TabIndex = 30
        '
        'MonthWise
        '
        Me.MonthWise.BackColor = System.Drawing.SystemColors.Control
        Me.MonthWise.Controls.Add(Me.DGV_DisplayMonthWise)
        Me.MonthWise.Controls.Add(Me.Chk_IndexSheet1)
        Me.MonthWise.Controls.Add(Me.GroupBox11)
        Me.MonthWise.Controls.Add(Me.DGV_Display2)
        Me.MonthWise.Controls.Add(Me.Label24)
        Me.MonthWise.Controls.Add(Me.Chk_Mon_PriGrp)
        Me.MonthWise.Controls.Add(Me.Chk_Mon_Parent)
        Me.MonthWise.Controls.Add(Me.Chk_BillWise2)
        Me.MonthWise.Controls.Add(Me.Chk_AllVchSelectAll)
        Me.MonthWise.Controls.Add(Me.GroupBox8)
        Me.MonthWise.Controls.Add(Me.Dgv_NoRecordLedger1)
        Me.MonthWise.Controls.Add(Me.Txt_WorkbookPath)
        Me.MonthWise.Controls.Add(Me.CheckBox2)
        Me.MonthWise.Controls.Add(Me.cboAppendPrimaryFile)
        Me.MonthWise.Controls.Add(Me.lstRelationAppendFiles)
        Me.MonthWise.Controls.Add(Me.lstSelFlds)
        Me.MonthWise.Controls.Add(Me.cboAppendSecondaryFile)
        Me.MonthWise.Controls.Add(Me.ChkLB_AppendFiles)
        Me.MonthWise.Controls.Add(Me.DGV_DisplayExt1)
        Me.MonthWise.Controls.Add(Me.Label14)
        Me.MonthWise.Controls.Add(Me.Chk_PartyName3)
        Me.MonthWise.Controls.Add(Me.Chk_Narration3)
        Me.MonthWise.Controls.Add(Me.Chk_Ext_VchType1)
        Me.MonthWise.Controls.Add(Me.Rb_Ext_Select1)
        Me.MonthWise.Controls.Add(Me.Rb_Ext_All1)
        Me.MonthWise.Controls.Add(Me.Label15)
        Me.MonthWise.Controls.Add(Me.GroupBox7)
        Me.MonthWise.Controls.Add(Me.Grp_Mon_Contains)
        Me.MonthWise.Controls.Add(Me.Grp_Grouped1)
        Me.MonthWise.Controls.Add(Me.Grp_Equal1)
        Me.MonthWise.Location = New System.Drawing.Point(4, 27)
        Me.MonthWise.Margin = New System.Windows.Forms.Padding(4)
        Me.MonthWise.Name = "MonthWise"
        Me.MonthWise.Size = New System.Drawing.Size(823, 537)
        Me.MonthWise.TabIndex = 3
        Me.MonthWise.Text = "Month-wise"
        '
        'DGV_DisplayMonthWise
        '
        Me.DGV_DisplayMonthWise.AllowUserToAddRows = False
        Me.DGV_DisplayMonthWise.AllowUserToDeleteRows = False
        Me.DGV_DisplayMonthWise.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayMonthWise.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayMonthWise.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn162, Me.DataGridViewTextBoxColumn163, Me.DataGridViewTextBoxColumn164, Me.DataGridViewTextBoxColumn165, Me.DataGridViewTextBoxColumn166, Me.DataGridViewTextBoxColumn167, Me.DataGridViewTextBoxColumn168, Me.DataGridViewTextBoxColumn169, Me.DataGridViewTextBoxColumn170, Me.DataGridViewTextBoxColumn171, Me.DataGridViewTextBoxColumn172, Me.DataGridViewTextBoxColumn173, Me.CreditPeriod1, Me.Column37, Me.DataGridViewTextBoxColumn174, Me.DataGridViewTextBoxColumn175, Me.DataGridViewTextBoxColumn176, Me.DataGridViewTextBoxColumn177, Me.CreditPeriod2, Me.DueDate2, Me.DataGridViewTextBoxColumn178, Me.DataGridViewTextBoxColumn179, Me.DataGridViewTextBoxColumn180, Me.DataGridViewTextBoxColumn181, Me.CreditPeriod3, Me.DueDate3, Me.DataGridViewTextBoxColumn182, Me.DataGridViewTextBoxColumn183, Me.DataGridViewTextBoxColumn184, Me.DataGridViewTextBoxColumn185, Me.PeriodPeriod4, Me.DueDate4, Me.DataGridViewTextBoxColumn186, Me.DataGridViewTextBoxColumn187, Me.DataGridViewTextBoxColumn188, Me.DataGridViewTextBoxColumn189, Me.DataGridViewTextBoxColumn190, Me.DataGridViewTextBoxColumn191, Me.BillwiseName6, Me.BillwiseType6, Me.BW_Debit6, Me.BW_Credit6, Me.CreditPeriod6, Me.DueDate6, Me.BillwiseName7, Me.BillwiseType7, Me.BW_Debit7, Me.BW_Credit7, Me.CreditPeriod7, Me.DueDate7, Me.BillwiseName8, Me.BillwiseType8, Me.BW_Debit8, Me.BW_Credit8, Me.CreditPeriod8, Me.DueDate8, Me.BillwiseName9, Me.BillwiseType9, Me.BW_Debit9, Me.BW_Credit9, Me.CreditPeriod9, Me.DueDate9, Me.BillwiseName10, Me.BillwiseType10, Me.BW_Debit10, Me.BW_Credit10, Me.CreditPeriod10, Me.DueDate10, Me.DataGridViewTextBoxColumn192, Me.DataGridViewTextBoxColumn193})
        Me.DGV_DisplayMonthWise.Location = New System.Drawing.Point(507, 458)
        Me.DGV_DisplayMonthWise.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayMonthWise.Name = "DGV_DisplayMonthWise"
        Me.DGV_DisplayMonthWise.ReadOnly = True
        Me.DGV_DisplayMonthWise.RowHeadersWidth = 51
        Me.DGV_DisplayMonthWise.Size = New System.Drawing.Size(68, 37)
        Me.DGV_DisplayMonthWise.TabIndex = 231
        Me.DGV_DisplayMonthWise.Visible = False
        '
        'DataGridViewTextBoxColumn162
        '
        Me.DataGridViewTextBoxColumn162.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn162.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn162.Name = "DataGridViewTextBoxColumn162"
        Me.DataGridViewTextBoxColumn162.ReadOnly = True
        Me.DataGridViewTextBoxColumn162.Width = 125
        '
        'DataGridViewTextBoxColumn163
        '
        Me.DataGridViewTextBoxColumn163.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn163.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn163.Name = "DataGridViewTextBoxColumn163"
        Me.DataGridViewTextBoxColumn163.ReadOnly = True
        Me.DataGridViewTextBoxColumn163.Width = 350
        '
        'DataGridViewTextBoxColumn164
        '
        Me.DataGridViewTextBoxColumn164.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn164.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn164.Name = "DataGridViewTextBoxColumn164"
        Me.DataGridViewTextBoxColumn164.ReadOnly = True
        Me.DataGridViewTextBoxColumn164.Width = 150
        '
        'DataGridViewTextBoxColumn165
        '
        Me.DataGridViewTextBoxColumn165.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn165.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn165.Name = "DataGridViewTextBoxColumn165"
        Me.DataGridViewTextBoxColumn165.ReadOnly = True
        Me.DataGridViewTextBoxColumn165.Width = 125
        '
        'DataGridViewTextBoxColumn166
        '
        Me.DataGridViewTextBoxColumn166.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn166.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn166.Name = "DataGridViewTextBoxColumn166"
        Me.DataGridViewTextBoxColumn166.ReadOnly = True
        Me.DataGridViewTextBoxColumn166.Width = 125
        '
        'DataGridViewTextBoxColumn167
        '
        Me.DataGridViewTextBoxColumn167.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn167.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn167.Name = "DataGridViewTextBoxColumn167"
        Me.DataGridViewTextBoxColumn167.ReadOnly = True
        Me.DataGridViewTextBoxColumn167.Width = 125
        '
        'DataGridViewTextBoxColumn168
        '
        Me.DataGridViewTextBoxColumn168.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn168.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn168.Name = "DataGridViewTextBoxColumn168"
        Me.DataGridViewTextBoxColumn168.ReadOnly = True
        Me.DataGridViewTextBoxColumn168.Width = 125
        '
        'DataGridViewTextBoxColumn169
        '
        Me.DataGridViewTextBoxColumn169.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn169.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn169.Name = "DataGridViewTextBoxColumn169"
        Me.DataGridViewTextBoxColumn169.ReadOnly = True
        Me.DataGridViewTextBoxColumn169.Width = 125
        '
        'DataGridViewTextBoxColumn170
        '
        Me.DataGridViewTextBoxColumn170.HeaderText = "BillwiseName1"
        Me.DataGridViewTextBoxColumn170.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn170.Name = "DataGridViewTextBoxColumn170"
        Me.DataGridViewTextBoxColumn170.ReadOnly = True
        Me.DataGridViewTextBoxColumn170.Width = 125
        '
        'DataGridViewTextBoxColumn171
        '
        Me.DataGridViewTextBoxColumn171.HeaderText = "BillwiseType1"
        Me.DataGridViewTextBoxColumn171.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn171.Name = "DataGridViewTextBoxColumn171"
        Me.DataGridViewTextBoxColumn171.ReadOnly = True
        Me.DataGridViewTextBoxColumn171.Width = 125
        '
        'DataGridViewTextBoxColumn172
        '
        Me.DataGridViewTextBoxColumn172.HeaderText = "BW_Debit1"
        Me.DataGridViewTextBoxColumn172.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn172.Name = "DataGridViewTextBoxColumn172"
        Me.DataGridViewTextBoxColumn172.ReadOnly = True
        Me.DataGridViewTextBoxColumn172.Width = 125
        '
        'DataGridViewTextBoxColumn173
        '
        Me.DataGridViewTextBoxColumn173.HeaderText = "BW_Credit1"
        Me.DataGridViewTextBoxColumn173.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn173.Name = "DataGridViewTextBoxColumn173"
        Me.DataGridViewTextBoxColumn173.ReadOnly = True
        Me.DataGridViewTextBoxColumn173.Width = 125
        '
        'CreditPeriod1
        '
        Me.CreditPeriod1.HeaderText = "CreditPeriod1"
        Me.CreditPeriod1.MinimumWidth = 6
        Me.CreditPeriod1.Name = "CreditPeriod1"
        Me.CreditPeriod1.ReadOnly = True
        Me.CreditPeriod1.Width = 125
        '
        'Column37
        '
        Me.Column37.HeaderText = "DueDate1"
        Me.Column37.MinimumWidth = 6
        Me.Column37.Name = "Column37"
        Me.Column37.ReadOnly = True
        Me.Column37.Width = 125
        '
        'DataGridViewTextBoxColumn174
        '
        Me.DataGridViewTextBoxColumn174.HeaderText = "BillwiseName2"
        Me.DataGridViewTextBoxColumn174.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn174.Name = "DataGridViewTextBoxColumn174"
        Me.DataGridViewTextBoxColumn174.ReadOnly = True
        Me.DataGridViewTextBoxColumn174.Width = 125
        '
        'DataGridViewTextBoxColumn175
        '
        Me.DataGridViewTextBoxColumn175.HeaderText = "BillwiseType2"
        Me.DataGridViewTextBoxColumn175.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn175.Name = "DataGridViewTextBoxColumn175"
        Me.DataGridViewTextBoxColumn175.ReadOnly = True
        Me.DataGridViewTextBoxColumn175.Width = 125
        '
        'DataGridViewTextBoxColumn176
        '
        Me.DataGridViewTextBoxColumn176.HeaderText = "BW_Debit2"
        Me.DataGridViewTextBoxColumn176.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn176.Name = "DataGridViewTextBoxColumn176"
        Me.DataGridViewTextBoxColumn176.ReadOnly = True
        Me.DataGridViewTextBoxColumn176.Width = 125
        '
        'DataGridViewTextBoxColumn177
        '
        Me.DataGridViewTextBoxColumn177.HeaderText = "BW_Credit2"
        Me.DataGridViewTextBoxColumn177.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn177.Name = "DataGridViewTextBoxColumn177"
        Me.DataGridViewTextBoxColumn177.ReadOnly = True
        Me.DataGridViewTextBoxColumn177.Width = 125
        '
        'CreditPeriod2
        '
        Me.CreditPeriod2.HeaderText = "CreditPeriod2"
        Me.CreditPeriod2.MinimumWidth = 6
        Me.CreditPeriod2.Name = "CreditPeriod2"
        Me.CreditPeriod2.ReadOnly = True
        Me.CreditPeriod2.Width = 125
        '
        'DueDate2
        '
        Me.DueDate2.HeaderText = "DueDate2"
        Me.DueDate2.MinimumWidth = 6
        Me.DueDate2.Name = "DueDate2"
        Me.DueDate2.ReadOnly = True
        Me.DueDate2.Width = 125
        '
        'DataGridViewTextBoxColumn178
        '
        Me.DataGridViewTextBoxColumn178.HeaderText = "BillwiseName3"
        Me.DataGridViewTextBoxColumn178.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn178.Name = "DataGridViewTextBoxColumn178"
        Me.DataGridViewTextBoxColumn178.ReadOnly = True
        Me.DataGridViewTextBoxColumn178.Width = 125
        '
        'DataGridViewTextBoxColumn179
        '
        Me.DataGridViewTextBoxColumn179.HeaderText = "BillwiseType3"
        Me.DataGridViewTextBoxColumn179.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn179.Name = "DataGridViewTextBoxColumn179"
        Me.DataGridViewTextBoxColumn179.ReadOnly = True
        Me.DataGridViewTextBoxColumn179.Width = 125
        '
        'DataGridViewTextBoxColumn180
        '
        Me.DataGridViewTextBoxColumn180.HeaderText = "BW_Debit3"
        Me.DataGridViewTextBoxColumn180.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn180.Name = "DataGridViewTextBoxColumn180"
        Me.DataGridViewTextBoxColumn180.ReadOnly = True
        Me.DataGridViewTextBoxColumn180.Width = 125
        '
        'DataGridViewTextBoxColumn181
        '
        Me.DataGridViewTextBoxColumn181.HeaderText = "BW_Credit3"
        Me.DataGridViewTextBoxColumn181.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn181.Name = "DataGridViewTextBoxColumn181"
        Me.DataGridViewTextBoxColumn181.ReadOnly = True
        Me.DataGridViewTextBoxColumn181.Width = 125
        '
        'CreditPeriod3
        '
        Me.CreditPeriod3.HeaderText = "CreditPeriod3"
        Me.CreditPeriod3.MinimumWidth = 6
        Me.CreditPeriod3.Name = "CreditPeriod3"
        Me.CreditPeriod3.ReadOnly = True
        Me.CreditPeriod3.Width = 125
        '
        'DueDate3
        '
        Me.DueDate3.HeaderText = "DueDate3"
        Me.DueDate3.MinimumWidth = 6
        Me.DueDate3.Name = "DueDate3"
        Me.DueDate3.ReadOnly = True
        Me.DueDate3.Width = 125
        '
        'DataGridViewTextBoxColumn182
        '
        Me.DataGridViewTextBoxColumn182.HeaderText = "BillwiseName4"
        Me.DataGridViewTextBoxColumn182.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn182.Name = "DataGridViewTextBoxColumn182"
        Me.DataGridViewTextBoxColumn182.ReadOnly = True
        Me.DataGridViewTextBoxColumn182.Width = 125
        '
        'DataGridViewTextBoxColumn183
        '
        Me.DataGridViewTextBoxColumn183.HeaderText = "BillwiseType4"
        Me.DataGridViewTextBoxColumn183.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn183.Name = "DataGridViewTextBoxColumn183"
        Me.DataGridViewTextBoxColumn183.ReadOnly = True
        Me.DataGridViewTextBoxColumn183.Width = 125
        '
        'DataGridViewTextBoxColumn184
        '
        Me.DataGridViewTextBoxColumn184.HeaderText = "BW_Debit4"
        Me.DataGridViewTextBoxColumn184.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn184.Name = "DataGridViewTextBoxColumn184"
        Me.DataGridViewTextBoxColumn184.ReadOnly = True
        Me.DataGridViewTextBoxColumn184.Width = 125
        '
        'DataGridViewTextBoxColumn185
        '
        Me.DataGridViewTextBoxColumn185.HeaderText = "BW_Credit4"
        Me.DataGridViewTextBoxColumn185.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn185.Name = "DataGridViewTextBoxColumn185"
        Me.DataGridViewTextBoxColumn185.ReadOnly = True
        Me.DataGridViewTextBoxColumn185.Width = 125
        '
        'PeriodPeriod4
        '
        Me.PeriodPeriod4.HeaderText = "PeriodPeriod4"
        Me.PeriodPeriod4.MinimumWidth = 6
        Me.PeriodPeriod4.Name = "PeriodPeriod4"
        Me.PeriodPeriod4.ReadOnly = True
        Me.PeriodPeriod4.Width = 125
        '
        'DueDate4
        '
        Me.DueDate4.HeaderText = "DueDate4"
        Me.DueDate4.MinimumWidth = 6
        Me.DueDate4.Name = "DueDate4"
        Me.DueDate4.ReadOnly = True
        Me.DueDate4.Width = 125
        '
        'DataGridViewTextBoxColumn186
        '
        Me.DataGridViewTextBoxColumn186.HeaderText = "BillwiseName5"
        Me.DataGridViewTextBoxColumn186.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn186.Name = "DataGridViewTextBoxColumn186"
        Me.DataGridViewTextBoxColumn186.ReadOnly = True
        Me.DataGridViewTextBoxColumn186.Width = 125
        '
        'DataGridViewTextBoxColumn187
        '
        Me.DataGridViewTextBoxColumn187.HeaderText = "BillwiseType5"
        Me.DataGridViewTextBoxColumn187.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn187.Name = "DataGridViewTextBoxColumn187"
        Me.DataGridViewTextBoxColumn187.ReadOnly = True
        Me.DataGridViewTextBoxColumn187.Width = 125
        '
        'DataGridViewTextBoxColumn188
        '
        Me.DataGridViewTextBoxColumn188.HeaderText = "BW_Debit5"
        Me.DataGridViewTextBoxColumn188.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn188.Name = "DataGridViewTextBoxColumn188"
        Me.DataGridViewTextBoxColumn188.ReadOnly = True
        Me.DataGridViewTextBoxColumn188.Width = 125
        '
        'DataGridViewTextBoxColumn189
        '
        Me.DataGridViewTextBoxColumn189.HeaderText = "BW_Credit5"
        Me.DataGridViewTextBoxColumn189.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn189.Name = "DataGridViewTextBoxColumn189"
        Me.DataGridViewTextBoxColumn189.ReadOnly = True
        Me.DataGridViewTextBoxColumn189.Width = 125
        '
        'DataGridViewTextBoxColumn190
        '
        Me.DataGridViewTextBoxColumn190.HeaderText = "CreditPeriod5"
        Me.DataGridViewTextBoxColumn190.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn190.Name = "DataGridViewTextBoxColumn190"
        Me.DataGridViewTextBoxColumn190.ReadOnly = True
        Me.DataGridViewTextBoxColumn190.Width = 125
        '
        'DataGridViewTextBoxColumn191
        '
        Me.DataGridViewTextBoxColumn191.HeaderText = "DueDate5"
        Me.DataGridViewTextBoxColumn191.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn191.Name = "DataGridViewTextBoxColumn191"
        Me.DataGridViewTextBoxColumn191.ReadOnly = True
        Me.DataGridViewTextBoxColumn191.Width = 125
        '
        'BillwiseName6
        '
        Me.BillwiseName6.HeaderText = "BillwiseName6"
        Me.BillwiseName6.MinimumWidth = 6
        Me.BillwiseName6.Name = "BillwiseName6"
        Me.BillwiseName6.ReadOnly = True
        Me.BillwiseName6.Width = 125
        '
        'BillwiseType6
        '
        Me.BillwiseType6.HeaderText = "BillwiseType6"
        Me.BillwiseType6.MinimumWidth = 6
        Me.BillwiseType6.Name = "BillwiseType6"
        Me.BillwiseType6.ReadOnly = True
        Me.BillwiseType6.Width = 125
        '
        'BW_Debit6
        '
        Me.BW_Debit6.HeaderText = "BW_Debit6"
        Me.BW_Debit6.MinimumWidth = 6
        Me.BW_Debit6.Name = "BW_Debit6"
        Me.BW_Debit6.ReadOnly = True
        Me.BW_Debit6.Width = 125
        '
        'BW_Credit6
        '
        Me.BW_Credit6.HeaderText = "BW_Credit6"
        Me.BW_Credit6.MinimumWidth = 6
        Me.BW_Credit6.Name = "BW_Credit6"
        Me.BW_Credit6.ReadOnly = True
        Me.BW_Credit6.Width = 125
        '
        'CreditPeriod6
        '
        Me.CreditPeriod6.HeaderText = "CreditPeriod6"
        Me.CreditPeriod6.MinimumWidth = 6
        Me.CreditPeriod6.Name = "CreditPeriod6"
        Me.CreditPeriod6.ReadOnly = True
        Me.CreditPeriod6.Width = 125
        '
        'DueDate6
        '
        Me.DueDate6.HeaderText = "DueDate6"
        Me.DueDate6.MinimumWidth = 6
        Me.DueDate6.Name = "DueDate6"
        Me.DueDate6.ReadOnly = True
        Me.DueDate6.Width = 125
        '
        'BillwiseName7
        '
        Me.BillwiseName7.HeaderText = "BillwiseName7"
        Me.BillwiseName7.MinimumWidth = 6
        Me.BillwiseName7.Name = "BillwiseName7"
        Me.BillwiseName7.ReadOnly = True
        Me.BillwiseName7.Width = 125
        '
        'BillwiseType7
        '
        Me.BillwiseType7.HeaderText = "BillwiseType7"
        Me.BillwiseType7.MinimumWidth = 6
        Me.BillwiseType7.Name = "BillwiseType7"
        Me.BillwiseType7.ReadOnly = True
        Me.BillwiseType7.Width = 125
        '
        'BW_Debit7
        '
        Me.BW_Debit7.HeaderText = "BW_Debit7"
        Me.BW_Debit7.MinimumWidth = 6
        Me.BW_Debit7.Name = "BW_Debit7"
        Me.BW_Debit7.ReadOnly = True
        Me.BW_Debit7.Width = 125
        '
        'BW_Credit7
        '
        Me.BW_Credit7.HeaderText = "BW_Credit7"
        Me.BW_Credit7.MinimumWidth = 6
        Me.BW_Credit7.Name = "BW_Credit7"
        Me.BW_Credit7.ReadOnly = True
        Me.BW_Credit7.Width = 125
        '
        'CreditPeriod7
        '
        Me.CreditPeriod7.HeaderText = "CreditPeriod7"
        Me.CreditPeriod7.MinimumWidth = 6
        Me.CreditPeriod7.Name = "CreditPeriod7"
        Me.CreditPeriod7.ReadOnly = True
        Me.CreditPeriod7.Width = 125
        '
        'DueDate7
        '
        Me.DueDate7.HeaderText = "DueDate7"
        Me.DueDate7.MinimumWidth = 6
        Me.DueDate7.Name = "DueDate7"
        Me.DueDate7.ReadOnly = True
        Me.DueDate7.Width = 125
        '
        'BillwiseName8
        '
        Me.BillwiseName8.HeaderText = "BillwiseName8"
        Me.BillwiseName8.MinimumWidth = 6
        Me.BillwiseName8.Name = "BillwiseName8"
        Me.BillwiseName8.ReadOnly = True
        Me.BillwiseName8.Width = 125
        '
        'BillwiseType8
        '
        Me.BillwiseType8.HeaderText = "BillwiseType8"
        Me.BillwiseType8.MinimumWidth = 6
        Me.BillwiseType8.Name = "BillwiseType8"
        Me.BillwiseType8.ReadOnly = True
        Me.BillwiseType8.Width = 125
        '
        'BW_Debit8
        '
        Me.BW_Debit8.HeaderText = "BW_Debit8"
        Me.BW_Debit8.MinimumWidth = 6
        Me.BW_Debit8.Name = "BW_Debit8"
        Me.BW_Debit8.ReadOnly = True
        Me.BW_Debit8.Width = 125
        '
        'BW_Credit8
        '
        Me.BW_Credit8.HeaderText = "BW_Credit8"
        Me.BW_Credit8.MinimumWidth = 6
        Me.BW_Credit8.Name = "BW_Credit8"
        Me.BW_Credit8.ReadOnly = True
        Me.BW_Credit8.Width = 125
        '
        'CreditPeriod8
        '
        Me.CreditPeriod8.HeaderText = "CreditPeriod8"
        Me.CreditPeriod8.MinimumWidth = 6
        Me.CreditPeriod8.Name = "CreditPeriod8"
        Me.CreditPeriod8.ReadOnly = True
        Me.CreditPeriod8.Width = 125
        '
        'DueDate8
        '
        Me.DueDate8.HeaderText = "DueDate8"
        Me.DueDate8.MinimumWidth = 6
        Me.DueDate8.Name = "DueDate8"
        Me.DueDate8.ReadOnly = True
        Me.DueDate8.Width = 125
        '
        'BillwiseName9
        '
        Me.BillwiseName9.HeaderText = "BillwiseName9"
        Me.BillwiseName9.MinimumWidth = 6
        Me.BillwiseName9.Name = "BillwiseName9"
        Me.BillwiseName9.ReadOnly = True
        Me.BillwiseName9.Width = 125
        '
        'BillwiseType9
        '
        Me.BillwiseType9.HeaderText = "BillwiseType9"
        Me.BillwiseType9.MinimumWidth = 6
        Me.BillwiseType9.Name = "BillwiseType9"
        Me.BillwiseType9.ReadOnly = True
        Me.BillwiseType9.Width = 125
        '
        'BW_Debit9
        '
        Me.BW_Debit9.HeaderText = "BW_Debit9"
        Me.BW_Debit9.MinimumWidth = 6
        Me.BW_Debit9.Name = "BW_Debit9"
        Me.BW_Debit9.ReadOnly = True
        Me.BW_Debit9.Width = 125
        '
        'BW_Credit9
        '
        Me.BW_Credit9.HeaderText = "BW_Credit9"
        Me.BW_Credit9.MinimumWidth = 6
        Me.BW_Credit9.Name = "BW_Credit9"
        Me.BW_Credit9.ReadOnly = True
        Me.BW_Credit9.Width = 125
        '
        'CreditPeriod9
        '
        Me.CreditPeriod9.HeaderText = "CreditPeriod9"
        Me.CreditPeriod9.MinimumWidth = 6
        Me.CreditPeriod9.Name = "CreditPeriod9"
        Me.CreditPeriod9.ReadOnly = True
        Me.CreditPeriod9.Width = 125
        '
        'DueDate9
        '
        Me.DueDate9.HeaderText = "DueDate9"
        Me.DueDate9.MinimumWidth = 6
        Me.DueDate9.Name = "DueDate9"
        Me.DueDate9.ReadOnly = True
        Me.DueDate9.Width = 125
        '
        'BillwiseName10
        '
        Me.BillwiseName10.HeaderText = "BillwiseName10"
        Me.BillwiseName10.MinimumWidth = 6
        Me.BillwiseName10.Name = "BillwiseName10"
        Me.BillwiseName10.ReadOnly = True
        Me.BillwiseName10.Width = 125
        '
        'BillwiseType10
        '
        Me.BillwiseType10.HeaderText = "BillwiseType10"
        Me.BillwiseType10.MinimumWidth = 6
        Me.BillwiseType10.Name = "BillwiseType10"
        Me.BillwiseType10.ReadOnly = True
        Me.BillwiseType10.Width = 125
        '
        'BW_Debit10
        '
        Me.BW_Debit10.HeaderText = "BW_Debit10"
        Me.BW_Debit10.MinimumWidth = 6
        Me.BW_Debit10.Name = "BW_Debit10"
        Me.BW_Debit10.ReadOnly = True
        Me.BW_Debit10.Width = 125
        '
        'BW_Credit10
        '
        Me.BW_Credit10.HeaderText = "BW_Credit10"
        Me.BW_Credit10.MinimumWidth = 6
        Me.BW_Credit10.Name = "BW_Credit10"
        Me.BW_Credit10.ReadOnly = True
        Me.BW_Credit10.Width = 125
        '
        'CreditPeriod10
        '
        Me.CreditPeriod10.HeaderText = "CreditPeriod10"
        Me.CreditPeriod10.MinimumWidth = 6
        Me.CreditPeriod10.Name = "CreditPeriod10"
        Me.CreditPeriod10.ReadOnly = True
        Me.CreditPeriod10.Width = 125
        '
        'DueDate10
        '
        Me.DueDate10.HeaderText = "DueDate10"
        Me.DueDate10.MinimumWidth = 6
        Me.DueDate10.Name = "DueDate10"
        Me.DueDate10.ReadOnly = True
        Me.DueDate10.Width = 125
        '
        'DataGridViewTextBoxColumn192
        '
        Me.DataGridViewTextBoxColumn192.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn192.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn192.Name = "DataGridViewTextBoxColumn192"
        Me.DataGridViewTextBoxColumn192.ReadOnly = True
        Me.DataGridViewTextBoxColumn192.Width = 125
        '
        'DataGridViewTextBoxColumn193
        '
        Me.DataGridViewTextBoxColumn193.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn193.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn193.Name = "DataGridViewTextBoxColumn193"
        Me.DataGridViewTextBoxColumn193.ReadOnly = True
        Me.DataGridViewTextBoxColumn193.Width = 125
        '
        'Chk_IndexSheet1
        '
        Me.Chk_IndexSheet1.AutoSize = True
        Me.Chk_IndexSheet1.Location = New System.Drawing.Point(207, 492)
        Me.Chk_IndexSheet1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet1.Name = "Chk_IndexSheet1"
        Me.Chk_IndexSheet1.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet1.TabIndex = 230
        Me.Chk_IndexSheet1.Text = "Index Sheet"
        Me.Chk_IndexSheet1.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Rb_Column_Wise_MW)
        Me.GroupBox11.Controls.Add(Me.Rb_Row_Wise_MW)
        Me.GroupBox11.Location = New System.Drawing.Point(199, 326)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Size = New System.Drawing.Size(287, 43)
        Me.GroupBox11.TabIndex = 229
        Me.GroupBox11.TabStop = False
        '
        'Rb_Column_Wise_MW
        '
        Me.Rb_Column_Wise_MW.AutoSize = True
        Me.Rb_Column_Wise_MW.Location = New System.Drawing.Point(164, 15)
        Me.Rb_Column_Wise_MW.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Column_Wise_MW.Name = "Rb_Column_Wise_MW"
        Me.Rb_Column_Wise_MW.Size = New System.Drawing.Size(108, 20)
        Me.Rb_Column_Wise_MW.TabIndex = 216
        Me.Rb_Column_Wise_MW.Text = "Column-Wise"
        Me.Rb_Column_Wise_MW.UseVisualStyleBackColor = True
        '
        'Rb_Row_Wise_MW
        '
        Me.Rb_Row_Wise_MW.AutoSize = True
        Me.Rb_Row_Wise_MW.Checked = True
        Me.Rb_Row_Wise_MW.Location = New System.Drawing.Point(8, 15)
        Me.Rb_Row_Wise_MW.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Row_Wise_MW.Name = "Rb_Row_Wise_MW"
        Me.Rb_Row_Wise_MW.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Row_Wise_MW.TabIndex = 215
        Me.Rb_Row_Wise_MW.TabStop = True
        Me.Rb_Row_Wise_MW.Text = "Row-Wise"
        Me.Rb_Row_Wise_MW.UseVisualStyleBackColor = True
        '
        'DGV_Display2
        '
        Me.DGV_Display2.AllowUserToAddRows = False
        Me.DGV_Display2.AllowUserToDeleteRows = False
        Me.DGV_Display2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn133, Me.DataGridViewTextBoxColumn134, Me.DataGridViewTextBoxColumn135, Me.DataGridViewTextBoxColumn136, Me.DataGridViewTextBoxColumn137, Me.DataGridViewTextBoxColumn138, Me.DataGridViewTextBoxColumn139, Me.DataGridViewTextBoxColumn140, Me.DataGridViewTextBoxColumn141, Me.DataGridViewTextBoxColumn142, Me.DataGridViewTextBoxColumn143, Me.DataGridViewTextBoxColumn144, Me.DataGridViewTextBoxColumn145, Me.DataGridViewTextBoxColumn146, Me.DataGridViewTextBoxColumn147, Me.DataGridViewTextBoxColumn148, Me.DataGridViewTextBoxColumn149})
        Me.DGV_Display2.Location = New System.Drawing.Point(421, 112)
        Me.DGV_Display2.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display2.Name = "DGV_Display2"
        Me.DGV_Display2.ReadOnly = True
        Me.DGV_Display2.RowHeadersWidth = 51
        Me.DGV_Display2.Size = New System.Drawing.Size(72, 26)
        Me.DGV_Display2.TabIndex = 228
        Me.DGV_Display2.Visible = False
        '
        'DataGridViewTextBoxColumn133
        '
        Me.DataGridViewTextBoxColumn133.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn133.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn133.Name = "DataGridViewTextBoxColumn133"
        Me.DataGridViewTextBoxColumn133.ReadOnly = True
        Me.DataGridViewTextBoxColumn133.Width = 125
        '
        'DataGridViewTextBoxColumn134
        '
        Me.DataGridViewTextBoxColumn134.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn134.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn134.Name = "DataGridViewTextBoxColumn134"
        Me.DataGridViewTextBoxColumn134.ReadOnly = True
        Me.DataGridViewTextBoxColumn134.Width = 350
        '
        'DataGridViewTextBoxColumn135
        '
        Me.DataGridViewTextBoxColumn135.HeaderText = "Items"
        Me.DataGridViewTextBoxColumn135.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn135.Name = "DataGridViewTextBoxColumn135"
        Me.DataGridViewTextBoxColumn135.ReadOnly = True
        Me.DataGridViewTextBoxColumn135.Width = 125
        '
        'DataGridViewTextBoxColumn136
        '
        Me.DataGridViewTextBoxColumn136.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn136.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn136.Name = "DataGridViewTextBoxColumn136"
        Me.DataGridViewTextBoxColumn136.ReadOnly = True
        Me.DataGridViewTextBoxColumn136.Width = 125
        '
        'DataGridViewTextBoxColumn137
        '
        Me.DataGridViewTextBoxColumn137.HeaderText = "Uom"
        Me.DataGridViewTextBoxColumn137.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn137.Name = "DataGridViewTextBoxColumn137"
        Me.DataGridViewTextBoxColumn137.ReadOnly = True
        Me.DataGridViewTextBoxColumn137.Width = 125
        '
        'DataGridViewTextBoxColumn138
        '
        Me.DataGridViewTextBoxColumn138.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn138.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn138.Name = "DataGridViewTextBoxColumn138"
        Me.DataGridViewTextBoxColumn138.ReadOnly = True
        Me.DataGridViewTextBoxColumn138.Width = 125
        '
        'DataGridViewTextBoxColumn139
        '
        Me.DataGridViewTextBoxColumn139.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn139.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn139.Name = "DataGridViewTextBoxColumn139"
        Me.DataGridViewTextBoxColumn139.ReadOnly = True
        Me.DataGridViewTextBoxColumn139.Width = 150
        '
        'DataGridViewTextBoxColumn140
        '
        Me.DataGridViewTextBoxColumn140.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn140.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn140.Name = "DataGridViewTextBoxColumn140"
        Me.DataGridViewTextBoxColumn140.ReadOnly = True
        Me.DataGridViewTextBoxColumn140.Width = 125
        '
        'DataGridViewTextBoxColumn141
        '
        Me.DataGridViewTextBoxColumn141.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn141.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn141.Name = "DataGridViewTextBoxColumn141"
        Me.DataGridViewTextBoxColumn141.ReadOnly = True
        Me.DataGridViewTextBoxColumn141.Width = 125
        '
        'DataGridViewTextBoxColumn142
        '
        Me.DataGridViewTextBoxColumn142.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn142.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn142.Name = "DataGridViewTextBoxColumn142"
        Me.DataGridViewTextBoxColumn142.ReadOnly = True
        Me.DataGridViewTextBoxColumn142.Width = 125
        '
        'DataGridViewTextBoxColumn143
        '
        Me.DataGridViewTextBoxColumn143.HeaderText = "Sales Ledger"
        Me.DataGridViewTextBoxColumn143.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn143.Name = "DataGridViewTextBoxColumn143"
        Me.DataGridViewTextBoxColumn143.ReadOnly = True
        Me.DataGridViewTextBoxColumn143.Width = 125
        '
        'DataGridViewTextBoxColumn144
        '
        Me.DataGridViewTextBoxColumn144.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn144.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn144.Name = "DataGridViewTextBoxColumn144"
        Me.DataGridViewTextBoxColumn144.ReadOnly = True
        Me.DataGridViewTextBoxColumn144.Width = 125
        '
        'DataGridViewTextBoxColumn145
        '
        Me.DataGridViewTextBoxColumn145.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn145.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn145.Name = "DataGridViewTextBoxColumn145"
        Me.DataGridViewTextBoxColumn145.ReadOnly = True
        Me.DataGridViewTextBoxColumn145.Width = 125
        '
        'DataGridViewTextBoxColumn146
        '
        Me.DataGridViewTextBoxColumn146.HeaderText = "OrderNo"
        Me.DataGridViewTextBoxColumn146.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn146.Name = "DataGridViewTextBoxColumn146"
        Me.DataGridViewTextBoxColumn146.ReadOnly = True
        Me.DataGridViewTextBoxColumn146.Width = 125
        '
        'DataGridViewTextBoxColumn147
        '
        Me.DataGridViewTextBoxColumn147.HeaderText = "OrderDate"
        Me.DataGridViewTextBoxColumn147.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn147.Name = "DataGridViewTextBoxColumn147"
        Me.DataGridViewTextBoxColumn147.ReadOnly = True
        Me.DataGridViewTextBoxColumn147.Width = 125
        '
        'DataGridViewTextBoxColumn148
        '
        Me.DataGridViewTextBoxColumn148.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn148.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn148.Name = "DataGridViewTextBoxColumn148"
        Me.DataGridViewTextBoxColumn148.ReadOnly = True
        Me.DataGridViewTextBoxColumn148.Width = 125
        '
        'DataGridViewTextBoxColumn149
        '
        Me.DataGridViewTextBoxColumn149.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn149.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn149.Name = "DataGridViewTextBoxColumn149"
        Me.DataGridViewTextBoxColumn149.ReadOnly = True
        Me.DataGridViewTextBoxColumn149.Width = 125
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.Blue
        Me.Label24.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label24.Location = New System.Drawing.Point(49, 100)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(56, 16)
        Me.Label24.TabIndex = 225
        Me.Label24.Text = "STEP 2:"
        '
        'Chk_Mon_PriGrp
        '
        Me.Chk_Mon_PriGrp.AutoSize = True
        Me.Chk_Mon_PriGrp.Location = New System.Drawing.Point(207, 465)
        Me.Chk_Mon_PriGrp.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Mon_PriGrp.Name = "Chk_Mon_PriGrp"
        Me.Chk_Mon_PriGrp.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Mon_PriGrp.TabIndex = 219
        Me.Chk_Mon_PriGrp.Text = "Primary Group"
        Me.Chk_Mon_PriGrp.UseVisualStyleBackColor = True
        '
        'Chk_Mon_Parent
        '
        Me.Chk_Mon_Parent.AutoSize = True
        Me.Chk_Mon_Parent.Location = New System.Drawing.Point(207, 438)
        Me.Chk_Mon_Parent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Mon_Parent.Name = "Chk_Mon_Parent"
        Me.Chk_Mon_Parent.Size = New System.Drawing.Size(68, 20)
        Me.Chk_Mon_Parent.TabIndex = 218
        Me.Chk_Mon_Parent.Text = "Parent"
        Me.Chk_Mon_Parent.UseVisualStyleBackColor = True
        '
        'Chk_BillWise2
        '
        Me.Chk_BillWise2.AutoSize = True
        Me.Chk_BillWise2.Checked = True
        Me.Chk_BillWise2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_BillWise2.Location = New System.Drawing.Point(381, 457)
        Me.Chk_BillWise2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BillWise2.Name = "Chk_BillWise2"
        Me.Chk_BillWise2.Size = New System.Drawing.Size(78, 20)
        Me.Chk_BillWise2.TabIndex = 217
        Me.Chk_BillWise2.Text = "Bill-wise"
        Me.Chk_BillWise2.UseVisualStyleBackColor = True
        Me.Chk_BillWise2.Visible = False
        '
        'Chk_AllVchSelectAll
        '
        Me.Chk_AllVchSelectAll.AutoSize = True
        Me.Chk_AllVchSelectAll.Location = New System.Drawing.Point(207, 294)
        Me.Chk_AllVchSelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AllVchSelectAll.Name = "Chk_AllVchSelectAll"
        Me.Chk_AllVchSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_AllVchSelectAll.TabIndex = 216
        Me.Chk_AllVchSelectAll.Text = "Select All"
        Me.Chk_AllVchSelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Rb_MW_Revenue)
        Me.GroupBox8.Controls.Add(Me.Label22)
        Me.GroupBox8.Controls.Add(Me.GroupBox10)
        Me.GroupBox8.Controls.Add(Me.Rb_Exp_ledger1)
        Me.GroupBox8.Controls.Add(Me.Rb_All_Ledger1)
        Me.GroupBox8.Controls.Add(Me.GroupBox5)
        Me.GroupBox8.Location = New System.Drawing.Point(501, 9)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(305, 148)
        Me.GroupBox8.TabIndex = 214
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Select Ledgers :"
        '
        'Rb_MW_Revenue
        '
        Me.Rb_MW_Revenue.AutoSize = True
        Me.Rb_MW_Revenue.Location = New System.Drawing.Point(209, 23)
        Me.Rb_MW_Revenue.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_MW_Revenue.Name = "Rb_MW_Revenue"
        Me.Rb_MW_Revenue.Size = New System.Drawing.Size(83, 20)
        Me.Rb_MW_Revenue.TabIndex = 186
        Me.Rb_MW_Revenue.Text = "Revenue"
        Me.Rb_MW_Revenue.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Blue
        Me.Label22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label22.Location = New System.Drawing.Point(151, -1)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(56, 16)
        Me.Label22.TabIndex = 185
        Me.Label22.Text = "STEP 1:"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Cb_PrimaryGroupList1)
        Me.GroupBox10.Controls.Add(Me.Chk_PrimaryGroup1)
        Me.GroupBox10.Location = New System.Drawing.Point(12, 50)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Size = New System.Drawing.Size(285, 42)
        Me.GroupBox10.TabIndex = 112
        Me.GroupBox10.TabStop = False
        '
        'Cb_PrimaryGroupList1
        '
        Me.Cb_PrimaryGroupList1.FormattingEnabled = True
        Me.Cb_PrimaryGroupList1.Location = New System.Drawing.Point(93, 11)
        Me.Cb_PrimaryGroupList1.Margin = New System.Windows.Forms.Padding(4)
        Me.Cb_PrimaryGroupList1.Name = "Cb_PrimaryGroupList1"
        Me.Cb_PrimaryGroupList1.Size = New System.Drawing.Size(188, 24)
        Me.Cb_PrimaryGroupList1.TabIndex = 3
        Me.Cb_PrimaryGroupList1.Visible = False
        '
        'Chk_PrimaryGroup1
        '
        Me.Chk_PrimaryGroup1.AutoSize = True
        Me.Chk_PrimaryGroup1.Location = New System.Drawing.Point(5, 14)
        Me.Chk_PrimaryGroup1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrimaryGroup1.Name = "Chk_PrimaryGroup1"
        Me.Chk_PrimaryGroup1.Size = New System.Drawing.Size(81, 20)
        Me.Chk_PrimaryGroup1.TabIndex = 2
        Me.Chk_PrimaryGroup1.Text = "Prm. Grp"
        Me.Chk_PrimaryGroup1.UseVisualStyleBackColor = True
        '
        'Rb_Exp_ledger1
        '
        Me.Rb_Exp_ledger1.AutoSize = True
        Me.Rb_Exp_ledger1.Location = New System.Drawing.Point(100, 23)
        Me.Rb_Exp_ledger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Exp_ledger1.Name = "Rb_Exp_ledger1"
        Me.Rb_Exp_ledger1.Size = New System.Drawing.Size(81, 20)
        Me.Rb_Exp_ledger1.TabIndex = 1
        Me.Rb_Exp_ledger1.Text = "Expense"
        Me.Rb_Exp_ledger1.UseVisualStyleBackColor = True
        '
        'Rb_All_Ledger1
        '
        Me.Rb_All_Ledger1.AutoSize = True
        Me.Rb_All_Ledger1.Checked = True
        Me.Rb_All_Ledger1.Location = New System.Drawing.Point(25, 23)
        Me.Rb_All_Ledger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_All_Ledger1.Name = "Rb_All_Ledger1"
        Me.Rb_All_Ledger1.Size = New System.Drawing.Size(43, 20)
        Me.Rb_All_Ledger1.TabIndex = 0
        Me.Rb_All_Ledger1.TabStop = True
        Me.Rb_All_Ledger1.Text = "All"
        Me.Rb_All_Ledger1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Rb_Mon_Contains)
        Me.GroupBox5.Controls.Add(Me.Rb_Group1)
        Me.GroupBox5.Controls.Add(Me.Rb_Ledger1)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 97)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(285, 42)
        Me.GroupBox5.TabIndex = 111
        Me.GroupBox5.TabStop = False
        '
        'Rb_Mon_Contains
        '
        Me.Rb_Mon_Contains.AutoSize = True
        Me.Rb_Mon_Contains.Location = New System.Drawing.Point(189, 14)
        Me.Rb_Mon_Contains.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Mon_Contains.Name = "Rb_Mon_Contains"
        Me.Rb_Mon_Contains.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Mon_Contains.TabIndex = 78
        Me.Rb_Mon_Contains.TabStop = True
        Me.Rb_Mon_Contains.Text = "Contains"
        Me.Rb_Mon_Contains.UseVisualStyleBackColor = True
        '
        'Rb_Group1
        '
        Me.Rb_Group1.AutoSize = True
        Me.Rb_Group1.Location = New System.Drawing.Point(13, 14)
        Me.Rb_Group1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Group1.Name = "Rb_Group1"
        Me.Rb_Group1.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Group1.TabIndex = 76
        Me.Rb_Group1.Text = "Parent"
        Me.Rb_Group1.UseVisualStyleBackColor = True
        '
        'Rb_Ledger1
        '
        Me.Rb_Ledger1.AutoSize = True
        Me.Rb_Ledger1.Location = New System.Drawing.Point(95, 14)
        Me.Rb_Ledger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ledger1.Name = "Rb_Ledger1"
        Me.Rb_Ledger1.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger1.TabIndex = 75
        Me.Rb_Ledger1.Text = "Ledgers"
        Me.Rb_Ledger1.UseVisualStyleBackColor = True
        '
        'Dgv_NoRecordLedger1
        '
        Me.Dgv_NoRecordLedger1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn130})
        Me.Dgv_NoRecordLedger1.Location = New System.Drawing.Point(48, 266)
        Me.Dgv_NoRecordLedger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger1.Name = "Dgv_NoRecordLedger1"
        Me.Dgv_NoRecordLedger1.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger1.Size = New System.Drawing.Size(88, 32)
        Me.Dgv_NoRecordLedger1.TabIndex = 212
        Me.Dgv_NoRecordLedger1.Visible = False
        '
        'DataGridViewTextBoxColumn130
        '
        Me.DataGridViewTextBoxColumn130.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn130.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn130.Name = "DataGridViewTextBoxColumn130"
        Me.DataGridViewTextBoxColumn130.Width = 125
        '
        'Txt_WorkbookPath
        '
        Me.Txt_WorkbookPath.Location = New System.Drawing.Point(48, 234)
        Me.Txt_WorkbookPath.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_WorkbookPath.Name = "Txt_WorkbookPath"
        Me.Txt_WorkbookPath.Size = New System.Drawing.Size(85, 22)
        Me.Txt_WorkbookPath.TabIndex = 210
        Me.Txt_WorkbookPath.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(48, 209)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(97, 20)
        Me.CheckBox2.TabIndex = 209
        Me.CheckBox2.Text = "CheckBox1"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'cboAppendPrimaryFile
        '
        Me.cboAppendPrimaryFile.FormattingEnabled = True
        Me.cboAppendPrimaryFile.Location = New System.Drawing.Point(48, 409)
        Me.cboAppendPrimaryFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cboAppendPrimaryFile.Name = "cboAppendPrimaryFile"
        Me.cboAppendPrimaryFile.Size = New System.Drawing.Size(69, 24)
        Me.cboAppendPrimaryFile.TabIndex = 208
        Me.cboAppendPrimaryFile.Visible = False
        '
        'lstRelationAppendFiles
        '
        Me.lstRelationAppendFiles.FormattingEnabled = True
        Me.lstRelationAppendFiles.ItemHeight = 16
        Me.lstRelationAppendFiles.Location = New System.Drawing.Point(48, 161)
        Me.lstRelationAppendFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.lstRelationAppendFiles.Name = "lstRelationAppendFiles"
        Me.lstRelationAppendFiles.Size = New System.Drawing.Size(63, 20)
        Me.lstRelationAppendFiles.TabIndex = 207
        Me.lstRelationAppendFiles.Visible = False
        '
        'lstSelFlds
        '
        Me.lstSelFlds.FormattingEnabled = True
        Me.lstSelFlds.ItemHeight = 16
        Me.lstSelFlds.Location = New System.Drawing.Point(48, 185)
        Me.lstSelFlds.Margin = New System.Windows.Forms.Padding(4)
        Me.lstSelFlds.Name = "lstSelFlds"
        Me.lstSelFlds.Size = New System.Drawing.Size(88, 20)
        Me.lstSelFlds.TabIndex = 206
        Me.lstSelFlds.Visible = False
        '
        'cboAppendSecondaryFile
        '
        Me.cboAppendSecondaryFile.FormattingEnabled = True
        Me.cboAppendSecondaryFile.Location = New System.Drawing.Point(43, 379)
        Me.cboAppendSecondaryFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cboAppendSecondaryFile.Name = "cboAppendSecondaryFile"
        Me.cboAppendSecondaryFile.Size = New System.Drawing.Size(67, 24)
        Me.cboAppendSecondaryFile.TabIndex = 205
        Me.cboAppendSecondaryFile.Visible = False
        '
        'ChkLB_AppendFiles
        '
        Me.ChkLB_AppendFiles.FormattingEnabled = True
        Me.ChkLB_AppendFiles.Location = New System.Drawing.Point(43, 348)
        Me.ChkLB_AppendFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkLB_AppendFiles.Name = "ChkLB_AppendFiles"
        Me.ChkLB_AppendFiles.Size = New System.Drawing.Size(109, 21)
        Me.ChkLB_AppendFiles.TabIndex = 204
        Me.ChkLB_AppendFiles.Visible = False
        '
        'DGV_DisplayExt1
        '
        Me.DGV_DisplayExt1.AllowUserToAddRows = False
        Me.DGV_DisplayExt1.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn131, Me.DataGridViewTextBoxColumn132, Me.DataGridViewTextBoxColumn150, Me.DataGridViewTextBoxColumn151, Me.DataGridViewTextBoxColumn152, Me.DataGridViewTextBoxColumn153, Me.DataGridViewTextBoxColumn154, Me.DataGridViewTextBoxColumn155, Me.Column52, Me.Column53, Me.Column54, Me.Column55, Me.Column56, Me.Column57, Me.Column58, Me.Column59, Me.Column60, Me.Column61, Me.Column62, Me.Column63, Me.Column64, Me.Column65, Me.Column66, Me.Column67, Me.Column68, Me.Column69, Me.Column70, Me.Column71, Me.DataGridViewTextBoxColumn156, Me.DataGridViewTextBoxColumn157, Me.Column76, Me.DataGridViewTextBoxColumn158, Me.DataGridViewTextBoxColumn159, Me.DataGridViewTextBoxColumn160, Me.DataGridViewTextBoxColumn161})
        Me.DGV_DisplayExt1.Location = New System.Drawing.Point(333, 294)
        Me.DGV_DisplayExt1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt1.Name = "DGV_DisplayExt1"
        Me.DGV_DisplayExt1.ReadOnly = True
        Me.DGV_DisplayExt1.RowHeadersWidth = 51
        Me.DGV_DisplayExt1.Size = New System.Drawing.Size(88, 27)
        Me.DGV_DisplayExt1.TabIndex = 196
        Me.DGV_DisplayExt1.Visible = False
        '
        'DataGridViewTextBoxColumn131
        '
        Me.DataGridViewTextBoxColumn131.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn131.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn131.Name = "DataGridViewTextBoxColumn131"
        Me.DataGridViewTextBoxColumn131.ReadOnly = True
        Me.DataGridViewTextBoxColumn131.Width = 350
        '
        'DataGridViewTextBoxColumn132
        '
        Me.DataGridViewTextBoxColumn132.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn132.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn132.Name = "DataGridViewTextBoxColumn132"
        Me.DataGridViewTextBoxColumn132.ReadOnly = True
        Me.DataGridViewTextBoxColumn132.Width = 350
        '
        'DataGridViewTextBoxColumn150
        '
        Me.DataGridViewTextBoxColumn150.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn150.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn150.Name = "DataGridViewTextBoxColumn150"
        Me.DataGridViewTextBoxColumn150.ReadOnly = True
        Me.DataGridViewTextBoxColumn150.Width = 150
        '
        'DataGridViewTextBoxColumn151
        '
        Me.DataGridViewTextBoxColumn151.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn151.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn151.Name = "DataGridViewTextBoxColumn151"
        Me.DataGridViewTextBoxColumn151.ReadOnly = True
        Me.DataGridViewTextBoxColumn151.Width = 125
        '
        'DataGridViewTextBoxColumn152
        '
        Me.DataGridViewTextBoxColumn152.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn152.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152"
        Me.DataGridViewTextBoxColumn152.ReadOnly = True
        Me.DataGridViewTextBoxColumn152.Width = 125
        '
        'DataGridViewTextBoxColumn153
        '
        Me.DataGridViewTextBoxColumn153.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn153.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153"
        Me.DataGridViewTextBoxColumn153.ReadOnly = True
        Me.DataGridViewTextBoxColumn153.Width = 125
        '
        'DataGridViewTextBoxColumn154
        '
        Me.DataGridViewTextBoxColumn154.HeaderText = "PartyLedgerName"
        Me.DataGridViewTextBoxColumn154.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn154.Name = "DataGridViewTextBoxColumn154"
        Me.DataGridViewTextBoxColumn154.ReadOnly = True
        Me.DataGridViewTextBoxColumn154.Width = 125
        '
        'DataGridViewTextBoxColumn155
        '
        Me.DataGridViewTextBoxColumn155.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn155.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn155.Name = "DataGridViewTextBoxColumn155"
        Me.DataGridViewTextBoxColumn155.ReadOnly = True
        Me.DataGridViewTextBoxColumn155.Width = 125
        '
        'Column52
        '
        Me.Column52.HeaderText = "Category1"
        Me.Column52.MinimumWidth = 6
        Me.Column52.Name = "Column52"
        Me.Column52.ReadOnly = True
        Me.Column52.Width = 125
        '
        'Column53
        '
        Me.Column53.HeaderText = "CostCentre1"
        Me.Column53.MinimumWidth = 6
        Me.Column53.Name = "Column53"
        Me.Column53.ReadOnly = True
        Me.Column53.Width = 125
        '
        'Column54
        '
        Me.Column54.HeaderText = "Debit1"
        Me.Column54.MinimumWidth = 6
        Me.Column54.Name = "Column54"
        Me.Column54.ReadOnly = True
        Me.Column54.Width = 125
        '
        'Column55
        '
        Me.Column55.HeaderText = "Credit1"
        Me.Column55.MinimumWidth = 6
        Me.Column55.Name = "Column55"
        Me.Column55.ReadOnly = True
        Me.Column55.Width = 125
        '
        'Column56
        '
        Me.Column56.HeaderText = "Category2"
        Me.Column56.MinimumWidth = 6
        Me.Column56.Name = "Column56"
        Me.Column56.ReadOnly = True
        Me.Column56.Width = 125
        '
        'Column57
        '
        Me.Column57.HeaderText = "CostCentre2"
        Me.Column57.MinimumWidth = 6
        Me.Column57.Name = "Column57"
        Me.Column57.ReadOnly = True
        Me.Column57.Width = 125
        '
        'Column58
        '
        Me.Column58.HeaderText = "Debit2"
        Me.Column58.MinimumWidth = 6
        Me.Column58.Name = "Column58"
        Me.Column58.ReadOnly = True
        Me.Column58.Width = 125
        '
        'Column59
        '
        Me.Column59.HeaderText = "Credit2"
        Me.Column59.MinimumWidth = 6
        Me.Column59.Name = "Column59"
        Me.Column59.ReadOnly = True
        Me.Column59.Width = 125
        '
        'Column60
        '
        Me.Column60.HeaderText = "Category3"
        Me.Column60.MinimumWidth = 6
        Me.Column60.Name = "Column60"
        Me.Column60.ReadOnly = True
        Me.Column60.Width = 125
        '
        'Column61
        '
        Me.Column61.HeaderText = "CostCentre3"
        Me.Column61.MinimumWidth = 6
        Me.Column61.Name = "Column61"
        Me.Column61.ReadOnly = True
        Me.Column61.Width = 125
        '
        'Column62
        '
        Me.Column62.HeaderText = "Debit3"
        Me.Column62.MinimumWidth = 6
        Me.Column62.Name = "Column62"
        Me.Column62.ReadOnly = True
        Me.Column62.Width = 125
        '
        'Column63
        '
        Me.Column63.HeaderText = "Credit3"
        Me.Column63.MinimumWidth = 6
        Me.Column63.Name = "Column63"
        Me.Column63.ReadOnly = True
        Me.Column63.Width = 125
        '
        'Column64
        '
        Me.Column64.HeaderText = "Category4"
        Me.Column64.MinimumWidth = 6
        Me.Column64.Name = "Column64"
        Me.Column64.ReadOnly = True
        Me.Column64.Width = 125
        '
        'Column65
        '
        Me.Column65.HeaderText = "CostCentre4"
        Me.Column65.MinimumWidth = 6
        Me.Column65.Name = "Column65"
        Me.Column65.ReadOnly = True
        Me.Column65.Width = 125
        '
        'Column66
        '
        Me.Column66.HeaderText = "Debit4"
        Me.Column66.MinimumWidth = 6
        Me.Column66.Name = "Column66"
        Me.Column66.ReadOnly = True
        Me.Column66.Width = 125
        '
        'Column67
        '
        Me.Column67.HeaderText = "Credit4"
        Me.Column67.MinimumWidth = 6
        Me.Column67.Name = "Column67"
        Me.Column67.ReadOnly = True
        Me.Column67.Width = 125
        '
        'Column68
        '
        Me.Column68.HeaderText = "Category5"
        Me.Column68.MinimumWidth = 6
        Me.Column68.Name = "Column68"
        Me.Column68.ReadOnly = True
        Me.Column68.Width = 125
        '
        'Column69
        '
        Me.Column69.HeaderText = "CostCentre5"
        Me.Column69.MinimumWidth = 6
        Me.Column69.Name = "Column69"
        Me.Column69.ReadOnly = True
        Me.Column69.Width = 125
        '
        'Column70
        '
        Me.Column70.HeaderText = "Debit5"
        Me.Column70.MinimumWidth = 6
        Me.Column70.Name = "Column70"
        Me.Column70.ReadOnly = True
        Me.Column70.Width = 125
        '
        'Column71
        '
        Me.Column71.HeaderText = "Credit5"
        Me.Column71.MinimumWidth = 6
        Me.Column71.Name = "Column71"
        Me.Column71.ReadOnly = True
        Me.Column71.Width = 125
        '
        'DataGridViewTextBoxColumn156
        '
        Me.DataGridViewTextBoxColumn156.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn156.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn156.Name = "DataGridViewTextBoxColumn156"
        Me.DataGridViewTextBoxColumn156.ReadOnly = True
        Me.DataGridViewTextBoxColumn156.Width = 125
        '
        'DataGridViewTextBoxColumn157
        '
        Me.DataGridViewTextBoxColumn157.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn157.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn157.Name = "DataGridViewTextBoxColumn157"
        Me.DataGridViewTextBoxColumn157.ReadOnly = True
        Me.DataGridViewTextBoxColumn157.Width = 125
        '
        'Column76
        '
        Me.Column76.HeaderText = "Trans_Type"
        Me.Column76.MinimumWidth = 6
        Me.Column76.Name = "Column76"
        Me.Column76.ReadOnly = True
        Me.Column76.Width = 125
        '
        'DataGridViewTextBoxColumn158
        '
        Me.DataGridViewTextBoxColumn158.HeaderText = "Ledgerwise_Narration"
        Me.DataGridViewTextBoxColumn158.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn158.Name = "DataGridViewTextBoxColumn158"
        Me.DataGridViewTextBoxColumn158.ReadOnly = True
        Me.DataGridViewTextBoxColumn158.Width = 125
        '
        'DataGridViewTextBoxColumn159
        '
        Me.DataGridViewTextBoxColumn159.HeaderText = "ReferenceNo"
        Me.DataGridViewTextBoxColumn159.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn159.Name = "DataGridViewTextBoxColumn159"
        Me.DataGridViewTextBoxColumn159.ReadOnly = True
        Me.DataGridViewTextBoxColumn159.Width = 125
        '
        'DataGridViewTextBoxColumn160
        '
        Me.DataGridViewTextBoxColumn160.HeaderText = "InstrumentNo"
        Me.DataGridViewTextBoxColumn160.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn160.Name = "DataGridViewTextBoxColumn160"
        Me.DataGridViewTextBoxColumn160.ReadOnly = True
        Me.DataGridViewTextBoxColumn160.Width = 125
        '
        'DataGridViewTextBoxColumn161
        '
        Me.DataGridViewTextBoxColumn161.HeaderText = "Entered_By"
        Me.DataGridViewTextBoxColumn161.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn161.Name = "DataGridViewTextBoxColumn161"
        Me.DataGridViewTextBoxColumn161.ReadOnly = True
        Me.DataGridViewTextBoxColumn161.Width = 125
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(77, 313)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 16)
        Me.Label14.TabIndex = 195
        Me.Label14.Text = "Include (Show) :"
        '
        'Chk_PartyName3
        '
        Me.Chk_PartyName3.AutoSize = True
        Me.Chk_PartyName3.Location = New System.Drawing.Point(207, 411)
        Me.Chk_PartyName3.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PartyName3.Name = "Chk_PartyName3"
        Me.Chk_PartyName3.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyName3.TabIndex = 194
        Me.Chk_PartyName3.Text = "Party Ledger Names"
        Me.Chk_PartyName3.UseVisualStyleBackColor = True
        '
        'Chk_Narration3
        '
        Me.Chk_Narration3.AutoSize = True
        Me.Chk_Narration3.Location = New System.Drawing.Point(207, 384)
        Me.Chk_Narration3.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Narration3.Name = "Chk_Narration3"
        Me.Chk_Narration3.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration3.TabIndex = 193
        Me.Chk_Narration3.Text = "Narrations"
        Me.Chk_Narration3.UseVisualStyleBackColor = True
        '
        'Chk_Ext_VchType1
        '
        Me.Chk_Ext_VchType1.CheckOnClick = True
        Me.Chk_Ext_VchType1.FormattingEnabled = True
        Me.Chk_Ext_VchType1.Location = New System.Drawing.Point(207, 153)
        Me.Chk_Ext_VchType1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ext_VchType1.Name = "Chk_Ext_VchType1"
        Me.Chk_Ext_VchType1.Size = New System.Drawing.Size(264, 123)
        Me.Chk_Ext_VchType1.TabIndex = 190
        '
        'Rb_Ext_Select1
        '
        Me.Rb_Ext_Select1.AutoSize = True
        Me.Rb_Ext_Select1.Location = New System.Drawing.Point(283, 122)
        Me.Rb_Ext_Select1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ext_Select1.Name = "Rb_Ext_Select1"
        Me.Rb_Ext_Select1.Size = New System.Drawing.Size(76, 20)
        Me.Rb_Ext_Select1.TabIndex = 192
        Me.Rb_Ext_Select1.Text = "Specific"
        Me.Rb_Ext_Select1.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All1
        '
        Me.Rb_Ext_All1.AutoSize = True
        Me.Rb_Ext_All1.Checked = True
        Me.Rb_Ext_All1.Location = New System.Drawing.Point(207, 122)
        Me.Rb_Ext_All1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ext_All1.Name = "Rb_Ext_All1"
        Me.Rb_Ext_All1.Size = New System.Drawing.Size(43, 20)
        Me.Rb_Ext_All1.TabIndex = 191
        Me.Rb_Ext_All1.TabStop = True
        Me.Rb_Ext_All1.Text = "All"
        Me.Rb_Ext_All1.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(39, 124)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(139, 16)
        Me.Label15.TabIndex = 189
        Me.Label15.Text = "Select Voucher Type :"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Txt_FinYear)
        Me.GroupBox7.Controls.Add(Me.Label19)
        Me.GroupBox7.Location = New System.Drawing.Point(13, 9)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(480, 84)
        Me.GroupBox7.TabIndex = 188
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Period"
        '
        'Txt_FinYear
        '
        Me.Txt_FinYear.Location = New System.Drawing.Point(193, 37)
        Me.Txt_FinYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_FinYear.MaxLength = 4
        Me.Txt_FinYear.Name = "Txt_FinYear"
        Me.Txt_FinYear.ReadOnly = True
        Me.Txt_FinYear.Size = New System.Drawing.Size(153, 22)
        Me.Txt_FinYear.TabIndex = 74
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(36, 37)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(129, 16)
        Me.Label19.TabIndex = 28
        Me.Label19.Text = "Fin. Year Beginning :"
        '
        'Grp_Mon_Contains
        '
        Me.Grp_Mon_Contains.Controls.Add(Me.Btn_ShowLedger)
        Me.Grp_Mon_Contains.Controls.Add(Me.Txt_Mon_Contains)
        Me.Grp_Mon_Contains.Controls.Add(Me.Chk_MCon_SelectAll)
        Me.Grp_Mon_Contains.Controls.Add(Me.Chlb_Conledger1)
        Me.Grp_Mon_Contains.Location = New System.Drawing.Point(507, 165)
        Me.Grp_Mon_Contains.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Mon_Contains.Name = "Grp_Mon_Contains"
        Me.Grp_Mon_Contains.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Mon_Contains.Size = New System.Drawing.Size(284, 286)
        Me.Grp_Mon_Contains.TabIndex = 213
        Me.Grp_Mon_Contains.TabStop = False
        Me.Grp_Mon_Contains.Text = "Containing :"
        '
        'Btn_ShowLedger
        '
        Me.Btn_ShowLedger.Location = New System.Drawing.Point(192, 30)
        Me.Btn_ShowLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_ShowLedger.Name = "Btn_ShowLedger"
        Me.Btn_ShowLedger.Size = New System.Drawing.Size(81, 28)
        Me.Btn_ShowLedger.TabIndex = 3
        Me.Btn_ShowLedger.Text = "Show"
        Me.Btn_ShowLedger.UseVisualStyleBackColor = True
        '
        'Txt_Mon_Contains
        '
        Me.Txt_Mon_Contains.Location = New System.Drawing.Point(17, 32)
        Me.Txt_Mon_Contains.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Mon_Contains.Name = "Txt_Mon_Contains"
        Me.Txt_Mon_Contains.Size = New System.Drawing.Size(164, 22)
        Me.Txt_Mon_Contains.TabIndex = 2
        '
        'Chk_MCon_SelectAll
        '
        Me.Chk_MCon_SelectAll.AutoSize = True
        Me.Chk_MCon_SelectAll.Location = New System.Drawing.Point(17, 256)
        Me.Chk_MCon_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_MCon_SelectAll.Name = "Chk_MCon_SelectAll"
        Me.Chk_MCon_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_MCon_SelectAll.TabIndex = 1
        Me.Chk_MCon_SelectAll.Text = "Select All"
        Me.Chk_MCon_SelectAll.UseVisualStyleBackColor = True
        '
        'Chlb_Conledger1
        '
        Me.Chlb_Conledger1.CheckOnClick = True
        Me.Chlb_Conledger1.FormattingEnabled = True
        Me.Chlb_Conledger1.HorizontalScrollbar = True
        Me.Chlb_Conledger1.Location = New System.Drawing.Point(17, 60)
        Me.Chlb_Conledger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chlb_Conledger1.Name = "Chlb_Conledger1"
        Me.Chlb_Conledger1.Size = New System.Drawing.Size(255, 174)
        Me.Chlb_Conledger1.TabIndex = 0
        '
        'Grp_Grouped1
        '
        Me.Grp_Grouped1.Controls.Add(Me.Btn_Mon_Par_Clear)
        Me.Grp_Grouped1.Controls.Add(Me.Chk_GrpSelectAll1)
        Me.Grp_Grouped1.Controls.Add(Me.Chk_Grpledger1)
        Me.Grp_Grouped1.Controls.Add(Me.Cbo_LoadGroup1)
        Me.Grp_Grouped1.Location = New System.Drawing.Point(507, 165)
        Me.Grp_Grouped1.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Grouped1.Name = "Grp_Grouped1"
        Me.Grp_Grouped1.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Grouped1.Size = New System.Drawing.Size(284, 286)
        Me.Grp_Grouped1.TabIndex = 199
        Me.Grp_Grouped1.TabStop = False
        Me.Grp_Grouped1.Text = "Parent :"
        '
        'Btn_Mon_Par_Clear
        '
        Me.Btn_Mon_Par_Clear.Location = New System.Drawing.Point(187, 250)
        Me.Btn_Mon_Par_Clear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Mon_Par_Clear.Name = "Btn_Mon_Par_Clear"
        Me.Btn_Mon_Par_Clear.Size = New System.Drawing.Size(87, 28)
        Me.Btn_Mon_Par_Clear.TabIndex = 79
        Me.Btn_Mon_Par_Clear.Text = "Clear"
        Me.Btn_Mon_Par_Clear.UseVisualStyleBackColor = True
        '
        'Chk_GrpSelectAll1
        '
        Me.Chk_GrpSelectAll1.AutoSize = True
        Me.Chk_GrpSelectAll1.Location = New System.Drawing.Point(29, 251)
        Me.Chk_GrpSelectAll1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_GrpSelectAll1.Name = "Chk_GrpSelectAll1"
        Me.Chk_GrpSelectAll1.Size = New System.Drawing.Size(85, 20)
        Me.Chk_GrpSelectAll1.TabIndex = 76
        Me.Chk_GrpSelectAll1.Text = "Select All"
        Me.Chk_GrpSelectAll1.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger1
        '
        Me.Chk_Grpledger1.CheckOnClick = True
        Me.Chk_Grpledger1.FormattingEnabled = True
        Me.Chk_Grpledger1.HorizontalScrollbar = True
        Me.Chk_Grpledger1.Location = New System.Drawing.Point(29, 33)
        Me.Chk_Grpledger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Grpledger1.Name = "Chk_Grpledger1"
        Me.Chk_Grpledger1.Size = New System.Drawing.Size(243, 174)
        Me.Chk_Grpledger1.TabIndex = 75
        '
        'Cbo_LoadGroup1
        '
        Me.Cbo_LoadGroup1.FormattingEnabled = True
        Me.Cbo_LoadGroup1.Location = New System.Drawing.Point(151, 251)
        Me.Cbo_LoadGroup1.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_LoadGroup1.Name = "Cbo_LoadGroup1"
        Me.Cbo_LoadGroup1.Size = New System.Drawing.Size(29, 24)
        Me.Cbo_LoadGroup1.TabIndex = 71
        Me.Cbo_LoadGroup1.Visible = False
        '
        'Grp_Equal1
        '
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectAll1)
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectLedger1)
        Me.Grp_Equal1.Controls.Add(Me.Cbo_LedgerName1)
        Me.Grp_Equal1.Location = New System.Drawing.Point(507, 165)
        Me.Grp_Equal1.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Equal1.Name = "Grp_Equal1"
        Me.Grp_Equal1.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Equal1.Size = New System.Drawing.Size(284, 286)
        Me.Grp_Equal1.TabIndex = 198
        Me.Grp_Equal1.TabStop = False
        Me.Grp_Equal1.Text = "Ledger :"
        '
        'Chk_SelectAll1
        '
        Me.Chk_SelectAll1.AutoSize = True
        Me.Chk_SelectAll1.Location = New System.Drawing.Point(29, 257)
        Me.Chk_SelectAll1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll1.Name = "Chk_SelectAll1"
        Me.Chk_SelectAll1.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll1.TabIndex = 54
        Me.Chk_SelectAll1.Text = "Select All"
        Me.Chk_SelectAll1.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.CheckOnClick = True
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.HorizontalScrollbar = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(29, 63)
        Me.Chk_SelectLedger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(243, 174)
        Me.Chk_SelectLedger1.TabIndex = 53
        '
        'Cbo_LedgerName1
        '
        Me.Cbo_LedgerName1.FormattingEnabled = True
        Me.Cbo_LedgerName1.Location = New System.Drawing.Point(29, 31)
        Me.Cbo_LedgerName1.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_LedgerName1.Name = "Cbo_LedgerName1"
        Me.Cbo_LedgerName1.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_LedgerName1.TabIndex = 52
        '
        'CmdFX
        '
        Me.CmdFX.Image = CType(resources.GetObject("CmdFX.Image"), System.Drawing.Image)
        Me.CmdFX.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CmdFX.Location = New System.Drawing.Point(12, 23)
        Me.CmdFX.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdFX.Name = "CmdFX"
        Me.CmdFX.Size = New System.Drawing.Size(47, 37)
        Me.CmdFX.TabIndex = 78
        Me.CmdFX.UseVisualStyleBackColor = True
        '
        'Txt_EndingPeriod2
        '
        Me.Txt_EndingPeriod2.Location = New System.Drawing.Point(220, 66)
        Me.Txt_EndingPeriod2.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod2.Name = "Txt_EndingPeriod2"
        Me.Txt_EndingPeriod2.ReadOnly = True
        Me.Txt_EndingPeriod2.Size = New System.Drawing.Size(264, 22)
        Me.Txt_EndingPeriod2.TabIndex = 85
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(93, 66)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 16)
        Me.Label4.TabIndex = 83
        '
        'Txt_StartingPeriod2
        '
        Me.Txt_StartingPeriod2.Location = New System.Drawing.Point(220, 23)
        Me.Txt_StartingPeriod2.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod2.Name = "Txt_StartingPeriod2"
        Me.Txt_StartingPeriod2.ReadOnly = True
        Me.Txt_StartingPeriod2.Size = New System.Drawing.Size(264, 22)
        Me.Txt_StartingPeriod2.TabIndex = 84
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(56, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 16)
        Me.Label6.TabIndex = 82
        '
        'lblEnterQuery
        '
        Me.lblEnterQuery.AutoSize = True
        Me.lblEnterQuery.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEnterQuery.Location = New System.Drawing.Point(408, 118)
        Me.lblEnterQuery.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEnterQuery.Name = "lblEnterQuery"
        Me.lblEnterQuery.Size = New System.Drawing.Size(0, 16)
        Me.lblEnterQuery.TabIndex = 79
        '
        'txtCondition
        '
        Me.txtCondition.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCondition.Location = New System.Drawing.Point(65, 23)
        Me.txtCondition.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCondition.Multiline = True
        Me.txtCondition.Name = "txtCondition"
        Me.txtCondition.Size = New System.Drawing.Size(434, 88)
        Me.txtCondition.TabIndex = 80
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 125
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party LedgerName"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 125
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 350
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 150
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 150
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 350
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 150
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Party LedgerName"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 125
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Type of Voucher"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 125
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Count"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 350
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Sum"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 150
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 350
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 150
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn48.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.Width = 125
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 350
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 150
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 150
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 350
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 150
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 150
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 125
        '
        'Frm_BillWiseTrans
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(839, 623)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.CmdFX)
        Me.Controls.Add(Me.Txt_EndingPeriod2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Txt_StartingPeriod2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblEnterQuery)
        Me.Controls.Add(Me.txtCondition)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Frm_BillWiseTrans"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bill-wise Transactions"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.PerformLayout()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_SelectOption.ResumeLayout(False)
        Me.Grp_SelectOption.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MonthWise.ResumeLayout(False)
        Me.MonthWise.PerformLayout()
        CType(Me.DGV_DisplayMonthWise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.DGV_Display2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.Dgv_NoRecordLedger1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.Grp_Mon_Contains.ResumeLayout(False)
        Me.Grp_Mon_Contains.PerformLayout()
        Me.Grp_Grouped1.ResumeLayout(False)
        Me.Grp_Grouped1.PerformLayout()
        Me.Grp_Equal1.ResumeLayout(False)
        Me.Grp_Equal1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents RTxt_XML1 As System.Windows.Forms.RichTextBox
    Friend WithEvents DGV_LedVch_Summary As System.Windows.Forms.DataGridView
    Friend WithEvents Bill_Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ref_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Credit_Period As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Grp_SelectOption As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Chk_Trans_PriGrp As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_criteria As System.Windows.Forms.Button
    Friend WithEvents Btn_Clear As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column44 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column49 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column72 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column73 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column74 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column75 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column77 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column78 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column79 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PeriodPeriod4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseName7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseType7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseName8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseType8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseName9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseType9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseName10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillwiseType10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DueDate10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_IndexSheet1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Column_Wise_MW As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Row_Wise_MW As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display2 As System.Windows.Forms.DataGridView
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Btn_ShowLedger As System.Windows.Forms.Button
    Friend WithEvents Btn_Mon_Par_Clear As System.Windows.Forms.Button
    Friend WithEvents Txt_EndingPeriod2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Txt_StartingPeriod2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblEnterQuery As System.Windows.Forms.Label
    Friend WithEvents txtCondition As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
