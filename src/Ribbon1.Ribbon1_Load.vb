' Declares the ribbon's groups, menus and buttons as event-bound fields and, when the ribbon
' loads, runs a license check, stores the machine-wide application data folder in
' GlobalVariable1.pfFolderPath, then calls Ribbon_ToolTip.
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Each control is declared WithEvents so that handler methods elsewhere in this partial class
    ''' can bind to its events with Handles clauses; the fields mix RibbonGroup, RibbonMenu and
    ''' RibbonButton types.
    ''' </summary>
    Friend WithEvents Group_TCAAT_DataConversionTool As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_TCAAT_HarmoniseSheet As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SalesReturns As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_PurchaseReturns As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ServicesJVs As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_BankCash As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ReceiptPayment As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_Salaries As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_MapVouchers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ImportMasters As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ImportVouchers As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ImportStatistics As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_SampleTemplates As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Mnu_TCAAT_ImportLog As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_TCAAT_ScheduleIII As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_SalesReg4Zen As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_DebtorsFollowUp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Grp_OpenAI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_NaturalLang2TallySQL As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_BalanceSheet As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_ProfitAndLoss As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group_Activate_Wincaat As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Mnu_WinCAAT_NewActivate As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Btn_WinCAAT_NewLicense As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_WinCAAT_Demo_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_WincAAT_Renew_Add As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_WinCAAT_Renew_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Mnu_WinCAAT_ReActivate As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Btn_Refresh_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_WinCAAT_Reactivate_Surrender_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_WinCAAT_Reactivate_Formatted_License As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_WINCAAT_Reactive_Formatted_Demo As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_Migrate_License_To_Loc_Mac As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_WinCAAT_Cust_Tabs As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_UnInstallWinCAAT As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Btn_Update_License As Microsoft.Office.Tools.Ribbon.RibbonButton

    ''' <summary>
    ''' Runs through the Handles MyBase.Load clause each time this ribbon is loaded.
    ''' </summary>
    Private Sub Ribbon1_Load(sender As Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        ' The empty Catch discards any exception from the license call, so a failure there neither
        ' stops the load nor is reported, and the folder path and tooltip steps below still run.
        Try
            Validate_license_on_Macro_Unblock()
        Catch ex As Exception
        End Try
        ' CommonApplicationData is the folder shared by all users of the machine (C:\ProgramData
        ' on a default Windows install); it is assigned after the license call, so that call does
        ' not see a value set by this handler.
        GlobalVariable1.pfFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        ' Called last and outside the Try, so an exception raised here propagates out of the Load
        ' handler.
        Ribbon_ToolTip()
    End Sub
End Class
