''' <summary>Statistics jobs whose form is filled in and run as a user does.</summary>
<Collection("Host")>
Public Class StatisticsTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub AllUsersCountsEachUsersVouchersInThePeriod()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' These are the sheet names before the job; exactly one new sheet is expected.
                    before = host.SheetNames()
                    ' Polls for the user statistics form, sets the financial year April 2023 to
                    ' March 2024, and clicks OK once.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_UserStatistics)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.Dtp_StartDate.Value = New Date(2023, 4, 1)
                            f.Dtp_EndDate.Value = New Date(2024, 3, 31)
                            f.cmdOK.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_AllUsers.PerformClick()
                    driver.Dispose()
                End Sub)
            ' The job must finish without raising any message.
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim added As String = Nothing
        host.Run(Sub() added = host.SheetNames().Except(before).Single())
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, added))
        ' This finds the row where any cell reads admin. Single fails if no row or more than one
        ' row does.
        Dim admin = lines.Single(Function(l) l.Values.Any(Function(v) CStr(v) = "admin"))
        ' The sample company's 43 vouchers of that year were all entered by admin.
        Assert.Contains(admin.Values, Function(v) CStr(v) = "43")
    End Sub

    <Fact>
    Public Sub RelativeSizeFactorLeavesTheUsersOwnStartYearSheet()
        ' Opening the form reads the year's start through a sheet of its own, named StartYear_... when the user already has a StartYear.
        host.Run(Sub()
                     ' A user sheet named StartYear with its own content. The job must neither
                     ' overwrite it nor leave a StartYear_ copy beside it.
                     Dim ws = host.Excel.ActiveWorkbook.Worksheets.Add()
                     ws.Name = "StartYear"
                     ws.Range("A1").Value = "Budget"
                 End Sub)
        Using answers = host.Answering()
            ' Opening the form is enough here; Cancel closes it without running the job.
            host.Run(Sub() Jobs.Click(Of T_CAAT.Frm_TCAATRSF)(host.Ribbon.Mnu_TCAAT_RelativeSizeFactor, Sub(f) f.cmdCancel.PerformClick()))
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        host.Run(Sub()
                     Assert.Equal("Budget", CStr(host.Excel.ActiveWorkbook.Worksheets("StartYear").Range("A1").Value))
                     ' Any helper sheet the form added must be gone after Cancel.
                     Assert.DoesNotContain(host.SheetNames(), Function(n) n.StartsWith("StartYear_"))
                     ' Alerts are off only for the delete, so Excel does not ask for confirmation,
                     ' and are turned back on for later tests.
                     host.Excel.DisplayAlerts = False
                     host.Excel.ActiveWorkbook.Worksheets("StartYear").Delete()
                     host.Excel.DisplayAlerts = True
                 End Sub)
    End Sub

    <Fact>
    Public Sub MonthWiseZeroCountCopyKeepsEveryMonth()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' The monthly form comes up during the statistics job. Its poller is therefore
                    ' started before the click, and it ticks April and May.
                    Dim months As New Timer With {.Interval = 200}
                    AddHandler months.Tick,
                        Sub()
                            Dim m = Application.OpenForms.OfType(Of T_CAAT.Frm_AllVchMonthly)().FirstOrDefault(Function(x) x.Visible)
                            If m Is Nothing Then Exit Sub
                            months.Stop()
                            m.Chk_April.Checked = True
                            m.Chk_May.Checked = True
                            m.cmdOK.PerformClick()
                        End Sub
                    months.Start()
                    Jobs.Click(Of T_CAAT.Frm_Statistics)(host.Ribbon.Mnu_TCAAT_ImportStatistics,
                        Sub(f)
                            f.Chk_Equal.Checked = True
                            f.Chk_MonthWise.Checked = True
                            f.cmdOK.PerformClick()
                        End Sub)
                    months.Dispose()
                End Sub)
            ' Workbooks that earlier jobs left open only bring up the open-workbooks question.
            Dim others = answers.Texts.Where(Function(t) Not t.Contains("Multiple instances")).ToList()
            Assert.True(others.Count = 0, String.Join(" | ", others))
        End Using
        Dim added As List(Of String) = Nothing
        host.Run(Sub() added = host.SheetNames().Except(before).ToList())
        ' This is the Equal copy of the results. Single fails unless exactly one such sheet was
        ' added.
        Dim equal = added.Single(Function(n) n.StartsWith("AllVchStatistics_Equal"))
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, equal))
        ' Attendance has no vouchers in either month; with two months the copy keeps both.
        Dim attendance = lines.Single(Function(l) CStr(l("Types of Vouchers")) = "Attendance")
        ' The key list in the failure message shows which month columns the copy did keep.
        Assert.True(attendance.ContainsKey("TotalNos_April"), String.Join(";", attendance.Keys))
        Assert.True(attendance.ContainsKey("TotalNos_May"), String.Join(";", attendance.Keys))
    End Sub
End Class
