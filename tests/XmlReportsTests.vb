''' <summary>
''' Jobs whose sheets come from the accounting stand-in's XML reports (registers, cash book, payroll, cost
''' centres, orders, stock, GST masters, receipts and payments), run from their buttons as a user does.
''' </summary>
<Collection("Host")>
Public Class XmlReportsTests
    ''' <summary>
    ''' The fixture is shared across the "Host" collection, which xUnit runs one test at a time, so
    ''' every test here works in the same Excel session.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Starts the job; when its form is up, fill sets it and presses OK. Returns the rows of the sheet added.</summary>
    Private Function RunJob(Of TForm As Form)(start As Action, fill As Action(Of TForm), ParamArray answers As DialogResult()) As List(Of Dictionary(Of String, Object))
        ' Sheet names captured before the job let the caller find the sheet it adds by difference.
        Dim before As List(Of String) = Nothing
        ' The queued DialogResults answer the job's message boxes in turn.
        Using dialogs = host.Answering(answers)
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' Tick handlers run on the UI thread, so the 200 ms poll finds the form only
                    ' once the job is pumping messages with its form open.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' Stopping first keeps fill from running twice if it pumps messages
                            ' itself.
                            driver.Stop()
                            fill(f)
                            ' If fill's OK left the form open, it is closed so that start can
                            ' return.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    start()
                    ' Dispose runs only after start returns, when the form has been handled.
                    driver.Dispose()
                End Sub)
            ' Every supplied answer must have been used by exactly one dialog, with no extra
            ' dialogs raised.
            Assert.True(dialogs.Texts.Count = answers.Length, String.Join(" | ", dialogs.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        ' Single requires the job to have added exactly one sheet.
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        Return lines
    End Function

    ''' <summary>A columnar sheet's vouchers: each dated row with the ledger and stock rows under it.</summary>
    Private Shared Function Blocks(lines As List(Of Dictionary(Of String, Object))) As List(Of List(Of Dictionary(Of String, Object)))
        Dim res As New List(Of List(Of Dictionary(Of String, Object)))
        For Each l In lines
            ' A row with a Date opens a new voucher and undated rows join the last one. Rows
            ' dated, undated, undated, dated, undated give blocks of 3 and 2. The assertion fails
            ' if the sheet starts with an undated row.
            If l("Date") IsNot Nothing Then res.Add(New List(Of Dictionary(Of String, Object))) Else Assert.NotEmpty(res)
            res.Last().Add(l)
        Next
        Return res
    End Function

    <Fact>
    Public Sub ContraRegisterListsEachVoucherWithItsLedgers()
        Dim lines = RunJob(Of T_CAAT.Frm_ContraRegisters)(Sub() host.Ribbon.Mnu_TCAAT_OtherContra.PerformClick(),
            Sub(f)
                f.Chk_SelectAll.Checked = True
                f.cmdOK.PerformClick()
            End Sub)
        Dim vouchers = Blocks(lines)
        ' The number of blocks must equal the voucher count the accounting data reports for the
        ' Contra type.
        Assert.Equal(CDec(Accounting.Query("Select $_TotalVouchers from VoucherType Where $Name = 'Contra'").Rows(0)(0)), vouchers.Count)
        For Each v In vouchers
            Assert.Equal("Contra", CStr(v(0)("Vch Type")))
            ' Its ledger lines balance, and the party's line carries the voucher's amount.
            Assert.Equal(0D, v.Skip(1).Sum(Function(l) Amount(l, "Gross Total")))
            Assert.Contains(v.Skip(1), Function(l) CStr(l("Particulars")) = CStr(v(0)("Particulars")) AndAlso Amount(l, "Gross Total") = Amount(v(0), "Gross Total"))
        Next
    End Sub

    <Fact>
    Public Sub CashBookAddsUpToTheCashMovementOfTheYear()
        Dim lines = RunJob(Of T_CAAT.Frm_CashBookCol)(Sub() T_CAAT.Globals.ThisAddIn.ACC_Daybok_Cash_Trans.Execute(), Sub(f) f.cmdOK.PerformClick())
        ' Only each voucher's header row is kept, because its Gross Total is the cash movement.
        Dim vouchers = Blocks(lines).Select(Function(b) b(0)).ToList()
        Dim cash = Accounting.Query("Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = 'Cash'").Rows(0)
        ' The vouchers must sum to the year's change in cash. For example, an opening balance of
        ' 5000 and a closing balance of 8000 require a total of 3000.
        Assert.Equal(CDec(cash(1)) - CDec(cash(0)), vouchers.Sum(Function(l) Amount(l, "Gross Total")))
        ' The cash ledger itself must never appear as a voucher's party.
        Assert.DoesNotContain(vouchers, Function(l) CStr(l("Particulars")) = "Cash")
    End Sub

    <Fact>
    Public Sub PayrollTransactionsShowEachPayHeadOfTheEmployees()
        Dim lines = RunJob(Of T_CAAT.Frm_PayRoll_Transactions)(Sub() host.Ribbon.Mnu_TCAAT_PayrollTransaction.PerformClick(), Sub(f) f.cmdOK.PerformClick())
        Dim books = Accounting.ClosingBalances()
        ' The helper sums one column over all rows of one ledger.
        Dim total = Function(ledger As String, column As String) lines.Where(Function(l) CStr(l("LedgerName")) = ledger).Sum(Function(l) Amount(l, column))
        ' The books give Basic Pay a negative closing balance, so it is negated to compare with
        ' the positive Debit total. A balance of -50000 must match debits of 50000.
        Assert.Equal(-books("Basic Pay"), total("Basic Pay", "Debit"))
        Assert.Equal(books("Professional Tax"), total("Professional Tax", "Credit"))
        ' Each voucher balances through its Salary Payable line.
        For Each v In lines.GroupBy(Function(l) CStr(l("VchNumber")))
            Assert.Equal(v.Sum(Function(l) Amount(l, "Debit")), v.Sum(Function(l) Amount(l, "Credit")))
        Next
    End Sub

    <Fact>
    Public Sub CostCentreTransactionsContainingSearchListsOnlyTheLedgersHoldingTheText()
        Dim found As List(Of String) = Nothing
        Using dialogs = host.Answering()
            host.Run(Sub() Jobs.Click(Of T_CAAT.Frm_CostCentre)(host.Ribbon.Mnu_TCAAT_CCTransactions,
                Sub(f)
                    ' The Containing option lists the matching ledgers in Chk_Containing once
                    ' Btn_LoadLedger is pressed, and those items are read before the form closes.
                    f.TabControl1.SelectedTab = f.TabPage1
                    f.Rb_Containing.PerformClick()
                    f.Rb_All_Ledgers.Checked = True
                    f.Txt_Containing.Text = "Cash"
                    f.Btn_LoadLedger.PerformClick()
                    found = f.Chk_Containing.Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToList()
                End Sub))
            Assert.True(dialogs.Texts.Count = 0, String.Join(" | ", dialogs.Texts))
        End Using
        Assert.NotEmpty(found)
        ' Matching is checked in lower case, so "Petty Cash" passes for the search text "Cash".
        Assert.All(found, Sub(n) Assert.Contains("cash", n.ToLower()))
    End Sub

    <Fact>
    Public Sub CostCentreTransactionsCarryTheInvoicesAllocations()
        Dim lines = RunJob(Of T_CAAT.Frm_CostCentre)(Sub() host.Ribbon.Mnu_TCAAT_CCTransactions.PerformClick(),
            Sub(f)
                ' The dates cover 1 April 2023 to 31 March 2024, the year the allocation totals
                ' are taken from.
                f.Dtp_StartDate.Value = New Date(2023, 4, 1)
                f.Dtp_EndDate.Value = New Date(2024, 3, 31)
                f.cmdOK.PerformClick()
            End Sub)
        ' For each cost category, the allocated credits and the absolute value of its debit totals
        ' must match the sheet's CC columns.
        For Each c As DataRow In Accounting.Query("Select $Name, $_CreditTotals, $_DebitTotals from CostCategory").Rows
            Assert.Equal(CDec(c(1)), lines.Where(Function(l) CStr(l("Category1")) = CStr(c(0))).Sum(Function(l) Amount(l, "CC_Credit1")))
            Assert.Equal(Math.Abs(CDec(c(2))), lines.Where(Function(l) CStr(l("Category1")) = CStr(c(0))).Sum(Function(l) Amount(l, "CC_Debit1")))
        Next
        ' A credit note against Sales - Local must show as a positive cost-centre debit.
        Assert.Contains(lines, Function(l) CStr(l("VoucherType")) = "Credit Note" AndAlso CStr(l("LedgerName")) = "Sales - Local" AndAlso Amount(l, "CC_Debit1") > 0)
    End Sub

    <Fact>
    Public Sub SalesOrdersShowWhatIsLeftAfterTheInvoicesAgainstThem()
        Dim lines = RunJob(Of T_CAAT.Frm_SalesRegisters_AllOrders)(Sub() host.Ribbon.Mnu_TCAAT_SalesAllOrders.PerformClick(), Sub(f) f.cmdOK.PerformClick())
        ' Sales 3 was made against order SO/1 for all of it; SO/2 has no invoice yet.
        Dim so1 = lines.Single(Function(l) CStr(l("OrderNo")) = "SO/1")
        ' Trim removes padding around the quantity text. A fully invoiced order leaves "0 Nos" and
        ' no overdue value.
        Assert.Equal("0 Nos", CStr(so1("BalanceQty")).Trim())
        Assert.Null(so1("OverDue"))
        Dim so2 = lines.Single(Function(l) CStr(l("OrderNo")) = "SO/2")
        ' With no invoice, the balance equals the ordered quantity and a due date is still shown.
        Assert.Equal(CStr(so2("OrderedQty")), CStr(so2("BalanceQty")))
        Assert.NotNull(so2("DueOn"))
    End Sub

    <Fact>
    Public Sub SalesExtractOfAPeriodWithoutSalesEndsOnNoRecordsFound()
        ' The exception is caught inside fill, so it becomes a test assertion rather than an error
        ' in the timer's handler.
        Dim failure As Exception = Nothing
        Dim lines = RunJob(Of T_CAAT.Frm_SalesRegType2)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Sales_Reg_Extract.Execute(),
            Sub(f)
                f.Rb_Custom_Ext.Checked = True
                f.Dtp_StartDate_Ext.Value = New Date(2020, 4, 1)
                f.Dtp_EndDate_Ext.Value = New Date(2021, 3, 31)
                Try
                    f.cmdOK.PerformClick()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        Assert.Null(failure)
        ' The period has no data rows, and the active sheet's A1 holds the message instead.
        Assert.Empty(lines)
        Dim first As Object = Nothing
        host.Run(Sub() first = host.Excel.ActiveSheet.Cells(1, 1).Value)
        Assert.Equal("No Records Found", CStr(first))
    End Sub

    ''' <summary>Reg Extract from the cell menu: the summaries query the workbook's file, which holds the vouchers sheet only once it is saved.</summary>
    <Theory>
    <InlineData("Sales", "Sundry Debtors", 237770)>
    <InlineData("Purchase", "Sundry Creditors", -278598)>
    <InlineData("Journal", "Sundry Debtors", -15000)>
    Public Sub RegisterExtractSummarisesItsVouchersByParent(register As String, parent As String, net As Decimal)
        Dim before As List(Of String) = Nothing
        Using dialogs = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' Each register uses its own form and command, but all select every ledger
                    ' through Chk_SelectAll_Ext.
                    Select Case register
                        Case "Sales" : Jobs.Run(Of T_CAAT.Frm_SalesRegType2)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Sales_Reg_Extract.Execute(),
                                                                            Sub(f)
                                                                                f.Chk_SelectAll_Ext.Checked = True
                                                                                f.cmdOK.PerformClick()
                                                                            End Sub)
                        Case "Purchase" : Jobs.Run(Of T_CAAT.Frm_PurchaseRegType2)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Purchase_reg_Extract.Execute(),
                                                                                  Sub(f)
                                                                                      f.Chk_SelectAll_Ext.Checked = True
                                                                                      f.cmdOK.PerformClick()
                                                                                  End Sub)
                        Case Else : Jobs.Run(Of T_CAAT.Frm_JournalType1)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Journal_Reg_Extract.Execute(),
                                                                        Sub(f)
                                                                            f.Chk_SelectAll_Ext.Checked = True
                                                                            f.cmdOK.PerformClick()
                                                                        End Sub)
                    End Select
                End Sub)
            ' Assert.Empty is used here because no answers are queued for this run.
            Assert.Empty(dialogs.Texts)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        ' The job adds more than one sheet, so the summary is picked from the new ones by its name
        ' prefix.
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith(register & "Reg_Ext_Summary"))))
        Dim row = lines.Single(Function(l) CStr(l("Parent")) = parent)
        ' The parent's net is debit minus credit. For Purchase, -278598 means credits exceed
        ' debits by that amount.
        Assert.Equal(net, Amount(row, "SumOfDebit") - Amount(row, "SumOfCredit"))
    End Sub

    <Fact>
    Public Sub StockItemListPutsEachItemUnderItsOwnGroup()
        Dim before As List(Of String) = Nothing
        ' One Yes answer is queued for the job's question.
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    before = host.SheetNames()
                    host.Ribbon.Mnu_TCAAT_StockItemList.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        Dim items = Accounting.Query("Select $Name, $Parent from StockItem").Rows.Cast(Of DataRow)().ToList()
        ' There must be one row per stock item, and each item's Group must equal its Parent in the
        ' masters.
        Assert.Equal(items.Count, lines.Count)
        For Each i In items
            Assert.Equal(CStr(i(1)), CStr(lines.Single(Function(l) CStr(l("StockItem")) = CStr(i(0)))("Group")))
        Next
    End Sub

    <Fact>
    Public Sub PartyGstinListsEveryPartyWithItsGstin()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    before = host.SheetNames()
                    T_CAAT.Globals.ThisAddIn.GST_Master_Party_GSTIN.Execute()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' Only ledgers whose primary group is Sundry Debtors or Sundry Creditors count as parties.
        Dim parties = Accounting.Query("Select $Name, $PartyGSTIN, $_PrimaryGroup from Ledger").Rows.Cast(Of DataRow)().
            Where(Function(r) CStr(r(2)) = "Sundry Debtors" OrElse CStr(r(2)) = "Sundry Creditors").ToList()
        Assert.Equal(parties.Count, lines.Count)
        For Each p In parties
            ' Prefixing "" turns an empty cell into an empty string, so a party without a GSTIN
            ' compares equal to an empty GSTIN.
            Assert.Equal(CStr(p(1)), "" & CStr(lines.Single(Function(l) CStr(l("Particulars")) = CStr(p(0)))("GSTIN_UIN")))
        Next
    End Sub

    <Fact>
    Public Sub GstRatesGiveEachItemAndGroupItsOwnHsn()
        Dim lines = RunJob(Of T_CAAT.Frm_GSTRates1)(Sub() T_CAAT.Globals.ThisAddIn.GST_Master_GSTRates.Execute(), Sub(f) f.cmdOK.PerformClick())
        ' Items and groups go into one lookup by name. ToDictionary throws if a name is used by
        ' both.
        Dim masters = Accounting.Query("Select $Name, $_HSNCode from StockItem").Rows.Cast(Of DataRow)().
            Concat(Accounting.Query("Select $Name, $_HSNCode from StockGroup").Rows.Cast(Of DataRow)()).ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
        Assert.NotEmpty(lines)
        For Each l In lines
            ' The column name HNS_SAC is used as the sheet spells it.
            Assert.Equal(masters(CStr(l("Particulars"))), "" & CStr(l("HNS_SAC")))
        Next
    End Sub

    <Fact>
    Public Sub PurchaseExtractOfAPeriodWithoutPurchasesEndsWithANoRecordsSheet()
        Dim clickError As Exception = Nothing
        Dim lines = RunJob(Of T_CAAT.Frm_PurchaseRegType2)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Purchase_reg_Extract.Execute(),
            Sub(f)
                f.Rb_Custom_Ext.Checked = True
                f.Dtp_StartDate_Ext.Value = New Date(2020, 4, 1) : f.Dtp_EndDate_Ext.Value = New Date(2021, 3, 31)
                ' Record.Exception captures any failure from OK, so it can be asserted outside the
                ' form.
                clickError = Record.Exception(Sub() f.cmdOK.PerformClick())
            End Sub)
        Assert.Null(clickError)
        Assert.Empty(lines)
    End Sub

    <Fact>
    Public Sub LedgerWiseReceiptsAndPaymentsListTheLedgersWithTheSameTotals()
        Dim lines = RunJob(Of T_CAAT.Frm_RecPay)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Final_Acs_ReceiptsAndPayment.Execute(), Sub(f) f.cmdOK.PerformClick())
        ' The helper takes the Amount of the first row with a given label, such as Opening
        ' Balance.
        Dim amountOf = Function(name As String) Amount(lines.First(Function(l) CStr(l("ReceiptPayment")) = name), "Amount")
        ' Movement rows have an Amount and a label not ending in " Balance". Each must name a
        ' ledger in the books.
        Dim moves = lines.Where(Function(l) l("Amount") IsNot Nothing AndAlso Not CStr(l("ReceiptPayment")).EndsWith(" Balance")).ToList()
        Dim ledgers = Accounting.ClosingBalances()
        Assert.All(moves, Sub(l) Assert.True(ledgers.ContainsKey(CStr(l("ReceiptPayment"))), CStr(l("ReceiptPayment"))))
        ' Closing equals opening minus the movements. Opening 10000 with movements summing to 4000
        ' must close at 6000.
        Assert.Equal(amountOf("Closing Balance"), amountOf("Opening Balance") - moves.Sum(Function(l) Amount(l, "Amount")))
    End Sub

    <Fact>
    Public Sub PurchaseColumnarLeavesTheUsersOwnSheet1()
        ' The register removes a new workbook's empty Sheet1, not one holding the user's data.
        Dim made As Boolean
        Dim before As List(Of String) = Nothing
        host.Run(Sub()
                     ' The test creates Sheet1 only if it is missing, and it deletes the sheet at
                     ' the end only in that case.
                     made = Not host.SheetNames().Contains("Sheet1")
                     Dim ws = If(made, host.Excel.ActiveWorkbook.Worksheets.Add(), host.Excel.ActiveWorkbook.Worksheets("Sheet1"))
                     ws.Name = "Sheet1"
                     ws.Range("A1").Value = "Budget"
                     ' The names are captured after Sheet1 is set up, so Sheet1 is not counted
                     ' among the sheets the register adds.
                     before = host.SheetNames()
                 End Sub)
        Using dialogs = host.Answering()
            host.Run(Sub() Jobs.Run(Of T_CAAT.Frm_PurchaseRegisters_Columnar)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Purchase_Reg_Columnar.Execute(),
                                                                               Sub(f)
                                                                                   f.Chk_SelectAll.Checked = True
                                                                                   f.cmdOK.PerformClick()
                                                                               End Sub))
        End Using
        host.Run(Sub()
                     Assert.Contains(host.SheetNames().Except(before), Function(n) n.StartsWith("PurcRegColSum_SelLedgers"))
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets("Sheet1")
                     ' The user's value must survive the register. It is then cleared, so later
                     ' tests find Sheet1 as it was.
                     Assert.Equal("Budget", CStr(ws.Range("A1").Value))
                     ws.Range("A1").Value = Nothing
                     ' Alerts are off while deleting, because Excel would otherwise ask for
                     ' confirmation, and they are turned back on straight after.
                     host.Excel.DisplayAlerts = False
                     If made Then ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    <Fact>
    Public Sub SalesRegister4ZenOfAPeriodWithoutSalesLeavesTheUsersSheet()
        ' With no sales in the period the register ends on its message, and the sheet that was active keeps only the user's data.
        Dim before As List(Of String) = Nothing
        Dim ws As Object = Nothing
        host.Run(Sub()
                     ' The sheet added becomes the active one, which is the sheet the register
                     ' runs on.
                     ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     ws.Range("A1").Value = "Budget"
                     before = host.SheetNames()
                 End Sub)
        ' One OK answer is queued for the no-records message.
        Using dialogs = host.Answering(DialogResult.OK)
            host.Run(Sub() Jobs.Click(Of T_CAAT.Frm_SalesRegister4Zen)(host.Ribbon.Mnu_SalesReg4Zen,
                                                                        Sub(f)
                                                                            f.Rb_Custom_Vch.Checked = True
                                                                            f.Dtp_StartDate_Vch.Value = New Date(2020, 4, 1) : f.Dtp_EndDate_Vch.Value = New Date(2021, 3, 31)
                                                                            f.Btn_OK.PerformClick()
                                                                        End Sub))
            Assert.Contains(dialogs.Texts, Function(t) t.Contains("No Records meet the Criteria"))
        End Using
        host.Run(Sub()
                     Assert.Empty(host.SheetNames().Except(before))
                     ' A used range of just A1 means the register wrote nothing onto the user's
                     ' sheet.
                     Assert.Equal("A1", CStr(ws.UsedRange.Address(False, False)))
                     host.Excel.DisplayAlerts = False
                     ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    <Fact>
    Public Sub SalesColumnarLeavesTheUsersOwnSheet1()
        ' The register removes a new workbook's empty Sheet1, not one holding the user's data.
        Dim made As Boolean
        Dim before As List(Of String) = Nothing
        host.Run(Sub()
                     made = Not host.SheetNames().Contains("Sheet1")
                     Dim ws = If(made, host.Excel.ActiveWorkbook.Worksheets.Add(), host.Excel.ActiveWorkbook.Worksheets("Sheet1"))
                     ws.Name = "Sheet1"
                     ws.Range("A1").Value = "Budget"
                     before = host.SheetNames()
                 End Sub)
        Using dialogs = host.Answering()
            host.Run(Sub() Jobs.Run(Of T_CAAT.Frm_SalesRegisters_Columnar)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Sales_Reg_Columnr.Execute(),
                                                                            Sub(f)
                                                                                f.Chk_SelectAll.Checked = True
                                                                                f.cmdOK.PerformClick()
                                                                            End Sub))
        End Using
        host.Run(Sub()
                     Assert.Contains(host.SheetNames().Except(before), Function(n) n.StartsWith("SalesRegCol_SelLedgers"))
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets("Sheet1")
                     Assert.Equal("Budget", CStr(ws.Range("A1").Value))
                     ws.Range("A1").Value = Nothing
                     host.Excel.DisplayAlerts = False
                     If made Then ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    ''' <summary>Sales › Vouchers, Month-wise, February of the year 2023-24: a sale of 29 February 2024 is in the month's sheet.</summary>
    <Fact>
    Public Sub SalesVouchersMonthWiseFebruaryOfALeapYearKeepsThe29th()
        ' The voucher, dated 29 February 2024, is posted as an import request to the local
        ' accounting service before the job runs.
        Dim sale = <ENVELOPE><HEADER><TALLYREQUEST>Import Data</TALLYREQUEST></HEADER><BODY><IMPORTDATA><REQUESTDESC><REPORTNAME>Vouchers</REPORTNAME></REQUESTDESC>
                       <REQUESTDATA><TALLYMESSAGE><VOUCHER VCHTYPE="Sales" ACTION="Create"><DATE>20240229</DATE><VOUCHERTYPENAME>Sales</VOUCHERTYPENAME>
                           <VOUCHERNUMBER>29</VOUCHERNUMBER><PARTYLEDGERNAME>Alpha Retail</PARTYLEDGERNAME>
                           <ALLLEDGERENTRIES.LIST><LEDGERNAME>Alpha Retail</LEDGERNAME><AMOUNT>-2900</AMOUNT></ALLLEDGERENTRIES.LIST>
                           <ALLLEDGERENTRIES.LIST><LEDGERNAME>Sales - Local</LEDGERNAME><AMOUNT>2900</AMOUNT></ALLLEDGERENTRIES.LIST>
                       </VOUCHER></TALLYMESSAGE></REQUESTDATA></IMPORTDATA></BODY></ENVELOPE>
        Try
            Using web As New Net.WebClient()
                web.UploadString("http://localhost:9000", sale.ToString())
            End Using
            Dim before As List(Of String) = Nothing
            Using dialogs = host.Answering()
                host.Run(
                    Sub()
                        before = host.SheetNames()
                        Jobs.Run(Of T_CAAT.Frm_SalesReg_Basic)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Sales_Reg_Vouchers.Execute(),
                            Sub(f)
                                f.TabControl1.SelectedTab = f.MonthWise
                                ' OK on the first form opens the monthly form, so a nested
                                ' Jobs.Run drives it with only February ticked.
                                Jobs.Run(Of T_CAAT.Frm_VouchersMonthly)(AddressOf f.cmdOK.PerformClick,
                                    Sub(m)
                                        m.Chk_Feb.Checked = True
                                        m.cmdOK.PerformClick()
                                    End Sub)
                            End Sub)
                    End Sub)
                Assert.Empty(dialogs.Texts)
            End Using
            Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
            host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
            ' The 29th must appear with its 2900 credit to Sales - Local.
            Assert.Contains(lines, Function(l) CDate(l("Date")) = New Date(2024, 2, 29) AndAlso CStr(l("Particulars")) = "Sales - Local" AndAlso Amount(l, "CreditAmount") = 2900D)
        Finally
            ' The reset runs in Finally, so the imported sale cannot change the totals other tests
            ' compare against, even when an assertion fails.
            Accounting.StandIn("reset")
        End Try
    End Sub
    ''' <summary>Journal › Vouchers, Custom Period: reading the year's dates leaves Excel's screen updating and alerts on while the form stays open.</summary>
    <Fact>
    Public Sub JournalVouchersCustomPeriodLeavesExcelScreenUpdatingAndAlertsOn()
        Dim custom As Boolean
        Using dialogs = host.Answering()
            host.Run(Sub() Jobs.Run(Of T_CAAT.Frm_JournalReg_Basic)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Journal_Reg_Vouchers.Execute(),
                         Sub(f)
                             f.Rb_Custom_Vch.Checked = True
                             ' Both flags are read while the form is still open, after Custom
                             ' Period has loaded the year's dates.
                             custom = host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts
                         End Sub))
            Assert.Empty(dialogs.Texts)
        End Using
        Assert.True(custom)
    End Sub
    ''' <summary>Sales › Vouchers, Month-wise, User Location with the folder dialog cancelled: no save to an unchosen folder is tried, and the month's sheet stays in the workbook.</summary>
    <Fact>
    Public Sub SalesVouchersMonthWiseWithTheFolderDialogCancelledKeepsTheMonthsSheet()
        ' The workbook is captured up front, so its sheets are counted even if another workbook
        ' becomes active.
        Dim book As Object = Nothing
        Dim before As List(Of String) = Nothing
        Dim failure As Exception = Nothing
        Using dialogs = host.Answering()
            host.Run(
                Sub()
                    book = host.Excel.ActiveWorkbook
                    before = host.SheetNames()
                    Jobs.Run(Of T_CAAT.Frm_SalesReg_Basic)(Sub() T_CAAT.Globals.ThisAddIn.Reports_Sales_Reg_Vouchers.Execute(),
                        Sub(f)
                            f.TabControl1.SelectedTab = f.MonthWise
                            Jobs.Run(Of T_CAAT.Frm_VouchersMonthly)(
                                Sub()
                                    Try
                                        f.cmdOK.PerformClick()
                                    Catch ex As Exception
                                        failure = ex
                                    End Try
                                End Sub,
                                Sub(m)
                                    m.Chk_April.Checked = True
                                    ' User Location brings up the folder dialog.
                                    m.Rb_UserLocation.Checked = True
                                    ' The folder dialog is a form of its own: cancel it as a user does.
                                    Dim cancel As New Timer With {.Interval = 200}
                                    AddHandler cancel.Tick,
                                        Sub()
                                            ' Dialogs are found by type name, then given Cancel as
                                            ' their result before closing, so the job sees a
                                            ' cancelled choice.
                                            For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm").ToList()
                                                d.DialogResult = DialogResult.Cancel
                                                d.Close()
                                            Next
                                        End Sub
                                    cancel.Start()
                                    m.cmdOK.PerformClick()
                                    ' The cancel timer is disposed only after the monthly OK
                                    ' returns.
                                    cancel.Dispose()
                                End Sub)
                        End Sub)
                End Sub)
        End Using
        Assert.Null(failure)
        Dim names As New List(Of String)
        host.Run(Sub()
                     For Each ws In book.Worksheets
                         names.Add(ws.Name)
                     Next
                 End Sub)
        ' Exactly one sheet, the month's, must remain added to the workbook.
        Assert.Single(names.Except(before))
    End Sub
End Class
