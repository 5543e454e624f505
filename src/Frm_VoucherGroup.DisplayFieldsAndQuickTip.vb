' Wires two form events to modal dialogs: the quick-tip button shows a tip window, and selecting
' the display-fields option shows a field-display window.
Imports System.Data.OleDb
Imports System.Windows.Forms.Design

Partial Public Class Frm_VoucherGroup
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim T = New Frm_TCAAT_TipOftheDay
        T.ShowDialog()
    End Sub

    Private Sub Rb_Display_Flds_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Display_Flds.CheckedChanged


        ' CheckedChanged fires on both checking and unchecking, so this test limits the dialog to
        ' the moment the option becomes selected.
        If Rb_Display_Flds.Checked = True Then

            Dim F As New Frm_DisplayFields_VoucherGroup
            F.ShowDialog()

        Else
            If Rb_Default.Checked = True Then

            End If

        End If
    End Sub

End Class
