' Deletes each completely empty row of the active Excel sheet, scanning upward from the bottom of
' the used range, then calls EndPrb whether the scan succeeds or throws.
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Logging

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try

            Dim i As Long
            ' Rows are scanned from the last used row up to row 1, so deleting a row never shifts
            ' a row not yet checked; for example, a used range starting at row 3 and spanning 10
            ' rows starts the scan at row 12.
            For i = Globals.ThisAddIn.Application.ActiveSheet.Usedrange.Row + Globals.ThisAddIn.Application.ActiveSheet.Usedrange.Rows.Count - 1 To 1 Step -1
                ' CountA returns zero only when no cell in the row holds anything.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(i).entirerow.delete
                End If
            Next i

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Call EndPrb()
        Catch ex As Exception
            ' EndPrb runs on the error path too, so any exception still ends with the same call as
            ' a normal finish.
            Call EndPrb()
            Exit Sub
        End Try
    End Sub
End Class
