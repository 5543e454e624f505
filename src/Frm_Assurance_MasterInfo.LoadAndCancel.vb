' Loading the form sets the shared QuickTip text and calls GettingActiveFinYearStart then
' GettingActiveFinYearEnd; Cancel closes it and turns the host application's screen updating and
' alerts back on.
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Assurance_MasterInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Ledger Scrutiny"
        GettingActiveFinYearStart()
        GettingActiveFinYearEnd()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
