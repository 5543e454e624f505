' On load, sets QuickTip and clears TCAAT_DisplayFldList; the help button opens the
' GroupConfiguration topic from TCAAT_gReHelpFile.
Partial Public Class Frm_GroupConfig
    Inherits System.Windows.Forms.Form
    Private Sub Frm_GroupConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        QuickTip = "Group Config"
        TCAAT_DisplayFldList.Clear()
    End Sub
    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        ' Any exception while opening help is caught and ignored, so the form stays open.
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GroupConfiguration.html")

        Catch ex As Exception

        End Try
    End Sub
End Class
