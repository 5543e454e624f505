''' <summary>The ribbon's licence group: Free Trial and Update License behind the licence check.</summary>
<Collection("Host")>
Public Class LicenceButtonsTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub FreeTrialAndUpdateLicenseLookForTheSuiteAndLeaveTheReportsLocked()
        ' Each button gets its own Answering scope, so the expected list holds only that click's
        ' message and nothing from the other button.
        For Each button In {host.Ribbon.Mnu_WinCAAT_Demo_License, host.Ribbon.Btn_Update_License}
            Using answers = host.Answering()
                host.Run(Sub() button.PerformClick())
                Assert.Equal({"T-CAAT Suite: One or more components are missing. Please re-install the setup."}, answers.Texts)
            End Using
        Next
        ' After both clicks the export group must still be hidden.
        host.Run(Sub() Assert.False(host.Ribbon.Grp_TCAAT_ExportFromTally.Visible))
    End Sub
End Class
