' Shows a Frm_TCAAT_TipOftheDay dialog modally whenever Btn_QuickTip is clicked.
Partial Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Using disposes the dialog once ShowDialog returns; closing a modal form does not dispose
        ' it.
        Using frm_qt As New Frm_TCAAT_TipOftheDay
            frm_qt.ShowDialog()
        End Using
    End Sub

End Class
