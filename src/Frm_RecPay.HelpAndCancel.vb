' Handles two buttons: Help opens a topic in the help file named by TCAAT_gReHelpFile, and Cancel
' closes the form.
Partial Class Frm_RecPay
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Any exception from opening help is caught and ignored, so a failure shows no
            ' message.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, System.Windows.Forms.HelpNavigator.Topic, "ReceiptsAndPayments.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' After closing, turns the host application's screen updating and alerts back on.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
