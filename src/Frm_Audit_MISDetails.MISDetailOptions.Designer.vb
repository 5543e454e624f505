Partial Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_AdvancesToSuppliers As CheckBox
    Friend WithEvents Chk_AdvancesFromCustomers As CheckBox
    Friend WithEvents Chk_SummaryBalancesGroup As CheckBox
    Friend WithEvents Chk_FixedAssetAnalysis As CheckBox
    Friend WithEvents Chk_FixedAssetsSoldDuringYear As CheckBox
    Friend WithEvents Chk_FixedAssetAdditionsDuringYear As CheckBox
    Friend WithEvents Chk_MonthwisePurchasesAsPerProductType As CheckBox
    Friend WithEvents Chk_MonthwisePurchasesAsPerPurchaseType As CheckBox
    Friend WithEvents Chk_MonthwiseSalesAsPerProductType As CheckBox
    Friend WithEvents Chk_RepeatedTransactionsAsperLedgerAcs As CheckBox
    Friend WithEvents Chk_PeriodicPaymentsAndReceipts As CheckBox
    Friend WithEvents Chk_OutstandingNetPendingReceivables As CheckBox
    Friend WithEvents Chk_OverdueReceivables As CheckBox
    Friend WithEvents Chk_OutstandingNetPendingPayables As CheckBox
    Friend WithEvents Chk_OverduePayables As CheckBox
    Friend WithEvents Chk_TransInterestAndLatefees As CheckBox
    Friend WithEvents Chk_TransInBadDebts As CheckBox
    Friend WithEvents Chk_TransInSalaryPayable As CheckBox
    Friend WithEvents Chk_LoansRepayments As CheckBox
    Friend WithEvents Chk_MonthwiseBreakupExpenseLedgers As CheckBox
    Friend WithEvents Chk_MonthwiseBreakupIncomeLedgers As CheckBox
    Friend WithEvents DGV_ForLS2 As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_ExtractMonthly As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As DataGridViewTextBoxColumn
    Friend WithEvents Perc_Credit As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_FixedAssetsAnalysis As DataGridView
    Friend WithEvents DGV_SummaryOfBalances As DataGridView
    Friend WithEvents ParentName As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents Debit As DataGridViewTextBoxColumn
    Friend WithEvents Credit As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_PendingAdvances As DataGridView
    Friend WithEvents DGV_OverduePayable As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn25 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_OverdueReceiable As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn32 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn33 As DataGridViewTextBoxColumn


End Class
