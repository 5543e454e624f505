' Reads a licence expiry value from the current user's registry, decides from it whether the
' T_CAAT ribbon tab's groups are shown and its menus enabled, and forwards each menu click on that
' tab to Add_MixPanel. Validate_license_on_Macro_Unblock opens Software\Reg_Key under the current
' user, passes the EXPID value through DecryprJustMeBoth_Global with gWinPwd, parses the result as
' a date and compares it with today. A missing key, an unparseable value, a past date or any
' exception all end in the same locked state. The click handlers share one shape: an item label,
' sometimes prefixed with a section name, then the Grp_TCAAT_ExportFromTally group label, then the
' label of the submenu holding the item or an empty string.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Every outcome leaves the T_CAAT tab visible; the branch taken only decides whether its
    ''' groups are shown and its menus enabled. Unlocking needs all of these: the key exists, the
    ''' decrypted text parses as a date, and that date is today or later.
    ''' </summary>
    Private Sub Validate_license_on_Macro_Unblock()
        Try
            ' The key is opened writable (second argument True) though it is only read here.
            ' OpenSubKey returns Nothing for an absent key, which sends control to the outer Else
            ' instead of throwing.
            Dim mtry1 As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" + Reg_Key, True)
            If Not mtry1 Is Nothing Then
                Dim mtmpstr As String = Nothing
                ' If EXPID is absent, GetValue returns the supplied default 0 and CStr turns it
                ' into the text "0", so decryption still receives a non-null string.
                mtmpstr = CStr(mtry1.GetValue("EXPID", 0))
                ' The decrypted text, not the raw registry value, is what must parse as a date. An
                ' exception thrown by DecryprJustMeBoth_Global goes to the Catch block and locks.
                mtmpstr = DecryprJustMeBoth_Global(gWinPwd, mtmpstr)
                ' A Date local starts at its default value, midnight on 1 January of year 1.
                ' TryParse also leaves that value in place when parsing fails.
                Dim EXppDt As Date
                If Date.TryParse(mtmpstr, EXppDt) Then
                End If
                ' Compares whole days, ignoring time of day. If today is day D, a stored date of D
                ' gives D < D = False and unlocks for the rest of that day, while D-1 locks. A
                ' failed parse leaves EXppDt at the year-1 default, which is before any current
                ' date, so it locks too.
                If EXppDt.Date < Now.Date Then
                    ' Locked state: the tab stays visible, groups are hidden first and menus
                    ' disabled second. These same three steps are repeated in the outer Else and
                    ' in the Catch, so a change to locking has to be made in all three places.
                    Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                    Hide_TCAAT_Groups()
                    Disable_TCAAT_Menus_on_No_License()
                Else
                    'Show
                    Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                    ' The unlocked state mirrors the locked one: groups are unhidden, then menus
                    ' enabled. The per-panel step runs last, so its settings take effect after
                    ' every group has been unhidden.
                    unHide_TCAAT_Groups()
                    Enable_TCAAT_Menus_on_No_License()
                    ' The panels the user hid (Tools > Hide/Unhide > By Panel) stay hidden.
                    TCAAT_PanelEnableDisable()
                End If
                ' Both the expired and unexpired branches fall through to this Close. The
                ' missing-key branch has no key to close.
                mtry1.Close()

            Else
                ' A missing registry key is treated exactly like an expired date.
                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                'Hide
                Hide_TCAAT_Groups()
                Disable_TCAAT_Menus_on_No_License()
            End If
        Catch ex As Exception
            ' Any exception in the Try lands here, whether from the registry, decryption or the
            ' show/hide calls. A failure partway through unlocking therefore still ends in the
            ' locked state, unless these calls throw as well.
            Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
            Hide_TCAAT_Groups()
            Disable_TCAAT_Menus_on_No_License()
        End Try
    End Sub


    ''' <summary>
    ''' Items at the group's top level pass an empty string as the third argument because they sit
    ''' under no submenu. As an Async Sub, the handler returns control to Office at the Await and
    ''' Office does not wait for Add_MixPanel to finish.
    ''' </summary>
    Private Async Sub Mnu_TCAAT_Open_Tally_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_Open_Tally.Label, Grp_TCAAT_ExportFromTally.Label, "")
    End Sub

    Private Async Sub Mnu_TCAAT_TestData_Click(sender As Object, e As RibbonControlEventArgs)
        ' Like the Open_Tally item, this one belongs to no submenu and sends its bare label.
        Await Add_MixPanel(Mnu_TCAAT_TestData.Label, Grp_TCAAT_ExportFromTally.Label, "")
    End Sub
    Private Async Sub Mnu_TCAAT_IndexSheet_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last top-level item that uses an empty third argument.
        Await Add_MixPanel(Mnu_TCAAT_IndexSheet.Label, Grp_TCAAT_ExportFromTally.Label, "")
    End Sub

    Private Async Sub Mnu_TCAAT_MasterInfo_Click(sender As Object, e As RibbonControlEventArgs)
        ' Items inside a submenu pass that submenu's label third. MasterInfo and Queries both
        ' report Mnu_TCAAT_TallyMaster.
        Await Add_MixPanel(Mnu_TCAAT_MasterInfo.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_TallyMaster.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_Queries_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_Queries.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_TallyMaster.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_DBTransactions_Click(sender As Object, e As RibbonControlEventArgs)
        ' The prefix is joined to the item label, so an item labelled X is sent as "DayBook - X".
        ' The five DayBook handlers all report the Accounting submenu.
        Await Add_MixPanel("DayBook - " + Mnu_TCAAT_DBTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_BillWiseTransactions_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("DayBook - " + Mnu_TCAAT_BillWiseTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_LedgerVouchers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("DayBook - " + Mnu_TCAAT_LedgerVouchers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_BankCashTransaction_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("DayBook - " + Mnu_TCAAT_BankCashTransaction.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_BankGroupSummary_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("DayBook - " + Mnu_TCAAT_BankGroupSummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_ConsolidateLegders_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last of the DayBook-prefixed items.
        Await Add_MixPanel("DayBook - " + Mnu_TCAAT_ConsolidateLegders.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_ClosingLedgerBalances_Click(sender As Object, e As RibbonControlEventArgs)
        ' The Trial Balance handlers share the Accounting submenu with the DayBook ones. Only the
        ' prefix in the first argument separates the two sets.
        Await Add_MixPanel("Trial Balance - " + Mnu_TCAAT_ClosingLedgerBalances.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_GroupWise_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Trial Balance - " + Mnu_TCAAT_GroupWise.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_LedgerWise_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Trial Balance - " + Mnu_TCAAT_LedgerWise.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_LedgersWithGroups_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Trial Balance - " + Mnu_TCAAT_LedgersWithGroups.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_PeriodWise_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Trial Balance - " + Mnu_TCAAT_PeriodWise.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_MultipleCompanies_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last of the six Trial Balance items.
        Await Add_MixPanel("Trial Balance - " + Mnu_TCAAT_MultipleCompanies.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_LedgerGroups_Click(sender As Object, e As RibbonControlEventArgs)
        ' The seven QueryMasters items send their bare label with no section prefix.
        Await Add_MixPanel(Mnu_TCAAT_LedgerGroups.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_GroupConfig_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_GroupConfig.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_RevenueLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_RevenueLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_SpecificRevenueLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_SpecificRevenueLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_ExpenseLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_ExpenseLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_SpecificExpenseLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_SpecificExpenseLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub


    Private Async Sub Mnu_TCAAT_GSTRelatedLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last item reported under Mnu_TCAAT_QueryMasters.
        Await Add_MixPanel(Mnu_TCAAT_GSTRelatedLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_InventoryTransactions_Click(sender As Object, e As RibbonControlEventArgs)
        ' Under the Inventory submenu, InventoryTransactions and StockSummary send bare labels,
        ' while the seven items that follow add the "Stock Items -" prefix.
        Await Add_MixPanel(Mnu_TCAAT_InventoryTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_StockSummary_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel(Mnu_TCAAT_StockSummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_ItemConfiguration_Click(sender As Object, e As RibbonControlEventArgs)
        ' The "Stock Items -" prefix runs through the Godowns handler, and every one of these
        ' items reports Mnu_TCAAT_Inventory.
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_ItemConfiguration.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_InventoryBalances_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_InventoryBalances.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_CategoryAnalysis_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_CategoryAnalysis.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_GroupSummary_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_GroupSummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_StockItemDetails_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_StockItemDetails.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_StockItemList_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_StockItemList.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_StockGroupDetails_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_StockGroupDetails.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_Godowns_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last Inventory item.
        Await Add_MixPanel("Stock Items -" + Mnu_TCAAT_Godowns.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_CCTransactions_Click(sender As Object, e As RibbonControlEventArgs)
        ' The CostCentre submenu mixes bare labels (CCTransactions, CC_Category) with "Breakup -"
        ' prefixed ones (BreakUp_CostCentre, LedgerCost, CategorySummary).
        Await Add_MixPanel(Mnu_TCAAT_CCTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_BreakUp_CostCentre_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Breakup -" + Mnu_TCAAT_BreakUp_CostCentre.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label)
    End Sub

    ''' <summary>
    ''' This is the only handler in the class with a Handles clause, which binds it to the
    ''' LedgerCost button's Click event from within this class.
    ''' </summary>
    Private Async Sub Mnu_TCAAT_LedgerCost_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_LedgerCost.Click
        ' The ledger-wise cost breakup job is the context menu's; the ribbon button runs it too.
        Globals.ThisAddIn.Cost_Centre_Breakup_Ledger_Cost_Click(Nothing, False)
        ' Add_MixPanel is called only after Cost_Centre_Breakup_Ledger_Cost_Click returns, since
        ' that call is not awaited. An exception from that call ends the handler before the usage
        ' call is made.
        Await Add_MixPanel("Breakup -" + Mnu_TCAAT_LedgerCost.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_CategorySummary_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the third "Breakup -" item under the CostCentre submenu.
        Await Add_MixPanel("Breakup -" + Mnu_TCAAT_CategorySummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_CC_Category_Click(sender As Object, e As RibbonControlEventArgs)
        ' This item sends its bare label and is the last one under the CostCentre submenu.
        Await Add_MixPanel(Mnu_TCAAT_CC_Category.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_PayrollTransaction_Click(sender As Object, e As RibbonControlEventArgs)
        ' Under Payroll, the transaction item sends its bare label, while the three employee items
        ' that follow add the "Employees - " prefix.
        Await Add_MixPanel(Mnu_TCAAT_PayrollTransaction.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_Salary_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Employees - " + Mnu_TCAAT_Salary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_List_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Employees - " + Mnu_TCAAT_List.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_ProfTax_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last Payroll item.
        Await Add_MixPanel("Employees - " + Mnu_TCAAT_ProfTax.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_Classification_Click(sender As Object, e As RibbonControlEventArgs)
        ' The two Income Tax items each have a prefix matching the submenu they report,
        ' Mnu_TCAAT_IncomeTax.
        Await Add_MixPanel("Income Tax - " + Mnu_TCAAT_Classification.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_IncomeTax.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_TDSRates_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Income Tax - " + Mnu_TCAAT_TDSRates.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_IncomeTax.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_SalesRegisters_Click(sender As Object, e As RibbonControlEventArgs)
        ' The Reports submenu holds three prefixed sets, each reporting Mnu_TCAAT_Reports: three
        ' Sales items, three Purchase items and six Others items.
        Await Add_MixPanel("Sales - " + Mnu_TCAAT_SalesRegisters.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_SalesLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Sales - " + Mnu_TCAAT_SalesLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_SalesAllOrders_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Sales - " + Mnu_TCAAT_SalesAllOrders.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_PurchaseRegisters_Click(sender As Object, e As RibbonControlEventArgs)
        ' The Purchase handlers have the same three-item pattern as the Sales ones.
        Await Add_MixPanel("Purchase - " + Mnu_TCAAT_PurchaseRegisters.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_PurchaseLedgers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Purchase - " + Mnu_TCAAT_PurchaseLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_PurchaseAllOrders_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Purchase - " + Mnu_TCAAT_PurchaseAllOrders.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_OtherContra_Click(sender As Object, e As RibbonControlEventArgs)
        ' The six "Others - " items, Contra through Receipt, close out the Reports submenu.
        Await Add_MixPanel("Others - " + Mnu_TCAAT_OtherContra.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_OtherCreditNote_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Others - " + Mnu_TCAAT_OtherCreditNote.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_OtherDebitNote_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Others - " + Mnu_TCAAT_OtherDebitNote.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_OtherJournal_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Others - " + Mnu_TCAAT_OtherJournal.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_OtherPayment_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Others - " + Mnu_TCAAT_OtherPayment.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_OtherReceipt_Click(sender As Object, e As RibbonControlEventArgs)
        ' This is the last item reported under Mnu_TCAAT_Reports.
        Await Add_MixPanel("Others - " + Mnu_TCAAT_OtherReceipt.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_ContraBalance_Click(sender As Object, e As RibbonControlEventArgs)
        ' The Analyse submenu covers both the Audit-prefixed items and the three
        ' Statistics-prefixed items further down.
        Await Add_MixPanel("Audit - " + Mnu_TCAAT_ContraBalance.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_CashTransactions_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Audit - " + Mnu_TCAAT_CashTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub
    Private Async Sub Mnu_TCAAT_Compliances_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Audit" + Mnu_TCAAT_Compliances.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_Exceptions_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Audit" + Mnu_TCAAT_Exceptions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_MISDetails_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Audit - " + Mnu_TCAAT_MISDetails.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub


    Private Async Sub Mnu_TCAAT_DailyBreakup_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Audit - " + Mnu_TCAAT_DailyBreakup.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub


    Private Async Sub Mnu_TCAAT_AuditSummaries_Click(sender As Object, e As RibbonControlEventArgs)
        ' This Audit-prefixed item still reports Mnu_TCAAT_Analyse as its submenu.
        Await Add_MixPanel("Audit - " + Mnu_TCAAT_AuditSummaries.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_Ratios_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Audit - " + Mnu_TCAAT_Ratios.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub


    Private Async Sub Mnu_TCAAT_AllVouchers_Click(sender As Object, e As RibbonControlEventArgs)
        ' The Statistics items share the Analyse submenu with the Audit ones, so only the prefix
        ' tells them apart.
        Await Add_MixPanel("Statistics - " + Mnu_TCAAT_AllVouchers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

    Private Async Sub Mnu_TCAAT_AllUsers_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Statistics - " + Mnu_TCAAT_AllUsers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

    ''' <summary>
    ''' This is the last handler; like every other one it passes Grp_TCAAT_ExportFromTally.Label as
    ''' the group argument.
    ''' </summary>
    Private Async Sub Mnu_TCAAT_RelativeSizeFactor_Click(sender As Object, e As RibbonControlEventArgs)
        Await Add_MixPanel("Statistics - " + Mnu_TCAAT_RelativeSizeFactor.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label)
    End Sub

End Class
