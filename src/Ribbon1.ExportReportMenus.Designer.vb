Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend WithEvents Mnu_TCAAT_StockSummary As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_StockItems As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_ItemConfiguration As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_InventoryBalances As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CategoryAnalysis As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_GroupSummary As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_StockItemDetails As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_StockItemList As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_StockGroupDetails As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Godowns As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CCTransactions As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Breakup As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_BreakUp_CostCentre As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_LedgerCost As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CategorySummary As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CC_Category As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_PayrollTransaction As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Employees As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Salary As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_List As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ProfTax As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_IncomeTax As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Classification As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_TDSRates As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SalesReports As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_SalesRegisters As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SalesLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SalesAllOrders As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_PurchaseReports As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_PurchaseRegisters As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_PurchaseLedgers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_PurchaseAllOrders As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_OtherReports As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_OtherContra As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_OtherCreditNote As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
