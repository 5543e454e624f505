' Handles the Payroll_Transactions button click by showing Frm_PayRoll_Transactions as a modal
' dialog unless CrushTally is "Yes", and shows any exception in a message box.
Imports System.Runtime.CompilerServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase


    Private Sub Payroll_Transactions_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Payroll_Transactions.Click


        Try
            TallyCrush()
            ' Only the value "Yes" skips the form.
            If CrushTally = "Yes" Then

            Else
                Dim frm As New Frm_PayRoll_Transactions
                frm.ShowDialog()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' This runs after the dialog closes or after an error, so Excel's screen updating and
        ' alerts are switched back on either way.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
