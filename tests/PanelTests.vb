''' <summary>Tools › Hide/Unhide › By Panel: the choice is saved, and the start applies it again.</summary>
<Collection("Host")>
Public Class PanelTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub AnUncheckedPanelStaysHiddenAfterTheStartAppliesTheSavedChoice()
        ' Set only by the tick, proving the settings form appeared; without it the hidden-panel
        ' check could pass with the form never shown.
        Dim opened As Boolean = False
        Try
            host.Run(
                Sub()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.OfType(Of T_CAAT.Frm_PanelSettingOptions_TCAAT)().FirstOrDefault(Function(x) x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            opened = True
                            f.Chk_TC_ImportToTally.Checked = False
                            ' OK with the import panel's box cleared saves that choice.
                            f.Btn_OK.PerformClick()
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_HideUnhideByPanels.PerformClick()
                    driver.Dispose()
                    ' What the licensed start does after showing the groups.
                    T_CAAT.GlobalVariable1.unHide_TCAAT_Groups()
                    ' Order matters: the groups are first all shown, then the saved choice hides
                    ' the unchecked panel, which is what the assertions below check.
                    T_CAAT.GlobalVariable1.TCAAT_PanelEnableDisable()
                End Sub)
            Assert.True(opened)
            Assert.False(host.Ribbon.Group_TCAAT_ImportToTally.Visible)
            ' The panels left checked stay visible.
            Assert.True(host.Ribbon.Grp_TCAAT_ExportFromTally.Visible)
            Assert.True(host.Ribbon.Group_TCAAT_DataConversionTool.Visible)
        Finally
            ' Back to the unlicensed ribbon the other tests start from.
            host.Run(Sub() T_CAAT.GlobalVariable1.Hide_TCAAT_Groups())
        End Try
    End Sub
End Class
