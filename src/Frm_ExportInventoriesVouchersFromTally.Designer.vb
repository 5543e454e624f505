Partial Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_PartyLedgerName As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Narration As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents DGV_ExtInventory As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_Trendlines As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_PriGrp As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OrderNo As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Extract As System.Windows.Forms.TabPage
    Friend WithEvents Monthly As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Cb_PrimaryGroupList As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_Exp_Ledgers As System.Windows.Forms.RadioButton
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Rb_All_Ledgers As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_SelectBy As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Containing As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Group As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledger As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Grouped As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Ext_Par_Clear As System.Windows.Forms.Button
    Friend WithEvents Chk_GrpSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Grpledger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_LoadGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_Containing As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_LoadLedger As System.Windows.Forms.Button
    Friend WithEvents Txt_Containing As System.Windows.Forms.TextBox
    Friend WithEvents Chk_Con_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Containing As System.Windows.Forms.CheckedListBox
    Friend WithEvents Grp_Equal As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_LedgerName As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom1 As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_OrderNo1 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_PriGrp1 As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_Details1 As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer. It lays out every tab, one per export, with its hidden work grids.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Extract = New System.Windows.Forms.TabPage()
        Me.Monthly = New System.Windows.Forms.TabPage()
        Me.Inventory = New System.Windows.Forms.TabPage()
        Me.Extract_Monthly = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Chk_InventoryTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_InventoryVouchers = New System.Windows.Forms.CheckBox()
        Me.Rb_InventoryVouchers = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_PartyLedgerName = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration = New System.Windows.Forms.CheckBox()
        Me.Chk_OrderNo = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines = New System.Windows.Forms.CheckBox()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.DGV_ExtInventory = New System.Windows.Forms.DataGridView()
        Me.ChkLB_AppendFiles = New System.Windows.Forms.CheckedListBox()
        Me.lstSelFlds = New System.Windows.Forms.ListBox()
        Me.cboAppendPrimaryFile = New System.Windows.Forms.ComboBox()
        Me.cboAppendSecondaryFile = New System.Windows.Forms.ComboBox()
        Me.lstRelationAppendFiles = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_TallyGateway1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Custom1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate1 = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate1 = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Chk_Ext_InventoryTransactions = New System.Windows.Forms.CheckBox()
        Me.Chk_Ext_InventoryVouchers = New System.Windows.Forms.CheckBox()
        Me.Chk_Ext_InventoryLedgers = New System.Windows.Forms.CheckBox()
        Me.Rb_AllTransactions_Ext = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Rb_All_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Exp_Ledgers = New System.Windows.Forms.RadioButton()
        Me.Rb_Ext_Revenue = New System.Windows.Forms.RadioButton()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Cb_PrimaryGroupList = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Grp_SelectBy = New System.Windows.Forms.GroupBox()
        Me.Rb_Group = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.Cbo_LoadGroup = New System.Windows.Forms.ComboBox()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Btn_Ext_Par_Clear = New System.Windows.Forms.Button()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Chk_PartyLedgerName1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration1 = New System.Windows.Forms.CheckBox()
        Me.Chk_OrderNo1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines1 = New System.Windows.Forms.CheckBox()
        Me.Rb_Details1 = New System.Windows.Forms.RadioButton()
        Me.DGV_Display1 = New System.Windows.Forms.DataGridView()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Txt_FinYear = New System.Windows.Forms.TextBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.Rb_Mon_AllTransactions = New System.Windows.Forms.RadioButton()
        Me.Rb_mon_OnlyInventoryTrans = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Rb_All_Ledger1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Exp_ledger1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Monthly_Revenue = New System.Windows.Forms.RadioButton()
        Me.Chk_PrimaryGroup1 = New System.Windows.Forms.CheckBox()
        Me.Cb_PrimaryGroupList1 = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Rb_Group1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Mon_Contains = New System.Windows.Forms.RadioButton()
        Me.Grp_Grouped1 = New System.Windows.Forms.GroupBox()
        Me.Cbo_LoadGroup1 = New System.Windows.Forms.ComboBox()
        Me.Chk_GrpSelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger1 = New System.Windows.Forms.CheckedListBox()
        Me.Btn_Mon_Par_Clear = New System.Windows.Forms.Button()
        Me.Grp_Equal1 = New System.Windows.Forms.GroupBox()
        Me.Cbo_LedgerName1 = New System.Windows.Forms.ComboBox()
        Me.Chk_SelectAll1 = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger1 = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Mon_Contains = New System.Windows.Forms.GroupBox()
        Me.Txt_Mon_Contains = New System.Windows.Forms.TextBox()
        Me.Btn_ShowLedger = New System.Windows.Forms.Button()
        Me.Chk_MCon_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_Conledger1 = New System.Windows.Forms.CheckedListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Chk_PartyLedgerName2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Narration2 = New System.Windows.Forms.CheckBox()
        Me.Chk_OrderNo2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_Parent2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Trans_PriGrp2 = New System.Windows.Forms.CheckBox()
        Me.Chk_Trendlines2 = New System.Windows.Forms.CheckBox()
        Me.Rb_Details2 = New System.Windows.Forms.RadioButton()
        Me.DGV_Display2 = New System.Windows.Forms.DataGridView()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.Rb_Inv_ActiveFinYr_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_CustomYr_New = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomYr_New = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Dtp_StartDate_Inv_New = New System.Windows.Forms.DateTimePicker()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Inv_New = New System.Windows.Forms.DateTimePicker()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Rb_Inv_Details_New = New System.Windows.Forms.RadioButton()
        Me.Chk_Ledgerwise_New = New System.Windows.Forms.CheckBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.Rb_Inv_Category_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Group_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Parent_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_Contains_New = New System.Windows.Forms.RadioButton()
        Me.Rb_Inv_StockItem_New = New System.Windows.Forms.RadioButton()
        Me.Grp_inv_Category_New = New System.Windows.Forms.GroupBox()
        Me.Cbo_Inv_Category_New = New System.Windows.Forms.ComboBox()
        Me.Chk_Inv_CategorySelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Category_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_Group_New = New System.Windows.Forms.GroupBox()
        Me.Cbo_Inv_Group_New = New System.Windows.Forms.ComboBox()
        Me.Chk_Inv_GroupSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Groups_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_Parent_New = New System.Windows.Forms.GroupBox()
        Me.Chk_Inv_ParentSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Parent_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_Contains_New = New System.Windows.Forms.GroupBox()
        Me.Txt_Inv_Contains_New = New System.Windows.Forms.TextBox()
        Me.Btn_Inv_Show_New = New System.Windows.Forms.Button()
        Me.Chk_Inv_ContainsSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_Inv_Contains_New = New System.Windows.Forms.CheckedListBox()
        Me.Grp_Inv_StockItem_New = New System.Windows.Forms.GroupBox()
        Me.Cbo_Inv_StockItem_New = New System.Windows.Forms.ComboBox()
        Me.Chk_Inv_StockItemSelectAll_New = New System.Windows.Forms.CheckBox()
        Me.Chlb_inv_StockItem_New = New System.Windows.Forms.CheckedListBox()
        Me.DGV_DisplayInvTransactions = New System.Windows.Forms.DataGridView()
        Me.Dgv_StockSummary = New System.Windows.Forms.DataGridView()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.Rb_EM_ActiveYr = New System.Windows.Forms.RadioButton()
        Me.Rb_EM_CustomYr = New System.Windows.Forms.RadioButton()
        Me.Grp_EM_Period = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DTP_EM_StartingYr = New System.Windows.Forms.DateTimePicker()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DTP_EM_EndingYr = New System.Windows.Forms.DateTimePicker()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Chk_Inwards = New System.Windows.Forms.CheckBox()
        Me.Chk_Outwards = New System.Windows.Forms.CheckBox()
        Me.Chk_EM_SepLedger = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Rb_MonthlyColumnarCBQty = New System.Windows.Forms.RadioButton()
        Me.Rb_MonthlyColumnarCBValue = New System.Windows.Forms.RadioButton()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Chk_AddSparkline_CBQty = New System.Windows.Forms.CheckBox()
        Me.Chk_AddSparkline_CBValue = New System.Windows.Forms.CheckBox()
        Me.Chk_Chart4NettTrans = New System.Windows.Forms.CheckBox()
        Me.Chk_Chart4PercTrans = New System.Windows.Forms.CheckBox()
        Me.Grp_Sparklines = New System.Windows.Forms.GroupBox()
        Me.Chk_Monthly_Lines = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Columns = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_WinLoss = New System.Windows.Forms.CheckBox()
        Me.Grp_Charts = New System.Windows.Forms.GroupBox()
        Me.Chk_ChartSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Bar = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_ColumnCluster = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Line = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Pie = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Radar = New System.Windows.Forms.CheckBox()
        Me.Chk_Monthly_Statistics = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Rb_EM_Category = New System.Windows.Forms.RadioButton()
        Me.Rb_EM_Group = New System.Windows.Forms.RadioButton()
        Me.Rb_EM_Parent = New System.Windows.Forms.RadioButton()
        Me.Rb_EM_Contains = New System.Windows.Forms.RadioButton()
        Me.Rb_EM_StockItem = New System.Windows.Forms.RadioButton()
        Me.Grp_EM_Category = New System.Windows.Forms.GroupBox()
        Me.Cbo_EM_Category = New System.Windows.Forms.ComboBox()
        Me.Chk_EM_CategorySelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_EM_Category = New System.Windows.Forms.CheckedListBox()
        Me.Grp_EM_Group = New System.Windows.Forms.GroupBox()
        Me.Cbo_EM_Group = New System.Windows.Forms.ComboBox()
        Me.Chk_EM_GroupSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_EM_Groups = New System.Windows.Forms.CheckedListBox()
        Me.Grp_EM_Parent = New System.Windows.Forms.GroupBox()
        Me.Chk_EM_ParentSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_EM_Parent = New System.Windows.Forms.CheckedListBox()
        Me.Grp_EM_Containing = New System.Windows.Forms.GroupBox()
        Me.Txt_EM_Contains = New System.Windows.Forms.TextBox()
        Me.Btn_EM_Show = New System.Windows.Forms.Button()
        Me.Chk_EM_ContainsSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_EM_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Grp_EM_StockItem = New System.Windows.Forms.GroupBox()
        Me.Cbo_EM_StockItem = New System.Windows.Forms.ComboBox()
        Me.Chk_EM_StockItemSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chlb_EM_StockItem = New System.Windows.Forms.CheckedListBox()
        Me.DGV_ExtractMonthly = New System.Windows.Forms.DataGridView()
        Me.Dgv_StockSummary1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Uom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SalesLedger = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn63 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn64 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn70 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn66 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn67 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Perc_Credit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn58 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn59 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn60 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn61 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn62 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.Extract.SuspendLayout()
        Me.Monthly.SuspendLayout()
        Me.Inventory.SuspendLayout()
        Me.Extract_Monthly.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.Grp_SelectBy.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        Me.Grp_Containing.SuspendLayout()
        Me.Grp_Equal.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Grp_Grouped1.SuspendLayout()
        Me.Grp_Equal1.SuspendLayout()
        Me.Grp_Mon_Contains.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.Grp_CustomYr_New.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.Grp_inv_Category_New.SuspendLayout()
        Me.Grp_Inv_Group_New.SuspendLayout()
        Me.Grp_Inv_Parent_New.SuspendLayout()
        Me.Grp_Inv_Contains_New.SuspendLayout()
        Me.Grp_Inv_StockItem_New.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.Grp_EM_Period.SuspendLayout()
        Me.Grp_Sparklines.SuspendLayout()
        Me.Grp_Charts.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.Grp_EM_Category.SuspendLayout()
        Me.Grp_EM_Group.SuspendLayout()
        Me.Grp_EM_Parent.SuspendLayout()
        Me.Grp_EM_Containing.SuspendLayout()
        Me.Grp_EM_StockItem.SuspendLayout()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtInventory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Display2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_StockSummary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.Controls.Add(Me.Extract)
        Me.TabControl1.Controls.Add(Me.Monthly)
        Me.TabControl1.Controls.Add(Me.Inventory)
        Me.TabControl1.Controls.Add(Me.Extract_Monthly)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 3, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Btn_QuickTip.Location = New System.Drawing.Point(3, 3)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 30)
        Me.Btn_QuickTip.Text = "Quick Tip"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdOK.Location = New System.Drawing.Point(3, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 30)
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdCancel.Location = New System.Drawing.Point(3, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdHelp.Location = New System.Drawing.Point(3, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 30)
        Me.cmdHelp.Text = "Help"
        '
        'Input
        '
        Me.Input.Controls.Add(Me.GroupBox3)
        Me.Input.Controls.Add(Me.GroupBox14)
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Chk_PartyLedgerName)
        Me.Input.Controls.Add(Me.Chk_Narration)
        Me.Input.Controls.Add(Me.Chk_OrderNo)
        Me.Input.Controls.Add(Me.Chk_Trans_Parent)
        Me.Input.Controls.Add(Me.Chk_Trans_PriGrp)
        Me.Input.Controls.Add(Me.Chk_Trendlines)
        Me.Input.Controls.Add(Me.Rb_Details)
        Me.Input.Controls.Add(Me.DGV_Display)
        Me.Input.Controls.Add(Me.DGV_ExtInventory)
        Me.Input.Controls.Add(Me.ChkLB_AppendFiles)
        Me.Input.Controls.Add(Me.lstSelFlds)
        Me.Input.Controls.Add(Me.cboAppendPrimaryFile)
        Me.Input.Controls.Add(Me.cboAppendSecondaryFile)
        Me.Input.Controls.Add(Me.lstRelationAppendFiles)
        Me.Input.UseVisualStyleBackColor = True
        Me.Input.Location = New System.Drawing.Point(4, 25)
        Me.Input.Name = "Input"
        Me.Input.Size = New System.Drawing.Size(866, 541)
        Me.Input.Text = "Transactions"
        '
        'Extract
        '
        Me.Extract.Controls.Add(Me.GroupBox1)
        Me.Extract.Controls.Add(Me.GroupBox15)
        Me.Extract.Controls.Add(Me.GroupBox7)
        Me.Extract.Controls.Add(Me.Grp_SelectBy)
        Me.Extract.Controls.Add(Me.Grp_Grouped)
        Me.Extract.Controls.Add(Me.Grp_Containing)
        Me.Extract.Controls.Add(Me.Grp_Equal)
        Me.Extract.Controls.Add(Me.Label4)
        Me.Extract.Controls.Add(Me.Chk_PartyLedgerName1)
        Me.Extract.Controls.Add(Me.Chk_Narration1)
        Me.Extract.Controls.Add(Me.Chk_OrderNo1)
        Me.Extract.Controls.Add(Me.Chk_Trans_Parent1)
        Me.Extract.Controls.Add(Me.Chk_Trans_PriGrp1)
        Me.Extract.Controls.Add(Me.Chk_Trendlines1)
        Me.Extract.Controls.Add(Me.Rb_Details1)
        Me.Extract.Controls.Add(Me.DGV_Display1)
        Me.Extract.UseVisualStyleBackColor = True
        Me.Extract.Location = New System.Drawing.Point(4, 25)
        Me.Extract.Name = "Extract"
        Me.Extract.Size = New System.Drawing.Size(866, 541)
        Me.Extract.Text = "Extract"
        '
        'Monthly
        '
        Me.Monthly.Controls.Add(Me.GroupBox6)
        Me.Monthly.Controls.Add(Me.GroupBox17)
        Me.Monthly.Controls.Add(Me.GroupBox8)
        Me.Monthly.Controls.Add(Me.GroupBox5)
        Me.Monthly.Controls.Add(Me.Grp_Grouped1)
        Me.Monthly.Controls.Add(Me.Grp_Equal1)
        Me.Monthly.Controls.Add(Me.Grp_Mon_Contains)
        Me.Monthly.Controls.Add(Me.Label9)
        Me.Monthly.Controls.Add(Me.Chk_PartyLedgerName2)
        Me.Monthly.Controls.Add(Me.Chk_Narration2)
        Me.Monthly.Controls.Add(Me.Chk_OrderNo2)
        Me.Monthly.Controls.Add(Me.Chk_Trans_Parent2)
        Me.Monthly.Controls.Add(Me.Chk_Trans_PriGrp2)
        Me.Monthly.Controls.Add(Me.Chk_Trendlines2)
        Me.Monthly.Controls.Add(Me.Rb_Details2)
        Me.Monthly.Controls.Add(Me.DGV_Display2)
        Me.Monthly.UseVisualStyleBackColor = True
        Me.Monthly.Location = New System.Drawing.Point(4, 25)
        Me.Monthly.Name = "Monthly"
        Me.Monthly.Size = New System.Drawing.Size(866, 541)
        Me.Monthly.Text = "Monthly"
        '
        'Inventory
        '
        Me.Inventory.Controls.Add(Me.GroupBox19)
        Me.Inventory.Controls.Add(Me.Label16)
        Me.Inventory.Controls.Add(Me.Rb_Inv_Details_New)
        Me.Inventory.Controls.Add(Me.Chk_Ledgerwise_New)
        Me.Inventory.Controls.Add(Me.GroupBox20)
        Me.Inventory.Controls.Add(Me.Grp_inv_Category_New)
        Me.Inventory.Controls.Add(Me.Grp_Inv_Group_New)
        Me.Inventory.Controls.Add(Me.Grp_Inv_Parent_New)
        Me.Inventory.Controls.Add(Me.Grp_Inv_Contains_New)
        Me.Inventory.Controls.Add(Me.Grp_Inv_StockItem_New)
        Me.Inventory.Controls.Add(Me.DGV_DisplayInvTransactions)
        Me.Inventory.Controls.Add(Me.Dgv_StockSummary)
        Me.Inventory.UseVisualStyleBackColor = True
        Me.Inventory.Location = New System.Drawing.Point(4, 25)
        Me.Inventory.Name = "Inventory"
        Me.Inventory.Size = New System.Drawing.Size(866, 541)
        Me.Inventory.Text = "Stock Items"
        '
        'Extract_Monthly
        '
        Me.Extract_Monthly.Controls.Add(Me.GroupBox16)
        Me.Extract_Monthly.Controls.Add(Me.Label34)
        Me.Extract_Monthly.Controls.Add(Me.Chk_Inwards)
        Me.Extract_Monthly.Controls.Add(Me.Chk_Outwards)
        Me.Extract_Monthly.Controls.Add(Me.Chk_EM_SepLedger)
        Me.Extract_Monthly.Controls.Add(Me.Label35)
        Me.Extract_Monthly.Controls.Add(Me.Rb_MonthlyColumnarCBQty)
        Me.Extract_Monthly.Controls.Add(Me.Rb_MonthlyColumnarCBValue)
        Me.Extract_Monthly.Controls.Add(Me.Label38)
        Me.Extract_Monthly.Controls.Add(Me.Chk_AddSparkline_CBQty)
        Me.Extract_Monthly.Controls.Add(Me.Chk_AddSparkline_CBValue)
        Me.Extract_Monthly.Controls.Add(Me.Chk_Chart4NettTrans)
        Me.Extract_Monthly.Controls.Add(Me.Chk_Chart4PercTrans)
        Me.Extract_Monthly.Controls.Add(Me.Grp_Sparklines)
        Me.Extract_Monthly.Controls.Add(Me.Grp_Charts)
        Me.Extract_Monthly.Controls.Add(Me.GroupBox13)
        Me.Extract_Monthly.Controls.Add(Me.Grp_EM_Category)
        Me.Extract_Monthly.Controls.Add(Me.Grp_EM_Group)
        Me.Extract_Monthly.Controls.Add(Me.Grp_EM_Parent)
        Me.Extract_Monthly.Controls.Add(Me.Grp_EM_Containing)
        Me.Extract_Monthly.Controls.Add(Me.Grp_EM_StockItem)
        Me.Extract_Monthly.Controls.Add(Me.DGV_ExtractMonthly)
        Me.Extract_Monthly.Controls.Add(Me.Dgv_StockSummary1)
        Me.Extract_Monthly.UseVisualStyleBackColor = True
        Me.Extract_Monthly.Location = New System.Drawing.Point(4, 25)
        Me.Extract_Monthly.Name = "Extract_Monthly"
        Me.Extract_Monthly.Size = New System.Drawing.Size(866, 541)
        Me.Extract_Monthly.Text = "Extract Monthly"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_TallyGateway)
        Me.GroupBox3.Controls.Add(Me.Rb_Custom)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 105)
        Me.GroupBox3.Text = "Period"
        '
        'Rb_TallyGateway
        '
        Me.Rb_TallyGateway.AutoSize = True
        Me.Rb_TallyGateway.Checked = True
        Me.Rb_TallyGateway.Location = New System.Drawing.Point(15, 22)
        Me.Rb_TallyGateway.Name = "Rb_TallyGateway"
        Me.Rb_TallyGateway.Size = New System.Drawing.Size(170, 20)
        Me.Rb_TallyGateway.Text = "Active Financial Year"
        '
        'Rb_Custom
        '
        Me.Rb_Custom.AutoSize = True
        Me.Rb_Custom.Location = New System.Drawing.Point(200, 22)
        Me.Rb_Custom.Name = "Rb_Custom"
        Me.Rb_Custom.Size = New System.Drawing.Size(150, 20)
        Me.Rb_Custom.Text = "Custom Period"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Dtp_StartDate)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Dtp_EndDate)
        Me.GroupBox4.Visible = False
        Me.GroupBox4.Location = New System.Drawing.Point(10, 45)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(380, 52)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 17)
        Me.Label6.Text = "From"
        '
        'Dtp_StartDate
        '
        Me.Dtp_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate.Location = New System.Drawing.Point(55, 18)
        Me.Dtp_StartDate.Name = "Dtp_StartDate"
        Me.Dtp_StartDate.Size = New System.Drawing.Size(130, 22)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(195, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 17)
        Me.Label2.Text = "To"
        '
        'Dtp_EndDate
        '
        Me.Dtp_EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate.Location = New System.Drawing.Point(230, 18)
        Me.Dtp_EndDate.Name = "Dtp_EndDate"
        Me.Dtp_EndDate.Size = New System.Drawing.Size(130, 22)
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Chk_InventoryTransactions)
        Me.GroupBox14.Controls.Add(Me.Chk_InventoryVouchers)
        Me.GroupBox14.Controls.Add(Me.Rb_InventoryVouchers)
        Me.GroupBox14.Location = New System.Drawing.Point(420, 10)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(430, 105)
        Me.GroupBox14.Text = "Export"
        '
        'Chk_InventoryTransactions
        '
        Me.Chk_InventoryTransactions.AutoSize = True
        Me.Chk_InventoryTransactions.Checked = True
        Me.Chk_InventoryTransactions.Location = New System.Drawing.Point(15, 22)
        Me.Chk_InventoryTransactions.Name = "Chk_InventoryTransactions"
        Me.Chk_InventoryTransactions.Size = New System.Drawing.Size(200, 20)
        Me.Chk_InventoryTransactions.Text = "Inventory Transactions"
        '
        'Chk_InventoryVouchers
        '
        Me.Chk_InventoryVouchers.AutoSize = True
        Me.Chk_InventoryVouchers.Location = New System.Drawing.Point(15, 47)
        Me.Chk_InventoryVouchers.Name = "Chk_InventoryVouchers"
        Me.Chk_InventoryVouchers.Size = New System.Drawing.Size(200, 20)
        Me.Chk_InventoryVouchers.Text = "Inventory Vouchers"
        '
        'Rb_InventoryVouchers
        '
        Me.Rb_InventoryVouchers.AutoSize = True
        Me.Rb_InventoryVouchers.Location = New System.Drawing.Point(230, 47)
        Me.Rb_InventoryVouchers.Name = "Rb_InventoryVouchers"
        Me.Rb_InventoryVouchers.Size = New System.Drawing.Size(180, 20)
        Me.Rb_InventoryVouchers.Text = "Vouchers with Inventory"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 130)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 17)
        Me.Label3.Text = "Options :"
        '
        'Chk_PartyLedgerName
        '
        Me.Chk_PartyLedgerName.AutoSize = True
        Me.Chk_PartyLedgerName.Location = New System.Drawing.Point(10, 152)
        Me.Chk_PartyLedgerName.Name = "Chk_PartyLedgerName"
        Me.Chk_PartyLedgerName.Size = New System.Drawing.Size(135, 20)
        Me.Chk_PartyLedgerName.Text = "Party Name"
        '
        'Chk_Narration
        '
        Me.Chk_Narration.AutoSize = True
        Me.Chk_Narration.Location = New System.Drawing.Point(150, 152)
        Me.Chk_Narration.Name = "Chk_Narration"
        Me.Chk_Narration.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Narration.Text = "Narration"
        '
        'Chk_OrderNo
        '
        Me.Chk_OrderNo.AutoSize = True
        Me.Chk_OrderNo.Location = New System.Drawing.Point(290, 152)
        Me.Chk_OrderNo.Name = "Chk_OrderNo"
        Me.Chk_OrderNo.Size = New System.Drawing.Size(135, 20)
        Me.Chk_OrderNo.Text = "Order No / Date"
        '
        'Chk_Trans_Parent
        '
        Me.Chk_Trans_Parent.AutoSize = True
        Me.Chk_Trans_Parent.Location = New System.Drawing.Point(10, 176)
        Me.Chk_Trans_Parent.Name = "Chk_Trans_Parent"
        Me.Chk_Trans_Parent.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trans_Parent.Text = "Parent"
        '
        'Chk_Trans_PriGrp
        '
        Me.Chk_Trans_PriGrp.AutoSize = True
        Me.Chk_Trans_PriGrp.Location = New System.Drawing.Point(150, 176)
        Me.Chk_Trans_PriGrp.Name = "Chk_Trans_PriGrp"
        Me.Chk_Trans_PriGrp.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trans_PriGrp.Text = "Primary Group"
        '
        'Chk_Trendlines
        '
        Me.Chk_Trendlines.AutoSize = True
        Me.Chk_Trendlines.Location = New System.Drawing.Point(290, 176)
        Me.Chk_Trendlines.Name = "Chk_Trendlines"
        Me.Chk_Trendlines.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trendlines.Text = "Trendlines"
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Checked = True
        Me.Rb_Details.Location = New System.Drawing.Point(440, 152)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Details.Text = "Details"
        '
        'DGV_Display
        '
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.AllowUserToDeleteRows = False
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.ItemName, Me.Quantity, Me.Uom, Me.Rate, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.SalesLedger, Me.Column7, Me.Column8, Me.Column11, Me.Column12, Me.Column9, Me.Column10})
        Me.DGV_Display.Visible = False
        Me.DGV_Display.Location = New System.Drawing.Point(800, 5)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.Size = New System.Drawing.Size(32, 19)
        '
        'DGV_ExtInventory
        '
        Me.DGV_ExtInventory.AllowUserToAddRows = False
        Me.DGV_ExtInventory.AllowUserToDeleteRows = False
        Me.DGV_ExtInventory.Columns.Add("Date", "Date")
        Me.DGV_ExtInventory.Columns.Add("LedgerName", "LedgerName")
        Me.DGV_ExtInventory.Columns.Add("ItemName", "ItemName")
        Me.DGV_ExtInventory.Columns.Add("Quantity", "Quantity")
        Me.DGV_ExtInventory.Columns.Add("UOM", "UOM")
        Me.DGV_ExtInventory.Columns.Add("Rate", "Rate")
        Me.DGV_ExtInventory.Columns.Add("VoucherType", "VoucherType")
        Me.DGV_ExtInventory.Columns.Add("VchNo", "VchNo")
        Me.DGV_ExtInventory.Columns.Add("Debit", "Debit")
        Me.DGV_ExtInventory.Columns.Add("Credit", "Credit")
        Me.DGV_ExtInventory.Columns.Add("SalesLedger", "SalesLedger")
        Me.DGV_ExtInventory.Columns.Add("PartyName", "PartyName")
        Me.DGV_ExtInventory.Columns.Add("Narration", "Narration")
        Me.DGV_ExtInventory.Columns.Add("OrderNo", "OrderNo")
        Me.DGV_ExtInventory.Columns.Add("OrderDate", "OrderDate")
        Me.DGV_ExtInventory.Visible = False
        Me.DGV_ExtInventory.Location = New System.Drawing.Point(760, 5)
        Me.DGV_ExtInventory.Name = "DGV_ExtInventory"
        Me.DGV_ExtInventory.Size = New System.Drawing.Size(32, 19)
        '
        'ChkLB_AppendFiles
        '
        Me.ChkLB_AppendFiles.Visible = False
        Me.ChkLB_AppendFiles.Location = New System.Drawing.Point(720, 5)
        Me.ChkLB_AppendFiles.Name = "ChkLB_AppendFiles"
        Me.ChkLB_AppendFiles.Size = New System.Drawing.Size(30, 20)
        '
        'lstSelFlds
        '
        Me.lstSelFlds.Visible = False
        Me.lstSelFlds.Location = New System.Drawing.Point(720, 5)
        Me.lstSelFlds.Name = "lstSelFlds"
        Me.lstSelFlds.Size = New System.Drawing.Size(30, 20)
        '
        'cboAppendPrimaryFile
        '
        Me.cboAppendPrimaryFile.Visible = False
        Me.cboAppendPrimaryFile.Location = New System.Drawing.Point(720, 5)
        Me.cboAppendPrimaryFile.Name = "cboAppendPrimaryFile"
        Me.cboAppendPrimaryFile.Size = New System.Drawing.Size(30, 20)
        '
        'cboAppendSecondaryFile
        '
        Me.cboAppendSecondaryFile.Visible = False
        Me.cboAppendSecondaryFile.Location = New System.Drawing.Point(720, 5)
        Me.cboAppendSecondaryFile.Name = "cboAppendSecondaryFile"
        Me.cboAppendSecondaryFile.Size = New System.Drawing.Size(30, 20)
        '
        'lstRelationAppendFiles
        '
        Me.lstRelationAppendFiles.Visible = False
        Me.lstRelationAppendFiles.Location = New System.Drawing.Point(720, 5)
        Me.lstRelationAppendFiles.Name = "lstRelationAppendFiles"
        Me.lstRelationAppendFiles.Size = New System.Drawing.Size(30, 20)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_TallyGateway1)
        Me.GroupBox1.Controls.Add(Me.Rb_Custom1)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 105)
        Me.GroupBox1.Text = "Period"
        '
        'Rb_TallyGateway1
        '
        Me.Rb_TallyGateway1.AutoSize = True
        Me.Rb_TallyGateway1.Checked = True
        Me.Rb_TallyGateway1.Location = New System.Drawing.Point(15, 22)
        Me.Rb_TallyGateway1.Name = "Rb_TallyGateway1"
        Me.Rb_TallyGateway1.Size = New System.Drawing.Size(170, 20)
        Me.Rb_TallyGateway1.Text = "Active Financial Year"
        '
        'Rb_Custom1
        '
        Me.Rb_Custom1.AutoSize = True
        Me.Rb_Custom1.Location = New System.Drawing.Point(200, 22)
        Me.Rb_Custom1.Name = "Rb_Custom1"
        Me.Rb_Custom1.Size = New System.Drawing.Size(150, 20)
        Me.Rb_Custom1.Text = "Custom Period"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Dtp_StartDate1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Dtp_EndDate1)
        Me.GroupBox2.Visible = False
        Me.GroupBox2.Location = New System.Drawing.Point(10, 45)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(380, 52)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 17)
        Me.Label5.Text = "From"
        '
        'Dtp_StartDate1
        '
        Me.Dtp_StartDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate1.Location = New System.Drawing.Point(55, 18)
        Me.Dtp_StartDate1.Name = "Dtp_StartDate1"
        Me.Dtp_StartDate1.Size = New System.Drawing.Size(130, 22)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(195, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 17)
        Me.Label1.Text = "To"
        '
        'Dtp_EndDate1
        '
        Me.Dtp_EndDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate1.Location = New System.Drawing.Point(230, 18)
        Me.Dtp_EndDate1.Name = "Dtp_EndDate1"
        Me.Dtp_EndDate1.Size = New System.Drawing.Size(130, 22)
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Chk_Ext_InventoryTransactions)
        Me.GroupBox15.Controls.Add(Me.Chk_Ext_InventoryVouchers)
        Me.GroupBox15.Controls.Add(Me.Chk_Ext_InventoryLedgers)
        Me.GroupBox15.Controls.Add(Me.Rb_AllTransactions_Ext)
        Me.GroupBox15.Location = New System.Drawing.Point(420, 10)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(430, 105)
        Me.GroupBox15.Text = "Export"
        '
        'Chk_Ext_InventoryTransactions
        '
        Me.Chk_Ext_InventoryTransactions.AutoSize = True
        Me.Chk_Ext_InventoryTransactions.Checked = True
        Me.Chk_Ext_InventoryTransactions.Location = New System.Drawing.Point(15, 22)
        Me.Chk_Ext_InventoryTransactions.Name = "Chk_Ext_InventoryTransactions"
        Me.Chk_Ext_InventoryTransactions.Size = New System.Drawing.Size(200, 20)
        Me.Chk_Ext_InventoryTransactions.Text = "Inventory Transactions"
        '
        'Chk_Ext_InventoryVouchers
        '
        Me.Chk_Ext_InventoryVouchers.AutoSize = True
        Me.Chk_Ext_InventoryVouchers.Location = New System.Drawing.Point(15, 47)
        Me.Chk_Ext_InventoryVouchers.Name = "Chk_Ext_InventoryVouchers"
        Me.Chk_Ext_InventoryVouchers.Size = New System.Drawing.Size(200, 20)
        Me.Chk_Ext_InventoryVouchers.Text = "Inventory Vouchers"
        '
        'Chk_Ext_InventoryLedgers
        '
        Me.Chk_Ext_InventoryLedgers.AutoSize = True
        Me.Chk_Ext_InventoryLedgers.Location = New System.Drawing.Point(15, 72)
        Me.Chk_Ext_InventoryLedgers.Name = "Chk_Ext_InventoryLedgers"
        Me.Chk_Ext_InventoryLedgers.Size = New System.Drawing.Size(200, 20)
        Me.Chk_Ext_InventoryLedgers.Text = "Inventory Ledgers"
        '
        'Rb_AllTransactions_Ext
        '
        Me.Rb_AllTransactions_Ext.AutoSize = True
        Me.Rb_AllTransactions_Ext.Location = New System.Drawing.Point(230, 47)
        Me.Rb_AllTransactions_Ext.Name = "Rb_AllTransactions_Ext"
        Me.Rb_AllTransactions_Ext.Size = New System.Drawing.Size(180, 20)
        Me.Rb_AllTransactions_Ext.Text = "All Transactions"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.GroupBox9)
        Me.GroupBox7.Controls.Add(Me.Chk_PrimaryGroup)
        Me.GroupBox7.Controls.Add(Me.Cb_PrimaryGroupList)
        Me.GroupBox7.Controls.Add(Me.Label19)
        Me.GroupBox7.Location = New System.Drawing.Point(10, 120)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(400, 110)
        Me.GroupBox7.Text = "Ledgers"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Rb_All_Ledgers)
        Me.GroupBox9.Controls.Add(Me.Rb_Exp_Ledgers)
        Me.GroupBox9.Controls.Add(Me.Rb_Ext_Revenue)
        Me.GroupBox9.Location = New System.Drawing.Point(10, 18)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(380, 40)
        '
        'Rb_All_Ledgers
        '
        Me.Rb_All_Ledgers.AutoSize = True
        Me.Rb_All_Ledgers.Checked = True
        Me.Rb_All_Ledgers.Location = New System.Drawing.Point(10, 13)
        Me.Rb_All_Ledgers.Name = "Rb_All_Ledgers"
        Me.Rb_All_Ledgers.Size = New System.Drawing.Size(60, 20)
        Me.Rb_All_Ledgers.Text = "All"
        '
        'Rb_Exp_Ledgers
        '
        Me.Rb_Exp_Ledgers.AutoSize = True
        Me.Rb_Exp_Ledgers.Location = New System.Drawing.Point(80, 13)
        Me.Rb_Exp_Ledgers.Name = "Rb_Exp_Ledgers"
        Me.Rb_Exp_Ledgers.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Exp_Ledgers.Text = "Expenses"
        '
        'Rb_Ext_Revenue
        '
        Me.Rb_Ext_Revenue.AutoSize = True
        Me.Rb_Ext_Revenue.Location = New System.Drawing.Point(180, 13)
        Me.Rb_Ext_Revenue.Name = "Rb_Ext_Revenue"
        Me.Rb_Ext_Revenue.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Ext_Revenue.Text = "Revenue"
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(10, 70)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(120, 20)
        Me.Chk_PrimaryGroup.Text = "Primary Group"
        '
        'Cb_PrimaryGroupList
        '
        Me.Cb_PrimaryGroupList.Visible = False
        Me.Cb_PrimaryGroupList.Location = New System.Drawing.Point(140, 68)
        Me.Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Me.Cb_PrimaryGroupList.Size = New System.Drawing.Size(250, 21)
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(10, 92)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(200, 15)
        Me.Label19.Text = ""
        '
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Group)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(420, 120)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Size = New System.Drawing.Size(430, 50)
        Me.Grp_SelectBy.Text = "Select By"
        '
        'Rb_Group
        '
        Me.Rb_Group.AutoSize = True
        Me.Rb_Group.Location = New System.Drawing.Point(15, 20)
        Me.Rb_Group.Name = "Rb_Group"
        Me.Rb_Group.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Group.Text = "Group"
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(120, 20)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Ledger.Text = "Ledger"
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(225, 20)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Containing.Text = "Containing"
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Btn_Ext_Par_Clear)
        Me.Grp_Grouped.Visible = False
        Me.Grp_Grouped.Location = New System.Drawing.Point(420, 175)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Size = New System.Drawing.Size(430, 230)
        Me.Grp_Grouped.Text = "Group"
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Me.Cbo_LoadGroup.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_GrpSelectAll.Text = "Select All"
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(10, 68)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(410, 154)
        '
        'Btn_Ext_Par_Clear
        '
        Me.Btn_Ext_Par_Clear.Location = New System.Drawing.Point(330, 44)
        Me.Btn_Ext_Par_Clear.Name = "Btn_Ext_Par_Clear"
        Me.Btn_Ext_Par_Clear.Size = New System.Drawing.Size(90, 24)
        Me.Btn_Ext_Par_Clear.Text = "Clear"
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Visible = False
        Me.Grp_Containing.Location = New System.Drawing.Point(420, 175)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Size = New System.Drawing.Size(430, 230)
        Me.Grp_Containing.Text = "Containing"
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(10, 20)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(320, 22)
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(335, 18)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(85, 26)
        Me.Btn_LoadLedger.Text = "Load"
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Con_SelectAll.Text = "Select All"
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.Location = New System.Drawing.Point(10, 68)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(410, 154)
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Visible = False
        Me.Grp_Equal.Location = New System.Drawing.Point(420, 175)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Size = New System.Drawing.Size(430, 230)
        Me.Grp_Equal.Text = "Ledger"
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_SelectAll.Text = "Select All"
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(10, 68)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(410, 154)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 17)
        Me.Label4.Text = "Options :"
        '
        'Chk_PartyLedgerName1
        '
        Me.Chk_PartyLedgerName1.AutoSize = True
        Me.Chk_PartyLedgerName1.Location = New System.Drawing.Point(10, 262)
        Me.Chk_PartyLedgerName1.Name = "Chk_PartyLedgerName1"
        Me.Chk_PartyLedgerName1.Size = New System.Drawing.Size(135, 20)
        Me.Chk_PartyLedgerName1.Text = "Party Name"
        '
        'Chk_Narration1
        '
        Me.Chk_Narration1.AutoSize = True
        Me.Chk_Narration1.Location = New System.Drawing.Point(150, 262)
        Me.Chk_Narration1.Name = "Chk_Narration1"
        Me.Chk_Narration1.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Narration1.Text = "Narration"
        '
        'Chk_OrderNo1
        '
        Me.Chk_OrderNo1.AutoSize = True
        Me.Chk_OrderNo1.Location = New System.Drawing.Point(290, 262)
        Me.Chk_OrderNo1.Name = "Chk_OrderNo1"
        Me.Chk_OrderNo1.Size = New System.Drawing.Size(135, 20)
        Me.Chk_OrderNo1.Text = "Order No / Date"
        '
        'Chk_Trans_Parent1
        '
        Me.Chk_Trans_Parent1.AutoSize = True
        Me.Chk_Trans_Parent1.Location = New System.Drawing.Point(10, 286)
        Me.Chk_Trans_Parent1.Name = "Chk_Trans_Parent1"
        Me.Chk_Trans_Parent1.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trans_Parent1.Text = "Parent"
        '
        'Chk_Trans_PriGrp1
        '
        Me.Chk_Trans_PriGrp1.AutoSize = True
        Me.Chk_Trans_PriGrp1.Location = New System.Drawing.Point(150, 286)
        Me.Chk_Trans_PriGrp1.Name = "Chk_Trans_PriGrp1"
        Me.Chk_Trans_PriGrp1.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trans_PriGrp1.Text = "Primary Group"
        '
        'Chk_Trendlines1
        '
        Me.Chk_Trendlines1.AutoSize = True
        Me.Chk_Trendlines1.Location = New System.Drawing.Point(290, 286)
        Me.Chk_Trendlines1.Name = "Chk_Trendlines1"
        Me.Chk_Trendlines1.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trendlines1.Text = "Trendlines"
        '
        'Rb_Details1
        '
        Me.Rb_Details1.AutoSize = True
        Me.Rb_Details1.Checked = True
        Me.Rb_Details1.Location = New System.Drawing.Point(440, 262)
        Me.Rb_Details1.Name = "Rb_Details1"
        Me.Rb_Details1.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Details1.Text = "Details"
        '
        'DGV_Display1
        '
        Me.DGV_Display1.AllowUserToAddRows = False
        Me.DGV_Display1.AllowUserToDeleteRows = False
        Me.DGV_Display1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17})
        Me.DGV_Display1.Visible = False
        Me.DGV_Display1.Location = New System.Drawing.Point(800, 5)
        Me.DGV_Display1.Name = "DGV_Display1"
        Me.DGV_Display1.Size = New System.Drawing.Size(32, 19)
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.Txt_FinYear)
        Me.GroupBox6.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(400, 55)
        Me.GroupBox6.Text = "Financial Year"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 17)
        Me.Label11.Text = "Year Beginning"
        '
        'Txt_FinYear
        '
        Me.Txt_FinYear.Location = New System.Drawing.Point(140, 20)
        Me.Txt_FinYear.Name = "Txt_FinYear"
        Me.Txt_FinYear.Size = New System.Drawing.Size(120, 22)
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.Rb_Mon_AllTransactions)
        Me.GroupBox17.Controls.Add(Me.Rb_mon_OnlyInventoryTrans)
        Me.GroupBox17.Location = New System.Drawing.Point(420, 10)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(430, 55)
        Me.GroupBox17.Text = "Export"
        '
        'Rb_Mon_AllTransactions
        '
        Me.Rb_Mon_AllTransactions.AutoSize = True
        Me.Rb_Mon_AllTransactions.Checked = True
        Me.Rb_Mon_AllTransactions.Location = New System.Drawing.Point(15, 22)
        Me.Rb_Mon_AllTransactions.Name = "Rb_Mon_AllTransactions"
        Me.Rb_Mon_AllTransactions.Size = New System.Drawing.Size(160, 20)
        Me.Rb_Mon_AllTransactions.Text = "All Transactions"
        '
        'Rb_mon_OnlyInventoryTrans
        '
        Me.Rb_mon_OnlyInventoryTrans.AutoSize = True
        Me.Rb_mon_OnlyInventoryTrans.Location = New System.Drawing.Point(190, 22)
        Me.Rb_mon_OnlyInventoryTrans.Name = "Rb_mon_OnlyInventoryTrans"
        Me.Rb_mon_OnlyInventoryTrans.Size = New System.Drawing.Size(220, 20)
        Me.Rb_mon_OnlyInventoryTrans.Text = "Only Inventory Transactions"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.GroupBox10)
        Me.GroupBox8.Controls.Add(Me.Chk_PrimaryGroup1)
        Me.GroupBox8.Controls.Add(Me.Cb_PrimaryGroupList1)
        Me.GroupBox8.Controls.Add(Me.Label22)
        Me.GroupBox8.Location = New System.Drawing.Point(10, 70)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(400, 110)
        Me.GroupBox8.Text = "Ledgers"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Rb_All_Ledger1)
        Me.GroupBox10.Controls.Add(Me.Rb_Exp_ledger1)
        Me.GroupBox10.Controls.Add(Me.Rb_Monthly_Revenue)
        Me.GroupBox10.Location = New System.Drawing.Point(10, 18)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(380, 40)
        '
        'Rb_All_Ledger1
        '
        Me.Rb_All_Ledger1.AutoSize = True
        Me.Rb_All_Ledger1.Checked = True
        Me.Rb_All_Ledger1.Location = New System.Drawing.Point(10, 13)
        Me.Rb_All_Ledger1.Name = "Rb_All_Ledger1"
        Me.Rb_All_Ledger1.Size = New System.Drawing.Size(60, 20)
        Me.Rb_All_Ledger1.Text = "All"
        '
        'Rb_Exp_ledger1
        '
        Me.Rb_Exp_ledger1.AutoSize = True
        Me.Rb_Exp_ledger1.Location = New System.Drawing.Point(80, 13)
        Me.Rb_Exp_ledger1.Name = "Rb_Exp_ledger1"
        Me.Rb_Exp_ledger1.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Exp_ledger1.Text = "Expenses"
        '
        'Rb_Monthly_Revenue
        '
        Me.Rb_Monthly_Revenue.AutoSize = True
        Me.Rb_Monthly_Revenue.Location = New System.Drawing.Point(180, 13)
        Me.Rb_Monthly_Revenue.Name = "Rb_Monthly_Revenue"
        Me.Rb_Monthly_Revenue.Size = New System.Drawing.Size(90, 20)
        Me.Rb_Monthly_Revenue.Text = "Revenue"
        '
        'Chk_PrimaryGroup1
        '
        Me.Chk_PrimaryGroup1.AutoSize = True
        Me.Chk_PrimaryGroup1.Location = New System.Drawing.Point(10, 70)
        Me.Chk_PrimaryGroup1.Name = "Chk_PrimaryGroup1"
        Me.Chk_PrimaryGroup1.Size = New System.Drawing.Size(120, 20)
        Me.Chk_PrimaryGroup1.Text = "Primary Group"
        '
        'Cb_PrimaryGroupList1
        '
        Me.Cb_PrimaryGroupList1.Visible = False
        Me.Cb_PrimaryGroupList1.Location = New System.Drawing.Point(140, 68)
        Me.Cb_PrimaryGroupList1.Name = "Cb_PrimaryGroupList1"
        Me.Cb_PrimaryGroupList1.Size = New System.Drawing.Size(250, 21)
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(10, 92)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(200, 15)
        Me.Label22.Text = ""
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Rb_Group1)
        Me.GroupBox5.Controls.Add(Me.Rb_Ledger1)
        Me.GroupBox5.Controls.Add(Me.Rb_Mon_Contains)
        Me.GroupBox5.Location = New System.Drawing.Point(420, 70)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(430, 50)
        Me.GroupBox5.Text = "Select By"
        '
        'Rb_Group1
        '
        Me.Rb_Group1.AutoSize = True
        Me.Rb_Group1.Location = New System.Drawing.Point(15, 20)
        Me.Rb_Group1.Name = "Rb_Group1"
        Me.Rb_Group1.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Group1.Text = "Group"
        '
        'Rb_Ledger1
        '
        Me.Rb_Ledger1.AutoSize = True
        Me.Rb_Ledger1.Location = New System.Drawing.Point(120, 20)
        Me.Rb_Ledger1.Name = "Rb_Ledger1"
        Me.Rb_Ledger1.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Ledger1.Text = "Ledger"
        '
        'Rb_Mon_Contains
        '
        Me.Rb_Mon_Contains.AutoSize = True
        Me.Rb_Mon_Contains.Location = New System.Drawing.Point(225, 20)
        Me.Rb_Mon_Contains.Name = "Rb_Mon_Contains"
        Me.Rb_Mon_Contains.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Mon_Contains.Text = "Containing"
        '
        'Grp_Grouped1
        '
        Me.Grp_Grouped1.Controls.Add(Me.Cbo_LoadGroup1)
        Me.Grp_Grouped1.Controls.Add(Me.Chk_GrpSelectAll1)
        Me.Grp_Grouped1.Controls.Add(Me.Chk_Grpledger1)
        Me.Grp_Grouped1.Controls.Add(Me.Btn_Mon_Par_Clear)
        Me.Grp_Grouped1.Visible = False
        Me.Grp_Grouped1.Location = New System.Drawing.Point(420, 125)
        Me.Grp_Grouped1.Name = "Grp_Grouped1"
        Me.Grp_Grouped1.Size = New System.Drawing.Size(430, 250)
        Me.Grp_Grouped1.Text = "Group"
        '
        'Cbo_LoadGroup1
        '
        Me.Cbo_LoadGroup1.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_LoadGroup1.Name = "Cbo_LoadGroup1"
        Me.Cbo_LoadGroup1.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_GrpSelectAll1
        '
        Me.Chk_GrpSelectAll1.AutoSize = True
        Me.Chk_GrpSelectAll1.Location = New System.Drawing.Point(10, 46)
        Me.Chk_GrpSelectAll1.Name = "Chk_GrpSelectAll1"
        Me.Chk_GrpSelectAll1.Size = New System.Drawing.Size(100, 20)
        Me.Chk_GrpSelectAll1.Text = "Select All"
        '
        'Chk_Grpledger1
        '
        Me.Chk_Grpledger1.CheckOnClick = True
        Me.Chk_Grpledger1.Location = New System.Drawing.Point(10, 68)
        Me.Chk_Grpledger1.Name = "Chk_Grpledger1"
        Me.Chk_Grpledger1.Size = New System.Drawing.Size(410, 174)
        '
        'Btn_Mon_Par_Clear
        '
        Me.Btn_Mon_Par_Clear.Location = New System.Drawing.Point(330, 44)
        Me.Btn_Mon_Par_Clear.Name = "Btn_Mon_Par_Clear"
        Me.Btn_Mon_Par_Clear.Size = New System.Drawing.Size(90, 24)
        Me.Btn_Mon_Par_Clear.Text = "Clear"
        '
        'Grp_Equal1
        '
        Me.Grp_Equal1.Controls.Add(Me.Cbo_LedgerName1)
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectAll1)
        Me.Grp_Equal1.Controls.Add(Me.Chk_SelectLedger1)
        Me.Grp_Equal1.Visible = False
        Me.Grp_Equal1.Location = New System.Drawing.Point(420, 125)
        Me.Grp_Equal1.Name = "Grp_Equal1"
        Me.Grp_Equal1.Size = New System.Drawing.Size(430, 250)
        Me.Grp_Equal1.Text = "Ledger"
        '
        'Cbo_LedgerName1
        '
        Me.Cbo_LedgerName1.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_LedgerName1.Name = "Cbo_LedgerName1"
        Me.Cbo_LedgerName1.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_SelectAll1
        '
        Me.Chk_SelectAll1.AutoSize = True
        Me.Chk_SelectAll1.Location = New System.Drawing.Point(10, 46)
        Me.Chk_SelectAll1.Name = "Chk_SelectAll1"
        Me.Chk_SelectAll1.Size = New System.Drawing.Size(100, 20)
        Me.Chk_SelectAll1.Text = "Select All"
        '
        'Chk_SelectLedger1
        '
        Me.Chk_SelectLedger1.CheckOnClick = True
        Me.Chk_SelectLedger1.Location = New System.Drawing.Point(10, 68)
        Me.Chk_SelectLedger1.Name = "Chk_SelectLedger1"
        Me.Chk_SelectLedger1.Size = New System.Drawing.Size(410, 174)
        '
        'Grp_Mon_Contains
        '
        Me.Grp_Mon_Contains.Controls.Add(Me.Txt_Mon_Contains)
        Me.Grp_Mon_Contains.Controls.Add(Me.Btn_ShowLedger)
        Me.Grp_Mon_Contains.Controls.Add(Me.Chk_MCon_SelectAll)
        Me.Grp_Mon_Contains.Controls.Add(Me.Chlb_Conledger1)
        Me.Grp_Mon_Contains.Visible = False
        Me.Grp_Mon_Contains.Location = New System.Drawing.Point(420, 125)
        Me.Grp_Mon_Contains.Name = "Grp_Mon_Contains"
        Me.Grp_Mon_Contains.Size = New System.Drawing.Size(430, 250)
        Me.Grp_Mon_Contains.Text = "Containing"
        '
        'Txt_Mon_Contains
        '
        Me.Txt_Mon_Contains.Location = New System.Drawing.Point(10, 20)
        Me.Txt_Mon_Contains.Name = "Txt_Mon_Contains"
        Me.Txt_Mon_Contains.Size = New System.Drawing.Size(320, 22)
        '
        'Btn_ShowLedger
        '
        Me.Btn_ShowLedger.Location = New System.Drawing.Point(335, 18)
        Me.Btn_ShowLedger.Name = "Btn_ShowLedger"
        Me.Btn_ShowLedger.Size = New System.Drawing.Size(85, 26)
        Me.Btn_ShowLedger.Text = "Show"
        '
        'Chk_MCon_SelectAll
        '
        Me.Chk_MCon_SelectAll.AutoSize = True
        Me.Chk_MCon_SelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_MCon_SelectAll.Name = "Chk_MCon_SelectAll"
        Me.Chk_MCon_SelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_MCon_SelectAll.Text = "Select All"
        '
        'Chlb_Conledger1
        '
        Me.Chlb_Conledger1.CheckOnClick = True
        Me.Chlb_Conledger1.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_Conledger1.Name = "Chlb_Conledger1"
        Me.Chlb_Conledger1.Size = New System.Drawing.Size(410, 174)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 190)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 17)
        Me.Label9.Text = "Options :"
        '
        'Chk_PartyLedgerName2
        '
        Me.Chk_PartyLedgerName2.AutoSize = True
        Me.Chk_PartyLedgerName2.Location = New System.Drawing.Point(10, 212)
        Me.Chk_PartyLedgerName2.Name = "Chk_PartyLedgerName2"
        Me.Chk_PartyLedgerName2.Size = New System.Drawing.Size(135, 20)
        Me.Chk_PartyLedgerName2.Text = "Party Name"
        '
        'Chk_Narration2
        '
        Me.Chk_Narration2.AutoSize = True
        Me.Chk_Narration2.Location = New System.Drawing.Point(150, 212)
        Me.Chk_Narration2.Name = "Chk_Narration2"
        Me.Chk_Narration2.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Narration2.Text = "Narration"
        '
        'Chk_OrderNo2
        '
        Me.Chk_OrderNo2.AutoSize = True
        Me.Chk_OrderNo2.Location = New System.Drawing.Point(290, 212)
        Me.Chk_OrderNo2.Name = "Chk_OrderNo2"
        Me.Chk_OrderNo2.Size = New System.Drawing.Size(135, 20)
        Me.Chk_OrderNo2.Text = "Order No / Date"
        '
        'Chk_Trans_Parent2
        '
        Me.Chk_Trans_Parent2.AutoSize = True
        Me.Chk_Trans_Parent2.Location = New System.Drawing.Point(10, 236)
        Me.Chk_Trans_Parent2.Name = "Chk_Trans_Parent2"
        Me.Chk_Trans_Parent2.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trans_Parent2.Text = "Parent"
        '
        'Chk_Trans_PriGrp2
        '
        Me.Chk_Trans_PriGrp2.AutoSize = True
        Me.Chk_Trans_PriGrp2.Location = New System.Drawing.Point(150, 236)
        Me.Chk_Trans_PriGrp2.Name = "Chk_Trans_PriGrp2"
        Me.Chk_Trans_PriGrp2.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trans_PriGrp2.Text = "Primary Group"
        '
        'Chk_Trendlines2
        '
        Me.Chk_Trendlines2.AutoSize = True
        Me.Chk_Trendlines2.Location = New System.Drawing.Point(290, 236)
        Me.Chk_Trendlines2.Name = "Chk_Trendlines2"
        Me.Chk_Trendlines2.Size = New System.Drawing.Size(135, 20)
        Me.Chk_Trendlines2.Text = "Trendlines"
        '
        'Rb_Details2
        '
        Me.Rb_Details2.AutoSize = True
        Me.Rb_Details2.Checked = True
        Me.Rb_Details2.Location = New System.Drawing.Point(440, 212)
        Me.Rb_Details2.Name = "Rb_Details2"
        Me.Rb_Details2.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Details2.Text = "Details"
        '
        'DGV_Display2
        '
        Me.DGV_Display2.AllowUserToAddRows = False
        Me.DGV_Display2.AllowUserToDeleteRows = False
        Me.DGV_Display2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn34})
        Me.DGV_Display2.Visible = False
        Me.DGV_Display2.Location = New System.Drawing.Point(800, 5)
        Me.DGV_Display2.Name = "DGV_Display2"
        Me.DGV_Display2.Size = New System.Drawing.Size(32, 19)
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Rb_Inv_ActiveFinYr_New)
        Me.GroupBox19.Controls.Add(Me.Rb_Inv_CustomYr_New)
        Me.GroupBox19.Controls.Add(Me.Grp_CustomYr_New)
        Me.GroupBox19.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(400, 105)
        Me.GroupBox19.Text = "Period"
        '
        'Rb_Inv_ActiveFinYr_New
        '
        Me.Rb_Inv_ActiveFinYr_New.AutoSize = True
        Me.Rb_Inv_ActiveFinYr_New.Checked = True
        Me.Rb_Inv_ActiveFinYr_New.Location = New System.Drawing.Point(15, 22)
        Me.Rb_Inv_ActiveFinYr_New.Name = "Rb_Inv_ActiveFinYr_New"
        Me.Rb_Inv_ActiveFinYr_New.Size = New System.Drawing.Size(170, 20)
        Me.Rb_Inv_ActiveFinYr_New.Text = "Active Financial Year"
        '
        'Rb_Inv_CustomYr_New
        '
        Me.Rb_Inv_CustomYr_New.AutoSize = True
        Me.Rb_Inv_CustomYr_New.Location = New System.Drawing.Point(200, 22)
        Me.Rb_Inv_CustomYr_New.Name = "Rb_Inv_CustomYr_New"
        Me.Rb_Inv_CustomYr_New.Size = New System.Drawing.Size(150, 20)
        Me.Rb_Inv_CustomYr_New.Text = "Custom Period"
        '
        'Grp_CustomYr_New
        '
        Me.Grp_CustomYr_New.Controls.Add(Me.Label15)
        Me.Grp_CustomYr_New.Controls.Add(Me.Dtp_StartDate_Inv_New)
        Me.Grp_CustomYr_New.Controls.Add(Me.Label12)
        Me.Grp_CustomYr_New.Controls.Add(Me.Dtp_EndDate_Inv_New)
        Me.Grp_CustomYr_New.Visible = False
        Me.Grp_CustomYr_New.Location = New System.Drawing.Point(10, 45)
        Me.Grp_CustomYr_New.Name = "Grp_CustomYr_New"
        Me.Grp_CustomYr_New.Size = New System.Drawing.Size(380, 52)
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 22)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 17)
        Me.Label15.Text = "From"
        '
        'Dtp_StartDate_Inv_New
        '
        Me.Dtp_StartDate_Inv_New.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_StartDate_Inv_New.Location = New System.Drawing.Point(55, 18)
        Me.Dtp_StartDate_Inv_New.Name = "Dtp_StartDate_Inv_New"
        Me.Dtp_StartDate_Inv_New.Size = New System.Drawing.Size(130, 22)
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(195, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 17)
        Me.Label12.Text = "To"
        '
        'Dtp_EndDate_Inv_New
        '
        Me.Dtp_EndDate_Inv_New.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_EndDate_Inv_New.Location = New System.Drawing.Point(230, 18)
        Me.Dtp_EndDate_Inv_New.Name = "Dtp_EndDate_Inv_New"
        Me.Dtp_EndDate_Inv_New.Size = New System.Drawing.Size(130, 22)
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 125)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 17)
        Me.Label16.Text = "Options :"
        '
        'Rb_Inv_Details_New
        '
        Me.Rb_Inv_Details_New.AutoSize = True
        Me.Rb_Inv_Details_New.Checked = True
        Me.Rb_Inv_Details_New.Location = New System.Drawing.Point(10, 147)
        Me.Rb_Inv_Details_New.Name = "Rb_Inv_Details_New"
        Me.Rb_Inv_Details_New.Size = New System.Drawing.Size(100, 20)
        Me.Rb_Inv_Details_New.Text = "Details"
        '
        'Chk_Ledgerwise_New
        '
        Me.Chk_Ledgerwise_New.AutoSize = True
        Me.Chk_Ledgerwise_New.Location = New System.Drawing.Point(120, 147)
        Me.Chk_Ledgerwise_New.Name = "Chk_Ledgerwise_New"
        Me.Chk_Ledgerwise_New.Size = New System.Drawing.Size(260, 20)
        Me.Chk_Ledgerwise_New.Text = "Separate sheet for each Stock Item"
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Category_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Group_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Parent_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_Contains_New)
        Me.GroupBox20.Controls.Add(Me.Rb_Inv_StockItem_New)
        Me.GroupBox20.Location = New System.Drawing.Point(420, 10)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(430, 75)
        Me.GroupBox20.Text = "Select By"
        '
        'Rb_Inv_Category_New
        '
        Me.Rb_Inv_Category_New.AutoSize = True
        Me.Rb_Inv_Category_New.Location = New System.Drawing.Point(15, 20)
        Me.Rb_Inv_Category_New.Name = "Rb_Inv_Category_New"
        Me.Rb_Inv_Category_New.Size = New System.Drawing.Size(125, 20)
        Me.Rb_Inv_Category_New.Text = "Category"
        '
        'Rb_Inv_Group_New
        '
        Me.Rb_Inv_Group_New.AutoSize = True
        Me.Rb_Inv_Group_New.Location = New System.Drawing.Point(150, 20)
        Me.Rb_Inv_Group_New.Name = "Rb_Inv_Group_New"
        Me.Rb_Inv_Group_New.Size = New System.Drawing.Size(125, 20)
        Me.Rb_Inv_Group_New.Text = "Group"
        '
        'Rb_Inv_Parent_New
        '
        Me.Rb_Inv_Parent_New.AutoSize = True
        Me.Rb_Inv_Parent_New.Location = New System.Drawing.Point(285, 20)
        Me.Rb_Inv_Parent_New.Name = "Rb_Inv_Parent_New"
        Me.Rb_Inv_Parent_New.Size = New System.Drawing.Size(125, 20)
        Me.Rb_Inv_Parent_New.Text = "Parent"
        '
        'Rb_Inv_Contains_New
        '
        Me.Rb_Inv_Contains_New.AutoSize = True
        Me.Rb_Inv_Contains_New.Location = New System.Drawing.Point(15, 45)
        Me.Rb_Inv_Contains_New.Name = "Rb_Inv_Contains_New"
        Me.Rb_Inv_Contains_New.Size = New System.Drawing.Size(125, 20)
        Me.Rb_Inv_Contains_New.Text = "Containing"
        '
        'Rb_Inv_StockItem_New
        '
        Me.Rb_Inv_StockItem_New.AutoSize = True
        Me.Rb_Inv_StockItem_New.Location = New System.Drawing.Point(150, 45)
        Me.Rb_Inv_StockItem_New.Name = "Rb_Inv_StockItem_New"
        Me.Rb_Inv_StockItem_New.Size = New System.Drawing.Size(125, 20)
        Me.Rb_Inv_StockItem_New.Text = "Stock Item"
        '
        'Grp_inv_Category_New
        '
        Me.Grp_inv_Category_New.Controls.Add(Me.Cbo_Inv_Category_New)
        Me.Grp_inv_Category_New.Controls.Add(Me.Chk_Inv_CategorySelectAll_New)
        Me.Grp_inv_Category_New.Controls.Add(Me.Chlb_Inv_Category_New)
        Me.Grp_inv_Category_New.Visible = False
        Me.Grp_inv_Category_New.Location = New System.Drawing.Point(420, 90)
        Me.Grp_inv_Category_New.Name = "Grp_inv_Category_New"
        Me.Grp_inv_Category_New.Size = New System.Drawing.Size(430, 400)
        Me.Grp_inv_Category_New.Text = "Category"
        '
        'Cbo_Inv_Category_New
        '
        Me.Cbo_Inv_Category_New.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_Inv_Category_New.Name = "Cbo_Inv_Category_New"
        Me.Cbo_Inv_Category_New.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_Inv_CategorySelectAll_New
        '
        Me.Chk_Inv_CategorySelectAll_New.AutoSize = True
        Me.Chk_Inv_CategorySelectAll_New.Location = New System.Drawing.Point(10, 46)
        Me.Chk_Inv_CategorySelectAll_New.Name = "Chk_Inv_CategorySelectAll_New"
        Me.Chk_Inv_CategorySelectAll_New.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Inv_CategorySelectAll_New.Text = "Select All"
        '
        'Chlb_Inv_Category_New
        '
        Me.Chlb_Inv_Category_New.CheckOnClick = True
        Me.Chlb_Inv_Category_New.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_Inv_Category_New.Name = "Chlb_Inv_Category_New"
        Me.Chlb_Inv_Category_New.Size = New System.Drawing.Size(410, 324)
        '
        'Grp_Inv_Group_New
        '
        Me.Grp_Inv_Group_New.Controls.Add(Me.Cbo_Inv_Group_New)
        Me.Grp_Inv_Group_New.Controls.Add(Me.Chk_Inv_GroupSelectAll_New)
        Me.Grp_Inv_Group_New.Controls.Add(Me.Chlb_Inv_Groups_New)
        Me.Grp_Inv_Group_New.Visible = False
        Me.Grp_Inv_Group_New.Location = New System.Drawing.Point(420, 90)
        Me.Grp_Inv_Group_New.Name = "Grp_Inv_Group_New"
        Me.Grp_Inv_Group_New.Size = New System.Drawing.Size(430, 400)
        Me.Grp_Inv_Group_New.Text = "Group"
        '
        'Cbo_Inv_Group_New
        '
        Me.Cbo_Inv_Group_New.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_Inv_Group_New.Name = "Cbo_Inv_Group_New"
        Me.Cbo_Inv_Group_New.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_Inv_GroupSelectAll_New
        '
        Me.Chk_Inv_GroupSelectAll_New.AutoSize = True
        Me.Chk_Inv_GroupSelectAll_New.Location = New System.Drawing.Point(10, 46)
        Me.Chk_Inv_GroupSelectAll_New.Name = "Chk_Inv_GroupSelectAll_New"
        Me.Chk_Inv_GroupSelectAll_New.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Inv_GroupSelectAll_New.Text = "Select All"
        '
        'Chlb_Inv_Groups_New
        '
        Me.Chlb_Inv_Groups_New.CheckOnClick = True
        Me.Chlb_Inv_Groups_New.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_Inv_Groups_New.Name = "Chlb_Inv_Groups_New"
        Me.Chlb_Inv_Groups_New.Size = New System.Drawing.Size(410, 324)
        '
        'Grp_Inv_Parent_New
        '
        Me.Grp_Inv_Parent_New.Controls.Add(Me.Chk_Inv_ParentSelectAll_New)
        Me.Grp_Inv_Parent_New.Controls.Add(Me.Chlb_Inv_Parent_New)
        Me.Grp_Inv_Parent_New.Visible = False
        Me.Grp_Inv_Parent_New.Location = New System.Drawing.Point(420, 90)
        Me.Grp_Inv_Parent_New.Name = "Grp_Inv_Parent_New"
        Me.Grp_Inv_Parent_New.Size = New System.Drawing.Size(430, 400)
        Me.Grp_Inv_Parent_New.Text = "Parent"
        '
        'Chk_Inv_ParentSelectAll_New
        '
        Me.Chk_Inv_ParentSelectAll_New.AutoSize = True
        Me.Chk_Inv_ParentSelectAll_New.Location = New System.Drawing.Point(10, 20)
        Me.Chk_Inv_ParentSelectAll_New.Name = "Chk_Inv_ParentSelectAll_New"
        Me.Chk_Inv_ParentSelectAll_New.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Inv_ParentSelectAll_New.Text = "Select All"
        '
        'Chlb_Inv_Parent_New
        '
        Me.Chlb_Inv_Parent_New.CheckOnClick = True
        Me.Chlb_Inv_Parent_New.Location = New System.Drawing.Point(10, 42)
        Me.Chlb_Inv_Parent_New.Name = "Chlb_Inv_Parent_New"
        Me.Chlb_Inv_Parent_New.Size = New System.Drawing.Size(410, 350)
        '
        'Grp_Inv_Contains_New
        '
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Txt_Inv_Contains_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Btn_Inv_Show_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Chk_Inv_ContainsSelectAll_New)
        Me.Grp_Inv_Contains_New.Controls.Add(Me.Chlb_Inv_Contains_New)
        Me.Grp_Inv_Contains_New.Visible = False
        Me.Grp_Inv_Contains_New.Location = New System.Drawing.Point(420, 90)
        Me.Grp_Inv_Contains_New.Name = "Grp_Inv_Contains_New"
        Me.Grp_Inv_Contains_New.Size = New System.Drawing.Size(430, 400)
        Me.Grp_Inv_Contains_New.Text = "Containing"
        '
        'Txt_Inv_Contains_New
        '
        Me.Txt_Inv_Contains_New.Location = New System.Drawing.Point(10, 20)
        Me.Txt_Inv_Contains_New.Name = "Txt_Inv_Contains_New"
        Me.Txt_Inv_Contains_New.Size = New System.Drawing.Size(320, 22)
        '
        'Btn_Inv_Show_New
        '
        Me.Btn_Inv_Show_New.Location = New System.Drawing.Point(335, 18)
        Me.Btn_Inv_Show_New.Name = "Btn_Inv_Show_New"
        Me.Btn_Inv_Show_New.Size = New System.Drawing.Size(85, 26)
        Me.Btn_Inv_Show_New.Text = "Show"
        '
        'Chk_Inv_ContainsSelectAll_New
        '
        Me.Chk_Inv_ContainsSelectAll_New.AutoSize = True
        Me.Chk_Inv_ContainsSelectAll_New.Location = New System.Drawing.Point(10, 46)
        Me.Chk_Inv_ContainsSelectAll_New.Name = "Chk_Inv_ContainsSelectAll_New"
        Me.Chk_Inv_ContainsSelectAll_New.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Inv_ContainsSelectAll_New.Text = "Select All"
        '
        'Chlb_Inv_Contains_New
        '
        Me.Chlb_Inv_Contains_New.CheckOnClick = True
        Me.Chlb_Inv_Contains_New.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_Inv_Contains_New.Name = "Chlb_Inv_Contains_New"
        Me.Chlb_Inv_Contains_New.Size = New System.Drawing.Size(410, 324)
        '
        'Grp_Inv_StockItem_New
        '
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Cbo_Inv_StockItem_New)
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Chk_Inv_StockItemSelectAll_New)
        Me.Grp_Inv_StockItem_New.Controls.Add(Me.Chlb_inv_StockItem_New)
        Me.Grp_Inv_StockItem_New.Visible = False
        Me.Grp_Inv_StockItem_New.Location = New System.Drawing.Point(420, 90)
        Me.Grp_Inv_StockItem_New.Name = "Grp_Inv_StockItem_New"
        Me.Grp_Inv_StockItem_New.Size = New System.Drawing.Size(430, 400)
        Me.Grp_Inv_StockItem_New.Text = "Stock Item"
        '
        'Cbo_Inv_StockItem_New
        '
        Me.Cbo_Inv_StockItem_New.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_Inv_StockItem_New.Name = "Cbo_Inv_StockItem_New"
        Me.Cbo_Inv_StockItem_New.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_Inv_StockItemSelectAll_New
        '
        Me.Chk_Inv_StockItemSelectAll_New.AutoSize = True
        Me.Chk_Inv_StockItemSelectAll_New.Location = New System.Drawing.Point(10, 46)
        Me.Chk_Inv_StockItemSelectAll_New.Name = "Chk_Inv_StockItemSelectAll_New"
        Me.Chk_Inv_StockItemSelectAll_New.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Inv_StockItemSelectAll_New.Text = "Select All"
        '
        'Chlb_inv_StockItem_New
        '
        Me.Chlb_inv_StockItem_New.CheckOnClick = True
        Me.Chlb_inv_StockItem_New.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_inv_StockItem_New.Name = "Chlb_inv_StockItem_New"
        Me.Chlb_inv_StockItem_New.Size = New System.Drawing.Size(410, 324)
        '
        'DGV_DisplayInvTransactions
        '
        Me.DGV_DisplayInvTransactions.AllowUserToAddRows = False
        Me.DGV_DisplayInvTransactions.AllowUserToDeleteRows = False
        Me.DGV_DisplayInvTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.Column23, Me.DataGridViewTextBoxColumn63, Me.DataGridViewTextBoxColumn64, Me.DataGridViewTextBoxColumn70, Me.DataGridViewTextBoxColumn66, Me.DataGridViewTextBoxColumn67, Me.Column16})
        Me.DGV_DisplayInvTransactions.Visible = False
        Me.DGV_DisplayInvTransactions.Location = New System.Drawing.Point(800, 5)
        Me.DGV_DisplayInvTransactions.Name = "DGV_DisplayInvTransactions"
        Me.DGV_DisplayInvTransactions.Size = New System.Drawing.Size(32, 19)
        '
        'Dgv_StockSummary
        '
        Me.Dgv_StockSummary.AllowUserToAddRows = False
        Me.Dgv_StockSummary.AllowUserToDeleteRows = False
        Me.Dgv_StockSummary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column17, Me.Column18, Me.Column19, Me.Column20, Me.Column21})
        Me.Dgv_StockSummary.Visible = False
        Me.Dgv_StockSummary.Location = New System.Drawing.Point(760, 5)
        Me.Dgv_StockSummary.Name = "Dgv_StockSummary"
        Me.Dgv_StockSummary.Size = New System.Drawing.Size(32, 19)
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Rb_EM_ActiveYr)
        Me.GroupBox16.Controls.Add(Me.Rb_EM_CustomYr)
        Me.GroupBox16.Controls.Add(Me.Grp_EM_Period)
        Me.GroupBox16.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(400, 105)
        Me.GroupBox16.Text = "Period"
        '
        'Rb_EM_ActiveYr
        '
        Me.Rb_EM_ActiveYr.AutoSize = True
        Me.Rb_EM_ActiveYr.Checked = True
        Me.Rb_EM_ActiveYr.Location = New System.Drawing.Point(15, 22)
        Me.Rb_EM_ActiveYr.Name = "Rb_EM_ActiveYr"
        Me.Rb_EM_ActiveYr.Size = New System.Drawing.Size(170, 20)
        Me.Rb_EM_ActiveYr.Text = "Active Financial Year"
        '
        'Rb_EM_CustomYr
        '
        Me.Rb_EM_CustomYr.AutoSize = True
        Me.Rb_EM_CustomYr.Location = New System.Drawing.Point(200, 22)
        Me.Rb_EM_CustomYr.Name = "Rb_EM_CustomYr"
        Me.Rb_EM_CustomYr.Size = New System.Drawing.Size(150, 20)
        Me.Rb_EM_CustomYr.Text = "Custom Period"
        '
        'Grp_EM_Period
        '
        Me.Grp_EM_Period.Controls.Add(Me.Label14)
        Me.Grp_EM_Period.Controls.Add(Me.DTP_EM_StartingYr)
        Me.Grp_EM_Period.Controls.Add(Me.Label13)
        Me.Grp_EM_Period.Controls.Add(Me.DTP_EM_EndingYr)
        Me.Grp_EM_Period.Visible = False
        Me.Grp_EM_Period.Location = New System.Drawing.Point(10, 45)
        Me.Grp_EM_Period.Name = "Grp_EM_Period"
        Me.Grp_EM_Period.Size = New System.Drawing.Size(380, 52)
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 17)
        Me.Label14.Text = "From"
        '
        'DTP_EM_StartingYr
        '
        Me.DTP_EM_StartingYr.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTP_EM_StartingYr.Location = New System.Drawing.Point(55, 18)
        Me.DTP_EM_StartingYr.Name = "DTP_EM_StartingYr"
        Me.DTP_EM_StartingYr.Size = New System.Drawing.Size(130, 22)
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(195, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 17)
        Me.Label13.Text = "To"
        '
        'DTP_EM_EndingYr
        '
        Me.DTP_EM_EndingYr.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTP_EM_EndingYr.Location = New System.Drawing.Point(230, 18)
        Me.DTP_EM_EndingYr.Name = "DTP_EM_EndingYr"
        Me.DTP_EM_EndingYr.Size = New System.Drawing.Size(130, 22)
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(10, 122)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(120, 17)
        Me.Label34.Text = "Options :"
        '
        'Chk_Inwards
        '
        Me.Chk_Inwards.AutoSize = True
        Me.Chk_Inwards.Checked = True
        Me.Chk_Inwards.Location = New System.Drawing.Point(10, 144)
        Me.Chk_Inwards.Name = "Chk_Inwards"
        Me.Chk_Inwards.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Inwards.Text = "Inwards"
        '
        'Chk_Outwards
        '
        Me.Chk_Outwards.AutoSize = True
        Me.Chk_Outwards.Checked = True
        Me.Chk_Outwards.Location = New System.Drawing.Point(120, 144)
        Me.Chk_Outwards.Name = "Chk_Outwards"
        Me.Chk_Outwards.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Outwards.Text = "Outwards"
        '
        'Chk_EM_SepLedger
        '
        Me.Chk_EM_SepLedger.AutoSize = True
        Me.Chk_EM_SepLedger.Location = New System.Drawing.Point(230, 144)
        Me.Chk_EM_SepLedger.Name = "Chk_EM_SepLedger"
        Me.Chk_EM_SepLedger.Size = New System.Drawing.Size(170, 20)
        Me.Chk_EM_SepLedger.Text = "Combine into one sheet"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(10, 172)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(200, 17)
        Me.Label35.Text = "Columnar :"
        '
        'Rb_MonthlyColumnarCBQty
        '
        Me.Rb_MonthlyColumnarCBQty.AutoSize = True
        Me.Rb_MonthlyColumnarCBQty.Location = New System.Drawing.Point(10, 194)
        Me.Rb_MonthlyColumnarCBQty.Name = "Rb_MonthlyColumnarCBQty"
        Me.Rb_MonthlyColumnarCBQty.Size = New System.Drawing.Size(190, 20)
        Me.Rb_MonthlyColumnarCBQty.Text = "Closing Quantity"
        '
        'Rb_MonthlyColumnarCBValue
        '
        Me.Rb_MonthlyColumnarCBValue.AutoSize = True
        Me.Rb_MonthlyColumnarCBValue.Location = New System.Drawing.Point(210, 194)
        Me.Rb_MonthlyColumnarCBValue.Name = "Rb_MonthlyColumnarCBValue"
        Me.Rb_MonthlyColumnarCBValue.Size = New System.Drawing.Size(190, 20)
        Me.Rb_MonthlyColumnarCBValue.Text = "Closing Value"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(10, 222)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(200, 17)
        Me.Label38.Text = "Add :"
        '
        'Chk_AddSparkline_CBQty
        '
        Me.Chk_AddSparkline_CBQty.AutoSize = True
        Me.Chk_AddSparkline_CBQty.Enabled = False
        Me.Chk_AddSparkline_CBQty.Location = New System.Drawing.Point(10, 244)
        Me.Chk_AddSparkline_CBQty.Name = "Chk_AddSparkline_CBQty"
        Me.Chk_AddSparkline_CBQty.Size = New System.Drawing.Size(190, 20)
        Me.Chk_AddSparkline_CBQty.Text = "Sparklines (Quantity)"
        '
        'Chk_AddSparkline_CBValue
        '
        Me.Chk_AddSparkline_CBValue.AutoSize = True
        Me.Chk_AddSparkline_CBValue.Enabled = False
        Me.Chk_AddSparkline_CBValue.Location = New System.Drawing.Point(210, 244)
        Me.Chk_AddSparkline_CBValue.Name = "Chk_AddSparkline_CBValue"
        Me.Chk_AddSparkline_CBValue.Size = New System.Drawing.Size(190, 20)
        Me.Chk_AddSparkline_CBValue.Text = "Sparklines (Value)"
        '
        'Chk_Chart4NettTrans
        '
        Me.Chk_Chart4NettTrans.AutoSize = True
        Me.Chk_Chart4NettTrans.Enabled = False
        Me.Chk_Chart4NettTrans.Location = New System.Drawing.Point(10, 268)
        Me.Chk_Chart4NettTrans.Name = "Chk_Chart4NettTrans"
        Me.Chk_Chart4NettTrans.Size = New System.Drawing.Size(190, 20)
        Me.Chk_Chart4NettTrans.Text = "Chart (Quantity)"
        '
        'Chk_Chart4PercTrans
        '
        Me.Chk_Chart4PercTrans.AutoSize = True
        Me.Chk_Chart4PercTrans.Enabled = False
        Me.Chk_Chart4PercTrans.Location = New System.Drawing.Point(210, 268)
        Me.Chk_Chart4PercTrans.Name = "Chk_Chart4PercTrans"
        Me.Chk_Chart4PercTrans.Size = New System.Drawing.Size(190, 20)
        Me.Chk_Chart4PercTrans.Text = "Chart (Value)"
        '
        'Grp_Sparklines
        '
        Me.Grp_Sparklines.Controls.Add(Me.Chk_Monthly_Lines)
        Me.Grp_Sparklines.Controls.Add(Me.Chk_Monthly_Columns)
        Me.Grp_Sparklines.Controls.Add(Me.Chk_Monthly_WinLoss)
        Me.Grp_Sparklines.Visible = False
        Me.Grp_Sparklines.Location = New System.Drawing.Point(10, 295)
        Me.Grp_Sparklines.Name = "Grp_Sparklines"
        Me.Grp_Sparklines.Size = New System.Drawing.Size(400, 50)
        Me.Grp_Sparklines.Text = "Sparklines"
        '
        'Chk_Monthly_Lines
        '
        Me.Chk_Monthly_Lines.AutoSize = True
        Me.Chk_Monthly_Lines.Location = New System.Drawing.Point(15, 20)
        Me.Chk_Monthly_Lines.Name = "Chk_Monthly_Lines"
        Me.Chk_Monthly_Lines.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Monthly_Lines.Text = "Lines"
        '
        'Chk_Monthly_Columns
        '
        Me.Chk_Monthly_Columns.AutoSize = True
        Me.Chk_Monthly_Columns.Location = New System.Drawing.Point(135, 20)
        Me.Chk_Monthly_Columns.Name = "Chk_Monthly_Columns"
        Me.Chk_Monthly_Columns.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Monthly_Columns.Text = "Columns"
        '
        'Chk_Monthly_WinLoss
        '
        Me.Chk_Monthly_WinLoss.AutoSize = True
        Me.Chk_Monthly_WinLoss.Location = New System.Drawing.Point(255, 20)
        Me.Chk_Monthly_WinLoss.Name = "Chk_Monthly_WinLoss"
        Me.Chk_Monthly_WinLoss.Size = New System.Drawing.Size(100, 20)
        Me.Chk_Monthly_WinLoss.Text = "Win/Loss"
        '
        'Grp_Charts
        '
        Me.Grp_Charts.Controls.Add(Me.Chk_ChartSelectAll)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Bar)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_ColumnCluster)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Line)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Pie)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Radar)
        Me.Grp_Charts.Controls.Add(Me.Chk_Monthly_Statistics)
        Me.Grp_Charts.Visible = False
        Me.Grp_Charts.Location = New System.Drawing.Point(10, 350)
        Me.Grp_Charts.Name = "Grp_Charts"
        Me.Grp_Charts.Size = New System.Drawing.Size(400, 100)
        Me.Grp_Charts.Text = "Charts"
        '
        'Chk_ChartSelectAll
        '
        Me.Chk_ChartSelectAll.AutoSize = True
        Me.Chk_ChartSelectAll.Location = New System.Drawing.Point(15, 20)
        Me.Chk_ChartSelectAll.Name = "Chk_ChartSelectAll"
        Me.Chk_ChartSelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_ChartSelectAll.Text = "Select All"
        '
        'Chk_Monthly_Bar
        '
        Me.Chk_Monthly_Bar.AutoSize = True
        Me.Chk_Monthly_Bar.Location = New System.Drawing.Point(15, 45)
        Me.Chk_Monthly_Bar.Name = "Chk_Monthly_Bar"
        Me.Chk_Monthly_Bar.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Monthly_Bar.Text = "Bar"
        '
        'Chk_Monthly_ColumnCluster
        '
        Me.Chk_Monthly_ColumnCluster.AutoSize = True
        Me.Chk_Monthly_ColumnCluster.Location = New System.Drawing.Point(140, 45)
        Me.Chk_Monthly_ColumnCluster.Name = "Chk_Monthly_ColumnCluster"
        Me.Chk_Monthly_ColumnCluster.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Monthly_ColumnCluster.Text = "Column"
        '
        'Chk_Monthly_Line
        '
        Me.Chk_Monthly_Line.AutoSize = True
        Me.Chk_Monthly_Line.Location = New System.Drawing.Point(265, 45)
        Me.Chk_Monthly_Line.Name = "Chk_Monthly_Line"
        Me.Chk_Monthly_Line.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Monthly_Line.Text = "Line"
        '
        'Chk_Monthly_Pie
        '
        Me.Chk_Monthly_Pie.AutoSize = True
        Me.Chk_Monthly_Pie.Location = New System.Drawing.Point(15, 70)
        Me.Chk_Monthly_Pie.Name = "Chk_Monthly_Pie"
        Me.Chk_Monthly_Pie.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Monthly_Pie.Text = "Pie"
        '
        'Chk_Monthly_Radar
        '
        Me.Chk_Monthly_Radar.AutoSize = True
        Me.Chk_Monthly_Radar.Location = New System.Drawing.Point(140, 70)
        Me.Chk_Monthly_Radar.Name = "Chk_Monthly_Radar"
        Me.Chk_Monthly_Radar.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Monthly_Radar.Text = "Radar"
        '
        'Chk_Monthly_Statistics
        '
        Me.Chk_Monthly_Statistics.AutoSize = True
        Me.Chk_Monthly_Statistics.Location = New System.Drawing.Point(265, 70)
        Me.Chk_Monthly_Statistics.Name = "Chk_Monthly_Statistics"
        Me.Chk_Monthly_Statistics.Size = New System.Drawing.Size(115, 20)
        Me.Chk_Monthly_Statistics.Text = "Statistics"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Rb_EM_Category)
        Me.GroupBox13.Controls.Add(Me.Rb_EM_Group)
        Me.GroupBox13.Controls.Add(Me.Rb_EM_Parent)
        Me.GroupBox13.Controls.Add(Me.Rb_EM_Contains)
        Me.GroupBox13.Controls.Add(Me.Rb_EM_StockItem)
        Me.GroupBox13.Location = New System.Drawing.Point(420, 10)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(430, 75)
        Me.GroupBox13.Text = "Select By"
        '
        'Rb_EM_Category
        '
        Me.Rb_EM_Category.AutoSize = True
        Me.Rb_EM_Category.Location = New System.Drawing.Point(15, 20)
        Me.Rb_EM_Category.Name = "Rb_EM_Category"
        Me.Rb_EM_Category.Size = New System.Drawing.Size(125, 20)
        Me.Rb_EM_Category.Text = "Category"
        '
        'Rb_EM_Group
        '
        Me.Rb_EM_Group.AutoSize = True
        Me.Rb_EM_Group.Location = New System.Drawing.Point(150, 20)
        Me.Rb_EM_Group.Name = "Rb_EM_Group"
        Me.Rb_EM_Group.Size = New System.Drawing.Size(125, 20)
        Me.Rb_EM_Group.Text = "Group"
        '
        'Rb_EM_Parent
        '
        Me.Rb_EM_Parent.AutoSize = True
        Me.Rb_EM_Parent.Location = New System.Drawing.Point(285, 20)
        Me.Rb_EM_Parent.Name = "Rb_EM_Parent"
        Me.Rb_EM_Parent.Size = New System.Drawing.Size(125, 20)
        Me.Rb_EM_Parent.Text = "Parent"
        '
        'Rb_EM_Contains
        '
        Me.Rb_EM_Contains.AutoSize = True
        Me.Rb_EM_Contains.Location = New System.Drawing.Point(15, 45)
        Me.Rb_EM_Contains.Name = "Rb_EM_Contains"
        Me.Rb_EM_Contains.Size = New System.Drawing.Size(125, 20)
        Me.Rb_EM_Contains.Text = "Containing"
        '
        'Rb_EM_StockItem
        '
        Me.Rb_EM_StockItem.AutoSize = True
        Me.Rb_EM_StockItem.Location = New System.Drawing.Point(150, 45)
        Me.Rb_EM_StockItem.Name = "Rb_EM_StockItem"
        Me.Rb_EM_StockItem.Size = New System.Drawing.Size(125, 20)
        Me.Rb_EM_StockItem.Text = "Stock Item"
        '
        'Grp_EM_Category
        '
        Me.Grp_EM_Category.Controls.Add(Me.Cbo_EM_Category)
        Me.Grp_EM_Category.Controls.Add(Me.Chk_EM_CategorySelectAll)
        Me.Grp_EM_Category.Controls.Add(Me.Chlb_EM_Category)
        Me.Grp_EM_Category.Visible = False
        Me.Grp_EM_Category.Location = New System.Drawing.Point(420, 90)
        Me.Grp_EM_Category.Name = "Grp_EM_Category"
        Me.Grp_EM_Category.Size = New System.Drawing.Size(430, 400)
        Me.Grp_EM_Category.Text = "Category"
        '
        'Cbo_EM_Category
        '
        Me.Cbo_EM_Category.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_EM_Category.Name = "Cbo_EM_Category"
        Me.Cbo_EM_Category.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_EM_CategorySelectAll
        '
        Me.Chk_EM_CategorySelectAll.AutoSize = True
        Me.Chk_EM_CategorySelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_EM_CategorySelectAll.Name = "Chk_EM_CategorySelectAll"
        Me.Chk_EM_CategorySelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_EM_CategorySelectAll.Text = "Select All"
        '
        'Chlb_EM_Category
        '
        Me.Chlb_EM_Category.CheckOnClick = True
        Me.Chlb_EM_Category.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_EM_Category.Name = "Chlb_EM_Category"
        Me.Chlb_EM_Category.Size = New System.Drawing.Size(410, 324)
        '
        'Grp_EM_Group
        '
        Me.Grp_EM_Group.Controls.Add(Me.Cbo_EM_Group)
        Me.Grp_EM_Group.Controls.Add(Me.Chk_EM_GroupSelectAll)
        Me.Grp_EM_Group.Controls.Add(Me.Chlb_EM_Groups)
        Me.Grp_EM_Group.Visible = False
        Me.Grp_EM_Group.Location = New System.Drawing.Point(420, 90)
        Me.Grp_EM_Group.Name = "Grp_EM_Group"
        Me.Grp_EM_Group.Size = New System.Drawing.Size(430, 400)
        Me.Grp_EM_Group.Text = "Group"
        '
        'Cbo_EM_Group
        '
        Me.Cbo_EM_Group.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_EM_Group.Name = "Cbo_EM_Group"
        Me.Cbo_EM_Group.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_EM_GroupSelectAll
        '
        Me.Chk_EM_GroupSelectAll.AutoSize = True
        Me.Chk_EM_GroupSelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_EM_GroupSelectAll.Name = "Chk_EM_GroupSelectAll"
        Me.Chk_EM_GroupSelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_EM_GroupSelectAll.Text = "Select All"
        '
        'Chlb_EM_Groups
        '
        Me.Chlb_EM_Groups.CheckOnClick = True
        Me.Chlb_EM_Groups.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_EM_Groups.Name = "Chlb_EM_Groups"
        Me.Chlb_EM_Groups.Size = New System.Drawing.Size(410, 324)
        '
        'Grp_EM_Parent
        '
        Me.Grp_EM_Parent.Controls.Add(Me.Chk_EM_ParentSelectAll)
        Me.Grp_EM_Parent.Controls.Add(Me.Chlb_EM_Parent)
        Me.Grp_EM_Parent.Visible = False
        Me.Grp_EM_Parent.Location = New System.Drawing.Point(420, 90)
        Me.Grp_EM_Parent.Name = "Grp_EM_Parent"
        Me.Grp_EM_Parent.Size = New System.Drawing.Size(430, 400)
        Me.Grp_EM_Parent.Text = "Parent"
        '
        'Chk_EM_ParentSelectAll
        '
        Me.Chk_EM_ParentSelectAll.AutoSize = True
        Me.Chk_EM_ParentSelectAll.Location = New System.Drawing.Point(10, 20)
        Me.Chk_EM_ParentSelectAll.Name = "Chk_EM_ParentSelectAll"
        Me.Chk_EM_ParentSelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_EM_ParentSelectAll.Text = "Select All"
        '
        'Chlb_EM_Parent
        '
        Me.Chlb_EM_Parent.CheckOnClick = True
        Me.Chlb_EM_Parent.Location = New System.Drawing.Point(10, 42)
        Me.Chlb_EM_Parent.Name = "Chlb_EM_Parent"
        Me.Chlb_EM_Parent.Size = New System.Drawing.Size(410, 350)
        '
        'Grp_EM_Containing
        '
        Me.Grp_EM_Containing.Controls.Add(Me.Txt_EM_Contains)
        Me.Grp_EM_Containing.Controls.Add(Me.Btn_EM_Show)
        Me.Grp_EM_Containing.Controls.Add(Me.Chk_EM_ContainsSelectAll)
        Me.Grp_EM_Containing.Controls.Add(Me.Chlb_EM_Containing)
        Me.Grp_EM_Containing.Visible = False
        Me.Grp_EM_Containing.Location = New System.Drawing.Point(420, 90)
        Me.Grp_EM_Containing.Name = "Grp_EM_Containing"
        Me.Grp_EM_Containing.Size = New System.Drawing.Size(430, 400)
        Me.Grp_EM_Containing.Text = "Containing"
        '
        'Txt_EM_Contains
        '
        Me.Txt_EM_Contains.Location = New System.Drawing.Point(10, 20)
        Me.Txt_EM_Contains.Name = "Txt_EM_Contains"
        Me.Txt_EM_Contains.Size = New System.Drawing.Size(320, 22)
        '
        'Btn_EM_Show
        '
        Me.Btn_EM_Show.Location = New System.Drawing.Point(335, 18)
        Me.Btn_EM_Show.Name = "Btn_EM_Show"
        Me.Btn_EM_Show.Size = New System.Drawing.Size(85, 26)
        Me.Btn_EM_Show.Text = "Show"
        '
        'Chk_EM_ContainsSelectAll
        '
        Me.Chk_EM_ContainsSelectAll.AutoSize = True
        Me.Chk_EM_ContainsSelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_EM_ContainsSelectAll.Name = "Chk_EM_ContainsSelectAll"
        Me.Chk_EM_ContainsSelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_EM_ContainsSelectAll.Text = "Select All"
        '
        'Chlb_EM_Containing
        '
        Me.Chlb_EM_Containing.CheckOnClick = True
        Me.Chlb_EM_Containing.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_EM_Containing.Name = "Chlb_EM_Containing"
        Me.Chlb_EM_Containing.Size = New System.Drawing.Size(410, 324)
        '
        'Grp_EM_StockItem
        '
        Me.Grp_EM_StockItem.Controls.Add(Me.Cbo_EM_StockItem)
        Me.Grp_EM_StockItem.Controls.Add(Me.Chk_EM_StockItemSelectAll)
        Me.Grp_EM_StockItem.Controls.Add(Me.Chlb_EM_StockItem)
        Me.Grp_EM_StockItem.Visible = False
        Me.Grp_EM_StockItem.Location = New System.Drawing.Point(420, 90)
        Me.Grp_EM_StockItem.Name = "Grp_EM_StockItem"
        Me.Grp_EM_StockItem.Size = New System.Drawing.Size(430, 400)
        Me.Grp_EM_StockItem.Text = "Stock Item"
        '
        'Cbo_EM_StockItem
        '
        Me.Cbo_EM_StockItem.Location = New System.Drawing.Point(10, 20)
        Me.Cbo_EM_StockItem.Name = "Cbo_EM_StockItem"
        Me.Cbo_EM_StockItem.Size = New System.Drawing.Size(410, 21)
        '
        'Chk_EM_StockItemSelectAll
        '
        Me.Chk_EM_StockItemSelectAll.AutoSize = True
        Me.Chk_EM_StockItemSelectAll.Location = New System.Drawing.Point(10, 46)
        Me.Chk_EM_StockItemSelectAll.Name = "Chk_EM_StockItemSelectAll"
        Me.Chk_EM_StockItemSelectAll.Size = New System.Drawing.Size(100, 20)
        Me.Chk_EM_StockItemSelectAll.Text = "Select All"
        '
        'Chlb_EM_StockItem
        '
        Me.Chlb_EM_StockItem.CheckOnClick = True
        Me.Chlb_EM_StockItem.Location = New System.Drawing.Point(10, 68)
        Me.Chlb_EM_StockItem.Name = "Chlb_EM_StockItem"
        Me.Chlb_EM_StockItem.Size = New System.Drawing.Size(410, 324)
        '
        'DGV_ExtractMonthly
        '
        Me.DGV_ExtractMonthly.AllowUserToAddRows = False
        Me.DGV_ExtractMonthly.AllowUserToDeleteRows = False
        Me.DGV_ExtractMonthly.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn98, Me.DataGridViewTextBoxColumn99, Me.Column13, Me.DataGridViewTextBoxColumn100, Me.DataGridViewTextBoxColumn101, Me.Column14, Me.Perc_Credit, Me.DataGridViewTextBoxColumn102, Me.Column15, Me.DataGridViewTextBoxColumn103})
        Me.DGV_ExtractMonthly.Visible = False
        Me.DGV_ExtractMonthly.Location = New System.Drawing.Point(800, 5)
        Me.DGV_ExtractMonthly.Name = "DGV_ExtractMonthly"
        Me.DGV_ExtractMonthly.Size = New System.Drawing.Size(32, 19)
        '
        'Dgv_StockSummary1
        '
        Me.Dgv_StockSummary1.AllowUserToAddRows = False
        Me.Dgv_StockSummary1.AllowUserToDeleteRows = False
        Me.Dgv_StockSummary1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn58, Me.DataGridViewTextBoxColumn59, Me.DataGridViewTextBoxColumn60, Me.DataGridViewTextBoxColumn61, Me.DataGridViewTextBoxColumn62})
        Me.Dgv_StockSummary1.Visible = False
        Me.Dgv_StockSummary1.Location = New System.Drawing.Point(760, 5)
        Me.Dgv_StockSummary1.Name = "Dgv_StockSummary1"
        Me.Dgv_StockSummary1.Size = New System.Drawing.Size(32, 19)
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column2.HeaderText = "LedgerName"
        Me.Column2.Name = "Column2"
        Me.ItemName.HeaderText = "ItemName"
        Me.ItemName.Name = "ItemName"
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        Me.Uom.HeaderText = "UOM"
        Me.Uom.Name = "Uom"
        Me.Rate.HeaderText = "Rate"
        Me.Rate.Name = "Rate"
        Me.Column3.HeaderText = "VoucherType"
        Me.Column3.Name = "Column3"
        Me.Column4.HeaderText = "VoucherNo"
        Me.Column4.Name = "Column4"
        Me.Column5.HeaderText = "Debit"
        Me.Column5.Name = "Column5"
        Me.Column6.HeaderText = "Credit"
        Me.Column6.Name = "Column6"
        Me.SalesLedger.HeaderText = "SalesLedger"
        Me.SalesLedger.Name = "SalesLedger"
        Me.Column7.HeaderText = "PartyName"
        Me.Column7.Name = "Column7"
        Me.Column8.HeaderText = "Narration"
        Me.Column8.Name = "Column8"
        Me.Column11.HeaderText = "OrderNo"
        Me.Column11.Name = "Column11"
        Me.Column12.HeaderText = "OrderDate"
        Me.Column12.Name = "Column12"
        Me.Column9.HeaderText = "Parent"
        Me.Column9.Name = "Column9"
        Me.Column10.HeaderText = "PrimaryGroup"
        Me.Column10.Name = "Column10"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn2.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn3.HeaderText = "ItemName"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn5.HeaderText = "UOM"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn6.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn7.HeaderText = "VoucherType"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn8.HeaderText = "VoucherNo"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn9.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn10.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn11.HeaderText = "SalesLedger"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn12.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn13.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn14.HeaderText = "OrderNo"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn15.HeaderText = "OrderDate"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn16.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn17.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn18.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn19.HeaderText = "LedgerName"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn20.HeaderText = "ItemName"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn21.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn22.HeaderText = "UOM"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn23.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn24.HeaderText = "VoucherType"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn25.HeaderText = "VoucherNo"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn26.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn27.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn28.HeaderText = "SalesLedger"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn29.HeaderText = "PartyName"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn30.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn31.HeaderText = "OrderNo"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn32.HeaderText = "OrderDate"
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn33.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn34.HeaderText = "PrimaryGroup"
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn35.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn36.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn37.HeaderText = "VoucherType"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn38.HeaderText = "Inwards_Qty"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn39.HeaderText = "Inwards_Rate"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.Column23.HeaderText = "Inwards_Value"
        Me.Column23.Name = "Column23"
        Me.DataGridViewTextBoxColumn63.HeaderText = "Outwards_Qty"
        Me.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63"
        Me.DataGridViewTextBoxColumn64.HeaderText = "Outwards_Rate"
        Me.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64"
        Me.DataGridViewTextBoxColumn70.HeaderText = "Outwards_Value"
        Me.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70"
        Me.DataGridViewTextBoxColumn66.HeaderText = "Closing_Qty"
        Me.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66"
        Me.DataGridViewTextBoxColumn67.HeaderText = "Closing_Rate"
        Me.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67"
        Me.Column16.HeaderText = "Closing_Value"
        Me.Column16.Name = "Column16"
        Me.Column17.HeaderText = "ItemName"
        Me.Column17.Name = "Column17"
        Me.Column18.HeaderText = "Closing_Qty"
        Me.Column18.Name = "Column18"
        Me.Column19.HeaderText = "Closing_Rate"
        Me.Column19.Name = "Column19"
        Me.Column20.HeaderText = "Closing_Value"
        Me.Column20.Name = "Column20"
        Me.Column21.HeaderText = "Parent"
        Me.Column21.Name = "Column21"
        Me.DataGridViewTextBoxColumn98.HeaderText = "Month"
        Me.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98"
        Me.DataGridViewTextBoxColumn99.HeaderText = "Inwards_Qty"
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        Me.Column13.HeaderText = "Inwards_Rate"
        Me.Column13.Name = "Column13"
        Me.DataGridViewTextBoxColumn100.HeaderText = "Inwards_Value"
        Me.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100"
        Me.DataGridViewTextBoxColumn101.HeaderText = "Outwards_Qty"
        Me.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101"
        Me.Column14.HeaderText = "Outwards_Rate"
        Me.Column14.Name = "Column14"
        Me.Perc_Credit.HeaderText = "Outwards_Value"
        Me.Perc_Credit.Name = "Perc_Credit"
        Me.DataGridViewTextBoxColumn102.HeaderText = "Closing_Qty"
        Me.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102"
        Me.Column15.HeaderText = "Closing_Rate"
        Me.Column15.Name = "Column15"
        Me.DataGridViewTextBoxColumn103.HeaderText = "Closing_Value"
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        Me.DataGridViewTextBoxColumn58.HeaderText = "ItemName"
        Me.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58"
        Me.DataGridViewTextBoxColumn59.HeaderText = "Closing_Qty"
        Me.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59"
        Me.DataGridViewTextBoxColumn60.HeaderText = "Closing_Rate"
        Me.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60"
        Me.DataGridViewTextBoxColumn61.HeaderText = "Closing_Value"
        Me.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61"
        Me.DataGridViewTextBoxColumn62.HeaderText = "Parent"
        Me.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Frm_ExportInventoriesVouchersFromTally
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(880, 620)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ExportInventoriesVouchersFromTally"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inventory Transactions"
        CType(Me.Dgv_StockSummary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtractMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_StockSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DisplayInvTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ExtInventory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Grp_EM_StockItem.ResumeLayout(False)
        Me.Grp_EM_StockItem.PerformLayout()
        Me.Grp_EM_Containing.ResumeLayout(False)
        Me.Grp_EM_Containing.PerformLayout()
        Me.Grp_EM_Parent.ResumeLayout(False)
        Me.Grp_EM_Parent.PerformLayout()
        Me.Grp_EM_Group.ResumeLayout(False)
        Me.Grp_EM_Group.PerformLayout()
        Me.Grp_EM_Category.ResumeLayout(False)
        Me.Grp_EM_Category.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.Grp_Charts.ResumeLayout(False)
        Me.Grp_Charts.PerformLayout()
        Me.Grp_Sparklines.ResumeLayout(False)
        Me.Grp_Sparklines.PerformLayout()
        Me.Grp_EM_Period.ResumeLayout(False)
        Me.Grp_EM_Period.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.Grp_Inv_StockItem_New.ResumeLayout(False)
        Me.Grp_Inv_StockItem_New.PerformLayout()
        Me.Grp_Inv_Contains_New.ResumeLayout(False)
        Me.Grp_Inv_Contains_New.PerformLayout()
        Me.Grp_Inv_Parent_New.ResumeLayout(False)
        Me.Grp_Inv_Parent_New.PerformLayout()
        Me.Grp_Inv_Group_New.ResumeLayout(False)
        Me.Grp_Inv_Group_New.PerformLayout()
        Me.Grp_inv_Category_New.ResumeLayout(False)
        Me.Grp_inv_Category_New.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.Grp_CustomYr_New.ResumeLayout(False)
        Me.Grp_CustomYr_New.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.Grp_Mon_Contains.ResumeLayout(False)
        Me.Grp_Mon_Contains.PerformLayout()
        Me.Grp_Equal1.ResumeLayout(False)
        Me.Grp_Equal1.PerformLayout()
        Me.Grp_Grouped1.ResumeLayout(False)
        Me.Grp_Grouped1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Extract_Monthly.ResumeLayout(False)
        Me.Extract_Monthly.PerformLayout()
        Me.Inventory.ResumeLayout(False)
        Me.Inventory.PerformLayout()
        Me.Monthly.ResumeLayout(False)
        Me.Monthly.PerformLayout()
        Me.Extract.ResumeLayout(False)
        Me.Extract.PerformLayout()
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
