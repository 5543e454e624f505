' Deletes every row of the active sheet that holds no non-blank cells, then saves the workbook
' without prompts, wrapping the work in the progress indicator and showing any error message.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports s = WINCER_GRD.Sort_Array_Terms
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http.Headers
Imports System.Net.Http

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try

            StartPrB()
            ' Counts down from the last used row (e.g. used range starting at row 3 with 10 rows
            ' gives 12) to row 1, so a deletion never shifts rows still to be checked.
            For r As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(r))) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(r).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        Catch ex As Exception
            ' Alerts and progress state are restored on failure too, so an error never leaves
            ' alerts switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
