' Runs the GSTIN validation job and the trim-masters cell command against workbooks these tests
' build, then checks what the jobs leave behind. Excel work runs inside host.Run while
' host.Answering records the dialogs raised, and assertions on collected values follow outside
' that call. The first test snapshots the sheet names before the job, so its result is the one
' sheet name added afterwards. A WinForms timer started before the ribbon click waits for the
' job's form to become visible, selects the GSTIN column and presses OK.
Imports System.IO

''' <summary>Analyse › Validate › GSTIN: the GSTIN column's values are checked by format and check digit.</summary>
<Collection("Host")>
Public Class ValidateTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub GstinFlagsWrongFormatsAndCheckDigits()
        Dim saved = Path.Combine(Path.GetTempPath(), "GstinCheck_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim wb = host.Excel.Workbooks.Add()
                    Dim ws = wb.ActiveSheet
                    ws.Name = "Parties"
                    ws.Cells(1, 1).Value = "PartyName" : ws.Cells(1, 2).Value = "GSTIN"
                    ' Beta Traders and Delta Mills share their first 14 characters and differ only
                    ' in the last one, so the job must tell a wrong check digit from a right one.
                    ' Gamma Stores has 11 of the 15 characters and must fail on format alone.
                    ws.Cells(2, 1).Value = "Alpha Retail" : ws.Cells(2, 2).Value = "29AAAPL1234C1ZA"
                    ws.Cells(3, 1).Value = "Beta Traders" : ws.Cells(3, 2).Value = "27AABCD5678K1Z8"
                    ws.Cells(4, 1).Value = "Gamma Stores" : ws.Cells(4, 2).Value = "29AAAPL1234"
                    ws.Cells(5, 1).Value = "Delta Mills" : ws.Cells(5, 2).Value = "27AABCD5678K1Z7"
                    wb.SaveAs(saved)
                    ' The snapshot is taken after the Parties sheet exists, so only the job's
                    ' output counts as new.
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            ' The handler polls every 200 ms until a visible validation form
                            ' exists and exits quietly until then.
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_ValidateGSTIN)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            ' The timer stops before the form is driven, so a tick arriving while
                            ' OK runs cannot act on the form a second time.
                            driver.Stop()
                            f.Cbo_GSTINField.SelectedItem = "GSTIN"
                            f.Btn_OK.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_ValidateGSTIN.PerformClick()
                    driver.Dispose()
                End Sub)
            ' No dialog may appear; on failure, the texts raised are joined with " | " as the
            ' message.
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        ' Single fails unless the job added exactly one sheet.
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        ' ToDictionary throws on a repeated PartyName, so the count of 4 shows one status row per
        ' input party.
        Dim status = lines.ToDictionary(Function(l) CStr(l("PartyName")), Function(l) CStr(l("Status")))
        Assert.Equal(4, status.Count)
        Assert.Equal("Valid", status("Alpha Retail"))
        Assert.Equal("Invalid Check Digit", status("Beta Traders"))
        Assert.Equal("Invalid", status("Gamma Stores"))
        Assert.Equal("Valid", status("Delta Mills"))
    End Sub

    <Fact>
    Public Sub GstinOnASheetWithoutTextColumnsLeavesExcelRedrawingAndAlertsOn()
        Dim saved = Path.Combine(Path.GetTempPath(), "GstinNumbers_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim updating, alerts As Boolean
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim wb = host.Excel.Workbooks.Add()
                    Dim ws = wb.ActiveSheet
                    ws.Name = "Amounts"
                    ws.Cells(1, 1).Value = "Debit" : ws.Cells(1, 2).Value = "Credit"
                    ' Both columns hold numbers only, which leaves the job no text column to
                    ' offer.
                    ws.Cells(2, 1).Value = 1000 : ws.Cells(2, 2).Value = 2500
                    wb.SaveAs(saved)
                    host.Ribbon.Mnu_TCAAT_ValidateGSTIN.PerformClick()
                    ' Both flags are read in the same Run, right after the job gives up, to show
                    ' that the early exit restored them.
                    updating = host.Excel.ScreenUpdating
                    alerts = host.Excel.DisplayAlerts
                End Sub)
            Assert.Contains("eCAAT: No Character Field Available.", answers.Texts)
        End Using
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub CellMenuTrimMastersClosesItsWaitWindow()
        ' Forms are matched by type name, because only the visible WaitForm windows are of
        ' interest.
        Dim waiting = Function() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "WaitForm" AndAlso f.Visible).ToList()
        Dim before As List(Of Form) = Nothing, after As List(Of Form) = Nothing
        host.Run(Sub() before = waiting())
        Using answers = host.Answering()
            host.Run(Sub() T_CAAT.Globals.ThisAddIn.Analyse_Validate_IdentifyMasters2Trim.Execute())
        End Using
        host.Run(Sub() after = waiting())
        ' Only the window this job opened: an earlier job's may still be up.
        Assert.Empty(after.Except(before))
    End Sub
End Class
