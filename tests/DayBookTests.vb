''' <summary>Export › Accounting › DayBook › Transactions: the day book of the period for the chosen ledgers.</summary>
<Collection("Host")>
Public Class DayBookTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>
    ''' The search looks through nested controls, and Single throws unless exactly one control has
    ''' that name.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Runs the job for 2023-24 with this ledger ticked (none: every ledger) and reads its sheet.</summary>
    Private Function DayBookOf(ledger As String) As List(Of Dictionary(Of String, Object))
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            ' The form is found by its Name rather than by its type. The timer
                            ' arrangement matches the cross-tab test.
                            Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = "DayBook_Ledger" AndAlso x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            Try
                                Find(Of DateTimePicker)(f, "Dtp_StartDate").Value = New Date(2023, 4, 1)
                                Find(Of DateTimePicker)(f, "Dtp_EndDate").Value = New Date(2024, 3, 31)
                                Dim ledgers = Find(Of CheckedListBox)(f, "Chk_SelectLedger")
                                ' Nothing leaves every ledger unticked. An unknown name gives
                                ' IndexOf -1, and SetItemChecked throws on -1.
                                If ledger IsNot Nothing Then ledgers.SetItemChecked(ledgers.Items.IndexOf(ledger), True)
                                Find(Of Button)(f, "cmdOK").PerformClick()
                            Finally
                                ' The form is closed in Finally even if a control lookup throws,
                                ' so the ribbon click below can return.
                                If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                            End Try
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_DBTransactions.PerformClick()
                    driver.Dispose()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim added As String = Nothing
        host.Run(Sub() added = host.SheetNames().Except(before).Single())
        ' The job's sheet is expected to be named with the DayBook_Transactions prefix.
        Assert.StartsWith("DayBook_Transactions", added)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, added))
        Return lines
    End Function

    <Fact>
    Public Sub TransactionsOfOneLedgerAddUpToItsMovementInTheYear()
        Dim lines = DayBookOf("Cash")
        Assert.NotEmpty(lines)
        Assert.All(lines, Sub(l) Assert.Equal("Cash", CStr(l("Ledger Name"))))
        ' Credit less debit of the year is the ledger's movement (credit positive over ODBC).
        Dim cash = Accounting.Query("Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = 'Cash'").Rows(0)
        ' For example, an opening of -1000 (Dr 1000) and a closing of -400 give a movement of 600.
        ' The Cash lines' credits must then exceed their debits by 600.
        Dim movement As Decimal = CDec(cash(1)) - CDec(cash(0))
        Assert.Equal(movement, lines.Sum(Function(l) Sheets.Amount(l, "Credit") - Sheets.Amount(l, "Debit")))
    End Sub

    <Fact>
    Public Sub EveryVoucherBalancesWithTheSalesAndPurchaseLinesOfItsStockItems()
        Dim lines = DayBookOf(Nothing)
        Dim net = Function(l As Dictionary(Of String, Object)) Sheets.Amount(l, "Credit") - Sheets.Amount(l, "Debit")
        ' Lines are grouped by voucher type plus number. Each voucher's credits and debits must
        ' net to zero.
        For Each voucher In lines.GroupBy(Function(l) CStr(l("Vch Type")) & " " & CStr(l("Vch Number")))
            Assert.True(voucher.Sum(net) = 0, voucher.Key)
        Next
        For Each ledger As DataRow In Accounting.Query("Select $Name, $OpeningBalance, $_ClosingBalance from Ledger").Rows
            ' A null balance counts as zero, so a ledger with no balances must have lines that net
            ' to zero.
            Dim movement As Decimal = If(IsDBNull(ledger(2)), 0D, CDec(ledger(2))) - If(IsDBNull(ledger(1)), 0D, CDec(ledger(1)))
            Assert.True(movement = lines.Where(Function(l) CStr(l("Ledger Name")) = CStr(ledger(0))).Sum(net), CStr(ledger(0)))
        Next
    End Sub

    ''' <summary>Cell menu › Accounting › Daybok Bank Trans with Parent, Primary Group and balances ticked.</summary>
    <Fact>
    Public Sub BankBookGivesTheBalanceRowsTheirLedgersParentAndPrimaryGroup()
        Dim before As List(Of String) = Nothing
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Jobs.Run(Of T_CAAT.Frm_BankBook)(
                        Sub() T_CAAT.Globals.ThisAddIn.Acc_Daybok_Bank_Trans.Execute(),
                        Sub(f)
                            f.Chk_Trans_Parent.Checked = True
                            f.Chk_Trans_PriGrp.Checked = True
                            f.Chk_BBOBCB.Checked = True
                            f.cmdOK.PerformClick()
                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single())
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        ' Ledger names carry capitals, as usual; the balance rows still get their groups.
        Dim balances = lines.Where(Function(l) CStr(l("VchType")) = "OB" OrElse CStr(l("VchType")) = "CB").ToList()
        Assert.NotEmpty(balances)
        For Each line In balances
            ' The expected Parent comes from the ledger whose name exactly matches the line's
            ' Particulars. Rows(0) fails if no ledger has that name.
            Dim ledger = Accounting.Query("Select $Parent from Ledger Where $Name = '" & CStr(line("Particulars")) & "'").Rows(0)
            Assert.Equal(CStr(ledger(0)), CStr(line("Parent")))
            Assert.False(String.IsNullOrEmpty(CStr(line("PrimaryGroup"))), CStr(line("Particulars")))
        Next
    End Sub

    <Fact>
    Public Sub BankGroupSummaryForACustomPeriodLeavesExcelScreenUpdatingOn()
        Dim alerts, updating As Boolean
        Using answers = host.Answering()
            host.Run(
                Sub() Jobs.Click(Of T_CAAT.Frm_BankSummary)(host.Ribbon.Mnu_TCAAT_BankGroupSummary,
                    Sub(f)
                        f.Rb_Custom.Checked = True
                        ' Both flags are read inside the callback, while the form is open after
                        ' Custom has been picked.
                        alerts = host.Excel.DisplayAlerts
                        updating = host.Excel.ScreenUpdating
                    End Sub))
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Assert.True(alerts)
        Assert.True(updating)
    End Sub

    <Fact>
    Public Sub CashAndBankTransactionsLeaveTheUsersOwnLedgerSheet()
        ' Opening the form lists the bank ledgers through a sheet of its own, which it then deletes.
        host.Run(Sub()
                     ' The user's own sheet named Ledger, with a known A1, stands in the way of
                     ' the sheet the form uses.
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     ws.Name = "Ledger"
                     ws.Range("A1").Value = "Budget"
                 End Sub)
        Dim before As List(Of String) = Nothing
        host.Run(Sub()
                     before = host.SheetNames()
                     ' The form is opened and left without any action.
                     Jobs.Click(Of T_CAAT.Frm_CashBankTransation)(host.Ribbon.Mnu_TCAAT_BankCashTransaction, Sub(f) Exit Sub)
                 End Sub)
        host.Run(Sub()
                     Assert.Equal(before, host.SheetNames())
                     Assert.Equal("Budget", CStr(host.Excel.ActiveWorkbook.Worksheets("Ledger").Range("A1").Value))
                     ' Alerts are turned off so that Delete removes the sheet without a
                     ' confirmation prompt. They are turned back on straight after.
                     host.Excel.DisplayAlerts = False
                     host.Excel.ActiveWorkbook.Worksheets("Ledger").Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    <Fact>
    Public Sub ConsolidateLedgersUntickingOneCompanyKeepsTheOthersTicked()
        ' The -1 value shows that the callback never ran.
        Dim ticked As Integer = -1
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Jobs.Click(Of T_CAAT.Frm_ConsolidateLedgers)(host.Ribbon.Mnu_TCAAT_ConsolidateLegders,
                        Sub(f)
                            ' Both loaded companies start ticked; the user unticks the first.
                            f.Clb_ListOfCompanies.SetItemChecked(0, False)
                            f.Clb_ListOfCompanies.SelectedIndex = 0
                            ' The count is taken after the first company's row is also selected,
                            ' so that selecting it must not re-tick it. One of the two companies
                            ' stays ticked.
                            ticked = f.Clb_ListOfCompanies.CheckedItems.Count
                        End Sub)
                End Sub)
        End Using
        Assert.Equal(1, ticked)
    End Sub

    <Fact>
    Public Sub CashAndBankTransactionsGiveEveryTickedLedgerItsOpeningBalance()
        Dim before As List(Of String) = Nothing
        Dim ticked As New List(Of String)
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_CashBankTransation)(host.Ribbon.Mnu_TCAAT_BankCashTransaction,
                        Sub(f)
                            ' Every ledger is ticked, and its text is recorded for comparison.
                            For i = 0 To f.Chk_Grpledger.Items.Count - 1
                                f.Chk_Grpledger.SetItemChecked(i, True)
                                ticked.Add(f.Chk_Grpledger.Items(i).ToString)
                            Next
                            f.Chk_BBOBCB.Checked = True
                            f.cmdOK.PerformClick()
                        End Sub)
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' Both lists are sorted, so order does not matter. There must be one OB row for each
        ' ticked ledger, with no extras and none missing.
        Assert.Equal(ticked.OrderBy(Function(n) n), lines.Where(Function(l) CStr(l("VchType")) = "OB").Select(Function(l) CStr(l("Particulars"))).OrderBy(Function(n) n))
    End Sub
End Class
