' Opens the tip-of-the-day form as a modal dialog when the quick tip button is clicked, then frees
' it.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO

Partial Public Class Frm_GSTR1_Document_Summary
    Inherits Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim QuickTip_obj As New Frm_TCAAT_TipOftheDay 'Add Frm_Form_Object
        Call QuickTip_obj.ShowDialog() 'Call SHowDialog Box of That Form
        ' A form shown with ShowDialog is only hidden when closed, not disposed, so it is disposed
        ' here.
        QuickTip_obj.Dispose()
    End Sub

End Class
