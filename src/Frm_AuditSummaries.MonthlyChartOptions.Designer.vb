Partial Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_Monthly_Radar As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Bar As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Statistics As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Line As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_Pie As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Monthly_ColumnCluster As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_MonthlySummaryExpLedgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlySummaryAllLedgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_InventoryTransactions As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_NegativeBalances4Expenses As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_NegativeBalances4All As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyColPercAllLedgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyColNettTrans As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyColExpLedgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyNettTransExpenses As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_InvTranCol_CBQty As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_InvTranCol_CBValue As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_ChartSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_RevenueLedger_Monthly As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_NegativeBalances4Revenue As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyNettTransRevenue As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyColRevLedgers As System.Windows.Forms.RadioButton
End Class
