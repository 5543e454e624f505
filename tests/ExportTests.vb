''' <summary>Export jobs that read the sample company over ODBC and write their sheet.</summary>
<Collection("Host")>
Public Class ExportTests
    ''' <summary>
    ''' xUnit gives every class in the "Host" collection the same fixture and runs those classes one
    ''' at a time, so sheets left by one test can still be there for the next; tests therefore
    ''' compare sheet names before and after a job.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub TallyCrushPassesWhileTheCompanyIsOpen()
        host.Run(
            Sub()
                ' TallyCrush is called directly, not from a button; the test passes when
                ' CrushTally ends as anything but "Yes", Nothing included.
                T_CAAT.GlobalVariable1.TallyCrush()
                Assert.NotEqual("Yes", T_CAAT.GlobalVariable1.CrushTally)
            End Sub)
    End Sub

    <Fact>
    Public Sub IndexSheetKeepsAHiddenSheetHiddenAndRenamesTheSheetsAfterIt()
        ' The values are captured here and asserted only after host.Run returns, so a failing
        ' check cannot skip wb.Close and leave this workbook open for later tests.
        Dim names As List(Of String) = Nothing
        Dim hidden As Object = Nothing
        Dim listed As Object = Nothing
        ' No answers are queued, so each message box the job shows is closed with OK.
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' A new workbook with Notes, Old Data and Sales Q1 in that order, the middle
                    ' one hidden; two of the names carry spaces the job is expected to drop.
                    Dim wb = host.Excel.Workbooks.Add()
                    wb.ActiveSheet.Name = "Notes"
                    Dim old = wb.Worksheets.Add(After:=wb.Worksheets("Notes"))
                    old.Name = "Old Data"
                    wb.Worksheets.Add(After:=old).Name = "Sales Q1"
                    old.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
                    host.Ribbon.Mnu_TCAAT_IndexSheet.PerformClick()
                    names = host.SheetNames()
                    ' The sheet is looked up by its new name, so this throws if the rename did not
                    ' happen; its Visible must still read xlSheetHidden.
                    hidden = wb.Worksheets("OldData").Visible
                    ' The index is taken as the workbook's first sheet, so the job must place it
                    ' ahead of Notes.
                    Dim index = wb.Worksheets(1)
                    ' Rows 2 to 4 hold the three listed sheets under a header row, in any order;
                    ' column 2 beside "OldData" must read "Hidden Sheet".
                    For r As Integer = 2 To 4
                        If CStr(index.Cells(r, 1).Value) = "OldData" Then listed = index.Cells(r, 2).Value
                    Next
                    ' Closed without saving, so no save prompt appears and the workbook does not
                    ' stay open for later tests.
                    wb.Close(False)
                End Sub)
        End Using
        Assert.Contains("SalesQ1", names)
        Assert.Equal(Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden, hidden)
        Assert.Equal("Hidden Sheet", listed)
    End Sub

    <Fact>
    Public Sub OpenTallySaysTheCompanyIsAlreadyOpen()
        Using answers = host.Answering()
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_Open_Tally.PerformClick())
            ' Checked inside Using; any kept text containing "already open" passes, whatever the
            ' box's caption.
            Assert.Contains(answers.Texts, Function(t) t.Contains("already open"))
        End Using
    End Sub

    <Fact>
    Public Sub OpenTallyStartsTheTickedCompaniesWithOneSetOfSwitches()
        ' A tally.exe that writes the arguments it gets, one a line, and two company folders.
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        ' Two company folders, 10000 and 10001, under data, for the form to offer as companies to
        ' load.
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "data", "10000"))
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "data", "10001"))
        ' The fake tally.exe is a shell script: printf writes each argument on its own line and >
        ' overwrites args.txt, so the file holds only the arguments of the last launch.
        IO.File.WriteAllText(IO.Path.Combine(dir, "tally.exe"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & dir & "/args.txt""" & vbLf)
        ' chmod makes the script executable, which needs a Unix-like system; WaitForExit lets the
        ' mode change finish before the form can launch it.
        Process.Start("chmod", "+x " & IO.Path.Combine(dir, "tally.exe")).WaitForExit()
        Dim loads As New List(Of String)
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' The form is created and shown directly rather than from a ribbon button,
                    ' then filled in as a user would.
                    Dim f As New T_CAAT.Frm_OpenTallyCompany
                    f.Show()
                    ' The exe location is the folder, not the file; the script inside it is named
                    ' tally.exe.
                    f.txt_tallyExeLoc.Text = dir
                    f.Txt_BrowserLocation.Text = IO.Path.Combine(dir, "data")
                    ' The list is read after the data folder is set, and loads is built in the
                    ' list's own order, one /LOAD: switch per ticked item, so the expected
                    ' arguments follow that order.
                    For i = 0 To f.Chk_CompanyNumber.Items.Count - 1
                        f.Chk_CompanyNumber.SetItemChecked(i, True)
                        loads.Add("/LOAD:" & CStr(f.Chk_CompanyNumber.Items(i)))
                    Next
                    f.txt_UserName.Text = "Audit User"
                    f.txt_password.Text = "pass"
                    f.Btn_ConnectTally.PerformClick()
                End Sub)
        End Using
        ' If the list holds 10000 and 10001, the expected lines are /NOINILOAD, /LOAD:10000,
        ' /LOAD:10001, the TDL path and the two /SETVAR switches; since each launch overwrites
        ' args.txt, finding every /LOAD in one file shows the companies went out in a single
        ' launch.
        Assert.Equal({"/NOINILOAD"}.Concat(loads).Concat({"/TDL:C:\ProgramData\PRISAREX\T_CAAT\CMPAutoLoad.TXT", "/SETVAR:SVVarUN:Audit User", "/SETVAR:SVVarPass:pass"}),
                     IO.File.ReadAllLines(IO.Path.Combine(dir, "args.txt")))
    End Sub

    <Fact>
    Public Sub ConnectionCheckSaysTallyIsConnected()
        Using answers = host.Answering()
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_ConnectionCheck.PerformClick())
            ' Exactly one kept text, the box's caption T-CAAT, a colon and its message; a second
            ' box of any kind fails the test.
            Assert.Equal({"T-CAAT: Tally is connected."}, answers.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub GodownsWritesTheSampleGodowns()
        ' Yes answers the first box the job shows; any later box gets OK.
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_Godowns.PerformClick())
        End Using
        ' Read in a separate host.Run, once the answered job has returned and answers is disposed.
        host.Run(
            Sub()
                Assert.Contains("Mst_Godowns", host.SheetNames())
                Dim ws = host.Excel.ActiveWorkbook.Worksheets("Mst_Godowns")
                Dim names As New List(Of String)
                ' Rows 2 to the used range's row count, taking row 1 as headers and the used range
                ' as starting at A1; column A is the godown name.
                For r As Integer = 2 To ws.UsedRange.Rows.Count
                    names.Add(CStr(ws.Cells(r, 1).Value))
                Next
                ' Sorted before comparing, so the order the job writes the godowns in does not
                ' matter.
                Assert.Equal({"Main Location", "Warehouse - Pune"}, names.OrderBy(Function(n) n).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub DebtorFollowUpListsTheDebtorsWithBalancesAndContacts()
        ' Expected values come straight from the books over ODBC, keyed by ledger name, so
        ' ToDictionary throws if two debtors share a name; columns 0 to 3 are name, closing
        ' balance, contact and mobile.
        Dim books = Accounting.Query("Select $Name, $_ClosingBalance, $LedgerContact, $LedgerMobile from Ledger Where $_PrimaryGroup = 'Sundry Debtors'").
            Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r(0)))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    ' "Show As Report" stays ticked, as it opens: the list and its report sheet.
                    Jobs.Click(Of T_CAAT.Frm_DebtorFollowUp)(host.Ribbon.Mnu_DebtorsFollowUp, Sub(f) f.Btn_OK.PerformClick())
                    ' Exactly two new sheets are expected, the report and the list, so Single
                    ' picks the list as the one not named Mst_DebtorFollowUpReport.
                    Dim added = host.SheetNames().Except(before).ToList()
                    Assert.Contains("Mst_DebtorFollowUpReport", added)
                    lines = Sheets.Rows(host.Excel, added.Single(Function(n) n <> "Mst_DebtorFollowUpReport"))
                End Sub)
            ' No message box at all may show during this job.
            Assert.Empty(answers.Texts)
        End Using
        Assert.Equal({"Alpha Retail", "Beta Stores", "Delta Enterprises", "Gamma Mart"}, lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In lines
            Dim b = books(CStr(l("Name")))
            ' Each line must match its own ledger: the balance as a number, contact and mobile as
            ' text; ISD code +91 and currency ₹ are the same for every debtor.
            Assert.Equal(CDec(b(1)), Amount(l, "ClosingBalance"))
            Assert.Equal({CStr(b(2)), CStr(b(3)), "+91", "₹"}, {CStr(l("ContactPerson")), CStr(l("MobileNumber")), CStr(l("ISDCode")), CStr(l("CurrencyName"))})
        Next
    End Sub

    <Fact>
    Public Sub DebtorFollowUpOpensOnTheBooksYearUnderAMonthFirstRegionalFormat()
        ' The company's own year start and end, read over ODBC; the two pickers must open on these
        ' dates.
        Dim year = Accounting.Query("Select $_ThisYearBeg, $_ThisYearEnd From StatCompanyOperations").Rows(0)
        Dim dates As Date() = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                    ' Under en-US a date string is read month first, so "01/04/2024" is January
                    ' 4th; the pickers must still land on the books' year under this culture.
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                    Try
                        ' Fill only copies the two picker dates and presses no button.
                        Jobs.Click(Of T_CAAT.Frm_DebtorFollowUp)(host.Ribbon.Mnu_DebtorsFollowUp, Sub(f) dates = {f.Dtp_StartDate_Vch.Value.Date, f.Dtp_EndDate_Vch.Value.Date})
                    Finally
                        ' Restored in Finally, so a failure cannot leave later work on this thread
                        ' running under en-US.
                        Threading.Thread.CurrentThread.CurrentCulture = culture
                    End Try
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        ' Compared as dates only: .Date drops the time part on both sides.
        Assert.Equal({CDate(year(0)).Date, CDate(year(1)).Date}, dates)
    End Sub

    <Fact>
    Public Sub MasterInfoEmailIdsStandBesideTheirOwnLedgers()
        ' A DBNull e-mail becomes "" so a ledger with no e-mail matches an empty cell.
        Dim books = Accounting.Query("Select $Name, $EMail from Ledger").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) If(IsDBNull(r(1)), "", CStr(r(1))))
        Dim lines As New List(Of String())
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_MasterInfo)(host.Ribbon.Mnu_TCAAT_MasterInfo,
                                                         Sub(f)
                                                             f.Chk_EmailId.Checked = True
                                                             f.Btn_OK.PerformClick()
                                                         End Sub)
                    ' Exactly one new sheet whose name starts with Mst_LM_Email_IDs; StartsWith
                    ' allows a suffix on the name.
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_LM_Email_IDs")))
                    ' The grid's columns carry no header text: A is the ledger, E its e-mail.
                    Dim r = 2
                    ' In VB, Nothing compares equal to "", so the first empty cell in column A
                    ' ends the loop.
                    While CStr(ws.Cells(r, 1).Value) <> ""
                        ' & "" turns an empty cell's Nothing into "", since Assert.Equal does not
                        ' treat Nothing and "" as equal.
                        lines.Add({CStr(ws.Cells(r, 1).Value), CStr(ws.Cells(r, 5).Value) & ""})
                        r += 1
                    End While
                End Sub)
        End Using
        ' Gamma Mart has no e-mail; the ledgers after it keep their own.
        Assert.Contains(lines, Function(l) l(0) = "Gamma Mart")
        For Each l In lines
            ' Each row's e-mail must be its own ledger's, so a value shifted onto the ledger after
            ' Gamma Mart fails here; books throws for a name that is not a ledger.
            Assert.Equal(books(l(0)), l(1))
        Next
    End Sub

    <Fact>
    Public Sub QueriesListTheLedgersOfEachTickedBox()
        ' Column positions used below: 0 name, 1 primary group, 2 closing balance, 3 cost centres
        ' on, 4 credit limit, 5 opening balance.
        Dim books = Accounting.Query("Select $Name, $_PrimaryGroup, $_ClosingBalance, $IsCostCentresOn, $CreditLimit, $OpeningBalance from Ledger").Rows.Cast(Of DataRow)().ToList()
        Dim added As List(Of String) = Nothing
        Dim rows = New Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_Queries)(host.Ribbon.Mnu_TCAAT_Queries,
                                                     Sub(f)
                                                         ' Four boxes in one run; each writes its own sheet,
                                                         ' and an index sheet is added as well.
                                                         f.Chk_SunDr_NotEql.Checked = True
                                                         f.Chk_Q4_CCY.Checked = True
                                                         f.Chk_Q3_CLG0.Checked = True
                                                         f.Chk_Q5_UnusedLed.Checked = True
                                                         f.Btn_Ok.PerformClick()
                                                     End Sub)
                    added = host.SheetNames().Except(before).ToList()
                    ' A sheet name ending in a digit counts up when the name is taken (a second run).
                    For Each name In {"Mst_Debtors_NotEq", "Mst_CostCentres_Yes", "Mst_CrLimit_Gr", "MstUnusedLedgers"}
                        ' For each prefix exactly one new sheet must appear, whatever number is
                        ' appended to it.
                        rows(name) = Sheets.Rows(host.Excel, added.Single(Function(n) n.StartsWith(name)))
                    Next
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        Assert.Contains("IndexSheet", added)
        Dim debtors = rows("Mst_Debtors_NotEq")
        Assert.Contains("Alpha Retail", debtors.Select(Function(l) CStr(l("Name"))))
        ' The debtors sheet holds exactly the Sundry Debtors with a non-zero closing balance, no
        ' more and no fewer, compared as sorted names.
        Assert.Equal(books.Where(Function(r) CStr(r(1)) = "Sundry Debtors" AndAlso CDec(r(2)) <> 0).Select(Function(r) CStr(r(0))).OrderBy(Function(n) n),
                     debtors.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In debtors
            ' Single throws if two ledgers share the name.
            Assert.Equal(CDec(books.Single(Function(r) CStr(r(0)) = CStr(l("Name")))(2)), Amount(l, "ClosingBalance"))
        Next
        Dim costCentres = rows("Mst_CostCentres_Yes").Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n).ToList()
        ' Every ledger with cost centres on must be listed, the four named ones among them.
        Assert.Equal(books.Where(Function(r) CStr(r(3)) = "Yes").Select(Function(r) CStr(r(0))).OrderBy(Function(n) n), costCentres)
        Assert.Empty({"Rent", "Basic Pay", "Electricity Charges", "Wages"}.Except(costCentres))
        ' Mst_CrLimit_Gr holds exactly the ledgers with a credit limit above zero.
        Assert.Equal(books.Where(Function(r) CDec(r(4)) > 0).Select(Function(r) CStr(r(0))).OrderBy(Function(n) n),
                     rows("Mst_CrLimit_Gr").Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        ' Unused Ledgers, run with the others: ledgers with no balance at either end.
        Dim unused = rows("MstUnusedLedgers").Select(Function(l) CStr(l("Name"))).ToList()
        ' NotEmpty guards the next check, since Assert.All passes on an empty list.
        Assert.NotEmpty(unused)
        ' Each listed name must be a ledger whose closing and opening balances are both zero.
        Assert.All(unused, Sub(n) Assert.Contains(books, Function(r) CStr(r(0)) = n AndAlso CDec(r(2)) = 0 AndAlso CDec(r(5)) = 0))
    End Sub

    <Fact>
    Public Sub QueriesUnderDisplayFieldsWriteTheFieldsChosenForTheBox()
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_Queries)(host.Ribbon.Mnu_TCAAT_Queries,
                        Sub(f)
                            ' Set before the box is ticked; in this mode ticking brings up the
                            ' field list that the fill below works on.
                            f.Rb_Display_Flds.Checked = True
                            ' Ticking the box opens the field list for it.
                            Jobs.Run(Of T_CAAT.Frm_DisplayFields_Queries)(Sub() f.Chk_SunDr_NotEql.Checked = True,
                                Sub(d)
                                    ' Items are found by their display text; IndexOf gives -1 for
                                    ' a missing one, and SetItemChecked throws on it.
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("Name"), True)
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("Closing Balance"), True)
                                    d.Btn_OK.PerformClick()
                                End Sub)
                            f.Btn_Ok.PerformClick()
                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_Debtors_NotEq")))
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        ' Every row has exactly these two columns, in this order: only the chosen fields are
        ' written.
        Assert.All(lines, Sub(l) Assert.Equal({"Name", "ClosingBalance"}, l.Keys))
        ' At least Alpha Retail must be listed with a non-zero balance in the chosen column.
        Assert.Contains(lines, Function(l) CStr(l("Name")) = "Alpha Retail" AndAlso Amount(l, "ClosingBalance") <> 0)
    End Sub

    <Fact>
    Public Sub MasterInfoKeepsExpenseLedgersWhoseChosenFieldsAreZero()
        ' The number of expense ledgers in the books; the sheet must have one row for each.
        Dim books = Accounting.Query("Select $Name from LedgerUnderExpensesGroup").Rows.Count
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_MasterInfo)(host.Ribbon.Mnu_TCAAT_MasterInfo,
                        Sub(f)
                            f.Rb_Display_Flds.Checked = True
                            ' An expense ledger has no opening or previous year balance: both are 0.
                            Jobs.Run(Of T_CAAT.Frm_DisplayFields_TCAAT)(Sub() f.Chk_Acc_ExpenseLedgers.Checked = True,
                                Sub(d)
                                    ' Both chosen fields are 0 for every expense ledger, so a row
                                    ' whose chosen fields are all zero must still be written.
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("OpeningBalance"), True)
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("PrevYearBalance"), True)
                                    d.Btn_OK.PerformClick()
                                End Sub)
                            f.Btn_OK.PerformClick()
                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_Expense_Ledgers")))
                End Sub)
        End Using
        ' Equal counts mean no ledger was dropped for its zero values.
        Assert.Equal(books, lines.Count)
        Assert.All(lines, Sub(l) Assert.Equal(0D, Amount(l, "OpeningBalance")))
    End Sub

    <Fact>
    Public Sub MasterInfoSalaryInfoKeepsAChosenBalanceInTheFlagColumns()
        ' Pay head name to closing balance; a repeated name would throw in ToDictionary.
        Dim books = Accounting.Query("Select $Name, $_ClosingBalance from PayHead").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_MasterInfo)(host.Ribbon.Mnu_TCAAT_MasterInfo,
                        Sub(f)
                            f.Rb_Display_Flds.Checked = True
                            ' The first 14 fields and then Closing Balance, which comes 15th: where the default
                            ' layout has Is Cost Center On.
                            Jobs.Run(Of T_CAAT.Frm_DisplayFields_TCAAT)(Sub() f.Chk_Payroll_PayInfo.Checked = True,
                                Sub(d)
                                    ' Indices 0 to 13 are the first 14 items; Closing Balance is
                                    ' then ticked by name as the 15th.
                                    For i = 0 To 13
                                        d.Chk_DisplayFlds.SetItemChecked(i, True)
                                    Next
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("Closing Balance"), True)
                                    d.Btn_OK.PerformClick()
                                End Sub)
                            f.Btn_OK.PerformClick()
                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_SalaryInfo")))
                End Sub)
        End Using
        ' One row per pay head, and each row's ClosingBalance must be the number from the books.
        Assert.Equal(books.Count, lines.Count)
        For Each l In lines
            Assert.Equal(books(CStr(l("Name"))), Amount(l, "ClosingBalance"))
        Next
    End Sub

    <Fact>
    Public Sub MasterInfoRevenueLedgersWriteTheFieldsChosenForThem()
        ' The primary groups counted here as revenue; books keeps the sorted names of the ledgers
        ' under them.
        Dim revenueGroups = {"Direct Expenses", "Direct Incomes", "Indirect Expenses", "Indirect Incomes", "Purchase Accounts", "Sales Accounts"}
        Dim books = Accounting.Query("Select $Name, $_PrimaryGroup from Ledger").Rows.Cast(Of DataRow)().
            Where(Function(r) revenueGroups.Contains(CStr(r(1)))).Select(Function(r) CStr(r(0))).OrderBy(Function(n) n).ToList()
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_MasterInfo)(host.Ribbon.Mnu_TCAAT_MasterInfo,
                        Sub(f)
                            f.Rb_Display_Flds.Checked = True
                            Jobs.Run(Of T_CAAT.Frm_DisplayFields_TCAAT)(Sub() f.Chk_RevenueLedgers.Checked = True,
                                Sub(d)
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("Name"), True)
                                    d.Chk_DisplayFlds.SetItemChecked(d.Chk_DisplayFlds.Items.IndexOf("PrimaryGroup"), True)
                                    d.Btn_OK.PerformClick()
                                End Sub)
                            f.Btn_OK.PerformClick()
                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_RevenueLedgers")))
                End Sub)
        End Using
        ' NotEmpty, so the comparison below cannot pass with both lists empty.
        Assert.NotEmpty(books)
        ' Only the two chosen columns, in this order.
        Assert.All(lines, Sub(l) Assert.Equal({"Name", "PrimaryGroup"}, l.Keys))
        Assert.Equal(books, lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub MasterInfoTdsRatesKeepsTheAlterIds()
        ' Challan code to alter id as a Decimal; a repeated code would throw in ToDictionary.
        Dim books = Accounting.Query("Select $TdsRateChallanCode, $Alterid from TDSRate").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_MasterInfo)(host.Ribbon.Mnu_TCAAT_MasterInfo,
                                                        Sub(f)
                                                            ' Only this box, with the fields the form opens
                                                            ' with.
                                                            f.Chk_Compli_TDSRates.Checked = True
                                                            f.Btn_OK.PerformClick()
                                                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_TDSRate")))
                End Sub)
        End Using
        Assert.Equal(books.Keys.OrderBy(Function(n) n), lines.Select(Function(l) CStr(l("TDSRateChallanCode"))).OrderBy(Function(n) n))
        ' An Alter Id of 1 is a number, not the Yes of a flag.
        For Each l In lines
            ' Compared as a number through Amount, so a 1 written as Yes fails.
            Assert.Equal(books(CStr(l("TDSRateChallanCode"))), Amount(l, "AlterId"))
        Next
    End Sub

    <Fact>
    Public Sub TdsRatesFromTheRibbonAndTheCellMenuKeepTheAlterIds()
        Dim books = Accounting.Query("Select $TdsRateChallanCode, $Alterid from TDSRate").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        ' Two passes: "Mst_TDSRate" runs from the ribbon button and "TDSRate" from ThisAddIn's
        ' Compliances_TDSRates command; each string is also the prefix of the sheet that pass must
        ' add.
        For Each job In {"Mst_TDSRate", "TDSRate"}
            Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
            ' A fresh Answering per pass, so each run gets its own Yes and its own texts.
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        Dim before = host.SheetNames()
                        If job = "TDSRate" Then T_CAAT.Globals.ThisAddIn.Compliances_TDSRates.Execute() Else host.Ribbon.Mnu_TCAAT_TDSRates.PerformClick()
                        ' "TDSRate" is not a prefix of a name starting "Mst_TDSRate", and before
                        ' is taken in the same pass, so the first pass's sheet cannot satisfy the
                        ' second.
                        lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith(job)))
                    End Sub)
            End Using
            Assert.Equal(books.Keys.OrderBy(Function(n) n), lines.Select(Function(l) CStr(l("TDSRateChallanCode"))).OrderBy(Function(n) n))
            ' An Alter Id of 1 is a number, not the Yes of a flag.
            For Each l In lines
                Assert.Equal(books(CStr(l("TDSRateChallanCode"))), Amount(l, "AlterId"))
            Next
        Next
    End Sub

    <Fact>
    Public Sub MasterInfoLedgerGroupsListsEveryGroupUnderItsParent()
        ' A missing parent becomes "" so it matches an empty Parent cell.
        Dim books = Accounting.Query("Select $Name, $Parent from Groups").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) If(IsDBNull(r(1)), "", CStr(r(1))))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    ' The default field list, as the form opens.
                    Jobs.Click(Of T_CAAT.Frm_MasterInfo)(host.Ribbon.Mnu_TCAAT_MasterInfo,
                                                        Sub(f)
                                                            ' Only the box is ticked; the field list stays as
                                                            ' the form opens.
                                                            f.Chk_Acc_Groups.Checked = True
                                                            f.Btn_OK.PerformClick()
                                                        End Sub)
                    lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_All_LedgerGroups")))
                End Sub)
        End Using
        Assert.Equal(books.Keys.OrderBy(Function(n) n), lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        For Each l In lines
            ' & "" turns an empty Parent cell into "" to match a group with no parent.
            Assert.Equal(books(CStr(l("Name"))), CStr(l("Parent")) & "")
        Next
    End Sub

    <Fact>
    Public Sub StockGroupSummaryWritesEachGroupsClosingQuantity()
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_GroupSummary.PerformClick())
            ' Exactly one box, the one answered Yes.
            Assert.Single(answers.Texts)
        End Using
        host.Run(
            Sub()
                ' Looked up by its exact name in the active workbook.
                Dim ws = host.Excel.ActiveWorkbook.Worksheets("Mst_GroupSummary")
                Dim closing As New Dictionary(Of String, String)
                For r As Integer = 2 To ws.UsedRange.Rows.Count
                    ' Column A is the group, column B its closing quantity, compared as text, so
                    ' CStr of the cell must give exactly "555" and "31".
                    closing(CStr(ws.Cells(r, 1).Value)) = CStr(ws.Cells(r, 2).Value)
                Next
                Assert.Equal("555", closing("Accessories"))
                Assert.Equal("31", closing("Mobile Phones"))
            End Sub)
    End Sub

    <Fact>
    Public Sub InventoryBalancesLabelsTheClosingBalanceColumn()
        ' Closing balance of one stock item from the books; Rows(0) throws if no such item exists.
        Dim closing = CDec(Accounting.Query("Select $_ClosingBalance from StockItem Where $Name = 'LED TV 32 inch'").Rows(0)(0))
        Dim before As List(Of String) = Nothing
        ' Sheet names are taken in their own host.Run before the answered round starts.
        host.Run(Sub() before = host.SheetNames())
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_InventoryBalances.PerformClick())
        End Using
        host.Run(
            Sub()
                Dim name = host.SheetNames().Except(before).Single(Function(n) n.StartsWith("Mst_Inventory_Balances"))
                Dim ws = host.Excel.ActiveWorkbook.Worksheets(name)
                ' The column whose row-1 header, spaces removed, is ClosingBalance; Single fails
                ' if no header or more than one carries that label, and the used range is taken to
                ' start at column A.
                Dim col = Enumerable.Range(1, ws.UsedRange.Columns.Count).Single(Function(c) CStr(ws.Cells(1, c).Value).Replace(" ", "") = "ClosingBalance")
                ' Range(2, Count - 1) gives the data rows, e.g. rows 2 to 10 when 10 rows are
                ' used; Single needs the item exactly once.
                Dim row = Enumerable.Range(2, ws.UsedRange.Rows.Count - 1).Single(Function(r) CStr(ws.Cells(r, 1).Value) = "LED TV 32 inch")
                Assert.Equal(closing, CDec(ws.Cells(row, col).Value))
            End Sub)
    End Sub

    <Fact>
    Public Sub CellMenuLedgerCostBreakupRightAlignsTheCashOutFlowLikeTheOtherAmounts()
        Dim before As List(Of String) = Nothing
        host.Run(Sub() before = host.SheetNames())
        Using answers = host.Answering(DialogResult.Yes)
            ' Runs the command ThisAddIn exposes for the cell menu, not a ribbon button.
            host.Run(Sub() T_CAAT.Globals.ThisAddIn.Cost_Centre_Breakup_Ledger_Cost.Execute())
        End Using
        host.Run(
            Sub()
                Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single(Function(n) n.StartsWith("LedgerCostBreakup")))
                ' Finds a column by its row-1 header with spaces removed; Single throws if none or
                ' several headers match.
                Dim col = Function(h As String) Enumerable.Range(1, ws.UsedRange.Columns.Count).Single(Function(c) CStr(ws.Cells(1, c).Value).Replace(" ", "") = h)
                ' Only the first data row is checked; HorizontalAlignment comes back as Object, so
                ' both sides go through CInt, and CashOutFlow must match CashInFlow's right
                ' alignment.
                Assert.Equal(CInt(Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight), CInt(ws.Cells(2, col("CashInFlow")).HorizontalAlignment))
                Assert.Equal(CInt(Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight), CInt(ws.Cells(2, col("CashOutFlow")).HorizontalAlignment))
            End Sub)
    End Sub

    <Fact>
    Public Sub CategorySummaryRightAlignsTheClosingCreditLikeTheOtherAmounts()
        Dim before As List(Of String) = Nothing
        host.Run(Sub() before = host.SheetNames())
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_CategorySummary.PerformClick())
        End Using
        host.Run(
            Sub()
                ' Single with no filter: this job must add exactly one sheet.
                Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single())
                Dim col = Function(h As String) Enumerable.Range(1, ws.UsedRange.Columns.Count).Single(Function(c) CStr(ws.Cells(1, c).Value).Replace(" ", "") = h)
                ' The debit column sets the alignment the credit column must share.
                Assert.Equal(CInt(Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight), CInt(ws.Cells(2, col("ClBalDr")).HorizontalAlignment))
                Assert.Equal(CInt(Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight), CInt(ws.Cells(2, col("ClBalCr")).HorizontalAlignment))
            End Sub)
    End Sub

    <Fact>
    Public Sub GeneralInfoSecurityFeaturesKeepThePasswordNumbers()
        ' A password length of 0 is a number, not the No of a switch.
        Dim length = CStr(Accounting.Query("Select $PwdLength from Company").Rows(0)(0))
        ' Stays Nothing if no PasswordLength row is found, which then fails the final compare.
        Dim value As Object = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = host.SheetNames()
                    Jobs.Click(Of T_CAAT.Frm_GeneralInfo)(host.Ribbon.Mnu_tCAAT_CompanyGeneralInfo,
                                                         Sub(f)
                                                             ' Only the security features box, with no index
                                                             ' sheet.
                                                             f.Chk_SecurityFeatures.Checked = True
                                                             f.Chk_IndexSheet.Checked = False
                                                             f.Btn_Ok.PerformClick()
                                                         End Sub)
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single(Function(n) n.StartsWith("SecurityFeaturesEnabled")))
                    ' Every used row from 1 is scanned for the label with spaces removed; a later
                    ' match overwrites an earlier one.
                    For r As Integer = 1 To ws.UsedRange.Rows.Count
                        If CStr(ws.Cells(r, 1).Value).Replace(" ", "") = "PasswordLength" Then value = ws.Cells(r, 2).Value
                    Next
                End Sub)
        End Using
        ' Compared as text, so a length of 0 must stay "0".
        Assert.Equal(length, CStr(value))
    End Sub

    <Fact>
    Public Sub GeneralInfoKeepsTheUsersSheet1()
        Dim names As List(Of String) = Nothing
        Dim kept As Object = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' The new workbook's sheet named Sheet1 holds the user's own note in A1.
                    Dim wb = host.Excel.Workbooks.Add()
                    wb.Worksheets("Sheet1").Range("A1").Value = "Cash count 31 March"
                    Jobs.Click(Of T_CAAT.Frm_GeneralInfo)(host.Ribbon.Mnu_tCAAT_CompanyGeneralInfo,
                                                         Sub(f)
                                                             f.Chk_CompanyInfo.Checked = True
                                                             f.Chk_IndexSheet.Checked = False
                                                             f.Btn_Ok.PerformClick()
                                                         End Sub)
                    names = host.SheetNames()
                    ' Read only if the sheet survived, so a missing Sheet1 fails on the names
                    ' check below rather than throwing here.
                    If names.Contains("Sheet1") Then kept = wb.Worksheets("Sheet1").Range("A1").Value
                    ' Closed without saving after reading, before any assert can fail.
                    wb.Close(False)
                End Sub)
        End Using
        Assert.Contains("Sheet1", names)
        Assert.Equal("Cash count 31 March", kept)
    End Sub
End Class
