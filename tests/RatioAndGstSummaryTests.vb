''' <summary>Ratio Analysis (ribbon) and the GSTR-1 document and GSTR-2 HSN/SAC summaries (right-click), run as a user does.</summary>
<Collection("Host")>
Public Class RatioAndGstSummaryTests
    ''' <summary>
    ''' Shared fixture that xUnit injects from the "Host" collection; Excel is reached only through
    ''' host.Run.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Opens the job, lets the fill step set the form and press OK, and returns the rows of the sheet it adds.</summary>
    Private Function RunJob(Of TForm As Form)(start As Action, fill As Action(Of TForm)) As List(Of Dictionary(Of String, Object))
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' The 200 ms Windows Forms timer finds the job's form while start is still
                    ' running, including inside a modal loop.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' Stopping the timer first keeps a later tick from driving the same
                            ' form again while fill runs.
                            driver.Stop()
                            fill(f)
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    start()
                    driver.Dispose()
                End Sub)
            ' These jobs must finish without showing any message; the texts are listed, joined by
            ' " | ", on failure.
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        Return lines
    End Function

    ''' <summary>A "1,234.00 Dr" / "Cr" cell as a signed amount, credit positive.</summary>
    Private Shared Function DrCr(v As Object) As Decimal
        ' The text is trimmed first, so a trailing space does not hide the Dr suffix.
        Dim s = CStr(v).Trim()
        ' Both suffixes are removed and the rest is parsed. For example, "1,234.00 Dr" becomes
        ' "1,234.00" and then 1234.00; "500.00 Cr" gives 500.00.
        Dim n = CDec(s.Replace("Dr", "").Replace("Cr", "").Trim())
        ' Only a trailing Dr flips the sign, so "1,234.00 Dr" returns -1234.00, while a Cr or
        ' unmarked value stays positive.
        Return If(s.EndsWith("Dr"), -n, n)
    End Function

    <Fact>
    Public Sub RatioAnalysisShowsTheYearsGroupBalances()
        Dim lines = RunJob(Of T_CAAT.Frm_RatioAnalysis)(
            Sub() host.Ribbon.Mnu_TCAAT_Ratios.PerformClick(),
            Sub(f)
                ' The form takes its period from the start year typed here.
                f.Txt_StartYear.Text = "2023"
                f.cmdOK.PerformClick()
            End Sub)
        ' Rows are looked up by the text in their first column, and the value is the second
        ' column, read by position rather than by header name.
        Dim value = Function(name As String) lines.Single(Function(l) CStr(l.Values.ElementAt(0)) = name).Values.ElementAt(1)
        ' Closing balances are summed per primary group. For example, two bank ledgers at -100 and
        ' -50 give -150 for Bank Accounts.
        Dim books = Accounting.Query("Select $_PrimaryGroup, $_ClosingBalance from Ledger").Rows.Cast(Of DataRow)().
            GroupBy(Function(r) CStr(r(0))).ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(r) CDec(r(1))))
        For Each g In {"Sundry Debtors", "Sundry Creditors", "Cash-in-Hand", "Bank Accounts", "Sales Accounts", "Purchase Accounts"}
            ' DrCr puts debit amounts on the negative side. Equality with the book sums relies on
            ' the books using that same sign.
            Assert.Equal(books(g), DrCr(value(g)))
        Next
        ' Current assets and liabilities are both there, so the current ratio reads as a percentage.
        Assert.EndsWith("%", CStr(value("Current Ratio")))
    End Sub

    <Fact>
    Public Sub Gstr1DocumentSummaryCountsTheSalesInvoices()
        Dim lines = RunJob(Of T_CAAT.Frm_GSTR1_Document_Summary)(
            Sub() T_CAAT.Globals.ThisAddIn.GST_Trans_GSTR1_Doc_Sumy.Execute(),
            Sub(f) f.cmdOK.PerformClick())
        ' Row 0 is the Sales voucher type: column 0 total vouchers, column 1 cancelled, column 2
        ' last number used.
        Dim sales = Accounting.Query("Select $_TotalVouchers, $_CancelledVouchers, $LastNumber from VoucherType Where $Name = 'Sales'").Rows(0)
        Dim invoices = lines.Single(Function(l) CStr(l("NatureOfDocument")) = "Invoices for outward supply")
        ' Invoice numbers are expected to run from 1 to the last number of the Sales type.
        Assert.Equal(1D, Amount(invoices, "VchNoFrom"))
        Assert.Equal(CDec(sales(2)), Amount(invoices, "VchNoTo"))
        Assert.Equal(CDec(sales(0)), Amount(invoices, "NoofVouchers"))
        Assert.Equal(CDec(sales(1)), Amount(invoices, "NoofCancelledVouchers"))
        ' The total counts issued and cancelled together; for example, 10 issued and 2 cancelled
        ' must show 12.
        Assert.Equal(CDec(sales(0)) + CDec(sales(1)), Amount(invoices, "TotalNoofVouchers"))
    End Sub

    <Fact>
    Public Sub Gstr2HsnSacSummaryAddsUpToThePurchasesAndInputTax()
        Dim lines = RunJob(Of T_CAAT.Frm_GSTR2_HSNSAC_Summary)(
            Sub() T_CAAT.Globals.ThisAddIn.GST_Trans_GSTR2_HSNSAC_Sumr.Execute(),
            Sub(f)
                ' A custom period from 1 April 2023 to 31 March 2024 is set before OK.
                f.Rb_Custom.Checked = True
                f.Dtp_StartDate.Value = New Date(2023, 4, 1)
                f.Dtp_EndDate.Value = New Date(2024, 3, 31)
                f.cmdOK.PerformClick()
            End Sub)
        Dim books = Accounting.ClosingBalances()
        ' The closing balances of all ledgers under Purchase Accounts are added up.
        Dim purchases = Accounting.Query("Select $_ClosingBalance from Ledger Where $_PrimaryGroup = 'Purchase Accounts'").Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r(0)))
        ' The book sums are negated before comparing, so a purchases sum of -100000 must appear as
        ' 100000 of taxable value across all rows.
        Assert.Equal(-purchases, lines.Sum(Function(l) Amount(l, "TaxableValue")))
        ' Each input tax column, summed over all rows, must equal the negated closing balance of
        ' the matching input tax ledger.
        Assert.Equal(-books("Input IGST"), lines.Sum(Function(l) Amount(l, "IntegratedTaxAmount")))
        Assert.Equal(-books("Input CGST"), lines.Sum(Function(l) Amount(l, "CentralTaxAmount")))
        Assert.Equal(-books("Input SGST"), lines.Sum(Function(l) Amount(l, "StateTaxAmount")))
        ' The USB cables bought, less those returned on the debit note.
        Dim usb = lines.Single(Function(l) CStr(l("HSN_SAC")) = "8544")
        ' The row for HSN 8544 must show a net quantity of 15.
        Assert.Equal(15D, Amount(usb, "TotalQuantity"))
    End Sub
End Class
