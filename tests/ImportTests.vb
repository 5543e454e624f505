''' <summary>Import › Sample Templates (Masters, Vouchers) imported into the open company with Import › Masters and
''' Vouchers; Tools › Import Log on the log a voucher import left.</summary>
<Collection("Host")>
Public Class ImportTests
    ''' <summary>
    ''' The shared fixture; each import runs on its UI thread.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Opens a sample-data template from its Sample Templates button (choose sets the modules on the
    ''' form) and imports it with the import button's form.</summary>
    Private Function OpenAndImport(Of TForm As Form)(template As Microsoft.Office.Tools.Ribbon.RibbonButton, choose As Action(Of T_CAAT.Frm_SelectIntegrated),
                                                     import As Microsoft.Office.Tools.Ribbon.RibbonButton, ok As Func(Of TForm, Button), ParamArray answers As DialogResult()) As String
        Dim opened As String = Nothing
        ' The first dialog the steps open is answered Yes, and the caller's answers follow in
        ' order, so callers list only the dialogs that come after that one.
        Using host.Answering({DialogResult.Yes}.Concat(answers).ToArray())
            host.Run(
                Sub()
                    ' choose sets the modules on the template form; then sample data is picked and
                    ' the open button pressed.
                    Jobs.Run(Of T_CAAT.Frm_SelectIntegrated)(AddressOf template.PerformClick,
                        Sub(f)
                            choose(f)
                            f.rb_SampleData.Checked = True
                            f.btn_OpenTemplates.PerformClick()
                        End Sub)
                    ' The name is read once the template job returns, so it names whichever
                    ' workbook is then active; each test compares it with the sample file's name.
                    opened = host.Excel.ActiveWorkbook.Name
                    ' ok picks the confirm button of the import form, which lets one helper serve
                    ' import forms of different types.
                    Jobs.Run(Of TForm)(AddressOf import.PerformClick, Sub(f) ok(f).PerformClick())
                End Sub)
        End Using
        Return opened
    End Function

    <Fact>
    Public Sub MastersInventoriesSampleDataImportsItsStockItems()
        Try
            Dim opened = OpenAndImport(Of T_CAAT.Frm_importIntegratedMasters)(host.Ribbon.Mnu_TCAAT_MastersTemplate, Sub(f) f.rb_Inventories.Checked = True,
                host.Ribbon.Mnu_TCAAT_ImportMasters, Function(f) f.btn_Ok, DialogResult.Yes, DialogResult.OK, DialogResult.Yes)
            Assert.Equal("E2T_Inventories_Masters_Sample_Data.xlsx", opened)
            ' Each item's parent and base unit are joined with "/". ToDictionary throws on a
            ' duplicate name.
            Dim made = Accounting.Query("Select $Name, $Parent, $BaseUnits from StockItem Where $Name In ('Wireless Mouse', 'Bluetooth Speaker')").Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)) & "/" & CStr(r(2)))
            Assert.Equal(2, made.Count)
            Assert.Equal("Accessories/Nos", made("Wireless Mouse"))
            Assert.Equal("Electronics/Nos", made("Bluetooth Speaker"))
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub MastersStockItemNamedWithALessThanSignImportsAndStaysOnTheSheet()
        Try
            Dim cell As String = Nothing
            ' Four answers are given directly here, because the template and the import run as two
            ' jobs inside one Run.
            Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes, DialogResult.OK, DialogResult.Yes)
                host.Run(
                    Sub()
                        Jobs.Run(Of T_CAAT.Frm_SelectIntegrated)(AddressOf host.Ribbon.Mnu_TCAAT_MastersTemplate.PerformClick,
                            Sub(f)
                                f.rb_Inventories.Checked = True
                                f.rb_SampleData.Checked = True
                                f.btn_OpenTemplates.PerformClick()
                            End Sub)
                        ' The template's StockItems sheet has its A2 name replaced by one that
                        ' holds < and >.
                        Dim ws = host.Excel.ActiveWorkbook.Worksheets("StockItems")
                        ws.Range("A2").Value = "Wireless Mouse <2.4 GHz>"
                        Jobs.Click(Of T_CAAT.Frm_importIntegratedMasters)(host.Ribbon.Mnu_TCAAT_ImportMasters, Sub(f) f.btn_Ok.PerformClick())
                        ' The cell is re-read inside the same Run after the import, to see the
                        ' text the import left there.
                        cell = CStr(ws.Range("A2").Value)
                    End Sub)
            End Using
            ' The names with < and > sit inside a quoted literal of the query.
            Dim made = Accounting.Query("Select $Name, $Parent from StockItem Where $Name In ('Wireless Mouse <2.4 GHz>', 'Bluetooth Speaker')").Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
            Assert.Equal(2, made.Count)
            Assert.Equal("Accessories", made("Wireless Mouse <2.4 GHz>"))
            ' The sheet gets back the name as it was typed.
            Assert.Equal("Wireless Mouse <2.4 GHz>", cell)
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub MastersTypedIntoANewWorkbookNotYetSavedImportTheirLedgers()
        Try
            ' Eight hex digits of a new GUID make the ledger names unique to this run, and they
            ' are found later with Like '%tag'.
            Dim tag = Guid.NewGuid().ToString("N").Substring(0, 8)
            Using answers = host.Answering(DialogResult.Yes, DialogResult.OK, DialogResult.Yes)
                host.Run(
                    Sub()
                        ' The workbook is new and never saved; its sheet is named Ledgers to match
                        ' the masters layout.
                        Dim ws = host.Excel.Workbooks.Add().ActiveSheet
                        ws.Name = "Ledgers"
                        Dim cells = {({"Ledger Name", "Parent", "Opening Balance", "Dr/Cr"}), ({"Mu " & tag, "Sundry Debtors", "300", "Dr"}), ({"Nu " & tag, "Sundry Creditors", "300", "Cr"})}
                        For r = 0 To cells.Length - 1
                            For c = 0 To cells(r).Length - 1
                                ' Only the opening-balance cells (column index 2) of data rows are
                                ' written as Decimal. For example, "300" on row 1 goes in as 300D,
                                ' while headings and other fields stay text.
                                ws.Cells(r + 1, c + 1).Value = If(r > 0 And c = 2, CObj(CDec(cells(r)(c))), cells(r)(c))
                            Next
                        Next
                        Jobs.Click(Of T_CAAT.Frm_importIntegratedMasters)(host.Ribbon.Mnu_TCAAT_ImportMasters, Sub(f) f.btn_Ok.PerformClick())
                    End Sub)
            End Using
            ' Like '%tag' matches every name ending in this run's tag.
            Dim made = Accounting.Query("Select $Name, $Parent from Ledger Where $Name Like '%" & tag & "'").Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
            Assert.Equal(2, made.Count)
            Assert.Equal("Sundry Debtors", made("Mu " & tag))
            Assert.Equal("Sundry Creditors", made("Nu " & tag))
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub MastersAlteredWithAnOpeningBalanceTheLedgerAlterCannotReadSayWhy()
        Try
            Using answers = host.Answering(DialogResult.Yes, DialogResult.OK, DialogResult.Yes)
                host.Run(
                    Sub()
                        Dim ws = host.Excel.Workbooks.Add().ActiveSheet
                        ws.Name = "Ledgers"
                        ' The opening balance is the text "1,500.00 Dr", with the side inside the
                        ' amount, written as a string, unlike the numeric balances in the test
                        ' above.
                        Dim cells = {({"Ledger Name", "New Ledger Name", "Parent", "Opening Balance", "Dr/Cr"}), ({"Cash", "Cash", "Cash-in-Hand", "1,500.00 Dr", "Dr"})}
                        For r = 0 To cells.Length - 1
                            For c = 0 To cells(r).Length - 1
                                ws.Cells(r + 1, c + 1).Value = cells(r)(c)
                            Next
                        Next
                        Jobs.Click(Of T_CAAT.Frm_importIntegratedMasters)(host.Ribbon.Mnu_TCAAT_ImportMasters,
                            Sub(f)
                                ' Alter mode is chosen with every master in the checklist ticked.
                                f.rb_Alter.Checked = True
                                For i = 0 To f.chkl_Masters.Items.Count - 1
                                    f.chkl_Masters.SetItemChecked(i, True)
                                Next
                                f.btn_Ok.PerformClick()
                            End Sub)
                    End Sub)
                ' The alter stops at the amount it cannot read, and says so rather than closing without a word.
                Assert.Contains(answers.Texts, Function(t) t.Contains("1,500.00 Dr"))
            End Using
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub AlterParentsToAGroupTheCompanyLacksIsNotReportedAsAltered()
        Try
            Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes, DialogResult.Yes)
                host.Run(
                    Sub()
                        Jobs.Run(Of T_CAAT.Frm_SelectIntegrated)(AddressOf host.Ribbon.Mnu_TCAAT_MastersTemplate.PerformClick,
                            Sub(f)
                                f.Rb_ParentsOfLedgers.Checked = True
                                f.rb_SampleData.Checked = True
                                f.btn_OpenTemplates.PerformClick()
                            End Sub)
                        ' B2's parent is changed to a name that is not one of the company's
                        ' groups.
                        host.Excel.ActiveWorkbook.Worksheets("Ledgers").Range("B2").Value = "Direct Incomez"
                        Jobs.Click(Of T_CAAT.Frm_importIntegratedMasters)(host.Ribbon.Mnu_TCAAT_ImportMasters,
                            Sub(f)
                                f.Rb_AlterParentsOfLedgers.Checked = True
                                f.btn_Ok.PerformClick()
                            End Sub)
                    End Sub)
                ' The messages must point to the log file and must never claim success.
                Assert.Contains(answers.Texts, Function(t) t.Contains("Please check tally.imp file for details"))
                Assert.DoesNotContain(answers.Texts, Function(t) t.Contains("altered successfully"))
            End Using
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub VouchersInventoriesCostCentresSampleDataImportsItsSale()
        ' The same query runs before and after the import, so the differences compare like with
        ' like.
        Dim stock = Function() CDec(Accounting.Query("Select $_ClosingBalance from StockItem Where $Name = 'USB Cable'").Rows(0)(0))
        Dim centres = Function() CDec(Accounting.Query("Select $_ClosingBalance from CostCategory Where $Name = 'Primary Cost Category'").Rows(0)(0))
        Try
            ' All three snapshots are taken before anything is imported.
            Dim before = Accounting.ClosingBalances(), stockBefore = stock(), centresBefore = centres()
            Dim opened = OpenAndImport(Of T_CAAT.Frm_ImportIntegratedVouchers)(host.Ribbon.Mnu_TCAAT_VouchersTemplate,
                Sub(f)
                    f.rb_Inventories.Checked = True : f.chk_CostCentres.Checked = True
                End Sub,
                host.Ribbon.Mnu_TCAAT_ImportVouchers, Function(f) f.btn_Ok, DialogResult.Yes, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.Yes)
            Assert.Equal("E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx", opened)
            Dim after = Accounting.ClosingBalances()
            ' For a sale of 2000, the party ledger moves by -2000, the sales ledger by +2000, and
            ' the item's closing stock by -4.
            Assert.Equal(-2000D, after("Alpha Retail") - before("Alpha Retail"))
            Assert.Equal(2000D, after("Sales - Local") - before("Sales - Local"))
            Assert.Equal(-4D, stock() - stockBefore)
            ' The item row's cost centre goes with the sales ledger's allocation.
            Assert.Equal(2000D, centres() - centresBefore)
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    ''' <summary>Writes the rows under the Vouchers template's headings on a new sheet, saves the workbook and
    ''' imports the sheet with Import › Vouchers (Accounting).</summary>
    Private Sub ImportVoucherSheet(ParamArray rows As String()())
        host.Run(
            Sub()
                ' A new sheet is added to the active workbook, with the template's headings
                ' prepended as row 1.
                Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                Dim cells = {({"Trans Id", "Date", "VchType", "VchNumber", "LedgerName", "Debit", "Credit"})}.Concat(rows).ToArray()
                For r = 0 To cells.Length - 1
                    For c = 0 To cells(r).Length - 1
                        ' Empty strings are skipped, so blank fields stay empty cells instead of
                        ' holding "".
                        If cells(r)(c) <> "" Then ws.Cells(r + 1, c + 1).Value = cells(r)(c)
                    Next
                Next
                ' The workbook is saved to the temp folder as Vouchers.xlsx before the import
                ' runs.
                host.Excel.ActiveWorkbook.SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), "Vouchers.xlsx"))
                Jobs.Click(Of T_CAAT.Frm_ImportIntegratedVouchers)(host.Ribbon.Mnu_TCAAT_ImportVouchers, Sub(f) f.btn_Ok.PerformClick())
            End Sub)
    End Sub

    <Fact>
    Public Sub VouchersWithAttendanceHiddenLeaveAttendanceUncheckedOnASheetWithItsHeadings()
        ' The flag starts True, so if the form is never reached, Assert.False still fails.
        Dim attendance As Boolean = True
        Try
            host.Run(
                Sub()
                    Dim ws = host.Excel.Workbooks.Add().ActiveSheet
                    Dim headings = {"Trans Id", "Date", "Attendance Type", "Attendance Type Time Value"}
                    For c = 0 To headings.Length - 1
                        ws.Cells(1, c + 1).Value = headings(c)
                    Next
                    ' What the ribbon's Pro item sets before the form opens.
                    T_CAAT.GlobalVariable1.e2TPro_Click = "Yes"
                    ' The fill only reads the checkbox and presses nothing.
                    Jobs.Click(Of T_CAAT.Frm_ImportIntegratedVouchers)(host.Ribbon.Mnu_TCAAT_ImportVouchers, Sub(f) attendance = f.chk_Attendance.Checked)
                End Sub)
        Finally
            ' The flag is restored in Finally so that later tests see "No".
            T_CAAT.GlobalVariable1.e2TPro_Click = "No"
        End Try
        Assert.False(attendance)
    End Sub

    <Fact>
    Public Sub VouchersTypedIntoANewWorkbookNotYetSavedArePosted()
        Try
            Dim before = Accounting.ClosingBalances()
            ' Six answers are given, in order, for the dialogs of this import.
            Using host.Answering(DialogResult.Yes, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.Yes)
                host.Run(
                    Sub()
                        Dim ws = host.Excel.Workbooks.Add().ActiveSheet
                        ' A balanced journal of 150: Printing & Stationery is debited and Cash is
                        ' credited.
                        Dim cells = {({"Trans Id", "Date", "VchType", "VchNumber", "LedgerName", "Debit", "Credit"}), ({"1", "31-01-2024", "Journal", "N-1", "Printing & Stationery", "150", ""}), ({"1", "31-01-2024", "Journal", "N-1", "Cash", "", "150"})}
                        For r = 0 To cells.Length - 1
                            For c = 0 To cells(r).Length - 1
                                If cells(r)(c) <> "" Then ws.Cells(r + 1, c + 1).Value = cells(r)(c)
                            Next
                        Next
                        Jobs.Click(Of T_CAAT.Frm_ImportIntegratedVouchers)(host.Ribbon.Mnu_TCAAT_ImportVouchers, Sub(f) f.btn_Ok.PerformClick())
                    End Sub)
            End Using
            Dim after = Accounting.ClosingBalances()
            ' Printing & Stationery must move by -150 and Cash by +150.
            Assert.Equal(-150D, after("Printing & Stationery") - before("Printing & Stationery"))
            Assert.Equal(150D, after("Cash") - before("Cash"))
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub UnbalancedJournalStopsTheImportAtTheValidationSummary()
        Try
            Dim before = Accounting.ClosingBalances()
            Using answers = host.Answering()
                ' Debit 500 against credit 400 leaves the journal unbalanced by 100.
                ImportVoucherSheet({"1", "31-01-2024", "Journal", "C4J-X1", "Printing & Stationery", "500", ""}, {"1", "31-01-2024", "Journal", "C4J-X1", "Cash", "", "400"})
                Assert.Contains(answers.Texts, Function(t) t.Contains("Some of the voucher data is invalid"))
            End Using
            Dim summary As List(Of Dictionary(Of String, Object)) = Nothing
            ' Last picks the last-listed sheet whose name starts with Validation_Summary.
            host.Run(Sub() summary = Sheets.Rows(host.Excel, host.SheetNames().Last(Function(n) n.StartsWith("Validation_Summary"))))
            ' The line for Accounting Vouchers must carry this remark.
            Assert.Equal("Invalid. Please check the link.", summary.Single(Function(l) CStr(l("Validation")) = "Accounting Vouchers")("Remarks"))
            ' Closing balances must equal the earlier snapshot, so nothing was posted.
            Assert.Equal(before, Accounting.ClosingBalances())
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    ''' <summary>The file each running window of the Notepad stand-in shows, by its process id.</summary>
    Private Shared Function Viewers() As Dictionary(Of Integer, String)
        ' Each numeric folder under /proc is a process id; its cmdline holds the arguments
        ' separated by NUL characters.
        Dim shown As New Dictionary(Of Integer, String)
        For Each folder In IO.Directory.GetDirectories("/proc")
            Dim id As Integer
            If Not Integer.TryParse(IO.Path.GetFileName(folder), id) Then Continue For
            Try
                Dim args = IO.File.ReadAllText(folder & "/cmdline").Split(ChrW(0))
                ' For a program ending in xmessage, the argument after -file is the file it shows.
                If args(0).EndsWith("xmessage") AndAlso args.Contains("-file") Then shown(id) = args(Array.IndexOf(args, "-file") + 1)
            Catch ex As IO.IOException
            End Try
        Next
        Return shown
    End Function

    <Fact>
    Public Sub ImportLogOpensTheLogOfTheVoucherImport()
        ' The Notepad stand-in, on the PATH as tests/run.sh and the start command put it.
        Dim notepad = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ImportTests).Assembly.Location), "..", "..", "..", "..", "stubs", "Notepad"))
        Dim path = Environment.GetEnvironmentVariable("PATH")
        If Not path.Split(IO.Path.PathSeparator).Contains(notepad) Then Environment.SetEnvironmentVariable("PATH", notepad & IO.Path.PathSeparator & path)
        ' Viewers already running are excluded, so only the one this test starts is picked up.
        Dim viewersBefore = Viewers().Keys.ToList()
        ' The start time is set one second back, so a log time that keeps only whole seconds is
        ' not earlier than it.
        Dim started = Now.AddSeconds(-1)
        Try
            Using answers = host.Answering()
                ' A contra voucher on the 31st (the program's educational mode takes the 1st, 2nd and 31st).
                ImportVoucherSheet({"1", "31-01-2024", "Contra", "101", "Cash", "2500", ""}, {"1", "31-01-2024", "Contra", "101", "HDFC Bank", "", "2500"})
                host.Run(AddressOf host.Ribbon.Mnu_TCAAT_ImportLog.PerformClick)
                ' The import's message must report one voucher created.
                Assert.Contains(answers.Texts, Function(t) t.Contains("Created :1"))
            End Using
        Finally
            ' PATH is restored even if the test fails.
            Environment.SetEnvironmentVariable("PATH", path)
            Accounting.StandIn("reset")
        End Try
        ' The stand-in shows the file it was given in a window of its own.
        Dim shown As String = Nothing
        ' The test polls up to 50 times, 100 ms apart, for a new viewer and kills it once found,
        ' so its window does not stay open.
        For i = 1 To 50
            Dim viewer = Viewers().FirstOrDefault(Function(v) Not viewersBefore.Contains(v.Key))
            ' With no new viewer, FirstOrDefault gives a default pair whose Value is Nothing.
            If viewer.Value IsNot Nothing Then
                shown = viewer.Value
                Process.GetProcessById(viewer.Key).Kill()
                Exit For
            End If
            Threading.Thread.Sleep(100)
        Next
        ' If no viewer was found, shown is Nothing and EndsWith fails.
        Assert.EndsWith("/tally.imp", shown)
        ' The log's last entry is this import's: its time, then its counts.
        Dim log = IO.File.ReadAllLines(shown)
        Assert.StartsWith("Created: 1 ", log.Last())
        ' The text before the first double space on the second-last line is parsed in d-MMM-yyyy
        ' HH:mm:ss form with invariant culture.
        Assert.True(Date.ParseExact(log(log.Length - 2).Split({"  "}, StringSplitOptions.None)(0), "d-MMM-yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) >= started)
    End Sub

    <Fact>
    Public Sub MastersGodownSheetOfOneRowKeepsItsColumns()
        Try
            ' The tag makes the godown name unique to this run.
            Dim tag = Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim columns As Integer = 0
            ' extra holds D1, the first column past the three headings.
            Dim extra As Object = Nothing
            Using answers = host.Answering(DialogResult.Yes, DialogResult.OK, DialogResult.Yes)
                host.Run(
                    Sub()
                        Dim ws = host.Excel.Workbooks.Add().ActiveSheet
                        ws.Name = "Godowns"
                        Dim cells = {({"Godown Name", "Alias", "Parent"}), ({"Store " & tag, "", "Primary"})}
                        For r = 0 To cells.Length - 1
                            For c = 0 To cells(r).Length - 1
                                ws.Cells(r + 1, c + 1).Value = cells(r)(c)
                            Next
                        Next
                        Jobs.Click(Of T_CAAT.Frm_importIntegratedMasters)(host.Ribbon.Mnu_TCAAT_ImportMasters, Sub(f) f.btn_Ok.PerformClick())
                        ' The columns are counted after the import, inside the same Run.
                        columns = ws.UsedRange.Columns.Count
                        extra = ws.Cells(1, 4).Value
                    End Sub)
            End Using
            ' The sheet is left with the columns it had: no helper column of the sorting pass.
            Assert.Null(extra)
            Assert.Equal(3, columns)
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub
End Class
