' Adds help and column-cleanup routines to this form. The cleanup routines act on the active sheet
' of the host Excel application. Each one walks the used columns from right to left and deletes a
' column that is wholly empty, or one whose only filled cell is in row 1. Every routine swallows
' its errors, so a failure stops it without notice.
Partial Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "InventoryTransactions.html")

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TL_DeleteColumn()
        Try
            ' The last used column is the first used column plus the width minus one, so a used
            ' range of C:F gives 3 + 4 - 1 = 6.
            Dim lastCol As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            Dim i As Long
            ' Stepping backwards means a deletion only shifts columns that have already been
            ' checked.
            For i = lastCol To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TL_BlankColumn()
        Try
            Dim lastCol As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            Dim i As Long
            For i = lastCol To 1 Step -1
                ' A count of one together with a value in row 1 means that row-1 cell is the
                ' column's only content.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
