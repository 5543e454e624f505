' Shows a new Frm_TCAAT_TipOftheDay form as a modal dialog whenever Btn_QuickTip is clicked.
Imports System.Data.OleDb
Imports WINCER_GRD

Partial Public Class Frm_SalesRegType2
    Inherits Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim opentip As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks until the dialog closes, so this form stays inactive meanwhile.
        opentip.ShowDialog()
    End Sub
End Class
