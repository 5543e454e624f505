''' <summary>Export › Analyse › Audit: Cash Trans., Contra Bal., Exceptions (Document Assurance), MIS Details and Summaries, run from their buttons.</summary>
<Collection("Host")>
Public Class AuditFormsTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Clicks the button or menu item, answers its prompt Yes, ticks the form's boxes, presses OK; returns the new sheets' rows by sheet and the messages.</summary>
    Private Function RunForm(Of T As Form)(click As Action, tick As Action(Of T), ByRef texts As List(Of String)) As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            tick(f)
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    click()
                    driver.Dispose()
                End Sub)
            texts = answers.Texts.ToList()
        End Using
        Dim added As New Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        host.Run(Sub()
                     For Each name In host.SheetNames().Except(before)
                         added(name) = Sheets.Rows(host.Excel, name)
                     Next
                 End Sub)
        Return added
    End Function

    <Fact>
    Public Sub CashTransAboveTenThousandListTheCashPaymentAndReceiptOfTheYear()
        ' A cash receipt is the cash ledger's debit; each voucher keeps the ledger on its other side.
        Dim check = Sub(made As Dictionary(Of String, List(Of Dictionary(Of String, Object))))
                        Dim receipts = made.Single(Function(s) s.Key.StartsWith("CashRctGr100")).Value
                        Dim payments = made.Single(Function(s) s.Key.StartsWith("CashPymtGr100")).Value
                        Dim listed = Function(rows As List(Of Dictionary(Of String, Object)), vch As String, ledger As String, side As String, amount As Decimal) _
                            rows.Any(Function(r) r("VchType") & " " & r("VchNumber") = vch AndAlso CStr(r("LedgerName")) = ledger AndAlso Sheets.Amount(r, side) = amount)
                        Assert.True(listed(receipts, "Contra 1", "HDFC Bank", "Debit", 20000D), "cash withdrawn, 03-05-2023")
                        Assert.True(listed(receipts, "Receipt 6", "Job Work Income", "Debit", 12000D), "cash receipt of 12,000")
                        Assert.All(receipts, Sub(r) Assert.Equal(0D, Sheets.Amount(r, "Credit")))
                        Assert.True(listed(payments, "Payment 9", "Wages", "Credit", 10200D), "cash payment of 10,200")
                        Assert.All(payments, Sub(r) Assert.Equal(0D, Sheets.Amount(r, "Debit")))
                    End Sub
        Dim texts As List(Of String) = Nothing
        check(RunForm(Of T_CAAT.Frm_Audit_CashBankTrans)(AddressOf host.Ribbon.Mnu_TCAAT_CashTransactions.PerformClick,
            Sub(f)
                f.Chk_CashReceiptsMoreThan10K.Checked = True
                f.Chk_CashPaymentsMoreThan10K.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts))
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Cash Transactions related Reports."))
        ' Cell menu › Analyse › Audit Ledger Scrytiny 2 runs its own copy of these steps.
        check(RunForm(Of T_CAAT.Frm_LedgerScrutiny_2)(AddressOf T_CAAT.Globals.ThisAddIn.Analyse_Audit_Ledger_Scrytiny_2.Execute,
            Sub(f)
                f.Chk_CashRctGr10k.Checked = True
                f.Chk_CashPymtGr10k.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts))
    End Sub

    <Fact>
    Public Sub CashTransCashReceiptsListTheReceiptAndContraVouchersOfTheCashLedger()
        ' Every voucher type of the cash ledger is read, not the journals alone.
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_CashBankTrans)(AddressOf host.Ribbon.Mnu_TCAAT_CashTransactions.PerformClick,
            Sub(f)
                f.Chk_CashReceipts.Checked = True
                f.Chk_CashReceiptsVch.Checked = False
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim receipts = made.Single(Function(s) s.Key.StartsWith("Vch_CashReceipts")).Value
        Assert.Contains(receipts, Function(r) r("VchType") & " " & r("VchNumber") = "Receipt 6" AndAlso CStr(r("Name")) = "Job Work Income" AndAlso Sheets.Amount(r, "Amount") = 12000D)
        Assert.Contains(receipts, Function(r) r("VchType") & " " & r("VchNumber") = "Contra 1" AndAlso CStr(r("Name")) = "HDFC Bank" AndAlso Sheets.Amount(r, "Amount") = 20000D)
    End Sub

    <Fact>
    Public Sub CashTransFormLeavesExcelRedrawingAndAlertsOnWhileOpen()
        ' Its load reads the year's start and end through sheets of its own.
        Dim updating, alerts As Boolean
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_Audit_CashBankTrans)(AddressOf host.Ribbon.Mnu_TCAAT_CashTransactions.PerformClick,
            Sub(f)
                updating = host.Excel.ScreenUpdating
                alerts = host.Excel.DisplayAlerts
            End Sub, texts)
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub LedgerScrutinyTwoMonthlyIncomeOfACustomPeriodHasOneRowAMonth()
        ' April to December 2023: the opening balance row and nine months, each with its percentage, and no row more.
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_LedgerScrutiny_2)(AddressOf T_CAAT.Globals.ThisAddIn.Analyse_Audit_Ledger_Scrytiny_2.Execute,
            Sub(f)
                f.Rb_Custom.Checked = True
                f.Dtp_StartDate_Ext.Value = New Date(2023, 4, 1)
                f.Dtp_EndDate_Ext.Value = New Date(2023, 12, 31)
                f.Chk_Monthly_BreakupIncomeLedgers.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim interest = made.Single(Function(s) s.Key.StartsWith("InterestReceived")).Value
        Assert.Equal(10, interest.Count)
        Assert.Equal("December", CStr(interest.Last()("Month")))
        Assert.Equal(100D, Sheets.Amount(interest.Last(), "Percentages"))
    End Sub

    <Fact>
    Public Sub ContraBalancesListTheLedgersWithADebitBalance()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Assurance_MasterInfo)(AddressOf host.Ribbon.Mnu_TCAAT_ContraBalance.PerformClick,
            Sub(f)
                f.Chk_DutiesTaxesDrBal.Checked = True
                f.Chk_SundryCreditorsDrBal.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Contra Balances related Reports."))
        ' The input tax ledgers carry debit balances; the output tax ledgers, credit ones, stay off.
        Dim duties = made.Single(Function(s) s.Key.StartsWith("LL_DutiesTaxesWithDrBal")).Value
        Assert.Contains(duties, Function(r) CStr(r("Name")) = "Input IGST" AndAlso Sheets.Amount(r, "ClosingBalance") = -15840D)
        Assert.All(duties, Sub(r) Assert.True(Sheets.Amount(r, "ClosingBalance") < 0D, CStr(r("Name"))))
        ' Zeta Industries, a creditor, was paid 8,000 in advance: a debit balance, shown as negative.
        Dim creditors = made.Single(Function(s) s.Key.StartsWith("LL_SundryCreditorsWithDrBal")).Value
        Assert.Equal({"Zeta Industries"}, creditors.Select(Function(r) CStr(r("Name"))).ToArray())
        Assert.Equal(-8000D, Sheets.Amount(creditors(0), "ClosingBalance"))
    End Sub

    <Fact>
    Public Sub MisDetailsAdvancesToSuppliersAreTheCreditorsWithADebitBalance()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_MISDetails)(AddressOf host.Ribbon.Mnu_TCAAT_MISDetails.PerformClick,
            Sub(f)
                f.Chk_AdvancesToSuppliers.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim advances = made.Single(Function(s) s.Key.StartsWith("LL_AdvancesToSuppliers")).Value
        Assert.Equal({"Zeta Industries"}, advances.Select(Function(r) CStr(r("Name"))).ToArray())
    End Sub

    <Fact>
    Public Sub MisDetailsFormLeavesExcelRedrawingAndAlertsOnWhileOpen()
        ' Its load reads the year's start and end through sheets of its own.
        Dim updating, alerts As Boolean
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_Audit_MISDetails)(AddressOf host.Ribbon.Mnu_TCAAT_MISDetails.PerformClick,
            Sub(f)
                updating = host.Excel.ScreenUpdating
                alerts = host.Excel.DisplayAlerts
            End Sub, texts)
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub MisDetailsBothPurchaseReportsOfALedgerWithAThirtyLetterNameKeepTheirSheets()
        ' The second report finds the ledger's sheet name taken and falls back to the name and the second.
        Dim ledger = "Purchase Interstate Machine Parts"
        Dim request = <ENVELOPE><HEADER><TALLYREQUEST>Import Data</TALLYREQUEST></HEADER><BODY><IMPORTDATA><REQUESTDATA><TALLYMESSAGE>
                          <LEDGER NAME=<%= ledger %> ACTION="Create"><PARENT>Purchase Accounts</PARENT></LEDGER>
                          <VOUCHER ACTION="Create"><DATE>20230601</DATE><VOUCHERTYPENAME>Journal</VOUCHERTYPENAME>
                              <ALLLEDGERENTRIES.LIST><LEDGERNAME><%= ledger %></LEDGERNAME><AMOUNT>-500</AMOUNT></ALLLEDGERENTRIES.LIST>
                              <ALLLEDGERENTRIES.LIST><LEDGERNAME>Cash</LEDGERNAME><AMOUNT>500</AMOUNT></ALLLEDGERENTRIES.LIST></VOUCHER>
                      </TALLYMESSAGE></REQUESTDATA></IMPORTDATA></BODY></ENVELOPE>
        Try
            Using web As New Net.WebClient()
                web.UploadString("http://localhost:9000", request.ToString())
            End Using
            Dim texts As List(Of String) = Nothing
            Dim made = RunForm(Of T_CAAT.Frm_Audit_MISDetails)(AddressOf host.Ribbon.Mnu_TCAAT_MISDetails.PerformClick,
                Sub(f)
                    f.Chk_MonthwisePurchasesAsPerProductType.Checked = True
                    f.Chk_MonthwisePurchasesAsPerPurchaseType.Checked = True
                    f.Chk_IndexSheet.Checked = False
                    f.Btn_OK.PerformClick()
                End Sub, texts)
            Dim first = made("PurchaseInterstateMachineParts")
            Dim second = made.Single(Function(s) s.Key.StartsWith("PurchaseInterstateMachinePar_")).Value
            Assert.Equal(first.Count, second.Count)
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub MisDetailsAdvancesToStaffAreTheStaffAdvancesWithADebitBalance()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_MISDetails)(AddressOf host.Ribbon.Mnu_TCAAT_MISDetails.PerformClick,
            Sub(f)
                f.Chk_AdvancesToStaff.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim advances = made.Single(Function(s) s.Key.StartsWith("LL_AdvanceToStaff")).Value
        Assert.Equal({"Staff Advance - Anil"}, advances.Select(Function(r) CStr(r("Name"))).ToArray())
    End Sub

    <Fact>
    Public Sub ExceptionsRunTheStagedVerificationsOfTheTickedBoxes()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Assurance_VerifyTrans)(AddressOf host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans.PerformClick,
            Sub(f)
                f.Chk_Acs_NotUsed.Checked = True
                f.Chk_Overdue_Payables_Sum.Checked = True
                f.Chk_Negativeledger.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Verification Reports."))
        ' A/cs Not Used, with the parent group its own step adds.
        Dim notUsed = made.Single(Function(s) s.Key.StartsWith("Acc_NotUsed")).Value
        Assert.Contains(notUsed, Function(r) CStr(r("Particulars")) = "Discount Received" AndAlso CStr(r("Parent")) = "Indirect Incomes")
        Dim overdue = made.Single(Function(s) s.Key.StartsWith("Overdue_Payables")).Value
        Assert.Contains(overdue, Function(r) CStr(r("Party_Name")) = "Sigma Traders" AndAlso Sheets.Amount(r, "Pending_Amount") = 65000D)
        ' A ledger of a liability group with a debit balance.
        Dim negative = made.Single(Function(s) s.Key.StartsWith("NegativeLedgers")).Value
        Assert.Contains(negative, Function(r) CStr(r("LedgerName")) = "Input IGST" AndAlso CStr(r("PrimaryGroup")) = "Duties & Taxes")
    End Sub

    <Fact>
    Public Sub ExceptionsAccountsWithOnlyBalancesKeepTheFirstOfThem()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Assurance_VerifyTrans)(AddressOf host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans.PerformClick,
            Sub(f)
                f.Chk_Acs_Withonly_Bal.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' General Reserve, the first ledger with an opening balance and no voucher, stays with the others.
        Dim ledgers = made.Single(Function(s) s.Key.StartsWith("Acc_NoTrans")).Value.Select(Function(r) CStr(r("Particulars"))).ToList()
        Assert.Contains("General Reserve", ledgers)
        Assert.Contains("Proprietor Capital", ledgers)
    End Sub

    <Fact>
    Public Sub ExceptionsLeaveTheUsersOwnEndYearSheet()
        ' Opening the form reads the year's end through a sheet of its own, named EndYear_... when the user already has an EndYear.
        host.Run(Sub()
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     ws.Name = "EndYear"
                     ws.Range("A1").Value = "Budget"
                 End Sub)
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_Assurance_VerifyTrans)(AddressOf host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans.PerformClick, Sub(f) f.Btn_Cancel.PerformClick(), texts)
        host.Run(Sub()
                     Assert.Equal("Budget", CStr(host.Excel.ActiveWorkbook.Worksheets("EndYear").Range("A1").Value))
                     host.Excel.DisplayAlerts = False
                     host.Excel.ActiveWorkbook.Worksheets("EndYear").Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    <Fact>
    Public Sub LedgerScrutinyTwoExpensesWithoutGstLeaveTheUsersOwnSheet1()
        ' The report removes a new workbook's empty Sheet1, not one holding the user's data.
        Dim made As Boolean
        host.Run(Sub()
                     made = Not host.SheetNames().Contains("Sheet1")
                     Dim ws = If(made, host.Excel.ActiveWorkbook.Worksheets.Add(), host.Excel.ActiveWorkbook.Worksheets("Sheet1"))
                     ws.Name = "Sheet1"
                     ws.Range("A1").Value = "Budget"
                 End Sub)
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_LedgerScrutiny_2)(AddressOf T_CAAT.Globals.ThisAddIn.Analyse_Audit_Ledger_Scrytiny_2.Execute,
            Sub(f)
                f.Chk_ExpenseVchWithoutGST.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        host.Run(Sub()
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets("Sheet1")
                     Assert.Equal("Budget", CStr(ws.Range("A1").Value))
                     ws.Range("A1").Value = Nothing
                     host.Excel.DisplayAlerts = False
                     If made Then ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExceptionsDailyBreakUpsLeaveTheSheetBeforeALedgerWithoutVouchers()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Assurance_VerifyTrans)(AddressOf host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans.PerformClick,
            Sub(f)
                f.Chk_Negativeledger.Checked = True
                f.Chk_NegLedgerDlyBrkUps.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' Zeta Industries, a creditor with a debit opening balance, has no vouchers in the year: it gets no
        ' sheet, and the Input SGST break-up made just before it keeps its name and its four lines.
        Dim sgst = made.Single(Function(s) s.Key.StartsWith("InputSGST")).Value
        Assert.Equal(4, sgst.Count)
        Assert.All(sgst, Sub(r) Assert.Equal("Input SGST", CStr(r("LedgerName"))))
        Assert.DoesNotContain(made.Keys, Function(k) k.StartsWith("Zeta"))
    End Sub

    <Fact>
    Public Sub ExceptionsRelatedPartyLinesCarryTheirLedgersParent()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Assurance_VerifyTrans)(AddressOf host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans.PerformClick,
            Sub(f)
                f.Chk_RelatedParty.Checked = True
                f.Chk_Parent.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' Delta Enterprises, the one related party, bought in Sales 5; its own line is under Sundry Debtors.
        Dim lines = made.Single(Function(s) s.Key.StartsWith("DeltaEnterprises")).Value
        Assert.Equal("Sundry Debtors", CStr(lines.Single(Function(r) CStr(r("LedgerName")) = "Delta Enterprises")("Parent")))
    End Sub

    <Fact>
    Public Sub ExceptionsOverdueReportsEachListOnlyTheirOwnBills()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_Exceptions)(AddressOf host.Ribbon.Mnu_TCAAT_Exceptions.PerformClick,
            Sub(f)
                f.Chk_DebtorsBillWiseOSGr45Days.Checked = True
                f.Chk_DebtorsBillWiseOSLT180Days.Checked = True
                f.Chk_CreditorsBillWiseOSGr45Days.Checked = True
                f.Chk_CreditorsBillWiseOSLT180Days.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim bills = Function(name As String) made.Single(Function(s) s.Key.StartsWith("Vch_LL_" & name)).Value.Select(Function(r) r("Party_Name") & " " & r("Ref_No")).ToList()
        Dim debtors = bills("DebtOutstandingGr45days"), debtors180 = bills("DebtOutstandingGr180days")
        Dim creditors = bills("CredOutstandingGr45days"), creditors180 = bills("CredOutstandingGr180days")
        Assert.Contains("Beta Stores OB-B1", debtors180)
        Assert.Equal(debtors180.Distinct().Count(), debtors180.Count)
        Assert.Contains("Sigma Traders OB-S1", creditors)
        Assert.Empty(creditors.Intersect(debtors))
        Assert.Contains("Sigma Traders OB-S1", creditors180)
        Assert.Empty(creditors180.Intersect(debtors))
    End Sub

    <Fact>
    Public Sub ExceptionsAccountsWithNoTransactionsAreThoseWithNoVoucherInTheYear()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_Exceptions)(AddressOf host.Ribbon.Mnu_TCAAT_Exceptions.PerformClick,
            Sub(f)
                f.Chk_AcsWithNoTransactions.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim ledgers = made.Single(Function(s) s.Key.StartsWith("Vch_LL_AccountWithNoTrans")).Value.Select(Function(r) CStr(r("Particulars"))).ToList()
        Assert.Contains("Proprietor Capital", ledgers)
        Assert.DoesNotContain("Cash", ledgers)
        Assert.DoesNotContain("Rent", ledgers)
    End Sub

    <Fact>
    Public Sub ExceptionsAccountsWithNoTransactionsKeepTheFirstOfThem()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_Exceptions)(AddressOf host.Ribbon.Mnu_TCAAT_Exceptions.PerformClick,
            Sub(f)
                f.Chk_AcsWithNoTransactions.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' The one report sheet, whatever name it got beside an earlier run's; renamed so a later run gets the name.
        Dim ledgers = made.Values.Single().Select(Function(r) CStr(r("Particulars"))).ToList()
        host.Run(Sub() host.Excel.ActiveWorkbook.Worksheets(made.Keys.Single()).Name = "NoTransFirstKept")
        ' General Reserve, the first ledger with an opening balance and no voucher, stays with the others.
        Assert.Contains("General Reserve", ledgers)
        Assert.Contains("Proprietor Capital", ledgers)
    End Sub

    <Fact>
    Public Sub ExceptionsSaveTheWorkbookWithItsSheetsInTheirFinalOrder()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_Exceptions)(AddressOf host.Ribbon.Mnu_TCAAT_Exceptions.PerformClick,
            Sub(f)
                f.Chk_AcsWithNoTransactions.Checked = True
                f.Chk_TransactionsonHolidays.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Dim shown As List(Of String) = Nothing, saved As List(Of String) = Nothing
        host.Run(Sub()
                     shown = host.SheetNames()
                     Dim book = host.Excel.ActiveWorkbook
                     Dim copy = IO.Path.Combine(IO.Path.GetTempPath(), "Saved_" & Guid.NewGuid().ToString("N") & ".xlsx")
                     IO.File.Copy(book.FullName, copy)
                     host.Excel.Workbooks.Open(copy)
                     saved = host.SheetNames()
                     host.Excel.ActiveWorkbook.Close(False)
                     book.Activate()
                     ' The report sheets go, so later runs get their names.
                     host.Excel.DisplayAlerts = False
                     For Each name In made.Keys
                         book.Worksheets(name).Delete()
                     Next
                     host.Excel.DisplayAlerts = True
                 End Sub)
        Assert.Equal(shown, saved)
    End Sub

    <Fact>
    Public Sub ExceptionsYearBoxCanBeLeftEmpty()
        ' Clearing the custom year and moving on to another control leaves the box empty.
        Dim year As String = Nothing
        Using answers = host.Answering()
            host.Run(Sub()
                         Dim form As New T_CAAT.Frm_Audit_Exceptions()
                         form.Show()
                         Try
                             form.Rb_Custom.Checked = True
                             form.Txt_YearBegin.Focus()
                             form.Txt_YearBegin.Text = ""
                             form.Btn_Cancel.Focus()
                             year = form.Txt_YearBegin.Text
                         Finally
                             form.Btn_Cancel.PerformClick()
                         End Try
                     End Sub)
        End Using
        Assert.Equal("", year)
    End Sub

    <Fact>
    Public Sub ExceptionsLedgerViewWithNoVouchersKeepsItsParentHeadings()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_Exceptions)(AddressOf host.Ribbon.Mnu_TCAAT_Exceptions.PerformClick,
            Sub(f)
                f.Chk_FixedAssetsPurchasedLT5000.Checked = True
                f.Chk_FixedAssetsPurchasedLT5000_Vch.Checked = True
                f.Rb_Ledgers.Checked = True
                f.Chk_Parent.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' No fixed asset was bought for less than 5,000, so the ledger view holds its headings alone, the parent columns' among them.
        Dim name = made.Keys.Single(Function(k) k.StartsWith("Vch_LV_FxdAssetsPurcDurYrLT5000"))
        Dim headings As New List(Of String)
        host.Run(Sub()
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets(name)
                     For c As Integer = 1 To ws.UsedRange.Columns.Count
                         headings.Add(CStr(ws.Cells(1, c).Value))
                     Next
                 End Sub)
        Assert.Contains("LN_Parent", headings)
        Assert.Contains("CorrLN_Parent", headings)
    End Sub

    <Fact>
    Public Sub SummariesListTheCashAndSalesVouchersOfTheYear()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_LS_CashTransactions.Checked = True
                f.Chk_LS_SalesRegisters.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Audit Summarise Records."))
        ' The other lines of the cash vouchers balance the cash ledger's movement.
        Dim cash = Accounting.Query("Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = 'Cash'").Rows(0)
        Dim cashLines = made.Single(Function(s) s.Key.StartsWith("CashTransactions_Vch")).Value
        Assert.Equal(CDec(cash(0)) - CDec(cash(1)), cashLines.Sum(Function(l) Sheets.Amount(l, "Credit") - Sheets.Amount(l, "Debit")))
        ' Every sales voucher balances, its sales line (under its stock items) included.
        Dim sales = made.Single(Function(s) s.Key.StartsWith("SalesReg_Vouchers")).Value
        Assert.Equal(sales.Sum(Function(l) Sheets.Amount(l, "DebitAmount")), sales.Sum(Function(l) Sheets.Amount(l, "CreditAmount")))
        Assert.Contains(sales, Function(l) CStr(l("VchNo")) = "1" AndAlso CStr(l("Particulars")) = "Sales - Local" AndAlso Sheets.Amount(l, "CreditAmount") = 30000D)
    End Sub

    <Fact>
    Public Sub SummariesTransactionSummaryWithMvfLeavesTheVouchersItReadsAsTheyWere()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_TransactionSummary.Checked = True
                f.Chk_TS_MVF.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' The summary's NetAmount column goes on the summary's own sheet, never on the vouchers it reads.
        Dim vouchers = made.Single(Function(s) s.Key.StartsWith("Vch_All_Transactions")).Value
        Assert.NotEmpty(vouchers)
        Assert.DoesNotContain("NetAmount", vouchers(0).Keys)
    End Sub

    <Fact>
    Public Sub SummariesExpenseColumnarLeavesEmptyTheLedgerCellsALineHasNoAmountFor()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_ExpLedgerVoucherColumnar.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' One column per other ledger after Gross Total; the sign reversal of that block writes no 0 into its empty cells.
        Dim lines = made.Single(Function(s) s.Key.StartsWith("Det_Vch_Ledger_Voucher")).Value
        Dim ledgers = lines(0).Keys.SkipWhile(Function(k) k <> "Gross Total").Skip(1).ToList()
        Assert.NotEmpty(ledgers)
        Assert.All(lines, Sub(l) Assert.All(ledgers, Sub(k) Assert.True(CStr(l(k)) <> "0", k)))
    End Sub

    <Fact>
    Public Sub SummariesLedgerVoucherReportsSortTheirVouchersWithoutNoRecordsMessage()
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_LedgerVoucherSummary.Checked = True
                f.Chk_ExpenseLedgerVoucherSummary.Checked = True
                f.Chk_LedgerVch_Revenue.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' Each report finds its Vch_ sheet to sort, so none ends with "No records found" and closes the form.
        Assert.DoesNotContain(texts, Function(t) t.Contains("No records found"))
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Audit Summarise Records."))
    End Sub

    <Fact>
    Public Sub SummariesRevenueColumnarCarriesEachLedgersBalanceRows()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_LedgerVch_RevenueColumnar.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' Every ledger gets its opening and closing rows, in the columns of the voucher rows.
        Dim lines = made.Single(Function(s) s.Key.StartsWith("Det_Vch_Ledger_VoucherRevCol")).Value
        Dim cb = Accounting.Query("Select $_ClosingBalance from Ledger Where $Name = 'Sales - Local'").Rows(0)
        Assert.Contains(lines, Function(l) CStr(l("LedgerName")) = "Rent" AndAlso CStr(l("VchType")) = "OB")
        Assert.Contains(lines, Function(l) CStr(l("LedgerName")) = "Sales - Local" AndAlso CStr(l("VchType")) = "CB" AndAlso
            Sheets.Amount(l, "Debit") + Sheets.Amount(l, "Credit") = Math.Abs(CDec(cb(0))))
    End Sub

    <Fact>
    Public Sub SummariesBankTransactionLedgersLeaveTheVouchersTheyReadAsTheyWere()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_BankTrans_Ledgers.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' When no summary is exported, its column moves and NetAmount column never land on the bank vouchers it reads.
        Dim vouchers = made.Single(Function(s) s.Key.StartsWith("BankTransactions_Vch")).Value
        Assert.NotEmpty(vouchers)
        Assert.DoesNotContain("NetAmount", vouchers(0).Keys)
    End Sub

    <Fact>
    Public Sub SummariesFormLeavesExcelRedrawingAndAlertsOnWhileOpen()
        ' Its load reads the year's start and end through sheets of its own.
        Dim updating, alerts As Boolean
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                updating = host.Excel.ScreenUpdating
                alerts = host.Excel.DisplayAlerts
            End Sub, texts)
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub SummariesClearingEverySparklineStyleUnticksTheRevenueSparklines()
        ' Ticking a revenue sparkline ticks the Line style; clearing the last style clears every sparkline choice.
        Dim percRev, nettRev As Boolean
        Dim texts As List(Of String) = Nothing
        RunForm(Of T_CAAT.Frm_AuditSummaries)(AddressOf host.Ribbon.Mnu_TCAAT_AuditSummaries.PerformClick,
            Sub(f)
                f.Chk_PercRevSparkline.Checked = True
                f.Chk_NettRevSparkline.Checked = True
                f.Chk_SL_Column.Checked = False
                f.Chk_SL_WinLoss.Checked = False
                f.Chk_SL_Line.Checked = False
                percRev = f.Chk_PercRevSparkline.Checked
                nettRev = f.Chk_NettRevSparkline.Checked
            End Sub, texts)
        Assert.False(percRev)
        Assert.False(nettRev)
    End Sub

    <Fact>
    Public Sub CompliancesFormLeavesExcelRedrawingAndAlertsOnWhileOpen()
        ' Its load reads the year's start and end through sheets of its own; choosing a custom period reads the start again.
        Dim onLoad, onCustom As Boolean
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    Jobs.Click(Of T_CAAT.Frm_Audit_Compliances)(host.Ribbon.Mnu_TCAAT_Compliances,
                        Sub(f)
                            onLoad = host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts
                            f.Rb_Custom.Checked = True
                            onCustom = host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts
                        End Sub)
                End Sub)
        End Using
        Assert.True(onLoad)
        Assert.True(onCustom)
    End Sub
End Class
