''' <summary>Audit summaries and GST returns run from the worksheet's right-click menu.</summary>
<Collection("Host")>
Public Class AuditAndGstTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub AuditSummariesTrialBalanceCarriesEachLedgersClosingBalance()
        ' The books are read before the run so the sheet is compared with the accounting data as
        ' it stood when the report was built.
        Dim books = Accounting.ClosingBalances()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' The sheet names taken before the run let the new trial balance sheet be
                    ' found afterwards by exclusion, so Single fails if none or more than one
                    ' matching sheet appears.
                    before = host.SheetNames()
                    ' Execute shows the report form and blocks until it closes, so this timer,
                    ' ticking every 200 ms on the same thread, finds the visible form and drives
                    ' it; it stops first so later ticks do nothing while OK's work runs.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_AuditSummarise_Report)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.Chk_IndexSheet.Checked = False
                            f.Chk_TB_LedgersWithGroup.Checked = True
                            f.Btn_OK.PerformClick()
                            ' The form is closed only if clicking OK left it open.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.Analyse_Audit_Summaries.Execute()
                    driver.Dispose()
                End Sub)
            Assert.Contains(answers.Texts, Function(t) t.Contains("Successfully Imported the Audit Summarise Records."))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Single(Function(n) n.StartsWith("TB_LedgerWithGroups") AndAlso Not before.Contains(n))))
        ' Ledgers with a zero balance are skipped; each other one must have a row, and credit
        ' minus debit gives the signed balance, e.g. Cls_Credit 0 and Cls_Debit 1200 give -1200, a
        ' debit balance as the books report it.
        For Each ledger In books.Where(Function(b) b.Value <> 0)
            Dim line = lines.FirstOrDefault(Function(l) CStr(l("Name")) = ledger.Key)
            ' The ledger name is the message, so a missing row names its ledger.
            Assert.True(line IsNot Nothing, ledger.Key)
            Assert.Equal(ledger.Value, Amount(line, "Cls_Credit") - Amount(line, "Cls_Debit"))
        Next
    End Sub

    <Fact>
    Public Sub AuditSummariesFormLeavesExcelScreenUpdatingAndAlertsOnAfterReadingTheYear()
        Dim loaded, custom As Boolean
        host.Run(
            Sub()
                Dim form As New T_CAAT.Frm_AuditSummarise_Report()
                form.Show()
                ' Both flags are read once the form is shown, after its load has read the year,
                ' and again after switching to a custom period.
                loaded = host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts
                form.Rb_Custom.Checked = True
                custom = host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts
                form.Close()
            End Sub)
        Assert.True(loaded)
        Assert.True(custom)
    End Sub

    <Fact>
    Public Sub GstFormsLeaveExcelScreenUpdatingAndAlertsOnAfterReadingTheYear()
        Dim frozen As New List(Of String)
        host.Run(
            Sub()
                ' Each form is shown and switched to a custom period; its name is recorded if
                ' either flag is off, and both are turned back on so one form's state does not
                ' carry into the next.
                Dim readYear = Sub(form As Form, custom As RadioButton)
                                   form.Show()
                                   custom.Checked = True
                                   If Not (host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts) Then frozen.Add(form.Name)
                                   host.Excel.ScreenUpdating = True
                                   host.Excel.DisplayAlerts = True
                                   form.Close()
                               End Sub
                Dim gstr1 As New T_CAAT.Frm_GSTR1()
                readYear(gstr1, gstr1.Rb_Custom)
                Dim summary As New T_CAAT.Frm_GSTR1_Document_Summary()
                readYear(summary, summary.Rb_Custom)
                Dim gstr2 As New T_CAAT.Frm_GSTR2()
                readYear(gstr2, gstr2.Rb_Custom)
                Dim gstr3b As New T_CAAT.Frm_GSTR3B()
                readYear(gstr3b, gstr3b.Rb_Custom)
                Dim hsnSac As New T_CAAT.Frm_GSTR2_HSNSAC_Summary()
                readYear(hsnSac, hsnSac.Rb_Custom)
                Dim uqc As New T_CAAT.Frm_GSTUQC()
                readYear(uqc, uqc.Rb_Custom)
                Dim rates As New T_CAAT.Frm_GSTRates1()
                readYear(rates, rates.Rb_Custom)
                Dim eSugam As New T_CAAT.Frm_GST_eSugam()
                readYear(eSugam, eSugam.Rb_Custom)
            End Sub)
        Assert.Empty(frozen)
    End Sub

    <Fact>
    Public Sub ReportFormsLeaveExcelScreenUpdatingAndAlertsOnAfterReadingTheYear()
        Dim frozen As New List(Of String)
        ' The flags are turned back on after each check, so a form is reported only for what it
        ' left off itself.
        Dim check = Sub(name As String)
                        If Not (host.Excel.ScreenUpdating AndAlso host.Excel.DisplayAlerts) Then frozen.Add(name)
                        host.Excel.ScreenUpdating = True
                        host.Excel.DisplayAlerts = True
                    End Sub
        host.Run(
            Sub()
                ' The exceptions form is checked twice: once opened and once after switching to a
                ' custom period.
                Jobs.Click(Of T_CAAT.Frm_Audit_Exceptions)(host.Ribbon.Mnu_TCAAT_Exceptions,
                    Sub(f)
                        check(f.Name)
                        f.Rb_Custom.Checked = True
                        check(f.Name & " custom")
                    End Sub)
                Jobs.Click(Of T_CAAT.Frm_BillWiseTrans)(host.Ribbon.Mnu_TCAAT_BillWiseTransactions, Sub(f) check(f.Name))
                Jobs.Click(Of T_CAAT.Frm_LedgerScrutiny_3)(host.Ribbon.Mnu_LedgerScrutiny3, Sub(f) check(f.Name))
                Jobs.Click(Of T_CAAT.Frm_TranwithOption)(host.Ribbon.Mnu_TCAAT_LedgersWithGroups, Sub(f) check(f.Name))
                Jobs.Click(Of T_CAAT.Frm_TrialBalGroupItemwise)(host.Ribbon.Mnu_TCAAT_PeriodWise, Sub(f) check(f.Name))
                Jobs.Click(Of T_CAAT.Frm_UserStatistics)(host.Ribbon.Mnu_TCAAT_AllUsers, Sub(f) check(f.Name))
                ' The scheduler opens the Balance Sheet without the ribbon's own switching off and on.
                Dim balanceSheet As New T_CAAT.Frm_TallyBalanceSheet()
                balanceSheet.Show()
                check(balanceSheet.Name)
                balanceSheet.Close()
            End Sub)
        Assert.Empty(frozen)
    End Sub

    <Fact>
    Public Sub AuditSummariesExpenseColumnarKeepsEachLedgersOpeningAndClosingRows()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' The report queries the saved workbook, so it runs on one saved to disk.
                    host.Excel.Workbooks.Add().SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), "Columnar_" & Guid.NewGuid().ToString("N") & ".xlsx"))
                    ' The names are taken after saving, so only sheets the report adds count as
                    ' new.
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_AuditSummarise_Report)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.Chk_IndexSheet.Checked = False
                            f.Chk_ExpLedgerVoucherColumnar.Checked = True
                            f.Btn_OK.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.Analyse_Audit_Summaries.Execute()
                    driver.Dispose()
                End Sub)
            Assert.Contains(answers.Texts, Function(t) t.Contains("Successfully Imported the Audit Summarise Records."))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Single(Function(n) n.StartsWith("LedVchExp_Columnar") AndAlso Not before.Contains(n))))
        ' Each expense ledger has its opening and its closing row, typed OB and CB in the voucher type column.
        Dim balances = lines.Where(Function(l) CStr(l("VchType")) = "OB" OrElse CStr(l("VchType")) = "CB").GroupBy(Function(l) CStr(l("LedgerName"))).ToList()
        ' More than one ledger must have balance rows, so the loop below cannot pass on an empty
        ' sheet.
        Assert.True(balances.Count > 1)
        For Each ledger In balances
            ' Two OB or CB rows per ledger; the ledger name is the failure message.
            Assert.True(ledger.Count() = 2, ledger.Key)
        Next
    End Sub

    <Fact>
    Public Sub Gstr1SumsTheSalesAndCreditNotesOfTheYear()
        ' The GSTR1 return is run through its command, its form's OK is clicked, and the rows come
        ' back as cell arrays indexed by column.
        Dim rows = GstReturnsTests.RunReturn(Of T_CAAT.Frm_GSTR1)(host, Sub() T_CAAT.Globals.ThisAddIn.GST_Reports_GSTR1.Execute(), "GSTR1", Sub(f) f.cmdOK.PerformClick())
        ' Columns: table, particulars, count, taxable value, IGST, CGST, SGST, cess, tax, invoice value (unsigned).
        Dim invoices = rows.Where(Function(r) CStr(r(1)).Contains("Invoices")).ToList()
        Dim notes = rows.Where(Function(r) CStr(r(1)).Contains("Notes")).ToList()
        ' Every row must be an invoice row or a note row; any other kind of row fails this count.
        Assert.Equal(rows.Count, invoices.Count + notes.Count)
        ' The count column summed over invoice rows must equal the year's sales vouchers, and over
        ' note rows the credit notes.
        Assert.Equal(GstReturnsTests.VouchersOfType("Sales"), invoices.Sum(Function(r) GstReturnsTests.Num(r(2))))
        Assert.Equal(GstReturnsTests.VouchersOfType("Credit Note"), notes.Sum(Function(r) GstReturnsTests.Num(r(2))))
        ' Amounts are unsigned, so credit notes are subtracted: invoices with taxable value 10000
        ' and notes with 1000 give 9000, compared with the sales ledgers' total.
        Dim net = Function(c As Integer) invoices.Sum(Function(r) GstReturnsTests.Num(r(c))) - notes.Sum(Function(r) GstReturnsTests.Num(r(c)))
        Dim books = GstReturnsTests.GstBooks()
        Assert.Equal(books("Sales Accounts"), net(3))
        Assert.Equal(books("Output IGST"), net(4))
        Assert.Equal(books("Output CGST"), net(5))
        Assert.Equal(books("Output SGST"), net(6))
        For Each r In rows
            ' On each row taxable value plus tax equals invoice value, e.g. 1000 plus 180 gives
            ' 1180.
            Assert.Equal(GstReturnsTests.Num(r(3)) + GstReturnsTests.Num(r(8)), GstReturnsTests.Num(r(9)))
        Next
    End Sub
End Class
