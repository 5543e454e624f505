''' <summary>Export › Accounting › Query-Masters jobs: the masters listed by the boxes ticked on the form.</summary>
<Collection("Host")>
Public Class QueryMastersTests
    ''' <summary>
    ''' Shared fixture that xUnit injects from the "Host" collection; every test here drives Excel
    ''' through host.Run.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Opens the form through the ribbon button, lets fill tick its boxes and click OK; returns the sheets added.</summary>
    Private Function RunJob(Of TForm As Form)(button As Func(Of Microsoft.Office.Tools.Ribbon.RibbonButton), fill As Action(Of TForm)) As List(Of String)
        Dim before As List(Of String) = Nothing
        Dim added As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' The Windows Forms timer ticks inside any modal loop the job enters, so
                    ' polling every 200 ms reaches the form while the ribbon click below is still
                    ' running.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            ' Only a visible instance is driven. If none is shown yet, the tick
                            ' returns and the next one retries.
                            Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' The timer is stopped before filling, so a nested dialog that pumps
                            ' messages cannot trigger a second run on the same form.
                            driver.Stop()
                            fill(f)
                            ' Closing a form the fill left open ends any modal wait, for tests
                            ' whose fill never presses OK.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    ' The button is fetched through the delegate at click time, inside host.Run,
                    ' rather than when the test builds its arguments.
                    button().PerformClick()
                    driver.Dispose()
                End Sub)
            ' Any message shown by the job fails the test, and its texts are listed, joined by " |
            ' ".
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        ' The added sheet names are taken in a separate Run, after the message scope has been
        ' disposed.
        host.Run(Sub() added = host.SheetNames().Except(before).ToList())
        Return added
    End Function

    ''' <summary>
    ''' Throws unless exactly one added sheet starts with the prefix, so each prefix must pick out a
    ''' single sheet.
    ''' </summary>
    Private Function SheetRows(added As List(Of String), prefix As String) As List(Of Dictionary(Of String, Object))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, added.Single(Function(n) n.StartsWith(prefix))))
        Return lines
    End Function

    <Fact>
    Public Sub ListOfLedgersListsTheLedgersWithAClosingBalance()
        ' Ticking the closing-balance-not-zero option is expected to produce Led_ClBal_NotEq0, and
        ' the test also reads a Led_All sheet.
        Dim added = RunJob(Of T_CAAT.Frm_Ledgers)(Function() host.Ribbon.Mnu_TCAAT_ListOfLedgers,
                                                 Sub(f)
                                                     f.Chk_ClGreater.Checked = True
                                                     f.Btn_OK.PerformClick()
                                                 End Sub)
        ' Closing balances keyed by ledger name. They serve as the expected list, the per-row
        ' amounts and the ledger count.
        Dim books = Accounting.ClosingBalances()
        Dim lines = SheetRows(added, "Led_ClBal_NotEq0")
        ' A ledger belongs on the sheet whenever its balance is non-zero, whether positive or
        ' negative.
        Assert.Equal(books.Where(Function(b) b.Value <> 0).Select(Function(b) b.Key).OrderBy(Function(n) n),
                     lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In lines
            Assert.Equal(books(CStr(l("Name"))), Amount(l, "ClosingBalance"))
        Next
        ' The all-ledgers sheet must have one row for each ledger in the books.
        Assert.Equal(books.Count, SheetRows(added, "Led_All").Count)
    End Sub

    <Fact>
    Public Sub ListOfLedgersUnderDisplayFieldsShowsWhoCreatedEachLedger()
        ' Reference values are read before the job runs. ToDictionary throws if two ledgers share
        ' a name.
        Dim books = Accounting.Query("Select $Name, $CreatedBy from Ledger").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
        Dim added = RunJob(Of T_CAAT.Frm_Ledgers)(Function() host.Ribbon.Mnu_TCAAT_ListOfLedgers,
                                                 Sub(f)
                                                     ' Jobs.Run receives two steps: ticking the
                                                     ' display-fields radio, which opens the field
                                                     ' picker, and the step that fills that picker.
                                                     Jobs.Run(Of T_CAAT.Frm_DisplayFields_ListOfLedgers)(Sub() f.Rb_Display_Flds.Checked = True,
                                                         Sub(d)
                                                             ' Items are found by their display text, so a
                                                             ' renamed item gives index -1, and SetItemChecked
                                                             ' then throws.
                                                             d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("Name"), True)
                                                             d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("Created By"), True)
                                                             d.Btn_OK.PerformClick()
                                                         End Sub)
                                                     f.Chk_AllLedgers.Checked = True
                                                     f.Btn_OK.PerformClick()
                                                 End Sub)
        Dim lines = SheetRows(added, "Led_All")
        Assert.Equal(books.Count, lines.Count)
        ' Only the two picked fields become columns, in this order. The sheet header is CreatedBy,
        ' while the picker item reads Created By.
        Assert.All(lines, Sub(l) Assert.Equal({"Name", "CreatedBy"}, l.Keys))
        ' Each row's creator must match the books for the ledger with the same name.
        Assert.All(lines, Sub(l) Assert.Equal(books(CStr(l("Name"))), CStr(l("CreatedBy"))))
    End Sub

    <Fact>
    Public Sub LedgerGroupsListsTheGroupsWithDebits()
        Dim added = RunJob(Of T_CAAT.Frm_VoucherGroup)(Function() host.Ribbon.Mnu_TCAAT_LedgerGroups,
                                                      Sub(f)
                                                          ' This form's OK button is Btn_Ok, not Btn_OK.
                                                          f.Chk_DR_Greater.Checked = True
                                                          f.Btn_Ok.PerformClick()
                                                      End Sub)
        ' Every group's debit total is converted with CDec, so a null total would stop the test
        ' here, before the sheet is read.
        Dim books = Accounting.Query("Select $Name, $_DebitTotals from Groups").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        Dim lines = SheetRows(added, "Grp_DrTotals_NotEq0")
        ' Groups with any non-zero debit total must be listed, and only those.
        Assert.Equal(books.Where(Function(b) b.Value <> 0).Select(Function(b) b.Key).OrderBy(Function(n) n),
                     lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In lines
            Assert.Equal(books(CStr(l("Name"))), Amount(l, "DebitTotals"))
        Next
        ' The all-groups sheet must have one row for each group in the books.
        Assert.Equal(books.Count, SheetRows(added, "Grp_All").Count)
    End Sub

    <Fact>
    Public Sub VoucherTypesListsTheTypesAffectingStockAndThoseInUse()
        Dim added = RunJob(Of T_CAAT.Frm_VoucherType)(Function() host.Ribbon.Mnu_TCAAT_VoucherTypes,
                                                     Sub(f)
                                                         ' All voucher types is unticked, so only the
                                                         ' affects-stock and in-use sheets should be added.
                                                         ' The absence of VchType_All is checked at the end.
                                                         f.Chk_AllVoucherTypes.Checked = False
                                                         f.Chk_Yes.Checked = True
                                                         f.Chk_Greater.Checked = True
                                                         f.Btn_Ok.PerformClick()
                                                     End Sub)
        ' Column 0 is the voucher type name, column 1 the AffectsStock text, column 2 the total
        ' voucher count.
        Dim books = Accounting.Query("Select $Name, $AffectsStock, $_TotalVouchers from VoucherType").Rows.Cast(Of DataRow)().ToList()
        Assert.Equal(books.Where(Function(r) CStr(r(1)) = "Yes").Select(Function(r) CStr(r(0))).OrderBy(Function(n) n),
                     SheetRows(added, "VchType_AffectsStock").Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        Dim inUse = SheetRows(added, "VchType_Vouchers_NotEq0")
        ' A type is in use when its voucher total is non-zero.
        Assert.Equal(books.Where(Function(r) CInt(r(2)) <> 0).Select(Function(r) CStr(r(0))).OrderBy(Function(n) n),
                     inUse.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In inUse
            ' Each row's TotalVouchers must equal the book count for its name. Single throws if
            ' two types share that name.
            Assert.Equal(CDec(books.Single(Function(r) CStr(r(0)) = CStr(l("Name")))(2)), Amount(l, "TotalVouchers"))
        Next
        Assert.DoesNotContain(added, Function(n) n.StartsWith("VchType_All"))
    End Sub

    <Fact>
    Public Sub SpecificLedgersByNameLeaveTheUsersOwnLedgersSheet()
        ' The ledger list is read through a scratch sheet of its own, named Ledgers only when no sheet has that name.
        host.Run(Sub()
                     ' The user's own sheet takes the name Ledgers and holds a marker, so the
                     ' job's scratch sheet must use a different name.
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     ws.Name = "Ledgers"
                     ws.Range("A1").Value = "Budget"
                 End Sub)
        Dim listed As Integer
        ' The fill never presses OK: choosing the ledger option is enough to load the list, and
        ' RunJob then closes the form.
        Dim added = RunJob(Of T_CAAT.Frm_SpecificLedgers)(Function() host.Ribbon.Mnu_TCAAT_SpecificLedgers,
                                                          Sub(f)
                                                              f.Rb_Ledger.Checked = True
                                                              ' The item count is captured while the form is open,
                                                              ' since the form is closed once fill returns.
                                                              listed = f.Chk_SelectLedger.Items.Count
                                                          End Sub)
        host.Run(Sub()
                     ' The marker must survive, proving the job did not write into or replace the
                     ' user's Ledgers sheet.
                     Assert.Equal("Budget", CStr(host.Excel.ActiveWorkbook.Worksheets("Ledgers").Range("A1").Value))
                     host.Excel.DisplayAlerts = False
                     host.Excel.ActiveWorkbook.Worksheets("Ledgers").Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
        ' No sheet may be added, because OK was never pressed; the non-zero count proves the
        ' ledger list still loaded while the user's sheet existed.
        Assert.Empty(added)
        Assert.NotEqual(0, listed)
    End Sub

    <Fact>
    Public Sub SpecificLedgersWithNoOptionChosenLeaveTheActiveSheet()
        Dim headers As New List(Of String)
        host.Run(Sub()
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     For c = 1 To 7
                         ws.Cells(1, c).Value = "H" & c
                     Next
                 End Sub)
        ' OK is pressed with no option chosen. RunJob also requires that this raises no message.
        Dim added = RunJob(Of T_CAAT.Frm_SpecificLedgers)(Function() host.Ribbon.Mnu_TCAAT_SpecificLedgers, Sub(f) f.Btn_OK.PerformClick())
        host.Run(Sub()
                     ' The active sheet is read, so this passes only if it is still the sheet
                     ' holding the H1 to H7 headers.
                     Dim ws = host.Excel.ActiveSheet
                     For c = 1 To 7
                         headers.Add(CStr(ws.Cells(1, c).Value))
                     Next
                     host.Excel.DisplayAlerts = False
                     ws.Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
        Assert.Empty(added)
        ' The seven headers must be unchanged, in order.
        Assert.Equal({"H1", "H2", "H3", "H4", "H5", "H6", "H7"}, headers)
    End Sub

    <Fact>
    Public Sub SpecificRevenueLedgersWithoutOpeningBalancesPutThePrimaryGroupThird()
        Dim added = RunJob(Of T_CAAT.Frm_SpecificRevenueLedgers)(Function() host.Ribbon.Mnu_TCAAT_SpecificRevenueLedgers,
                                                                 Sub(f)
                                                                     f.Rb_Ledger.Checked = True
                                                                     f.Chk_SelectAll.Checked = True
                                                                     f.Chk_ShowOpBal.Checked = False
                                                                     f.Btn_OK.PerformClick()
                                                                 End Sub)
        Dim headers As New List(Of String)
        host.Run(Sub()
                     ' Headers are read straight from the sheet, across the used range, so any
                     ' extra column would also fail the comparison below.
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets(added.Single(Function(n) n.StartsWith("Spec_Revn_Ledgers")))
                     For c = 1 To ws.UsedRange.Columns.Count
                         headers.Add(CStr(ws.Cells(1, c).Value))
                     Next
                 End Sub)
        ' Without opening balances, Primary_Group is the third column, followed only by the
        ' closing debit and credit.
        Assert.Equal({"Name", "Parent", "Primary_Group", "Cb_Debit", "Cb_Credit"}, headers)
        Dim revenueGroups = {"Direct Expenses", "Direct Incomes", "Indirect Expenses", "Indirect Incomes", "Purchase Accounts", "Sales Accounts"}
        ' Every listed ledger must belong to one of the six revenue and expense primary groups.
        Assert.All(SheetRows(added, "Spec_Revn_Ledgers"), Sub(l) Assert.Contains(CStr(l("Primary_Group")), revenueGroups))
    End Sub
End Class
