''' <summary>GST jobs of the worksheet's right-click menu.</summary>
<Collection("Host")>
Public Class GstTests
    ''' <summary>
    ''' The shared fixture whose UI thread runs the job and its form.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub GstRatesListsTheStockGroupsRates()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    ' The form is driven by a timer as in RunReturn: a tick finds the visible
                    ' rates form, stops the timer and presses OK, while Execute waits for the
                    ' form.
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_GSTRates1)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            f.cmdOK.PerformClick()
                            If Not f.IsDisposed Then f.Close()
                        End Sub
                    driver.Start()
                    T_CAAT.Globals.ThisAddIn.GST_Master_GSTRates.Execute()
                    driver.Dispose()
                End Sub)
            ' The job must show no message at all; any texts it showed become the failure message.
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        ' The single sheet the job added is read into lines that are looked up by heading name.
        host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Except(before).Single()))
        Dim electronics = lines.Single(Function(l) CStr(l("Particulars")) = "Electronics")
        ' Electronics must list 18 for integrated tax and 9 for central tax, which is half of 18.
        Assert.Equal(18D, Amount(electronics, "IntegratedTax"))
        Assert.Equal(9D, Amount(electronics, "CentralTax"))
    End Sub
End Class
