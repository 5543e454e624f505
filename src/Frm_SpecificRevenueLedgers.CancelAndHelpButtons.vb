' Handles the cancel, quick-tip and help buttons of the revenue ledgers form; cancelling closes it
' and turns the host application's alerts and screen updating back on.
Partial Public Class Frm_SpecificRevenueLedgers
    Inherits Form

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These two settings are restored after Close, so the host still shows alerts and redraws
        ' after a cancel.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Form_TipOfTheDay As New Frm_TCAAT_TipOftheDay
        Form_TipOfTheDay.ShowDialog()
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' The help topic is shown with this form as its parent.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "SpecificRevenueLedgers.html")
        Catch ex As Exception
            'Dont anything with it... 
        End Try
    End Sub


End Class
