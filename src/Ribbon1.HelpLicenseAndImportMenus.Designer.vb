Partial Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend WithEvents Mnu_TCAAT_TipOfTheDay As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_FAQ As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Online As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Videos As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Support As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Feedback As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ContactUs As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CRM_Portal_Login As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_TallySettings As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator20 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Mnu_TCAAT_ConnectionCheck As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Licensing As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_License As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_PaidLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_FreeLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_RenewalOrAddLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SurrenderLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ReActivate As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Reactivate_Surrender_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Reactivate_Formatted_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_AddLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_RequestLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Register As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ABoutUs As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_LedgerScrutiny3 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CashTransactions As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Exceptions As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_MISDetails As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_TallyMaster As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Analyse As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Accounting As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Inventory As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_CostCentre As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Payroll As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Reports As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Group_TCAAT_ImportToTally As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_TCAAT_MastersTemplate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_VouchersTemplate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_DataConversion As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
