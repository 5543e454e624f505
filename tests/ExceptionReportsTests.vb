''' <summary>
''' Jobs that read the accounting program's own audit reports (repeated amounts, holiday vouchers, highest and lowest
''' transactions, transfers between banks, e-way bills), run from their buttons and cell menu as a user does.
''' </summary>
<Collection("Host")>
Public Class ExceptionReportsTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Starts the job; once its form shows, fill sets it and presses OK. Returns the new sheets' rows by name and the messages shown.</summary>
    Private Function RunJob(Of T As Form)(start As Action, fill As Action(Of T), ByRef texts As List(Of String)) As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub()
                         before = host.SheetNames()
                         Jobs.Run(start, fill)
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
    Public Sub RepeatedTransactionsListTheAmountsALedgerCarriesInMoreThanOneVoucher()
        Dim texts As List(Of String) = Nothing
        Dim made = RunJob(Of T_CAAT.Frm_RepeatedTrans)(Sub() host.Ribbon.Mnu_Repeated_Transactions.PerformClick(), Sub(f) f.cmdOK.PerformClick(), texts)
        Dim rows = made.Single(Function(s) s.Key.Contains("RepeatTransactions")).Value
        ' HDFC Bank paid 50,000 in Payment 1 and Contra 3, and 25,000 in Payments 2 and 10; each payroll voucher deducted 400.
        Assert.Equal({"HDFC Bank 25000 2", "HDFC Bank 50000 2", "Professional Tax 400 2"},
                     rows.Select(Function(r) r("LedgerName") & " " & Amount(r, "Amount") & " " & Amount(r, "NoOfVouchers")).OrderBy(Function(s) s).ToArray())
        Assert.Equal("Current Assets", CStr(rows.First(Function(r) CStr(r("LedgerName")) = "HDFC Bank")("PrimaryGroup")))
    End Sub

    <Fact>
    Public Sub ExceptionsListTheHolidayVouchersAndEachLedgersHighestAndLowestTransaction()
        Dim texts As List(Of String) = Nothing
        Dim made = RunJob(Of T_CAAT.Frm_Audit_Exceptions)(Sub() host.Ribbon.Mnu_TCAAT_Exceptions.PerformClick(),
            Sub(f)
                f.Chk_TransactionsonHolidays.Checked = True
                f.Chk_HightestAndLowestValueTrans.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Exceptions related Reports."))
        ' The vouchers of the year dated on a Sunday.
        Dim holidays = made.Single(Function(s) s.Key.Contains("TransactionsOnHolidays")).Value
        Assert.Equal({"Contra 3", "Journal 4", "Journal 5", "Payment 2", "Sales 3"}, holidays.Select(Function(r) r("VchType") & " " & r("VchNo")).OrderBy(Function(s) s).ToArray())
        Assert.All(holidays, Sub(r) Assert.Equal(DayOfWeek.Sunday, CDate(r("Date")).DayOfWeek))
        Assert.Equal(54870D, Amount(holidays.Single(Function(r) CStr(r("Name")) = "Gamma Mart"), "TransactionValueDr"))
        ' HDFC Bank's transactions run from the payment of 1,03,840 down to the bank charges of 590.
        Dim hdfc = made.Single(Function(s) s.Key.Contains("HighLowestValTrans")).Value.Single(Function(r) CStr(r("AccName")) = "HDFC Bank")
        Assert.Equal({103840D, 590D, 103250D}, {Amount(hdfc, "HighestValue"), Amount(hdfc, "LowestValue"), Amount(hdfc, "Difference")})
    End Sub

    <Fact>
    Public Sub DocumentAssuranceListsTheTransfersBetweenBanks()
        Dim texts As List(Of String) = Nothing
        Dim made = RunJob(Of T_CAAT.Frm_Assurance_VerifyTrans)(Sub() host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans.PerformClick(),
            Sub(f)
                f.Chk_InterBankTrans1.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        ' Contra 3 moved 50,000 from HDFC Bank to the SBI overdraft; the second line takes the voucher's details from the first.
        Dim lines = made.Single(Function(s) s.Key.StartsWith("InterBank_Trans")).Value
        Assert.Equal(2, lines.Count)
        Assert.All(lines, Sub(r) Assert.Equal("Contra 3 " & New Date(2024, 3, 10), r("Voucher Type") & " " & r("Voucher No") & " " & CDate(r("Date"))))
        Assert.Equal(50000D, Amount(lines.Single(Function(r) CStr(r("AccName")) = "SBI Overdraft"), "Debit"))
        Assert.Equal(50000D, Amount(lines.Single(Function(r) CStr(r("AccName")) = "HDFC Bank"), "Credit"))
    End Sub

    <Fact>
    Public Sub ESugamListsTheInvoicesOfGoodsWithTheirEWayBills()
        Dim texts As List(Of String) = Nothing
        Dim made = RunJob(Of T_CAAT.Frm_GST_eSugam)(Sub() T_CAAT.Globals.ThisAddIn.GST_Reports_GST_eSugam.Execute(), Sub(f) f.cmdOK.PerformClick(), texts)
        Dim invoices = made.Single(Function(s) s.Key.StartsWith("eSugam_All")).Value
        Assert.Equal(GstReturnsTests.VouchersOfType("Sales") + GstReturnsTests.VouchersOfType("Purchase"), invoices.Count)
        ' Only the interstate sale of smartphones has moved under an e-way bill.
        Dim moved = invoices.Single(Function(r) r("eSugamNumber") IsNot Nothing)
        Assert.Equal("Sales 2 331001234567", moved("VoucherType") & " " & moved("VoucherNumber") & " " & CStr(moved("eSugamNumber")))
        Assert.All(invoices, Sub(r) Assert.Equal(Amount(r, "TotalInvoiceValue"), Amount(r, "TaxableValue") + Amount(r, "TotalTaxAmount") + Amount(r, "OtherAmount")))
    End Sub
End Class
