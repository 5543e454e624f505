' Shows the tip-of-the-day window when the quick tip button is clicked.
Imports System.Management
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic

Partial Public Class Frm_UserStatistics
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        Dim Tip As New Frm_TCAAT_TipOftheDay
        ' ShowDialog is modal, so this form stays blocked until the tip window closes.
        Tip.ShowDialog()

    End Sub

End Class
