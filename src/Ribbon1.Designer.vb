Partial Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())
        InitializeComponent()
    End Sub

    Friend WithEvents T_CAAT As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Grp_TCAAT_ExportFromTally As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_TCAAT_Open_Tally As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_TestData As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_IndexSheet As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_tCAAT_CompanyGeneralInfo As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_MasterInfo As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Queries As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_DayBook As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_DBTransactions As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_BillWiseTransactions As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_LedgerVouchers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_BankCashTransaction As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_BankGroupSummary As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ConsolidateLegders As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_TrialBalance As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_ClosingLedgerBalances As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_GroupWise As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_LedgerWise As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_LedgersWithGroups As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_PeriodWise As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_MultipleCompanies As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_QueryMasters As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_ListOfLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_LedgerGroups As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_GroupConfig As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_RevenueLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SpecificRevenueLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ExpenseLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SpecificExpenseLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SpecificLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_GSTRelatedLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_VoucherTypes As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_InventoryTransactions As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
