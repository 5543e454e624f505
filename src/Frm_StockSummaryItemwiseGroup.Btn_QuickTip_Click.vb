' Shows the tip-of-the-day form when the quick-tip button is clicked.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Reflection.Emit
Imports WINCER_GRD

Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    'QuickTip  >>  17-09-2024

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim quick_tips As Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay()
        ' ShowDialog is modal, so this form stays blocked until the user closes the tips form.
        quick_tips.ShowDialog()
    End Sub

End Class
