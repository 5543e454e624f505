' Checks the cross-tab job end to end in the hosted Excel. The test builds and saves a six-row
' expense sheet, then opens the cross-tab form from the ribbon and fills its choices from a timer.
' It then reads the one sheet the job adds. The expected rows and month columns come from summing
' the input amounts for each group and ledger.
Imports System.IO

''' <summary>Analyse › Crosstab: a saved sheet's rows turned into columns by the chosen criteria.</summary>
<Collection("Host")>
Public Class CrossTabTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub CrossTabSpreadsEachLedgersAmountsByMonthUnderItsGroup()
        ' A fresh GUID in the name keeps each run's workbook apart, so SaveAs never meets a file
        ' left by an earlier run.
        Dim saved = Path.Combine(Path.GetTempPath(), "CrossTab_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim wb = host.Excel.Workbooks.Add()
                    Dim ws = wb.ActiveSheet
                    ws.Name = "Expenses"
                    ' Rent in May appears twice (25000 and 500), so the job must add duplicate
                    ' ledger-month rows. Wages has no May row, so its May cell must come out as
                    ' zero.
                    Dim rows = {({"Group", "Ledger", "Month", "Amount"}),
                                ({"Indirect", "Rent", "Apr", "25000"}), ({"Direct", "Wages", "Apr", "6000"}),
                                ({"Indirect", "Audit Fee", "May", "30000"}), ({"Indirect", "Rent", "May", "25000"}),
                                ({"Indirect", "Rent", "May", "500"}), ({"Direct", "Wages", "Jun", "4000"})}
                    For r = 0 To rows.Length - 1
                        For c = 0 To 3
                            ' Only data rows in the fourth column become Decimal, so Amount cells
                            ' hold numbers while the header and the text columns stay strings.
                            ws.Cells(r + 1, c + 1).Value = If(r > 0 And c = 3, CObj(CDec(rows(r)(c))), rows(r)(c))
                        Next
                    Next
                    wb.SaveAs(saved)
                    ' The sheet list is taken after the source sheet exists, so the only new name
                    ' found later is the job's output.
                    before = host.SheetNames()
                    ' The timer is started before the ribbon click, so its ticks can find and fill
                    ' the form while that click is still running. It stops on the first tick that
                    ' finds a visible form, so the choices are applied once.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_TransposeSpecial)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.Cbo_SelectColumn4RowWise.SelectedItem = "Ledger"
                            f.Chlb_SelectNumericFlds.SetItemChecked(f.Chlb_SelectNumericFlds.Items.IndexOf("Amount"), True)
                            f.Cbo_BaseColumnToTranspose.SelectedItem = "Amount"
                            f.Chlb_SelectColumns2Compare.SetItemChecked(f.Chlb_SelectColumns2Compare.Items.IndexOf("Month"), True)
                            f.Chk_GroupBy.Checked = True
                            f.Cbo_GroupBy.SelectedItem = "Group"
                            f.Btn_OK.PerformClick()
                            ' The form is closed here if OK left it open, so the ribbon click can
                            ' return.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_CrossTab.PerformClick()
                    driver.Dispose()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim added As String = Nothing
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub()
                     ' Single fails the test unless the job added exactly one sheet.
                     added = host.SheetNames().Except(before).Single()
                     lines = Sheets.Rows(host.Excel, added)
                 End Sub)
        Assert.StartsWith("CrossTab", added)
        ' Both Indirect ledgers are expected before Direct Wages, although Wages comes before
        ' Audit Fee in the input, so rows must come out grouped by Group.
        Assert.Equal({"Indirect Rent", "Indirect Audit Fee", "Direct Wages"}, lines.Select(Function(l) l("Group") & " " & l("Ledger")))
        Dim rent = lines(0)
        ' For Rent: Apr is 25000; May is 25000 + 500 = 25500; Jun has no entry, so 0; the total is
        ' 25000 + 25500 = 50500.
        Assert.Equal({25000D, 25500D, 0D, 50500D}, {Amount(rent, "Apr"), Amount(rent, "May"), Amount(rent, "Jun"), Amount(rent, "Total Amount")})
        Assert.Equal({6000D, 0D, 4000D}, {Amount(lines(2), "Apr"), Amount(lines(2), "May"), Amount(lines(2), "Jun")})
    End Sub
End Class
