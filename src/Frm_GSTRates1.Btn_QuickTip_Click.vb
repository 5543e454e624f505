' Opens the tip-of-the-day form modally when the quick-tip button is clicked.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb

Partial Public Class Frm_GSTRates1
    Inherits System.Windows.Forms.Form


#Region "Quick Tips"
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim obj As New Frm_TCAAT_TipOftheDay
        ' Blocks this handler until the user closes the tip form.
        obj.ShowDialog()
    End Sub


#End Region


End Class
