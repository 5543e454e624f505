' Deletes columns from the active Excel sheet through the add-in's Application object. One routine
' removes fully empty columns. The other removes columns whose only non-empty cell is in row 1.
' Both scan from the last used column down to column 1, and any exception ends the scan silently.
Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub TL_DeleteColumn()

        Try

            Dim lv_LastColumn As Long
            Dim lv_Count As Long
            ' The last used column is the first used column plus the used column count minus one,
            ' e.g. a used range starting at column 3 with 4 columns gives 6.
            lv_LastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            ' Going right to left keeps the unvisited column numbers valid when a delete shifts
            ' later columns left.
            For lv_Count = lv_LastColumn To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lv_Count)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(lv_Count).EntireColumn.Delete

                End If

            Next

        Catch ex As Exception

        End Try
    End Sub


    Private Sub TL_BlankColumn()

        Try
            Dim lv_LastColumn As Long
            Dim lv_Count As Long


            lv_LastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            For lv_Count = lv_LastColumn To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lv_Count)) = 1 Then


                    ' Together with the count of one, this deletes only columns whose single value
                    ' sits in row 1.
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, lv_Count).value IsNot Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(lv_Count).EntireColumn.Delete
                    End If


                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
