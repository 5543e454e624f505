''' <summary>Jobs whose sheets rest on Excel's own edits: a cut moved by Insert, a delete under an
''' auto filter, dates kept as numbers in date-formatted cells, and the recently used files.</summary>
<Collection("Host")>
Public Class SheetEditsTests
    ''' <summary>
    ''' Shared host fixture for the "Host" collection; the Excel and form calls in these tests are
    ''' made inside host.Run.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub StockItemListMovesTheGroupNextToTheItem()
        ' Group names read from the accounting books before the job runs; each sheet row's Group
        ' cell must be one of them.
        Dim groups = Accounting.Query("Select $Name from StockGroup").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        ' The scope answers Yes to the job's prompt. It is left before the sheet is read.
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_StockItemList.PerformClick())
        End Using
        host.Run(
            Sub()
                Dim ws = host.Excel.ActiveWorkbook.Worksheets("Mst_StockItemList")
                ' Headers are read from A1 across the used range's column count, so these five
                ' names must be exactly the used columns, in this order.
                Dim headers = Enumerable.Range(1, ws.UsedRange.Columns.Count).Select(Function(c) CStr(ws.Cells(1, c).Value)).ToArray()
                Assert.Equal({"StockItem", "Group", "Quantity", "Rate", "Value"}, headers)
                ' Row 1 is the header. Every data row's column B must name an existing stock
                ' group, which fails if any other column's value landed there.
                For r As Integer = 2 To ws.UsedRange.Rows.Count
                    Assert.Contains(CStr(ws.Cells(r, 2).Value), groups)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub JournalRegisterColumnarListsEveryJournal()
        ' The expected count is the books' total of vouchers of type Journal.
        Dim journals = CInt(Accounting.Query("Select $_TotalVouchers from VoucherType Where $Name = 'Journal'").Rows(0)(0))
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' These are the sheet names before the job; the one new name afterwards is the
                    ' report.
                    before = host.SheetNames()
                    ' The Tick handler polls every 200 ms for the visible options form. That lets
                    ' it click OK on a form the job opens only after Execute is called.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_JournalRegisterColumnar)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' The timer is stopped before clicking so that no later tick acts on
                            ' the same form again.
                            driver.Stop()
                            f.cmdOK.PerformClick()
                            ' The form is closed only if the OK handler left it open.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.Reports_Journal_Reg_Columnar.Execute()
                    ' The timer is disposed once Execute has returned.
                    driver.Dispose()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        ' Single fails unless the job added exactly one sheet.
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' There is one sheet row per journal voucher: the row count must equal the books' total,
        ' and no row may come from another voucher type.
        Assert.Equal(journals, lines.Count)
        Assert.All(lines, Sub(l) Assert.Equal("Journal", CStr(l("VchType"))))
    End Sub

    <Fact>
    Public Sub JournalRegisterColumnarAddsUpALedgerNamedTwiceInOneJournal()
        ' Cash is credited twice in one journal: its column holds both amounts, not the last one.
        Dim request = <ENVELOPE><HEADER><TALLYREQUEST>Import Data</TALLYREQUEST></HEADER><BODY><IMPORTDATA><REQUESTDATA><TALLYMESSAGE>
                          <VOUCHER ACTION="Create"><DATE>20230601</DATE><VOUCHERTYPENAME>Journal</VOUCHERTYPENAME><VOUCHERNUMBER>T-2</VOUCHERNUMBER>
                              <ALLLEDGERENTRIES.LIST><LEDGERNAME>Audit Fee</LEDGERNAME><AMOUNT>-300</AMOUNT></ALLLEDGERENTRIES.LIST>
                              <ALLLEDGERENTRIES.LIST><LEDGERNAME>Cash</LEDGERNAME><AMOUNT>100</AMOUNT></ALLLEDGERENTRIES.LIST>
                              <ALLLEDGERENTRIES.LIST><LEDGERNAME>Cash</LEDGERNAME><AMOUNT>200</AMOUNT></ALLLEDGERENTRIES.LIST></VOUCHER>
                      </TALLYMESSAGE></REQUESTDATA></IMPORTDATA></BODY></ENVELOPE>
        Dim before As List(Of String) = Nothing
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        Try
            Using web As New Net.WebClient()
                ' Posts the import envelope to the accounting service on port 9000, adding voucher
                ' T-2 with Audit Fee -300 and Cash 100 and 200.
                web.UploadString("http://localhost:9000", request.ToString())
            End Using
            Using answers = host.Answering()
                host.Run(
                    Sub()
                        before = host.SheetNames()
                        Dim driver As New Timer With {.Interval = 200}
                        AddHandler driver.Tick,
                            Sub()
                                Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_JournalRegisterColumnar)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Exit Sub
                                driver.Stop()
                                f.cmdOK.PerformClick()
                                If Not f.IsDisposed Then f.Close()
                            End Sub
                        driver.Start()
                        T_CAAT.Globals.ThisAddIn.Reports_Journal_Reg_Columnar.Execute()
                        driver.Dispose()
                    End Sub)
            End Using
            host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        Finally
            ' The books are reset in Finally so later tests see the sample company without T-2,
            ' even when this test fails.
            Accounting.StandIn("reset")
        End Try
        ' Single fails if T-2 is missing or is listed on more than one row.
        Dim journal = lines.Single(Function(l) CStr(l("VchNo")) = "T-2")
        ' Cash 100 + 200 = 300 shows with the sheet's opposite sign as -300. Keeping only the last
        ' entry would give -200.
        Assert.Equal(-300D, Sheets.Amount(journal, "Cash"))
    End Sub

    <Fact>
    Public Sub ServicesConversionKeepsEachRowsDate()
        ' Two of these dates are also valid with day and month swapped (5 April reads as 4 May, 12
        ' May as 5 December), but 25 June is not. A swap therefore shows up as changed dates.
        Dim dates = {New Date(2023, 4, 5), New Date(2023, 5, 12), New Date(2023, 6, 25)}
        Dim before As List(Of String) = Nothing
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        ' Continue beside the other open workbook; open the exported vouchers.
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    ' The user's saved workbook holds dates as Excel keeps them: numbers in date-formatted cells.
                    Dim active = host.Excel.ActiveWorkbook
                    ' A separate workbook holds the source data. It is closed at the end, and the
                    ' workbook that was active before is activated again.
                    Dim data = host.Excel.Workbooks.Add()
                    Dim ws = data.ActiveSheet
                    Dim header = {"Date", "VchNumber", "VchType", "PartyName", "LedgerName", "DrAmount", "CrAmount"}
                    For c As Integer = 1 To header.Length
                        ws.Cells(1, c).Value = header(c - 1)
                    Next
                    For i As Integer = 0 To dates.Length - 1
                        ' Each date is stored as its OLE Automation serial number with a date
                        ' format, the way Excel keeps dates, rather than as text or a Date.
                        ws.Cells(i + 2, 1).Value = dates(i).ToOADate()
                        ws.Cells(i + 2, 1).NumberFormat = "dd-mm-yyyy"
                        ' Columns B to G of each row hold vouchers J1, J2 and J3, each with the
                        ' same amount on both sides: 1000, 2000 and 3000.
                        ws.Range("B" & i + 2 & ":G" & i + 2).Value = New Object() {"J" & i + 1, "Journal", "Alpha Retail", "Audit Fee", 1000 * (i + 1), 1000 * (i + 1)}
                    Next
                    ' The workbook is saved to the temp folder as JVData.xlsx before the job
                    ' starts.
                    data.SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), "JVData.xlsx"))
                    before = host.SheetNames()
                    ' This second poller watches for the preview form. It is started only from the
                    ' driver tick after FillData, so it cannot act on an earlier preview.
                    Dim saver As New Timer With {.Interval = 200}
                    AddHandler saver.Tick,
                        Sub()
                            Dim preview = Application.OpenForms.OfType(Of T_CAAT.Frm_PreviewServices)().FirstOrDefault(Function(x) x.Visible)
                            If preview Is Nothing Then Exit Sub
                            saver.Stop()
                            preview.btn_Edit.PerformClick()
                        End Sub
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_ServicesConvertData)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            ' The amount columns are picked by exact header text. FindStringExact
                            ' gives -1 when the header is missing, which leaves nothing selected.
                            f.cb_DrAmt.SelectedIndex = f.cb_DrAmt.FindStringExact("DrAmount")
                            f.cb_CrAmt.SelectedIndex = f.cb_CrAmt.FindStringExact("CrAmount")
                            f.btn_FillData.PerformClick()
                            ' The preview poller starts just before FormView, so the preview shown
                            ' after it gets its Edit click.
                            saver.Start()
                            f.btn_FormView.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                    driver.Dispose()
                    saver.Dispose()
                    ' Among the new sheets, the voucher sheet is the one whose A1 reads Trans Id.
                    ' First throws if no sheet matches.
                    Dim vouchers = host.SheetNames().Except(before).First(Function(n) CStr(data.Worksheets(n).Cells(1, 1).Value) = "Trans Id")
                    lines = Sheets.Rows(host.Excel, vouchers)
                    ' Rows are read before the data workbook is closed, because its sheets are
                    ' gone once it is closed.
                    data.Close()
                    active.Activate()
                End Sub)
        End Using
        ' Each voucher gives a debit line and a credit line: 3 vouchers × 2 = 6 rows.
        Assert.Equal(dates.Length * 2, lines.Count)
        ' Distinct keeps first-seen order, so the dates must come back unchanged and in row order.
        ' A day-month swap would turn 5 April into 4 May.
        Assert.Equal(dates, lines.Select(Function(l) CDate(l("Date"))).Distinct().ToArray())
    End Sub

    <Fact>
    Public Sub ExcelLogListsTheWorkbookJustSaved()
        ' A fixed temp path; exactly this string is expected at the head of the list.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "SavedForTheLog.xlsx")
        Dim listed As New List(Of String)
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim active = host.Excel.ActiveWorkbook
                    Dim saved = host.Excel.Workbooks.Add()
                    ' The workbook is saved and closed before the history form opens, so it is the
                    ' most recent workbook the form can list.
                    saved.SaveAs(path)
                    saved.Close()
                    ' The workbook that was active before is activated again so the job runs
                    ' against it.
                    active.Activate()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.FrmWorkbookHistory)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            ' The listed items are copied as text before the form is closed.
                            listed.AddRange(f.Lst_Workbooks.Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                            f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.Doc_Log_ExcelLog.Execute()
                    driver.Dispose()
                End Sub)
            ' No message may have been raised while the list was built.
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        ' The file just saved must be the first entry.
        Assert.Equal(path, listed.First())
    End Sub
End Class
