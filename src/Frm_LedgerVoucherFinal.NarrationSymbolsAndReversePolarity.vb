' Tidies ledger voucher worksheets in the running Excel instance: it deletes a "Narration" column,
' strips a chosen character from cell text, and flips the sign of cell values. Every routine works
' through Globals.ThisAddIn's live Application, using its current Selection and ActiveSheet, so
' results depend on what is selected or active when it is called. Column deletion also depends on
' Chk_Columnar1 and the WorksheetName field, and cell loops address cells relative to the
' selection's top-left corner. Errors on individual cells are swallowed, so unsuitable cells are
' left unchanged.
Imports System.Security.Permissions
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
    ''' <summary>
    ''' Row and column counts of the current selection, filled in by SymbolsRemoval before it loops
    ''' over the cells.
    ''' </summary>
    Dim intRows As Integer
    Dim intCols As Integer

    ''' <summary>
    ''' When checked, Delete_NarrationCol removes the Narration column from both the active sheet
    ''' and the WorksheetName sheet, rather than only from the WorksheetName sheet.
    ''' </summary>
    Friend WithEvents Chk_Columnar1 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Each deletion selects row 1 and searches it for a cell whose whole formula text is
    ''' "Narration", ignoring case. The search starts after the active cell. The found cell's
    ''' address is passed through GlobalVariable1.REMOVEALPHA, and the result forms the "x:x" column
    ''' reference whose entire column is deleted.
    ''' </summary>
    Private Sub Delete_NarrationCol()
        Dim ActiveWorksheetName As String = Nothing
        Dim narrationAddress, narrationAddress1 As String
        If Chk_Columnar1.Checked = True Then
            ' The active sheet's name is saved first so the user can be returned to it after the
            ' WorksheetName sheet has also been changed.
            ActiveWorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").select
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:= _
                            Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                            SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            narrationAddress = Globals.ThisAddIn.Application.Selection.Address
            narrationAddress = GlobalVariable1.REMOVEALPHA(narrationAddress)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(narrationAddress & ":" & narrationAddress).EntireColumn.Delete()

            ' Selecting A1 moves the selection off the deleted column, and the next search in row
            ' 1 starts after this cell.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()

            Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").select
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:= _
                            Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                            SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            narrationAddress1 = Globals.ThisAddIn.Application.Selection.Address
            narrationAddress1 = GlobalVariable1.REMOVEALPHA(narrationAddress1)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(narrationAddress1 & ":" & narrationAddress1).EntireColumn.Delete()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()

            Globals.ThisAddIn.Application.Sheets(ActiveWorksheetName).Select()

        Else
            Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").select
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:= _
                            Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                            SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim narrationAddress2 As String = Globals.ThisAddIn.Application.Selection.Address
            narrationAddress2 = GlobalVariable1.REMOVEALPHA(narrationAddress2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(narrationAddress2 & ":" & narrationAddress2).EntireColumn.Delete()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()

        End If


    End Sub


    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        ' Any key press closes the dropdown list, so typing into the combo box is not interrupted
        ' by the open list.
        Cbo_LedgerName.DroppedDown = False
    End Sub


    Private Sub Cbo_LedgerName2_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName2.KeyDown
        Cbo_LedgerName2.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Removes every occurrence of Schar from text in each selected cell. Empty cells are skipped,
    ''' and cells that raise an error are left unchanged.
    ''' </summary>
    Private Sub SymbolsRemoval(ByVal Schar As Char)
        intCols = Globals.ThisAddIn.Application.Selection.Columns.Count()
        intRows = Globals.ThisAddIn.Application.Selection.Rows.Count()
        GlobalVariable1.rowrange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
        ' A full column selection spans 1048576 rows. In that case the loop is limited to the used
        ' range's row count, so that not every row of the sheet is visited.
        If intRows = 1048576 Then
            intRows = GlobalVariable1.rowrange
        End If
        sel_Rowindex = Globals.ThisAddIn.Application.ActiveCell.Row
        For j As Integer = 1 To intRows
            For i As Integer = 1 To intCols
                ' When the active cell is on row 1, that header row is skipped. Setting j to 2 on
                ' the first column makes it process row 2 at once. The later columns then see j =
                ' 2 and take the Else branch, and the outer Next moves j on to 3, so row 2 is
                ' handled exactly once.
                If sel_Rowindex = 1 And j = 1 Then
                    j = 2
                    With Globals.ThisAddIn.Application.Selection.Cells(j, i)
                        Try
                            CellValue = Globals.ThisAddIn.Application.Selection.Cells(j, i).value
                            If CellValue = Nothing Then
                                ' Continue For moves to the next column of the same row.
                                Continue For
                            End If
                            If CellValue.Contains(Schar) Then
                                CellValue = CellValue.Replace(Schar, "")
                                Globals.ThisAddIn.Application.Selection.Cells(j, i).value = CellValue
                            End If
                        Catch ex As Exception

                        End Try
                    End With

                Else
                    With Globals.ThisAddIn.Application.Selection.Cells(j, i)
                        Try
                            CellValue = Globals.ThisAddIn.Application.Selection.Cells(j, i).value
                            If CellValue = Nothing Then
                                Continue For
                            End If
                            If CellValue.Contains(Schar) Then
                                CellValue = CellValue.Replace(Schar, "")
                                Globals.ThisAddIn.Application.Selection.Cells(j, i).value = CellValue
                            End If
                        Catch ex As Exception

                        End Try
                    End With

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Multiplies each non-empty selected cell by -1.
    ''' </summary>
    Private Sub ReversePolarity()

        Try
            Dim NoOfRows As Integer = Globals.ThisAddIn.Application.Selection.Rows.count
            Dim NoOfCols As Integer = Globals.ThisAddIn.Application.Selection.Columns.count

            ' A selection at least as tall as the used range is treated as whole columns: rows 2
            ' to the used-range row count are negated, and the first row is left as a header. For
            ' example, selecting column C on a sheet with 50 used rows negates C2 to C50.
            If NoOfRows >= Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count Then
                Dim RowCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                For i As Integer = 2 To RowCnt
                    For j As Integer = 1 To NoOfCols
                        With Globals.ThisAddIn.Application.Selection.Cells(i, j)
                            Try
                                ' A value that cannot be multiplied, such as non-numeric text,
                                ' raises an error that is swallowed here, leaving the cell
                                ' unchanged. An empty cell stays empty.
                                If Globals.ThisAddIn.Application.Selection.Cells(i, j).Value IsNot Nothing Then Globals.ThisAddIn.Application.Selection.Cells(i, j).Value = -1 * Globals.ThisAddIn.Application.Selection.Cells(i, j).Value
                            Catch ex As Exception

                            End Try
                        End With
                    Next
                Next
            Else
                ' A smaller selection is negated in full, including its first row. For example,
                ' C5:C10 on the same sheet changes all six cells.
                For i As Integer = 1 To NoOfRows
                    For j As Integer = 1 To NoOfCols
                        With Globals.ThisAddIn.Application.Selection.Cells(i, j)
                            Try
                                If Globals.ThisAddIn.Application.Selection.Cells(i, j).Value IsNot Nothing Then
                                    Globals.ThisAddIn.Application.Selection.Cells(i, j).value = -1 * Globals.ThisAddIn.Application.Selection.Cells(i, j).Value
                                End If
                            Catch ex As Exception

                            End Try
                        End With
                    Next
                Next

            End If


        Catch ex As Exception


        End Try
    End Sub

#End Region
End Class
