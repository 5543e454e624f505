' Shows a Frm_TCAAT_TipOftheDay dialog modally each time Btn_QuickTip is clicked.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_GSTUQC
    Inherits Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        ' Using disposes the form once ShowDialog returns, because closing a modal form only hides
        ' it.
        Using frm_FR_ToD As New Frm_TCAAT_TipOftheDay

            frm_FR_ToD.ShowDialog()
        End Using

    End Sub

End Class
