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
End Class
