''' <summary>Audit summaries and GST returns run from the worksheet's right-click menu.</summary>
<Collection("Host")>
Public Class AuditAndGstTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub AuditSummariesTrialBalanceCarriesEachLedgersClosingBalance()
        Dim books = Accounting.ClosingBalances()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_AuditSummarise_Report)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.Chk_IndexSheet.Checked = False
                            f.Chk_TB_LedgersWithGroup.Checked = True
                            f.Btn_OK.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.Analyse_Audit_Summaries.Execute()
                    driver.Dispose()
                End Sub)
            Assert.Contains(answers.Texts, Function(t) t.Contains("Successfully Imported the Audit Summarise Records."))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Single(Function(n) n.StartsWith("TB_LedgerWithGroups") AndAlso Not before.Contains(n))))
        For Each ledger In books.Where(Function(b) b.Value <> 0)
            Dim line = lines.FirstOrDefault(Function(l) CStr(l("Name")) = ledger.Key)
            Assert.True(line IsNot Nothing, ledger.Key)
            Assert.Equal(ledger.Value, Amount(line, "Cls_Credit") - Amount(line, "Cls_Debit"))
        Next
    End Sub

    <Fact>
    Public Sub Gstr1WritesTheReturnsSheet()
        ' The accounting stand-in serves no GSTR-1 report, so the return comes back empty and the
        ' job writes its sheet with the no-records line.
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_GSTR1)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.cmdOK.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.GST_Reports_GSTR1.Execute()
                    driver.Dispose()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim first As String = Nothing
        host.Run(
            Sub()
                Dim added = host.SheetNames().Except(before).Single()
                Assert.StartsWith("GSTR1", added)
                first = CStr(host.Excel.ActiveWorkbook.Worksheets(added).Cells(1, 1).Value)
            End Sub)
        Assert.Equal("No Records Found", first)
    End Sub

    <Fact>
    Public Sub IncomeMonthlyAddsUpToEachSalesLedgersBalance()
        Dim sales = Accounting.Query("Select $Name, $_ClosingBalance from Ledger Where $_PrimaryGroup = 'Sales Accounts'").Rows.Cast(Of DataRow)().
            Where(Function(r) Not IsDBNull(r(1)) AndAlso CDec(r(1)) <> 0).ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        Assert.NotEmpty(sales)
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim form As New T_CAAT.Frm_IncomeExpenditure_Monthly()
                    form.Show()
                    form.Ext_StrDate.Value = New Date(2023, 4, 1)
                    form.Ext_EndDate.Value = New Date(2024, 3, 31)
                    For Each name In sales.Keys
                        form.Chk_SelectLedger.Items.Add(name, True)
                    Next
                    form.cmdOK.PerformClick()
                    If Not form.IsDisposed Then form.Close()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        For Each ledger In sales
            Dim line = lines.Single(Function(l) CStr(l("Ledger_Name")) = ledger.Key)
            Assert.Equal("Income", CStr(line("Type")))
            Assert.Equal(ledger.Value, line.Where(Function(c) c.Key <> "Ledger_Name" AndAlso c.Key <> "Type").Sum(Function(c) If(c.Value Is Nothing, 0D, CDec(c.Value))))
        Next
    End Sub
End Class
