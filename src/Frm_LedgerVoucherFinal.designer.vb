Partial Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_LedgerVoucherFinal))
        Me.Monthwise = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Chk_CLN_PrimaryGrp_Mon = New System.Windows.Forms.CheckBox()
        Me.Chk_CLN_Parent_Mon = New System.Windows.Forms.CheckBox()
        Me.Chk_LNPrimaryGrp_Mon = New System.Windows.Forms.CheckBox()
        Me.Chk_LNParent_Mon = New System.Windows.Forms.CheckBox()
        Me.Chk_DisplayNarration1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Columnar1 = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Rb_Monthly_Revenue = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Cb_PrimaryGroupList1 = New System.Windows.Forms.ComboBox()
        Me.Chk_PrimaryGroup1 = New System.Windows.Forms.CheckBox()
        Me.Rb_Exp_ledger1 = New System.Windows.Forms.RadioButton()
        Me.Rb_All_Ledger1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_Containing2 = New System.Windows.Forms.RadioButton()
        Me.Rb_Group2 = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger2 = New System.Windows.Forms.RadioButton()
        Me.Chk_Mon_Ledger = New System.Windows.Forms.CheckedListBox()
        Me.lstRelationAppendFiles = New System.Windows.Forms.ListBox()
        Me.lstSelFlds = New System.Windows.Forms.ListBox()
        Me.cboAppendPrimaryFile = New System.Windows.Forms.ComboBox()
        Me.cboAppendSecondaryFile = New System.Windows.Forms.ComboBox()
        Me.ChkLB_AppendFiles = New System.Windows.Forms.CheckedListBox()
        Me.Txt_WorkbookPath = New System.Windows.Forms.TextBox()
        Me.DGV_LedVch_Summary2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn65 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML2 = New System.Windows.Forms.RichTextBox()
        Me.Chk_Narration2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Vch_SelectAll2 = New System.Windows.Forms.CheckBox()
        Me.Dgv_NoRecordLedger2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_IndexSheet2 = New System.Windows.Forms.CheckBox()
        Me.DGV_DisplayExt2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn68 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn69 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn71 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn72 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn73 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn74 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn75 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_criteria2 = New System.Windows.Forms.Button()
        Me.Btn_Clear2 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Txt_Criteria2 = New System.Windows.Forms.TextBox()
        Me.Chk_Ext_VchType2 = New System.Windows.Forms.CheckedListBox()
        Me.Rb_SpecificVch2 = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_All2 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Txt_FinYear = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Grp_Grouped2 = New System.Windows.Forms.GroupBox()
        Me.Btn_Mon_Par_Clear = New System.Windows.Forms.Button()
        Me.Chk_GrpSelectAll2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger2 = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup2 = New System.Windows.Forms.ComboBox()
        Me.Grp_Containing2 = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadLedger2 = New System.Windows.Forms.Button()
        Me.Txt_Containing2 = New System.Windows.Forms.TextBox()
        Me.Chk_Con_SelectAll2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing2 = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal2 = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll2 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger2 = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName2 = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.GrpBoxAnalysisClassifyAccumulateDummy = New System.Windows.Forms.GroupBox()
        Me.Chk_Inventory = New System.Windows.Forms.CheckBox()
        Me.Chk_BillWise = New System.Windows.Forms.CheckBox()
        Me.Grp_Add = New System.Windows.Forms.GroupBox()
        Me.Chk_CLNPrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_CLNParent = New System.Windows.Forms.CheckBox()
        Me.Chk_LNPrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_LNParent = New System.Windows.Forms.CheckBox()
        Me.Grp_Sort = New System.Windows.Forms.GroupBox()
        Me.Rb_VchTypeVchNo = New System.Windows.Forms.RadioButton()
        Me.Rb_LedgerName = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Txt_EndingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod1 = New System.Windows.Forms.TextBox()
        Me.Grp_SavedLocation = New System.Windows.Forms.GroupBox()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.Rb_User = New System.Windows.Forms.RadioButton()
        Me.Dgv_NoRecordsFound = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn76 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_IndexSheet1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Ledgerwise1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Btn_criteria1 = New System.Windows.Forms.Button()
        Me.Btn_Clear1 = New System.Windows.Forms.Button()
        Me.Txt_Criteria1 = New System.Windows.Forms.TextBox()
        Me.Chk_OpBalClsBal1 = New System.Windows.Forms.CheckBox()
        Me.Chk_PartyLedgerName1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration1 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DGV_LedVch_Summary1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RefName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillDebit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BillCredit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreditPeriod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML1 = New System.Windows.Forms.RichTextBox()
        Me.Dgv_NoRecordLedger1 = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_DisplayExt1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_Ext_VchType1 = New System.Windows.Forms.CheckedListBox()
        Me.Rb_SpecificVch1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_All1 = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Input_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Input_StrDate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Extract = New System.Windows.Forms.TabPage()
        Me.GrpBoxGroupOn = New System.Windows.Forms.GroupBox()
        Me.Chk_Ext_BillWise = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Chk_CLN_PrimaryGrp_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_CLN_Parent_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_LNPrimaryGrp_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_LNParent_Ext = New System.Windows.Forms.CheckBox()
        Me.Chk_Append = New System.Windows.Forms.CheckBox()
        Me.Chk_Dlybrkup_Append = New System.Windows.Forms.CheckBox()
        Me.DGV_Display1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn78 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn79 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn80 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn81 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn82 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn83 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn84 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn85 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn86 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn87 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn88 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn89 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn90 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn91 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn92 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn93 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn94 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_InvTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_DlyBrkUp = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Chk_DisplayNarration = New System.Windows.Forms.CheckBox()
        Me.Chk_Columnar = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Chk_Trendlines = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Rb_Ext_Revenue = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Cb_PrimaryGroupList = New System.Windows.Forms.ComboBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Rb_Exp_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_All_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Grp_SelectBy = New System.Windows.Forms.GroupBox()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Rb_Group = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Txt_EndingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_StartingPeriod = New System.Windows.Forms.TextBox()
        Me.Txt_UserPath = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Rb_DefaultLocation = New System.Windows.Forms.RadioButton()
        Me.Rb_UserLocation = New System.Windows.Forms.RadioButton()
        Me.Dgv_NoRecordsFound1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn77 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_OBCB = New System.Windows.Forms.CheckBox()
        Me.DGV_LedVch_Summary = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Bill_Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ref_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Debit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BW_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Credit_Period = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTxt_XML = New System.Windows.Forms.RichTextBox()
        Me.Chk_Narration = New System.Windows.Forms.CheckBox()
        Me.Chk_Vch_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Dgv_NoRecordLedger = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Chk_Ledgerwise = New System.Windows.Forms.CheckBox()
        Me.DGV_DisplayExt = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn55 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn56 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn57 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_criteria = New System.Windows.Forms.Button()
        Me.Btn_Clear = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Txt_Criteria = New System.Windows.Forms.TextBox()
        Me.Chk_Ext_VchType = New System.Windows.Forms.CheckedListBox()
        Me.Rb_SpecificVch = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_All = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Ext_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Ext_StrDate = New System.Windows.Forms.DateTimePicker()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.Btn_Ext_Par_Clear = New System.Windows.Forms.Button()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup = New System.Windows.Forms.ComboBox()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Monthwise.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV_LedVch_Summary2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.Grp_Grouped2.SuspendLayout()
        Me.Grp_Containing2.SuspendLayout()
        Me.Grp_Equal2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.GrpBoxAnalysisClassifyAccumulateDummy.SuspendLayout()
        Me.Grp_Add.SuspendLayout()
        Me.Grp_Sort.SuspendLayout()
        Me.Grp_SavedLocation.SuspendLayout()
        CType(Me.Dgv_NoRecordsFound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.Extract.SuspendLayout()
        Me.GrpBoxGroupOn.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.Grp_SelectBy.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.Dgv_NoRecordsFound1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        Me.Grp_Containing.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Monthwise
        '
        Me.Monthwise.BackColor = System.Drawing.SystemColors.Control
        Me.Monthwise.Controls.Add(Me.GroupBox11)
        Me.Monthwise.Controls.Add(Me.Chk_DisplayNarration1)
        Me.Monthwise.Controls.Add(Me.Chk_Columnar1)
        Me.Monthwise.Controls.Add(Me.Label22)
        Me.Monthwise.Controls.Add(Me.Label21)
        Me.Monthwise.Controls.Add(Me.GroupBox8)
        Me.Monthwise.Controls.Add(Me.Chk_Mon_Ledger)
        Me.Monthwise.Controls.Add(Me.lstRelationAppendFiles)
        Me.Monthwise.Controls.Add(Me.lstSelFlds)
        Me.Monthwise.Controls.Add(Me.cboAppendPrimaryFile)
        Me.Monthwise.Controls.Add(Me.cboAppendSecondaryFile)
        Me.Monthwise.Controls.Add(Me.ChkLB_AppendFiles)
        Me.Monthwise.Controls.Add(Me.Txt_WorkbookPath)
        Me.Monthwise.Controls.Add(Me.DGV_LedVch_Summary2)
        Me.Monthwise.Controls.Add(Me.RTxt_XML2)
        Me.Monthwise.Controls.Add(Me.Chk_Narration2)
        Me.Monthwise.Controls.Add(Me.Chk_Vch_SelectAll2)
        Me.Monthwise.Controls.Add(Me.Dgv_NoRecordLedger2)
        Me.Monthwise.Controls.Add(Me.Chk_IndexSheet2)
        Me.Monthwise.Controls.Add(Me.DGV_DisplayExt2)
        Me.Monthwise.Controls.Add(Me.Btn_criteria2)
        Me.Monthwise.Controls.Add(Me.Btn_Clear2)
        Me.Monthwise.Controls.Add(Me.Label6)
        Me.Monthwise.Controls.Add(Me.Txt_Criteria2)
        Me.Monthwise.Controls.Add(Me.Chk_Ext_VchType2)
        Me.Monthwise.Controls.Add(Me.Rb_SpecificVch2)
        Me.Monthwise.Controls.Add(Me.Rb_Ext_All2)
        Me.Monthwise.Controls.Add(Me.Label7)
        Me.Monthwise.Controls.Add(Me.GroupBox4)
        Me.Monthwise.Controls.Add(Me.Grp_Grouped2)
        Me.Monthwise.Controls.Add(Me.Grp_Containing2)
        Me.Monthwise.Controls.Add(Me.Grp_Equal2)
        Me.Monthwise.Location = New System.Drawing.Point(4, 27)
        Me.Monthwise.Margin = New System.Windows.Forms.Padding(4)
        Me.Monthwise.Name = "Monthwise"
        Me.Monthwise.Size = New System.Drawing.Size(809, 580)
        Me.Monthwise.TabIndex = 3
        Me.Monthwise.Text = "Month-wise"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Chk_CLN_PrimaryGrp_Mon)
        Me.GroupBox11.Controls.Add(Me.Chk_CLN_Parent_Mon)
        Me.GroupBox11.Controls.Add(Me.Chk_LNPrimaryGrp_Mon)
        Me.GroupBox11.Controls.Add(Me.Chk_LNParent_Mon)
        Me.GroupBox11.Location = New System.Drawing.Point(32, 420)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Size = New System.Drawing.Size(439, 80)
        Me.GroupBox11.TabIndex = 191
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Add (LN - LedgerName, C.LN - Corr. LedgerName) :"
        '
        'Chk_CLN_PrimaryGrp_Mon
        '
        Me.Chk_CLN_PrimaryGrp_Mon.AutoSize = True
        Me.Chk_CLN_PrimaryGrp_Mon.Location = New System.Drawing.Point(265, 52)
        Me.Chk_CLN_PrimaryGrp_Mon.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CLN_PrimaryGrp_Mon.Name = "Chk_CLN_PrimaryGrp_Mon"
        Me.Chk_CLN_PrimaryGrp_Mon.Size = New System.Drawing.Size(147, 20)
        Me.Chk_CLN_PrimaryGrp_Mon.TabIndex = 175
        Me.Chk_CLN_PrimaryGrp_Mon.Text = "C.LN Primary Group"
        Me.Chk_CLN_PrimaryGrp_Mon.UseVisualStyleBackColor = True
        '
        'Chk_CLN_Parent_Mon
        '
        Me.Chk_CLN_Parent_Mon.AutoSize = True
        Me.Chk_CLN_Parent_Mon.Location = New System.Drawing.Point(117, 52)
        Me.Chk_CLN_Parent_Mon.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CLN_Parent_Mon.Name = "Chk_CLN_Parent_Mon"
        Me.Chk_CLN_Parent_Mon.Size = New System.Drawing.Size(100, 20)
        Me.Chk_CLN_Parent_Mon.TabIndex = 174
        Me.Chk_CLN_Parent_Mon.Text = "C.LN Parent"
        Me.Chk_CLN_Parent_Mon.UseVisualStyleBackColor = True
        '
        'Chk_LNPrimaryGrp_Mon
        '
        Me.Chk_LNPrimaryGrp_Mon.AutoSize = True
        Me.Chk_LNPrimaryGrp_Mon.Location = New System.Drawing.Point(265, 25)
        Me.Chk_LNPrimaryGrp_Mon.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LNPrimaryGrp_Mon.Name = "Chk_LNPrimaryGrp_Mon"
        Me.Chk_LNPrimaryGrp_Mon.Size = New System.Drawing.Size(135, 20)
        Me.Chk_LNPrimaryGrp_Mon.TabIndex = 170
        Me.Chk_LNPrimaryGrp_Mon.Text = "LN Primary Group"
        Me.Chk_LNPrimaryGrp_Mon.UseVisualStyleBackColor = True
        '
        'Chk_LNParent_Mon
        '
        Me.Chk_LNParent_Mon.AutoSize = True
        Me.Chk_LNParent_Mon.Location = New System.Drawing.Point(117, 25)
        Me.Chk_LNParent_Mon.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LNParent_Mon.Name = "Chk_LNParent_Mon"
        Me.Chk_LNParent_Mon.Size = New System.Drawing.Size(88, 20)
        Me.Chk_LNParent_Mon.TabIndex = 169
        Me.Chk_LNParent_Mon.Text = "LN Parent"
        Me.Chk_LNParent_Mon.UseVisualStyleBackColor = True
        '
        'Chk_DisplayNarration1
        '
        Me.Chk_DisplayNarration1.AutoSize = True
        Me.Chk_DisplayNarration1.Location = New System.Drawing.Point(205, 351)
        Me.Chk_DisplayNarration1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DisplayNarration1.Name = "Chk_DisplayNarration1"
        Me.Chk_DisplayNarration1.Size = New System.Drawing.Size(91, 20)
        Me.Chk_DisplayNarration1.TabIndex = 190
        Me.Chk_DisplayNarration1.Text = "Narrations"
        Me.Chk_DisplayNarration1.UseVisualStyleBackColor = True
        '
        'Chk_Columnar1
        '
        Me.Chk_Columnar1.AutoSize = True
        Me.Chk_Columnar1.Location = New System.Drawing.Point(205, 372)
        Me.Chk_Columnar1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Chk_Columnar1.Name = "Chk_Columnar1"
        Me.Chk_Columnar1.Size = New System.Drawing.Size(86, 20)
        Me.Chk_Columnar1.TabIndex = 189
        Me.Chk_Columnar1.Text = "Columnar"
        Me.Chk_Columnar1.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Blue
        Me.Label22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label22.Location = New System.Drawing.Point(588, 539)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(93, 16)
        Me.Label22.TabIndex = 188
        Me.Label22.Text = "(CUSTOMIZE)"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Blue
        Me.Label21.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label21.Location = New System.Drawing.Point(35, 130)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(56, 16)
        Me.Label21.TabIndex = 187
        Me.Label21.Text = "STEP 2:"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Rb_Monthly_Revenue)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.GroupBox10)
        Me.GroupBox8.Controls.Add(Me.Rb_Exp_ledger1)
        Me.GroupBox8.Controls.Add(Me.Rb_All_Ledger1)
        Me.GroupBox8.Controls.Add(Me.GroupBox3)
        Me.GroupBox8.Location = New System.Drawing.Point(493, 11)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(305, 140)
        Me.GroupBox8.TabIndex = 184
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Select Ledgers :"
        '
        'Rb_Monthly_Revenue
        '
        Me.Rb_Monthly_Revenue.AutoSize = True
        Me.Rb_Monthly_Revenue.Location = New System.Drawing.Point(204, 22)
        Me.Rb_Monthly_Revenue.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Monthly_Revenue.Name = "Rb_Monthly_Revenue"
        Me.Rb_Monthly_Revenue.Size = New System.Drawing.Size(83, 20)
        Me.Rb_Monthly_Revenue.TabIndex = 187
        Me.Rb_Monthly_Revenue.Text = "Revenue"
        Me.Rb_Monthly_Revenue.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.Blue
        Me.Label19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label19.Location = New System.Drawing.Point(143, -1)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(56, 16)
        Me.Label19.TabIndex = 186
        Me.Label19.Text = "STEP 1:"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Cb_PrimaryGroupList1)
        Me.GroupBox10.Controls.Add(Me.Chk_PrimaryGroup1)
        Me.GroupBox10.Location = New System.Drawing.Point(12, 46)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Size = New System.Drawing.Size(285, 42)
        Me.GroupBox10.TabIndex = 164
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
        Me.Rb_Exp_ledger1.Location = New System.Drawing.Point(97, 22)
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
        Me.Rb_All_Ledger1.Location = New System.Drawing.Point(28, 22)
        Me.Rb_All_Ledger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_All_Ledger1.Name = "Rb_All_Ledger1"
        Me.Rb_All_Ledger1.Size = New System.Drawing.Size(43, 20)
        Me.Rb_All_Ledger1.TabIndex = 0
        Me.Rb_All_Ledger1.TabStop = True
        Me.Rb_All_Ledger1.Text = "All"
        Me.Rb_All_Ledger1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_Containing2)
        Me.GroupBox3.Controls.Add(Me.Rb_Group2)
        Me.GroupBox3.Controls.Add(Me.Rb_Ledger2)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 89)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(285, 42)
        Me.GroupBox3.TabIndex = 163
        Me.GroupBox3.TabStop = False
        '
        'Rb_Containing2
        '
        Me.Rb_Containing2.AutoSize = True
        Me.Rb_Containing2.Location = New System.Drawing.Point(192, 14)
        Me.Rb_Containing2.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Containing2.Name = "Rb_Containing2"
        Me.Rb_Containing2.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Containing2.TabIndex = 77
        Me.Rb_Containing2.TabStop = True
        Me.Rb_Containing2.Text = "Contains"
        Me.Rb_Containing2.UseVisualStyleBackColor = True
        '
        'Rb_Group2
        '
        Me.Rb_Group2.AutoSize = True
        Me.Rb_Group2.Location = New System.Drawing.Point(16, 14)
        Me.Rb_Group2.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Group2.Name = "Rb_Group2"
        Me.Rb_Group2.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Group2.TabIndex = 76
        Me.Rb_Group2.Text = "Parent"
        Me.Rb_Group2.UseVisualStyleBackColor = True
        '
        'Rb_Ledger2
        '
        Me.Rb_Ledger2.AutoSize = True
        Me.Rb_Ledger2.Location = New System.Drawing.Point(100, 14)
        Me.Rb_Ledger2.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ledger2.Name = "Rb_Ledger2"
        Me.Rb_Ledger2.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger2.TabIndex = 75
        Me.Rb_Ledger2.Text = "Ledgers"
        Me.Rb_Ledger2.UseVisualStyleBackColor = True
        '
        'Chk_Mon_Ledger
        '
        Me.Chk_Mon_Ledger.FormattingEnabled = True
        Me.Chk_Mon_Ledger.Location = New System.Drawing.Point(136, 279)
        Me.Chk_Mon_Ledger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Mon_Ledger.Name = "Chk_Mon_Ledger"
        Me.Chk_Mon_Ledger.Size = New System.Drawing.Size(48, 21)
        Me.Chk_Mon_Ledger.TabIndex = 183
        Me.Chk_Mon_Ledger.Visible = False
        '
        'lstRelationAppendFiles
        '
        Me.lstRelationAppendFiles.FormattingEnabled = True
        Me.lstRelationAppendFiles.ItemHeight = 16
        Me.lstRelationAppendFiles.Location = New System.Drawing.Point(357, 359)
        Me.lstRelationAppendFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.lstRelationAppendFiles.Name = "lstRelationAppendFiles"
        Me.lstRelationAppendFiles.Size = New System.Drawing.Size(63, 20)
        Me.lstRelationAppendFiles.TabIndex = 182
        Me.lstRelationAppendFiles.Visible = False
        '
        'lstSelFlds
        '
        Me.lstSelFlds.FormattingEnabled = True
        Me.lstSelFlds.ItemHeight = 16
        Me.lstSelFlds.Location = New System.Drawing.Point(357, 388)
        Me.lstSelFlds.Margin = New System.Windows.Forms.Padding(4)
        Me.lstSelFlds.Name = "lstSelFlds"
        Me.lstSelFlds.Size = New System.Drawing.Size(88, 20)
        Me.lstSelFlds.TabIndex = 181
        Me.lstSelFlds.Visible = False
        '
        'cboAppendPrimaryFile
        '
        Me.cboAppendPrimaryFile.FormattingEnabled = True
        Me.cboAppendPrimaryFile.Location = New System.Drawing.Point(136, 183)
        Me.cboAppendPrimaryFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cboAppendPrimaryFile.Name = "cboAppendPrimaryFile"
        Me.cboAppendPrimaryFile.Size = New System.Drawing.Size(48, 24)
        Me.cboAppendPrimaryFile.TabIndex = 180
        Me.cboAppendPrimaryFile.Visible = False
        '
        'cboAppendSecondaryFile
        '
        Me.cboAppendSecondaryFile.FormattingEnabled = True
        Me.cboAppendSecondaryFile.Location = New System.Drawing.Point(136, 233)
        Me.cboAppendSecondaryFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cboAppendSecondaryFile.Name = "cboAppendSecondaryFile"
        Me.cboAppendSecondaryFile.Size = New System.Drawing.Size(48, 24)
        Me.cboAppendSecondaryFile.TabIndex = 179
        Me.cboAppendSecondaryFile.Visible = False
        '
        'ChkLB_AppendFiles
        '
        Me.ChkLB_AppendFiles.FormattingEnabled = True
        Me.ChkLB_AppendFiles.Location = New System.Drawing.Point(75, 279)
        Me.ChkLB_AppendFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkLB_AppendFiles.Name = "ChkLB_AppendFiles"
        Me.ChkLB_AppendFiles.Size = New System.Drawing.Size(52, 21)
        Me.ChkLB_AppendFiles.TabIndex = 178
        Me.ChkLB_AppendFiles.Visible = False
        '
        'Txt_WorkbookPath
        '
        Me.Txt_WorkbookPath.Location = New System.Drawing.Point(9, 278)
        Me.Txt_WorkbookPath.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_WorkbookPath.Name = "Txt_WorkbookPath"
        Me.Txt_WorkbookPath.Size = New System.Drawing.Size(56, 22)
        Me.Txt_WorkbookPath.TabIndex = 177
        Me.Txt_WorkbookPath.Visible = False
        '
        'DGV_LedVch_Summary2
        '
        Me.DGV_LedVch_Summary2.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary2.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn62, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn65, Me.DataGridViewTextBoxColumn66})
        Me.DGV_LedVch_Summary2.Location = New System.Drawing.Point(75, 233)
        Me.DGV_LedVch_Summary2.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary2.Name = "DGV_LedVch_Summary2"
        Me.DGV_LedVch_Summary2.ReadOnly = True
        Me.DGV_LedVch_Summary2.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary2.Size = New System.Drawing.Size(53, 38)
        Me.DGV_LedVch_Summary2.TabIndex = 176
        Me.DGV_LedVch_Summary2.Visible = False
        '
        'DataGridViewTextBoxColumn59
        '
        Me.DataGridViewTextBoxColumn59.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn59.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn59.ReadOnly = True
        Me.DataGridViewTextBoxColumn59.Width = 350
        '
        'DataGridViewTextBoxColumn61
        '
        Me.DataGridViewTextBoxColumn61.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn61.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn61.ReadOnly = True
        Me.DataGridViewTextBoxColumn61.Width = 350
        '
        'DataGridViewTextBoxColumn60
        '
        Me.DataGridViewTextBoxColumn60.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn60.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn60.ReadOnly = True
        Me.DataGridViewTextBoxColumn60.Width = 125
        '
        'DataGridViewTextBoxColumn62
        '
        Me.DataGridViewTextBoxColumn62.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn62.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        Me.DataGridViewTextBoxColumn62.ReadOnly = True
        Me.DataGridViewTextBoxColumn62.Width = 125
        '
        'DataGridViewTextBoxColumn63
        '
        Me.DataGridViewTextBoxColumn63.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn63.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn63.ReadOnly = True
        Me.DataGridViewTextBoxColumn63.Width = 125
        '
        'DataGridViewTextBoxColumn64
        '
        Me.DataGridViewTextBoxColumn64.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn64.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn64.ReadOnly = True
        Me.DataGridViewTextBoxColumn64.Width = 125
        '
        'DataGridViewTextBoxColumn65
        '
        Me.DataGridViewTextBoxColumn65.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn65.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65"
        Me.DataGridViewTextBoxColumn65.ReadOnly = True
        Me.DataGridViewTextBoxColumn65.Width = 125
        '
        'DataGridViewTextBoxColumn66
        '
        Me.DataGridViewTextBoxColumn66.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn66.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn66.ReadOnly = True
        Me.DataGridViewTextBoxColumn66.Width = 125
        '
        'RTxt_XML2
        '
        Me.RTxt_XML2.Location = New System.Drawing.Point(9, 183)
        Me.RTxt_XML2.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML2.Name = "RTxt_XML2"
        Me.RTxt_XML2.Size = New System.Drawing.Size(56, 47)
        Me.RTxt_XML2.TabIndex = 175
        Me.RTxt_XML2.Text = ""
        Me.RTxt_XML2.Visible = False
        '
        'Chk_Narration2
        '
        Me.Chk_Narration2.AutoSize = True
        Me.Chk_Narration2.Checked = True
        Me.Chk_Narration2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration2.Location = New System.Drawing.Point(129, 530)
        Me.Chk_Narration2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Narration2.Name = "Chk_Narration2"
        Me.Chk_Narration2.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration2.TabIndex = 174
        Me.Chk_Narration2.Text = "Narrations"
        Me.Chk_Narration2.UseVisualStyleBackColor = True
        Me.Chk_Narration2.Visible = False
        '
        'Chk_Vch_SelectAll2
        '
        Me.Chk_Vch_SelectAll2.AutoSize = True
        Me.Chk_Vch_SelectAll2.Location = New System.Drawing.Point(205, 319)
        Me.Chk_Vch_SelectAll2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Vch_SelectAll2.Name = "Chk_Vch_SelectAll2"
        Me.Chk_Vch_SelectAll2.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Vch_SelectAll2.TabIndex = 173
        Me.Chk_Vch_SelectAll2.Text = "Select All"
        Me.Chk_Vch_SelectAll2.UseVisualStyleBackColor = True
        '
        'Dgv_NoRecordLedger2
        '
        Me.Dgv_NoRecordLedger2.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn67})
        Me.Dgv_NoRecordLedger2.Location = New System.Drawing.Point(9, 233)
        Me.Dgv_NoRecordLedger2.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger2.Name = "Dgv_NoRecordLedger2"
        Me.Dgv_NoRecordLedger2.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger2.Size = New System.Drawing.Size(57, 38)
        Me.Dgv_NoRecordLedger2.TabIndex = 171
        Me.Dgv_NoRecordLedger2.Visible = False
        '
        'DataGridViewTextBoxColumn67
        '
        Me.DataGridViewTextBoxColumn67.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn67.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.DataGridViewTextBoxColumn67.Width = 125
        '
        'Chk_IndexSheet2
        '
        Me.Chk_IndexSheet2.AutoSize = True
        Me.Chk_IndexSheet2.Location = New System.Drawing.Point(205, 393)
        Me.Chk_IndexSheet2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet2.Name = "Chk_IndexSheet2"
        Me.Chk_IndexSheet2.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet2.TabIndex = 170
        Me.Chk_IndexSheet2.Text = "Index Sheet"
        Me.Chk_IndexSheet2.UseVisualStyleBackColor = True
        '
        'DGV_DisplayExt2
        '
        Me.DGV_DisplayExt2.AllowUserToAddRows = False
        Me.DGV_DisplayExt2.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt2.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn68, Me.DataGridViewTextBoxColumn69, Me.DataGridViewTextBoxColumn70, Me.DataGridViewTextBoxColumn71, Me.DataGridViewTextBoxColumn72, Me.DataGridViewTextBoxColumn73, Me.DataGridViewTextBoxColumn74, Me.DataGridViewTextBoxColumn75})
        Me.DGV_DisplayExt2.Location = New System.Drawing.Point(75, 183)
        Me.DGV_DisplayExt2.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt2.Name = "DGV_DisplayExt2"
        Me.DGV_DisplayExt2.ReadOnly = True
        Me.DGV_DisplayExt2.RowHeadersWidth = 51
        Me.DGV_DisplayExt2.Size = New System.Drawing.Size(53, 42)
        Me.DGV_DisplayExt2.TabIndex = 168
        Me.DGV_DisplayExt2.Visible = False
        '
        'DataGridViewTextBoxColumn68
        '
        Me.DataGridViewTextBoxColumn68.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn68.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68"
        Me.DataGridViewTextBoxColumn68.ReadOnly = True
        Me.DataGridViewTextBoxColumn68.Width = 125
        '
        'DataGridViewTextBoxColumn69
        '
        Me.DataGridViewTextBoxColumn69.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn69.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69"
        Me.DataGridViewTextBoxColumn69.ReadOnly = True
        Me.DataGridViewTextBoxColumn69.Width = 350
        '
        'DataGridViewTextBoxColumn70
        '
        Me.DataGridViewTextBoxColumn70.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn70.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn70.ReadOnly = True
        Me.DataGridViewTextBoxColumn70.Width = 150
        '
        'DataGridViewTextBoxColumn71
        '
        Me.DataGridViewTextBoxColumn71.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn71.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71"
        Me.DataGridViewTextBoxColumn71.ReadOnly = True
        Me.DataGridViewTextBoxColumn71.Width = 125
        '
        'DataGridViewTextBoxColumn72
        '
        Me.DataGridViewTextBoxColumn72.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn72.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72"
        Me.DataGridViewTextBoxColumn72.ReadOnly = True
        Me.DataGridViewTextBoxColumn72.Width = 125
        '
        'DataGridViewTextBoxColumn73
        '
        Me.DataGridViewTextBoxColumn73.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn73.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73"
        Me.DataGridViewTextBoxColumn73.ReadOnly = True
        Me.DataGridViewTextBoxColumn73.Width = 125
        '
        'DataGridViewTextBoxColumn74
        '
        Me.DataGridViewTextBoxColumn74.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn74.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74"
        Me.DataGridViewTextBoxColumn74.ReadOnly = True
        Me.DataGridViewTextBoxColumn74.Width = 125
        '
        'DataGridViewTextBoxColumn75
        '
        Me.DataGridViewTextBoxColumn75.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn75.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75"
        Me.DataGridViewTextBoxColumn75.ReadOnly = True
        Me.DataGridViewTextBoxColumn75.Width = 125
        '
        'Btn_criteria2
        '
        Me.Btn_criteria2.Location = New System.Drawing.Point(695, 502)
        Me.Btn_criteria2.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_criteria2.Name = "Btn_criteria2"
        Me.Btn_criteria2.Size = New System.Drawing.Size(100, 28)
        Me.Btn_criteria2.TabIndex = 167
        Me.Btn_criteria2.Text = "Criteria"
        Me.Btn_criteria2.UseVisualStyleBackColor = True
        '
        'Btn_Clear2
        '
        Me.Btn_Clear2.Location = New System.Drawing.Point(333, 530)
        Me.Btn_Clear2.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Clear2.Name = "Btn_Clear2"
        Me.Btn_Clear2.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Clear2.TabIndex = 166
        Me.Btn_Clear2.Text = "Clear"
        Me.Btn_Clear2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(73, 351)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 16)
        Me.Label6.TabIndex = 165
        Me.Label6.Text = "Include (Show) :"
        '
        'Txt_Criteria2
        '
        Me.Txt_Criteria2.Location = New System.Drawing.Point(335, 503)
        Me.Txt_Criteria2.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Criteria2.Name = "Txt_Criteria2"
        Me.Txt_Criteria2.Size = New System.Drawing.Size(353, 22)
        Me.Txt_Criteria2.TabIndex = 164
        '
        'Chk_Ext_VchType2
        '
        Me.Chk_Ext_VchType2.CheckOnClick = True
        Me.Chk_Ext_VchType2.FormattingEnabled = True
        Me.Chk_Ext_VchType2.Location = New System.Drawing.Point(205, 159)
        Me.Chk_Ext_VchType2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ext_VchType2.Name = "Chk_Ext_VchType2"
        Me.Chk_Ext_VchType2.Size = New System.Drawing.Size(264, 140)
        Me.Chk_Ext_VchType2.TabIndex = 158
        '
        'Rb_SpecificVch2
        '
        Me.Rb_SpecificVch2.AutoSize = True
        Me.Rb_SpecificVch2.Location = New System.Drawing.Point(281, 128)
        Me.Rb_SpecificVch2.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_SpecificVch2.Name = "Rb_SpecificVch2"
        Me.Rb_SpecificVch2.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SpecificVch2.TabIndex = 160
        Me.Rb_SpecificVch2.Text = "Specific"
        Me.Rb_SpecificVch2.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All2
        '
        Me.Rb_Ext_All2.AutoSize = True
        Me.Rb_Ext_All2.Checked = True
        Me.Rb_Ext_All2.Location = New System.Drawing.Point(205, 128)
        Me.Rb_Ext_All2.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ext_All2.Name = "Rb_Ext_All2"
        Me.Rb_Ext_All2.Size = New System.Drawing.Size(43, 20)
        Me.Rb_Ext_All2.TabIndex = 159
        Me.Rb_Ext_All2.TabStop = True
        Me.Rb_Ext_All2.Text = "All"
        Me.Rb_Ext_All2.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(35, 159)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(139, 16)
        Me.Label7.TabIndex = 157
        Me.Label7.Text = "Select Voucher Type :"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Txt_FinYear)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 11)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(480, 105)
        Me.GroupBox4.TabIndex = 156
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Period"
        '
        'Txt_FinYear
        '
        Me.Txt_FinYear.Location = New System.Drawing.Point(196, 41)
        Me.Txt_FinYear.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_FinYear.MaxLength = 4
        Me.Txt_FinYear.Name = "Txt_FinYear"
        Me.Txt_FinYear.ReadOnly = True
        Me.Txt_FinYear.Size = New System.Drawing.Size(153, 22)
        Me.Txt_FinYear.TabIndex = 76
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(36, 41)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(129, 16)
        Me.Label11.TabIndex = 75
        Me.Label11.Text = "Fin. Year Beginning :"
        '
        'Grp_Grouped2
        '
        Me.Grp_Grouped2.Controls.Add(Me.Btn_Mon_Par_Clear)
        Me.Grp_Grouped2.Controls.Add(Me.Chk_GrpSelectAll2)
        Me.Grp_Grouped2.Controls.Add(Me.Chk_Grpledger2)
        Me.Grp_Grouped2.Controls.Add(Me.Cbo_LoadGroup2)
        Me.Grp_Grouped2.Location = New System.Drawing.Point(493, 159)
        Me.Grp_Grouped2.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Grouped2.Name = "Grp_Grouped2"
        Me.Grp_Grouped2.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Grouped2.Size = New System.Drawing.Size(299, 306)
        Me.Grp_Grouped2.TabIndex = 162
        Me.Grp_Grouped2.TabStop = False
        Me.Grp_Grouped2.Text = "Parent :"
        '
        'Btn_Mon_Par_Clear
        '
        Me.Btn_Mon_Par_Clear.Location = New System.Drawing.Point(187, 263)
        Me.Btn_Mon_Par_Clear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Mon_Par_Clear.Name = "Btn_Mon_Par_Clear"
        Me.Btn_Mon_Par_Clear.Size = New System.Drawing.Size(87, 28)
        Me.Btn_Mon_Par_Clear.TabIndex = 77
        Me.Btn_Mon_Par_Clear.Text = "Clear"
        Me.Btn_Mon_Par_Clear.UseVisualStyleBackColor = True
        '
        'Chk_GrpSelectAll2
        '
        Me.Chk_GrpSelectAll2.AutoSize = True
        Me.Chk_GrpSelectAll2.Location = New System.Drawing.Point(29, 266)
        Me.Chk_GrpSelectAll2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_GrpSelectAll2.Name = "Chk_GrpSelectAll2"
        Me.Chk_GrpSelectAll2.Size = New System.Drawing.Size(85, 20)
        Me.Chk_GrpSelectAll2.TabIndex = 76
        Me.Chk_GrpSelectAll2.Text = "Select All"
        Me.Chk_GrpSelectAll2.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger2
        '
        Me.Chk_Grpledger2.CheckOnClick = True
        Me.Chk_Grpledger2.FormattingEnabled = True
        Me.Chk_Grpledger2.HorizontalScrollbar = True
        Me.Chk_Grpledger2.Location = New System.Drawing.Point(29, 34)
        Me.Chk_Grpledger2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Grpledger2.Name = "Chk_Grpledger2"
        Me.Chk_Grpledger2.Size = New System.Drawing.Size(243, 191)
        Me.Chk_Grpledger2.TabIndex = 75
        '
        'Cbo_LoadGroup2
        '
        Me.Cbo_LoadGroup2.FormattingEnabled = True
        Me.Cbo_LoadGroup2.Location = New System.Drawing.Point(147, 266)
        Me.Cbo_LoadGroup2.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_LoadGroup2.Name = "Cbo_LoadGroup2"
        Me.Cbo_LoadGroup2.Size = New System.Drawing.Size(31, 24)
        Me.Cbo_LoadGroup2.TabIndex = 71
        Me.Cbo_LoadGroup2.Visible = False
        '
        'Grp_Containing2
        '
        Me.Grp_Containing2.Controls.Add(Me.Btn_LoadLedger2)
        Me.Grp_Containing2.Controls.Add(Me.Txt_Containing2)
        Me.Grp_Containing2.Controls.Add(Me.Chk_Con_SelectAll2)
        Me.Grp_Containing2.Controls.Add(Me.Chk_Containing2)
        Me.Grp_Containing2.Location = New System.Drawing.Point(493, 159)
        Me.Grp_Containing2.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Containing2.Name = "Grp_Containing2"
        Me.Grp_Containing2.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Containing2.Size = New System.Drawing.Size(299, 306)
        Me.Grp_Containing2.TabIndex = 172
        Me.Grp_Containing2.TabStop = False
        Me.Grp_Containing2.Text = "Containing :"
        '
        'Btn_LoadLedger2
        '
        Me.Btn_LoadLedger2.Location = New System.Drawing.Point(192, 22)
        Me.Btn_LoadLedger2.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_LoadLedger2.Name = "Btn_LoadLedger2"
        Me.Btn_LoadLedger2.Size = New System.Drawing.Size(81, 28)
        Me.Btn_LoadLedger2.TabIndex = 3
        Me.Btn_LoadLedger2.Text = "Show"
        Me.Btn_LoadLedger2.UseVisualStyleBackColor = True
        '
        'Txt_Containing2
        '
        Me.Txt_Containing2.Location = New System.Drawing.Point(17, 25)
        Me.Txt_Containing2.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Containing2.Name = "Txt_Containing2"
        Me.Txt_Containing2.Size = New System.Drawing.Size(164, 22)
        Me.Txt_Containing2.TabIndex = 2
        '
        'Chk_Con_SelectAll2
        '
        Me.Chk_Con_SelectAll2.AutoSize = True
        Me.Chk_Con_SelectAll2.Location = New System.Drawing.Point(17, 266)
        Me.Chk_Con_SelectAll2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Con_SelectAll2.Name = "Chk_Con_SelectAll2"
        Me.Chk_Con_SelectAll2.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Con_SelectAll2.TabIndex = 1
        Me.Chk_Con_SelectAll2.Text = "Select All"
        Me.Chk_Con_SelectAll2.UseVisualStyleBackColor = True
        '
        'Chk_Containing2
        '
        Me.Chk_Containing2.CheckOnClick = True
        Me.Chk_Containing2.FormattingEnabled = True
        Me.Chk_Containing2.HorizontalScrollbar = True
        Me.Chk_Containing2.Location = New System.Drawing.Point(17, 53)
        Me.Chk_Containing2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Containing2.Name = "Chk_Containing2"
        Me.Chk_Containing2.Size = New System.Drawing.Size(255, 174)
        Me.Chk_Containing2.TabIndex = 0
        '
        'Grp_Equal2
        '
        Me.Grp_Equal2.Controls.Add(Me.Chk_SelectAll2)
        Me.Grp_Equal2.Controls.Add(Me.Chk_SelectLedger2)
        Me.Grp_Equal2.Controls.Add(Me.Cbo_LedgerName2)
        Me.Grp_Equal2.Location = New System.Drawing.Point(493, 159)
        Me.Grp_Equal2.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Equal2.Name = "Grp_Equal2"
        Me.Grp_Equal2.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Equal2.Size = New System.Drawing.Size(299, 306)
        Me.Grp_Equal2.TabIndex = 161
        Me.Grp_Equal2.TabStop = False
        Me.Grp_Equal2.Text = "Ledger :"
        '
        'Chk_SelectAll2
        '
        Me.Chk_SelectAll2.AutoSize = True
        Me.Chk_SelectAll2.Location = New System.Drawing.Point(29, 273)
        Me.Chk_SelectAll2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll2.Name = "Chk_SelectAll2"
        Me.Chk_SelectAll2.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll2.TabIndex = 54
        Me.Chk_SelectAll2.Text = "Select All"
        Me.Chk_SelectAll2.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger2
        '
        Me.Chk_SelectLedger2.CheckOnClick = True
        Me.Chk_SelectLedger2.FormattingEnabled = True
        Me.Chk_SelectLedger2.HorizontalScrollbar = True
        Me.Chk_SelectLedger2.Location = New System.Drawing.Point(29, 58)
        Me.Chk_SelectLedger2.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger2.Name = "Chk_SelectLedger2"
        Me.Chk_SelectLedger2.Size = New System.Drawing.Size(243, 191)
        Me.Chk_SelectLedger2.TabIndex = 53
        '
        'Cbo_LedgerName2
        '
        Me.Cbo_LedgerName2.FormattingEnabled = True
        Me.Cbo_LedgerName2.Location = New System.Drawing.Point(29, 23)
        Me.Cbo_LedgerName2.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_LedgerName2.Name = "Cbo_LedgerName2"
        Me.Cbo_LedgerName2.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_LedgerName2.TabIndex = 52
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.Extract)
        Me.TabControl1.Controls.Add(Me.Monthwise)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.VS2010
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
        Me.TabControl1.Size = New System.Drawing.Size(817, 611)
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
        Me.Input.Size = New System.Drawing.Size(809, 580)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Transactions"
        '
        'GrpBoxAnalysisClassifyAccumulateDummy
        '
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Inventory)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_BillWise)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Grp_Add)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Grp_Sort)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label13)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label12)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label10)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_EndingPeriod1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_StartingPeriod1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Grp_SavedLocation)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Dgv_NoRecordsFound)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_IndexSheet1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Ledgerwise1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_SelectLedger1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Btn_criteria1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Btn_Clear1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Txt_Criteria1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_OpBalClsBal1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_PartyLedgerName1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Narration1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label8)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.DGV_LedVch_Summary1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.RTxt_XML1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Dgv_NoRecordLedger1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.DGV_DisplayExt1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Chk_Ext_VchType1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_SpecificVch1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Rb_Ext_All1)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.Label9)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Controls.Add(Me.GroupBox2)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Location = New System.Drawing.Point(4, 4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Name = "GrpBoxAnalysisClassifyAccumulateDummy"
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Padding = New System.Windows.Forms.Padding(4)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.Size = New System.Drawing.Size(801, 572)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabIndex = 2
        Me.GrpBoxAnalysisClassifyAccumulateDummy.TabStop = False
        '
        'Chk_Inventory
        '
        Me.Chk_Inventory.AutoSize = True
        Me.Chk_Inventory.Location = New System.Drawing.Point(29, 465)
        Me.Chk_Inventory.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Inventory.Name = "Chk_Inventory"
        Me.Chk_Inventory.Size = New System.Drawing.Size(83, 20)
        Me.Chk_Inventory.TabIndex = 170
        Me.Chk_Inventory.Text = "Inventory"
        Me.Chk_Inventory.UseVisualStyleBackColor = True
        Me.Chk_Inventory.Visible = False
        '
        'Chk_BillWise
        '
        Me.Chk_BillWise.AutoSize = True
        Me.Chk_BillWise.Location = New System.Drawing.Point(29, 438)
        Me.Chk_BillWise.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_BillWise.Name = "Chk_BillWise"
        Me.Chk_BillWise.Size = New System.Drawing.Size(82, 20)
        Me.Chk_BillWise.TabIndex = 169
        Me.Chk_BillWise.Text = "Bill-Wise"
        Me.Chk_BillWise.UseVisualStyleBackColor = True
        Me.Chk_BillWise.Visible = False
        '
        'Grp_Add
        '
        Me.Grp_Add.Controls.Add(Me.Chk_CLNPrimaryGroup)
        Me.Grp_Add.Controls.Add(Me.Chk_CLNParent)
        Me.Grp_Add.Controls.Add(Me.Chk_LNPrimaryGroup)
        Me.Grp_Add.Controls.Add(Me.Chk_LNParent)
        Me.Grp_Add.Location = New System.Drawing.Point(149, 438)
        Me.Grp_Add.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Add.Name = "Grp_Add"
        Me.Grp_Add.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Add.Size = New System.Drawing.Size(640, 62)
        Me.Grp_Add.TabIndex = 168
        Me.Grp_Add.TabStop = False
        Me.Grp_Add.Text = "Add :"
        '
        'Chk_CLNPrimaryGroup
        '
        Me.Chk_CLNPrimaryGroup.AutoSize = True
        Me.Chk_CLNPrimaryGroup.Location = New System.Drawing.Point(360, 36)
        Me.Chk_CLNPrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CLNPrimaryGroup.Name = "Chk_CLNPrimaryGroup"
        Me.Chk_CLNPrimaryGroup.Size = New System.Drawing.Size(229, 20)
        Me.Chk_CLNPrimaryGroup.TabIndex = 153
        Me.Chk_CLNPrimaryGroup.Text = "Corr. LedgerName Primary Group"
        Me.Chk_CLNPrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_CLNParent
        '
        Me.Chk_CLNParent.AutoSize = True
        Me.Chk_CLNParent.Location = New System.Drawing.Point(135, 36)
        Me.Chk_CLNParent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CLNParent.Name = "Chk_CLNParent"
        Me.Chk_CLNParent.Size = New System.Drawing.Size(179, 20)
        Me.Chk_CLNParent.TabIndex = 152
        Me.Chk_CLNParent.Text = "Corr.LedgerName Parent"
        Me.Chk_CLNParent.UseVisualStyleBackColor = True
        '
        'Chk_LNPrimaryGroup
        '
        Me.Chk_LNPrimaryGroup.AutoSize = True
        Me.Chk_LNPrimaryGroup.Location = New System.Drawing.Point(360, 12)
        Me.Chk_LNPrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LNPrimaryGroup.Name = "Chk_LNPrimaryGroup"
        Me.Chk_LNPrimaryGroup.Size = New System.Drawing.Size(198, 20)
        Me.Chk_LNPrimaryGroup.TabIndex = 151
        Me.Chk_LNPrimaryGroup.Text = "LedgerName Primary Group"
        Me.Chk_LNPrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_LNParent
        '
        Me.Chk_LNParent.AutoSize = True
        Me.Chk_LNParent.Location = New System.Drawing.Point(135, 12)
        Me.Chk_LNParent.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LNParent.Name = "Chk_LNParent"
        Me.Chk_LNParent.Size = New System.Drawing.Size(151, 20)
        Me.Chk_LNParent.TabIndex = 150
        Me.Chk_LNParent.Text = "LedgerName Parent"
        Me.Chk_LNParent.UseVisualStyleBackColor = True
        '
        'Grp_Sort
        '
        Me.Grp_Sort.Controls.Add(Me.Rb_VchTypeVchNo)
        Me.Grp_Sort.Controls.Add(Me.Rb_LedgerName)
        Me.Grp_Sort.Location = New System.Drawing.Point(149, 395)
        Me.Grp_Sort.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Sort.Name = "Grp_Sort"
        Me.Grp_Sort.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Sort.Size = New System.Drawing.Size(455, 43)
        Me.Grp_Sort.TabIndex = 167
        Me.Grp_Sort.TabStop = False
        Me.Grp_Sort.Text = "Sort Based On :"
        '
        'Rb_VchTypeVchNo
        '
        Me.Rb_VchTypeVchNo.AutoSize = True
        Me.Rb_VchTypeVchNo.Location = New System.Drawing.Point(276, 14)
        Me.Rb_VchTypeVchNo.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_VchTypeVchNo.Name = "Rb_VchTypeVchNo"
        Me.Rb_VchTypeVchNo.Size = New System.Drawing.Size(142, 20)
        Me.Rb_VchTypeVchNo.TabIndex = 137
        Me.Rb_VchTypeVchNo.Text = "VchType && VchNo."
        Me.Rb_VchTypeVchNo.UseVisualStyleBackColor = True
        '
        'Rb_LedgerName
        '
        Me.Rb_LedgerName.AutoSize = True
        Me.Rb_LedgerName.Checked = True
        Me.Rb_LedgerName.Location = New System.Drawing.Point(135, 14)
        Me.Rb_LedgerName.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_LedgerName.Name = "Rb_LedgerName"
        Me.Rb_LedgerName.Size = New System.Drawing.Size(111, 20)
        Me.Rb_LedgerName.TabIndex = 136
        Me.Rb_LedgerName.TabStop = True
        Me.Rb_LedgerName.Text = "Ledger Name"
        Me.Rb_LedgerName.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(581, 540)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(93, 16)
        Me.Label13.TabIndex = 166
        Me.Label13.Text = "(CUSTOMIZE)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(15, 17)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 165
        Me.Label12.Text = "STEP 1:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(15, 122)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 164
        Me.Label10.Text = "STEP 2:"
        '
        'Txt_EndingPeriod1
        '
        Me.Txt_EndingPeriod1.Location = New System.Drawing.Point(61, 214)
        Me.Txt_EndingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod1.Name = "Txt_EndingPeriod1"
        Me.Txt_EndingPeriod1.ReadOnly = True
        Me.Txt_EndingPeriod1.Size = New System.Drawing.Size(111, 22)
        Me.Txt_EndingPeriod1.TabIndex = 132
        Me.Txt_EndingPeriod1.Visible = False
        '
        'Txt_StartingPeriod1
        '
        Me.Txt_StartingPeriod1.Location = New System.Drawing.Point(61, 182)
        Me.Txt_StartingPeriod1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod1.Name = "Txt_StartingPeriod1"
        Me.Txt_StartingPeriod1.ReadOnly = True
        Me.Txt_StartingPeriod1.Size = New System.Drawing.Size(111, 22)
        Me.Txt_StartingPeriod1.TabIndex = 131
        Me.Txt_StartingPeriod1.Visible = False
        '
        'Grp_SavedLocation
        '
        Me.Grp_SavedLocation.Controls.Add(Me.Rb_Default)
        Me.Grp_SavedLocation.Controls.Add(Me.Rb_User)
        Me.Grp_SavedLocation.Location = New System.Drawing.Point(504, 347)
        Me.Grp_SavedLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_SavedLocation.Name = "Grp_SavedLocation"
        Me.Grp_SavedLocation.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_SavedLocation.Size = New System.Drawing.Size(284, 43)
        Me.Grp_SavedLocation.TabIndex = 163
        Me.Grp_SavedLocation.TabStop = False
        Me.Grp_SavedLocation.Text = "Saved Location :"
        '
        'Rb_Default
        '
        Me.Rb_Default.AutoSize = True
        Me.Rb_Default.Location = New System.Drawing.Point(85, 17)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 104
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'Rb_User
        '
        Me.Rb_User.AutoSize = True
        Me.Rb_User.Location = New System.Drawing.Point(205, 17)
        Me.Rb_User.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_User.Name = "Rb_User"
        Me.Rb_User.Size = New System.Drawing.Size(57, 20)
        Me.Rb_User.TabIndex = 105
        Me.Rb_User.Text = "User"
        Me.Rb_User.UseVisualStyleBackColor = True
        '
        'Dgv_NoRecordsFound
        '
        Me.Dgv_NoRecordsFound.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordsFound.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordsFound.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn76})
        Me.Dgv_NoRecordsFound.Location = New System.Drawing.Point(689, 257)
        Me.Dgv_NoRecordsFound.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordsFound.Name = "Dgv_NoRecordsFound"
        Me.Dgv_NoRecordsFound.RowHeadersWidth = 51
        Me.Dgv_NoRecordsFound.Size = New System.Drawing.Size(88, 53)
        Me.Dgv_NoRecordsFound.TabIndex = 160
        Me.Dgv_NoRecordsFound.Visible = False
        '
        'DataGridViewTextBoxColumn76
        '
        Me.DataGridViewTextBoxColumn76.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn76.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76"
        Me.DataGridViewTextBoxColumn76.Width = 125
        '
        'Chk_IndexSheet1
        '
        Me.Chk_IndexSheet1.AutoSize = True
        Me.Chk_IndexSheet1.Location = New System.Drawing.Point(284, 367)
        Me.Chk_IndexSheet1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet1.Name = "Chk_IndexSheet1"
        Me.Chk_IndexSheet1.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet1.TabIndex = 159
        Me.Chk_IndexSheet1.Text = "Index Sheet"
        Me.Chk_IndexSheet1.UseVisualStyleBackColor = True
        '
        'Chk_Ledgerwise1
        '
        Me.Chk_Ledgerwise1.AutoSize = True
        Me.Chk_Ledgerwise1.Checked = True
        Me.Chk_Ledgerwise1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Ledgerwise1.Location = New System.Drawing.Point(284, 319)
        Me.Chk_Ledgerwise1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ledgerwise1.Name = "Chk_Ledgerwise1"
        Me.Chk_Ledgerwise1.Size = New System.Drawing.Size(242, 20)
        Me.Chk_Ledgerwise1.TabIndex = 158
        Me.Chk_Ledgerwise1.Text = "Separate worksheet for each ledger"
        Me.Chk_Ledgerwise1.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.FormattingEnabled = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(689, 226)
        Me.Chk_SelectLedger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(87, 21)
        Me.Chk_SelectLedger1.TabIndex = 157
        Me.Chk_SelectLedger1.Visible = False
        '
        'Btn_criteria1
        '
        Me.Btn_criteria1.Location = New System.Drawing.Point(689, 503)
        Me.Btn_criteria1.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_criteria1.Name = "Btn_criteria1"
        Me.Btn_criteria1.Size = New System.Drawing.Size(100, 28)
        Me.Btn_criteria1.TabIndex = 156
        Me.Btn_criteria1.Text = "Criteria"
        Me.Btn_criteria1.UseVisualStyleBackColor = True
        '
        'Btn_Clear1
        '
        Me.Btn_Clear1.Location = New System.Drawing.Point(283, 533)
        Me.Btn_Clear1.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Clear1.Name = "Btn_Clear1"
        Me.Btn_Clear1.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Clear1.TabIndex = 155
        Me.Btn_Clear1.Text = "Clear"
        Me.Btn_Clear1.UseVisualStyleBackColor = True
        '
        'Txt_Criteria1
        '
        Me.Txt_Criteria1.Location = New System.Drawing.Point(284, 506)
        Me.Txt_Criteria1.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Criteria1.Name = "Txt_Criteria1"
        Me.Txt_Criteria1.Size = New System.Drawing.Size(397, 22)
        Me.Txt_Criteria1.TabIndex = 154
        '
        'Chk_OpBalClsBal1
        '
        Me.Chk_OpBalClsBal1.AutoSize = True
        Me.Chk_OpBalClsBal1.Enabled = False
        Me.Chk_OpBalClsBal1.Location = New System.Drawing.Point(284, 342)
        Me.Chk_OpBalClsBal1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OpBalClsBal1.Name = "Chk_OpBalClsBal1"
        Me.Chk_OpBalClsBal1.Size = New System.Drawing.Size(192, 20)
        Me.Chk_OpBalClsBal1.TabIndex = 152
        Me.Chk_OpBalClsBal1.Text = "Opening/Closing Balances "
        Me.Chk_OpBalClsBal1.UseVisualStyleBackColor = True
        '
        'Chk_PartyLedgerName1
        '
        Me.Chk_PartyLedgerName1.AutoSize = True
        Me.Chk_PartyLedgerName1.Checked = True
        Me.Chk_PartyLedgerName1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PartyLedgerName1.Location = New System.Drawing.Point(39, 340)
        Me.Chk_PartyLedgerName1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PartyLedgerName1.Name = "Chk_PartyLedgerName1"
        Me.Chk_PartyLedgerName1.Size = New System.Drawing.Size(153, 20)
        Me.Chk_PartyLedgerName1.TabIndex = 150
        Me.Chk_PartyLedgerName1.Text = "Party Ledger Names"
        Me.Chk_PartyLedgerName1.UseVisualStyleBackColor = True
        Me.Chk_PartyLedgerName1.Visible = False
        '
        'Chk_Narration1
        '
        Me.Chk_Narration1.AutoSize = True
        Me.Chk_Narration1.Location = New System.Drawing.Point(284, 295)
        Me.Chk_Narration1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Narration1.Name = "Chk_Narration1"
        Me.Chk_Narration1.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration1.TabIndex = 149
        Me.Chk_Narration1.Text = "Narrations"
        Me.Chk_Narration1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(151, 295)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 16)
        Me.Label8.TabIndex = 148
        Me.Label8.Text = "Include (Show) :"
        '
        'DGV_LedVch_Summary1
        '
        Me.DGV_LedVch_Summary1.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary1.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn31, Me.Column7, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.Column3, Me.BillType, Me.RefName, Me.BillDebit, Me.BillCredit, Me.CreditPeriod})
        Me.DGV_LedVch_Summary1.Location = New System.Drawing.Point(689, 183)
        Me.DGV_LedVch_Summary1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary1.Name = "DGV_LedVch_Summary1"
        Me.DGV_LedVch_Summary1.ReadOnly = True
        Me.DGV_LedVch_Summary1.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary1.Size = New System.Drawing.Size(88, 38)
        Me.DGV_LedVch_Summary1.TabIndex = 147
        Me.DGV_LedVch_Summary1.Visible = False
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 350
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn30.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.Width = 350
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Corr.LedgerName"
        Me.DataGridViewTextBoxColumn29.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.Width = 125
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn31.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 125
        '
        'Column7
        '
        Me.Column7.HeaderText = "Vch Number"
        Me.Column7.MinimumWidth = 6
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 125
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn32.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 125
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn33.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.Width = 125
        '
        'Column3
        '
        Me.Column3.HeaderText = "Narration"
        Me.Column3.MinimumWidth = 6
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 125
        '
        'BillType
        '
        Me.BillType.HeaderText = "BillType"
        Me.BillType.MinimumWidth = 6
        Me.BillType.Name = "BillType"
        Me.BillType.ReadOnly = True
        Me.BillType.Width = 125
        '
        'RefName
        '
        Me.RefName.HeaderText = "RefName"
        Me.RefName.MinimumWidth = 6
        Me.RefName.Name = "RefName"
        Me.RefName.ReadOnly = True
        Me.RefName.Width = 125
        '
        'BillDebit
        '
        Me.BillDebit.HeaderText = "BillDebit"
        Me.BillDebit.MinimumWidth = 6
        Me.BillDebit.Name = "BillDebit"
        Me.BillDebit.ReadOnly = True
        Me.BillDebit.Width = 125
        '
        'BillCredit
        '
        Me.BillCredit.HeaderText = "BillCredit"
        Me.BillCredit.MinimumWidth = 6
        Me.BillCredit.Name = "BillCredit"
        Me.BillCredit.ReadOnly = True
        Me.BillCredit.Width = 125
        '
        'CreditPeriod
        '
        Me.CreditPeriod.HeaderText = "CreditPeriod"
        Me.CreditPeriod.MinimumWidth = 6
        Me.CreditPeriod.Name = "CreditPeriod"
        Me.CreditPeriod.ReadOnly = True
        Me.CreditPeriod.Width = 125
        '
        'RTxt_XML1
        '
        Me.RTxt_XML1.Location = New System.Drawing.Point(689, 62)
        Me.RTxt_XML1.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML1.Name = "RTxt_XML1"
        Me.RTxt_XML1.Size = New System.Drawing.Size(87, 47)
        Me.RTxt_XML1.TabIndex = 146
        Me.RTxt_XML1.Text = ""
        Me.RTxt_XML1.Visible = False
        '
        'Dgv_NoRecordLedger1
        '
        Me.Dgv_NoRecordLedger1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9})
        Me.Dgv_NoRecordLedger1.Location = New System.Drawing.Point(689, 113)
        Me.Dgv_NoRecordLedger1.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger1.Name = "Dgv_NoRecordLedger1"
        Me.Dgv_NoRecordLedger1.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger1.Size = New System.Drawing.Size(88, 63)
        Me.Dgv_NoRecordLedger1.TabIndex = 143
        Me.Dgv_NoRecordLedger1.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "LedgerName"
        Me.Column9.MinimumWidth = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
        '
        'DGV_DisplayExt1
        '
        Me.DGV_DisplayExt1.AllowUserToAddRows = False
        Me.DGV_DisplayExt1.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn43})
        Me.DGV_DisplayExt1.Location = New System.Drawing.Point(689, 17)
        Me.DGV_DisplayExt1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt1.Name = "DGV_DisplayExt1"
        Me.DGV_DisplayExt1.ReadOnly = True
        Me.DGV_DisplayExt1.RowHeadersWidth = 51
        Me.DGV_DisplayExt1.Size = New System.Drawing.Size(88, 42)
        Me.DGV_DisplayExt1.TabIndex = 140
        Me.DGV_DisplayExt1.Visible = False
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn36.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.Width = 125
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn37.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.Width = 350
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn38.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.Width = 150
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn39.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.Width = 125
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn40.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.Width = 125
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn41.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.Width = 125
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn42.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.Width = 125
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn43.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.Width = 125
        '
        'Chk_Ext_VchType1
        '
        Me.Chk_Ext_VchType1.CheckOnClick = True
        Me.Chk_Ext_VchType1.FormattingEnabled = True
        Me.Chk_Ext_VchType1.Location = New System.Drawing.Point(283, 146)
        Me.Chk_Ext_VchType1.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ext_VchType1.Name = "Chk_Ext_VchType1"
        Me.Chk_Ext_VchType1.Size = New System.Drawing.Size(264, 123)
        Me.Chk_Ext_VchType1.TabIndex = 134
        '
        'Rb_SpecificVch1
        '
        Me.Rb_SpecificVch1.AutoSize = True
        Me.Rb_SpecificVch1.Location = New System.Drawing.Point(356, 119)
        Me.Rb_SpecificVch1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_SpecificVch1.Name = "Rb_SpecificVch1"
        Me.Rb_SpecificVch1.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SpecificVch1.TabIndex = 136
        Me.Rb_SpecificVch1.Text = "Specific"
        Me.Rb_SpecificVch1.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All1
        '
        Me.Rb_Ext_All1.AutoSize = True
        Me.Rb_Ext_All1.Checked = True
        Me.Rb_Ext_All1.Location = New System.Drawing.Point(283, 119)
        Me.Rb_Ext_All1.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ext_All1.Name = "Rb_Ext_All1"
        Me.Rb_Ext_All1.Size = New System.Drawing.Size(43, 20)
        Me.Rb_Ext_All1.TabIndex = 135
        Me.Rb_Ext_All1.TabStop = True
        Me.Rb_Ext_All1.Text = "All"
        Me.Rb_Ext_All1.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(112, 119)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(139, 16)
        Me.Label9.TabIndex = 133
        Me.Label9.Text = "Select Voucher Type :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Input_EndDate)
        Me.GroupBox2.Controls.Add(Me.Input_StrDate)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(87, 11)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(480, 98)
        Me.GroupBox2.TabIndex = 132
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Period"
        '
        'Input_EndDate
        '
        Me.Input_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Input_EndDate.Location = New System.Drawing.Point(196, 62)
        Me.Input_EndDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Input_EndDate.Name = "Input_EndDate"
        Me.Input_EndDate.Size = New System.Drawing.Size(264, 22)
        Me.Input_EndDate.TabIndex = 165
        '
        'Input_StrDate
        '
        Me.Input_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Input_StrDate.Location = New System.Drawing.Point(196, 23)
        Me.Input_StrDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Input_StrDate.Name = "Input_StrDate"
        Me.Input_StrDate.Size = New System.Drawing.Size(264, 22)
        Me.Input_StrDate.TabIndex = 164
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(73, 62)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 16)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Fin. Year End :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(36, 23)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 16)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Fin. Year Beginning :"
        '
        'Extract
        '
        Me.Extract.BackColor = System.Drawing.SystemColors.Window
        Me.Extract.Controls.Add(Me.GrpBoxGroupOn)
        Me.Extract.Location = New System.Drawing.Point(4, 27)
        Me.Extract.Margin = New System.Windows.Forms.Padding(4)
        Me.Extract.Name = "Extract"
        Me.Extract.Size = New System.Drawing.Size(809, 580)
        Me.Extract.TabIndex = 2
        Me.Extract.Text = "Extract"
        '
        'GrpBoxGroupOn
        '
        Me.GrpBoxGroupOn.BackColor = System.Drawing.SystemColors.Control
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ext_BillWise)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox5)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Append)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Dlybrkup_Append)
        Me.GrpBoxGroupOn.Controls.Add(Me.DGV_Display1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_InvTrans)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_DlyBrkUp)
        Me.GrpBoxGroupOn.Controls.Add(Me.DataGridView1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_DisplayNarration)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Columnar)
        Me.GrpBoxGroupOn.Controls.Add(Me.Label16)
        Me.GrpBoxGroupOn.Controls.Add(Me.Label18)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Trendlines)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox7)
        Me.GrpBoxGroupOn.Controls.Add(Me.Txt_EndingPeriod)
        Me.GrpBoxGroupOn.Controls.Add(Me.Txt_StartingPeriod)
        Me.GrpBoxGroupOn.Controls.Add(Me.Txt_UserPath)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox6)
        Me.GrpBoxGroupOn.Controls.Add(Me.Dgv_NoRecordsFound1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_OBCB)
        Me.GrpBoxGroupOn.Controls.Add(Me.DGV_LedVch_Summary)
        Me.GrpBoxGroupOn.Controls.Add(Me.RTxt_XML)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Narration)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Vch_SelectAll)
        Me.GrpBoxGroupOn.Controls.Add(Me.Dgv_NoRecordLedger)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_IndexSheet)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ledgerwise)
        Me.GrpBoxGroupOn.Controls.Add(Me.DGV_DisplayExt)
        Me.GrpBoxGroupOn.Controls.Add(Me.Btn_criteria)
        Me.GrpBoxGroupOn.Controls.Add(Me.Btn_Clear)
        Me.GrpBoxGroupOn.Controls.Add(Me.Label14)
        Me.GrpBoxGroupOn.Controls.Add(Me.Txt_Criteria)
        Me.GrpBoxGroupOn.Controls.Add(Me.Chk_Ext_VchType)
        Me.GrpBoxGroupOn.Controls.Add(Me.Rb_SpecificVch)
        Me.GrpBoxGroupOn.Controls.Add(Me.Rb_Ext_All)
        Me.GrpBoxGroupOn.Controls.Add(Me.Label1)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox1)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Grouped)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Containing)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Equal)
        Me.GrpBoxGroupOn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxGroupOn.Location = New System.Drawing.Point(0, 0)
        Me.GrpBoxGroupOn.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpBoxGroupOn.Name = "GrpBoxGroupOn"
        Me.GrpBoxGroupOn.Padding = New System.Windows.Forms.Padding(4)
        Me.GrpBoxGroupOn.Size = New System.Drawing.Size(809, 580)
        Me.GrpBoxGroupOn.TabIndex = 2
        Me.GrpBoxGroupOn.TabStop = False
        '
        'Chk_Ext_BillWise
        '
        Me.Chk_Ext_BillWise.AutoSize = True
        Me.Chk_Ext_BillWise.Location = New System.Drawing.Point(77, 415)
        Me.Chk_Ext_BillWise.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ext_BillWise.Name = "Chk_Ext_BillWise"
        Me.Chk_Ext_BillWise.Size = New System.Drawing.Size(82, 20)
        Me.Chk_Ext_BillWise.TabIndex = 178
        Me.Chk_Ext_BillWise.Text = "Bill-Wise"
        Me.Chk_Ext_BillWise.UseVisualStyleBackColor = True
        Me.Chk_Ext_BillWise.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.Chk_CLN_PrimaryGrp_Ext)
        Me.GroupBox5.Controls.Add(Me.Chk_CLN_Parent_Ext)
        Me.GroupBox5.Controls.Add(Me.Chk_LNPrimaryGrp_Ext)
        Me.GroupBox5.Controls.Add(Me.Chk_LNParent_Ext)
        Me.GroupBox5.Location = New System.Drawing.Point(9, 476)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(316, 92)
        Me.GroupBox5.TabIndex = 177
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Add :"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.Blue
        Me.Label23.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label23.Location = New System.Drawing.Point(7, 71)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(283, 16)
        Me.Label23.TabIndex = 168
        Me.Label23.Text = "** LN - LedgerName, C.LN - Corr. LedgerName"
        '
        'Chk_CLN_PrimaryGrp_Ext
        '
        Me.Chk_CLN_PrimaryGrp_Ext.AutoSize = True
        Me.Chk_CLN_PrimaryGrp_Ext.Location = New System.Drawing.Point(141, 44)
        Me.Chk_CLN_PrimaryGrp_Ext.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CLN_PrimaryGrp_Ext.Name = "Chk_CLN_PrimaryGrp_Ext"
        Me.Chk_CLN_PrimaryGrp_Ext.Size = New System.Drawing.Size(147, 20)
        Me.Chk_CLN_PrimaryGrp_Ext.TabIndex = 4
        Me.Chk_CLN_PrimaryGrp_Ext.Text = "C.LN Primary Group"
        Me.Chk_CLN_PrimaryGrp_Ext.UseVisualStyleBackColor = True
        '
        'Chk_CLN_Parent_Ext
        '
        Me.Chk_CLN_Parent_Ext.AutoSize = True
        Me.Chk_CLN_Parent_Ext.Location = New System.Drawing.Point(12, 44)
        Me.Chk_CLN_Parent_Ext.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_CLN_Parent_Ext.Name = "Chk_CLN_Parent_Ext"
        Me.Chk_CLN_Parent_Ext.Size = New System.Drawing.Size(100, 20)
        Me.Chk_CLN_Parent_Ext.TabIndex = 3
        Me.Chk_CLN_Parent_Ext.Text = "C.LN Parent"
        Me.Chk_CLN_Parent_Ext.UseVisualStyleBackColor = True
        '
        'Chk_LNPrimaryGrp_Ext
        '
        Me.Chk_LNPrimaryGrp_Ext.AutoSize = True
        Me.Chk_LNPrimaryGrp_Ext.Location = New System.Drawing.Point(141, 21)
        Me.Chk_LNPrimaryGrp_Ext.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LNPrimaryGrp_Ext.Name = "Chk_LNPrimaryGrp_Ext"
        Me.Chk_LNPrimaryGrp_Ext.Size = New System.Drawing.Size(135, 20)
        Me.Chk_LNPrimaryGrp_Ext.TabIndex = 2
        Me.Chk_LNPrimaryGrp_Ext.Text = "LN Primary Group"
        Me.Chk_LNPrimaryGrp_Ext.UseVisualStyleBackColor = True
        '
        'Chk_LNParent_Ext
        '
        Me.Chk_LNParent_Ext.AutoSize = True
        Me.Chk_LNParent_Ext.Location = New System.Drawing.Point(12, 21)
        Me.Chk_LNParent_Ext.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LNParent_Ext.Name = "Chk_LNParent_Ext"
        Me.Chk_LNParent_Ext.Size = New System.Drawing.Size(88, 20)
        Me.Chk_LNParent_Ext.TabIndex = 1
        Me.Chk_LNParent_Ext.Text = "LN Parent"
        Me.Chk_LNParent_Ext.UseVisualStyleBackColor = True
        '
        'Chk_Append
        '
        Me.Chk_Append.AutoSize = True
        Me.Chk_Append.Enabled = False
        Me.Chk_Append.Location = New System.Drawing.Point(380, 431)
        Me.Chk_Append.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Append.Name = "Chk_Append"
        Me.Chk_Append.Size = New System.Drawing.Size(105, 20)
        Me.Chk_Append.TabIndex = 148
        Me.Chk_Append.Text = "Append (Inv)"
        Me.Chk_Append.UseVisualStyleBackColor = True
        '
        'Chk_Dlybrkup_Append
        '
        Me.Chk_Dlybrkup_Append.AutoSize = True
        Me.Chk_Dlybrkup_Append.Enabled = False
        Me.Chk_Dlybrkup_Append.Location = New System.Drawing.Point(380, 410)
        Me.Chk_Dlybrkup_Append.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Dlybrkup_Append.Name = "Chk_Dlybrkup_Append"
        Me.Chk_Dlybrkup_Append.Size = New System.Drawing.Size(108, 20)
        Me.Chk_Dlybrkup_Append.TabIndex = 148
        Me.Chk_Dlybrkup_Append.Text = "Append (Dly)"
        Me.Chk_Dlybrkup_Append.UseVisualStyleBackColor = True
        '
        'DGV_Display1
        '
        Me.DGV_Display1.AllowUserToAddRows = False
        Me.DGV_Display1.AllowUserToDeleteRows = False
        Me.DGV_Display1.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Display1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn78, Me.DataGridViewTextBoxColumn79, Me.DataGridViewTextBoxColumn80, Me.DataGridViewTextBoxColumn81, Me.DataGridViewTextBoxColumn82, Me.DataGridViewTextBoxColumn83, Me.DataGridViewTextBoxColumn84, Me.DataGridViewTextBoxColumn85, Me.DataGridViewTextBoxColumn86, Me.DataGridViewTextBoxColumn87, Me.DataGridViewTextBoxColumn88, Me.DataGridViewTextBoxColumn89, Me.DataGridViewTextBoxColumn90, Me.DataGridViewTextBoxColumn91, Me.DataGridViewTextBoxColumn92, Me.DataGridViewTextBoxColumn93, Me.DataGridViewTextBoxColumn94})
        Me.DGV_Display1.Location = New System.Drawing.Point(69, 279)
        Me.DGV_Display1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_Display1.Name = "DGV_Display1"
        Me.DGV_Display1.ReadOnly = True
        Me.DGV_Display1.RowHeadersWidth = 51
        Me.DGV_Display1.Size = New System.Drawing.Size(81, 28)
        Me.DGV_Display1.TabIndex = 176
        Me.DGV_Display1.Visible = False
        '
        'DataGridViewTextBoxColumn78
        '
        Me.DataGridViewTextBoxColumn78.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn78.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78"
        Me.DataGridViewTextBoxColumn78.ReadOnly = True
        Me.DataGridViewTextBoxColumn78.Width = 125
        '
        'DataGridViewTextBoxColumn79
        '
        Me.DataGridViewTextBoxColumn79.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn79.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn79.Name = "DataGridViewTextBoxColumn79"
        Me.DataGridViewTextBoxColumn79.ReadOnly = True
        Me.DataGridViewTextBoxColumn79.Width = 350
        '
        'DataGridViewTextBoxColumn80
        '
        Me.DataGridViewTextBoxColumn80.HeaderText = "Items"
        Me.DataGridViewTextBoxColumn80.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80"
        Me.DataGridViewTextBoxColumn80.ReadOnly = True
        Me.DataGridViewTextBoxColumn80.Width = 125
        '
        'DataGridViewTextBoxColumn81
        '
        Me.DataGridViewTextBoxColumn81.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn81.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn81.Name = "DataGridViewTextBoxColumn81"
        Me.DataGridViewTextBoxColumn81.ReadOnly = True
        Me.DataGridViewTextBoxColumn81.Width = 125
        '
        'DataGridViewTextBoxColumn82
        '
        Me.DataGridViewTextBoxColumn82.HeaderText = "Uom"
        Me.DataGridViewTextBoxColumn82.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn82.Name = "DataGridViewTextBoxColumn82"
        Me.DataGridViewTextBoxColumn82.ReadOnly = True
        Me.DataGridViewTextBoxColumn82.Width = 125
        '
        'DataGridViewTextBoxColumn83
        '
        Me.DataGridViewTextBoxColumn83.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn83.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn83.Name = "DataGridViewTextBoxColumn83"
        Me.DataGridViewTextBoxColumn83.ReadOnly = True
        Me.DataGridViewTextBoxColumn83.Width = 125
        '
        'DataGridViewTextBoxColumn84
        '
        Me.DataGridViewTextBoxColumn84.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn84.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn84.Name = "DataGridViewTextBoxColumn84"
        Me.DataGridViewTextBoxColumn84.ReadOnly = True
        Me.DataGridViewTextBoxColumn84.Width = 150
        '
        'DataGridViewTextBoxColumn85
        '
        Me.DataGridViewTextBoxColumn85.HeaderText = "Vch No."
        Me.DataGridViewTextBoxColumn85.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn85.Name = "DataGridViewTextBoxColumn85"
        Me.DataGridViewTextBoxColumn85.ReadOnly = True
        Me.DataGridViewTextBoxColumn85.Width = 125
        '
        'DataGridViewTextBoxColumn86
        '
        Me.DataGridViewTextBoxColumn86.HeaderText = "Debit Amount"
        Me.DataGridViewTextBoxColumn86.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn86.Name = "DataGridViewTextBoxColumn86"
        Me.DataGridViewTextBoxColumn86.ReadOnly = True
        Me.DataGridViewTextBoxColumn86.Width = 125
        '
        'DataGridViewTextBoxColumn87
        '
        Me.DataGridViewTextBoxColumn87.HeaderText = "Credit Amount"
        Me.DataGridViewTextBoxColumn87.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn87.Name = "DataGridViewTextBoxColumn87"
        Me.DataGridViewTextBoxColumn87.ReadOnly = True
        Me.DataGridViewTextBoxColumn87.Width = 125
        '
        'DataGridViewTextBoxColumn88
        '
        Me.DataGridViewTextBoxColumn88.HeaderText = "Sales Ledger"
        Me.DataGridViewTextBoxColumn88.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn88.Name = "DataGridViewTextBoxColumn88"
        Me.DataGridViewTextBoxColumn88.ReadOnly = True
        Me.DataGridViewTextBoxColumn88.Width = 125
        '
        'DataGridViewTextBoxColumn89
        '
        Me.DataGridViewTextBoxColumn89.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn89.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn89.Name = "DataGridViewTextBoxColumn89"
        Me.DataGridViewTextBoxColumn89.ReadOnly = True
        Me.DataGridViewTextBoxColumn89.Width = 125
        '
        'DataGridViewTextBoxColumn90
        '
        Me.DataGridViewTextBoxColumn90.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn90.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn90.Name = "DataGridViewTextBoxColumn90"
        Me.DataGridViewTextBoxColumn90.ReadOnly = True
        Me.DataGridViewTextBoxColumn90.Width = 125
        '
        'DataGridViewTextBoxColumn91
        '
        Me.DataGridViewTextBoxColumn91.HeaderText = "OrderNo"
        Me.DataGridViewTextBoxColumn91.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn91.Name = "DataGridViewTextBoxColumn91"
        Me.DataGridViewTextBoxColumn91.ReadOnly = True
        Me.DataGridViewTextBoxColumn91.Width = 125
        '
        'DataGridViewTextBoxColumn92
        '
        Me.DataGridViewTextBoxColumn92.HeaderText = "OrderDate"
        Me.DataGridViewTextBoxColumn92.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn92.Name = "DataGridViewTextBoxColumn92"
        Me.DataGridViewTextBoxColumn92.ReadOnly = True
        Me.DataGridViewTextBoxColumn92.Width = 125
        '
        'DataGridViewTextBoxColumn93
        '
        Me.DataGridViewTextBoxColumn93.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn93.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn93.Name = "DataGridViewTextBoxColumn93"
        Me.DataGridViewTextBoxColumn93.ReadOnly = True
        Me.DataGridViewTextBoxColumn93.Width = 125
        '
        'DataGridViewTextBoxColumn94
        '
        Me.DataGridViewTextBoxColumn94.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn94.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn94.Name = "DataGridViewTextBoxColumn94"
        Me.DataGridViewTextBoxColumn94.ReadOnly = True
        Me.DataGridViewTextBoxColumn94.Width = 125
        '
        'Chk_InvTrans
        '
        Me.Chk_InvTrans.AutoSize = True
        Me.Chk_InvTrans.Enabled = False
        Me.Chk_InvTrans.Location = New System.Drawing.Point(205, 431)
        Me.Chk_InvTrans.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_InvTrans.Name = "Chk_InvTrans"
        Me.Chk_InvTrans.Size = New System.Drawing.Size(157, 20)
        Me.Chk_InvTrans.TabIndex = 175
        Me.Chk_InvTrans.Text = "Inventory Transaction"
        Me.Chk_InvTrans.UseVisualStyleBackColor = True
        '
        'Chk_DlyBrkUp
        '
        Me.Chk_DlyBrkUp.AutoSize = True
        Me.Chk_DlyBrkUp.Enabled = False
        Me.Chk_DlyBrkUp.Location = New System.Drawing.Point(205, 410)
        Me.Chk_DlyBrkUp.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DlyBrkUp.Name = "Chk_DlyBrkUp"
        Me.Chk_DlyBrkUp.Size = New System.Drawing.Size(91, 20)
        Me.Chk_DlyBrkUp.TabIndex = 174
        Me.Chk_DlyBrkUp.Text = "Dly Brk-up"
        Me.Chk_DlyBrkUp.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(417, 314)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(53, 21)
        Me.DataGridView1.TabIndex = 173
        Me.DataGridView1.Visible = False
        '
        'Chk_DisplayNarration
        '
        Me.Chk_DisplayNarration.AutoSize = True
        Me.Chk_DisplayNarration.Location = New System.Drawing.Point(205, 346)
        Me.Chk_DisplayNarration.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_DisplayNarration.Name = "Chk_DisplayNarration"
        Me.Chk_DisplayNarration.Size = New System.Drawing.Size(91, 20)
        Me.Chk_DisplayNarration.TabIndex = 172
        Me.Chk_DisplayNarration.Text = "Narrations"
        Me.Chk_DisplayNarration.UseVisualStyleBackColor = True
        '
        'Chk_Columnar
        '
        Me.Chk_Columnar.AutoSize = True
        Me.Chk_Columnar.Location = New System.Drawing.Point(205, 452)
        Me.Chk_Columnar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Chk_Columnar.Name = "Chk_Columnar"
        Me.Chk_Columnar.Size = New System.Drawing.Size(86, 20)
        Me.Chk_Columnar.TabIndex = 171
        Me.Chk_Columnar.Text = "Columnar"
        Me.Chk_Columnar.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Blue
        Me.Label16.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label16.Location = New System.Drawing.Point(588, 543)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(93, 16)
        Me.Label16.TabIndex = 170
        Me.Label16.Text = "(CUSTOMIZE)"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label18.Location = New System.Drawing.Point(17, 122)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(56, 16)
        Me.Label18.TabIndex = 169
        Me.Label18.Text = "STEP 3:"
        '
        'Chk_Trendlines
        '
        Me.Chk_Trendlines.AutoSize = True
        Me.Chk_Trendlines.Location = New System.Drawing.Point(380, 452)
        Me.Chk_Trendlines.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Trendlines.Name = "Chk_Trendlines"
        Me.Chk_Trendlines.Size = New System.Drawing.Size(93, 20)
        Me.Chk_Trendlines.TabIndex = 165
        Me.Chk_Trendlines.Text = "Trendlines"
        Me.Chk_Trendlines.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Rb_Ext_Revenue)
        Me.GroupBox7.Controls.Add(Me.GroupBox9)
        Me.GroupBox7.Controls.Add(Me.Label17)
        Me.GroupBox7.Controls.Add(Me.Rb_Exp_Ledgers)
        Me.GroupBox7.Controls.Add(Me.Rb_All_Ledgers)
        Me.GroupBox7.Controls.Add(Me.Grp_SelectBy)
        Me.GroupBox7.Location = New System.Drawing.Point(493, 14)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(305, 130)
        Me.GroupBox7.TabIndex = 164
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Select Ledgers :"
        '
        'Rb_Ext_Revenue
        '
        Me.Rb_Ext_Revenue.AutoSize = True
        Me.Rb_Ext_Revenue.Location = New System.Drawing.Point(207, 22)
        Me.Rb_Ext_Revenue.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ext_Revenue.Name = "Rb_Ext_Revenue"
        Me.Rb_Ext_Revenue.Size = New System.Drawing.Size(83, 20)
        Me.Rb_Ext_Revenue.TabIndex = 169
        Me.Rb_Ext_Revenue.Text = "Revenue"
        Me.Rb_Ext_Revenue.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Cb_PrimaryGroupList)
        Me.GroupBox9.Controls.Add(Me.Chk_PrimaryGroup)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 41)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Size = New System.Drawing.Size(289, 42)
        Me.GroupBox9.TabIndex = 141
        Me.GroupBox9.TabStop = False
        '
        'Cb_PrimaryGroupList
        '
        Me.Cb_PrimaryGroupList.FormattingEnabled = True
        Me.Cb_PrimaryGroupList.Location = New System.Drawing.Point(96, 11)
        Me.Cb_PrimaryGroupList.Margin = New System.Windows.Forms.Padding(4)
        Me.Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Me.Cb_PrimaryGroupList.Size = New System.Drawing.Size(188, 24)
        Me.Cb_PrimaryGroupList.TabIndex = 1
        Me.Cb_PrimaryGroupList.Visible = False
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(9, 14)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(81, 20)
        Me.Chk_PrimaryGroup.TabIndex = 0
        Me.Chk_PrimaryGroup.Text = "Prm. Grp"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label17.Location = New System.Drawing.Point(140, 0)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(56, 16)
        Me.Label17.TabIndex = 168
        Me.Label17.Text = "STEP 2:"
        '
        'Rb_Exp_Ledgers
        '
        Me.Rb_Exp_Ledgers.AutoSize = True
        Me.Rb_Exp_Ledgers.Location = New System.Drawing.Point(101, 22)
        Me.Rb_Exp_Ledgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Exp_Ledgers.Name = "Rb_Exp_Ledgers"
        Me.Rb_Exp_Ledgers.Size = New System.Drawing.Size(81, 20)
        Me.Rb_Exp_Ledgers.TabIndex = 1
        Me.Rb_Exp_Ledgers.Text = "Expense"
        Me.Rb_Exp_Ledgers.UseVisualStyleBackColor = True
        '
        'Rb_All_Ledgers
        '
        Me.Rb_All_Ledgers.AutoSize = True
        Me.Rb_All_Ledgers.Checked = True
        Me.Rb_All_Ledgers.Location = New System.Drawing.Point(25, 22)
        Me.Rb_All_Ledgers.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_All_Ledgers.Name = "Rb_All_Ledgers"
        Me.Rb_All_Ledgers.Size = New System.Drawing.Size(43, 20)
        Me.Rb_All_Ledgers.TabIndex = 0
        Me.Rb_All_Ledgers.TabStop = True
        Me.Rb_All_Ledgers.Text = "All"
        Me.Rb_All_Ledgers.UseVisualStyleBackColor = True
        '
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Group)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(12, 78)
        Me.Grp_SelectBy.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_SelectBy.Size = New System.Drawing.Size(285, 47)
        Me.Grp_SelectBy.TabIndex = 140
        Me.Grp_SelectBy.TabStop = False
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(189, 17)
        Me.Rb_Containing.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Containing.TabIndex = 77
        Me.Rb_Containing.TabStop = True
        Me.Rb_Containing.Text = "Contains"
        Me.Rb_Containing.UseVisualStyleBackColor = True
        '
        'Rb_Group
        '
        Me.Rb_Group.AutoSize = True
        Me.Rb_Group.Location = New System.Drawing.Point(13, 17)
        Me.Rb_Group.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Group.Name = "Rb_Group"
        Me.Rb_Group.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Group.TabIndex = 76
        Me.Rb_Group.Text = "Parent"
        Me.Rb_Group.UseVisualStyleBackColor = True
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(97, 17)
        Me.Rb_Ledger.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Txt_EndingPeriod
        '
        Me.Txt_EndingPeriod.Location = New System.Drawing.Point(9, 377)
        Me.Txt_EndingPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_EndingPeriod.Name = "Txt_EndingPeriod"
        Me.Txt_EndingPeriod.ReadOnly = True
        Me.Txt_EndingPeriod.Size = New System.Drawing.Size(36, 22)
        Me.Txt_EndingPeriod.TabIndex = 132
        Me.Txt_EndingPeriod.Visible = False
        '
        'Txt_StartingPeriod
        '
        Me.Txt_StartingPeriod.Location = New System.Drawing.Point(9, 345)
        Me.Txt_StartingPeriod.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_StartingPeriod.Name = "Txt_StartingPeriod"
        Me.Txt_StartingPeriod.ReadOnly = True
        Me.Txt_StartingPeriod.Size = New System.Drawing.Size(36, 22)
        Me.Txt_StartingPeriod.TabIndex = 131
        Me.Txt_StartingPeriod.Visible = False
        '
        'Txt_UserPath
        '
        Me.Txt_UserPath.Location = New System.Drawing.Point(9, 315)
        Me.Txt_UserPath.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_UserPath.Name = "Txt_UserPath"
        Me.Txt_UserPath.Size = New System.Drawing.Size(35, 22)
        Me.Txt_UserPath.TabIndex = 163
        Me.Txt_UserPath.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label20)
        Me.GroupBox6.Controls.Add(Me.Rb_DefaultLocation)
        Me.GroupBox6.Controls.Add(Me.Rb_UserLocation)
        Me.GroupBox6.Location = New System.Drawing.Point(500, 450)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(300, 49)
        Me.GroupBox6.TabIndex = 162
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Saved Location :"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.Blue
        Me.Label20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label20.Location = New System.Drawing.Point(17, 22)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(56, 16)
        Me.Label20.TabIndex = 170
        Me.Label20.Text = "STEP 4:"
        '
        'Rb_DefaultLocation
        '
        Me.Rb_DefaultLocation.AutoSize = True
        Me.Rb_DefaultLocation.Location = New System.Drawing.Point(100, 20)
        Me.Rb_DefaultLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_DefaultLocation.Name = "Rb_DefaultLocation"
        Me.Rb_DefaultLocation.Size = New System.Drawing.Size(70, 20)
        Me.Rb_DefaultLocation.TabIndex = 104
        Me.Rb_DefaultLocation.Text = "Default"
        Me.Rb_DefaultLocation.UseVisualStyleBackColor = True
        '
        'Rb_UserLocation
        '
        Me.Rb_UserLocation.AutoSize = True
        Me.Rb_UserLocation.Location = New System.Drawing.Point(220, 20)
        Me.Rb_UserLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_UserLocation.Name = "Rb_UserLocation"
        Me.Rb_UserLocation.Size = New System.Drawing.Size(57, 20)
        Me.Rb_UserLocation.TabIndex = 105
        Me.Rb_UserLocation.Text = "User"
        Me.Rb_UserLocation.UseVisualStyleBackColor = True
        '
        'Dgv_NoRecordsFound1
        '
        Me.Dgv_NoRecordsFound1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordsFound1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordsFound1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn77})
        Me.Dgv_NoRecordsFound1.Location = New System.Drawing.Point(8, 279)
        Me.Dgv_NoRecordsFound1.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordsFound1.Name = "Dgv_NoRecordsFound1"
        Me.Dgv_NoRecordsFound1.RowHeadersWidth = 51
        Me.Dgv_NoRecordsFound1.Size = New System.Drawing.Size(57, 28)
        Me.Dgv_NoRecordsFound1.TabIndex = 161
        Me.Dgv_NoRecordsFound1.Visible = False
        '
        'DataGridViewTextBoxColumn77
        '
        Me.DataGridViewTextBoxColumn77.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn77.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77"
        Me.DataGridViewTextBoxColumn77.Width = 125
        '
        'Chk_OBCB
        '
        Me.Chk_OBCB.AutoSize = True
        Me.Chk_OBCB.Enabled = False
        Me.Chk_OBCB.Location = New System.Drawing.Point(205, 389)
        Me.Chk_OBCB.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_OBCB.Name = "Chk_OBCB"
        Me.Chk_OBCB.Size = New System.Drawing.Size(189, 20)
        Me.Chk_OBCB.TabIndex = 154
        Me.Chk_OBCB.Text = "Opening/Closing Balances"
        Me.Chk_OBCB.UseVisualStyleBackColor = True
        '
        'DGV_LedVch_Summary
        '
        Me.DGV_LedVch_Summary.AllowUserToAddRows = False
        Me.DGV_LedVch_Summary.AllowUserToDeleteRows = False
        Me.DGV_LedVch_Summary.BackgroundColor = System.Drawing.Color.White
        Me.DGV_LedVch_Summary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_LedVch_Summary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49, Me.Bill_Type, Me.Ref_Name, Me.BW_Debit, Me.BW_Credit, Me.Credit_Period})
        Me.DGV_LedVch_Summary.Location = New System.Drawing.Point(104, 175)
        Me.DGV_LedVch_Summary.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_LedVch_Summary.Name = "DGV_LedVch_Summary"
        Me.DGV_LedVch_Summary.ReadOnly = True
        Me.DGV_LedVch_Summary.RowHeadersWidth = 51
        Me.DGV_LedVch_Summary.Size = New System.Drawing.Size(53, 38)
        Me.DGV_LedVch_Summary.TabIndex = 153
        Me.DGV_LedVch_Summary.Visible = False
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn34.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 350
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn44.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.Width = 350
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "CorrLedgerName"
        Me.DataGridViewTextBoxColumn35.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.Width = 125
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "VchType"
        Me.DataGridViewTextBoxColumn45.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.Width = 125
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "VchNumber"
        Me.DataGridViewTextBoxColumn46.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.Width = 125
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn47.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.Width = 125
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn48.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.Width = 125
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn49.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.Width = 125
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
        'RTxt_XML
        '
        Me.RTxt_XML.Location = New System.Drawing.Point(8, 224)
        Me.RTxt_XML.Margin = New System.Windows.Forms.Padding(4)
        Me.RTxt_XML.Name = "RTxt_XML"
        Me.RTxt_XML.Size = New System.Drawing.Size(56, 47)
        Me.RTxt_XML.TabIndex = 152
        Me.RTxt_XML.Text = ""
        Me.RTxt_XML.Visible = False
        '
        'Chk_Narration
        '
        Me.Chk_Narration.AutoSize = True
        Me.Chk_Narration.Checked = True
        Me.Chk_Narration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Narration.Location = New System.Drawing.Point(77, 389)
        Me.Chk_Narration.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Narration.Name = "Chk_Narration"
        Me.Chk_Narration.Size = New System.Drawing.Size(91, 20)
        Me.Chk_Narration.TabIndex = 151
        Me.Chk_Narration.Text = "Narrations"
        Me.Chk_Narration.UseVisualStyleBackColor = True
        Me.Chk_Narration.Visible = False
        '
        'Chk_Vch_SelectAll
        '
        Me.Chk_Vch_SelectAll.AutoSize = True
        Me.Chk_Vch_SelectAll.Location = New System.Drawing.Point(205, 314)
        Me.Chk_Vch_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Vch_SelectAll.Name = "Chk_Vch_SelectAll"
        Me.Chk_Vch_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Vch_SelectAll.TabIndex = 150
        Me.Chk_Vch_SelectAll.Text = "Select All"
        Me.Chk_Vch_SelectAll.UseVisualStyleBackColor = True
        '
        'Dgv_NoRecordLedger
        '
        Me.Dgv_NoRecordLedger.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv_NoRecordLedger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_NoRecordLedger.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn50})
        Me.Dgv_NoRecordLedger.Location = New System.Drawing.Point(69, 224)
        Me.Dgv_NoRecordLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Dgv_NoRecordLedger.Name = "Dgv_NoRecordLedger"
        Me.Dgv_NoRecordLedger.RowHeadersWidth = 51
        Me.Dgv_NoRecordLedger.Size = New System.Drawing.Size(88, 48)
        Me.Dgv_NoRecordLedger.TabIndex = 148
        Me.Dgv_NoRecordLedger.Visible = False
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn50.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.Width = 125
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(380, 473)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 147
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Chk_Ledgerwise
        '
        Me.Chk_Ledgerwise.AutoSize = True
        Me.Chk_Ledgerwise.Checked = True
        Me.Chk_Ledgerwise.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Ledgerwise.Location = New System.Drawing.Point(205, 368)
        Me.Chk_Ledgerwise.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ledgerwise.Name = "Chk_Ledgerwise"
        Me.Chk_Ledgerwise.Size = New System.Drawing.Size(242, 20)
        Me.Chk_Ledgerwise.TabIndex = 146
        Me.Chk_Ledgerwise.Text = "Separate worksheet for each ledger"
        Me.Chk_Ledgerwise.UseVisualStyleBackColor = True
        '
        'DGV_DisplayExt
        '
        Me.DGV_DisplayExt.AllowUserToAddRows = False
        Me.DGV_DisplayExt.AllowUserToDeleteRows = False
        Me.DGV_DisplayExt.BackgroundColor = System.Drawing.Color.White
        Me.DGV_DisplayExt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DisplayExt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.DataGridViewTextBoxColumn57, Me.DataGridViewTextBoxColumn58})
        Me.DGV_DisplayExt.Location = New System.Drawing.Point(9, 175)
        Me.DGV_DisplayExt.Margin = New System.Windows.Forms.Padding(4)
        Me.DGV_DisplayExt.Name = "DGV_DisplayExt"
        Me.DGV_DisplayExt.ReadOnly = True
        Me.DGV_DisplayExt.RowHeadersWidth = 51
        Me.DGV_DisplayExt.Size = New System.Drawing.Size(88, 42)
        Me.DGV_DisplayExt.TabIndex = 145
        Me.DGV_DisplayExt.Visible = False
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn51.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.Width = 125
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn52.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.Width = 350
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn53.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.Width = 150
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn54.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.Width = 125
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn55.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.Width = 125
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn56.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.Width = 125
        '
        'DataGridViewTextBoxColumn57
        '
        Me.DataGridViewTextBoxColumn57.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn57.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57"
        Me.DataGridViewTextBoxColumn57.ReadOnly = True
        Me.DataGridViewTextBoxColumn57.Width = 125
        '
        'DataGridViewTextBoxColumn58
        '
        Me.DataGridViewTextBoxColumn58.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn58.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn58.ReadOnly = True
        Me.DataGridViewTextBoxColumn58.Width = 125
        '
        'Btn_criteria
        '
        Me.Btn_criteria.Location = New System.Drawing.Point(695, 510)
        Me.Btn_criteria.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_criteria.Name = "Btn_criteria"
        Me.Btn_criteria.Size = New System.Drawing.Size(100, 28)
        Me.Btn_criteria.TabIndex = 144
        Me.Btn_criteria.Text = "Criteria"
        Me.Btn_criteria.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Location = New System.Drawing.Point(333, 539)
        Me.Btn_Clear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Clear.Name = "Btn_Clear"
        Me.Btn_Clear.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Clear.TabIndex = 143
        Me.Btn_Clear.Text = "Clear"
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(73, 345)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 16)
        Me.Label14.TabIndex = 142
        Me.Label14.Text = "Include (Show) :"
        '
        'Txt_Criteria
        '
        Me.Txt_Criteria.Location = New System.Drawing.Point(335, 512)
        Me.Txt_Criteria.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Criteria.Name = "Txt_Criteria"
        Me.Txt_Criteria.Size = New System.Drawing.Size(353, 22)
        Me.Txt_Criteria.TabIndex = 141
        '
        'Chk_Ext_VchType
        '
        Me.Chk_Ext_VchType.CheckOnClick = True
        Me.Chk_Ext_VchType.FormattingEnabled = True
        Me.Chk_Ext_VchType.Location = New System.Drawing.Point(205, 155)
        Me.Chk_Ext_VchType.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Ext_VchType.Name = "Chk_Ext_VchType"
        Me.Chk_Ext_VchType.Size = New System.Drawing.Size(264, 140)
        Me.Chk_Ext_VchType.TabIndex = 135
        '
        'Rb_SpecificVch
        '
        Me.Rb_SpecificVch.AutoSize = True
        Me.Rb_SpecificVch.Location = New System.Drawing.Point(281, 124)
        Me.Rb_SpecificVch.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_SpecificVch.Name = "Rb_SpecificVch"
        Me.Rb_SpecificVch.Size = New System.Drawing.Size(76, 20)
        Me.Rb_SpecificVch.TabIndex = 137
        Me.Rb_SpecificVch.Text = "Specific"
        Me.Rb_SpecificVch.UseVisualStyleBackColor = True
        '
        'Rb_Ext_All
        '
        Me.Rb_Ext_All.AutoSize = True
        Me.Rb_Ext_All.Checked = True
        Me.Rb_Ext_All.Location = New System.Drawing.Point(205, 124)
        Me.Rb_Ext_All.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Ext_All.Name = "Rb_Ext_All"
        Me.Rb_Ext_All.Size = New System.Drawing.Size(43, 20)
        Me.Rb_Ext_All.TabIndex = 136
        Me.Rb_Ext_All.TabStop = True
        Me.Rb_Ext_All.Text = "All"
        Me.Rb_Ext_All.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 149)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 16)
        Me.Label1.TabIndex = 134
        Me.Label1.Text = "Select Voucher Type :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Ext_EndDate)
        Me.GroupBox1.Controls.Add(Me.Ext_StrDate)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 14)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(480, 106)
        Me.GroupBox1.TabIndex = 133
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label15.Location = New System.Drawing.Point(8, 50)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 16)
        Me.Label15.TabIndex = 167
        Me.Label15.Text = "STEP 1:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(73, 66)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fin. Year End :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(36, 23)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 16)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Fin. Year Beginning :"
        '
        'Ext_EndDate
        '
        Me.Ext_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_EndDate.Location = New System.Drawing.Point(196, 66)
        Me.Ext_EndDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Ext_EndDate.Name = "Ext_EndDate"
        Me.Ext_EndDate.Size = New System.Drawing.Size(264, 22)
        Me.Ext_EndDate.TabIndex = 167
        '
        'Ext_StrDate
        '
        Me.Ext_StrDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Ext_StrDate.Location = New System.Drawing.Point(196, 23)
        Me.Ext_StrDate.Margin = New System.Windows.Forms.Padding(4)
        Me.Ext_StrDate.Name = "Ext_StrDate"
        Me.Ext_StrDate.Size = New System.Drawing.Size(264, 22)
        Me.Ext_StrDate.TabIndex = 166
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.Btn_Ext_Par_Clear)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Location = New System.Drawing.Point(493, 151)
        Me.Grp_Grouped.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Grouped.Size = New System.Drawing.Size(305, 292)
        Me.Grp_Grouped.TabIndex = 139
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'Btn_Ext_Par_Clear
        '
        Me.Btn_Ext_Par_Clear.Location = New System.Drawing.Point(187, 258)
        Me.Btn_Ext_Par_Clear.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Ext_Par_Clear.Name = "Btn_Ext_Par_Clear"
        Me.Btn_Ext_Par_Clear.Size = New System.Drawing.Size(87, 28)
        Me.Btn_Ext_Par_Clear.TabIndex = 78
        Me.Btn_Ext_Par_Clear.Text = "Clear"
        Me.Btn_Ext_Par_Clear.UseVisualStyleBackColor = True
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(29, 262)
        Me.Chk_GrpSelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_GrpSelectAll.TabIndex = 76
        Me.Chk_GrpSelectAll.Text = "Select All"
        Me.Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.HorizontalScrollbar = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(29, 27)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(243, 191)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.FormattingEnabled = True
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(144, 257)
        Me.Cbo_LoadGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Me.Cbo_LoadGroup.Size = New System.Drawing.Size(29, 24)
        Me.Cbo_LoadGroup.TabIndex = 71
        Me.Cbo_LoadGroup.Visible = False
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Location = New System.Drawing.Point(493, 150)
        Me.Grp_Containing.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Containing.Size = New System.Drawing.Size(305, 292)
        Me.Grp_Containing.TabIndex = 149
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(192, 22)
        Me.Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(17, 25)
        Me.Txt_Containing.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(164, 22)
        Me.Txt_Containing.TabIndex = 2
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(17, 262)
        Me.Chk_Con_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Con_SelectAll.TabIndex = 1
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.HorizontalScrollbar = True
        Me.Chk_Containing.Location = New System.Drawing.Point(17, 62)
        Me.Chk_Containing.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(255, 174)
        Me.Chk_Containing.TabIndex = 0
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(493, 150)
        Me.Grp_Equal.Margin = New System.Windows.Forms.Padding(4)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Padding = New System.Windows.Forms.Padding(4)
        Me.Grp_Equal.Size = New System.Drawing.Size(305, 292)
        Me.Grp_Equal.TabIndex = 138
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(29, 257)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.HorizontalScrollbar = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(29, 58)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(243, 174)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(29, 23)
        Me.Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(243, 24)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Cancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_Cancel.Location = New System.Drawing.Point(714, 4)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(99, 43)
        Me.Btn_Cancel.TabIndex = 7
        Me.Btn_Cancel.Text = "&Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Cancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Help, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_Ok, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 623)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(817, 51)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(111, 4)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 43)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Help.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_Help.Location = New System.Drawing.Point(4, 4)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(99, 43)
        Me.Btn_Help.TabIndex = 5
        Me.Btn_Help.Text = "&Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Btn_Ok.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_Ok.Location = New System.Drawing.Point(607, 4)
        Me.Btn_Ok.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(99, 43)
        Me.Btn_Ok.TabIndex = 6
        Me.Btn_Ok.Text = "O&K"
        Me.Btn_Ok.UseVisualStyleBackColor = True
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
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(825, 678)
        Me.TableLayoutPanel1.TabIndex = 10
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
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 150
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 350
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 150
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 125
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 125
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 125
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch No"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch Type"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Ledger Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 125
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 350
        '
        'Frm_LedgerVoucherFinal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(825, 678)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Frm_LedgerVoucherFinal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ledger Vouchers"
        Me.Monthwise.ResumeLayout(False)
        Me.Monthwise.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DGV_LedVch_Summary2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Grp_Grouped2.ResumeLayout(False)
        Me.Grp_Grouped2.PerformLayout()
        Me.Grp_Containing2.ResumeLayout(False)
        Me.Grp_Containing2.PerformLayout()
        Me.Grp_Equal2.ResumeLayout(False)
        Me.Grp_Equal2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyAccumulateDummy.PerformLayout()
        Me.Grp_Add.ResumeLayout(False)
        Me.Grp_Add.PerformLayout()
        Me.Grp_Sort.ResumeLayout(False)
        Me.Grp_Sort.PerformLayout()
        Me.Grp_SavedLocation.ResumeLayout(False)
        Me.Grp_SavedLocation.PerformLayout()
        CType(Me.Dgv_NoRecordsFound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Extract.ResumeLayout(False)
        Me.GrpBoxGroupOn.ResumeLayout(False)
        Me.GrpBoxGroupOn.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.Dgv_NoRecordsFound1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LedVch_Summary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_NoRecordLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridViewTextBoxColumn65 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Grp_Sort As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Rb_Default As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_User As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_Append As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Dlybrkup_Append As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_Display1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn78 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn79 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn80 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn81 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn82 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn83 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn84 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn85 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn86 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn87 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn88 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn89 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn90 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn91 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn92 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn93 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn94 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Txt_UserPath As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Rb_DefaultLocation As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_UserLocation As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
End Class
