' Deletes blank rows from the active worksheet of the host Excel application, checking each row
' from the used range's row count back to row one.
Imports WINCER_Tab.CustomTabControl
Imports WINCER_GRD.CustomGridView
Partial Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub Delete_EmptyRows()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Counting down means a deletion only shifts rows already checked, so no blank row is
        ' skipped.
        For row As Long = CLng(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count) To 1 Step -1
            ' CountA of zero means no cell in the row holds any value.
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(row)) = 0 Then
                Globals.ThisAddIn.Application.ActiveSheet.rows(row).entirerow.delete()
            End If
        Next
    End Sub
End Class
