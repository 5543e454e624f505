' Clears the display field list on load; on cancel, closes the form and turns host alerts and
' screen updating back on.
Partial Public Class Frm_VoucherType
    Inherits System.Windows.Forms.Form

    Private Sub Frm_VoucherType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Voucher Types"
        TCAAT_DisplayFldList.Clear()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These run after Close, so the host shows prompts and redraws again.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
