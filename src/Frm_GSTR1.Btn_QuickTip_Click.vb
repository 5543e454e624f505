' Shows the tip-of-the-day form modally when the quick-tip button is clicked, then disposes it.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports T_CAAT.TCAAT_Portal_APIHelper
Imports WINCER_GRD

Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim frmQuickTip As New Frm_TCAAT_TipOftheDay
        frmQuickTip.ShowDialog()
        ' Closing a form shown with ShowDialog only hides it, so it must be disposed here.
        frmQuickTip.Dispose()

    End Sub
End Class
