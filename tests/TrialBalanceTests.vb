''' <summary>The trial balance jobs against the sample company's books.</summary>
<Collection("Host")>
Public Class TrialBalanceTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub LedgerWiseCarriesEachLedgersClosingBalance()
        ' Closing balances from the books, keyed by ledger name, with credit counted as positive,
        ' as the comparison below shows.
        Dim books = Accounting.ClosingBalances()
        ' Answers Yes to the job's question.
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_LedgerWise.PerformClick())
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "TB_Ledgerwise"))
        For Each line In lines
            Dim name = CStr(line("Name"))
            If name = "Stock-in-Hand" Then
                ' The opening stock, which balances the books.
                Assert.Equal(books.Values.Sum(), Amount(line, "Closing_Debit") - Amount(line, "Closing_Credit"))
            Else
                ' Every sheet ledger other than Stock-in-Hand must exist in the books.
                Assert.True(books.ContainsKey(name), name)
                ' Credit minus debit is compared with the books. A ledger of 500 must net to 500,
                ' for example Closing_Credit 500 with an empty Closing_Debit, which Amount reads
                ' as 0.
                Assert.Equal(books(name), Amount(line, "Closing_Credit") - Amount(line, "Closing_Debit"))
            End If
        Next
        Dim shown = lines.Select(Function(l) CStr(l("Name"))).ToList()
        ' Every ledger with a nonzero balance must appear; ledgers at zero may be left out.
        Assert.All(books.Where(Function(b) b.Value <> 0).Select(Function(b) b.Key), Sub(name) Assert.Contains(name, shown))
    End Sub

    <Fact>
    Public Sub GroupWiseBalances()
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' The form's records are loaded directly with TransType Group, without going
                    ' through the ribbon.
                    Dim form As New T_CAAT.Frm_TrialOpTrans()
                    form.TransType = "Group"
                    form.Load_Records()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "TB_Groupwise"))
        Assert.NotEmpty(lines)
        ' Closing debits and credits must total the same, as must the openings. Empty cells count
        ' as 0.
        Assert.Equal(lines.Sum(Function(l) Amount(l, "Closing_Debit")), lines.Sum(Function(l) Amount(l, "Closing_Credit")))
        Assert.Equal(lines.Sum(Function(l) Amount(l, "Opening_Debit")), lines.Sum(Function(l) Amount(l, "Opening_Credit")))
    End Sub

    <Fact>
    Public Sub ClosingLedgerBalancesListsEveryLedgerWithABalance()
        ' Ledgers with a nonzero opening or closing balance in the books.
        Dim withBalance = Accounting.Query("Select $Name from Ledger Where $OpeningBalance <> 0 Or $_ClosingBalance <> 0").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        host.Run(
            Sub()
                Dim form As New T_CAAT.Frm_TallyTrialBalance()
                form.Show()
                form.cmdOK.PerformClick()
            End Sub)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "TrialBalance"))
        Dim shown = lines.Select(Function(l) CStr(l("LedgerName"))).ToList()
        ' Both sides are sorted, so row order does not matter. The counts must match too, so a
        ' ledger listed twice fails.
        Assert.Equal(withBalance.OrderBy(Function(n) n), shown.OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub ClosingLedgerBalancesWithThisYearBalanceKeepsTheMovementColumnsInPlace()
        Dim before As List(Of String) = Nothing
        Dim headers As New List(Of String)
        Dim stock As Dictionary(Of String, Object) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim form As New T_CAAT.Frm_TallyTrialBalance()
                    form.Show()
                    ' The year column is switched on, together with a stock-in-trade amount of
                    ' 1000.
                    form.Chk_ThisYearBalance.Checked = True
                    form.Chk_StockInTrade.Checked = True
                    form.Txt_StockInTrade.Text = "1000"
                    form.cmdOK.PerformClick()
                    ' The one new sheet holds the report.
                    Dim name = host.SheetNames().Except(before).Single()
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets(name)
                    For c As Integer = 1 To ws.UsedRange.Columns.Count
                        headers.Add(CStr(ws.Cells(1, c).Value))
                    Next
                    stock = Sheets.Rows(host.Excel, name).Single(Function(l) CStr(l("LedgerName")) = "Stock In Trade")
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        ' Ten headers in this exact order, with ThisYearBalance last, after the closing columns.
        Assert.Equal({"LedgerName", "ParentName", "PrimaryGroup", "Opening_Debit", "Opening_Credit", "Trans_Dr", "Trans_Cr", "Closing_Debit", "Closing_Credit", "ThisYearBalance"}, headers)
        ' The stock-in-trade amount goes to the same columns as without a year column, not to the year's balance.
        Assert.Equal(1000D, Amount(stock, "Trans_Cr"))
        ' An empty ThisYearBalance cell reads as 0 through Amount.
        Assert.Equal(0D, Amount(stock, "ThisYearBalance"))
    End Sub

    <Fact>
    Public Sub StockSummaryWritesEachItemsOpeningQuantity()
        ' Maps each stock item name to its opening quantity. ToDictionary throws on a repeated
        ' name.
        Dim items = Accounting.Query("Select $Name, $OpeningBalance from StockItem").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        host.Run(
            Sub()
                Dim form As New T_CAAT.Frm_StockSummaryItemwiseGroup()
                form.Show()
                form.cmdOK.PerformClick()
            End Sub)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "Mst_Stock_Ledgerwise_Det"))
        For Each item In items
            ' Rows are matched on the Particulars column; every item must have a row.
            Dim line = lines.FirstOrDefault(Function(l) CStr(l("Particulars")) = item.Key)
            Assert.NotNull(line)
            Assert.Equal(item.Value, Amount(line, "OpQty"))
        Next
    End Sub

    <Fact>
    Public Sub StockSummaryWithTheDatesReversedLeavesExcelAlertsOn()
        Dim alerts, updating As Boolean
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim form As New T_CAAT.Frm_StockSummaryItemwiseGroup()
                    form.Show()
                    ' The start date is after the end date: 31 March 2024 to 1 April 2023.
                    form.Dtp_StartDate.Value = New Date(2024, 3, 31)
                    form.Dtp_EndDate.Value = New Date(2023, 4, 1)
                    form.cmdOK.PerformClick()
                    ' Captured right after the job has answered the dates, before the form closes.
                    alerts = host.Excel.DisplayAlerts
                    updating = host.Excel.ScreenUpdating
                    form.Close()
                End Sub)
            ' Exactly one message, with this text.
            Assert.Equal({"eCAAT: Check the Start and End Period Dates."}, answers.Texts)
        End Using
        ' Both settings must be back on after the refused run.
        Assert.True(alerts)
        Assert.True(updating)
    End Sub

    <Fact>
    Public Sub StockSummaryForACustomPeriodLeavesExcelScreenUpdatingOn()
        Dim alerts, updating As Boolean
        host.Run(
            Sub()
                Dim form As New T_CAAT.Frm_StockSummaryItemwiseGroup()
                form.Show()
                ' Only the Custom option is chosen. The settings are read straight after, without
                ' running the report.
                form.Rb_Custom.Checked = True
                alerts = host.Excel.DisplayAlerts
                updating = host.Excel.ScreenUpdating
                form.Close()
            End Sub)
        Assert.True(alerts)
        Assert.True(updating)
    End Sub

    <Fact>
    Public Sub LedgersWithGroupsListsEveryLedgerWithABalance()
        ' The same list of ledgers with a balance as in the closing balances test.
        Dim withBalance = Accounting.Query("Select $Name from Ledger Where $OpeningBalance <> 0 Or $_ClosingBalance <> 0").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim form As New T_CAAT.Frm_TranwithOption()
                    form.Show()
                    form.Dtp_StartDate.Value = New Date(2023, 4, 1)
                    form.Dtp_EndDate.Value = New Date(2024, 3, 31)
                    form.cmdOK.PerformClick()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim cells As New List(Of String)
        host.Run(
            Sub()
                Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single())
                ' Every cell of the used range is collected as text, so a name counts wherever it
                ' stands in the sheet.
                For r As Integer = 1 To ws.UsedRange.Rows.Count
                    For c As Integer = 1 To ws.UsedRange.Columns.Count
                        cells.Add(CStr(ws.Cells(r, c).Value))
                    Next
                Next
            End Sub)
        ' Each ledger with a balance must appear in some cell.
        Assert.All(withBalance, Sub(name) Assert.Contains(name, cells))
    End Sub

    <Fact>
    Public Sub LedgersWithGroupsWithoutParentAreSortedByPrimaryGroup()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim form As New T_CAAT.Frm_TranwithOption()
                    form.Show()
                    form.Dtp_StartDate.Value = New Date(2023, 4, 1)
                    form.Dtp_EndDate.Value = New Date(2024, 3, 31)
                    ' The Parent column is left out of the report.
                    form.Chk_Parent.Checked = False
                    form.cmdOK.PerformClick()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' With the Parent column gone the primary group sits in column B: each group's ledgers stand together.
        Dim groups = lines.Select(Function(l) CStr(l("Primary_Group"))).ToList()
        ' There must be at least two groups, or the run check below proves nothing.
        Assert.True(groups.Distinct().Count() > 1)
        ' Keeps the first of each run of equal neighbours: A,A,B,B,C gives A,B,C, while A,B,A
        ' stays A,B,A.
        Dim runs = groups.Where(Function(g, i) i = 0 OrElse g <> groups(i - 1)).ToList()
        ' No group may start two runs: A,B,C passes with 3 = 3, while A,B,A fails with 2 against
        ' 3.
        Assert.Equal(runs.Distinct().Count(), runs.Count)
    End Sub

    <Fact>
    Public Sub ForMultipleCompaniesConsolidatesEachLoadedCompanysTrialBalance()
        Dim companies = Accounting.Query("Select $Name from ListOfCompanies").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        ' The test needs exactly two companies loaded.
        Assert.Equal(2, companies.Count)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' The job appends and consolidates every sheet of the workbook: a fresh one holds only its own.
                    host.Excel.Workbooks.Add()
                    ' Runs the job with the form's default options.
                    Jobs.Click(Of T_CAAT.Frm_MultipleCompanyTB)(host.Ribbon.Mnu_TCAAT_MultipleCompanies, Sub(f) f.cmdOK.PerformClick())
                    ' The appended sheet must be present alongside the result.
                    Assert.Contains(host.SheetNames(), Function(n) n.StartsWith("AppendFiles"))
                    lines = Sheets.Rows(host.Excel, "Consolidate_Result")
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        ' Each ledger's consolidated closing balance is the sum of its balances in both companies' books.
        Dim books = companies.SelectMany(Function(c) Accounting.ClosingBalancesOf(c)).GroupBy(Function(b) b.Key).ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(b) b.Value))
        ' Stock-in-Hand is left out. Every other ledger's net credit must match its summed books,
        ' and a name absent from both companies throws in the lookup.
        For Each line In lines.Where(Function(l) CStr(l("Ledger_Name")) <> "Stock-in-Hand")
            Assert.Equal(books(CStr(line("Ledger_Name"))), Amount(line, "Sum_Closing_Credit") - Amount(line, "Sum_Closing_Debit"))
        Next
        Dim shown = lines.Select(Function(l) CStr(l("Ledger_Name"))).ToList()
        ' Every ledger with a nonzero consolidated balance must be shown.
        Assert.All(books.Where(Function(b) b.Value <> 0).Select(Function(b) b.Key), Sub(name) Assert.Contains(name, shown))
        ' Consultancy Income must be shown by name.
        Assert.Contains("Consultancy Income", shown)
    End Sub

    <Fact>
    Public Sub ForMultipleCompaniesLedgersWithGroupsCarryEachLedgersOwnParent()
        ' Maps each ledger name to its parent name from the books, with the parent taken as text
        ' via ToString.
        Dim parents = Accounting.Query("Select $Name, $Parent from Ledger").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r(0)), Function(r) r(1).ToString())
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' A fresh workbook, as in the consolidation test.
                    host.Excel.Workbooks.Add()
                    Jobs.Click(Of T_CAAT.Frm_MultipleCompanyTB)(host.Ribbon.Mnu_TCAAT_MultipleCompanies,
                        Sub(f)
                            ' The ledger-with-group option adds a Parent column to the result.
                            f.Rb_LedgerwithGroup.Checked = True
                            f.cmdOK.PerformClick()
                        End Sub)
                    lines = Sheets.Rows(host.Excel, "Consolidate_Result")
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        ' General Reserve sits under Reserves & Surplus, not under the group of the ledger listed before it.
        Dim known = lines.Where(Function(l) parents.ContainsKey(CStr(l("Ledger_Name")))).ToList()
        Assert.Contains(known, Function(l) CStr(l("Ledger_Name")) = "General Reserve")
        ' An empty Parent cell reads as Nothing and is compared as an empty string.
        Assert.All(known, Sub(l) Assert.Equal(parents(CStr(l("Ledger_Name"))), If(CStr(l("Parent")), "")))
    End Sub
End Class
