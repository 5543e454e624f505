' Exercises jobs that depend on the add-in's shipped resources: the Schedule-III balance sheet,
' the function search list, the cell-menu sample and checklist files, TAN pattern checks and the
' masters and vouchers import templates. Most tests open a form through Jobs.Run or a cell-menu
' item and queue the dialog answers each job is expected to ask for, in order. Their output is
' then checked against sheet cells or Accounting.Query results. The ScheduleIII and
' ImportFilledTemplate helpers are each shared by two tests. Both import tests call
' Accounting.StandIn("reset") in a Finally block.
Imports System.IO

''' <summary>The data files the add-in ships (My.Resources), each read by its own job.</summary>
<Collection("Host")>
Public Class DataFilesTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub ScheduleIIIWritesTheBalanceSheetFromTheTrialBalance()
        Dim bs As New Dictionary(Of String, Decimal)
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' The Yes queued above answers the job's question, and its success message is
                    ' checked after the run.
                    Jobs.Run(Of T_CAAT.Frm_ScheduleIIIReports)(AddressOf host.Ribbon.Mnu_TCAAT_ScheduleIII.PerformClick, Sub(f) f.Btn_CurrentFinancialYear.PerformClick())
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets("BS")
                    ' Balance-sheet lines are read from row 5 down, with column 1 as the label and
                    ' column 2 as the current-year figure. Rows with an empty figure are skipped.
                    For r As Integer = 5 To ws.UsedRange.Rows.Count
                        If ws.Cells(r, 2).Value IsNot Nothing Then bs(CStr(ws.Cells(r, 1).Value)) = CDec(ws.Cells(r, 2).Value)
                    Next
                End Sub)
            Assert.Contains(answers.Texts, Function(t) t.Contains("Current Year Schedule-III Reports Generated Successfully."))
        End Using
        ' The sign is flipped because debit balances come back negative over this query: a Dr 700
        ' opening reads as -700 in the masters test below. Negating makes asset totals positive,
        ' as the sheet shows them. Ledgers with a null closing balance are left out of the sum.
        Dim underGroup = Function(groups As String()) -Accounting.Query("Select $Parent, $_ClosingBalance from Ledger").Rows.Cast(Of DataRow)().
            Where(Function(r) groups.Contains(CStr(r(0))) AndAlso Not IsDBNull(r(1))).Sum(Function(r) CDec(r(1)))
        Assert.Equal(underGroup({"Cash-in-Hand", "Bank Accounts"}), bs("Cash and cash equivalents"))
        Assert.Equal(underGroup({"Sundry Debtors"}), bs("Trade receivables"))
        Assert.NotEqual(0D, bs("Total assets"))
        ' A balance sheet must balance, so the two totals are compared exactly.
        Assert.Equal(bs("Total assets"), bs("Total equity and liabilities"))
    End Sub

    ''' <summary>Runs Schedule-III on a fresh copy of the template chosen, with the year's button; gives the BS
    ''' lines of the column (2 the current year, 3 the previous year).</summary>
    Private Function ScheduleIII(template As String, year As Func(Of T_CAAT.Frm_ScheduleIIIReports, Button), column As Integer) As Dictionary(Of String, Decimal)
        ' The dictionary is keyed by row label, so if a label repeats, the later row's figure
        ' wins.
        Dim bs As New Dictionary(Of String, Decimal)
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    Jobs.Run(Of T_CAAT.Frm_ScheduleIIIReports)(AddressOf host.Ribbon.Mnu_TCAAT_ScheduleIII.PerformClick,
                        Sub(f)
                            f.Cbo_SelectTemplates.SelectedItem = template
                            year(f).PerformClick()
                        End Sub)
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets("BS")
                    For r As Integer = 5 To ws.UsedRange.Rows.Count
                        ' The column argument picks the figure column: 2 for the current year and
                        ' 3 for the previous year.
                        If ws.Cells(r, column).Value IsNot Nothing Then bs(CStr(ws.Cells(r, 1).Value)) = CDec(ws.Cells(r, column).Value)
                    Next
                End Sub)
            ' The text is matched without its leading word, so both the Current Year and the
            ' Previous Year success messages pass.
            Assert.Contains(answers.Texts, Function(t) t.Contains("Year Schedule-III Reports Generated Successfully."))
        End Using
        Return bs
    End Function

    <Fact>
    Public Sub ScheduleIIIPreviousYearFillsThePreviousYearColumnFromItsTrialBalance()
        ' The previous-year figures are read from column 3.
        Dim bs = ScheduleIII("Format 1", Function(f) f.Btn_PreviousFinancialYear, 3)
        ' The sample company's books begin in the current year: the previous year closes at the opening balances.
        Dim opening = -Accounting.Query("Select $Parent, $OpeningBalance from Ledger").Rows.Cast(Of DataRow)().
            Where(Function(r) {"Cash-in-Hand", "Bank Accounts"}.Contains(CStr(r(0)))).Sum(Function(r) CDec(r(1)))
        ' Unlike underGroup, this sum has no DBNull filter, so every cash and bank ledger must
        ' have an opening balance.
        Assert.Equal(opening, bs("Cash and cash equivalents"))
        Assert.NotEqual(0D, bs("Total assets"))
        Assert.Equal(bs("Total assets"), bs("Total equity and liabilities"))
    End Sub

    <Fact>
    Public Sub ScheduleIIIFormat3GivesFormat1sCurrentYearBalanceSheet()
        Dim format1 = ScheduleIII("Format 1", Function(f) f.Btn_CurrentFinancialYear, 2)
        Dim format3 = ScheduleIII("Format 3", Function(f) f.Btn_CurrentFinancialYear, 2)
        Assert.NotEqual(0D, format3("Total assets"))
        ' Assert.Equal on the two dictionaries compares every label and figure, so Format 3 must
        ' produce exactly Format 1's lines.
        Assert.Equal(format1, format3)
    End Sub

    <Fact>
    Public Sub ScheduleIIIWithNoTemplateOpenShowsTheErrorAndNoSuccess()
        Using answers = host.Answering(DialogResult.Cancel)
            host.Run(
                Sub()
                    ' A blank workbook is made active, so the job runs without its template
                    ' sheets. The expected message ends with the standard "Subscript out of range"
                    ' error text, and the single Cancel is queued for it.
                    host.Excel.Workbooks.Add()
                    Jobs.Run(Of T_CAAT.Frm_ScheduleIIIReports)(AddressOf host.Ribbon.Mnu_TCAAT_ScheduleIII.PerformClick, Sub(f) f.Btn_CurrentFinancialYear.PerformClick())
                End Sub)
            Assert.Contains(answers.Texts, Function(t) t.EndsWith("Subscript out of range"))
            Assert.DoesNotContain(answers.Texts, Function(t) t.Contains("Reports Generated Successfully."))
        End Using
    End Sub

    <Fact>
    Public Sub SearchAndRunListsTheLedgerFunctionsAndRunsTheChosenOne()
        Dim listed As List(Of String) = Nothing
        Dim opened As Boolean = False
        Using answers = host.Answering()
            host.Run(
                Sub()
                    host.Ribbon.Mnu_TCAAT_SearchAndRun.PerformClick()
                    Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_Search_and_Run_eCAAT_BI_TS)().Single()
                    ' The grid rows are read straight after the text is set, so the test relies on
                    ' the grid being refiltered during that assignment.
                    f.Txt_FunctionName.Text = "Ledger"
                    Dim rows = f.DGVResults1.Rows.Cast(Of DataGridViewRow)().ToList()
                    listed = rows.Select(Function(r) CStr(r.Cells("Function").Value)).ToList()
                    ' The selection is cleared so that only the chosen row is selected when Run is
                    ' clicked.
                    f.DGVResults1.ClearSelection()
                    rows.First(Function(r) CStr(r.Cells("Function").Value) = "List of Ledgers").Selected = True
                    ' The opened flag is set only if the ledger list form comes up for the
                    ' callback.
                    Jobs.Run(Of T_CAAT.Frm_Ledgers)(AddressOf f.Btn_Run.PerformClick, Sub(l) opened = True)
                End Sub)
        End Using
        Assert.True(opened)
        ' Exactly 16 functions must match, and each name must contain "Ledger".
        Assert.Equal(16, listed.Count)
        Assert.All(listed, Sub(n) Assert.Contains("Ledger", n))
    End Sub

    <Fact>
    Public Sub CellMenuSearchAndRunOpensTheFunctionList()
        Dim listed As List(Of String) = Nothing
        host.Run(
            Sub()
                T_CAAT.Globals.ThisAddIn.TCAAT_SearchRun_Btn.Execute()
                Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_Search_and_Run_eCAAT_BI_TS)().Single()
                listed = f.DGVResults1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Function").Value)).ToList()
                ' The form is closed so that later tests still find a single search form with
                ' Single.
                f.Close()
            End Sub)
        Assert.Contains("List of Ledgers", listed)
    End Sub

    <Fact>
    Public Sub CellMenuFreshSampleDataAndChecklistReplaceTheSavedCopies()
        Dim folder = Path.Combine(T_CAAT.GlobalVariable1.pfFolderPath, "PRISAREX", "T_CAAT")
        ' Saved copies that differ from the shipped ones: each holds the other's workbook.
        File.WriteAllBytes(Path.Combine(folder, "TCAAT_Sample_Data.xlsx"), T_CAAT.My.Resources.Checklist_for_TCAAT)
        ' Each file is written with the other's bytes, so any first cell that matches its shipped
        ' workbook proves the file was replaced.
        File.WriteAllBytes(Path.Combine(folder, "Checklist_for_TCAAT.xlsx"), T_CAAT.My.Resources.TCAAT_Sample_Data)
        Dim firstCells As New List(Of String)
        Using answers = host.Answering(DialogResult.Yes, DialogResult.Yes)
            host.Run(
                Sub()
                    ' Closed first, as a user does: Excel brings an open copy forward rather than reading the file again.
                    For Each wb In host.Excel.Workbooks
                        If {"TCAAT_Sample_Data.xlsx", "Checklist_for_TCAAT.xlsx"}.Contains(CStr(wb.Name)) Then wb.Close(False)
                    Next
                    host.Excel.Workbooks.Add()
                    ' Each item is executed in turn, and its workbook name, sheet name and A1
                    ' value are recorded. One Yes is queued for each item.
                    For Each item In {T_CAAT.Globals.ThisAddIn.Doc_SampleData, T_CAAT.Globals.ThisAddIn.Doc_Checklist}
                        item.Execute()
                        firstCells.Add(host.Excel.ActiveWorkbook.Name & "!" & host.Excel.ActiveSheet.Name & "!" & CStr(host.Excel.ActiveSheet.Cells(1, 1).Value))
                    Next
                End Sub)
        End Using
        Assert.Equal({"TCAAT_Sample_Data.xlsx!Sample Data!Party Name", "Checklist_for_TCAAT.xlsx!Checklist!Sl. No."}, firstCells.ToArray())
    End Sub

    <Fact>
    Public Sub TestDataHoldsValidAndInvalidTansForPatterns()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    ' The test data is loaded before the sheet list is taken, so only the
                    ' validation job's sheet counts as new.
                    host.Ribbon.Mnu_TCAAT_TestData.PerformClick()
                    before = host.SheetNames()
                    Jobs.Run(Of T_CAAT.Frm_PANValidation)(AddressOf host.Ribbon.Mnu_TCAAT_ValidatePatterns.PerformClick,
                        Sub(f)
                            f.RB_TAN.Checked = True
                            f.Cbo_TanFields.SelectedItem = "TAN"
                            f.Btn_Ok.PerformClick()
                        End Sub)
                End Sub)
            ' The job must raise exactly one message.
            Assert.Single(answers.Texts)
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' ToDictionary throws if a party name repeats, so each party must appear once in the
        ' output.
        Dim status = lines.ToDictionary(Function(l) CStr(l("Party Name")), Function(l) CStr(l("Status")))
        Assert.Equal({"Valid", "Valid", "Invalid", "Invalid", "Valid"},
                     {"Alpha Retail", "Beta Traders", "Gamma Stores", "Delta Mills", "Epsilon Agencies"}.Select(Function(n) status(n)))
    End Sub

    ''' <summary>Writes the template resource to a file, opens it, fills rows from A2 and saves it, then runs the
    ''' import job's form with its OK button, answering the job's questions.</summary>
    Private Sub ImportFilledTemplate(Of TForm As Form)(template As Byte(), rows As Object(,), button As Microsoft.Office.Tools.Ribbon.RibbonButton,
                                                       ok As Func(Of TForm, Button), ParamArray answers As DialogResult())
        ' A GUID in the name gives each call its own copy of the template.
        Dim file = Path.Combine(Path.GetTempPath(), "Template_" & Guid.NewGuid().ToString("N") & ".xlsx")
        IO.File.WriteAllBytes(file, template)
        Using host.Answering(answers)
            host.Run(
                Sub()
                    Dim wb = host.Excel.Workbooks.Open(file)
                    ' GetUpperBound gives inclusive bounds. Rows are written from row 2 so that
                    ' the template's header row stays, starting at column A.
                    For r As Integer = 0 To rows.GetUpperBound(0)
                        For c As Integer = 0 To rows.GetUpperBound(1)
                            wb.ActiveSheet.Cells(r + 2, c + 1).Value = rows(r, c)
                        Next
                    Next
                    ' The workbook is saved so that the file on disk holds the filled rows as well
                    ' as the open copy.
                    wb.Save()
                    ' Jobs.Run is given the ribbon button's click and a callback that clicks the
                    ' OK button chosen by the caller.
                    Jobs.Run(Of TForm)(AddressOf button.PerformClick, Sub(f) ok(f).PerformClick())
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub MastersTemplateFilledWithTwoLedgersImportsThem()
        Try
            ' The eight-character tag makes the ledger names unique to this run, and the Like
            ' '%tag' query picks them out by that suffix.
            Dim tag = Guid.NewGuid().ToString("N").Substring(0, 8)
            ImportFilledTemplate(Of T_CAAT.Frm_importIntegratedMasters)(T_CAAT.My.Resources.E2T_Accounting_Masters_Empty_Template,
                {{"Kappa " & tag, "Sundry Debtors", 700, "Dr"}, {"Lambda " & tag, "Sundry Creditors", 700, "Cr"}},
                host.Ribbon.Mnu_TCAAT_ImportMasters, Function(f) f.btn_Ok, DialogResult.Yes, DialogResult.OK, DialogResult.Yes)
            Dim made = Accounting.Query("Select $Name, $Parent, $OpeningBalance from Ledger Where $Name Like '%" & tag & "'").Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) CStr(r(0)), Function(r) Tuple.Create(CStr(r(1)), CDec(r(2))))
            Assert.Equal(2, made.Count)
            ' Dr 700 comes back as -700 and Cr 700 as +700, following the credit-positive sign of
            ' the query.
            Assert.Equal(Tuple.Create("Sundry Debtors", -700D), made("Kappa " & tag))
            Assert.Equal(Tuple.Create("Sundry Creditors", 700D), made("Lambda " & tag))
        Finally
            ' The reset runs whether the import or the assertions fail or not.
            Accounting.StandIn("reset")
        End Try
    End Sub

    <Fact>
    Public Sub VouchersTemplateFilledWithTwoLinesImportsOneVoucher()
        Try
            ' Closing balances are taken before and after the import, so only this voucher's
            ' effect is measured.
            Dim before = Accounting.ClosingBalances()
            ImportFilledTemplate(Of T_CAAT.Frm_ImportIntegratedVouchers)(T_CAAT.My.Resources.E2T_Accounting_Vouchers_Empty_Template,
                {{1, "01-06-2023", "Journal", "T-1", "Printing & Stationery", 250, Nothing, "Test"}, {1, "01-06-2023", "Journal", "T-1", "Cash", Nothing, 250, "Test"}},
                host.Ribbon.Mnu_TCAAT_ImportVouchers, Function(f) f.btn_Ok,
                DialogResult.Yes, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.Yes)
            Dim after = Accounting.ClosingBalances()
            ' Printing & Stationery is debited 250, so its balance moves by -250. Cash is credited
            ' 250, so its balance moves by +250.
            Assert.Equal(-250D, after("Printing & Stationery") - before("Printing & Stationery"))
            Assert.Equal(250D, after("Cash") - before("Cash"))
        Finally
            Accounting.StandIn("reset")
        End Try
    End Sub
End Class
