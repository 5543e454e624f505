' Deletes blank rows and columns from the active Excel worksheet through the add-in's Application
' object. Each routine walks its indices downward to 1, so a deletion only shifts rows or columns
' it has already checked. Exceptions are caught and discarded, and EmpRow calls
' GlobalVariable1.EndPrb on both success and failure.
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try
            ' Starts at the used range's last row: a range beginning at row 3 with 10 rows starts
            ' the loop at 12.
            For index As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                ' CountA of zero means every cell in the row is blank.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(index)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(index).entirerow.delete
                end if
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = false
            Globals.ThisAddIn.Application.DisplayAlerts = true
            GlobalVariable1.EndPrb
        Catch ex As Exception
            GlobalVariable1.EndPrb
        End Try
    End Sub
    Private Sub EmpCol()
        Try
            ' Starts at the used range's column count, so 5 columns gives indices 5 down to 1.
            For index As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' One nonblank cell whose row-1 cell holds a value means the column has only a
                ' header, and the column is deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(index)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, index).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(index).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Del_EmpCol()
        Try
            For index As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' Deletes only columns where every cell is blank.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(index)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(index).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TL_DeleteColumn()
        Try
            For index As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(index)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(index).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
