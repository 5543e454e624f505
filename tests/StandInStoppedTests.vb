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
            host.Run(Sub() sheetsBefore = host.SheetNames().Count)
            Using answers = host.Answering()
                host.Run(
                    Sub()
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
                        form.Load_Records()
                    End Sub)
                Assert.NotEmpty(answers.Texts)
            End Using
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
End Class
