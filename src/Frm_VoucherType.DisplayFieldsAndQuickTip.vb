' Opens modal dialogs: a tip window from the quick tip button, and a field display window when the
' display fields radio button becomes checked.
Partial Public Class Frm_VoucherType
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Using disposes the dialog after ShowDialog returns, since closing a modal form does not
        ' dispose it.
        Using tipForm As New Frm_TCAAT_TipOftheDay()
            tipForm.ShowDialog()
        End Using
    End Sub

    Private Sub Rb_Display_Flds_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Display_Flds.CheckedChanged
        ' CheckedChanged also fires on unchecking, so this check opens the dialog only when the
        ' button turns on.
        If Rb_Display_Flds.Checked Then
            Using fieldsForm As New Frm_DisplayFields_VoucherType()
                fieldsForm.ShowDialog()
            End Using
        End If
    End Sub
End Class
