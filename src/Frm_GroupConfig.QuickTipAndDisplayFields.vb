' Handles two events on this form, each opening a modal dialog: the quick-tip button click and
' selecting the display-fields radio button.
Imports System.Reflection.Emit
Imports System.Windows.Forms

Partial Public Class Frm_GroupConfig
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim frmQt As New Frm_TCAAT_TipOftheDay
        frmQt.ShowDialog()
    End Sub
    Private Sub Rb_Display_Flds_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Display_Flds.CheckedChanged
        ' CheckedChanged also fires on unchecking, so this test opens the dialog only when the
        ' option becomes selected.
        If Rb_Display_Flds.Checked Then
            Dim frmSplit As New Frm_DisplayFields_GroupConfig
            frmSplit.ShowDialog()
        ElseIf Rb_Default.Checked Then

        End If
    End Sub
End Class
