' Shows a new Frm_TCAAT_TipOftheDay as a modal dialog each time the quick tip button is clicked.
Partial Public Class Frm_GSTR2_HSNSAC_Summary
    Inherits Form

    '---------------
    'Quick Tip Btn Click
    '---------------
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click


        Dim _Frm_TCAAT_TOTD As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks here until that form closes, so this form takes no input meanwhile.
        _Frm_TCAAT_TOTD.ShowDialog()

    End Sub

End Class
