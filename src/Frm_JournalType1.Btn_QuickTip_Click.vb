' Shows Frm_TCAAT_TipOftheDay as a modal dialog when Btn_QuickTip is clicked.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Using disposes the form once ShowDialog returns, because closing a modal form does not
        ' dispose it.
        Using tds As New Frm_TCAAT_TipOftheDay
            tds.ShowDialog()
        End Using
    End Sub

End Class
