' Handles the Cost Centre Transactions button by calling TallyCrush, opening the cost centre form
' modally unless CrushTally is "Yes", reporting any exception, and then turning screen updating
' and alerts back on.
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.WebRequestMethods
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Excel

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Cost_Centre_Transactions_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Cost_Centre_Transactions.Click

        Try
            TallyCrush()
            ' CrushTally is checked only after TallyCrush returns, and "Yes" skips the form.
            If CrushTally = "Yes" Then
            Else
                Dim frm As New Frm_CostCentre()
                ' ShowDialog blocks until the form closes, so the restore below waits for it.
                frm.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached even after an error, because the Catch reports every exception.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub


End Class
