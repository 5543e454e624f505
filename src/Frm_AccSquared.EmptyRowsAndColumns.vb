' Deletes header-only columns and fully blank rows from the active Excel sheet, walking each from
' the last index down so a deletion never shifts an index still to be checked; errors go to a
' message box.
Partial Public Class Frm_AccSquared
    Inherits System.Windows.Forms.Form

    Private Sub EmpCol()
        Try
            For c As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(c)) = 1 Then
                    ' A CountA of 1 with a value in row 1 means only the header cell is filled, so
                    ' the column goes.
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, c).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(c).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub EmpRow()
        Try
            StartPrB()

            ' Last used row is the first row plus the count minus one; a range starting at row 3
            ' with 5 rows ends at 7.
            For r As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(r)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(r).entirerow.delete()
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndPrb()
        Catch ex As Exception
            ' EndPrb also runs on failure, pairing with StartPrB.
            EndPrb()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
