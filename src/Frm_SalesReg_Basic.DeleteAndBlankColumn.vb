' Removes columns from the active Excel sheet in two ways: one routine deletes columns with no
' values, the other deletes columns whose only value is in row 1. Any error stops the scan and is
' shown in a message box.
Imports Newtonsoft

Partial Public Class Frm_SalesReg_Basic
    Inherits Form


    Private Sub TL_DeleteColumn()
        Try
            Dim nColLoop As Long
            ' The scan runs right to left so a deletion never shifts a column still to be checked;
            ' a used range starting at column 3 and spanning 4 columns starts at 3+4-1=6.
            For nColLoop = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                ' CountA counts the non-empty cells, so zero means the column holds nothing.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(nColLoop)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(nColLoop).EntireColumn.Delete
                End If
            Next nColLoop
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub TL_BlankColumn()
        Try
            Dim nColLoop As Long
            For nColLoop = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                ' A count of one, together with a filled row-1 cell, means the column holds only a
                ' heading.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(nColLoop)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, nColLoop).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(nColLoop).EntireColumn.Delete
                    End If
                End If
            Next nColLoop
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
