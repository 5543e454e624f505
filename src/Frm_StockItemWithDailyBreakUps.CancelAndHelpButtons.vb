' Handles the form's cancel, tip and help buttons: cancel closes the form and turns the host
' application's alerts and screen updating back on.
Imports System.Windows.Forms
Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Obj_Frm_TCAAT_TipOftheDay As Frm_TCAAT_TipOftheDay
        Obj_Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay
        Obj_Frm_TCAAT_TipOftheDay.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        Obj_Frm_TCAAT_TipOftheDay.Dispose()
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        ' Any error from opening the help topic is swallowed, so the click then does nothing.
        Try
            Call Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "StockItemWithDailyBreakUps.html")
        Catch ex As Exception
        End Try
    End Sub

End Class
