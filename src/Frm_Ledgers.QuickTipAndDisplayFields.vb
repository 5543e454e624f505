' Opens modal dialogs from the ledgers form: a tip window from the quick-tip button, and a
' field-display window when the display-fields option gets selected.
Partial Public Class Frm_Ledgers
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim OBJ As New Frm_TCAAT_TipOftheDay
        OBJ.ShowDialog()


    End Sub
    Private Sub Rb_Display_Flds_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Display_Flds.CheckedChanged
        ' CheckedChanged also fires when the option is cleared, so this test opens the dialog only
        ' on selection.
        If Rb_Display_Flds.Checked = True Then
            Dim frmOBJ As New Frm_DisplayFields_ListOfLedgers
            frmOBJ.ShowDialog()


        ElseIf Rb_Default.Checked = True Then
        End If

    End Sub

End Class
