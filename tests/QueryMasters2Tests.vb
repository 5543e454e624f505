''' <summary>Query-Masters jobs (Group Config, Revenue Ledgers, Expense Ledgers, Specific Expense Ledgers) run from the ribbon as a user does.</summary>
<Collection("Host")>
Public Class QueryMasters2Tests
    ''' <summary>
    ''' Shared fixture that xUnit injects into every class in the "Host" collection; all Excel and
    ''' ribbon access in these tests goes through its Run method.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Clicks the ribbon button, lets fill tick the form's boxes and presses OK; returns the sheets added.</summary>
    Private Function RunJob(Of TForm As Form)(button As Microsoft.Office.Tools.Ribbon.RibbonButton, fill As Action(Of TForm), ok As Func(Of TForm, Button), Optional messages As Integer = 0) As List(Of String)
        ' Both lists are declared outside the lambda because host.Run executes it; the closure
        ' fills them and they are read after Run returns.
        Dim before As List(Of String) = Nothing
        Dim added As List(Of String) = Nothing
        ' Collects the texts of any messages the job shows, so their count can be checked before
        ' the scope is disposed.
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' If the job shows its form modally, the ribbon click below does not return
                    ' until the form closes. A Windows Forms timer ticks through whatever message
                    ' loop is running, including a dialog's, so polling every 200 ms lets the
                    ' handler find and drive the form from inside that click.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            ' Only a visible instance counts. A form that exists but is not yet
                            ' shown is skipped, and the next tick tries again.
                            Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' The timer is stopped before filling, so a later tick cannot drive
                            ' the same form a second time while fill or the OK handler is still
                            ' pumping messages, for example behind a message box.
                            driver.Stop()
                            fill(f)
                            ' ok picks the OK button for each form type. PerformClick runs its
                            ' click handler just as a user click would.
                            ok(f).PerformClick()
                            ' Closing the form when the OK handler left it open lets the blocked
                            ' ribbon click return instead of leaving the test waiting.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    button.PerformClick()
                    ' By the time the click returns, the form has been handled or never appeared.
                    ' Either way the timer is finished with.
                    driver.Dispose()
                    ' Added sheets are the names present now but not before. A sheet rewritten
                    ' under an existing name does not appear here.
                    added = host.SheetNames().Except(before).ToList()
                End Sub)
            ' The count must match messages exactly. For example, passing 1 requires exactly one
            ' message, and on failure all texts are shown joined by " | ".
            Assert.True(answers.Texts.Count = messages, String.Join(" | ", answers.Texts))
        End Using
        Return added
    End Function

    ''' <summary>
    ''' Single with the prefix throws unless exactly one added sheet starts with it, so the prefixes
    ''' a test uses must not overlap among the sheets one job adds.
    ''' </summary>
    Private Function SheetRows(added As List(Of String), prefix As String) As List(Of Dictionary(Of String, Object))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, added.Single(Function(n) n.StartsWith(prefix))))
        Return lines
    End Function

    <Fact>
    Public Sub GroupConfigListsTheGroupsOfEachTickedSetting()
        ' Ticking only the IsRevenue "Yes" box is expected to produce both an all-groups sheet and
        ' a sheet of the groups where IsRevenue is Yes.
        Dim added = RunJob(Of T_CAAT.Frm_GroupConfig)(host.Ribbon.Mnu_TCAAT_GroupConfig,
                                                      Sub(f) f.Chk_IR_Yes.Checked = True,
                                                      Function(f) f.Btn_OK)
        ' Reference data comes from the books rather than the sheet: column 0 is the group name,
        ' column 1 the IsRevenue text.
        Dim groups = Accounting.Query("Select $Name, $IsRevenue from Groups").Rows.Cast(Of DataRow)().ToList()
        Dim all = SheetRows(added, "GC_All_GroupConfig")
        ' Both name lists are sorted before comparing, so the sheet's row order does not matter,
        ' but duplicate or missing names still fail.
        Assert.Equal(groups.Select(Function(r) CStr(r(0))).OrderBy(Function(n) n), all.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        Dim revenue = SheetRows(added, "GC_IsRevenue_Yes")
        Dim expected = groups.Where(Function(r) CStr(r(1)) = "Yes").Select(Function(r) CStr(r(0))).OrderBy(Function(n) n).ToList()
        ' Without this guard, an empty expected list and an empty sheet would pass the equality
        ' below.
        Assert.NotEmpty(expected)
        Assert.Equal(expected, revenue.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        Assert.All(revenue, Sub(l) Assert.Equal("Yes", CStr(l("IsRevenue"))))
    End Sub

    <Fact>
    Public Sub RevenueLedgersListsTheDebitClosingLedgersOfTheRevenueGroups()
        Dim added = RunJob(Of T_CAAT.Frm_RevenueLedgers)(host.Ribbon.Mnu_TCAAT_RevenueLedgers,
                                                         Sub(f)
                                                             ' With "all ledgers" unticked, only the
                                                             ' negative-closing-balance sheet should appear,
                                                             ' which is checked by the absence of
                                                             ' Revn_All_Ledgers below.
                                                             f.Chk_AllLedgers.Checked = False
                                                             f.Chk_CPLT0.Checked = True
                                                         End Sub,
                                                         Function(f) f.Btn_OK)
        ' The six primary groups this test treats as revenue groups; ledgers under any other
        ' primary group are excluded from the expected list.
        Dim revenueGroups = {"Direct Expenses", "Direct Incomes", "Indirect Expenses", "Indirect Incomes", "Purchase Accounts", "Sales Accounts"}
        ' A ledger is expected only if its primary group is one of the six and its closing balance
        ' is present and below zero. The null check runs first because CDec cannot convert DBNull.
        ' ToDictionary throws if two ledgers share a name.
        Dim expected = Accounting.Query("Select $Name, $_PrimaryGroup, $_ClosingBalance from Ledger").Rows.Cast(Of DataRow)().
            Where(Function(r) revenueGroups.Contains(CStr(r(1))) AndAlso Not IsDBNull(r(2)) AndAlso CDec(r(2)) < 0).
            ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(2)))
        Assert.NotEmpty(expected)
        Assert.DoesNotContain(added, Function(n) n.StartsWith("Revn_All_Ledgers"))
        Dim lines = SheetRows(added, "Revn_ClBal_Negative")
        Assert.Equal(expected.Keys.OrderBy(Function(n) n), lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In lines
            ' Each row's closing balance must equal the book balance for the same ledger name
            ' exactly, not just the set of names.
            Assert.Equal(expected(CStr(l("Name"))), Amount(l, "ClosingBalance"))
        Next
    End Sub

    <Fact>
    Public Sub ExpenseLedgersListsTheTdsExpenseLedgers()
        Dim added = RunJob(Of T_CAAT.Frm_ExpenseLedgers)(host.Ribbon.Mnu_TCAAT_ExpenseLedgers,
                                                         Sub(f) f.Chk_TDS_Yes.Checked = True,
                                                         Function(f) f.Btn_OK)
        ' Reference list of expense ledgers and their TDS flag, read from the
        ' LedgerUnderExpensesGroup collection.
        Dim ledgers = Accounting.Query("Select $Name, $IsTDSExpense from LedgerUnderExpensesGroup").Rows.Cast(Of DataRow)().ToList()
        Dim all = SheetRows(added, "Exp_Led_All")
        ' These sheets use a LedgerName column, where the group sheets use Name.
        Assert.Equal(ledgers.Select(Function(r) CStr(r(0))).OrderBy(Function(n) n), all.Select(Function(l) CStr(l("LedgerName"))).OrderBy(Function(n) n))
        Dim expected = ledgers.Where(Function(r) CStr(r(1)) = "Yes").Select(Function(r) CStr(r(0))).OrderBy(Function(n) n).ToList()
        Assert.NotEmpty(expected)
        Dim tds = SheetRows(added, "Exp_Led_TDSExpense_Yes")
        Assert.Equal(expected, tds.Select(Function(l) CStr(l("LedgerName"))).OrderBy(Function(n) n))
        Assert.All(tds, Sub(l) Assert.Equal("Yes", CStr(l("IsTDSExpense"))))
    End Sub

    <Fact>
    Public Sub ExpenseLedgersListsOnlyTheLedgersOfTheExpenseGroups()
        Dim added = RunJob(Of T_CAAT.Frm_ExpenseLedgers)(host.Ribbon.Mnu_TCAAT_ExpenseLedgers,
                                                         Sub(f) f.Chk_AllExpenseLedgers.Checked = True,
                                                         Function(f) f.Btn_OK)
        ' Only these three primary groups count as expense groups here, so ledgers under income or
        ' sales groups must not reach the sheet.
        Dim expenseGroups = {"Direct Expenses", "Indirect Expenses", "Purchase Accounts"}
        Dim expected = Accounting.Query("Select $Name, $_PrimaryGroup from Ledger").Rows.Cast(Of DataRow)().
            Where(Function(r) expenseGroups.Contains(CStr(r(1)))).Select(Function(r) CStr(r(0))).OrderBy(Function(n) n).ToList()
        Dim all = SheetRows(added, "Exp_Led_All")
        Assert.Equal(expected, all.Select(Function(l) CStr(l("LedgerName"))).OrderBy(Function(n) n))
        ' Besides the exact list, three income-side ledger names are checked by name as absent, so
        ' the failure message points straight at a leak.
        Assert.DoesNotContain(all, Function(l) {"Sales - Local", "Interest Received", "Job Work Income"}.Contains(CStr(l("LedgerName"))))
    End Sub

    <Fact>
    Public Sub SpecificExpenseLedgersKeepTheUsersOwnGroupsSheet()
        ' A user sheet named Groups, holding a marker value, is created before the job runs. The
        ' job must not overwrite it or add its own sheet under that name.
        host.Run(Sub()
                     host.Excel.ActiveWorkbook.Worksheets.Add().Name = "Groups"
                     host.Excel.ActiveSheet.Range("A1").Value = "Mine"
                 End Sub)
        Dim added = RunJob(Of T_CAAT.Frm_Specific_Expense_Ledgers)(host.Ribbon.Mnu_TCAAT_SpecificExpenseLedgers,
                                                                   Sub(f)
                                                                       f.Rb_Ledger.Checked = True
                                                                       f.Chk_SelectAll.Checked = True
                                                                   End Sub,
                                                                   Function(f) f.Btn_OK)
        host.Run(Sub()
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets("Groups")
                     Assert.Equal("Mine", CStr(ws.Range("A1").Value))
                     ' Excel asks for confirmation when a sheet with data is deleted. Alerts are
                     ' switched off around Delete and restored so later tests run with the
                     ' default.
                     host.Excel.DisplayAlerts = False
                     ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
        ' Assert.Single fails unless the job added exactly one sheet, and that sheet's name must
        ' start with Exp_Ledger.
        Assert.StartsWith("Exp_Ledger", Assert.Single(added))
    End Sub

    <Fact>
    Public Sub SpecificExpenseLedgersWithoutOpeningBalancesPutThePrimaryGroupAfterTheParent()
        Dim added = RunJob(Of T_CAAT.Frm_Specific_Expense_Ledgers)(host.Ribbon.Mnu_TCAAT_SpecificExpenseLedgers,
                                                                   Sub(f)
                                                                       f.Rb_Ledger.Checked = True
                                                                       f.Chk_SelectAll.Checked = True
                                                                       ' With opening balances unticked, the sheet should
                                                                       ' hold only the closing-balance debit and credit
                                                                       ' columns after the group columns.
                                                                       f.Chk_ShowOpBal.Checked = False
                                                                   End Sub,
                                                                   Function(f) f.Btn_OK)
        Dim lines = SheetRows(added, "Exp_Ledger")
        ' The first row's keys are compared in order, so column order is tested, with
        ' Primary_Group coming right after Parent.
        Assert.Equal({"Name", "Parent", "Primary_Group", "Cb_Debit", "Cb_Credit"}, lines(0).Keys)
        ' Spot check on one known ledger: Rent must carry Indirect Expenses as its primary group.
        Assert.Equal("Indirect Expenses", CStr(lines.Single(Function(l) CStr(l("Name")) = "Rent")("Primary_Group")))
    End Sub

    <Fact>
    Public Sub SpecificExpenseLedgersWithNoLedgerTickedLeaveTheActiveSheetAlone()
        ' The worksheet is kept as a late-bound Object so the same sheet can be reached again in
        ' the second host.Run block.
        Dim ws As Object = Nothing
        host.Run(Sub()
                     ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     ' Seven marker headers, C1 to C7, are written on a freshly added sheet so any
                     ' overwrite by the job shows up.
                     For c = 1 To 7
                         ws.Cells(1, c).Value = "C" & c
                     Next
                 End Sub)
        ' Only the ledger option is chosen and no ledger is ticked. The job must then show exactly
        ' one message (the trailing 1) and add no sheet.
        Dim added = RunJob(Of T_CAAT.Frm_Specific_Expense_Ledgers)(host.Ribbon.Mnu_TCAAT_SpecificExpenseLedgers,
                                                                   Sub(f) f.Rb_Ledger.Checked = True,
                                                                   Function(f) f.Btn_OK, 1)
        Assert.Empty(added)
        host.Run(Sub()
                     For c = 1 To 7
                         ' Every header must still read C1 to C7, proving the job wrote nothing
                         ' over the sheet that was active.
                         Assert.Equal("C" & c, CStr(ws.Cells(1, c).Value))
                     Next
                     host.Excel.DisplayAlerts = False
                     ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub
End Class
