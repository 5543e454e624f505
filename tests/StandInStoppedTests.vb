''' <summary>The jobs' own messages when the accounting program is not running.</summary>
<Collection("Host")>
Public Class StandInStoppedTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub JobsSayTheAccountingProgramIsNotOpen()
        Dim sheetsBefore As Integer = 0
        Accounting.StandIn("stop")
        Try
            ' This is the sheet count before either job runs; neither job may add a sheet.
            host.Run(Sub() sheetsBefore = host.SheetNames().Count)
            Using answers = host.Answering()
                host.Run(
                    Sub()
                        ' The form is opened, OK is clicked and the form is closed, as a user
                        ' would. The message must say Tally is not Connected.
                        Dim form As New T_CAAT.Frm_TallyTrialBalance()
                        form.Show()
                        form.cmdOK.PerformClick()
                        form.Close()
                    End Sub)
                Assert.Contains(answers.Texts, Function(t) t.Contains("Tally is not Connected"))
            End Using
            Using answers = host.Answering()
                host.Run(
                    Sub()
                        Dim form As New T_CAAT.Frm_TrialOpTrans()
                        form.TransType = "Group"
                        ' The records are loaded directly for the group balances; any message at
                        ' all passes.
                        form.Load_Records()
                    End Sub)
                Assert.NotEmpty(answers.Texts)
            End Using
            ' Neither failed job may leave a new sheet behind.
            host.Run(Sub() Assert.Equal(sheetsBefore, host.SheetNames().Count))
        Finally
            Accounting.StandIn("start")
        End Try
    End Sub

    <Fact>
    Public Sub LedgersAndGroupsLeavesExcelAlertsOnWhenTheAccountingProgramIsNotOpen()
        Dim alerts As Boolean
        Accounting.StandIn("stop")
        Try
            Using answers = host.Answering(DialogResult.Yes)
                host.Run(
                    Sub()
                        ' Alerts are switched on first, so the captured value shows whether the
                        ' job left them off.
                        host.Excel.DisplayAlerts = True
                        Dim form As New T_CAAT.Frm_Tally_TBReport()
                        form.Load_Records()
                        alerts = host.Excel.DisplayAlerts
                    End Sub)
                Assert.Contains(answers.Texts, Function(t) t.Contains("Tally is not opened"))
            End Using
        Finally
            Accounting.StandIn("start")
        End Try
        ' This is asserted after Finally, when the service is already back on.
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub StockItemsConfigurationLeavesExcelAlertsOnWhenTheAccountingProgramIsNotOpen()
        Dim alerts As Boolean
        Accounting.StandIn("stop")
        Try
            Using answers = host.Answering()
                host.Run(
                    Sub()
                        ' As above, alerts start on so the value read after the click reflects the
                        ' job alone.
                        host.Excel.DisplayAlerts = True
                        host.Ribbon.Mnu_TCAAT_ItemConfiguration.PerformClick()
                        alerts = host.Excel.DisplayAlerts
                    End Sub)
                Assert.Contains(answers.Texts, Function(t) t.Contains("Tally/Company is not opened"))
            End Using
        Finally
            Accounting.StandIn("start")
        End Try
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub LedgerListsAndScheduleIIIShowTheErrorWhenTheAccountingProgramIsNotOpen()
        ' Fifteen loaders, each named as a form type and a non-public method, are called by
        ' reflection below.
        Dim loaders = {"Frm_AdditionalLedgers.GetSalesLedgers", "Frm_ServiceJrnl_AdditionalLedgers_Dr.GetSalesLedgers", "Frm_ServiceJrnl_AdditionalLedgers_Cr.GetSalesLedgers",
                       "Frm_LedgerScrutiny_3.SalesTransAccountWithJournal4Ledgers", "Frm_LedgerScrutiny_3.CashTransUnsecuredLoan4Ledgers", "Frm_LedgerScrutiny_3.FixedAssetsPurchaseDuringYear4Ledgers",
                       "Frm_LedgerScrutiny_3.LongPendingSalaryPayable4Ledgers", "Frm_LedgerScrutiny_3.VchHavingSuspenseAccount4Ledgers", "Frm_LedgerScrutiny_3.FixedAssetSoldDuringYear4Ledgers",
                       "Frm_LedgerScrutiny_3.IncomeReceivedCash4Ledgers", "Frm_LedgerScrutiny_3.RcptPymtsCashBank4Ledgers", "Frm_LedgerScrutiny_3.TDSLiabilityDuringYear4Ledgers",
                       "Frm_LedgerScrutiny_3.SundryDebtors4Ledgers", "Frm_LedgerScrutiny_3.SundryCreditors4Ledgers", "Frm_LedgerScrutiny_3.FixedAssets4Ledgers"}
        Dim silent As New List(Of String)
        Dim scheduleMessages As New List(Of String)
        Accounting.StandIn("stop")
        Try
            For Each loader In loaders
                ' Each entry is split on the dot into the form type name and the method name.
                Dim parts = loader.Split("."c)
                Using answers = host.Answering()
                    host.Run(
                        Sub()
                            ' The form is created by name from the add-in's assembly. Its
                            ' non-public instance loader runs with no arguments, and the form is
                            ' disposed afterwards.
                            Using form = CType(Activator.CreateInstance(GetType(T_CAAT.Frm_AdditionalLedgers).Assembly.GetType("T_CAAT." & parts(0))), Form)
                                form.GetType().GetMethod(parts(1), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)
                            End Using
                        End Sub)
                    ' A loader that raised no message is recorded here; this list must stay empty.
                    If answers.Texts.Count = 0 Then silent.Add(loader)
                End Using
            Next
            ' Opened as the ribbon opens it: the year cannot be read, so the form says why and closes.
            Using answers = host.Answering()
                host.Run(
                    Sub()
                        Using form As New T_CAAT.Frm_ScheduleIIIReports()
                            form.ShowDialog()
                        End Using
                    End Sub)
                ' Keeps every message the Schedule III form raised while opening.
                scheduleMessages.AddRange(answers.Texts)
            End Using
        Finally
            Accounting.StandIn("start")
        End Try
        Assert.Empty(silent)
        ' At least one message must be something other than the generic schedule-III report data
        ' text.
        Assert.Contains(scheduleMessages, Function(t) Not t.Contains("schedule-III report data"))
    End Sub
End Class
