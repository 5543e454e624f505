' Builds a template from a list of report functions. The user opens one function at a time, and
' each function's own dialog can add a row to a shared global DataTable that the grid on this form
' displays. Loading the form resets that table, clears the global template state and fills the
' function list according to a global edition flag. Run checks the template name against the
' target folder and a database table, can show an organisation dialog, copies Temp_ID into
' Template_ID and closes the form. Cancel and Delete remove the Excel result sheets recorded in
' temp_sheetnames, and they depend on grid row n matching temp_sheetnames(n).
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Management
Imports System.Drawing
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports T_CAAT.T_CAAT_KPI_Index
Imports System.ComponentModel

''' <summary>
''' Modal form that lists report functions for a template and, in its grid, the functions added so
''' far; the rows themselves are kept in GlobalVariable1.TCT_Insert_Template_Datatable.
''' </summary>
Public Class Frm_TC_AddFunctionsToScheduler
    ''' <summary>
    ''' Resets the shared state before filling the list, so rows and sheet names from an earlier
    ''' session are never shown against a new one. The two branches give different function sets;
    ''' the open handler dispatches on the text alone, so the same name opens the same form in
    ''' either set.
    ''' </summary>
    Private Sub Frm_TC_AddFunctionsToScheduler_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Empty_Gridview_on_page_Load()

        ' The flag is a string, so only the exact text "True" selects this set; any other value,
        ' including "true", selects the second set.
        If GlobalVariable1.AUTOTCAATProStatus = "True" Then
            lv_Select_TempFunctions.Items.Add("General Info")
            lv_Select_TempFunctions.Items.Add("Master Info")

            ' "Transactions" is added here and again further down, so this set has two identical
            ' entries, and both open the same form.
            lv_Select_TempFunctions.Items.Add("Transactions")

            lv_Select_TempFunctions.Items.Add("Bill-wise Transactions")
            lv_Select_TempFunctions.Items.Add("Cash Transactions")
            lv_Select_TempFunctions.Items.Add("Bank Transactions")
            lv_Select_TempFunctions.Items.Add("Cash & Bank Transactions")

            lv_Select_TempFunctions.Items.Add("Ledger Wise")
            lv_Select_TempFunctions.Items.Add("Ledgers with Groups")
            lv_Select_TempFunctions.Items.Add("Period-wise")
            lv_Select_TempFunctions.Items.Add("For Multiple Companies")

            lv_Select_TempFunctions.Items.Add("Inventory Transaction")
            lv_Select_TempFunctions.Items.Add("Stock Summary")
            lv_Select_TempFunctions.Items.Add("Item Configuration")
            lv_Select_TempFunctions.Items.Add("Inventory Balances")
            lv_Select_TempFunctions.Items.Add("Category Analysis")
            lv_Select_TempFunctions.Items.Add("Group Summary")
            lv_Select_TempFunctions.Items.Add("Stock Item List")
            lv_Select_TempFunctions.Items.Add("Godowns")
            lv_Select_TempFunctions.Items.Add("Transactions")
            lv_Select_TempFunctions.Items.Add("Cost Centre")
            lv_Select_TempFunctions.Items.Add("Ledger Cost")
            lv_Select_TempFunctions.Items.Add("Category Summary")
            lv_Select_TempFunctions.Items.Add("Category")

            lv_Select_TempFunctions.Items.Add("Sales-Vouchers")
            lv_Select_TempFunctions.Items.Add("Sales-Extract")
            lv_Select_TempFunctions.Items.Add("Sales-Columnar")
            lv_Select_TempFunctions.Items.Add("Purchase-Vouchers")
            lv_Select_TempFunctions.Items.Add("Purchase-Extract")
            lv_Select_TempFunctions.Items.Add("Purchase-Columnar")
            lv_Select_TempFunctions.Items.Add("Journal-Vouchers")
            lv_Select_TempFunctions.Items.Add("Journal-Extract")

            lv_Select_TempFunctions.Items.Add("Ledger Scrutiny")

            lv_Select_TempFunctions.Items.Add("Exceptions")
            lv_Select_TempFunctions.Items.Add("Ratios")

            lv_Select_TempFunctions.Items.Add("All")
            lv_Select_TempFunctions.Items.Add("User")
            lv_Select_TempFunctions.Items.Add("Relative Size Factor")
            lv_Select_TempFunctions.Items.Add("Repeated Transactions")
        Else
            lv_Select_TempFunctions.Items.Add("General Info")
            lv_Select_TempFunctions.Items.Add("Master Info")
            lv_Select_TempFunctions.Items.Add("Queries")
            lv_Select_TempFunctions.Items.Add("List of Ledgers")
            lv_Select_TempFunctions.Items.Add("Voucher Types")
            lv_Select_TempFunctions.Items.Add("Ledger Groups")
            lv_Select_TempFunctions.Items.Add("Group Config")
            lv_Select_TempFunctions.Items.Add("Expense Ledgers")
            lv_Select_TempFunctions.Items.Add("Specific Expense Ledgers")
            lv_Select_TempFunctions.Items.Add("Specific Ledgers")
            lv_Select_TempFunctions.Items.Add("Stock Summary")
            lv_Select_TempFunctions.Items.Add("Godowns")
            lv_Select_TempFunctions.Items.Add("Item Configuration")
            lv_Select_TempFunctions.Items.Add("Inventory Balances")
            lv_Select_TempFunctions.Items.Add("Category Analysis")
            lv_Select_TempFunctions.Items.Add("Group Summary")
            lv_Select_TempFunctions.Items.Add("Stock Item List")
            lv_Select_TempFunctions.Items.Add("Cost Centre")
            lv_Select_TempFunctions.Items.Add("Ledger Cost")
            lv_Select_TempFunctions.Items.Add("Category Summary")
            lv_Select_TempFunctions.Items.Add("Category")
            lv_Select_TempFunctions.Items.Add("Transactions")

            lv_Select_TempFunctions.Items.Add("Salary")
            lv_Select_TempFunctions.Items.Add("Employees")
            lv_Select_TempFunctions.Items.Add("Prof. Tax")
            lv_Select_TempFunctions.Items.Add("IT Classification")
            lv_Select_TempFunctions.Items.Add("TDS Rates")
            ' #45 - Enhancement to add 3 feature in template function like-1.GST Rates,2.Party Wise Address and GSTN and 3.UQC with Defination
            lv_Select_TempFunctions.Items.Add("GST Rates")
            lv_Select_TempFunctions.Items.Add("Party GSTIN")
            lv_Select_TempFunctions.Items.Add("GST UQC")

            lv_Select_TempFunctions.Items.Add("Transactions")
            lv_Select_TempFunctions.Items.Add("Ledger Vouchers")
            lv_Select_TempFunctions.Items.Add("Cash Transactions")
            lv_Select_TempFunctions.Items.Add("Bank Transactions")
            lv_Select_TempFunctions.Items.Add("Cost Centre Transactions")
            lv_Select_TempFunctions.Items.Add("Payroll Transactions")

            lv_Select_TempFunctions.Items.Add("Sales")
            lv_Select_TempFunctions.Items.Add("Purchases")
            lv_Select_TempFunctions.Items.Add("Duties & Taxes")
            lv_Select_TempFunctions.Items.Add("All GST Transactions")
            lv_Select_TempFunctions.Items.Add("GSTR1 Doc. Summary")              'GSTR1 Document Summary
            lv_Select_TempFunctions.Items.Add("GSTR2 HSNSAC Summary")

            lv_Select_TempFunctions.Items.Add("Bank Group Summary")

            lv_Select_TempFunctions.Items.Add("Closing")

            lv_Select_TempFunctions.Items.Add("Group Wise")
            lv_Select_TempFunctions.Items.Add("Ledger Wise")
            lv_Select_TempFunctions.Items.Add("Ledgers & Groups")
            lv_Select_TempFunctions.Items.Add("Ledgers with Groups")
            lv_Select_TempFunctions.Items.Add("Period-wise")
            lv_Select_TempFunctions.Items.Add("For Multiple Companies")

            lv_Select_TempFunctions.Items.Add("GSTR-1")
            lv_Select_TempFunctions.Items.Add("GSTR-2")
            lv_Select_TempFunctions.Items.Add("GSTR-3B")
            lv_Select_TempFunctions.Items.Add("GST e-Sugam")

            lv_Select_TempFunctions.Items.Add("Balance Sheet")
            lv_Select_TempFunctions.Items.Add("Profit & Loss")
            lv_Select_TempFunctions.Items.Add("Receipts & Payments")
            lv_Select_TempFunctions.Items.Add("Cash Flow Statement")

            lv_Select_TempFunctions.Items.Add("Sales-Vouchers")
            lv_Select_TempFunctions.Items.Add("Sales-Extract")
            lv_Select_TempFunctions.Items.Add("Sales-Columnar")
            lv_Select_TempFunctions.Items.Add("Purchase-Vouchers")
            lv_Select_TempFunctions.Items.Add("Purchase-Extract")
            lv_Select_TempFunctions.Items.Add("Purchase-Columnar")
            lv_Select_TempFunctions.Items.Add("Journal-Vouchers")
            lv_Select_TempFunctions.Items.Add("Journal-Extract")

            lv_Select_TempFunctions.Items.Add("Ratios")
            lv_Select_TempFunctions.Items.Add("Ledger Scrutiny")
            lv_Select_TempFunctions.Items.Add("Exceptions")

            lv_Select_TempFunctions.Items.Add("All")
            lv_Select_TempFunctions.Items.Add("User")
            lv_Select_TempFunctions.Items.Add("Relative Size Factor")
            lv_Select_TempFunctions.Items.Add("Repeated Transactions")
        End If

        'Default new template will be TC_Template
        Txt_NewTempName.Text = "TC_Template"
        Txt_FileName.Text = "TC_Template"
    End Sub

    ''' <summary>
    ''' Clears the globals that describe the template being built, then rebuilds the shared
    ''' DataTable with eleven columns and binds it to the grid. Any exception stops the remaining
    ''' steps without a message.
    ''' </summary>
    Private Sub Empty_Gridview_on_page_Load()
        Try
            'empty the temp sheets name
            GlobalVariable1.temp_sheetnames.Clear()

            'Empty all global variable 
            GlobalVariable1.T_ID = Nothing
            GlobalVariable1.AID = Nothing
            GlobalVariable1.Test_ID = Nothing
            GlobalVariable1.Temp_ID = 0
            GlobalVariable1.Empty_Template_Variables()

            'Empty the datatable
            GlobalVariable1.TCT_Insert_Template_Datatable.Rows.Clear()
            ' The columns must be removed before AddRange, because adding a column whose name is
            ' already in the collection throws, which would happen when the form is opened a
            ' second time.
            GlobalVariable1.TCT_Insert_Template_Datatable.Columns.Clear()
            ' Column order matters: the grid code below hides and renames columns by index, so
            ' inserting or reordering a column here changes which columns appear.
            GlobalVariable1.TCT_Insert_Template_Datatable.Columns.AddRange(New DataColumn() {New DataColumn("Function_Name", GetType(String)),
                                                                                             New DataColumn("CompanyName", GetType(String)),
                                                                                             New DataColumn("Query_SOAP_Req", GetType(String)),
                                                                                             New DataColumn("Cond", GetType(String)),
                                                                                             New DataColumn("CheckOptions", GetType(String)),
                                                                                             New DataColumn("MonthWise", GetType(String)),
                                                                                             New DataColumn("IncrVal", GetType(String)),
                                                                                             New DataColumn("VchType", GetType(String)),
                                                                                             New DataColumn("TaskDate", GetType(Date)),
                                                                                             New DataColumn("StartDate", GetType(String)),
                                                                                             New DataColumn("EndDate", GetType(String))})

            dgv_Temp_TableFlds.DataSource = GlobalVariable1.TCT_Insert_Template_Datatable

            ' Hidden by index: 2 Query_SOAP_Req, 4 CheckOptions, 5 MonthWise, 6 IncrVal, 7
            ' VchType, 9 StartDate, 10 EndDate. Only 0 Function_Name, 1 CompanyName, 3 Cond and 8
            ' TaskDate stay visible.
            dgv_Temp_TableFlds.Columns(2).Visible = False
            dgv_Temp_TableFlds.Columns(4).Visible = False
            dgv_Temp_TableFlds.Columns(5).Visible = False
            dgv_Temp_TableFlds.Columns(6).Visible = False
            dgv_Temp_TableFlds.Columns(7).Visible = False
            dgv_Temp_TableFlds.Columns(9).Visible = False
            dgv_Temp_TableFlds.Columns(10).Visible = False

            dgv_Temp_TableFlds.Columns(0).HeaderText = "Function Name"
            dgv_Temp_TableFlds.Columns(1).HeaderText = "Company Name"
            ' The Cond column is the one shown to the user as the selected options.
            dgv_Temp_TableFlds.Columns(3).HeaderText = "Select Options"
            dgv_Temp_TableFlds.Columns(8).HeaderText = "Task Date"

            dgv_Temp_TableFlds.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes the checked list behave like a single choice: each item whose text differs from the
    ''' selected item is unchecked. The match is on text, so two entries with the same name, such as
    ''' the duplicate "Transactions" entries, keep their check marks together.
    ''' </summary>
    Private Sub lv_Select_TempFunctions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv_Select_TempFunctions.SelectedIndexChanged
        Dim SelectedTempfunc As String
        Dim i As Integer

        SelectedTempfunc = lv_Select_TempFunctions.SelectedItem.ToString

        For i = 0 To (lv_Select_TempFunctions.Items.Count - 1)
            If SelectedTempfunc <> lv_Select_TempFunctions.Items.Item(i).ToString Then
                lv_Select_TempFunctions.SetItemCheckState(i, CheckState.Unchecked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the configuration for the selected function by matching its text and either showing a
    ''' modal form or calling a method on a new form instance.
    ''' </summary>
    Private Sub btn_OpenFunction_Click(sender As Object, e As EventArgs) Handles btn_OpenFunction.Click
        Dim Selected_TempFunctionName As String

        Try

            'Validate if nothing is selected
            If lv_Select_TempFunctions.SelectedItem.ToString = Nothing Then
                ErrorProvider1.SetError(lv_Select_TempFunctions, "Please Select Function Name")
                Exit Sub
            Else
                ErrorProvider1.SetError(lv_Select_TempFunctions, "")
            End If
        Catch ex As Exception
            ErrorProvider1.SetError(lv_Select_TempFunctions, "Please Select Function Name")
            Exit Sub
        End Try

        ' Excel screen updating is switched off here and is not switched back on in this handler;
        ' Cancel_Click and the FormClosed handler turn it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Selected_TempFunctionName = lv_Select_TempFunctions.SelectedItem.ToString

        ' Both sides are lower-cased, so the match ignores case. The first matching ElseIf wins,
        ' and a name that matches no branch opens nothing.
        If LCase(Selected_TempFunctionName) = LCase("General Info") Then
            Dim new_frm As New Frm_GeneralInfo

            new_frm.ShowDialog()

        ElseIf LCase(Selected_TempFunctionName) = LCase("Master Info") Then
            Dim new_frm As New Frm_MasterInfo

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Queries") Then

            Dim new_frm As New Frm_Queries

            new_frm.ShowDialog()

        ElseIf LCase(Selected_TempFunctionName) = LCase("List of Ledgers") Then
            Dim new_frm As New Frm_Ledgers

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Voucher Types") Then
            Dim new_frm As New Frm_VoucherType

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledger Groups") Then
            Dim new_frm As New Frm_VoucherGroup

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Group Config") Then
            Dim new_frm As New Frm_GroupConfig

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Expense Ledgers") Then
            Dim new_frm As New Frm_ExpenseLedgers

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Specific Expense Ledgers") Then
            Dim new_frm As New Frm_Specific_Expense_Ledgers

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Specific Ledgers") Then
            Dim new_frm As New Frm_SpecificLedgers
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Stock Summary") Then
            Dim new_frm As New Frm_StockSummaryItemwiseGroup

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Godowns") Then
        ElseIf LCase(Selected_TempFunctionName) = LCase("Item Configuration") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Inventory Balances") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Category Analysis") Then
        ElseIf LCase(Selected_TempFunctionName) = LCase("Group Summary") Then
        ElseIf LCase(Selected_TempFunctionName) = LCase("Stock Item List") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Cost Centre") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledger Cost") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Category Summary") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Category") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Salary") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Employees") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Prof. Tax") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("IT Classification") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("TDS Rates") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("GST Rates") Then
            ' #45 - Enhancement to add 3 feature in template function like-1.GST Rates,2.Party Wise Address and GSTN and 3.UQC with Defination
            Dim new_frm As New Frm_GSTRates1
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Party GSTIN") Then
            Dim bol_frm As New Frm_PartyGSTIN
            ' Unlike most branches, this one calls a method on a new form instance instead of
            ' showing it as a dialog; "Duties & Taxes", "Group Wise", "Ledger Wise" and "Ledgers &
            ' Groups" follow the same pattern.
            bol_frm.PartyGSTIN()
        ElseIf LCase(Selected_TempFunctionName) = LCase("GST UQC") Then
            Dim bol_frm As New Frm_GSTUQC
            bol_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Transactions") Then
            ' Every list entry with the text "Transactions" reaches this branch, whichever set it
            ' came from.
            Dim new_frm As New DayBook_Ledger
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledger Vouchers") Then
            Dim new_frm As New Frm_LedgerVoucherFinal
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Cash Transactions") Then
            Dim new_frm As New Frm_CashBookCol
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Bank Transactions") Then
            Dim new_frm As New Frm_BankBook
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Cost Centre Transactions") Then
            Dim new_frm As New Frm_CostCentre
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Payroll Transactions") Then
            Dim new_frm As New Frm_PayRoll_Transactions
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Sales") Then
            ' "Sales" and "Sales-Vouchers" open the same form class, and "Purchases" and
            ' "Purchase-Vouchers" do the same further down.
            Dim new_frm As New Frm_SalesReg_Basic
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Purchases") Then
            Dim new_frm As New Frm_PurcReg_Basic
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Duties & Taxes") Then
            Dim new_frm As New Frm_DutiesTaxes
            new_frm.DutiesTaxes()
        ElseIf LCase(Selected_TempFunctionName) = LCase("All GST Transactions") Then
        ElseIf LCase(Selected_TempFunctionName) = LCase("GSTR1 Doc. Summary") Then
            Dim new_frm As New Frm_GSTR1_Document_Summary
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("GSTR2 HSNSAC Summary") Then
            Dim new_frm As New Frm_GSTR2_HSNSAC_Summary
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Bank Group Summary") Then
            Dim new_frm As New Frm_BankSummary
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Closing") Then
            Dim new_frm As New Frm_TallyTrialBalance
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Group Wise") Then
            ' "Group Wise" and "Ledger Wise" share this form class; the only difference is the
            ' TransType string assigned before Load_Records is called.
            Dim new_frm As New Frm_TrialOpTrans
            new_frm.TransType = "Group"
            new_frm.Load_Records()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledger Wise") Then
            Dim new_frm As New Frm_TrialOpTrans
            new_frm.TransType = "Ledger"
            new_frm.Load_Records()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledgers & Groups") Then
            Dim new_frm As New Frm_Tally_TBReport
            new_frm.Load_Records()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledgers with Groups") Then
            Dim new_frm As New Frm_TranwithOption
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Period-wise") Then
            Dim new_frm As New Frm_TrialBalGroupItemwise
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("For Multiple Companies") Then
            Dim new_frm As New Frm_MultipleCompanyTB
            new_frm.ShowDialog()

        ElseIf LCase(Selected_TempFunctionName) = LCase("GSTR-1") Then
            Dim new_frm As New Frm_GSTR1
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("GSTR-2") Then
            Dim new_frm As New Frm_GSTR2
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("GSTR-3B") Then
            Dim new_frm As New Frm_GSTR3B
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("GST e-Sugam") Then
            Dim new_frm As New Frm_GST_eSugam
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Balance Sheet") Then
            ' The global BSPnLStatus is set before the form is created. Balance Sheet and Profit &
            ' Loss use the same form class and differ only in this value.
            BSPnLStatus = "BalanceSheet"
            Dim new_frm As New Frm_TallyBalanceSheet
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Profit & Loss") Then
            BSPnLStatus = "ProfitAndLoss"
            Dim new_frm As New Frm_TallyBalanceSheet
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Receipts & Payments") Then
            Dim new_frm As New Frm_RecPay
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Cash Flow Statement") Then

        ElseIf LCase(Selected_TempFunctionName) = LCase("Sales-Vouchers") Then
            Dim new_frm As New Frm_SalesReg_Basic
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Sales-Extract") Then
            Dim new_frm As New Frm_SalesRegType2
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Sales-Columnar") Then
            Dim new_frm As New Frm_SalesRegisters_Columnar
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Purchase-Vouchers") Then
            Dim new_frm As New Frm_PurcReg_Basic
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Purchase-Extract") Then
            Dim new_frm As New Frm_PurchaseRegType2
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Purchase-Columnar") Then
            Dim new_frm As New Frm_PurchaseRegisters_Columnar
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Journal-Vouchers") Then
            Dim new_frm As New Frm_JournalReg_Basic
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Journal-Extract") Then
            Dim new_frm As New Frm_JournalType1
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ratios") Then
            Dim new_frm As New Frm_RatioAnalysis
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Ledger Scrutiny") Then
            Dim new_frm As New Frm_Assurance_MasterInfo
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Exceptions") Then
            Dim new_frm As New Frm_Assurance_VerifyTrans
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("All") Then
            Dim new_frm As New Frm_Statistics
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("User") Then
            Dim new_frm As New Frm_UserStatistics

            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Relative Size Factor") Then

            Dim new_frm As New Frm_TCAATRSF
            new_frm.ShowDialog()
        ElseIf LCase(Selected_TempFunctionName) = LCase("Repeated Transactions") Then
            Dim new_frm As New Frm_RepeatedTrans
            new_frm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Validates the template name and location for whichever radio button is selected and stores
    ''' the name globals. It then runs the optional organisation step, copies Temp_ID into
    ''' Template_ID and closes the form.
    ''' </summary>
    Private Sub cmdRun_Click(sender As Object, e As EventArgs) Handles cmdRun.Click
        Dim wb_filename As String = Nothing
        Dim TemplateName As String = Nothing
        Dim card_name As String = Nothing
        Dim curr_directory As String

        If Rb_Default.Checked = True Then
            ' Default mode writes to a fixed per-user Templates folder built from
            ' Environment.UserName, with a trailing backslash so the file name can be appended
            ' directly.
            curr_directory = "C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\Templates" & "\"
            wb_filename = Txt_NewTempName.Text + ".xlsx"

            ' In VB a string compared with Nothing is treated as "", so an empty text box passes
            ' this test; wb_filename is then just ".xlsx", but the method exits before using it.
            If Txt_NewTempName.Text = Nothing Then
                Me.ErrorProvider1.SetError(Txt_NewTempName, "Please Enter Template Name")
                Exit Sub
            End If

            ' The progress display starts only after the cheap empty-name check, which is why each
            ' later exit in this mode calls EndProgressBar first.
            WINCER_PF.processThread.Show("validating.... Please wait")

            'Check if template file already exist in directory
            If System.IO.File.Exists(curr_directory & wb_filename) = True Then
                Me.ErrorProvider1.SetError(Txt_NewTempName, "FileName already Exist in specified Location")
                EndProgressBar()
                Exit Sub
            Else
                'Check if same name exists in the Database
                If Check_Filename_Exist_In_Database(Txt_NewTempName.Text) = True Then
                    Me.ErrorProvider1.SetError(Txt_NewTempName, "Template Name already Exist")
                    EndProgressBar()
                    Exit Sub
                End If
            End If

            ' An empty grid means no row was added to the shared table, so there is nothing to
            ' save as a template.
            If dgv_Temp_TableFlds.RowCount = 0 Then
                Me.ErrorProvider1.SetError(Txt_NewTempName, "No function has been performed to show Results")
                EndProgressBar()
                Exit Sub
            End If

        ElseIf Rb_Existing.Checked = True Then
            If Txt_ExistingLocation.Text = Nothing Then
                Me.ErrorProvider1.SetError(Txt_ExistingLocation, "Please Select a Path")
                Exit Sub
            Else
                ' A folder that already ends in a backslash gets a second one. Example: "D:\"
                ' becomes "D:\\", Contains finds the double backslash, TrimEnd strips every
                ' trailing backslash and one is added back, giving "D:\". A UNC path such as
                ' "\\srv\share" also contains a double backslash, but it is at the start, so
                ' TrimEnd leaves it unchanged.
                curr_directory = Txt_ExistingLocation.Text + "\"
                If curr_directory.Contains("\\") = True Then
                    curr_directory = curr_directory.TrimEnd("\"c)
                    curr_directory = curr_directory + "\"
                End If
                ' This is called before the file name is checked, so it runs even when the run is
                ' rejected further down. Rb_Existing_CheckedChanged reads the location back
                ' through Load_UserLocation_For_Template.
                Set_RegistryKey_For_UserLocation(curr_directory)
            End If

            If Txt_FileName.Text = Nothing Then
                Me.ErrorProvider1.SetError(Txt_FileName, "Please Enter Template Name")
                Exit Sub
            End If

            WINCER_PF.processThread.Show("validating.... Please wait")
            ' Txt_FileName is checked for empty above, before the progress display is shown.
            wb_filename = Txt_FileName.Text + ".xlsx"
            'Check if template file already exist in directory
            If System.IO.File.Exists(curr_directory & wb_filename) = True Then
                Me.ErrorProvider1.SetError(Txt_FileName, "FileName already Exist in specified Location")
                EndProgressBar()
                Exit Sub
            Else
                'Check if same name exists in the Database
                If Check_Filename_Exist_In_Database(Txt_FileName.Text) = True Then
                    Me.ErrorProvider1.SetError(Txt_FileName, "Template Name already Exist")
                    EndProgressBar()
                    Exit Sub
                End If

            End If

            ' In this mode the empty-grid error is attached to the location box, not the name box.
            If dgv_Temp_TableFlds.RowCount = 0 Then
                Me.ErrorProvider1.SetError(Txt_ExistingLocation, "No function has been performed to show Results")
                EndProgressBar()
                Exit Sub
            End If
        End If

        Try
            ' temp_CompressedFilename means something different in each mode: the template name in
            ' default mode, but the folder path in existing mode, where the name goes to TempName
            ' instead. TemplateName is the name in both cases.
            If Rb_Default.Checked = True Then
                ErrorProvider1.SetError(Txt_NewTempName, "")
                temp_CompressedFilename = Txt_NewTempName.Text
                TemplateName = temp_CompressedFilename
            ElseIf Rb_Existing.Checked = True Then
                ErrorProvider1.SetError(Txt_ExistingLocation, "")
                temp_CompressedFilename = Txt_ExistingLocation.Text
                TempName = Txt_FileName.Text
                TemplateName = TempName
            End If
            ' The organisation dialog receives the template name and the current Temp_ID, which
            ' the load routine resets to 0.
            If Chk_EnterpriseInfo.Checked = True Then
                Dim new_frm As New Temp_Frm_OrganizationCreation
                new_frm.lbl_TemplateName.Text = TemplateName
                new_frm.lbl_Temp_Id.Text = Temp_ID
                new_frm.ShowDialog()
                Try
                    ' Alerts are turned off so that deleting the sheet left active after the
                    ' dialog closes does not ask for confirmation. The Finally block turns them
                    ' back on even if the delete or the save fails.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            End If
        Catch ex As Exception

        End Try

        Try
            ' If neither radio button is checked, wb_filename is still Nothing, Replace throws,
            ' and the empty Catch swallows the exception.
            card_name = wb_filename.Replace(".xlsx", "")
        Catch ex As Exception

        End Try
        Try

        Catch ex As Exception

        End Try

        'Save the id in the global variable which will be used in access code
        Template_ID = Temp_ID

        ' The Run path closes the progress display here even when the organisation step failed,
        ' because the Try blocks above swallow their errors.
        EndProgressBar()

        ' Closing raises FormClosed, which switches Excel screen updating back on.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the template table has at least one row with this name and Test_Type '1'.
    ''' The loop only sets the flag, so one match and several matches give the same result.
    ''' </summary>
    Private Function Check_Filename_Exist_In_Database(Filename As String) As Boolean
        Dim retval As Boolean = False
        Dim reader As OleDbDataReader
        Dim sqltemp As String = Nothing
        ' The template database is an Access file opened through the ACE OLEDB provider, at a
        ' fixed path under ProgramData.
        Dim ConnectionString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;"

        Using dbConnection As New OleDbConnection(ConnectionString)
            dbConnection.Open()
            sqltemp = "Select lcase(Template_Name) from TCT_Template_Creation where [Template_Name] = lcase(?) and [Test_Type] = '1'"

            Using dbCommand As New OleDbCommand(sqltemp)
                dbCommand.Connection = dbConnection
                ' OleDb binds parameters by position to each '?', so the name given here is not
                ' used for matching. A Nothing file name is sent as an empty string instead of a
                ' null value.
                dbCommand.Parameters.AddWithValue("@Filename", If(Filename, String.Empty))

                ' The reader is not in a Using block; Close below releases it before the command
                ' and connection are disposed.
                reader = dbCommand.ExecuteReader()

                While reader.Read()
                    retval = True
                End While

                reader.Close()
            End Using
        End Using

        Return retval
    End Function

    ''' <summary>
    ''' Abandons the template: TCTemp is set to "No", and each result sheet recorded for this
    ''' session is deleted and removed from the list before Excel screen updating is restored.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        TCTemp = "No"

        'Delete the temp name seperate sheets.
        Delete_SeperateSheet_for_Results(temp_sheetnames.Count)

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes the result sheets the template's functions made (the first SheetCount names of
    ''' temp_sheetnames) and forgets them. A sheet already gone is skipped.
    ''' </summary>
    Private Sub Delete_SeperateSheet_for_Results(ByVal SheetCount As Integer)
        ' Alerts are turned off so that Excel does not ask for confirmation for each sheet
        ' deleted.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The loop runs backwards because RemoveAt moves later items down. With a count of 3, i
        ' goes 2, 1, 0, and each index is still valid when it is read.
        For i As Integer = SheetCount - 1 To 0 Step -1
            Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(CStr(temp_sheetnames(i))).Delete
            Catch ex As Exception
            End Try
            ' The name is removed even when the delete failed, so the list ends up shorter by
            ' SheetCount entries in every case.
            temp_sheetnames.RemoveAt(i)
        Next
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button being checked and unchecked, so the groups change
    ''' only when this button becomes checked.
    ''' </summary>
    Private Sub Rb_Default_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Default.CheckedChanged
        If Rb_Default.Checked = True Then
            Grp_Default.Visible = True
            Grp_Existing.Visible = False
        End If
    End Sub

    Private Sub Rb_Existing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Existing.CheckedChanged
        If Rb_Existing.Checked = True Then
            Grp_Existing.Visible = True
            Grp_Default.Visible = False
            Try
                ' Fills the location box with the folder stored by an earlier run; if loading it
                ' fails, the box keeps its current text.
                Txt_ExistingLocation.Text = Load_UserLocation_For_Template()
            Catch ex As Exception
            End Try

        End If
    End Sub

    Private Sub Btn_Selectpath_Click(sender As Object, e As EventArgs) Handles Btn_Selectpath.Click
        ' If the dialog is cancelled, the location box is left as it was.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Txt_ExistingLocation.Text = FolderBrowserDialog1.SelectedPath
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected template row together with its result sheet. Grid row n is taken to
    ''' belong to temp_sheetnames(n), so both are removed at the same index to keep them aligned.
    ''' </summary>
    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click
        Try
            Dim list As New ArrayList
            If dgv_Temp_TableFlds.SelectedRows.Count > 0 Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' CurrentCell gives the row index; the CellClick handler keeps the selected row on
                ' that same row, so the index and SelectedRows(0) refer to one row.
                Dim row_index As Integer = dgv_Temp_TableFlds.CurrentCell.RowIndex
                Dim cellIndex_Func_name As Integer = 3
                Dim Sheet_Name As String = Convert.ToString(dgv_Temp_TableFlds.Rows(row_index).Cells(cellIndex_Func_name).Value)
                For Each sh As Object In Globals.ThisAddIn.Application.ActiveWorkbook.Sheets
                    ' Sheet names are compared case-insensitively, and only the first sheet that
                    ' matches is deleted.
                    If String.Equals(CStr(sh.Name), CStr(temp_sheetnames(row_index)), StringComparison.OrdinalIgnoreCase) Then
                        sh.Delete()
                        Exit For
                    End If
                Next
                ' The list entry is removed even when no sheet matched, so the list and the grid
                ' stay the same length.
                temp_sheetnames.RemoveAt(row_index)
                dgv_Temp_TableFlds.Rows.Remove(dgv_Temp_TableFlds.SelectedRows.Item(0))
            Else
                MessageBox.Show("Please select atleast one row for delete", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Alerts are turned back on in every case, including the error path above.
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Turns Excel screen updating back on however the form closes, including Run, Cancel and the
    ''' window's close button.
    ''' </summary>
    Private Sub Frm_TC_AddFunctionsToScheduler_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns a click on any cell into a selection of that row only, which Btn_Delete relies on when
    ''' it reads CurrentCell and SelectedRows.
    ''' </summary>
    Private Sub dgv_Temp_TableFlds_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Temp_TableFlds.CellClick
        If dgv_Temp_TableFlds.RowCount > 0 Then
            Dim row_index As Integer = dgv_Temp_TableFlds.CurrentCell.RowIndex
            dgv_Temp_TableFlds.ClearSelection()
            dgv_Temp_TableFlds.Rows(row_index).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Resets the global re-run settings: each scalar is set to Nothing and the selected-field list
    ''' is cleared in place, so that list must already exist when this runs.
    ''' </summary>
    Private Sub Empty_Global_Variables_In_Rerun_OK_Click()
        gReFirstFld = Nothing
        gReSecFld = Nothing
        gReMinVal = Nothing
        gReMaxVal = Nothing
        gReIncrVal = Nothing
        gRePeriodType = Nothing
        gReCondtoDisp = Nothing
        gReActualcond = Nothing
        gReRunTaskFilePath = Nothing
        gReRunTaskFileName = Nothing
        gCFTopLastOptions = Nothing
        gReRngFrom = Nothing
        gReRngTo = Nothing
        gReGroupBy = Nothing
        gReintFld = Nothing
        gRESelFld_ToDis.Clear()
    End Sub
End Class
