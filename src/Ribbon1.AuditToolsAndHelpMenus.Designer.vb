Partial Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend WithEvents Mnu_TCAAT_OtherDebitNote As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_OtherJournal As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_OtherPayment As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_OtherReceipt As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Audit As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_ContraBalance As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Compliances As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_DailyBreakup As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_tCAAT_Document_Assurance_Verify_Trans As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_AuditSummaries As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Ratios As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_CrossTab As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Sparklines As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Statistics As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_AllVouchers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_AllUsers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_RelativeSizeFactor As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_Repeated_Transactions As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Validate As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_ValidatePatterns As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ValidateGSTIN As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_FilterAndExtract As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_TrimMasters As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group_TCAAT_Tools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_TCAAT_HideUnhide As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_HideUnhideByPanels As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_HideUnhideByModules As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SearchAndRun As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group_TCAAT_HelpAndOptions As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_TCAAT_Help As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_Help_Contents As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Help_Search As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ReleaseNote As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Updates As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_GettingStarted As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Guidelines As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
