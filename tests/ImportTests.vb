''' <summary>Import › Vouchers into the open company, then Tools › Import Log on the log the import left.</summary>
<Collection("Host")>
Public Class ImportTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub ImportLogOpensTheLogOfTheVoucherImport()
        ' The viewer Import Log starts is not on this machine: one put on the PATH notes the file it is given.
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "import-log-viewer")).FullName
        Dim viewer = IO.Path.Combine(folder, "notepad.exe"), noted = IO.Path.Combine(folder, "opened")
        IO.File.Delete(noted)
        IO.File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "printf '%s' ""$*"" > '" & noted & "'" & vbLf)
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        Dim path = Environment.GetEnvironmentVariable("PATH"), started = Now.AddSeconds(-1)
        Environment.SetEnvironmentVariable("PATH", folder & IO.Path.PathSeparator & path)
        Try
            Using answers = host.Answering()
                host.Run(
                    Sub()
                        ' A contra voucher on the 31st (the program's educational mode takes the 1st, 2nd and 31st).
                        Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                        Dim cells = {({"Trans Id", "Date", "VchType", "VchNumber", "LedgerName", "Debit", "Credit"}),
                                     ({"1", "31-01-2024", "Contra", "101", "Cash", "2500", ""}),
                                     ({"1", "31-01-2024", "Contra", "101", "HDFC Bank", "", "2500"})}
                        For r = 0 To cells.Length - 1
                            For c = 0 To cells(r).Length - 1
                                If cells(r)(c) <> "" Then ws.Cells(r + 1, c + 1).Value = cells(r)(c)
                            Next
                        Next
                        host.Excel.ActiveWorkbook.SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), "Vouchers.xlsx"))
                        Jobs.Click(Of T_CAAT.Frm_ImportIntegratedVouchers)(host.Ribbon.Mnu_TCAAT_ImportVouchers, Sub(f) f.btn_Ok.PerformClick())
                        host.Ribbon.Mnu_TCAAT_ImportLog.PerformClick()
                    End Sub)
                Assert.Contains(answers.Texts, Function(t) t.Contains("Created :1"))
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
            Accounting.StandIn("reset")
        End Try
        For i = 1 To 50
            If IO.File.Exists(noted) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim opened = IO.File.ReadAllText(noted)
        Assert.EndsWith("tally.imp", opened)
        ' The log's last entry is this import's: its time, then its counts.
        Dim log = IO.File.ReadAllLines(opened)
        Assert.StartsWith("Created: 1 ", log.Last())
        Assert.True(Date.ParseExact(log(log.Length - 2).Split({"  "}, StringSplitOptions.None)(0), "d-MMM-yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) >= started)
    End Sub
End Class
