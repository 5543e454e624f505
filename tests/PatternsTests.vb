' Exercises the Patterns feature from the ribbon: each test fills a new workbook, saves it under a
' unique temp name, clicks the button and answers the form that opens through a polling timer.
' Results are read either from the global gCFStr list or from the one sheet the run adds, found by
' comparing sheet names taken before the click with those after. host.Answering collects any
' message texts, and the output tests require none.
Imports System.IO

''' <summary>Analyse › Validate › Patterns: the saved sheet's text columns are read and the pattern form opens.</summary>
<Collection("Host")>
Public Class PatternsTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub PatternsReadsTheSavedSheetsTextColumnsAndOpensItsForm()
        ' The N format gives 32 hex digits without hyphens, so each run saves to a fresh file
        ' name.
        Dim saved = Path.Combine(Path.GetTempPath(), "Patterns_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim opened As Boolean = False
        host.Run(
            Sub()
                Dim wb = host.Excel.Workbooks.Add()
                Dim ws = wb.ActiveSheet
                ws.Name = "Parties"
                ws.Cells(1, 1).Value = "PartyName" : ws.Cells(1, 2).Value = "PAN" : ws.Cells(1, 3).Value = "Amount"
                ' PartyName and PAN hold text while Amount holds numbers, which separates the
                ' columns gCFStr should and should not list.
                ws.Cells(2, 1).Value = "Alpha Retail" : ws.Cells(2, 2).Value = "ABCDE1234F" : ws.Cells(2, 3).Value = 1000
                ws.Cells(3, 1).Value = "Beta Traders" : ws.Cells(3, 2).Value = "XYZ12" : ws.Cells(3, 3).Value = 2500
                wb.SaveAs(saved)
                Dim driver As New Timer With {.Interval = 200}
                AddHandler driver.Tick,
                    Sub()
                        Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = "Frm_PANValidation" AndAlso x.Visible)
                        If f Is Nothing Then Exit Sub
                        driver.Stop()
                        opened = True
                        ' Closed without OK: this test needs only the form to open and the column
                        ' list to be filled.
                        f.Close()
                    End Sub
                driver.Start()
                host.Ribbon.Mnu_TCAAT_ValidatePatterns.PerformClick()
                driver.Dispose()
            End Sub)
        Assert.True(opened)
        ' Read after the click has returned; Cast(Of Object) lets the list be read as strings
        ' whatever its element type.
        Dim textColumns = T_CAAT.GlobalVariable1.gCFStr.Cast(Of Object)().Select(Function(c) CStr(c)).ToList()
        Assert.Contains("PartyName", textColumns)
        Assert.Contains("PAN", textColumns)
        Assert.DoesNotContain("Amount", textColumns)
    End Sub

    <Fact>
    Public Sub PatternsFlagsThePanColumnsRowsThatAreNotPans()
        Dim saved = Path.Combine(Path.GetTempPath(), "PanCheck_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim wb = host.Excel.Workbooks.Add()
                    Dim ws = wb.ActiveSheet
                    ws.Name = "Parties"
                    ws.Cells(1, 1).Value = "PartyName" : ws.Cells(1, 2).Value = "PAN" : ws.Cells(1, 3).Value = "Amount"
                    ' Beta's ABCDE1234F has the shape of five letters, four digits and one letter
                    ' yet is expected Invalid, so the check goes beyond that shape; Gamma's XYZ12
                    ' is too short.
                    ws.Cells(2, 1).Value = "Alpha Retail" : ws.Cells(2, 2).Value = "AAAPL1234C" : ws.Cells(2, 3).Value = 1000
                    ws.Cells(3, 1).Value = "Beta Traders" : ws.Cells(3, 2).Value = "ABCDE1234F" : ws.Cells(3, 3).Value = 2500
                    ws.Cells(4, 1).Value = "Gamma Stores" : ws.Cells(4, 2).Value = "XYZ12" : ws.Cells(4, 3).Value = 300
                    ws.Cells(5, 1).Value = "Delta Mills" : ws.Cells(5, 2).Value = "AABCD5678K" : ws.Cells(5, 3).Value = 700
                    wb.SaveAs(saved)
                    ' Taken after SaveAs so only the sheet the validation adds is new.
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_PANValidation)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.Cbo_PanField.SelectedItem = "PAN"
                            f.Btn_Ok.PerformClick()
                            ' OK may already close the form; IsDisposed guards the second close.
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_ValidatePatterns.PerformClick()
                    driver.Dispose()
                End Sub)
            ' Any message texts become the failure message, so an unexpected prompt shows in the
            ' test output.
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' ToDictionary throws on a repeated PartyName, so together with the count of 4 each input
        ' row appears exactly once.
        Dim status = lines.ToDictionary(Function(l) CStr(l("PartyName")), Function(l) CStr(l("Status")))
        Assert.Equal(4, status.Count)
        Assert.Equal("Valid", status("Alpha Retail"))
        Assert.Equal("Invalid", status("Beta Traders"))
        Assert.Equal("Invalid", status("Gamma Stores"))
        Assert.Equal("Valid", status("Delta Mills"))
        ' The PAN itself is carried to the output unchanged.
        Assert.Equal("AAAPL1234C", CStr(lines.First(Function(l) CStr(l("PartyName")) = "Alpha Retail")("PAN")))
    End Sub

    <Fact>
    Public Sub PatternsOthersKeepsALaterPositionAfterACharacterSet()
        Dim saved = Path.Combine(Path.GetTempPath(), "Codes_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim wb = host.Excel.Workbooks.Add()
                    Dim ws = wb.ActiveSheet
                    ws.Name = "Codes"
                    ws.Cells(1, 1).Value = "PartyName" : ws.Cells(1, 2).Value = "Code"
                    ws.Cells(2, 1).Value = "Alpha Retail" : ws.Cells(2, 2).Value = "AB12"
                    ws.Cells(3, 1).Value = "Beta Traders" : ws.Cells(3, 2).Value = "XB34"
                    ws.Cells(4, 1).Value = "Gamma Stores" : ws.Cells(4, 2).Value = "BZ56"
                    wb.SaveAs(saved)
                    before = host.SheetNames()
                    ' Jobs.Run waits until the form's Load has finished before filling it in.
                    Jobs.Run(Of T_CAAT.Frm_PANValidation)(AddressOf host.Ribbon.Mnu_TCAAT_ValidatePatterns.PerformClick,
                        Sub(f)
                            f.RB_Others.Checked = True
                            f.Cbo_OtherField.SelectedItem = "Code"
                            ' Position 1 is A or X, then the range moves on to position 2, which is B.
                            f.Nud_OtherStartPos.Value = 1 : f.Nud_OtherEndPos.Value = 1
                            f.RBtn_Multiple.Checked = True : f.Txt_OthersValue.Text = "A,X" : f.Btn_Add.PerformClick()
                            f.RBtn_Single.Checked = True : f.Txt_OthersValue.Text = "B" : f.Btn_Add.PerformClick()
                            f.Btn_Ok.PerformClick()
                        End Sub)
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        Dim status = lines.ToDictionary(Function(l) CStr(l("PartyName")), Function(l) CStr(l("Status")))
        ' AB12 and XB34 begin with A or X followed by B, so both are Valid; BZ56 begins with B,
        ' outside the first set, so it is Invalid.
        Assert.Equal({"Valid", "Valid", "Invalid"}, {"Alpha Retail", "Beta Traders", "Gamma Stores"}.Select(Function(n) status(n)))
    End Sub
End Class
