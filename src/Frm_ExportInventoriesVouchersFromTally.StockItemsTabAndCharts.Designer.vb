Partial Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chlb_Inv_Contains_New As System.Windows.Forms.CheckedListBox

    Friend WithEvents Grp_Inv_StockItem_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_StockItemSelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_inv_StockItem_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_Inv_StockItem_New As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_Inv_Parent_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_ParentSelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_Inv_Parent_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Grp_Inv_Group_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_GroupSelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_Inv_Groups_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_Inv_Group_New As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_inv_Category_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_CategorySelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_Inv_Category_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_Inv_Category_New As System.Windows.Forms.ComboBox

    Friend WithEvents DGV_DisplayInvTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents Dgv_StockSummary As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn63 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn64 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn67 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents Chk_AddSparkline_CBQty As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_AddSparkline_CBValue As System.Windows.Forms.CheckBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Grp_Sparklines As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Monthly_WinLoss As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Columns As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Lines As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_Charts As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Monthly_Radar As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Bar As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Statistics As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Line As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Pie As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_ColumnCluster As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Chart4PercTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Chart4NettTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InventoryTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InventoryVouchers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_InventoryTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_InventoryVouchers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_InventoryLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_MonthlyColumnarCBValue As System.Windows.Forms.RadioButton
End Class
