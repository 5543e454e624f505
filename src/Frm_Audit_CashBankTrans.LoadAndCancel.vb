' When loaded, the form sets the quick-tip key and fetches the active financial year's start and
' end; Cancel closes it and turns the host Office application's screen updating and alerts back
' on.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Audit_CashBankTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "CashTransactions"
        GettingActiveFinYearStart()
        GettingActiveFinYearEnd()
    End Sub


    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These run after Close, so screen updating and alerts are restored however the form's
        ' closing goes.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
