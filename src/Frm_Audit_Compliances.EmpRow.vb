' Deletes empty rows of the active sheet bottom-up, then calls EndPrb, also after an error.
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try
            ' Counting down keeps deletions from shifting unchecked rows; a used range at row 3
            ' with 10 rows starts at 12.
            For i As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub

End Class
