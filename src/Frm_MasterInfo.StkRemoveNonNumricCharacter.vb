' Cleans each cell of the active Excel selection in place, running its value through REMOVENUMERIC
' and then REMOVESpace and writing each result back as text. The selection's row and column counts
' bound a loop over selection-relative cells, and a top header row is skipped. Errors are ignored
' for each cell and for the whole pass.
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Microsoft.Win32
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub StkRemoveNonNumricCharacter()
        Try

            Dim RowNO As Integer
            Dim ActiveRow, ActiveColumn As Integer
            ' Cells(i, j) below counts from the selection's top-left cell, so these counts bound
            ' the loop.
            ActiveRow = Globals.ThisAddIn.Application.Selection.Rows.Count
            ActiveColumn = Globals.ThisAddIn.Application.Selection.Columns.Count
            Dim i, j As Integer
            Dim ColumnNO As Long
            ColumnNO = Globals.ThisAddIn.Application.ActiveCell.Column
            ' 1048576 is the sheet's row limit. A whole-column selection is cut to the used
            ' range's last row so the loop does not walk every row.
            If ActiveRow = 1048576 Then ActiveRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            RowNO = Globals.ThisAddIn.Application.ActiveCell.Row

            For i = 1 To ActiveRow
                For j = 1 To ActiveColumn
                    ' The active cell's row stands for the selection's top row. At row 1, the
                    ' header row is skipped unless it is the only row selected.
                    If i = 1 And RowNO = 1 And ActiveRow > 1 Then
                        ' Raising i here moves the pass to row 2, where i stays for the remaining
                        ' columns; the outer Next then resumes at 3, so with ActiveRow 3, rows 2
                        ' and 3 are cleaned.
                        i = i + 1

                        With Globals.ThisAddIn.Application.Selection.Cells(i, j)
                            Try
                                ' The leading apostrophe makes Excel keep the result as text, and
                                ' Value does not return it, so the second call reads the cleaned
                                ' string.
                                Globals.ThisAddIn.Application.Selection.Cells(i, j).value = "'" & REMOVENUMERIC(Globals.ThisAddIn.Application.Selection.Cells(i, j).value)
                                Globals.ThisAddIn.Application.Selection.Cells(i, j).value = "'" & REMOVESpace(Globals.ThisAddIn.Application.Selection.Cells(i, j).value)
                            Catch ex As Exception

                            End Try
                        End With
                    Else
                        With Globals.ThisAddIn.Application.Selection.Cells(i, j)
                            ' If one cell fails, it is skipped and the loop moves on to the next.
                            Try
                                Globals.ThisAddIn.Application.Selection.Cells(i, j).value = "'" & REMOVENUMERIC(Globals.ThisAddIn.Application.Selection.Cells(i, j).value)
                                Globals.ThisAddIn.Application.Selection.Cells(i, j).value = "'" & REMOVESpace(Globals.ThisAddIn.Application.Selection.Cells(i, j).value)
                            Catch ex As Exception

                            End Try
                        End With
                    End If
                Next

            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
