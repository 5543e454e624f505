''' <summary>GST returns (GSTR-2, GSTR-3B) run from the worksheet's right-click menu, checked against the books.</summary>
<Collection("Host")>
Public Class GstReturnsTests
    ''' <summary>
    ''' The shared fixture whose UI thread runs every step here that touches the workbook or the
    ''' add-in's forms; each test class of the "Host" collection gets this same instance.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub Gstr2SumsThePurchasesAndDebitNotesOfTheYear()
        ' RunReturn opens the GSTR-2 form, presses OK with the form's defaults, and returns each
        ' data row of the new sheet, below its heading row, as an array indexed by column.
        Dim rows = RunReturn(Of T_CAAT.Frm_GSTR2)(host, Sub() T_CAAT.Globals.ThisAddIn.GST_Reports_GSTR2.Execute(), "GSTR2", Sub(f) f.cmdOK.PerformClick())
        ' Columns: table, particulars, count, taxable value, IGST, CGST, SGST, cess, tax, invoice value (unsigned).
        Dim invoices = rows.Where(Function(r) CStr(r(1)).Contains("Invoices") OrElse CStr(r(1)).Contains("Unregistered Dealers")).ToList()
        ' No row can escape the sums: the equality below checks that the invoice and note filters
        ' together account for every row.
        Dim notes = rows.Where(Function(r) CStr(r(1)).Contains("Notes")).ToList()
        Assert.Equal(rows.Count, invoices.Count + notes.Count)
        ' Summed over invoice lines, the count column must equal the company's Purchase voucher
        ' total, and the note lines' count must equal the Debit Note total.
        Assert.Equal(VouchersOfType("Purchase"), invoices.Sum(Function(r) Num(r(2))))
        Assert.Equal(VouchersOfType("Debit Note"), notes.Sum(Function(r) Num(r(2))))
        ' The sheet shows every amount unsigned, so notes are subtracted here: invoices with
        ' taxable value 1,000 and notes with 200 give a net of 800 for column 3.
        Dim net = Function(c As Integer) invoices.Sum(Function(r) Num(r(c))) - notes.Sum(Function(r) Num(r(c)))
        ' Indexing books with a key that has no ledger throws KeyNotFoundException, which fails
        ' the test.
        Dim books = GstBooks()
        ' GstBooks gives credit balances as positive, so purchase and input-tax debit balances
        ' come back negative and are negated. A closing balance of -800 matches a net of 800.
        Assert.Equal(-books("Purchase Accounts"), net(3))
        Assert.Equal(-books("Input IGST"), net(4))
        Assert.Equal(-books("Input CGST"), net(5))
        Assert.Equal(-books("Input SGST"), net(6))
        ' Each row must add up: tax (8) is IGST + CGST + SGST + cess, and invoice value (9) is
        ' taxable value plus that tax.
        For Each r In rows
            Assert.Equal(Num(r(4)) + Num(r(5)) + Num(r(6)) + Num(r(7)), Num(r(8)))
            Assert.Equal(Num(r(3)) + Num(r(8)), Num(r(9)))
        Next
    End Sub

    <Fact>
    Public Sub Gstr3bReturnFormatCarriesTheTaxLedgersAndEachVoucher()
        ' Default options: details, return (table-wise) format.
        Dim rows = RunReturn(Of T_CAAT.Frm_GSTR3B)(host, Sub() T_CAAT.Globals.ThisAddIn.GST_Reports_GSTR3B.Execute(), "GSTR3B", Sub(f) f.cmdOK.PerformClick())
        ' Columns: table, particulars, taxable value, IGST, CGST, SGST, cess, tax (unsigned).
        Dim books = GstBooks()
        ' Single fails if the outward-supplies line is missing or repeated. Output ledgers hold
        ' credit balances, which are positive in GstBooks, so they are compared without a sign
        ' change.
        Dim outward = rows.Single(Function(r) CStr(r(1)).StartsWith("Outward taxable supplies"))
        Assert.Equal(books("Sales Accounts"), Num(outward(2)))
        Assert.Equal(books("Output IGST"), Num(outward(3)))
        Assert.Equal(books("Output CGST"), Num(outward(4)))
        Assert.Equal(books("Output SGST"), Num(outward(5)))
        ' Input tax credit comes from debit balances, so the books' negative figures are negated
        ' here as well.
        Dim itc = rows.Single(Function(r) CStr(r(1)) = "All other ITC")
        Assert.Equal(-books("Input IGST"), Num(itc(3)))
        Assert.Equal(-books("Input CGST"), Num(itc(4)))
        Assert.Equal(-books("Input SGST"), Num(itc(5)))
        ' Each table line is followed by a line per voucher of it.
        Dim i = rows.IndexOf(outward)
        ' Voucher detail lines have an empty table column, which RunReturn stores as "". TakeWhile
        ' stops at the next line that has a table value, so only the outward table's own details
        ' are counted.
        Dim details = rows.Skip(i + 1).TakeWhile(Function(r) CStr(r(0)) = "").ToList()
        ' Sales and credit-note vouchers both feed the outward table, one detail line each. The
        ' count is converted to Decimal to match VouchersOfType.
        Assert.Equal(VouchersOfType("Sales") + VouchersOfType("Credit Note"), CDec(details.Count))
        ' This is the same per-row tax check as in GSTR-2, shifted one column left because this
        ' layout has no count column.
        For Each r In rows
            Assert.Equal(Num(r(3)) + Num(r(4)) + Num(r(5)) + Num(r(6)), Num(r(7)))
        Next
    End Sub

    ''' <summary>Runs a GST return job with its form filled by fill, and reads the new sheet (prefix) by column position.</summary>
    Public Shared Function RunReturn(Of TForm As Form)(host As HostFixture, job As Action, prefix As String, fill As Action(Of TForm)) As List(Of Object())
        ' The sheet names are taken inside the first Run, before the job, so that afterwards the
        ' sheet the job added can be found by difference.
        Dim before As List(Of String) = Nothing
        ' No answers are given, so the assertion after Run passes only if answers.Texts is empty.
        ' Any texts it holds are joined into the failure message.
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' If job shows the form modally, the call does not return until the form
                    ' closes. A WinForms timer ticks on this same thread's message loop, so it can
                    ' still find and fill the form every 200 ms.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            ' Only a visible form of the requested type counts. Until one appears,
                            ' the tick returns and tries again on the next tick.
                            Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' The timer is stopped before fill, so work that fill starts, such as
                            ' the OK click running the job, cannot re-enter this handler.
                            driver.Stop()
                            fill(f)
                            ' The form is closed if fill left it open, so that job can return. The
                            ' IsDisposed check skips a form that OK already disposed.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    job()
                    ' If the form never appeared, the timer kept ticking until this point.
                    driver.Dispose()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim rows As New List(Of Object())
        host.Run(
            Sub()
                ' Single requires exactly one new sheet, and the prefix check ties that sheet to
                ' this return.
                Dim added = host.SheetNames().Except(before).Single()
                Assert.StartsWith(prefix, added)
                Dim ws = host.Excel.ActiveWorkbook.Worksheets(added)
                ' The width comes from UsedRange, so every line has the same length. Row 1, the
                ' headings, is skipped.
                Dim columns As Integer = ws.UsedRange.Columns.Count
                For r As Integer = 2 To ws.UsedRange.Rows.Count
                    Dim line(columns - 1) As Object
                    For c As Integer = 1 To columns
                        ' Empty cells read as Nothing and are stored as "", so CStr and Num treat
                        ' them alike.
                        line(c - 1) = If(ws.Cells(r, c).Value, "")
                    Next
                    rows.Add(line)
                Next
            End Sub)
        ' A return with no data lines fails here instead of passing sums over nothing.
        Assert.NotEmpty(rows)
        Return rows
    End Function

    ''' <summary>
    ''' Nothing and blank text count as zero. Anything else goes through CDec, so non-numeric text
    ''' throws.
    ''' </summary>
    Public Shared Function Num(value As Object) As Decimal
        If value Is Nothing OrElse CStr(value) = "" Then Return 0D
        Return CDec(value)
    End Function

    ''' <summary>Non-cancelled vouchers of a type.</summary>
    Public Shared Function VouchersOfType(name As String) As Decimal
        ' The total is read from the first row's first column of the query result.
        Return CDec(Accounting.Query("Select $_TotalVouchers from VoucherType Where $Name = '" & name & "'").Rows(0)(0))
    End Function

    ''' <summary>Closing balances (credit positive) of the GST ledgers, and of the sales and purchase ledgers by group.</summary>
    Public Shared Function GstBooks() As Dictionary(Of String, Decimal)
        Dim res As New Dictionary(Of String, Decimal)
        For Each r As DataRow In Accounting.Query("Select $Name, $Parent, $_ClosingBalance from Ledger").Rows
            ' A null closing balance counts as zero.
            Dim amount = If(IsDBNull(r(2)), 0D, CDec(r(2)))
            ' Ledgers under Sales Accounts or Purchase Accounts are pooled under the group name,
            ' and every other ledger keeps its own name. For example, two sales ledgers closing at
            ' 500 and 300 give res("Sales Accounts") = 800.
            Dim key = If(CStr(r(1)) = "Sales Accounts" OrElse CStr(r(1)) = "Purchase Accounts", CStr(r(1)), CStr(r(0)))
            ' The amount is added to any value already under the key, so pooled ledgers sum
            ' instead of overwriting each other.
            res(key) = If(res.ContainsKey(key), res(key), 0D) + amount
        Next
        Return res
    End Function

    <Fact>
    Public Sub Gstr3bSummaryFormatGivesTheTaxableValueColumnTheAmountStyle()
        ' This test takes its own snapshot of the sheet names, because the one inside RunReturn is
        ' local to it.
        Dim before As List(Of String) = Nothing
        host.Run(Sub() before = host.SheetNames())
        ' Summary format drops the table column, so the taxable value moves from C to B.
        RunReturn(Of T_CAAT.Frm_GSTR3B)(host, Sub() T_CAAT.Globals.ThisAddIn.GST_Reports_GSTR3B.Execute(), "GSTR3B",
            Sub(f)
                ' Summary format is chosen before OK is pressed.
                f.Rb_SummaryFormat.Checked = True
                f.cmdOK.PerformClick()
            End Sub)
        Dim taxable As String = Nothing, igst As String = Nothing
        host.Run(
            Sub()
                Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single())
                ' The formats are read from row 2, the first data row. In this layout B holds the
                ' taxable value and C holds IGST.
                taxable = CStr(ws.Range("B2").NumberFormat)
                igst = CStr(ws.Range("C2").NumberFormat)
            End Sub)
        ' IGST must carry an explicit number format, and the taxable value must carry the very
        ' same one.
        Assert.NotEqual("General", igst)
        Assert.Equal(igst, taxable)
    End Sub
End Class
