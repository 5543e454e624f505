' Deletes each fully empty row of the active sheet, scanning up from its last used row, then turns
' off Excel alerts and calls GlobalVariable1.EndPrb, which also runs on error.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try

            Dim Actrow As Long
            Dim lCount As Long

            ' Last used row, e.g. a used range starting at row 3 with 5 rows ends at row 7.
            Actrow = Globals.ThisAddIn.Application.ActiveSheet.Usedrange.Row + Globals.ThisAddIn.Application.ActiveSheet.Usedrange.Rows.Count - 1

            ' Going bottom-up keeps unchecked rows from shifting when a row is deleted.
            For lCount = Actrow To 1 Step -1


                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(lCount)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(lCount).EntireRow.Delete()

                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            GlobalVariable1.EndPrb()

        Catch ex As Exception
            GlobalVariable1.EndPrb()
        End Try
    End Sub


End Class
