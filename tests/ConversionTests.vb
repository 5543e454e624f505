' Drives the add-in's conversion forms inside a hosted Excel the way a user would. Each test
' builds a workbook with UserSheet or JvWorkbook, queues form steps with OnForm, and then clicks a
' ribbon button whose handler shows the form. The ribbon click and most form buttons block while a
' modal form is open, so OnForm's polling timer is what finds each form and acts on it. Every
' OnForm call must therefore be made before the click that shows its form, and a nested OnForm is
' started inside the outer steps before the button that opens the inner dialog. Results are read
' from form grids, from answers.Texts, from Excel sheets through Sheets.Rows, or from the books
' through Accounting.Query.
Imports System.IO

''' <summary>Data Conversion jobs and Import › Sample Templates › Data Conversion, from their ribbon buttons, on a user's own sheet.</summary>
<Collection("Host")>
Public Class ConversionTests
    ''' <summary>
    ''' The collection fixture for "Host". xUnit creates one instance for every test class in that
    ''' collection and runs those tests one at a time, so the shared Excel instance and ribbon are
    ''' never driven by two tests at once.
    ''' </summary>
    Private ReadOnly host As HostFixture

    ''' <summary>
    ''' xUnit passes the collection fixture in here. The class keeps no other instance state, so
    ''' every test reaches Excel, the ribbon and the answers only through host.
    ''' </summary>
    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>A new saved workbook whose active sheet holds these rows (the first is the header), as a user's file.</summary>
    Private Shared Sub UserSheet(excel As Microsoft.Office.Interop.Excel.Application, ParamArray rows As Object()())
        ' Workbooks.Add makes the new workbook the active one, so the ribbon buttons clicked
        ' afterwards act on this sheet rather than on a workbook left from an earlier test.
        Dim wb = excel.Workbooks.Add()
        Dim ws = wb.ActiveSheet
        ws.Name = "Data"
        ' rows(r)(c) goes to cell (r+1, c+1) because Excel cells are 1-based. A header plus two
        ' data rows therefore fills rows 1 to 3, with the header on row 1 where the conversion
        ' forms look for column names.
        For r As Integer = 0 To rows.Length - 1
            For c As Integer = 0 To rows(r).Length - 1
                ws.Cells(r + 1, c + 1).Value = rows(r)(c)
            Next
        Next
        ' Saving under a fresh GUID name in the temp folder gives the workbook a real path and a
        ' name that no earlier run has used, so each test converts a saved user file of its own.
        wb.SaveAs(Path.Combine(Path.GetTempPath(), "Data_" & Guid.NewGuid().ToString("N") & ".xlsx"))
    End Sub

    ''' <summary>Does the user's steps on the form of type T (with this title, if given) once it shows.</summary>
    Private Shared Sub OnForm(Of T As Form)(steps As Action(Of T), Optional title As String = Nothing)
        ' The timer's Tick is raised on the UI thread's message loop, and that loop keeps pumping
        ' while ShowDialog blocks. The steps therefore run inside the modal form's own loop, and
        ' polling every 200 ms lets a test act on a form that appears only after a blocking click.
        Dim driver As New Timer With {.Interval = 200}
        AddHandler driver.Tick,
            Sub()
                ' Only visible forms count, so a form that is still being built or has been hidden
                ' is skipped until it shows. When a title is given, the type alone is not enough
                ' to match, which lets OnForm(Of Form) single out the input box titled "SPECIFY
                ' RANGE".
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (title Is Nothing OrElse x.Text = title))
                If f Is Nothing Then Exit Sub
                ' Stopping before the steps run means they run once, even when they open further
                ' modal forms whose loops keep delivering ticks. Stopping after steps(f) would let
                ' a form that is still visible be matched again on the next tick.
                driver.Stop()
                steps(f)
            End Sub
        ' Start returns at once. If no matching form ever shows, the timer keeps polling and the
        ' steps never run, so the caller's result variables keep their initial values.
        driver.Start()
    End Sub

    ''' <summary>
    ''' A header row plus two invoices. The first invoice has only CGST and SGST (90 each on 1000),
    ''' and the second has only IGST (360 on 2000), so both tax layouts are covered. Invoices(0) is
    ''' also reused alone as the header for sheets that have other data rows.
    ''' </summary>
    Private Shared ReadOnly Invoices As Object()() = {
        New Object() {"Date", "InvoiceNo", "Party", "Taxable", "IGST", "CGST", "SGST"},
        New Object() {New Date(2023, 4, 10), "OS/101", "Omega Suppliers", 1000, 0, 90, 90},
        New Object() {New Date(2023, 5, 20), "ST/55", "Sigma Traders", 2000, 360, 0, 0}}

    ''' <summary>Maps the sheet's columns on the conversion form as a user does, then converts them.</summary>
    Private Shared Sub MapAndConvert(f As T_CAAT.Frm_SalesData, ledger As String)
        ' The steps follow the order a user meets them in: the layout, then btn_Next, then the
        ' column mapping, then btn_FillData. The mapped items are header texts and must match
        ' Invoices(0) exactly.
        f.rb_SingleTrans.Checked = True
        f.btn_Next.PerformClick()
        f.cb_LedgerName.SelectedItem = "Party"
        ' The ledger argument names the ledger that the Taxable column posts to, such as "Purchase
        ' - Local" or "Sales - Local". The three tax columns post to the fixed Input ledgers
        ' whatever the argument is.
        f.cb_CrAmt.SelectedItem = "Taxable" : f.txt_GSTSales.Text = ledger
        f.cb_IGSTAmt.SelectedItem = "IGST" : f.txt_IGSTLedger.Text = "Input IGST"
        f.cb_CGSTAmt.SelectedItem = "CGST" : f.txt_CGSTLedger.Text = "Input CGST"
        f.cb_SGSTAmt.SelectedItem = "SGST" : f.txt_SGSTLedger.Text = "Input SGST"
        f.RB_VoucherType.Checked = True
        ' Runs the conversion. Later steps read the form's dgv_SalesData or dgv_Statistics grids,
        ' or pass the result on through btn_FormView.
        f.btn_FillData.PerformClick()
    End Sub

    ''' <summary>Opens the converted vouchers in Form View and writes them to a sheet of the current workbook.</summary>
    Private Shared Sub WriteToCurrentWorkbook(f As T_CAAT.Frm_SalesData)
        ' The preview handler is queued before btn_FormView is clicked, because that click blocks
        ' while the preview is open. Inside the preview, the Excel sheet and current workbook
        ' options are chosen before btn_Edit, which puts the vouchers on a sheet of the user's
        ' workbook that tests then read with Sheets.Rows.
        OnForm(Of T_CAAT.Frm_PreviewSales)(
            Sub(p)
                p.RB_Excelsheet.Checked = True
                p.rb_CurrentWorkbook.Checked = True
                p.btn_Edit.PerformClick()
            End Sub)
        f.btn_FormView.PerformClick()
    End Sub

    ''' <summary>Maps a JV sheet's Date, Vch No, Party Name (Dr) and Sales Ledger (Cr) columns on the journal form, as a user does.</summary>
    Private Shared Sub MapJournal(f As T_CAAT.Frm_ServicesConvertData)
        ' Only maps the columns and does not click btn_FillData. This lets callers add dialogs, a
        ' multiple-sheet choice or cost-centre settings first. The debit side is the party with
        ' Invoice Value, and the credit side is the Sales Ledger column with Taxable Value.
        f.cb_SelectJVDate.SelectedItem = "Date" : f.cb_VchNumber.SelectedItem = "Vch No" : f.RB_VoucherType.Checked = True
        f.cb_DrPartyName.SelectedItem = "Party Name" : f.cb_DrAmt.SelectedItem = "Invoice Value"
        f.cb_CrPartyName.SelectedItem = "Sales Ledger" : f.cb_CrAmt.SelectedItem = "Taxable Value"
    End Sub

    <Fact>
    Public Sub PurchasesComeOutAsPurchaseVouchersWithOneTransIdPerInvoice()
        ' Two DialogResult.Yes values go to host.Answering for this run. Inside Run, the ribbon
        ' click comes last, because it blocks until the Frm_SalesData that OnForm is waiting for
        ' has finished.
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, Invoices)
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(f)
                            MapAndConvert(f, "Purchase - Local")
                            WriteToCurrentWorkbook(f)
                        End Sub)
                    ' Clicked after the steps are queued. The steps above act on the Frm_SalesData
                    ' form that this click shows.
                    host.Ribbon.Mnu_TCAAT_PurchaseReturns.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "PurchaseVch"))
        ' Expects seven lines. The first invoice gives party, purchase, CGST and SGST lines (4),
        ' and the second gives party, purchase and IGST lines (3). The total holds only if a zero
        ' tax amount produces no line.
        Assert.Equal(7, lines.Count)
        Assert.All(lines, Sub(l) Assert.Equal("Purchase", CStr(l("VchType"))))
        ' GroupBy yields groups in the order their keys first appear, so the voucher order follows
        ' the sheet. Single throws if a Trans Id group holds two voucher numbers, which fails the
        ' test when two invoices share an id.
        Dim vouchers = lines.GroupBy(Function(l) CStr(l("Trans Id"))).ToList()
        Assert.Equal({"OS/101", "ST/55"}, vouchers.Select(Function(v) CStr(v.Select(Function(l) l("VchNumber")).Distinct().Single())).ToArray())
        ' Every voucher must balance. For example, the first has 1000 + 90 + 90 = 1180 debited
        ' against the party's 1180 credit.
        Assert.All(vouchers, Sub(v) Assert.Equal(v.Sum(Function(l) Amount(l, "Debit")), v.Sum(Function(l) Amount(l, "Credit"))))
        ' The supplier is credited with the invoice total: 1000 + 0 + 90 + 90 = 1180.
        Assert.Equal(1180D, Amount(lines.Single(Function(l) CStr(l("LedgerName")) = "Omega Suppliers"), "Credit"))
    End Sub

    <Fact>
    Public Sub AdditionalLedgerFreightIsCreditedAndAddedToThePartysDebit()
        ' Filled inside the form steps and checked only after the Using block, once the form has
        ' been closed.
        Dim stats As String = Nothing
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    ' Freight is an extra column that MapAndConvert does not map; only the
                    ' Additional Ledgers dialog below picks it up.
                    UserSheet(host.Excel, {"Date", "InvoiceNo", "Party", "Taxable", "IGST", "CGST", "SGST", "Freight"},
                              {New Date(2023, 6, 5), "W5S-1", "Alpha Retail", 10000, 0, 900, 900, 500})
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(f)
                            ' Queued first inside the outer steps, because checking
                            ' Chk_AdditionalLedgers below is expected to show this dialog modally.
                            ' The dialog maps the Freight column to a ledger named "Freight
                            ' Inward" on the credit side.
                            OnForm(Of T_CAAT.Frm_AdditionalLedgers)(
                                Sub(d)
                                    d.Cbo_LedgerNameAmt1.SelectedItem = "Freight" : d.Txt_LedgerName1.Text = "Freight Inward" : d.RB_Ledger7_Cr.Checked = True
                                    d.Btn_OK.PerformClick()
                                End Sub)
                            ' Checked before MapAndConvert, so the extra ledger is in place when
                            ' btn_FillData converts.
                            f.Chk_AdditionalLedgers.Checked = True
                            MapAndConvert(f, "Sales - Local")
                            ' Each statistics row is flattened to "Col1=Col2" and the rows are
                            ' joined with ";". Assert.Contains can then find one entry, such as
                            ' "Sum of Freight Inward=500.00", as a substring.
                            stats = String.Join(";", f.dgv_Statistics.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Col1").Value & "=" & r.Cells("Col2").Value))
                            WriteToCurrentWorkbook(f)
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "SalesVch"))
        ' The sum is shown with two decimals.
        Assert.Contains("Sum of Freight Inward=500.00", stats)
        Assert.Equal(500D, Amount(lines.Single(Function(l) CStr(l("LedgerName")) = "Freight Inward"), "Credit"))
        ' The party is debited with the whole invoice, including the extra ledger: 10000 + 0 + 900
        ' + 900 + 500 = 12300.
        Assert.Equal(12300D, Amount(lines.Single(Function(l) CStr(l("LedgerName")) = "Alpha Retail"), "Debit"))
    End Sub

    <Fact>
    Public Sub OptionalVouchersGetTheirOwnColumnAfterTheLastExportedOne()
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, Invoices)
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(f)
                            ' Set before MapAndConvert, so the option is in effect when
                            ' btn_FillData converts.
                            f.Chk_ISOptional.Checked = True
                            MapAndConvert(f, "Sales - Local")
                            WriteToCurrentWorkbook(f)
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "SalesVch"))
        ' Every line, party lines included, carries "Yes" in the IS Optional column.
        Assert.All(lines, Sub(l) Assert.Equal("Yes", CStr(l("IS Optional"))))
        ' Credits over both sales invoices are 1000 + 90 + 90 + 2000 + 360 = 3540. That is every
        ' sales and tax line and no party line.
        Assert.Equal(3540D, lines.Sum(Function(l) Amount(l, "Credit")))
    End Sub

    <Fact>
    Public Sub SalesReturnImportsAsACreditNote()
        ' Reads the Credit Note voucher count from the books. It is taken before and after, so the
        ' assertion checks for a rise of one rather than an absolute count.
        Dim creditNotes = Function() CInt(Accounting.Query("Select $_TotalVouchers from VoucherType Where $Name = 'Credit Note'").Rows(0)(0))
        Dim before = creditNotes()
        Try
            ' Only one Yes is queued here, unlike the tests that write to a sheet.
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        ' Invoices(0) supplies only the header row; the single data row is the
                        ' return.
                        UserSheet(host.Excel, Invoices(0), {New Date(2023, 8, 25), "SR/9", "Alpha Retail", 1000, 0, 90, 90})
                        OnForm(Of T_CAAT.Frm_SalesData)(
                            Sub(sales)
                                ' The second OnForm for the same type is started before
                                ' RB_SalesReturn is checked, so it is already polling when that
                                ' choice takes effect. Its steps map and convert, and choosing
                                ' RB_XML before btn_Edit sends the preview's vouchers to the books
                                ' rather than to a sheet.
                                OnForm(Of T_CAAT.Frm_SalesData)(
                                    Sub(f)
                                        MapAndConvert(f, "Sales - Local")
                                        OnForm(Of T_CAAT.Frm_PreviewSales)(
                                            Sub(p)
                                                p.RB_XML.Checked = True
                                                p.btn_Edit.PerformClick()
                                            End Sub)
                                        f.btn_FormView.PerformClick()
                                        ' Closing the conversion form after Form View returns lets
                                        ' the outer steps go on to check RB_SalesReturn.
                                        f.Close()
                                    End Sub)
                                sales.RB_SalesReturn.Checked = True
                            End Sub)
                        host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                    End Sub)
                ' The result message must report exactly one created voucher.
                Assert.Contains(answers.Texts, Function(t) t.Contains("Created : 1"))
            End Using
            Assert.Equal(before + 1, creditNotes())
        Finally
            ' Runs in Finally, so the reset happens even when an assertion above throws.
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub PreviewCreatesAMissingPartyWithThePaiseOfItsOpeningBalance()
        Try
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        ' The data row's party has an ampersand in its name and is not yet a
                        ' ledger in the books, so the preview has to create it.
                        UserSheet(host.Excel, Invoices(0), {New Date(2023, 6, 5), "RD/1", "R & D Traders", 1000, 0, 90, 90})
                        OnForm(Of T_CAAT.Frm_SalesData)(
                            Sub(f)
                                MapAndConvert(f, "Sales - Local")
                                OnForm(Of T_CAAT.Frm_PreviewSales)(
                                    Sub(p)
                                        ' rb_LoadTallyData is set first. The ledger dialog handler
                                        ' is queued before btn_CreateLedgers, because that button
                                        ' shows the dialog modally.
                                        p.rb_LoadTallyData.Checked = True
                                        OnForm(Of T_CAAT.Frm_AlterLedgersNew)(
                                            Sub(l)
                                                l.txt_LedgerName.Text = "R & D Traders" : l.cb_Parent.SelectedItem = "Sundry Debtors"
                                                ' The opening balance carries paise, .75, on the Dr
                                                ' side; the query below checks the stored value to
                                                ' the last paisa.
                                                l.txt_OPeningBal.Text = "1500.75" : l.cb_DrCr.SelectedItem = "Dr"
                                                l.btn_Ok.PerformClick()
                                            End Sub)
                                        p.btn_CreateLedgers.PerformClick()
                                        ' Closing the preview returns control to the btn_FormView
                                        ' click below.
                                        p.Close()
                                    End Sub)
                                f.btn_FormView.PerformClick()
                                f.Close()
                            End Sub)
                        host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                    End Sub)
            End Using
            ' A debit opening balance is stored negative.
            Assert.Equal(-1500.75D, CDec(Accounting.Query("Select $OpeningBalance from Ledger Where $Name = 'R & D Traders'").Rows(0)(0)))
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub PreviewCreatesAVoucherTypeNamedWithALessThanSign()
        Try
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        UserSheet(host.Excel, Invoices(0), {New Date(2023, 6, 5), "RD/1", "R & D Traders", 1000, 0, 90, 90})
                        OnForm(Of T_CAAT.Frm_SalesData)(
                            Sub(f)
                                MapAndConvert(f, "Sales - Local")
                                OnForm(Of T_CAAT.Frm_PreviewSales)(
                                    Sub(p)
                                        p.rb_LoadTallyData.Checked = True
                                        OnForm(Of T_CAAT.Frm_Input_VoucherTypes)(
                                            Sub(v)
                                                ' The name holds both < and >, and its parent is
                                                ' Sales. The query below looks it up by that exact
                                                ' name.
                                                v.txt_VoucherTypeName.Text = "Sales <B2C>" : v.cb_Parent.SelectedItem = "Sales"
                                                v.Btn_Ok.PerformClick()
                                            End Sub)
                                        ' Shows the voucher type dialog whose handler is queued
                                        ' just above.
                                        p.btn_VchType.PerformClick()
                                        p.Close()
                                    End Sub)
                                f.btn_FormView.PerformClick()
                                f.Close()
                            End Sub)
                        host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                    End Sub)
            End Using
            Assert.Equal("Sales", CStr(Accounting.Query("Select $Parent from VoucherType Where $Name = 'Sales <B2C>'").Rows(0)(0)))
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub SalesConvertDataPaintsItsGrid()
        ' Starts at -1, so a form that never showed fails the assertion with -1 rather than a
        ' plausible 0.
        Dim painted As Integer = -1
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, Invoices)
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(f)
                            MapAndConvert(f, "Sales - Local")
                            ' DrawToBitmap makes the grid paint its whole area, converted rows
                            ' included, into a bitmap that is disposed straight after.
                            Using bmp As New Drawing.Bitmap(f.dgv_SalesData.Width, f.dgv_SalesData.Height)
                                f.dgv_SalesData.DrawToBitmap(bmp, New Drawing.Rectangle(Drawing.Point.Empty, bmp.Size))
                            End Using
                            painted = f.dgv_SalesData.Rows.Count
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
        End Using
        ' Two rows, one for each invoice in the sheet.
        Assert.Equal(2, painted)
    End Sub

    <Fact>
    Public Sub MultipleStatementsTakeNoLeftoverSheetNamesForWorkbooks()
        Dim open As Integer
        ' No answers are queued; the only message expected is the one asserted below.
        Using answers = host.Answering()
            host.Run(
                Sub()
                    open = host.Excel.Workbooks.Count
                    ' Queued before ShowDialog below, since ShowDialog blocks. Choosing workbooks
                    ' with Select All and OK is expected to give the select-one message rather
                    ' than open a workbook.
                    OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                        Sub(f)
                            f.rb_Workbooks.Checked = True
                            f.chk_SelectAll.Checked = True
                            f.btn_ok.PerformClick()
                            f.Close()
                        End Sub)
                    ' The picker is created and shown directly, not through the ribbon.
                    Using f As New T_CAAT.Frm_SelectMultipleBankstatements
                        f.ShowDialog()
                    End Using
                End Sub)
            ' The array holds exactly one text, so no other message may come up.
            Assert.Equal({"T-CAAT: Please select atleast one workbook."}, answers.Texts)
        End Using
        ' The count is taken before and compared after: the picker must leave Excel's set of open
        ' workbooks unchanged.
        host.Run(Sub() Assert.Equal(open, host.Excel.Workbooks.Count))
    End Sub

    <Fact>
    Public Sub MultipleRowsManualConfigurationWithoutACessColumnIsSaved()
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "InvoiceNo", "Type", "Party", "Taxable", "IGST", "CGST", "SGST"},
                              {New Date(2023, 4, 10), "OS/101", "Sales", "Omega Suppliers", 1000, 0, 90, 90})
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(f)
                            ' Multiple transactions, multiple rows and manual entry are all set
                            ' before btn_Next. No cess combo is touched, and the save must still
                            ' succeed without one.
                            f.rb_MultipleTrans.Checked = True : f.rb_MultipleRows.Checked = True : f.rb_ManualEntry.Checked = True
                            f.btn_Next.PerformClick()
                            f.txt_CompanyName.Text = "Omega Rows"
                            f.cb_SelectDate.SelectedItem = "Date" : f.cb_VchNumber.SelectedItem = "InvoiceNo"
                            f.cb_VchType.SelectedItem = "Type" : f.cb_LedgerName.SelectedItem = "Party"
                            f.cb_GSTSalesAmt2.SelectedItem = "Taxable" : f.cb_IGSTAmt2.SelectedItem = "IGST"
                            f.cb_CGSTAmt2.SelectedItem = "CGST" : f.cb_SGSTAmt2.SelectedItem = "SGST"
                            ' The run ends at saving the configuration; no conversion is done.
                            f.btn_saveConfiguration.PerformClick()
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
            ' EndsWith ignores any prefix the message carries.
            Assert.Contains(answers.Texts, Function(t) t.EndsWith("Configuration has been saved."))
        End Using
    End Sub

    <Fact>
    Public Sub BankCashOpensOnTheSheetsDateColumn()
        Dim dateColumn As String = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Narration", "Withdrawal", "Deposit"}, {New Date(2023, 4, 5), "Rent", 500, 0})
                    OnForm(Of T_CAAT.Frm_ConvertRcptAndPymtData)(
                        Sub(f)
                            ' Read as soon as the form shows and before any input, so this checks
                            ' the date column the form picks from the sheet's headers on its own.
                            dateColumn = CStr(f.cb_SelectDate.SelectedItem)
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_BankCash.PerformClick()
                End Sub)
        End Using
        Assert.Equal("Date", dateColumn)
    End Sub

    <Fact>
    Public Sub BankStatementFormatWithDebitAndCreditColumnsConvertsInBankCash()
        Dim opened As String = Nothing
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    OnForm(Of T_CAAT.Frm_TemplateForConvertData)(
                        Sub(f)
                            ' Chooses bank data with separate debit and credit columns and sample
                            ' data. Btn_Open then opens the matching sample workbook.
                            f.rb_Bank.Checked = True : f.rb_DebitCreditCol.Checked = True : f.rb_SampleData.Checked = True
                            f.Btn_Open.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_DataConversion.PerformClick()
                    ' Read after the DataConversion click returns, when the opened sample is the
                    ' active workbook.
                    opened = host.Excel.ActiveWorkbook.Name
                    OnForm(Of T_CAAT.Frm_ConvertRcptAndPymtData)(
                        Sub(f)
                            ' cb_Amt1 takes Deposit and cb_Amt2 takes Withdrawal. The expected
                            ' lines bear out which is which: receipts debit the typed bank ledger
                            ' and payments credit it.
                            f.chk_Bank.Checked = True : f.chk_Receipts.Checked = True : f.chk_Payments.Checked = True
                            f.rb_MultipleCredit.Checked = True
                            f.cb_Amt1.SelectedItem = "Deposit" : f.cb_Amt2.SelectedItem = "Withdrawal"
                            f.cb_BankName.SelectedIndex = 0 : f.txt_BankName.Text = "HDFC Bank"
                            f.Cbo_VchType4Rct.Text = "Receipt" : f.Cbo_VchType4Pymt.Text = "Payment"
                            f.btn_FillData.PerformClick()
                            ' Each grid row becomes "VchType|PartyName|DebitAmt|CreditAmount".
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchType").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_BankCash.PerformClick()
                End Sub)
        End Using
        Assert.Equal("BankStatement_DebitAndCreditAmountColumn.xlsx", opened)
        ' The sample's 25000 receipt debits the bank and credits the party. Its 15000 payment
        ' debits Rent and credits the bank. Each voucher therefore gives two balanced lines.
        Assert.Equal({"Receipt|HDFC Bank|25000|0", "Receipt|Alpha Retail|0|25000", "Payment|Rent|15000|0", "Payment|HDFC Bank|0|15000"}, lines.ToArray())
    End Sub

    <Fact>
    Public Sub RctPymtPicksTheBankNameColumnAsTheBankWhenAPartyNameColumnComesFirst()
        Dim bankColumn As String = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' Party Name comes before Bank Name, so a pick based only on column order
                    ' would choose the wrong column.
                    UserSheet(host.Excel, {"Date", "Ref No", "Party Name", "Bank Name", "Amount"}, {New Date(2023, 4, 5), "R-1", "Alpha Retail", "HDFC Bank", 2500})
                    OnForm(Of T_CAAT.Frm_ConvertRcptAndPymtData)(
                        Sub(f)
                            bankColumn = CStr(f.cb_BankName.SelectedItem)
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ReceiptPayment.PerformClick()
                End Sub)
        End Using
        Assert.Equal("Bank Name", bankColumn)
    End Sub

    <Fact>
    Public Sub RctPymtOfSeveralSheetsTakesNoRowAboveTheHeadersOfASheetWhoseHeadersAreLowerDown()
        Dim header As Object() = {"Date", "Ref No", "Narration", "Withdrawal", "Deposit"}
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, header, {New Date(2023, 4, 5), "R-1", "Rent", 500, 0})
                    Dim wb = host.Excel.ActiveWorkbook
                    ' May is added after the last sheet, with a title on row 1, an opening balance
                    ' on row 2 and the headers on row 3.
                    Dim may = wb.Worksheets.Add(After:=wb.Worksheets(wb.Worksheets.Count))
                    may.Name = "May"
                    may.Cells(1, 1).Value = "HDFC Bank - May"
                    ' 40000 sits in column 5, under Deposit but above May's header row, so it must
                    ' never reach the grid.
                    may.Cells(2, 1).Value = "Opening Balance" : may.Cells(2, 5).Value = 40000
                    For c As Integer = 0 To header.Length - 1
                        may.Cells(3, c + 1).Value = header(c)
                    Next
                    ' May's one real transaction, on row 4 below its headers: R-2, a 2500 deposit.
                    may.Cells(4, 1).Value = New Date(2023, 5, 6) : may.Cells(4, 2).Value = "R-2" : may.Cells(4, 3).Value = "Alpha Retail" : may.Cells(4, 4).Value = 0 : may.Cells(4, 5).Value = 2500
                    Dim jun = wb.Worksheets.Add(After:=wb.Worksheets(wb.Worksheets.Count))
                    jun.Name = "Jun"
                    For c As Integer = 0 To header.Length - 1
                        jun.Cells(1, c + 1).Value = header(c)
                    Next
                    jun.Cells(2, 1).Value = New Date(2023, 6, 7) : jun.Cells(2, 2).Value = "R-3" : jun.Cells(2, 3).Value = "Power" : jun.Cells(2, 4).Value = 300 : jun.Cells(2, 5).Value = 0
                    ' Data is made active and the workbook saved before the form opens, so the
                    ' conversion starts from Data with all three sheets on disk.
                    wb.Worksheets("Data").Activate()
                    wb.Save()
                    OnForm(Of T_CAAT.Frm_ConvertRcptAndPymtData)(
                        Sub(f)
                            OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                                Sub(d)
                                    d.chk_SelectAll.Checked = True
                                    d.btn_ok.PerformClick()
                                End Sub)
                            ' RB_Multiple is reached by name, searching nested containers too.
                            ' Find(...)(0) throws if no control has that name.
                            DirectCast(f.Controls.Find("RB_Multiple", True)(0), RadioButton).Checked = True
                            f.chk_Bank.Checked = True : f.chk_Receipts.Checked = True : f.chk_Payments.Checked = True
                            f.rb_MultipleCredit.Checked = True
                            f.cb_Amt1.SelectedItem = "Deposit" : f.cb_Amt2.SelectedItem = "Withdrawal" : f.cb_CrPartyName.SelectedItem = "Narration"
                            f.cb_BankName.SelectedIndex = 0 : f.txt_BankName.Text = "HDFC Bank"
                            f.Cbo_VchType4Rct.Text = "Receipt" : f.Cbo_VchType4Pymt.Text = "Payment"
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ReceiptPayment.PerformClick()
                End Sub)
        End Using
        ' No line may carry the pre-header 40000.
        Assert.DoesNotContain(lines, Function(l) l.Contains("40000"))
        ' May's R-2 deposit of 2500 debits the bank.
        Assert.Contains("R-2|HDFC Bank|2500|0", lines)
    End Sub

    <Fact>
    Public Sub RctPymtRemovingInvalidRowsDropsTheTotalAndClosingBalanceRows()
        ' Once on the sheet alone, and once as the only sheet ticked for several sheets.
        For Each several In {False, True}
            ' A fresh list on each pass, so the second pass is checked on its own.
            Dim lines As New List(Of String)
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        UserSheet(host.Excel, {"Date", "Ref No", "Narration", "Withdrawal", "Deposit"},
                                  {New Date(2023, 4, 5), "R-1", "Rent", 500, 0}, {New Date(2023, 4, 6), "R-2", "Alpha Retail", 0, 2500}, {New Date(2023, 4, 7), "R-3", "Beta Stores", 0, 1000},
                                  {"Total", Nothing, Nothing, 500, 3500}, {"Closing Balance", Nothing, Nothing, Nothing, 3000})
                        OnForm(Of T_CAAT.Frm_ConvertRcptAndPymtData)(
                            Sub(f)
                                ' Second pass only. On a one-sheet workbook, Select All in the
                                ' sheet picker ticks just Data.
                                If several Then
                                    OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                                        Sub(d)
                                            d.chk_SelectAll.Checked = True
                                            d.btn_ok.PerformClick()
                                        End Sub)
                                    DirectCast(f.Controls.Find("RB_Multiple", True)(0), RadioButton).Checked = True
                                End If
                                f.chk_Bank.Checked = True : f.chk_Receipts.Checked = True : f.chk_Payments.Checked = True
                                f.rb_MultipleCredit.Checked = True
                                f.cb_Amt1.SelectedItem = "Deposit" : f.cb_Amt2.SelectedItem = "Withdrawal" : f.cb_CrPartyName.SelectedItem = "Narration"
                                f.cb_BankName.SelectedIndex = 0 : f.txt_BankName.Text = "HDFC Bank"
                                f.Cbo_VchType4Rct.Text = "Receipt" : f.Cbo_VchType4Pymt.Text = "Payment"
                                f.btn_FillData.PerformClick()
                                For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                    lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                                Next
                                f.Close()
                            End Sub)
                        host.Ribbon.Mnu_TCAAT_ReceiptPayment.PerformClick()
                    End Sub)
            End Using
            ' Three transactions give two lines each, six in all. The Total and Closing Balance
            ' rows, which hold text in the Date column, give none. R-1's 500 withdrawal debits
            ' Rent and credits the bank, while the R-2 and R-3 deposits debit the bank.
            Assert.Equal({"R-1|Rent|500|0", "R-1|HDFC Bank|0|500", "R-2|HDFC Bank|2500|0", "R-2|Alpha Retail|0|2500", "R-3|HDFC Bank|1000|0", "R-3|Beta Stores|0|1000"}, lines.ToArray())
        Next
    End Sub

    <Fact>
    Public Sub SalesReturnsFormatConvertsAsCreditNotes()
        Dim opened As String = Nothing
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    OnForm(Of T_CAAT.Frm_TemplateForConvertData)(
                        Sub(f)
                            ' Chooses sales returns with a single rate column, multiple rows and
                            ' sample data. Btn_Open opens that sample.
                            f.rb_SalesReturns.Checked = True : f.rb_SingleRateCol.Checked = True : f.rb_MultiRows.Checked = True : f.rb_SampleData.Checked = True
                            f.Btn_Open.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_DataConversion.PerformClick()
                    ' Read after the DataConversion click returns, when the sample is the active
                    ' workbook.
                    opened = host.Excel.ActiveWorkbook.Name
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(sales)
                            ' As in SalesReturnImportsAsACreditNote, this second handler for the
                            ' same type is started before RB_SalesReturn is checked.
                            OnForm(Of T_CAAT.Frm_SalesData)(
                                Sub(f)
                                    f.rb_SingleTrans.Checked = True
                                    f.btn_Next.PerformClick()
                                    f.cb_SelectDate.SelectedItem = "Date" : f.cb_VchNumber.SelectedItem = "Credit Note No" : f.cb_LedgerName.SelectedItem = "Party Name"
                                    ' The amount columns are mapped by their headers: "Sales -
                                    ' Local", "Output CGST" and "Output SGST". The assertions
                                    ' below expect those header texts as ledger names on each
                                    ' credit note's debit lines.
                                    f.cb_CrAmt.SelectedItem = "Sales - Local" : f.chk_GSTSalesasHeader.Checked = True
                                    f.cb_CGSTAmt.SelectedItem = "Output CGST" : f.chk_CGSTasHeader.Checked = True
                                    f.cb_SGSTAmt.SelectedItem = "Output SGST" : f.chk_SGSTAsLedger.Checked = True
                                    f.RB_VoucherType.Checked = True
                                    f.btn_FillData.PerformClick()
                                    WriteToCurrentWorkbook(f)
                                    f.Close()
                                End Sub)
                            sales.RB_SalesReturn.Checked = True
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "SalesReturnVch"))
        Assert.Equal("SalesReturns_SingleRateCol.xlsx", opened)
        Assert.All(lines, Sub(l) Assert.Equal("Credit Note", CStr(l("VchType"))))
        ' One credit line per credit note: the party is credited with the whole note.
        Assert.Equal({"CN-11|Alpha Retail|2360", "CN-12|Gamma Mart|1180"},
                     lines.Where(Function(l) Amount(l, "Credit") <> 0).Select(Function(l) l("VchNumber") & "|" & l("LedgerName") & "|" & Amount(l, "Credit")).ToArray())
        ' CN-11's debit lines are, in this order, the sales ledger and the two tax ledgers, named
        ' after their column headers.
        Assert.Equal({"Sales - Local", "Output CGST", "Output SGST"}, lines.Where(Function(l) CStr(l("VchNumber")) = "CN-11" AndAlso Amount(l, "Debit") <> 0).Select(Function(l) CStr(l("LedgerName"))).ToArray())
    End Sub

    <Fact>
    Public Sub SalesAndPurchasesInOneSheetPostsThePurchaseRowAsAPurchase()
        Dim purchases As Object = Nothing
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    OnForm(Of T_CAAT.Frm_TemplateForConvertData)(
                        Sub(f)
                            ' RB_Sales_Purchase picks the sample that mixes sales and purchases.
                            ' It is set again on the conversion form below, together with single
                            ' transactions.
                            f.rb_Sales.Checked = True : f.rb_SingleRateCol.Checked = True : f.RB_Sales_Purchase.Checked = True : f.rb_SampleData.Checked = True
                            f.Btn_Open.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_DataConversion.PerformClick()
                    OnForm(Of T_CAAT.Frm_SalesData)(
                        Sub(f)
                            f.RB_Sales_Purchase.Checked = True : f.rb_SingleTrans.Checked = True
                            f.btn_Next.PerformClick()
                            f.cb_SelectDate.SelectedItem = "Date" : f.cb_VchNumber.SelectedItem = "Invoice No" : f.cb_LedgerName.SelectedItem = "Party Name"
                            ' The voucher type comes from the sheet's Vch Type column rather than
                            ' one fixed type, so each row can be a sale or a purchase.
                            f.RB_VoucherType_Column.Checked = True : f.cb_VchType.SelectedItem = "Vch Type"
                            f.cb_CrAmt.SelectedItem = "Taxable Value" : f.chk_GSTSalesOPtion.Checked = True : f.cb_GSTSales.SelectedItem = "Ledger Name"
                            f.cb_CGSTAmt.SelectedItem = "CGST" : f.chk_CGSTOption.Checked = True : f.cb_CGSTLedger.SelectedItem = "CGST Ledger"
                            f.cb_SGSTAmt.SelectedItem = "SGST" : f.chk_SGSTOption.Checked = True : f.cb_SGSTLedger.SelectedItem = "SGST Ledger"
                            f.btn_FillData.PerformClick()
                            ' Single throws if "No. of Purchases" is missing or listed twice, so
                            ' the statistic must appear exactly once.
                            purchases = f.dgv_Statistics.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Col1").Value) = "No. of Purchases").Cells("Col2").Value
                            WriteToCurrentWorkbook(f)
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "Sales&PurchaseVchr"))
        Assert.Equal(1, CInt(purchases))
        ' Sale S-106 debits the party with 10000 + 900 + 900 = 11800 and credits sales and taxes.
        ' Purchase P-106 credits the supplier with 8000 + 720 + 720 = 9440 and debits purchase and
        ' input taxes. The sides turn round with the row's voucher type.
        Assert.Equal({"S-106|Alpha Retail|11800|0", "S-106|Sales - Local|0|10000", "S-106|Output CGST|0|900", "S-106|Output SGST|0|900",
                      "P-106|Omega Suppliers|0|9440", "P-106|Purchase - Local|8000|0", "P-106|Input CGST|720|0", "P-106|Input SGST|720|0"},
                     lines.Select(Function(l) l("VchNumber") & "|" & l("LedgerName") & "|" & Amount(l, "Debit") & "|" & Amount(l, "Credit")).ToArray())
    End Sub

    <Fact>
    Public Sub MapVouchersWritesTheMappedVoucherLines()
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' Two lines of one journal voucher, already split into Debit and Credit
                    ' columns.
                    UserSheet(host.Excel, {"Date", "VchNo", "VchType", "Ledger", "Debit", "Credit"},
                              {New Date(2023, 4, 5), "1", "Journal", "Rent", 500, 0}, {New Date(2023, 4, 5), "1", "Journal", "Cash", 0, 500})
                    OnForm(Of T_CAAT.Frm_MappingUserSheet)(
                        Sub(f)
                            f.cb_SelectDate.SelectedItem = "Date" : f.cb_VchType.SelectedItem = "VchType" : f.cb_VchNumber.SelectedItem = "VchNo"
                            f.cb_LedgerName.SelectedItem = "Ledger" : f.cb_Debit.SelectedItem = "Debit" : f.cb_Credit.SelectedItem = "Credit"
                            f.Btn_Ok.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_MapVouchers.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "MappedVouchers"))
        ' Lines keep sheet order; the second line, Cash, carries the 500 credit.
        Assert.Equal({"Rent", "Cash"}, lines.Select(Function(l) CStr(l("LedgerName"))).ToArray())
        Assert.Equal(500D, Amount(lines(1), "Credit"))
    End Sub

    <Fact>
    Public Sub MapVouchersReadsAOneColumnAmountByItsDrCrColumn()
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' One Amount column with a Dr/Cr column beside it. rb_OneColDrCr and rb_DRCR
                    ' choose that reading instead of two amount columns.
                    UserSheet(host.Excel, {"Date", "VchNo", "VchType", "Ledger", "Amount", "Dr/Cr"},
                              {New Date(2023, 4, 5), "1", "Journal", "Rent", 500, "Dr"}, {New Date(2023, 4, 5), "1", "Journal", "Cash", 500, "Cr"})
                    OnForm(Of T_CAAT.Frm_MappingUserSheet)(
                        Sub(f)
                            f.cb_SelectDate.SelectedItem = "Date" : f.cb_VchType.SelectedItem = "VchType" : f.cb_VchNumber.SelectedItem = "VchNo"
                            f.cb_LedgerName.SelectedItem = "Ledger" : f.rb_OneColDrCr.Checked = True : f.rb_DRCR.Checked = True
                            f.Btn_Ok.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_MapVouchers.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "MappedVouchers"))
        ' The "Dr" row's 500 lands in Debit and the "Cr" row's 500 lands in Credit.
        Assert.Equal(500D, Amount(lines(0), "Debit"))
        Assert.Equal(500D, Amount(lines(1), "Credit"))
    End Sub

    <Fact>
    Public Sub MapVouchersOffersAColumnAgainWhenItsPickMoves()
        Dim offered As Boolean
        host.Run(
            Sub()
                UserSheet(host.Excel, {"Date", "VchNo", "VchType", "Ledger", "Debit", "Credit"}, {New Date(2023, 4, 5), "1", "Journal", "Rent", 500, 0})
                OnForm(Of T_CAAT.Frm_MappingUserSheet)(
                    Sub(f)
                        ' cb_Qty first takes Debit and then moves to Credit. Only then is
                        ' cb_Debit's list read.
                        f.cb_Qty.SelectedItem = "Debit" : f.cb_Qty.SelectedItem = "Credit"
                        ' True when Debit is listed in cb_Debit again after cb_Qty's pick has
                        ' moved off it.
                        offered = f.cb_Debit.Items.Contains("Debit")
                        f.Close()
                    End Sub)
                host.Ribbon.Mnu_TCAAT_MapVouchers.PerformClick()
            End Sub)
        Assert.True(offered)
    End Sub

    <Fact>
    Public Sub DebitCreditSingleRowTakesItsHeaderRowFromTheInputBox()
        Dim address As String = Nothing
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Party", "Debit", "Credit"}, {New Date(2023, 4, 5), "Rent", 500, 0})
                    ' The first handler only chooses the single-row option. The second waits for
                    ' the single-row form that is expected to follow.
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(Sub(f) f.Rb_ServiceJV_SingleRow.Checked = True)
                    OnForm(Of T_CAAT.Frm_ServiceConvertData_SingleRow)(
                        Sub(f)
                            OnForm(Of Form)(
                                Sub(box)
                                    ' The range input box is a plain Form matched by its title.
                                    ' Its only TextBox gets an absolute address, and AcceptButton
                                    ' submits it as Enter would; Single throws if the box holds
                                    ' more than one TextBox.
                                    box.Controls.OfType(Of TextBox)().Single().Text = "$A$1:$D$1"
                                    box.AcceptButton.PerformClick()
                                End Sub, "SPECIFY RANGE")
                            ' Focus moves to txt_CellAddress before its text is read, as a user's
                            ' click into the field would.
                            f.txt_CellAddress.Focus()
                            address = f.txt_CellAddress.Text
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' "$A$1:$D$1" must come back without its dollar signs, as "A1:D1".
        Assert.Equal("A1:D1", address)
    End Sub

    <Fact>
    Public Sub DebitCreditSingleRowConversionLeavesExcelAlertsOn()
        Dim alerts As Boolean
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Party", "Debit", "Credit"}, {New Date(2023, 4, 5), "Rent", 500, 0})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(Sub(f) f.Rb_ServiceJV_SingleRow.Checked = True)
                    OnForm(Of T_CAAT.Frm_ServiceConvertData_SingleRow)(
                        Sub(f)
                            OnForm(Of Form)(
                                Sub(box)
                                    box.Controls.OfType(Of TextBox)().Single().Text = "$A$1:$D$1"
                                    box.AcceptButton.PerformClick()
                                End Sub, "SPECIFY RANGE")
                            f.txt_CellAddress.Focus()
                            f.txt_BankName.Text = "Cash" : f.rb_TwoColDrCr.Checked = True
                            f.btn_FillData.PerformClick()
                            ' Read right after btn_FillData while the form is still open, so an
                            ' alert setting left off by the conversion shows up here.
                            alerts = host.Excel.DisplayAlerts
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' DisplayAlerts must be True again once the conversion finishes.
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub ServicesSaysTheSheetNameWasNotCleanedWhenTheCleanNameIsTaken()
        Dim texts As List(Of String)
        ' Four answers are handed over in this order: Yes, Yes, OK, No.
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes, DialogResult.OK, DialogResult.No)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Party", "Debit", "Credit"}, {New Date(2023, 4, 5), "Rent", 500, 0})
                    Dim wb = host.Excel.ActiveWorkbook
                    wb.Worksheets.Add(After:=wb.Worksheets(wb.Worksheets.Count)).Name = "Data1"
                    wb.Worksheets("Data").Activate()
                    ' Data is renamed "Data-1". Removing "-" would give "Data1", which the sheet
                    ' added just above already holds.
                    wb.ActiveSheet.Name = "Data-1"
                    wb.Save()
                    ' The form is closed as soon as it shows; the messages under test come from
                    ' opening on that sheet name.
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(Sub(f) f.Close())
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
            texts = answers.Texts.ToList()
        End Using
        ' The messages must say the character could not be removed and must not say it was
        ' removed.
        Assert.Contains(texts, Function(t) t.Contains("could not be removed"))
        Assert.DoesNotContain(texts, Function(t) t.Contains("Special character removed"))
    End Sub

    ''' <summary>
    ''' Date, voucher number, the debit party with Invoice Value, and the credit Sales Ledger with
    ''' Taxable Value. MapJournal selects these exact strings.
    ''' </summary>
    Private Shared ReadOnly JvHeader As Object() = {"Date", "Vch No", "Party Name", "Invoice Value", "Sales Ledger", "Taxable Value"}

    ''' <summary>A user's JV sheet "Data" and, after it, sheets of these names whose rows start at the given row.</summary>
    Private Sub JvWorkbook(ParamArray sheets As Tuple(Of String, Integer, Object()())())
        ' Data always holds one voucher, JV-1, so every multiple-sheet test expects JV-1 first.
        UserSheet(host.Excel, JvHeader, {New Date(2023, 5, 9), "JV-1", "Alpha Retail", 1180, "Sales - Local", 1000})
        Dim wb = host.Excel.ActiveWorkbook
        For Each s In sheets
            Dim ws = wb.Worksheets.Add(After:=wb.Worksheets(wb.Worksheets.Count))
            ws.Name = s.Item1
            ' Item2 is the 1-based row of the first of Item3's rows. A start of 3 leaves rows 1
            ' and 2 empty and puts the header on row 3.
            For r As Integer = 0 To s.Item3.Length - 1
                For c As Integer = 0 To s.Item3(r).Length - 1
                    ws.Cells(s.Item2 + r, c + 1).Value = s.Item3(r)(c)
                Next
            Next
        Next
        ' Worksheets.Add makes each new sheet active, so Data is activated last to be the sheet
        ' the conversion opens on.
        wb.Worksheets("Data").Activate()
    End Sub

    ''' <summary>Converts every sheet of the workbook together (Multiple, all ticked) from the Data sheet, as a user does; gives the grid's voucher numbers.</summary>
    Private Function VouchersOfAllSheets() As String()
        ' Gathers the VchNumber of every grid line.
        Dim vouchers As New List(Of String)
        host.Run(
            Sub()
                OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                    Sub(f)
                        MapJournal(f)
                        ' Queued inside the conversion form's steps before RB_Multiple is checked,
                        ' since that choice is expected to show the sheet picker. Select All ticks
                        ' every sheet, including sheets without headers.
                        OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                            Sub(d)
                                d.chk_SelectAll.Checked = True
                                d.btn_ok.PerformClick()
                            End Sub)
                        ' Reached by name through the control tree, as in the receipts tests.
                        DirectCast(f.Controls.Find("RB_Multiple", True)(0), RadioButton).Checked = True
                        f.btn_FillData.PerformClick()
                        For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                            vouchers.Add(CStr(r.Cells("VchNumber").Value))
                        Next
                        f.Close()
                    End Sub)
                host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
            End Sub)
        ' Each voucher gives several grid lines, so Distinct collapses them to one number per
        ' voucher.
        Return vouchers.Distinct().ToArray()
    End Function

    <Fact>
    Public Sub ServicesJvOfSeveralSheetsGoesOnPastASheetWithoutTheHeaders()
        Using answers = host.Answering()
            ' Notes holds no JV headers at all, while Feb has them on row 1.
            host.Run(Sub() JvWorkbook(Tuple.Create("Notes", 1, {New Object() {"Checked by"}, New Object() {"Audit team"}}),
                                      Tuple.Create("Feb", 1, {JvHeader, New Object() {New Date(2023, 2, 3), "JV-2", "Gamma Mart", 590, "Sales - Local", 500}})))
            ' Notes must be passed over without ending the run, so Feb's JV-2 still follows JV-1.
            Assert.Equal({"JV-1", "JV-2"}, VouchersOfAllSheets())
        End Using
    End Sub

    <Fact>
    Public Sub ServicesJvOfSeveralSheetsTakesTheRowsOfASheetWhoseHeadersAreLowerDown()
        Using answers = host.Answering()
            ' Feb's headers are on row 3 and Mar's on row 1, so the last sheet ticked, Mar, has
            ' row 1 filled.
            host.Run(Sub() JvWorkbook(Tuple.Create("Feb", 3, {JvHeader, New Object() {New Date(2023, 2, 3), "JV-2", "Gamma Mart", 590, "Sales - Local", 500}}),
                                      Tuple.Create("Mar", 1, {JvHeader, New Object() {New Date(2023, 3, 3), "JV-3", "Beta Stores", 236, "Sales - Local", 200}})))
            ' Feb's rows below its row-3 header must be taken, giving all three vouchers.
            Assert.Equal({"JV-1", "JV-2", "JV-3"}, VouchersOfAllSheets())
        End Using
    End Sub

    ''' <summary>The sheet ticked last, whose headers are lower down, leaves row 1 empty; the stop that follows is told, not only "No data available".</summary>
    <Fact>
    Public Sub ConversionOfSeveralSheetsSaysWhyItStoppedWhenTheLastSheetsRowOneIsEmpty()
        ' Only Feb follows Data, with headers on row 3, so it is both the last sheet and the one
        ' with an empty row 1.
        Using answers = host.Answering()
            host.Run(Sub() JvWorkbook(Tuple.Create("Feb", 3, {JvHeader, New Object() {New Date(2023, 2, 3), "JV-2", "Gamma Mart", 590, "Sales - Local", 500}})))
            VouchersOfAllSheets()
            ' The index error text must reach the user.
            Assert.Contains(answers.Texts, Function(t) t.StartsWith("T-CAAT: Index was out of range"))
        End Using
        ' The same case for receipts and payments: a last sheet with only headers, on row 3.
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    Dim header As Object() = {"Date", "Ref No", "Narration", "Withdrawal", "Deposit"}
                    UserSheet(host.Excel, header, {New Date(2023, 4, 5), "R-1", "Rent", 500, 0})
                    ' Added directly after Data, so in this two-sheet workbook it is the last
                    ' sheet ticked.
                    Dim feb = host.Excel.ActiveWorkbook.Worksheets.Add(After:=host.Excel.ActiveWorkbook.Worksheets("Data"))
                    feb.Name = "Feb"
                    For c As Integer = 0 To header.Length - 1
                        feb.Cells(3, c + 1).Value = header(c)
                    Next
                    host.Excel.ActiveWorkbook.Worksheets("Data").Activate()
                    OnForm(Of T_CAAT.Frm_ConvertRcptAndPymtData)(
                        Sub(f)
                            OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                                Sub(d)
                                    d.chk_SelectAll.Checked = True
                                    d.btn_ok.PerformClick()
                                End Sub)
                            DirectCast(f.Controls.Find("RB_Multiple", True)(0), RadioButton).Checked = True
                            f.chk_Bank.Checked = True : f.chk_Receipts.Checked = True : f.chk_Payments.Checked = True
                            f.rb_MultipleCredit.Checked = True
                            f.cb_Amt1.SelectedItem = "Deposit" : f.cb_Amt2.SelectedItem = "Withdrawal" : f.cb_CrPartyName.SelectedItem = "Narration"
                            f.cb_BankName.SelectedIndex = 0 : f.txt_BankName.Text = "HDFC Bank"
                            f.Cbo_VchType4Rct.Text = "Receipt" : f.Cbo_VchType4Pymt.Text = "Payment"
                            f.btn_FillData.PerformClick()
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ReceiptPayment.PerformClick()
                End Sub)
            ' The receipts form must report the same index error text.
            Assert.Contains(answers.Texts, Function(t) t.StartsWith("T-CAAT: Index was out of range"))
        End Using
    End Sub

    <Fact>
    Public Sub ServicesJvRemovingInvalidRowsDropsAGrandTotalRowAndKeepsARowWithOnlyADebitAmount()
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' JV-2 has an empty Taxable Value, and the last row holds "Grand total" in the
                    ' Date column.
                    UserSheet(host.Excel, JvHeader, {New Date(2023, 5, 9), "JV-1", "Alpha Retail", 1180, "Sales - Local", 1000},
                              {New Date(2023, 5, 10), "JV-2", "Gamma Mart", 590, "Sales - Local", Nothing}, {"Grand total", Nothing, Nothing, 1770, Nothing, 1000})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                        Sub(f)
                            MapJournal(f)
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' The Grand total row gives no lines. JV-2, with only its debit amount, still converts:
        ' its sales line is credited with the Invoice Value 590 in place of the empty Taxable
        ' Value.
        Assert.Equal({"JV-1|Alpha Retail|1180|0", "JV-1|Sales - Local|0|1000", "JV-2|Gamma Mart|590|0", "JV-2|Sales - Local|0|590"}, lines.ToArray())
    End Sub

    <Fact>
    Public Sub DebitCreditSingleRowPostsEachRowWithItsOwnDetails()
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    ' Each row carries its own voucher number, both parties and amounts, and an
                    ' invoice reference in the last column.
                    UserSheet(host.Excel, {"Date", "Vch No", "Dr Party", "Dr. Amt", "Cr Party", "Cr Amt", "Inv"},
                              {New Date(2023, 4, 5), "J1", "Rent", 500, "Cash", 0, "I-1"}, {New Date(2023, 4, 9), "J2", "Rent", 0, "Cash", 300, "I-2"})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(Sub(f) f.Rb_ServiceJV_SingleRow.Checked = True)
                    OnForm(Of T_CAAT.Frm_ServiceConvertData_SingleRow)(
                        Sub(f)
                            OnForm(Of Form)(
                                Sub(box)
                                    ' "$A$1:$G$1" spans all seven header columns.
                                    box.Controls.OfType(Of TextBox)().Single().Text = "$A$1:$G$1"
                                    box.AcceptButton.PerformClick()
                                End Sub, "SPECIFY RANGE")
                            f.txt_CellAddress.Focus()
                            ' cb_DebAmt/cb_CreAmt and cb_DrAmt/cb_CrAmt are both mapped to the
                            ' same two amount columns.
                            f.txt_BankName.Text = "Cash" : f.rb_TwoColDrCr.Checked = True : f.cb_VchNumber.SelectedItem = "Vch No"
                            f.cb_DebAmt.SelectedItem = "Dr. Amt" : f.cb_CreAmt.SelectedItem = "Cr Amt" : f.cb_SalesRefNo.SelectedItem = "Inv"
                            f.cb_DrPartyName.SelectedItem = "Dr Party" : f.cb_DrAmt.SelectedItem = "Dr. Amt"
                            f.cb_CrPartyName.SelectedItem = "Cr Party" : f.cb_CrAmt.SelectedItem = "Cr Amt"
                            f.btn_FillData.PerformClick()
                            ' This form's result grid uses its own column names, VchrNo, CreditAmt
                            ' and InvoiceNo, unlike dgv_SalesData.
                            For Each r As DataGridViewRow In f.dgv_BankStatementTemplateStructure.Rows
                                lines.Add(String.Join("|", r.Cells("VchrNo").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmt").Value, r.Cells("InvoiceNo").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' J1 (Dr Amt 500) debits Rent and credits Cash. J2 (Dr Amt 0, Cr Amt 300) turns round to
        ' debit Cash 300 and credit Rent. Each row's invoice reference goes only on its credit
        ' line, and the unused side is blank.
        Assert.Equal({"J1|Rent|500||", "J1|Cash||500|I-1", "J2|Cash|300||", "J2|Rent||300|I-2"}, lines.ToArray())
    End Sub

    <Fact>
    Public Sub DebitCreditSingleRowPreviewKeepsItsLedgersWhenItConnectsToTheBooks()
        Dim lines As New List(Of String)
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' The preview is built directly and its rows added by hand, rather than
                    ' reached through a conversion.
                    Using p As New T_CAAT.Frm_ServiceJvSinglerow_Preview
                        ' Called before the rows are added, because the rows fill the SlNo,
                        ' VchType and Led_Name cells.
                        p.LedgerColforExcel()
                        For Each ledger In {"Rent", "Cash"}
                            Dim r = p.dgv_PreviewData.Rows(p.dgv_PreviewData.Rows.Add())
                            r.Cells("SlNo").Value = "1" : r.Cells("VchType").Value = "Payment" : r.Cells("Led_Name").Value = ledger
                        Next
                        ' Queued before ShowDialog below. rb_LoadTallyData is checked inside the
                        ' shown preview, and the rows are read back afterwards.
                        OnForm(Of T_CAAT.Frm_ServiceJvSinglerow_Preview)(
                            Sub(f)
                                f.rb_LoadTallyData.Checked = True
                                For Each r As DataGridViewRow In f.dgv_PreviewData.Rows
                                    lines.Add(r.Cells("VchType").Value & "|" & r.Cells("Led_Name").Value)
                                Next
                                f.Close()
                            End Sub)
                        p.ShowDialog()
                    End Using
                End Sub)
            ' No "not available" message may come up for the two ledgers.
            Assert.DoesNotContain(answers.Texts, Function(t) t.Contains("not available"))
        End Using
        ' Both rows must survive with their voucher type and ledger, in their order.
        Assert.Equal({"Payment|Rent", "Payment|Cash"}, lines.ToArray())
    End Sub

    <Fact>
    Public Sub ServicesVoucherViewConnectedToTheBooksKeepsTheRowsCostCentre()
        Dim saved As String = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' A detached grid with only the five columns used here. AllowUserToAddRows is
                    ' off, so Rows holds just the two voucher lines.
                    Dim grid As New DataGridView With {.AllowUserToAddRows = False}
                    For Each c In {"Led_Name", "VchType", "VchNumber", "CostCategory", "CostCentre"}
                        grid.Columns.Add(c, c)
                    Next
                    grid.Rows.Add("Rent", "Journal", "J1", "Primary Cost Category", "Head Office")
                    grid.Rows.Add("Cash", "Journal", "J1", "", "")
                    ' Connected to the books, cost centres available, this grid as the data
                    ' source, and index 0 to start from.
                    Using v As New T_CAAT.Frm_ServicesVchFormView With {.TallyDataConn = True, .CCAvailable = True, .dgv_SalesVchData = grid, .Indx = 0}
                        OnForm(Of T_CAAT.Frm_ServicesVchFormView)(
                            Sub(f)
                                ' Save and Next writes the form's values back before moving on.
                                f.btn_saveAndNext.PerformClick()
                                f.Close()
                            End Sub)
                        v.ShowDialog()
                    End Using
                    ' Read after the dialog has closed, from row 0 of the grid the form was given.
                    saved = grid.Rows(0).Cells("CostCategory").Value & "|" & grid.Rows(0).Cells("CostCentre").Value
                End Sub)
        End Using
        ' Row 0's cost category and cost centre must survive the save unchanged.
        Assert.Equal("Primary Cost Category|Head Office", saved)
    End Sub

    <Fact>
    Public Sub ServicesJvWithAdditionalCreditLedgersBalances()
        Dim lines As New List(Of String)
        Dim debits As String = Nothing, credits As String = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    OnForm(Of T_CAAT.Frm_TemplateForConvertData)(
                        Sub(f)
                            ' Chooses services, JV with additional ledgers, and sample data.
                            f.rb_Services.Checked = True : f.RB_JVwithAddLedger.Checked = True : f.rb_SampleData.Checked = True
                            f.Btn_Open.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_DataConversion.PerformClick()
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                        Sub(f)
                            MapJournal(f)
                            ' Queued before Chk_AdditionalLedgers_Cr is checked. The CGST and SGST
                            ' columns map to credit ledgers of the same names.
                            OnForm(Of T_CAAT.Frm_ServiceJrnl_AdditionalLedgers_Cr)(
                                Sub(d)
                                    d.cb_CGSTAmt_AdLeg.SelectedItem = "Output CGST" : d.txt_CGSTLedger.Text = "Output CGST"
                                    d.cb_SGSTAmt_AdLeg.SelectedItem = "Output SGST" : d.txt_SGSTLedger.Text = "Output SGST"
                                    d.Btn_OK.PerformClick()
                                End Sub)
                            f.Chk_AdditionalLedgers_Cr.Checked = True
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            ' Statistics rows 4 and 6 are read by position; the test needs only
                            ' their Col2 values to be equal.
                            debits = CStr(f.dgv_Statistics.Rows(4).Cells("Col2").Value) : credits = CStr(f.dgv_Statistics.Rows(6).Cells("Col2").Value)
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' JV-3 debits the party with 10000 + 900 + 900 = 11800, and JV-4 with 5000 + 450 + 450 =
        ' 5900. Each voucher credits sales and both taxes.
        Assert.Equal({"JV-3|Alpha Retail|11800|0", "JV-3|Sales - Local|0|10000", "JV-3|Output CGST|0|900", "JV-3|Output SGST|0|900",
                      "JV-4|Gamma Mart|5900|0", "JV-4|Sales - Local|0|5000", "JV-4|Output CGST|0|450", "JV-4|Output SGST|0|450"}, lines.ToArray())
        Assert.Equal(debits, credits)
    End Sub

    <Theory, InlineData("Dr", "JV-3|TDS Payable|200|0"), InlineData("Cr", "JV-3|TDS Payable|0|200")>
    Public Sub ServicesJvLedgersPickedFromTheBooksLedgersGiveTheirLinesOnTheDialogsSide(side As String, expected As String)
        Dim offered As New List(Of String), lines As New List(Of String)
        ' One Action(Of Form) serves both the Dr and the Cr dialog, which share control names but
        ' not a type, so controls are found by name. Action's contravariance lets it be passed
        ' where OnForm expects Action(Of T).
        Dim pick As Action(Of Form) =
            Sub(d)
                Dim ledger = DirectCast(d.Controls.Find("Cbo_LedgerName1", True)(0), ComboBox)
                ' Records every ledger the combo offers before picking, for the assertion that TDS
                ' Payable was listed.
                offered.AddRange(ledger.Items.Cast(Of Object)().Select(Function(i) CStr(i)))
                DirectCast(d.Controls.Find("Cbo_LedgerNameAmt1", True)(0), ComboBox).SelectedItem = "TDS" : ledger.SelectedItem = "TDS Payable"
                DirectCast(d.Controls.Find("Btn_OK", True)(0), Button).PerformClick()
                ' Closed only if OK left it open.
                If d.Visible Then d.Close()
            End Sub
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Vch No", "Party Name", "Invoice Value", "Sales Ledger", "Taxable Value", "TDS"},
                              {New Date(2023, 5, 9), "JV-3", "Alpha Retail", 9800, "Sales - Local", 10000, 200})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                        Sub(f)
                            ' Checked before the mapping and the dialogs, so the dialogs list the
                            ' books' ledgers.
                            f.chk_LoadTallyData.Checked = True
                            MapJournal(f)
                            If side = "Dr" Then
                                ' The dialog handler is queued before the Dr or Cr check box that
                                ' is expected to show it.
                                OnForm(Of T_CAAT.Frm_ServiceJrnl_AdditionalLedgers_Dr)(pick) : f.Chk_AdditionalLedgers_Dr.Checked = True
                            Else
                                OnForm(Of T_CAAT.Frm_ServiceJrnl_AdditionalLedgers_Cr)(pick) : f.Chk_AdditionalLedgers_Cr.Checked = True
                            End If
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' The books' ledger must be among the offered names.
        Assert.Contains("TDS Payable", offered)
        ' The Dr dialog debits TDS Payable with 200 and the Cr dialog credits it, as the
        ' InlineData pairs state.
        Assert.Contains(expected, lines)
    End Sub

    <Fact>
    Public Sub ServicesJvCreditLedgerNamedByItsAmountHeaderIsPosted()
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Vch No", "Party Name", "Invoice Value", "Sales Ledger", "Taxable Value", "TDS"},
                              {New Date(2023, 5, 9), "JV-3", "Alpha Retail", 9800, "Sales - Local", 10000, 200})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                        Sub(f)
                            MapJournal(f)
                            OnForm(Of T_CAAT.Frm_ServiceJrnl_AdditionalLedgers_Cr)(
                                Sub(d)
                                    ' Chk_LedgerNameAmt1 is checked and no ledger name is typed,
                                    ' so the line is posted under the amount column's header,
                                    ' "TDS".
                                    d.Cbo_LedgerNameAmt1.SelectedItem = "TDS" : d.Chk_LedgerNameAmt1.Checked = True
                                    d.Btn_OK.PerformClick()
                                    If d.Visible Then d.Close()
                                End Sub)
                            f.Chk_AdditionalLedgers_Cr.Checked = True
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' TDS is credited with 200 on JV-3.
        Assert.Contains("JV-3|TDS|0|200", lines)
    End Sub

    <Fact>
    Public Sub ServicesJvCessColumnIsPostedOnceWithAdditionalDebitLedgers()
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Vch No", "Party Name", "Invoice Value", "Sales Ledger", "Taxable Value", "Cess Amount"},
                              {New Date(2023, 5, 9), "JV-3", "Alpha Retail", 10100, "Sales - Local", 10000, 100})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                        Sub(f)
                            MapJournal(f)
                            OnForm(Of T_CAAT.Frm_ServiceJrnl_AdditionalLedgers_Dr)(
                                Sub(d)
                                    ' Only the cess ledger name is typed; no amount column is
                                    ' picked in the dialog.
                                    d.txt_CessLedger.Text = "Cess Payable"
                                    d.Btn_OK.PerformClick()
                                    If d.Visible Then d.Close()
                                End Sub)
                            f.Chk_AdditionalLedgers_Dr.Checked = True
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' Exactly three lines. The cess 100 is posted once, as its own debit line, and the party
        ' carries the full 10100 Invoice Value.
        Assert.Equal({"JV-3|Alpha Retail|10100|0", "JV-3|Sales - Local|0|10000", "JV-3|Cess Payable|100|0"}, lines.ToArray())
    End Sub

    <Fact>
    Public Sub ServicesJvFormViewKeepsTheCostCentreCreditOfEachDebitLineAfterTheCredit()
        ' converted is read from the conversion grid and lines from the preview; the two must
        ' match line for line.
        Dim converted As New List(Of String), lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", "Vch No", "Party Name", "Invoice Value", "Sales Ledger", "Taxable Value", "Discount", "TDS", "Cost Category", "Cost Centre", "CC Debit", "CC Credit"},
                              {New Date(2023, 5, 9), "JV-3", "Alpha Retail", 9700, "Sales - Local", 10000, 100, 200, "Primary Cost Category", "Head Office", 0, 10000})
                    OnForm(Of T_CAAT.Frm_ServicesConvertData)(
                        Sub(f)
                            MapJournal(f)
                            OnForm(Of T_CAAT.Frm_ServiceJrnl_AdditionalLedgers_Dr)(
                                Sub(d)
                                    d.cb_discountAmt_AdLeg.SelectedItem = "Discount" : d.txt_DiscountLedger.Text = "Discount Allowed"
                                    d.Cbo_LedgerNameAmt1.SelectedItem = "TDS" : d.Chk_LedgerNameAmt1.Checked = True
                                    d.Btn_OK.PerformClick()
                                    If d.Visible Then d.Close()
                                End Sub)
                            f.Chk_AdditionalLedgers_Dr.Checked = True
                            ' Button1 is clicked, then cost centres are selected with Party Name
                            ' as the cost-centre ledger column, all before btn_FillData.
                            f.Button1.PerformClick() : f.chk_SelectCostCentres.Checked = True : f.Cbo_CC_LedgerName.SelectedItem = "Party Name"
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                converted.Add(r.Cells("PartyName").Value & "|" & r.Cells("CCCredit").Value)
                            Next
                            ' Checked after converting and before Form View, so it affects only
                            ' the preview step.
                            f.Chk_Services_TotalMultipleTransInSigleRow.Checked = True
                            ' Queued before btn_FormView, whose click shows the preview modally.
                            OnForm(Of T_CAAT.Frm_PreviewServices)(
                                Sub(p)
                                    For Each r As DataGridViewRow In p.dgv_PreviewData.Rows
                                        lines.Add(r.Cells("Led_Name").Value & "|" & r.Cells("CCCredit").Value)
                                    Next
                                    p.Close()
                                End Sub)
                            f.btn_FormView.PerformClick()
                            ' btn_FormView may already have disposed the form, and calling Close
                            ' on a disposed form would throw.
                            If Not f.IsDisposed Then f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                End Sub)
        End Using
        ' Four lines: the party, sales, Discount Allowed and TDS. Each keeps its CCCredit through
        ' the preview.
        Assert.Equal(4, lines.Count)
        Assert.Equal(converted, lines)
    End Sub

    <Fact>
    Public Sub ServicesJvOpensOnASheetWithAColumnWithoutHeading()
        Dim opened As Boolean
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Date", Nothing, "Vch No", "Party Name", "Invoice Value"},
                              {New Date(2023, 5, 9), "urgent", "JV-3", "Alpha Retail", 1180})
                    ' A timer written out here instead of OnForm, so the flag is set the moment
                    ' the form shows. If the form never shows, opened stays False.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_ServicesConvertData)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            opened = True
                            f.Close()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_ServicesJVs.PerformClick()
                    ' Disposed after the ribbon click returns, which also ends the polling when
                    ' the form never showed.
                    driver.Dispose()
                End Sub)
            ' Column B has no heading, and an empty header must not be reported as a duplicate.
            Assert.DoesNotContain(answers.Texts, Function(t) t.Contains("Duplicates"))
        End Using
        Assert.True(opened)
    End Sub

    <Fact>
    Public Sub SalesDuplicateColumnPastAZIsListedByItsColumnLetters()
        ' Fifty-three headers, Col1 to Col53. The last is then renamed Col1, so only columns 1 and
        ' 53 share a name.
        Dim header = Enumerable.Range(1, 53).Select(Function(c) CObj("Col" & c)).ToArray()
        header(52) = "Col1"
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' One data row holding the numbers 1 to 53, so every column has a value under
                    ' its header.
                    UserSheet(host.Excel, header, Enumerable.Range(1, 53).Select(Function(c) CObj(c)).ToArray())
                    host.Ribbon.Mnu_TCAAT_SalesReturns.PerformClick()
                End Sub)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, "DuplicateColumns_InSales"))
        ' Column 53 is BA: A–Z are columns 1–26 and AA–AZ are 27–52, so 53 is BA. Only the repeat
        ' is listed, by its letters.
        Assert.Equal("BA", CStr(lines.Single()("ColumnRange")))
    End Sub

    <Fact>
    Public Sub SalariesStatisticsCountEveryLineOfALedger()
        Dim stats As String = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' Two employees on the same date, each with Basic, HRA, PF and Net Pay.
                    UserSheet(host.Excel, {"Date", "Employee", "Basic", "HRA", "PF", "Net Pay"},
                              {New Date(2023, 4, 30), "Asha", 20000, 5000, 1800, 23200}, {New Date(2023, 4, 30), "Ravi", 15000, 4000, 1500, 17500})
                    OnForm(Of T_CAAT.Frm_ConvertSalariesData)(
                        Sub(f)
                            f.txt_CompanyName.Text = "Omega Payroll"
                            f.cb_SelectDate.SelectedItem = "Date" : f.cb_employeeName.SelectedItem = "Employee"
                            f.chkl_SelectEarnings.SetItemChecked(f.chkl_SelectEarnings.Items.IndexOf("Basic"), True)
                            f.chkl_SelectEarnings.SetItemChecked(f.chkl_SelectEarnings.Items.IndexOf("HRA"), True)
                            f.chkl_SelectDeductions.SetItemChecked(f.chkl_SelectDeductions.Items.IndexOf("PF"), True)
                            f.cb_SalaryPayable.SelectedItem = "Net Pay" : f.rb_LedgerNames.Checked = True
                            f.btn_FillData.PerformClick()
                            stats = String.Join(";", f.dgv_Statistics.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Col1").Value & "=" & r.Cells("Col2").Value))
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_Salaries.PerformClick()
                End Sub)
        End Using
        ' Counts are per ledger over all lines: one Basic line and one Net Pay line per employee
        ' gives two of each.
        Assert.Contains("No. Of Basic=2", stats)
        Assert.Contains("No. Of Net Pay=2", stats)
    End Sub

    <Fact>
    Public Sub SalariesOfSeveralSheetsTakesNoRowAboveTheHeadersOfASheetWhoseHeadersAreLowerDown()
        Dim header As Object() = {"Date", "Employee", "Basic", "HRA", "PF", "Net Pay"}
        Dim lines As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    UserSheet(host.Excel, header, {New Date(2023, 4, 30), "Asha", 20000, 5000, 1800, 23200})
                    Dim wb = host.Excel.ActiveWorkbook
                    Dim may = wb.Worksheets.Add(After:=wb.Worksheets(wb.Worksheets.Count))
                    may.Name = "May"
                    may.Cells(1, 1).Value = "Payroll - May"
                    ' A row with 40000 under the Basic column, above May's header on row 3.
                    may.Cells(2, 1).Value = "Advance" : may.Cells(2, 3).Value = 40000
                    For c As Integer = 0 To header.Length - 1
                        may.Cells(3, c + 1).Value = header(c)
                    Next
                    may.Cells(4, 1).Value = New Date(2023, 5, 31) : may.Cells(4, 2).Value = "Ravi" : may.Cells(4, 3).Value = 15000 : may.Cells(4, 4).Value = 4000 : may.Cells(4, 5).Value = 1500 : may.Cells(4, 6).Value = 17500
                    ' The last listed sheet is active when the header labels are read, so it keeps them on row 1.
                    Dim jun = wb.Worksheets.Add(After:=wb.Worksheets(wb.Worksheets.Count))
                    jun.Name = "Jun"
                    For c As Integer = 0 To header.Length - 1
                        jun.Cells(1, c + 1).Value = header(c)
                    Next
                    jun.Cells(2, 1).Value = New Date(2023, 6, 30) : jun.Cells(2, 2).Value = "Mira" : jun.Cells(2, 3).Value = 10000 : jun.Cells(2, 4).Value = 2000 : jun.Cells(2, 5).Value = 1000 : jun.Cells(2, 6).Value = 11000
                    wb.Worksheets("Data").Activate()
                    wb.Save()
                    ' Opened from the Data sheet with all three sheets saved.
                    OnForm(Of T_CAAT.Frm_ConvertSalariesData)(
                        Sub(f)
                            OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                                Sub(d)
                                    d.chk_SelectAll.Checked = True
                                    d.btn_ok.PerformClick()
                                End Sub)
                            ' Checked after the sheet picker's handler is queued.
                            DirectCast(f.Controls.Find("RB_Multiple", True)(0), RadioButton).Checked = True
                            f.txt_CompanyName.Text = "Omega Payroll"
                            f.cb_SelectDate.SelectedItem = "Date" : f.cb_employeeName.SelectedItem = "Employee"
                            f.chkl_SelectEarnings.SetItemChecked(f.chkl_SelectEarnings.Items.IndexOf("Basic"), True)
                            f.chkl_SelectEarnings.SetItemChecked(f.chkl_SelectEarnings.Items.IndexOf("HRA"), True)
                            f.chkl_SelectDeductions.SetItemChecked(f.chkl_SelectDeductions.Items.IndexOf("PF"), True)
                            f.cb_SalaryPayable.SelectedItem = "Net Pay" : f.rb_LedgerNames.Checked = True
                            f.btn_FillData.PerformClick()
                            For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                lines.Add(String.Join("|", r.Cells("VchNumber").Value, r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value, r.Cells("EmployeeName").Value))
                            Next
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_Salaries.PerformClick()
                End Sub)
        End Using
        Assert.DoesNotContain(lines, Function(l) l.Contains("40000"))
        ' May's one employee gives voucher 2, with a Basic debit of 15000. The 40000 above May's
        ' header must not appear in any line.
        Assert.Contains("2|Basic|15000|0|Ravi", lines)
    End Sub

    <Fact>
    Public Sub SalariesRemovingInvalidRowsDropsTheTotalRowOfTheDateColumn()
        ' Once on the sheet alone, and once as the only sheet ticked for several sheets.
        For Each several In {False, True}
            Dim lines As New List(Of String)
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        ' "Total" sits in the Date column, with the column sums beside it.
                        UserSheet(host.Excel, {"Date", "Employee", "Basic", "HRA", "PF", "Net Pay"},
                                  {New Date(2023, 4, 30), "Asha", 20000, 5000, 1800, 23200}, {New Date(2023, 4, 30), "Ravi", 15000, 4000, 1500, 17500},
                                  {"Total", Nothing, 35000, 9000, 3300, 40700})
                        OnForm(Of T_CAAT.Frm_ConvertSalariesData)(
                            Sub(f)
                                If several Then
                                    OnForm(Of T_CAAT.Frm_SelectMultipleBankstatements)(
                                        Sub(d)
                                            d.chk_SelectAll.Checked = True
                                            d.btn_ok.PerformClick()
                                        End Sub)
                                    DirectCast(f.Controls.Find("RB_Multiple", True)(0), RadioButton).Checked = True
                                End If
                                f.txt_CompanyName.Text = "Omega Payroll"
                                f.cb_SelectDate.SelectedItem = "Date" : f.cb_employeeName.SelectedItem = "Employee"
                                f.chkl_SelectEarnings.SetItemChecked(f.chkl_SelectEarnings.Items.IndexOf("Basic"), True)
                                f.chkl_SelectDeductions.SetItemChecked(f.chkl_SelectDeductions.Items.IndexOf("PF"), True)
                                f.cb_SalaryPayable.SelectedItem = "Net Pay" : f.rb_LedgerNames.Checked = True
                                f.btn_FillData.PerformClick()
                                For Each r As DataGridViewRow In f.dgv_SalesData.Rows
                                    lines.Add(String.Join("|", r.Cells("PartyName").Value, r.Cells("DebitAmt").Value, r.Cells("CreditAmount").Value, r.Cells("EmployeeName").Value))
                                Next
                                f.Close()
                            End Sub)
                        host.Ribbon.Mnu_TCAAT_Salaries.PerformClick()
                    End Sub)
            End Using
            ' HRA is not selected in this test, so each employee gives three lines: a Basic debit,
            ' a PF credit and a Net Pay credit. The Total row gives none in either pass.
            Assert.Equal({"Basic|20000|0|Asha", "PF|0|1800|Asha", "Net Pay|0|23200|Asha", "Basic|15000|0|Ravi", "PF|0|1500|Ravi", "Net Pay|0|17500|Ravi"}, lines.ToArray())
        Next
    End Sub

    <Fact>
    Public Sub HarmoniseSheetKeepsTheUsersOtherSheetWhoseNameHoldsTemp()
        Dim names As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.OK)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Party", "Amount"}, {"Alpha", 100})
                    ' A second sheet of the user's whose name holds "Temp", as "Templates" does.
                    host.Excel.ActiveWorkbook.Worksheets.Add(After:=host.Excel.ActiveSheet).Name = "Templates"
                    host.Excel.ActiveWorkbook.Worksheets("Data").Activate()
                    OnForm(Of T_CAAT.Frm_ConfigureAndCreate)(
                        Sub(f)
                            f.chk_RemoveBlanRowsWithNoVAlues.Checked = True
                            f.Btn_Ok.PerformClick()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_HarmoniseSheet.PerformClick()
                    names = host.SheetNames()
                End Sub)
        End Using
        ' Harmonising Data adds Data_C after it and leaves Templates in place.
        Assert.Equal({"Data", "Data_C", "Templates"}, names.ToArray())
    End Sub

    <Fact>
    Public Sub HarmoniseSheetSavesTheRenamedColumnsWithItsSettings()
        ' A settings name unique to this run, so the query finds only this run's row and the
        ' delete removes only that row.
        Dim settings = "Rename " & Guid.NewGuid().ToString("N")
        Dim saved As New List(Of String)
        Using answers = host.Answering(DialogResult.OK)
            host.Run(
                Sub()
                    UserSheet(host.Excel, {"Party", "Amount"}, {"Alpha", 100})
                    OnForm(Of T_CAAT.Frm_ConfigureAndCreate)(
                        Sub(f)
                            f.chk_RenameColumns.Checked = True
                            f.chkl_RenameColumns.SetItemChecked(f.chkl_RenameColumns.Items.IndexOf("Party"), True)
                            f.dgv_renameColumns.Rows(0).Cells(0).Value = "Customer"
                            f.txt_SettingsType.Text = settings
                            f.btn_SaveConfiguration.PerformClick()
                            f.Close()
                        End Sub)
                    host.Ribbon.Mnu_TCAAT_HarmoniseSheet.PerformClick()
                End Sub)
            Assert.Contains(answers.Texts, Function(t) t.EndsWith(": Configuration has been saved."))
        End Using
        ' The configuration database is the .mdb under pfFolderPath, opened through the ACE OLE DB
        ' provider.
        Dim mdb = Path.Combine(T_CAAT.GlobalVariable1.pfFolderPath, "WINCER", "T_CAAT", "E2TDB.mdb")
        Using con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & mdb & ";")
            con.Open()
            ' OleDb binds "?" placeholders by position, so the one parameter matches the one
            ' placeholder.
            Using cmd As New OleDbCommand("Select RenameColumns, selectedColToRename From ConfigAndSave Where SettingsType = ?", con)
                cmd.Parameters.AddWithValue("?", settings)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        saved.Add(r(0).ToString() & "|" & r(1).ToString())
                    End While
                End Using
            End Using
            ' Deleted over the same connection, so repeated runs leave no saved rows behind.
            Using cmd As New OleDbCommand("Delete From ConfigAndSave Where SettingsType = ?", con)
                cmd.Parameters.AddWithValue("?", settings)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' One row: the rename flag "Yes", and the rename recorded as new name, dash, old name.
        Assert.Equal({"Yes|Customer-Party"}, saved)
    End Sub
End Class
