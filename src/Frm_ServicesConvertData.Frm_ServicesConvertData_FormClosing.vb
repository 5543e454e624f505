' Turns the host Excel application's screen updating and alert dialogs back on whenever this form
' closes, without checking how the close was started.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Logging

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ServicesConvertData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The handler never sets e.Cancel, so the close always goes ahead after these two settings
        ' change.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
