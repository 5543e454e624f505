' Opens the tip-of-the-day window modally when the quick tip button is clicked, then frees it.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm_TCAAT_TipOftheDay As New Frm_TCAAT_TipOftheDay
        Frm_TCAAT_TipOftheDay.ShowDialog()
        ' A form closed after ShowDialog is hidden rather than disposed, so it is disposed here.
        Frm_TCAAT_TipOftheDay.Dispose()
    End Sub

End Class
