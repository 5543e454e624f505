' Loads the compliance audit form's financial-year bounds on opening, and on cancel closes it and
' turns the host application's screen updating and alerts back on.
Imports System.Data.SqlClient
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Audit_Compliances_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Compliances"

        GettingActiveFinYearStart()
        GettingActiveFinYearEnd()

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These run after Close returns, so the host is restored even once the form is gone.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
