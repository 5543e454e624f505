''' <summary>The activities log: a job leaves its row, and the log form writes the rows to a sheet.</summary>
<Collection("Host")>
Public Class ActivitiesLogTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub AJobsRowReachesTheActivitiesLogSheet()
        ' Answering Yes to each dialog lets the Godowns job run through its prompts, so it leaves
        ' its row in the activities log.
        Using answers = host.Answering(DialogResult.Yes)
            host.Run(Sub() host.Ribbon.Mnu_TCAAT_Godowns.PerformClick())
        End Using
        Dim logSheet As String = Nothing
        ' Answering with no answers gathers the text of any dialog shown; an empty list proves the
        ' log form wrote its sheet without asking anything.
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim form As New T_CAAT.Frm_TCAAT_ActivitiesLog()
                    form.Show()
                    form.Btn_ViewInExcel.PerformClick()
                    form.Close()
                    logSheet = host.Excel.ActiveSheet.Name
                End Sub)
            Assert.Empty(answers.Texts)
        End Using
        Assert.StartsWith("Activities_Log", logSheet)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, logSheet))
        ' The job's row is found by any cell reading "Godowns".
        Assert.Contains(lines, Function(l) l.Values.Any(Function(v) CStr(v) = "Godowns"))
    End Sub
End Class
