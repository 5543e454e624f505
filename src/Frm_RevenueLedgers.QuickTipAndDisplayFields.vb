' Opens modal dialogs from the revenue ledgers form: a tip window from the quick-tip button, and a
' field-display window when the display-fields option is selected.
Imports WINCER_GRD
Imports System.Drawing.Printing
Imports System.Data.OleDb
Partial Public Class Frm_RevenueLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_QuickTip.Click
        Dim newInstance = New Frm_TCAAT_TipOftheDay()
        newInstance.ShowDialog()
    End Sub

    Private Sub Rb_Display_Flds_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_Display_Flds.CheckedChanged
        ' CheckedChanged also fires on unchecking, so this test opens the dialog only when the
        ' option turns on.
        If Rb_Display_Flds.Checked = True Then
            Dim DispFlds = New Frm_DisplayFields_ListOfLedgers()
            DispFlds.ShowDialog()
        ElseIf Rb_Default.Checked = True Then
        End If
    End Sub

End Class
