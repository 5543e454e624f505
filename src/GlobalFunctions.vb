' Holds the shared helpers that the add-in's forms and ribbon call. They send analytics events,
' check a voucher sheet against the accounting program's masters and write remarks beside the
' data, and count function use in an OLE DB audit table. They also post master XML and tally its
' reply, run ODBC queries into new sheets, and provide one-line launchers that click ribbon
' buttons. TallyPushData_Masters shares dgv_StatsMasters and exitStatusG with the master import
' flow, so an integrated import gathers counts over several calls and checks the stop flag
' afterwards. Format_QueryMasterSheet works on whatever sheet is active, so it suits the sheet
' that QueryMaster_ToNewSheet has just added and left active.
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Shared helpers of the add-in that the forms and the ribbon call unqualified: import statistics,
''' analytics, pushing master XML to the accounting program, the most-used-function counter, and
''' the launchers that Search and Run dispatches to the ribbon jobs.
''' </summary>
Public Module GlobalFunctions

    ''' <summary>Name / Action / Count rows of an integrated masters import, filled by each master's push.</summary>
    Public dgv_StatsMasters As New DataTable
    ''' <summary>Set by a master import when it stops (push failed, or only XML was written).</summary>
    Public exitStatusG As Boolean = False
    ''' <summary>
    ''' ValidateWorksheetIsNotEmpty resets this before each check, so it only reflects the sheet
    ''' that was active at the last call.
    ''' </summary>
    Public workSheetNotEmpty As Boolean = False
    Public FavouriteMenuSelectedList As New List(Of String)
    Public FavouriteFunctionSelectedList As New List(Of String)
    Public FavouriteFunctionSelectedTag As New List(Of String)

    Public Structure CurrentDate
        Dim Day As String
        Dim Month As String
        Dim Year As String
    End Structure

    ''' <summary>
    ''' Sends one analytics event. Every failure (no network, placeholder token) is swallowed, as the
    ''' ribbon handlers expect of their telemetry.
    ''' </summary>
    Public Async Function Add_MixPanel(EventName As String, GroupName As String, MenuName As String) As Task
        Try
            ' A new client is built for each event, so no client state carries over between calls.
            Dim client As New MixpanelAnalytics.MixpanelClient(Mixpanel_TokenId)
            ' The await sits inside the Try, so a failure that surfaces while the send is still
            ' running is swallowed too. Environment.UserName is the user id, so each Windows login
            ' counts as one user, and Group and Menu travel as event properties.
            Await client.TrackEventAsync(EventName, Environment.UserName, New Dictionary(Of String, Object) From {{"Group", GroupName}, {"Menu", MenuName}})
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>Reads a date cell's text in the current culture.</summary>
    Public Function CurrentDate_For_Date_format(ByVal VchDate As String) As Date
        ' CDate throws when the text cannot be read as a date in the current culture, for example
        ' an empty string. ValidateAccountingVouchers relies on that throw to flag an invalid
        ' date.
        Return CDate(VchDate)
    End Function

    ''' <summary>
    ''' Checks the accounting vouchers of a voucher sheet against the accounting program: a valid
    ''' date, a known voucher type, known ledgers and debits equal to credits for each voucher
    ''' (only the type in Validate_VchType unless it is "All VchType"). Faulty cells are coloured
    ''' and each row gets its remarks in a "Validation Remarks" column after the data. Returns the
    ''' number of faulty vouchers.
    ''' </summary>
    Public Function ValidateAccountingVouchers(ByVal sheetName As String) As Integer
        ' Any exception not caught inside ends the run without the summary message. The function
        ' then yields Integer's default 0.
        Try
            Dim columnOf As Dictionary(Of String, Integer) = Nothing
            ' ReadVoucherSheet gives one DataRow per sheet row, with that row's sheet number in
            ' "ExcelRow". columnOf is looked up by field name to find the sheet column that
            ' markCell colours.
            Dim dt As DataTable = AccountingVoucherSheets.ReadVoucherSheet(sheetName, columnOf)
            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName)
            Dim ledgers As HashSet(Of String) = Nothing
            Dim vchTypes As HashSet(Of String) = Nothing
            ' If the master names cannot be read, ledgers and vchTypes stay Nothing. The checks
            ' against those lists are then skipped, while the blank-name, date and balance checks
            ' still run.
            Try
                ledgers = AccountingVoucherSheets.MasterNames("Ledger")
                vchTypes = AccountingVoucherSheets.MasterNames("VoucherType")
            Catch ex As Exception
                MessageBox.Show("Unable to connect to Tally. Ledgers and voucher types are not checked.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            ' The remarks go in the column after the used range's column count. For example, data
            ' in A:F gives six columns, so the remarks land in column 7 (G), with the header in
            ' row 1.
            Dim remarksCol As Integer = sheet.UsedRange.Columns.Count + 1
            sheet.Cells(1, remarksCol).Value = "Validation Remarks"
            Dim checkedCount As Integer = 0
            Dim faultyCount As Integer = 0
            ' markCell colours the cell of a field on a row's own sheet row, and does nothing when
            ' the sheet has no column for that field. 255 is pure red in Excel's colour value.
            Dim markCell = Sub(dr As DataRow, field As String)
                               If columnOf.ContainsKey(field) Then sheet.Cells(CInt(dr("ExcelRow")), columnOf(field)).Interior.Color = 255
                           End Sub
            ' Each group that GroupVouchers returns is checked as one voucher. Its first row
            ' carries the voucher-level remarks: date, type and balance.
            For Each v As List(Of DataRow) In AccountingVoucherSheets.GroupVouchers(dt)
                Dim vchType As String = AccountingVoucherSheets.FirstOf(v, "VchType")
                ' A voucher is skipped when a specific type is selected and its type differs,
                ' compared case-insensitively, so "sales" selects "Sales". When Validate_VchType
                ' is Nothing or "All VchType", every voucher is checked.
                If Validate_VchType IsNot Nothing AndAlso Validate_VchType <> "All VchType" AndAlso Not String.Equals(vchType, Validate_VchType, StringComparison.OrdinalIgnoreCase) Then Continue For
                checkedCount += 1
                ' Every row of the voucher gets an entry, even an empty one, so each row later
                ' receives a remark cell, "Valid" when nothing was found.
                Dim remarks As New Dictionary(Of DataRow, List(Of String))
                For Each dr As DataRow In v
                    remarks(dr) = New List(Of String)
                Next
                Dim first As DataRow = v(0)
                Try
                    ' Only the value FirstOf gives for the voucher is parsed. The parsed date is
                    ' thrown away, because only the throw matters here.
                    CurrentDate_For_Date_format(AccountingVoucherSheets.FirstOf(v, "Date"))
                Catch ex As Exception
                    remarks(first).Add("Invalid date")
                    markCell(first, "Date")
                End Try
                ' A blank type is always reported. A non-blank type is checked against the master
                ' list only when that list could be read.
                If vchType = "" OrElse (vchTypes IsNot Nothing AndAlso Not vchTypes.Contains(vchType)) Then
                    remarks(first).Add("Voucher type '" & vchType & "' does not exist")
                    markCell(first, "VchType")
                End If
                ' Decimal keeps decimal fractions exact. For example, debits 100.10 and 0.20 total
                ' exactly 100.30 and match a credit of 100.30, where Double sums could differ in
                ' the last digit.
                Dim dr_Total As Decimal = 0
                Dim cr_Total As Decimal = 0
                For Each dr As DataRow In v
                    Dim ledger As String = dr("Ledger").ToString()
                    If ledger = "" Then
                        remarks(dr).Add("Ledger name is blank")
                        markCell(dr, "Ledger")
                    ElseIf ledgers IsNot Nothing AndAlso Not ledgers.Contains(ledger) Then
                        remarks(dr).Add("Ledger '" & ledger & "' does not exist")
                        markCell(dr, "Ledger")
                    End If
                    ' AmountOf turns each cell into a Decimal, so debits and credits are summed
                    ' per voucher across all of its rows.
                    dr_Total += AccountingVoucherSheets.AmountOf(dr("Debit"))
                    cr_Total += AccountingVoucherSheets.AmountOf(dr("Credit"))
                Next
                ' An imbalance is one remark on the first row, but every row's Debit and Credit
                ' cells are coloured, so the whole voucher stands out.
                If dr_Total <> cr_Total Then
                    remarks(first).Add("Debit " & dr_Total & " and credit " & cr_Total & " do not match")
                    For Each dr As DataRow In v
                        markCell(dr, "Debit")
                        markCell(dr, "Credit")
                    Next
                End If
                ' This counts vouchers, not rows, so a voucher with three faulty rows adds 1.
                If remarks.Values.Any(Function(l) l.Count > 0) Then faultyCount += 1
                For Each kv As KeyValuePair(Of DataRow, List(Of String)) In remarks
                    ' Remarks join in the order they were added. For example, a first row with an
                    ' unreadable date and a blank ledger shows "Invalid date; Ledger name is
                    ' blank".
                    sheet.Cells(CInt(kv.Key("ExcelRow")), remarksCol).Value = If(kv.Value.Count = 0, "Valid", String.Join("; ", kv.Value))
                Next
            Next
            MessageBox.Show("Vouchers validated : " & checkedCount & vbNewLine & "Vouchers with errors : " & faultyCount, "T-CAAT", MessageBoxButtons.OK,
                            If(faultyCount = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))
            Return faultyCount
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>Sets workSheetNotEmpty: True when the active sheet holds any value.</summary>
    Public Sub ValidateWorksheetIsNotEmpty()
        ' This is reset before the Try, so a failed check leaves the flag False rather than the
        ' value from an earlier sheet.
        workSheetNotEmpty = False
        Try
            ' CountA counts every non-empty cell of the sheet, including formulas that return
            ' text, so one such cell makes the sheet count as not empty.
            workSheetNotEmpty = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Cells) <> 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Writes a resource's bytes to a file, through ThisAddIn.SavefromResources.</summary>
    Public Sub SavefromResources(ByVal filepath As String, ByVal file As Object)
        Globals.ThisAddIn.SavefromResources(filepath, file)
    End Sub

    ''' <summary>
    ''' Counts one use of a function in eCAAT_MostUsedFunctions (the table Search and Run lists the
    ''' most and last used functions from). A missing database or row is ignored.
    ''' </summary>
    Public Sub lanraVik_UpdateMostUsedFunctions(ByVal FunctionName As String, ByVal MenuName As String, ByVal PanelName As String)
        Try
            ' The audit database connection string comes from GetConnectionStringAudit. Any
            ' failure to open it is absorbed by the surrounding Try.
            Using Conn As New OleDbConnection(GetConnectionStringAudit)
                Conn.Open()
                ' OLE DB binds "?" markers by position, not by name. The three AddWithValue calls
                ' must therefore stay in the order LastUsed, Function_Name, Panel. Only an
                ' existing row is incremented; no row is inserted.
                Using cmd As New OleDbCommand("Update [eCAAT_MostUsedFunctions] set [NoOfOccurance] = [NoOfOccurance] + 1, [LastUsed] = ? where [Function_Name] = ? and [Panel] = ?", Conn)
                    ' Now is the local date and time, so LastUsed orders the last-used list by
                    ' local clock.
                    cmd.Parameters.AddWithValue("@LastUsed", Now)
                    cmd.Parameters.AddWithValue("@Function_Name", FunctionName)
                    cmd.Parameters.AddWithValue("@Panel", PanelName)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A second public name for the same counter. It forwards all three arguments unchanged.
    ''' </summary>
    Public Sub e2TSoft_UpdateMostUsedFunctions(ByVal FunctionName As String, ByVal MenuName As String, ByVal PanelName As String)
        lanraVik_UpdateMostUsedFunctions(FunctionName, MenuName, PanelName)
    End Sub

    ''' <summary>
    ''' Posts a master import envelope to the accounting program, like the import forms' own
    ''' TallyPushData. In an integrated import (all True) the non-zero counts go to
    ''' dgv_StatsMasters under MasterName; otherwise they are shown. A failed post or a reply with
    ''' errors sets exitStatusG.
    ''' </summary>
    Public Sub TallyPushData_Masters(ByVal XMLData As String, ByVal MasterName As String, ByVal all As Boolean)
        Dim reply As String
        Try
            ' XMLData is handed over through the shared RequestXML before the parameterless
            ' Response_TallyRequest call, so these two lines must stay in this order.
            RequestXML = XMLData
            reply = Response_TallyRequest()
            HttpReplace()
        Catch ex As Exception
            ' EndPrb is called on each of the three exit paths: connection failure, success and a
            ' reply with errors.
            EndPrb()
            exitStatusG = True
            MessageBox.Show("Unable to connect to Tally. Please check that Tally is running.", MasterName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Leaving here is what keeps reply from being read when no reply was received.
            Exit Sub
        End Try
        Dim summary As String = ""
        ' A reply counts as clean only when it has no LINEERROR element and its ERRORS value does
        ' not start with 1 to 9. So "<ERRORS>0" passes, while "<ERRORS>2" or "<ERRORS>10" goes to
        ' the error branch.
        If InStr(reply, "<LINEERROR>") = 0 And Not System.Text.RegularExpressions.Regex.IsMatch(reply, "<ERRORS>[1-9]") Then
            Try
                Dim Ds As New DataSet
                ' ReadXml infers tables from the reply's elements, and Tables(0) is the first one
                ' inferred. A reply it cannot parse is swallowed, leaving the summary as far as it
                ' got.
                Ds.ReadXml(New StringReader(reply))
                For Each row As DataRow In Ds.Tables(0).Rows
                    For Each action As String In {"Created", "Altered", "Combined", "Ignored", "Deleted"}
                        ' Zero counts are left out. For example, a row with Created 3 and Altered
                        ' 0 adds only the line "Created :3".
                        If row.Table.Columns.Contains(action) AndAlso row(action).ToString <> "0" Then
                            summary = summary & action & " :" & row(action).ToString & vbCrLf
                            If all Then
                                ' The statistics table gets its columns on first use, so it can
                                ' gather rows from several masters in one integrated import.
                                If dgv_StatsMasters.Columns.Count = 0 Then
                                    dgv_StatsMasters.Columns.Add("Name", GetType(String))
                                    dgv_StatsMasters.Columns.Add("Action", GetType(String))
                                    dgv_StatsMasters.Columns.Add("Count", GetType(Integer))
                                End If
                                ' The count arrives as text and is converted into the Integer
                                ' Count column when the row is added.
                                dgv_StatsMasters.Rows.Add(MasterName, action, row(action).ToString)
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            EndPrb()
            ' Outside an integrated import the summary is shown at once. If every count was zero,
            ' the message box is empty.
            If Not all Then MessageBox.Show(summary, MasterName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            EndPrb()
            exitStatusG = True
            Dim errs As String = ""
            ' The lazy ".*?" takes each LINEERROR element separately, so two errors give two
            ' lines. "." does not cross line breaks, so an error text spanning lines is not
            ' matched.
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(reply, "<LINEERROR>(.*?)</LINEERROR>")
                errs = errs & m.Groups(1).Value & vbCrLf
            Next
            MessageBox.Show("Errors found while importing " & MasterName & vbCrLf & errs, MasterName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ' Launchers of Search and Run: each runs the job of the ribbon button of the same function.
    Public Sub E2TallySoft_DCT_HarmoniseSheet()
        ' PerformClick raises the button's Click event, so the launched job runs through the same
        ' handler and checks as a click on the ribbon.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_HarmoniseSheet.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_SalesReturns()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesReturns.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_PurchasesReturns()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseReturns.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_ServicesJvs()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ServicesJVs.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_BankCash()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BankCash.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_RctAndPymt()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ReceiptPayment.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_Salaries()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Salaries.PerformClick()
    End Sub
    Public Sub E2TallySoft_DCT_MapVouchers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MapVouchers.PerformClick()
    End Sub
    Public Sub E2TallySoft_SampleTemp_Masters()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MastersTemplate.PerformClick()
    End Sub
    Public Sub E2TallySoft_SampleTemp_Vouchers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_VouchersTemplate.PerformClick()
    End Sub
    Public Sub E2TallySoft_SampleTemp_DataConversion()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DataConversion.PerformClick()
    End Sub
    Public Sub E2TallySoft_Import_Masters()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ImportMasters.PerformClick()
    End Sub
    Public Sub E2TallySoft_Import_Vouchers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ImportVouchers.PerformClick()
    End Sub
    Public Sub T_CAAT_Open_Tally()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Open_Tally.PerformClick()
    End Sub
    Public Sub T_CAAT_SampleData()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TestData.PerformClick()
    End Sub
    Public Sub T_CAAT_IndexSheets()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_IndexSheet.PerformClick()
    End Sub
    Public Sub T_CAAT_Master_Info()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MasterInfo.PerformClick()
    End Sub
    Public Sub T_CAAT_Queries()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Queries.PerformClick()
    End Sub
    Public Sub T_CAAT_DebtorFollowUp()
        ' This button and a few later ones do not use the Mnu_TCAAT_ prefix, so a search on that
        ' prefix alone misses them.
        Globals.Ribbons.Ribbon1.Mnu_DebtorsFollowUp.PerformClick()
    End Sub
    Public Sub T_CAAT_DB_Transactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DBTransactions.PerformClick()
    End Sub
    Public Sub T_CAAT_Bill_wise_Transactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BillWiseTransactions.PerformClick()
    End Sub
    Public Sub T_CAAT_Ledger_Vouchers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerVouchers.PerformClick()
    End Sub
    Public Sub T_CAAT_Cash_Bank_Transactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BankCashTransaction.PerformClick()
    End Sub
    Public Sub T_CAAT_Bank_Group_Summary()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BankGroupSummary.PerformClick()
    End Sub
    Public Sub T_CAAT_ConsolidateLedgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ConsolidateLegders.PerformClick()
    End Sub
    Public Sub T_CAAT_Closing_Ledger_Balances()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ClosingLedgerBalances.PerformClick()
    End Sub
    Public Sub T_CAAT_Transactions_Summary_Group_Wise()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GroupWise.PerformClick()
    End Sub
    Public Sub T_CAAT_Transactions_Summary_Ledger_Wise()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerWise.PerformClick()
    End Sub
    Public Sub T_CAAT_Ledgers_with_Groups()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgersWithGroups.PerformClick()
    End Sub
    Public Sub T_CAAT_Period_wise()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PeriodWise.PerformClick()
    End Sub
    Public Sub T_CAAT_For_Multiple_Companies()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MultipleCompanies.PerformClick()
    End Sub
    Public Sub T_CAAT_List_of_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ListOfLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Ledger_Groups()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerGroups.PerformClick()
    End Sub
    Public Sub T_CAAT_Group_Config()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GroupConfig.PerformClick()
    End Sub
    Public Sub T_CAAT_Revenue_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_RevenueLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Specific_Revenue_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SpecificRevenueLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Expense_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ExpenseLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Specific_Expense_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SpecificExpenseLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Specific_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SpecificLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_GST_related_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GSTRelatedLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Voucher_Types()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_VoucherTypes.PerformClick()
    End Sub
    Public Sub T_CAAT_Inv_Transactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_InventoryTransactions.PerformClick()
    End Sub
    Public Sub T_CAAT_Stock_Summary()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockSummary.PerformClick()
    End Sub
    Public Sub T_CAAT_Item_Configuration()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ItemConfiguration.PerformClick()
    End Sub
    Public Sub T_CAAT_Inventory_Balances()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_InventoryBalances.PerformClick()
    End Sub
    Public Sub T_CAAT_Category_Analysis()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CategoryAnalysis.PerformClick()
    End Sub
    Public Sub T_CAAT_Group_Summary()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_GroupSummary.PerformClick()
    End Sub
    Public Sub T_CAAT_Stock_Item_Details()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockItemDetails.PerformClick()
    End Sub
    Public Sub T_CAAT_Stock_Item_List()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockItemList.PerformClick()
    End Sub
    Public Sub T_CAAT_Stock_Group_Details()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_StockGroupDetails.PerformClick()
    End Sub
    Public Sub T_CAAT_Godowns()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Godowns.PerformClick()
    End Sub
    Public Sub T_CAAT_CC_Transactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CCTransactions.PerformClick()
    End Sub
    Public Sub T_CAAT_Cost_Centre()
        ' The launcher and button names differ here (Cost_Centre against BreakUp_CostCentre). A
        ' rename must be matched by hand rather than by name.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_BreakUp_CostCentre.PerformClick()
    End Sub
    Public Sub T_CAAT_Ledger_Cost()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_LedgerCost.PerformClick()
    End Sub
    Public Sub T_CAAT_Category_Summary()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CategorySummary.PerformClick()
    End Sub
    Public Sub T_CAAT_Category()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CC_Category.PerformClick()
    End Sub
    Public Sub T_CAAT_PR_Transactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PayrollTransaction.PerformClick()
    End Sub
    Public Sub T_CAAT_Salary()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Salary.PerformClick()
    End Sub
    Public Sub T_CAAT_List()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_List.PerformClick()
    End Sub
    Public Sub T_CAAT_Prof_Tax()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ProfTax.PerformClick()
    End Sub
    Public Sub T_CAAT_Classification()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Classification.PerformClick()
    End Sub
    Public Sub T_CAAT_TDS_Rates()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TDSRates.PerformClick()
    End Sub
    Public Sub T_CAAT_Balance_Sheet()
        ' The button name lacks the Mnu_TCAAT_ prefix, like the Profit and Loss button below.
        Globals.Ribbons.Ribbon1.Mnu_BalanceSheet.PerformClick()
    End Sub
    Public Sub T_CAAT_Profit_Loss()
        Globals.Ribbons.Ribbon1.Mnu_ProfitAndLoss.PerformClick()
    End Sub
    Public Sub T_CAAT_Sales_Register_Registers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesRegisters.PerformClick()
    End Sub
    Public Sub T_CAAT_Sales_Register_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Sales_Register_AllOrders()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SalesAllOrders.PerformClick()
    End Sub
    Public Sub T_CAAT_Purchase_Register_Registers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseRegisters.PerformClick()
    End Sub
    Public Sub T_CAAT_Purchase_Register_Ledgers()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseLedgers.PerformClick()
    End Sub
    Public Sub T_CAAT_Purchase_Register_AllOrders()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_PurchaseAllOrders.PerformClick()
    End Sub
    Public Sub T_CAAT_OtherRegister_Contra()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherContra.PerformClick()
    End Sub
    Public Sub T_CAAT_OtherRegister_CreditNote()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherCreditNote.PerformClick()
    End Sub
    Public Sub T_CAAT_OtherRegister_DebitNote()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherDebitNote.PerformClick()
    End Sub
    Public Sub T_CAAT_OtherRegister_Journal()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherJournal.PerformClick()
    End Sub
    Public Sub T_CAAT_OtherRegister_Payment()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherPayment.PerformClick()
    End Sub
    Public Sub T_CAAT_OtherRegister_Receipt()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_OtherReceipt.PerformClick()
    End Sub
    Public Sub TCAAT_SalesRegisters4Zen()
        Globals.Ribbons.Ribbon1.Mnu_SalesReg4Zen.PerformClick()
    End Sub
    Public Sub T_CAAT_AuditSummaries()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AuditSummaries.PerformClick()
    End Sub
    Public Sub T_CAAT_Compliances()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Compliances.PerformClick()
    End Sub
    Public Sub T_CAAT_Exceptions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Exceptions.PerformClick()
    End Sub
    Public Sub T_CAAT_ContraBalances()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ContraBalance.PerformClick()
    End Sub
    Public Sub T_CAAT_CashTransactions()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CashTransactions.PerformClick()
    End Sub
    Public Sub T_CAAT_MISDetails()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_MISDetails.PerformClick()
    End Sub
    Public Sub T_CAAT_DailyBreakup()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_DailyBreakup.PerformClick()
    End Sub
    Public Sub T_CAAT_Ratios()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Ratios.PerformClick()
    End Sub
    Public Sub T_CAAT_for_CrossTab()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_CrossTab.PerformClick()
    End Sub
    Public Sub T_CAAT_for_Sparklines()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_Sparklines.PerformClick()
    End Sub
    Public Sub T_CAAT_All()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AllVouchers.PerformClick()
    End Sub
    Public Sub T_CAAT_User()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_AllUsers.PerformClick()
    End Sub
    Public Sub T_CAAT_Relative_Size_Factor()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_RelativeSizeFactor.PerformClick()
    End Sub
    Public Sub T_CAAT_Patterns()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ValidatePatterns.PerformClick()
    End Sub
    Public Sub T_CAAT_GSTIN()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ValidateGSTIN.PerformClick()
    End Sub
    Public Sub TCAAT_FilterAndExtract()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_FilterAndExtract.PerformClick()
    End Sub
    Public Sub TCAAT_TrimMaster()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_TrimMasters.PerformClick()
    End Sub
    Public Sub TCAAT_AIPoweredTallyReport()
        ' The launcher name and the button name describe the same job differently, so both must be
        ' searched when renaming.
        Globals.Ribbons.Ribbon1.Mnu_NaturalLang2TallySQL.PerformClick()
    End Sub
    Public Sub T_CAAT_ImportLog()
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_ImportLog.PerformClick()
    End Sub
    Public Sub T_CAAT_Search_and_Run()
        ' Search and Run can launch itself, which opens it again the same way as its ribbon
        ' button.
        Globals.Ribbons.Ribbon1.Mnu_TCAAT_SearchAndRun.PerformClick()
    End Sub
    ''' <summary>
    ''' Runs Sql (each "?" takes the next of Values: strings as text, anything else as a number)
    ''' against the accounting system's ODBC source and lays the result from A1 of a new sheet
    ''' named SheetName after the active one. When the accounting system cannot be reached it says
    ''' so and returns False, adding no sheet.
    ''' </summary>
    Public Function QueryMaster_ToNewSheet(Sql As String, Values As Object(), SheetName As String) As Boolean
        ' Both objects are late-bound ADO COM objects. They are declared before the Try so the
        ' recordset stays reachable for the query table after it.
        Dim Conn As Object = Nothing
        Dim Rs As Object = Nothing
        Try
            Conn = CreateObject("ADODB.Connection")
            ' The DSN must match the process bitness, because ODBC drivers load in-process. A
            ' 4-byte IntPtr means a 32-bit process and the 32-bit DSN; otherwise the 64-bit one is
            ' used.
            If IntPtr.Size = 4 Then
                Conn.Open("DSN=TallyODBC_9000;")
            Else
                Conn.Open("DSN=TallyODBC64_9000;")
            End If
            Dim Cmd As Object = CreateObject("ADODB.Command")
            Cmd.ActiveConnection = Conn
            Cmd.CommandText = Sql
            ' Parameters are appended in array order, which must match the order of the "?"
            ' markers in Sql.
            For Each Value As Object In Values
                ' Type 200 is adVarChar and 5 adDouble; direction 1 is adParamInput.
                If TypeOf Value Is String Then
                    ' The declared size is the string's own length, so "Cash" is sent with size 4.
                    Cmd.Parameters.Append(Cmd.CreateParameter("Value", 200, 1, CStr(Value).Length, Value))
                Else
                    ' Every non-string value is sent as an 8-byte double, so an Integer 5 arrives
                    ' as 5.0.
                    Cmd.Parameters.Append(Cmd.CreateParameter("Value", 5, 1, 8, Value))
                End If
            Next
            Rs = CreateObject("ADODB.Recordset")
            ' 3 is adUseClient; in Open, 1 is adOpenKeyset and 3 is adLockOptimistic.
            Rs.CursorLocation = 3
            ' The command object is the source, so the recordset uses the command's connection and
            ' parameters. The missing second argument leaves the connection to the command.
            Rs.Open(Cmd, Type.Missing, 1, 3)
        Catch ex As Exception
            ' The failure path restores screen updating and ends the progress bar before telling
            ' the user, so the workbook is not left frozen.
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
        ' HttpReplace also runs on success, and a failure here does not stop the sheet from being
        ' made.
        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' Adding a sheet makes it the active one, which is why every following call addresses
        ' ActiveSheet.
        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
        Try
            ' If the name from ListOfSheetNames cannot be set, for example because a sheet already
            ' has that name, Excel's default name stays.
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(SheetName)
        Catch ex As Exception
        End Try
        Try
            Delimiters()
        Catch ex As Exception
        End Try
        ' The query table takes the open recordset as its source and writes the field names as row
        ' 1 with the data from A1 down.
        Dim Table As Microsoft.Office.Interop.Excel.QueryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Rs, Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
        Table.Refresh()
        ' The connection is closed only after Refresh has written the rows to the sheet.
        Conn.Close()
        Return True
    End Function

    ''' <summary>
    ''' Formats the active sheet the query table has just filled, as the master exports do: "$"
    ''' stripped from the headers, bold frozen header row, AutoFilter, and the named amount columns
    ''' right aligned in Comma style. An empty result leaves "No Records Found".
    ''' </summary>
    Public Sub Format_QueryMasterSheet(AmountHeaders As String())
        ' This late-bound reference lets the property calls below go without interop casts.
        Dim Sheet As Object = Globals.ThisAddIn.Application.ActiveSheet
        ' The column count is taken once, before any clearing, so both header loops walk the same
        ' columns.
        Dim lCol As Integer = Sheet.UsedRange.Columns.Count
        For iCol As Integer = 1 To lCol
            ' Appending "" turns an empty header cell into "", so CStr never sees Nothing. For
            ' example, "$Amount" becomes "Amount".
            Sheet.Cells(1, iCol).Value = CStr(Sheet.Cells(1, iCol).Value & "").Replace("$", "")
        Next
        ' A result counts as empty when there is no second used row or A2 is blank. Then the whole
        ' sheet is cleared and no formatting or filter is applied.
        If Sheet.UsedRange.Rows.Count < 2 OrElse Sheet.Cells(2, 1).Value = Nothing Then
            Sheet.Cells.ClearContents()
            Sheet.Cells(1, 1).Value = "No Records Found"
            Sheet.Columns.AutoFit()
            Exit Sub
        End If
        Sheet.Tab.ColorIndex = 33
        Sheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
        ' Every used cell is first set to left alignment. The amount columns and the header row
        ' are then given their own alignment afterwards, so this order must hold.
        Sheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        For iCol As Integer = 1 To lCol
            ' Matching is exact and case-sensitive and happens after "$" is stripped.
            ' AmountHeaders must therefore hold names without "$": {"Amount"} matches a header
            ' that came back as "$Amount".
            If Array.IndexOf(AmountHeaders, CStr(Sheet.Cells(1, iCol).Value)) >= 0 Then
                ' A failure here leaves that single column unformatted without stopping the rest.
                Try
                    Sheet.Columns(iCol).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Sheet.Columns(iCol).Style = "Comma"
                Catch ex As Exception
                End Try
            End If
        Next
        ' This runs after the left alignment, so the header row ends up centred.
        Sheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Sheet.Cells(1, 1).EntireRow.Font.Bold = True
        Sheet.Columns.AutoFit()
        Try
            ' AutoFilter on the single selected cell A1 spreads to the block of data around it.
            Sheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
        ' Both tidy-up calls share one Try, so a failure in the first also skips the second.
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        ' FreezeHeaderRow is outside any Try, so its failure reaches the caller.
        FreezeHeaderRow()
        Sheet.Cells(1, 1).Select()
    End Sub

    ''' <summary>The rows of an ODBC query on the company's collections; a failure throws to the caller.</summary>
    Public Function TallyQuery(Query As String) As System.Data.DataTable
        Dim Con As System.Data.Odbc.OdbcConnection
        ' The DSN follows process bitness as in QueryMaster_ToNewSheet. Here the driver, port and
        ' local server are also given in the connection string.
        If IntPtr.Size = 4 Then
            Con = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        Else
            Con = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim Dt As New System.Data.DataTable
        ' Open and Fill are not wrapped, so a closed company or a bad query throws to the caller.
        Con.Open()
        Dim Adapter As New System.Data.Odbc.OdbcDataAdapter(Query, Con)
        ' The table's columns and rows come from the query's result set.
        Adapter.Fill(Dt)
        Con.Close()
        Return Dt
    End Function

    ''' <summary>
    ''' Ends an audit form's run of its ticked reports: the first report sheet active, the index
    ''' sheet added when asked for, and Message shown when any report made a sheet.
    ''' </summary>
    Public Sub ShowReportsMade(Sheets As ArrayList, WithIndex As Boolean, Message As String)
        Try
            ' The first name in Sheets is activated. The index sheet is built only when at least
            ' one report sheet exists, and an activation failure skips the index.
            If Sheets.Count > 0 Then
                Globals.ThisAddIn.Application.Sheets(Sheets(0).ToString).Activate()
                If WithIndex Then IndexSheet()
            End If
        Catch ex As Exception
        End Try
        ' Screen updating and the progress bar are restored even when activation failed or no
        ' report made a sheet.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
        ' With no sheets made, Message is not shown, so the caller needs its own notice for that
        ' case.
        If Sheets.Count > 0 Then
            MessageBox.Show(Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Module
