''' <summary>Export › Analyse › Audit: Cash Trans., Exceptions (Document Assurance) and Summaries, run from their buttons.</summary>
<Collection("Host")>
Public Class AuditFormsTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Clicks the button, answers its prompt Yes, ticks the form's boxes, presses OK; returns the new sheets' rows by sheet and the messages.</summary>
    Private Function RunForm(Of T As Form)(button As Microsoft.Office.Tools.Ribbon.RibbonButton, tick As Action(Of T), ByRef texts As List(Of String)) As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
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
                    button.PerformClick()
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
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Audit_CashBankTrans)(host.Ribbon.Mnu_TCAAT_CashTransactions,
            Sub(f)
                f.Chk_CashReceiptsMoreThan10K.Checked = True
                f.Chk_CashPaymentsMoreThan10K.Checked = True
                f.Chk_IndexSheet.Checked = False
                f.Btn_OK.PerformClick()
            End Sub, texts)
        Assert.Contains(texts, Function(t) t.Contains("Successfully Imported the Cash Transactions related Reports."))
        Assert.Contains("CashRctGr10000", made.Keys)
        Assert.Contains("CashPymtGr10000", made.Keys)
        Dim rows = made.Values.SelectMany(Function(s) s).ToList()
        Dim listed = Function(day As Date, amount As Decimal) rows.Any(Function(r) r.Values.Any(Function(v) IsDate(v) AndAlso CDate(v).Date = day) AndAlso
                                                                             r.Values.Any(Function(v) IsNumeric(v) AndAlso CDec(v) = amount))
        Assert.True(listed(New Date(2024, 2, 28), 10200D), "cash payment of 10,200")
        Assert.True(listed(New Date(2024, 3, 20), 12000D), "cash receipt of 12,000")
    End Sub

    <Fact>
    Public Sub ExceptionsRunTheStagedVerificationsOfTheTickedBoxes()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_Assurance_VerifyTrans)(host.Ribbon.Mnu_tCAAT_Document_Assurance_Verify_Trans,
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
    Public Sub SummariesListTheCashAndSalesVouchersOfTheYear()
        Dim texts As List(Of String) = Nothing
        Dim made = RunForm(Of T_CAAT.Frm_AuditSummaries)(host.Ribbon.Mnu_TCAAT_AuditSummaries,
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
End Class
